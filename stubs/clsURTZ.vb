' Stand-ins for the company's sales and stock classes: the stored-slip check, the sales arrays
' written to URTZM/URTZT (and URPRM/URPRT as history), the stock updates of the product table
' and of the per-store stock, and the TANAKAN rows for CrossMall. The arrays are public fields
' named prefix + type + column; the inserts go over them by reflection.
Namespace clsURTZ
    Public Class clsURTZ
        Inherits clsMASTER.clsDBBase
        Public mintKaisya As Integer
        Public intInS_Date_F, intInS_Date_T, intInTENPO_F, intInTENPO_T, intInREGNO_F, intInREGNO_T, intInDENP_F, intInDENP_T As Integer
        Public lngInKYAKU_F, lngInKYAKU_T, lngInTANTO_F, lngInTANTO_T As Long

        ''' <summary>The number of stored slips (URTZT rows) within the ranges.</summary>
        Public Function Fnc売上_Data_Chk() As Integer
            Return CInt(FncCommand("SELECT COUNT(*) FROM URTZT WHERE KAISYA = :KAISYA" &
                " AND SDATE BETWEEN :SF AND :ST AND TENPO BETWEEN :TF AND :TT AND REGNO BETWEEN :RF AND :RT" &
                " AND DENP BETWEEN :DF AND :DT AND KYAKU BETWEEN :KF AND :KT AND TANTO BETWEEN :AF AND :AT",
                New Object() {"KAISYA", mintKaisya, "SF", intInS_Date_F, "ST", intInS_Date_T, "TF", intInTENPO_F, "TT", intInTENPO_T,
                              "RF", intInREGNO_F, "RT", intInREGNO_T, "DF", intInDENP_F, "DT", intInDENP_T,
                              "KF", lngInKYAKU_F, "KT", lngInKYAKU_T, "AF", lngInTANTO_F, "AT", lngInTANTO_T}).ExecuteScalar())
        End Function
    End Class
End Namespace

Namespace clsURTZ配列
    Public Class clsURTZ配列
        Inherits clsMASTER.clsDBBase

        ' 明細（URTZM / URPRM）
        Public MmdecDKEI(), MmdecDKEIS(), MmdecDKIN(), MmdecDKINS(), MmdecKOSU(), MmdecMIXANBN(), MmdecNEBK(), MmdecNEBKS(), MmdecSKEIANBN(), MmdecTAXANBN(), MmdecTAXRATE(), MmdecTAXRATE_D(), MmdecUKEI(), MmdecUKEIS(), MmdecUKIN(), MmdecUKINS(), MmdecURKEI(), MmdecURKEIS(), MmdecURKIN(), MmdecURKINS() As Decimal
        Public MmintAPPLYPOINT(), MmintBGYO(), MmintBUMON(), MmintCHARGECB(), MmintCLASS(), MmintCOLONO(), MmintCOLOR_N(), MmintDATEPAIED(), MmintDDATE(), MmintDELDATE(), MmintDENP(), MmintGYO(), MmintHENDATE(), MmintHINBAN_N(), MmintITAK(), MmintKAISYA(), MmintKISETU(), MmintKOSDATE(), MmintKOSTIME(), MmintKUBN(), MmintKYKSO(), MmintKYKSO1(), MmintKYKSU(), MmintMAKER(), MmintMIX(), MmintMKUBN(), MmintNKUBN(), MmintPACKFLAG(), MmintPRMODE(), MmintPROMOTE(), MmintPRSEQ(), MmintPRTYPE(), MmintREGNO(), MmintRMOM(), MmintSDATE(), MmintSENDFLAG(), MmintSETDATE(), MmintSIIRE(), MmintSIZENO(), MmintSTORECD_MAIN(), MmintTAXKUBN(), MmintTAXNO(), MmintTAXNO_D(), MmintTENPO(), MmintTNMTNO(), MmintTOKUBAI(), MmintUTIME(), MmintZKOSIN() As Integer
        Public MmlngCCD(), MmlngJAN(), MmlngKYAKU(), MmlngTANTO() As Long
        Public MmstrCOLOR(), MmstrHINBAN(), MmstrPGMID(), MmstrSSIZE() As String

        ' 伝票（URTZT / URPRT）
        Public TmDecDATA1(), TmDecDATA2(), TmDecDATA3(), TmDecDATA4(), TmDecDATA5(), TmDecDATA6(), TmDecDATA7(), TmDecDATA8(), TmDecDATA9(), TmDecDATA10(), TmDecDATA11(), TmDecDATA12(), TmDecDATA13() As Decimal
        Public TmintDDATE(), TmintDELDATE(), TmintDENP(), TmintDKUBN(), TmintGYO(), TmintHENDATE(), TmintKAISYA(), TmintKOSDATE(), TmintKOSTIME(), TmintKUBN(), TmintKYKSO(), TmintPRMODE(), TmintPRSEQ(), TmintREGNO(), TmintSDATE(), TmintSENDFLAG(), TmintSETDATE(), TmintTENPO(), TmintTNMTNO(), TmintUTIME() As Integer
        Public TmlngCCD(), TmlngKYAKU(), TmlngTANTO() As Long
        Public TmstrMEMO1(), TmstrMEMO2(), TmstrPGMID() As String

        Public Sub SubUrtzM_配列_Clear()
            SubArrays_Clear("Mm")
        End Sub

        Public Sub SubUrtzT_配列_Clear()
            SubArrays_Clear("Tm")
        End Sub

        Public Sub SubUrtzM_配列_ReDim(ByVal intMax As Integer)
            SubArrays_ReDim("Mm", intMax)
        End Sub

        Public Sub SubUrtzT_配列_ReDim(ByVal intMax As Integer)
            SubArrays_ReDim("Tm", intMax)
        End Sub

        Public Function FncURTZM_InSert配列() As Boolean
            Return FncInsert_Arrays("URTZM", "Mm")
        End Function

        Public Function FncURTZT_InSert配列() As Boolean
            Return FncInsert_Arrays("URTZT", "Tm")
        End Function

        Public Function FncURPRM_InSert配列() As Boolean
            Return FncInsert_Arrays("URPRM", "Mm")
        End Function

        Public Function FncURPRT_InSert配列() As Boolean
            Return FncInsert_Arrays("URPRT", "Tm")
        End Function
    End Class
End Namespace

Namespace clsSYOHN配列
    Public Class clsSYOHN配列
        Inherits clsMASTER.clsDBBase
        Public mintKAISYA(), mintTENPO(), mintHENDATE(), mintKOSDATE(), mintKOSTIME(), mintTNMTNO() As Integer
        Public mlngCD() As Long
        Public mdecZKOSU(), mdecZDKEI(), mdecZUKEI() As Decimal
        Public mstrPGMID() As String

        Public Sub SubSyohn配列_ReDim(ByVal intMax As Integer)
            SubArrays_ReDim("m", intMax)
        End Sub

        ''' <summary>Adds the stock totals of rows 0 to gintMax - 1 to the product table.</summary>
        Public Function FncSyohn_在庫_UpDate配列() As Boolean
            Try
                For i As Integer = 0 To gintMax - 1
                    FncExec("UPDATE SYOHN SET ZKOSU = COALESCE(ZKOSU, 0) + :ZKOSU, ZDKEI = COALESCE(ZDKEI, 0) + :ZDKEI, ZUKEI = COALESCE(ZUKEI, 0) + :ZUKEI," &
                            " HENDATE = :HENDATE, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID" &
                            " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                            "ZKOSU", mdecZKOSU(i), "ZDKEI", mdecZDKEI(i), "ZUKEI", mdecZUKEI(i), "HENDATE", mintHENDATE(i),
                            "KOSDATE", mintKOSDATE(i), "KOSTIME", mintKOSTIME(i), "TNMTNO", mintTNMTNO(i), "PGMID", mstrPGMID(i),
                            "KAISYA", mintKAISYA(i), "TENPO", mintTENPO(i), "CD", mlngCD(i))
                Next
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR("clsSYOHN配列", "UPDATE SYOHN", ex)
                Return False
            End Try
        End Function
    End Class
End Namespace

Namespace clsBSYOHN
    Public Class clsBSYOHN
        Inherits clsMASTER.clsDBBase
        Public mintHKAISYA(), mintHTENPO(), mintHHENDATE(), mintHKOSDATE(), mintHKOSTIME(), mintHTNMTNO() As Integer
        Public mlngHCD() As Long
        Public mdecHZKOSU(), mdecHZDKEI(), mdecHZUKEI() As Decimal
        Public mstrHPGMID() As String

        Public Sub SubBSyohn配列_ReDim(ByVal intMax As Integer)
            SubArrays_ReDim("m", intMax)
        End Sub

        ''' <summary>Adds the stock totals of rows 0 to gintMax - 1 to the per-store stock, making the row when it is new.</summary>
        Public Function FncBSyohn_在庫_UpDate配列() As Boolean
            Try
                For i As Integer = 0 To gintMax - 1
                    Dim objParams() As Object = {"ZKOSU", mdecHZKOSU(i), "ZDKEI", mdecHZDKEI(i), "ZUKEI", mdecHZUKEI(i), "HENDATE", mintHHENDATE(i),
                                                 "KOSDATE", mintHKOSDATE(i), "KOSTIME", mintHKOSTIME(i), "TNMTNO", mintHTNMTNO(i), "PGMID", mstrHPGMID(i),
                                                 "KAISYA", mintHKAISYA(i), "TENPO", mintHTENPO(i), "CD", mlngHCD(i)}
                    If FncExec("UPDATE BSYOHN SET ZKOSU = ZKOSU + :ZKOSU, ZDKEI = ZDKEI + :ZDKEI, ZUKEI = ZUKEI + :ZUKEI," &
                               " HENDATE = :HENDATE, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID" &
                               " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", objParams) = 0 Then
                        FncExec("INSERT INTO BSYOHN (KAISYA, TENPO, CD, ZKOSU, ZDKEI, ZUKEI, HENDATE, KOSDATE, KOSTIME, TNMTNO, PGMID)" &
                                " VALUES (:KAISYA, :TENPO, :CD, :ZKOSU, :ZDKEI, :ZUKEI, :HENDATE, :KOSDATE, :KOSTIME, :TNMTNO, :PGMID)", objParams)
                    End If
                Next
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR("clsBSYOHN", "UPDATE BSYOHN", ex)
                Return False
            End Try
        End Function
    End Class
End Namespace

Namespace clsTANAKAN配列
    Public Class clsTANAKAN配列
        Inherits clsMASTER.clsDBBase
        Public gintKAISYA, gintTENPO, gintTNMTNO As Integer
        Public gstrPGMID As String
        Public mintKAISYA(), mintTENPO(), mintTNMTNO(), mintTTENPO(), mintTBUMON(), mintTYOU(), mintTANA() As Integer
        Public mlngTJAN() As Long

        Public Sub SubTANAKAN_配列_ReDim(ByVal intMax As Integer)
            SubArrays_ReDim("m", intMax)
        End Sub

        ''' <summary>Removes the TANAKAN rows of this company, store and terminal.</summary>
        Public Function FncTANAKAN_SUB_Delete() As Boolean
            Try
                FncExec("DELETE FROM TANAKAN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND TNMTNO = :TNMTNO",
                        "KAISYA", gintKAISYA, "TENPO", gintTENPO, "TNMTNO", gintTNMTNO)
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(gstrPGMID, "DELETE TANAKAN", ex)
                Return False
            End Try
        End Function

        Public Function FncTANAKAN_Insert配列() As Boolean
            Return FncInsert_Arrays("TANAKAN", "m", "PGMID", gstrPGMID)
        End Function
    End Class
End Namespace
