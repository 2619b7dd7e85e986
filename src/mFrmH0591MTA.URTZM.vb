' Copies one sales line from gudtURTZ into the next free slot of the gobjURTZ配列 column arrays,
' stamping creation data and flipping the sign of quantities and totals for returns-style lines.
' In the same pass it adds the signed quantity, sales and discount figures to running globals, and
' adds the tax figures both to global sums and to a per-rate row in Urtzt101Rows. gintUrtzM_Co is
' the shared slot counter and gintTouroku_Co counts lines handled, so callers should reset both
' counters, the sums and the table before a batch.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Devices
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Controls
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class mFrmH0591MTA
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' intLine indexes gudtURTZ; the target slot is chosen only by the counter, so calling twice
    ''' for the same line produces two slots.
    ''' </summary>
    Private Sub subURTZM_Set(ByVal intLine As Integer)
        Dim intSign As Integer
        Dim drURTZ As DataRow

        intSign = 1
        ' The counter is raised before any write, so a counter starting at 0 fills slot 1 first,
        ' and the arrays must already be sized past the new value.
        gintUrtzM_Co = gintUrtzM_Co + 1

        With gobjURTZ配列
            ' Creation and cost-date fields hold the current date as an eight-digit year-month-day
            ' integer, and the time as HHmmss, while the update and delete dates start at 0.
            .MmintSETDATE(gintUrtzM_Co) = CInt(Format(Now, "yyyyMMdd"))
            .MmintHENDATE(gintUrtzM_Co) = 0
            .MmintDELDATE(gintUrtzM_Co) = 0
            .MmintKOSDATE(gintUrtzM_Co) = CInt(Format(Now, "yyyyMMdd"))
            .MmintKOSTIME(gintUrtzM_Co) = CInt(Format(Now, "HHmmss"))
            .MmintTNMTNO(gintUrtzM_Co) = gintIni端末
            .MmstrPGMID(gintUrtzM_Co) = gstrPGMID
        End With

        With gudtURTZ(intLine)
            ' Only a line with kubun 2 and a positive quantity is negated; a kubun 2 line already
            ' entered as negative keeps its sign, so it is never flipped twice.
            If .mintKUBN = 2 And .mdecKOSU > 0 Then
                intSign = -1
            Else
                intSign = 1
            End If

            '----- ②DB更新 -----
            gobjURTZ配列.MmintPRSEQ(gintUrtzM_Co) = .mintPRSEQ
            gobjURTZ配列.MmintPRMODE(gintUrtzM_Co) = 1
            gobjURTZ配列.MmintPRTYPE(gintUrtzM_Co) = 1
            gobjURTZ配列.MmintKAISYA(gintUrtzM_Co) = gintIni会社
            gobjURTZ配列.MmintSDATE(gintUrtzM_Co) = .mintSDATE
            gobjURTZ配列.MmintTENPO(gintUrtzM_Co) = .mintTENPO
            gobjURTZ配列.MmintREGNO(gintUrtzM_Co) = .mintREGNO
            gobjURTZ配列.MmintKUBN(gintUrtzM_Co) = .mintKUBN
            gobjURTZ配列.MmintMKUBN(gintUrtzM_Co) = 0
            gobjURTZ配列.MmlngKYAKU(gintUrtzM_Co) = .mlngKYAKU
            gobjURTZ配列.MmlngCCD(gintUrtzM_Co) = .mlngCCD
            gobjURTZ配列.MmintDDATE(gintUrtzM_Co) = .mintDDATE
            gobjURTZ配列.MmintDENP(gintUrtzM_Co) = .mintDENP
            gobjURTZ配列.MmintGYO(gintUrtzM_Co) = .mintGYO
            gobjURTZ配列.MmintBGYO(gintUrtzM_Co) = 0
            gobjURTZ配列.MmlngTANTO(gintUrtzM_Co) = .mlngTANTO
            gobjURTZ配列.MmintSIIRE(gintUrtzM_Co) = .mintSIIRE
            gobjURTZ配列.MmintMAKER(gintUrtzM_Co) = .mintMAKER
            gobjURTZ配列.MmintBUMON(gintUrtzM_Co) = .mintBUMON
            gobjURTZ配列.MmintKYKSU(gintUrtzM_Co) = 0
            gobjURTZ配列.MmlngJAN(gintUrtzM_Co) = .mlngJAN
            gobjURTZ配列.MmintMIX(gintUrtzM_Co) = .mintMIX
            gobjURTZ配列.MmintITAK(gintUrtzM_Co) = .mintITAK
            gobjURTZ配列.MmintTOKUBAI(gintUrtzM_Co) = .mintTOKUBAI
            gobjURTZ配列.MmintTAXKUBN(gintUrtzM_Co) = .mintTAXKUBN
            ' Quantity and the total fields (DKEI, UKEI, URKEI, NEBK and their S forms) take the
            ' sign, but unit prices such as DKIN, UKIN and URKIN are copied unchanged. For
            ' example, quantity 3 with URKEIS 1100 on a flipped line is stored as -3 and -1100.
            gobjURTZ配列.MmdecKOSU(gintUrtzM_Co) = .mdecKOSU * intSign
            gobjURTZ配列.MmdecDKIN(gintUrtzM_Co) = .mdecDKIN
            gobjURTZ配列.MmdecDKINS(gintUrtzM_Co) = .mdecDKINS
            gobjURTZ配列.MmdecUKIN(gintUrtzM_Co) = .mdecUKIN
            gobjURTZ配列.MmdecUKINS(gintUrtzM_Co) = .mdecUKINS
            gobjURTZ配列.MmdecURKIN(gintUrtzM_Co) = .mdecURKIN
            gobjURTZ配列.MmdecURKINS(gintUrtzM_Co) = .mdecURKINS
            gobjURTZ配列.MmdecDKEI(gintUrtzM_Co) = .mdecDKEI * intSign
            gobjURTZ配列.MmdecDKEIS(gintUrtzM_Co) = .mdecDKEIS * intSign
            gobjURTZ配列.MmdecUKEI(gintUrtzM_Co) = .mdecUKEI * intSign
            gobjURTZ配列.MmdecUKEIS(gintUrtzM_Co) = .mdecUKEIS * intSign
            gobjURTZ配列.MmdecURKEI(gintUrtzM_Co) = .mdecURKEI * intSign
            gobjURTZ配列.MmdecURKEIS(gintUrtzM_Co) = .mdecURKEIS * intSign
            gobjURTZ配列.MmintNKUBN(gintUrtzM_Co) = .mintNKUBN
            gobjURTZ配列.MmdecNEBK(gintUrtzM_Co) = .mdecNEBK * intSign
            gobjURTZ配列.MmdecNEBKS(gintUrtzM_Co) = .mdecNEBKS * intSign
            gobjURTZ配列.MmdecSKEIANBN(gintUrtzM_Co) = .mdecSKEIANBN
            gobjURTZ配列.MmdecMIXANBN(gintUrtzM_Co) = .mdecMIXANBN
            gobjURTZ配列.MmdecTAXANBN(gintUrtzM_Co) = .mdecTAXANBN
            gobjURTZ配列.MmintKYKSO(gintUrtzM_Co) = .mintKYKSO
            gobjURTZ配列.MmintKYKSO1(gintUrtzM_Co) = .mintKYKSO1
            gobjURTZ配列.MmintUTIME(gintUrtzM_Co) = .mintUTIME
            gobjURTZ配列.MmintZKOSIN(gintUrtzM_Co) = .mintZKOSIN
            gobjURTZ配列.MmstrHINBAN(gintUrtzM_Co) = .mstrHINBAN
            gobjURTZ配列.MmintCOLONO(gintUrtzM_Co) = .mintCOLONO
            gobjURTZ配列.MmintSIZENO(gintUrtzM_Co) = .mintSIZENO
            gobjURTZ配列.MmintKISETU(gintUrtzM_Co) = .mintKISETU
            gobjURTZ配列.MmstrCOLOR(gintUrtzM_Co) = .mstrCOLOR
            gobjURTZ配列.MmstrSSIZE(gintUrtzM_Co) = .mstrSSIZE
            gobjURTZ配列.MmintTAXNO(gintUrtzM_Co) = .mintTAXNO
            gobjURTZ配列.MmdecTAXRATE(gintUrtzM_Co) = .mdecTAXRATE
            gobjURTZ配列.MmintTAXNO_D(gintUrtzM_Co) = .mintTAXNO_D
            gobjURTZ配列.MmdecTAXRATE_D(gintUrtzM_Co) = .mdecTAXRATE_D
            gobjURTZ配列.MmintSENDFLAG(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintPACKFLAG(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintPROMOTE(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintRMOM(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintSTORECD_MAIN(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintCHARGECB(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintDATEPAIED(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintAPPLYPOINT(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintCLASS(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintHINBAN_N(gintUrtzM_Co) = 0
            gobjURTZ配列.MmintCOLOR_N(gintUrtzM_Co) = 0
            ' Unless item setting 13 has flag 1, the responsible value copied from the line is
            ' replaced by entry 8 of CntHP.mcntHP_NAME; CLng raises an error if that text is not
            ' numeric.
            If gudt項目Data(13).intFlag <> 1 Then
                gobjURTZ配列.MmlngTANTO(gintUrtzM_Co) = CLng(CntHP.mcntHP_NAME(8))
            End If

            ' These batch totals use the same sign as the stored slot, so a negated line reduces
            ' them.
            gdecKOSU = gdecKOSU + (.mdecKOSU * intSign)
            gdecURKEIS = gdecURKEIS + (.mdecURKEIS * intSign)
            gdecNEBK = gdecNEBK + (.mdecNEBK * intSign)

            ' Rows.Find with two values needs Urtzt101Rows to have a primary key of tax rate then
            ' tax number; each distinct pair gets one accumulating row.
            drURTZ = Urtzt101Rows.Rows.Find(New Object() {.mdecTAXRATE, .mintTAXNO})
            If drURTZ Is Nothing Then
                ' A new row sets only its key columns, and the CDec reads below need the amount
                ' columns to start as numbers rather than DBNull.
                drURTZ = Urtzt101Rows.NewRow
                drURTZ.Item("TaxRate") = .mdecTAXRATE
                drURTZ.Item("TaxNo") = .mintTAXNO
                Urtzt101Rows.Rows.Add(drURTZ)
            End If

            ' Kubun 0 uses URKEI as the taxed base and kubun 1 uses URKEIS. In both, the tax is
            ' URKEIS minus URKEI: with URKEI 1000 and URKEIS 1100, kubun 0 adds 1000 to STAX_ALL
            ' and 100 to STAX.
            Select Case .mintTAXKUBN
                Case 0
                    gdecSTAX_ALL = gdecSTAX_ALL + (.mdecURKEI * intSign)
                    gdecSTAX = gdecSTAX + ((.mdecURKEIS - .mdecURKEI) * intSign)

                    drURTZ.Item("STaxedAmount") = CDec(drURTZ.Item("STaxedAmount")) + (.mdecURKEI * intSign)
                    drURTZ.Item("STax") = CDec(drURTZ.Item("STax")) + ((.mdecURKEIS - .mdecURKEI) * intSign)

                Case 1
                    gdecUTAX_ALL = gdecUTAX_ALL + (.mdecURKEIS * intSign)
                    gdecUTAX = gdecUTAX + ((.mdecURKEIS - .mdecURKEI) * intSign)

                    drURTZ.Item("UTaxedAmount") = CDec(drURTZ.Item("UTaxedAmount")) + (.mdecURKEIS * intSign)
                    drURTZ.Item("UTax") = CDec(drURTZ.Item("UTax")) + ((.mdecURKEIS - .mdecURKEI) * intSign)

                Case 2
                    ' Kubun 2 adds only its amount, with no tax figure. Any other kubun adds
                    ' nothing here, although its rate row has still been created.
                    gdecHTAX_ALL = gdecHTAX_ALL + (.mdecURKEI * intSign)

                    drURTZ.Item("HTaxedAmount") = CDec(drURTZ.Item("HTaxedAmount")) + (.mdecURKEI * intSign)
            End Select

            ' This counts every line processed whatever its tax kubun, separately from the slot
            ' counter.
            gintTouroku_Co = gintTouroku_Co + 1
        End With

    End Sub

End Class
