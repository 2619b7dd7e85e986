' Stand-ins for the company's master classes (store, department, maker, class, supplier,
' product number, staff, misc names, register, mix, tax, customer, system, product, JAN).
' Each reads its table through the connection it is given; a shared base holds the plumbing.
Imports System.Reflection
Imports Oracle.DataAccess.Client

Namespace clsMASTER

    ''' <summary>Connection, transaction and the small helpers every stand-in class uses.</summary>
    Public MustInherit Class clsDBBase
        Public mcnnMate As OracleConnection
        Public mobjcommDB As cls共通処理.cls共通
        Public mtrnOracle As OracleTransaction
        Public gintMax As Integer

        ''' <summary>objParams holds name, value, name, value, ... for ":name" in strSQL.</summary>
        Protected Function FncCommand(ByVal strSQL As String, ByVal objParams() As Object) As OracleCommand
            Dim cmd As New OracleCommand(strSQL, mcnnMate)
            cmd.Transaction = mtrnOracle
            For i As Integer = 0 To objParams.Length - 2 Step 2
                cmd.Parameters.Add(CStr(objParams(i)), objParams(i + 1))
            Next
            Return cmd
        End Function

        Protected Function FncTable(ByVal strSQL As String, ByVal ParamArray objParams() As Object) As DataTable
            Dim dtb As New DataTable
            Using drd = FncCommand(strSQL, objParams).ExecuteReader()
                dtb.Load(drd)
            End Using
            Return dtb
        End Function

        Protected Function FncExec(ByVal strSQL As String, ByVal ParamArray objParams() As Object) As Integer
            Return FncCommand(strSQL, objParams).ExecuteNonQuery()
        End Function

        ''' <summary>Loads the rows of strSQL into dtb, whose key columns the caller has made.</summary>
        Protected Function FncLoad(ByVal dtb As DataTable, ByVal strSQL As String, ByVal ParamArray objParams() As Object) As Boolean
            Try
                Using drd = FncCommand(strSQL, objParams).ExecuteReader()
                    dtb.Load(drd, LoadOption.OverwriteChanges)
                End Using
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(Me.GetType().Name, strSQL, ex)
                Return False
            End Try
        End Function

        ''' <summary>Column of a member: mintCD -> CD, MmdecKOSU -> KOSU, EffectiveTaxNo1 -> TaxNo1.</summary>
        Private Shared Function FncColumn(ByVal strField As String, ByVal intPrefix As Integer) As String
            If strField.StartsWith("Effective") Then Return strField.Substring(9)
            Return strField.Substring(intPrefix)
        End Function

        ''' <summary>A record filled from the row, member by member (held as ValueType so SetValue changes this box, not a copy).</summary>
        Private Shared Function FncRecord(Of T As Structure)(ByVal row As DataRow) As T
            Dim objRec As ValueType = New T
            For Each fi As FieldInfo In GetType(T).GetFields()
                Dim strCol As String = FncColumn(fi.Name, 4)
                If row.Table.Columns.Contains(strCol) AndAlso Not IsDBNull(row(strCol)) Then
                    fi.SetValue(objRec, Convert.ChangeType(row(strCol), fi.FieldType))
                End If
            Next
            Return DirectCast(objRec, T)
        End Function

        ''' <summary>Reads the first row of strSQL into udtRec; False when there is none.</summary>
        Protected Function FncRead(Of T As Structure)(ByRef udtRec As T, ByVal strSQL As String, ByVal ParamArray objParams() As Object) As Boolean
            Dim dtb = FncTable(strSQL, objParams)
            If dtb.Rows.Count = 0 Then Return False
            udtRec = FncRecord(Of T)(dtb.Rows(0))
            Return True
        End Function

        Private Function FncArrays(ByVal strPrefix As String) As IEnumerable(Of FieldInfo)
            Return Me.GetType().GetFields().Where(Function(fi) fi.FieldType.IsArray AndAlso fi.Name.StartsWith(strPrefix))
        End Function

        ''' <summary>Every array member whose name starts with strPrefix gets indexes 0 to intMax.</summary>
        Protected Sub SubArrays_ReDim(ByVal strPrefix As String, ByVal intMax As Integer)
            For Each fi In FncArrays(strPrefix)
                fi.SetValue(Me, Array.CreateInstance(fi.FieldType.GetElementType(), intMax + 1))
            Next
        End Sub

        Protected Sub SubArrays_Clear(ByVal strPrefix As String)
            For Each fi In FncArrays(strPrefix)
                fi.SetValue(Me, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' One INSERT into strTable for each index 0 to gintMax - 1 of the arrays named
        ''' strPrefix + type + column, plus the fixed values in objFixed (name, value, ...).
        ''' </summary>
        Protected Function FncInsert_Arrays(ByVal strTable As String, ByVal strPrefix As String, ByVal ParamArray objFixed() As Object) As Boolean
            Dim lstFields = FncArrays(strPrefix).ToList()
            Dim lstCols = lstFields.Select(Function(fi) FncColumn(fi.Name, strPrefix.Length + 3)).ToList()
            For i As Integer = 0 To objFixed.Length - 2 Step 2
                lstCols.Add(CStr(objFixed(i)))
            Next
            Dim strSQL As String = "INSERT INTO " & strTable & " (" & String.Join(", ", lstCols) & ") VALUES (:" & String.Join(", :", lstCols) & ")"
            Try
                For intRow As Integer = 0 To gintMax - 1
                    Dim lstParams As New List(Of Object)
                    For k As Integer = 0 To lstFields.Count - 1
                        lstParams.Add(lstCols(k))
                        lstParams.Add(DirectCast(lstFields(k).GetValue(Me), Array).GetValue(intRow))
                    Next
                    lstParams.AddRange(objFixed)
                    FncCommand(strSQL, lstParams.ToArray()).ExecuteNonQuery()
                Next
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(Me.GetType().Name, strSQL, ex)
                Return False
            End Try
        End Function
    End Class

    ''' <summary>A master of one company; mstrIndexSQL fills the caller's lookup table.</summary>
    Public MustInherit Class clsMasterBase
        Inherits clsDBBase
        Public mintKaisya As Integer
        Protected mstrIndexSQL As String

        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            Return FncLoad(dtb, mstrIndexSQL, "KAISYA", mintKaisya)
        End Function
    End Class

End Namespace

Namespace clsTENPO
    Public Class clsTENPO
        Inherits clsMASTER.clsMasterBase
        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD"
        End Sub
    End Class
End Namespace

Namespace clsMAKER
    Public Class clsMAKER
        Inherits clsMASTER.clsMasterBase
        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM MAKER WHERE KAISYA = :KAISYA"
        End Sub
    End Class
End Namespace

Namespace clsCLASS
    Public Class clsCLASS
        Inherits clsMASTER.clsMasterBase
        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM CLASS WHERE KAISYA = :KAISYA"
        End Sub
    End Class
End Namespace

Namespace clsSIIRE
    Public Class clsSIIRE
        Inherits clsMASTER.clsMasterBase
        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM SIIRE WHERE KAISYA = :KAISYA"
        End Sub
    End Class
End Namespace

Namespace clsHINBAN
    Public Class clsHINBAN
        Inherits clsMASTER.clsMasterBase
        Public Sub New()
            mstrIndexSQL = "SELECT MAKER, HINBAN FROM HINBAN WHERE KAISYA = :KAISYA"
        End Sub
    End Class
End Namespace

Namespace clsMIXMT
    Public Class clsMIXMT
        Inherits clsMASTER.clsMasterBase
        Public Sub New()
            mstrIndexSQL = "SELECT TENPO, CD FROM MIXMT WHERE KAISYA = :KAISYA"
        End Sub
    End Class
End Namespace

Namespace clsREGMF
    Public Class clsREGMF
        Inherits clsMASTER.clsMasterBase
        Public Function FncREGMF_DataTable_Get_2(ByVal dtb As DataTable) As Boolean
            Return FncLoad(dtb, "SELECT TENPO, REGNO FROM REGMF WHERE KAISYA = :KAISYA", "KAISYA", mintKaisya)
        End Function
    End Class
End Namespace

Namespace clsTANTO
    Public Class clsTANTO
        Inherits clsMASTER.clsMasterBase
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintPassWord As Integer
        Public mintLevel As Integer

        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM TANTO WHERE KAISYA = :KAISYA"
        End Sub

        ''' <summary>Reads staff mlngCD; False when there is no such staff.</summary>
        Public Function fncTANTO_Check() As Boolean
            Dim dtb = FncTable("SELECT NAME, PASSWORD, LEVEL FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mlngCD)
            If dtb.Rows.Count = 0 Then Return False
            mstrTANTO_Name = dtb.Rows(0)("NAME").ToString()
            mintPassWord = CInt(dtb.Rows(0)("PASSWORD"))
            mintLevel = CInt(dtb.Rows(0)("LEVEL"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mstrNAME As String
        Public mdecVALUE1 As Decimal
        Public mdecVALUE2 As Decimal
    End Structure

    Public Class clsSNAME
        Inherits clsMASTER.clsMasterBase
        Public mudtSNAME(0) As udtSNAME

        Public Sub New()
            mstrIndexSQL = "SELECT MAIN AS Main, SUB AS Sub, NAME FROM SNAME WHERE KAISYA = :KAISYA"
        End Sub

        ''' <summary>Reads the name mudtSNAME(0) keys (company, main, sub) into it.</summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Return FncRead(mudtSNAME(0), "SELECT * FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", "KAISYA", .mintKAISYA, "MAIN", .mintMAIN, "SUB", .mlngSUB)
            End With
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintURILOCK As Integer
        Public mintHASU As Integer
        Public mintURDENGYO As Integer
    End Structure

    Public Class clsSYSTM
        Inherits clsMASTER.clsDBBase
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New udtSYSTM
        End Sub

        Public Function fncシステム_get() As Boolean
            Return FncRead(mudtSYSTM(0), "SELECT * FROM SYSTM WHERE KAISYA = :KAISYA", "KAISYA", mudtSYSTM(0).mintKAISYA)
        End Function
    End Class
End Namespace

Namespace clsBUMON
    Public Structure udtBUMON
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mstrNAME As String
        Public mintURITAX As Integer
        Public mintSIRTAX As Integer
        Public mintTAXNO As Integer
        Public EffectiveTaxNo1 As Integer
        Public EffectiveTaxNoD As Integer
    End Structure

    Public Class clsBUMON
        Inherits clsMASTER.clsMasterBase
        Public mudtBUMON(0) As udtBUMON

        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM BUMON WHERE KAISYA = :KAISYA"
        End Sub

        Public Sub sub部門_Clear_All()
            mudtBUMON(0) = New udtBUMON
        End Sub

        Public Function fnc部門_get() As Boolean
            Return FncRead(mudtBUMON(0), "SELECT * FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mudtBUMON(0).mintKAISYA, "CD", mudtBUMON(0).mintCD)
        End Function
    End Class
End Namespace

Namespace clsSYOHN
    Public Structure udtSYOHN
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mlngCD As Long
        Public mstrNAME As String
        Public mdecDKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
        Public mdecUKINS_K2 As Decimal
        Public mlngTANTO As Long
        Public mintSIIRE As Integer
        Public mintMAKER As Integer
        Public mintBUMON As Integer
        Public mintITAK As Integer
        Public mstrHINBAN As String
        Public mintCOLONO As Integer
        Public mintSIZENO As Integer
        Public mintKISETU As Integer
        Public mstrCOLOR As String
        Public mstrSSIZE As String
        Public EffectiveTaxNo1 As Integer
        Public EffectiveTaxNo2 As Integer
        Public EffectiveTaxNoD As Integer
        Public EffectiveUriTax As Integer
    End Structure

    Public Class clsSYOHN
        Inherits clsMASTER.clsMasterBase
        Public mudtSYOHN(0) As udtSYOHN
        Public mbln有効(80) As Boolean
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mintSyohnTenpoLock As Integer

        Public Sub sub商品_Clear_All()
            mudtSYOHN(0) = New udtSYOHN
        End Sub

        ''' <summary>Reads the product mudtSYOHN(0) keys (company, store, JAN) into it.</summary>
        Public Function fnc商品_get() As Boolean
            With mudtSYOHN(0)
                Return FncRead(mudtSYOHN(0), "SELECT * FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", "KAISYA", .mintKAISYA, "TENPO", .mintTENPO, "CD", .mlngCD)
            End With
        End Function

        ''' <summary>True when JAN mlngCd is in the product master of store mintTenpo or of the company (store 0).</summary>
        Public Function fncSyohn_Check() As Boolean
            Dim dtb = FncTable("SELECT CD FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO IN (:TENPO, 0) AND CD = :CD", "KAISYA", mintKaisya, "TENPO", mintTenpo, "CD", mlngCd)
            Return dtb.Rows.Count > 0
        End Function
    End Class
End Namespace

Namespace clsTAXMF
    Public Class TaxInfo
        Public RITU As Decimal
    End Class

    Public Class clsTAXMF
        Inherits clsMASTER.clsMasterBase
        Public mintCD As Integer
        Public mdecRITU1 As Decimal
        Public mdecRITU2 As Decimal
        Public mintZDATE As Integer

        Public Sub New()
            mstrIndexSQL = "SELECT CD, NAME FROM TAXMF WHERE KAISYA = :KAISYA"
        End Sub

        ''' <summary>Reads tax mintCD; False when there is no such tax.</summary>
        Public Function fncTAXMF_Check() As Boolean
            Dim dtb = FncTable("SELECT RITU1, RITU2, ZDATE FROM TAXMF WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mintCD)
            If dtb.Rows.Count = 0 Then Return False
            mdecRITU1 = CDec(dtb.Rows(0)("RITU1"))
            mdecRITU2 = CDec(dtb.Rows(0)("RITU2"))
            mintZDATE = CInt(dtb.Rows(0)("ZDATE"))
            Return True
        End Function

        ''' <summary>The rate of tax intTaxNo on intDate: RITU1 before the switch date ZDATE (or when it is 0), RITU2 from it.</summary>
        Public Function GetTaxInfo(ByVal intTaxNo As Integer, ByVal intDate As Integer) As TaxInfo
            mintCD = intTaxNo
            If fncTAXMF_Check() = False Then Return Nothing
            Return New TaxInfo With {.RITU = If(mintZDATE = 0 OrElse mintZDATE > intDate, mdecRITU1, mdecRITU2)}
        End Function
    End Class
End Namespace

Namespace clsKMF
    Public Structure udtKMF
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mlngCCD As Long
        Public mstrNAME As String
    End Structure

    Public Class clsKMF
        Inherits clsMASTER.clsMasterBase
        Public mlngCd As Long
        Public mudtKMF(0) As udtKMF

        ''' <summary>True when customer code mlngCd exists.</summary>
        Public Function fncKmf_Check() As Boolean
            Return FncTable("SELECT CD FROM KMF WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mlngCd).Rows.Count > 0
        End Function

        ''' <summary>True when card code mlngCd exists.</summary>
        Public Function fncKmf_Check2() As Boolean
            Return FncTable("SELECT CD FROM KMF WHERE KAISYA = :KAISYA AND CCD = :CCD", "KAISYA", mintKaisya, "CCD", mlngCd).Rows.Count > 0
        End Function

        ''' <summary>Reads the customer of card code lngCCD into mudtKMF(0).</summary>
        Public Function fncGetByCCD(ByVal lngCCD As Long) As Boolean
            Return FncRead(mudtKMF(0), "SELECT * FROM KMF WHERE KAISYA = :KAISYA AND CCD = :CCD", "KAISYA", mintKaisya, "CCD", lngCCD)
        End Function
    End Class
End Namespace

Namespace clsJAN
    Public Class clsJAN
        Public mlngInJAN As Long

        ''' <summary>True when mlngInJAN is an 8 or 13 digit JAN whose last digit is its check digit.</summary>
        Public Function fncＪＡＮ_Chk() As Boolean
            Dim strJAN As String = mlngInJAN.ToString()
            If strJAN.Length <> 8 AndAlso strJAN.Length <> 13 Then Return False
            Dim intSum As Integer = 0
            For i As Integer = strJAN.Length - 2 To 0 Step -1
                intSum += (AscW(strJAN(i)) - 48) * If((strJAN.Length - 2 - i) Mod 2 = 0, 3, 1)
            Next
            Return (10 - intSum Mod 10) Mod 10 = AscW(strJAN(strJAN.Length - 1)) - 48
        End Function
    End Class
End Namespace
