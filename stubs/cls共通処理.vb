' Stand-in for the company's common library cls共通処理: settings file (system.xml), log,
' messages, system date, slip sequences, file dialogs, CSV writing and the tax conversions.
Imports System.IO
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace cls共通処理

    ''' <summary>The settings file system.xml in the program's folder; every value is text.</summary>
    Public Class XmlSystem
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
        Public Xml履歴実行 As String
    End Class

    Public Class cls共通

        Public Const SETTINGS_FILE As String = "system.xml"
        Private Shared ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

        Public mstrPATH As String
        Public mstrSYSTEM_DIR As String = ""
        Public gintSYS_TYPE As Integer
        Public Xml初期設定 As New XmlSystem
        Public mcnnMate As New OracleConnection

        Public mstrMsg_1 As String
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintUritzSEQ_999 As Integer
        Public mintUritzSEQ_888 As Integer

        Public mstrCSV_Read_Title As String
        Public mstrCSV_Read_Path As String
        Public mstrCSV_Read_File_Name As String
        Public mstrCSV_Raed_Name As String
        Public mintCSV_Read_Status As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private ReadOnly Property FncSettingsFile As String
            Get
                Return Path.Combine(mstrPATH, SETTINGS_FILE)
            End Get
        End Property

        ''' <summary>Reads system.xml from mstrPATH into Xml初期設定. False when it cannot be read.</summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                Using reader As New StreamReader(FncSettingsFile, Shift_JIS)
                    Xml初期設定 = CType(New XmlSerializer(GetType(XmlSystem)).Deserialize(reader), XmlSystem)
                End Using
                psbログ出力("開始しました。")
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes Xml初期設定 back to system.xml and logs the end.</summary>
        Public Sub psb共通終了()
            Using writer As New StreamWriter(FncSettingsFile, False, Shift_JIS)
                Call New XmlSerializer(GetType(XmlSystem)).Serialize(writer, Xml初期設定)
            End Using
            psbログ出力("終了しました。")
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR("cls共通", "DB OPEN " & Xml初期設定.Xmlオラクル, ex)
                Return False
            End Try
        End Function

#Region "ログ"
        ''' <summary>The log of the day, LOG_PATH\yyyyMMdd.log; a relative LOG_PATH is taken under mstrPATH.</summary>
        Private Sub psbLog_Write(ByVal strText As String)
            Try
                Dim strFolder As String = Path.Combine(mstrPATH, If(Xml初期設定.XmlLOG_PATH, "LOG"))
                Directory.CreateDirectory(strFolder)
                File.AppendAllText(Path.Combine(strFolder, Format(Now, "yyyyMMdd") & ".log"),
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strText & vbCrLf)
            Catch ex As IOException
            End Try
        End Sub

        Public Sub psbログ出力(ByVal strMsg As String)
            psbLog_Write(strMsg)
        End Sub

        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strMsg As String, ByVal ex As Exception)
            psbLog_Write("[ERR] " & strPGMID & " " & strMsg & If(ex Is Nothing, "", " " & ex.Message))
        End Sub

        Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String, ByVal ex As Exception)
            psbログ出力ERR(strPGMID, strMsg, ex)
        End Sub
#End Region

#Region "データベース"
        ''' <summary>Message texts a to b from MSG into mstrMsg_1. False when there is none.</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Dim cmd As New OracleCommand("SELECT MSG FROM MSG WHERE NO BETWEEN :F AND :T ORDER BY NO", mcnnMate)
            cmd.Parameters.Add("F", intFrom)
            cmd.Parameters.Add("T", intTo)
            Dim dtb As New DataTable
            Using drd = cmd.ExecuteReader()
                dtb.Load(drd)
            End Using
            mstrMsg_1 = String.Concat(dtb.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("MSG"))))
            Return dtb.Rows.Count > 0
        End Function

        Public Sub pfcGetSysdate()
            Dim cmd As New OracleCommand("SELECT strftime('%Y%m%d%H%M%S', 'now', 'localtime')", mcnnMate)
            Dim strNow As String = CStr(cmd.ExecuteScalar())
            mintSYSDATE = CInt(strNow.Substring(0, 8))
            mintSYSDATE_Time = CInt(strNow.Substring(8))
        End Sub

        Private Function FncNext_SEQ(ByVal strName As String) As Integer
            Dim cmd As New OracleCommand("UPDATE SEQ SET VAL = VAL + 1 WHERE NAME = :NAME", mcnnMate)
            cmd.Parameters.Add("NAME", strName)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "SELECT VAL FROM SEQ WHERE NAME = :NAME"
            Return CInt(cmd.ExecuteScalar())
        End Function

        ''' <summary>Next internal slip number.</summary>
        Public Sub pfcGetUriitzSEQ_999()
            mintUritzSEQ_999 = FncNext_SEQ("URTZ999")
        End Sub

        ''' <summary>Next batch number of an import.</summary>
        Public Sub pfcGetUritzSEQ_888()
            mintUritzSEQ_888 = FncNext_SEQ("URTZ888")
        End Sub
#End Region

#Region "ファイル"
        ''' <summary>Open-file dialog. Status 0 chosen, 1 cancelled, 2 the file does not exist.</summary>
        Public Sub pfcCSV_READ_Main()
            Using dlg As New OpenFileDialog
                dlg.Title = mstrCSV_Read_Title
                dlg.InitialDirectory = Path.GetFullPath(If(mstrCSV_Read_Path, ""))
                dlg.Filter = "CSVファイル(" & mstrCSV_Raed_Name & ")|" & mstrCSV_Raed_Name & "|" & "すべてのファイル(*.*)|*.*"
                dlg.CheckFileExists = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Read_Status = 1
                ElseIf File.Exists(dlg.FileName) = False Then
                    mintCSV_Read_Status = 2
                Else
                    mstrCSV_Read_File_Name = dlg.FileName
                    mstrCSV_Read_Path = Path.GetDirectoryName(dlg.FileName)
                    mintCSV_Read_Status = 0
                End If
            End Using
        End Sub

        ''' <summary>Save-file dialog. Status 0 chosen, 1 cancelled, 2 not the extension of mstrCSV_Write_Filter_Chk.</summary>
        Public Sub pfcCSV_Write_Main()
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = Path.GetFullPath(If(mstrCSV_Write_Path, ""))
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                dlg.OverwritePrompt = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                ElseIf String.Compare(Path.GetExtension(dlg.FileName), mstrCSV_Write_Filter_Chk, True) <> 0 Then
                    mintCSV_Write_Status = 2
                Else
                    mstrCSV_Write_File_Name = dlg.FileName
                    mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                    mintCSV_Write_Status = 0
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Writes to mstrCSV_Write_File_Name: blnAppend False starts the file with strText as given,
        ''' True appends strText as one line.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Dim strFolder As String = Path.GetDirectoryName(Path.GetFullPath(mstrCSV_Write_File_Name))
                Directory.CreateDirectory(strFolder)
                If blnAppend Then
                    File.AppendAllText(mstrCSV_Write_File_Name, strText & vbCrLf, Text.Encoding.Default)
                Else
                    File.WriteAllText(mstrCSV_Write_File_Name, strText, Text.Encoding.Default)
                End If
                Return True
            Catch ex As Exception
                psbログ出力ERR(strPGMID, "CSV WRITE " & mstrCSV_Write_File_Name, ex)
                Return False
            End Try
        End Function
#End Region

        ''' <summary>Prices with and without tax; the rate is in percent.</summary>
        Public Class mclsTAX
            ''' <summary>Rounds to intKeta decimals: hasu 1 truncates, 3 rounds up, others round half up.</summary>
            Public Shared Function FncRound(ByVal decValue As Decimal, ByVal intKeta As Integer, ByVal intHasu As Integer) As Decimal
                Dim decScale As Decimal = CDec(10 ^ intKeta)
                Select Case intHasu
                    Case 1
                        Return Math.Truncate(decValue * decScale) / decScale
                    Case 3
                        Return Math.Sign(decValue) * Math.Ceiling(Math.Abs(decValue) * decScale) / decScale
                    Case Else
                        Return Math.Round(decValue, intKeta, MidpointRounding.AwayFromZero)
                End Select
            End Function

            Public Function GetPriceWithTax(ByVal decPrice As Decimal, ByVal decRate As Decimal, ByVal intKeta As Integer, ByVal intHasu As Integer) As Decimal
                Return FncRound(decPrice * (100 + decRate) / 100, intKeta, intHasu)
            End Function

            Public Function GetPriceWithoutTax(ByVal decPrice As Decimal, ByVal decRate As Decimal, ByVal intKeta As Integer, ByVal intHasu As Integer) As Decimal
                Return FncRound(decPrice * 100 / (100 + decRate), intKeta, intHasu)
            End Function
        End Class

    End Class

    ''' <summary>Tax conversion by fields: mdecTAXOutData (without tax) and mdecTAXInData (with tax).</summary>
    Public Class cls共通TAX
        Public mdecTAXInData As Decimal
        Public mdecTAXOutData As Decimal
        Public mintInKeta As Integer
        Public mintInType As Integer
        Public mintTAX As Integer

        Public Sub subTAXIN()
            mdecTAXInData = New cls共通.mclsTAX().GetPriceWithTax(mdecTAXOutData, mintTAX, mintInKeta, mintInType)
        End Sub

        Public Sub subTAXOut()
            mdecTAXOutData = New cls共通.mclsTAX().GetPriceWithoutTax(mdecTAXInData, mintTAX, mintInKeta, mintInType)
        End Sub
    End Class

End Namespace
