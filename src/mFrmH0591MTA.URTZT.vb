' Turns one sales entry, gudtURTZ(intLine), into a run of rows in the shared gobjURTZ配列 column
' arrays and writes one log line for it; it also releases the data files when a run ends. For each
' row, subURTZT_Set first calls SubURTZT_配列_Set1, which advances the shared gintUrtzT_Co counter
' and stamps creation data. It then either fills the key fields itself (the summary row) or calls
' SubURTZT_配列_Set2 for default key fields, and finally overwrites the kind code DKUBN and the
' amount columns. A local counter numbers the rows: one summary row, then one row per nonzero
' payment total (or a single row when they sum to zero), then one row per DataRow of Urtzt101Rows.
' Fnc実行後処理 closes whichever of the three streams are flagged open, runs Fnc実行後処理_Go, and deletes
' the input file only when that returns True.
Option Strict Off
Option Explicit On

Imports cntFkeyPanel86
Imports cntHaedPanel86
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section

Imports System.IO

Imports H0591MTA.ModH0591MTA
Imports H0591MTA.ModH0591MTA_Main


Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form


    '****************************************
    '　URTZT セット
    '****************************************
    Private Sub subURTZT_Set(ByVal intLine As Integer)
        ' Signed sum of the twenty payment totals KEI1 to KEI20; it only decides between one
        ' default row and one row per nonzero total.
        Dim decCreditKei As Decimal                         '各売上登録用
        ' Value written into TmintGYO; it is 1 for the summary row and goes up by one after every
        ' row written, so the rows of one entry are numbered 1, 2, 3 and so on without gaps.
        Dim intGyo As Integer = 1                           'URTZTの行数
        ' Always 1 or -1; it is applied to the KEI amounts and their sum, but not to the totals on
        ' the summary row.
        Dim intSign As Integer                              '負の倍率
        Dim strURTZ_MIX As String                           'ログ用
        ' Steps through Urtzt101Rows.Rows, giving one tax row per DataRow.
        Dim r As DataRow                                    'Urtzt101Rows用

        'ログ用
        strURTZ_MIX = ""

        '// add 20041126 0円処理
        'URTZ行ｶｳﾝﾄ
        intGyo = 1

        '----------------------------------------------
        '売上登録ファイルフィールドセット　00000
        '----------------------------------------------

        'URTZTの1行目(00000)はここで登録
        SubURTZT_配列_Set1()

        ' Only KUBN 2 together with a positive KOSU gives a negative multiplier; KUBN 2 with KOSU
        ' zero or below keeps 1. Example: KUBN 2, KOSU 3 and KEI1 500 write DATA1 as -500 on the
        ' DKUBN 1 row.
        If gudtURTZ(intLine).mintKUBN = 2 And gudtURTZ(intLine).mdecKOSU > 0 Then
            intSign = -1
        Else
            intSign = 1
        End If

        ' The summary row is filled here directly rather than through Set2, because it carries
        ' quantity, sales, discount and tax totals, not a single amount: DKUBN 0, DATA1 fixed at
        ' 1, and DATA2 to DATA4 and DATA7 to DATA11 from the module-level gdec values.
        gobjURTZ配列.TmintKAISYA(gintUrtzT_Co) = gintIni会社
        gobjURTZ配列.TmintSDATE(gintUrtzT_Co) = gudtURTZ(intLine).mintSDATE
        gobjURTZ配列.TmintTENPO(gintUrtzT_Co) = gudtURTZ(intLine).mintTENPO
        gobjURTZ配列.TmintREGNO(gintUrtzT_Co) = gudtURTZ(intLine).mintREGNO
        gobjURTZ配列.TmintKUBN(gintUrtzT_Co) = gudtURTZ(intLine).mintKUBN
        gobjURTZ配列.TmlngKYAKU(gintUrtzT_Co) = gudtURTZ(intLine).mlngKYAKU
        gobjURTZ配列.TmlngCCD(gintUrtzT_Co) = gudtURTZ(intLine).mlngCCD
        gobjURTZ配列.TmintDDATE(gintUrtzT_Co) = gudtURTZ(intLine).mintDDATE
        gobjURTZ配列.TmintDENP(gintUrtzT_Co) = gudtURTZ(intLine).mintDENP
        gobjURTZ配列.TmintGYO(gintUrtzT_Co) = intGyo
        ' When flag 13 of gudt項目Data is 1, the entry's own staff code is kept; otherwise the
        ' header panel's code is used, converted with CLng, so that value must be numeric.
        If gudt項目Data(13).intFlag = 1 Then
            gobjURTZ配列.TmlngTANTO(gintUrtzT_Co) = gudtURTZ(intLine).mlngTANTO
        Else
            gobjURTZ配列.TmlngTANTO(gintUrtzT_Co) = CLng(CntHP.mcntHP_NAME(8))      '担当者コード
        End If
        gobjURTZ配列.TmintKYKSO(gintUrtzT_Co) = gudtURTZ(intLine).mintKYKSO
        gobjURTZ配列.TmintUTIME(gintUrtzT_Co) = gudtURTZ(intLine).mintUTIME
        gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 0
        gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = 1
        ' These totals are read from module-level values rather than from gudtURTZ(intLine), so
        ' whatever those values hold when this method is called is what the summary row receives.
        gobjURTZ配列.TmDecDATA2(gintUrtzT_Co) = gdecKOSU
        gobjURTZ配列.TmDecDATA3(gintUrtzT_Co) = gdecURKEIS
        gobjURTZ配列.TmDecDATA4(gintUrtzT_Co) = gdecNEBK
        gobjURTZ配列.TmDecDATA7(gintUrtzT_Co) = gdecSTAX_ALL
        gobjURTZ配列.TmDecDATA8(gintUrtzT_Co) = gdecUTAX_ALL
        gobjURTZ配列.TmDecDATA9(gintUrtzT_Co) = gdecHTAX_ALL
        gobjURTZ配列.TmDecDATA10(gintUrtzT_Co) = gdecSTAX
        gobjURTZ配列.TmDecDATA11(gintUrtzT_Co) = gdecUTAX
        gobjURTZ配列.TmDecDATA12(gintUrtzT_Co) = 0
        gobjURTZ配列.TmDecDATA13(gintUrtzT_Co) = 0
        gobjURTZ配列.TmstrMEMO1(gintUrtzT_Co) = " "
        gobjURTZ配列.TmstrMEMO2(gintUrtzT_Co) = " "
        gobjURTZ配列.TmintSENDFLAG(gintUrtzT_Co) = 0

        intGyo = intGyo + 1

        '■■■■■■　Mod Start 消費税対応　■■■■■■■■■■■■■■■■■
        decCreditKei = gudtURTZ(intLine).mdecKEI1 + _
                    gudtURTZ(intLine).mdecKEI2 + _
                    gudtURTZ(intLine).mdecKEI3 + _
                    gudtURTZ(intLine).mdecKEI4 + _
                    gudtURTZ(intLine).mdecKEI5 + _
                    gudtURTZ(intLine).mdecKEI6 + _
                    gudtURTZ(intLine).mdecKEI7 + _
                    gudtURTZ(intLine).mdecKEI8 + _
                    gudtURTZ(intLine).mdecKEI9 + _
                    gudtURTZ(intLine).mdecKEI10 + _
                    gudtURTZ(intLine).mdecKEI11 + _
                    gudtURTZ(intLine).mdecKEI12 + _
                    gudtURTZ(intLine).mdecKEI13 + _
                    gudtURTZ(intLine).mdecKEI14 + _
                    gudtURTZ(intLine).mdecKEI15 + _
                    gudtURTZ(intLine).mdecKEI16 + _
                    gudtURTZ(intLine).mdecKEI17 + _
                    gudtURTZ(intLine).mdecKEI18 + _
                    gudtURTZ(intLine).mdecKEI19 + _
                    gudtURTZ(intLine).mdecKEI20

        ' The sign is applied before the zero test, but multiplying by -1 cannot change whether
        ' the sum is zero, so the branch chosen does not depend on it. Example: KEI1 1000 and KEI2
        ' -1000 sum to 0, so only the single default row is written even though two totals are
        ' nonzero.
        decCreditKei = decCreditKei * intSign
        If decCreditKei = 0 Then
            'sng計=0の時
            SubURTZT_配列_Set1()
            ' The row for a zero sum carries DKUBN 1 and the unsigned sales total gdecURKEIS
            ' instead of any KEI amount.
            SubURTZT_配列_Set2(intLine, intGyo)

            'URTZTのLoop1回目
            gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 1
            gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gdecURKEIS

            intGyo = intGyo + 1
            '■■■■■■　Mod E n d 消費税対応　■■■■■■■■■■■■■■■■■
        Else

            'URTZTのLoop1回目
            If gudtURTZ(intLine).mdecKEI1 <> 0 Then
                SubURTZT_配列_Set1()
                ' Set1 must run before Set2 because Set2 writes at the index that Set1 has just
                ' advanced to; in the other order Set2 would overwrite the previous row.
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 1
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI1 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00002
            '----------------------------------------------

            'URTZTのLoop2回目
            If gudtURTZ(intLine).mdecKEI2 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 2
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI2 * intSign
                ' Only total 2 also records the credit number and count, in DATA2 and DATA3, which
                ' Set2 had set to 0.
                gobjURTZ配列.TmDecDATA2(gintUrtzT_Co) = gudtURTZ(intLine).mintCredit_No
                gobjURTZ配列.TmDecDATA3(gintUrtzT_Co) = gudtURTZ(intLine).mintCredit_Kai

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00003
            '----------------------------------------------

            'URTZTのLoop3回目
            If gudtURTZ(intLine).mdecKEI3 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 3
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI3 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00004
            '----------------------------------------------

            'URTZTのLoop4回目
            If gudtURTZ(intLine).mdecKEI4 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 4
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI4 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00005
            '----------------------------------------------

            'URTZTのLoop5回目
            If gudtURTZ(intLine).mdecKEI5 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 5
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI5 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00006
            '----------------------------------------------

            'URTZTのLoop6回目
            If gudtURTZ(intLine).mdecKEI6 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 6
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI6 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00007
            '----------------------------------------------

            'URTZTのLoop7回目
            If gudtURTZ(intLine).mdecKEI7 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 7
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI7 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00008
            '----------------------------------------------

            'URTZTのLoop8回目
            If gudtURTZ(intLine).mdecKEI8 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 8
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI8 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00009
            '----------------------------------------------

            'URTZTのLoop9回目
            If gudtURTZ(intLine).mdecKEI9 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 9
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI9 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00010
            '----------------------------------------------

            'URTZTのLoop10回目
            If gudtURTZ(intLine).mdecKEI10 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 10
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI10 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00011
            '----------------------------------------------

            'URTZTのLoop11回目
            If gudtURTZ(intLine).mdecKEI11 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 11
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI11 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00012
            '----------------------------------------------

            'URTZTのLoop12回目
            If gudtURTZ(intLine).mdecKEI12 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 12
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI12 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00013
            '----------------------------------------------

            'URTZTのLoop13回目
            If gudtURTZ(intLine).mdecKEI13 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 13
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI13 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00014
            '----------------------------------------------

            'URTZTのLoop14回目
            If gudtURTZ(intLine).mdecKEI14 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 14
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI14 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00015
            '----------------------------------------------

            'URTZTのLoop15回目
            If gudtURTZ(intLine).mdecKEI15 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 15
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI15 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00016
            '----------------------------------------------

            'URTZTのLoop16回目
            If gudtURTZ(intLine).mdecKEI16 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 16
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI16 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00017
            '----------------------------------------------

            'URTZTのLoop17回目
            If gudtURTZ(intLine).mdecKEI17 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 17
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI17 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00018
            '----------------------------------------------

            'URTZTのLoop18回目
            If gudtURTZ(intLine).mdecKEI18 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 18
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI18 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00019
            '----------------------------------------------

            'URTZTのLoop19回目
            If gudtURTZ(intLine).mdecKEI19 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 19
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI19 * intSign

                intGyo = intGyo + 1
            End If

            '----------------------------------------------
            '売上登録ファイルフィールドセット　00020
            '----------------------------------------------

            'URTZTのLoop20回目
            If gudtURTZ(intLine).mdecKEI20 <> 0 Then
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 20
                ' Total 20 is the last payment kind; any tax rows below continue the same line
                ' numbering.
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI20 * intSign

                intGyo = intGyo + 1
            End If
        End If
        ' Every DataRow of Urtzt101Rows adds a DKUBN 101 row whichever branch ran above, and an
        ' empty table adds none. Columns are read by name and converted with CDec, so a missing
        ' column or a DBNull or non-numeric value raises an exception partway through, after
        ' earlier rows of this entry are already in the arrays.
        For Each r In Urtzt101Rows.Rows
            SubURTZT_配列_Set1()
            SubURTZT_配列_Set2(intLine, intGyo)
            gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 101
            gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = CDec(r("TaxRate"))
            gobjURTZ配列.TmDecDATA2(gintUrtzT_Co) = CDec(r("TaxNo"))
            gobjURTZ配列.TmDecDATA3(gintUrtzT_Co) = CDec(r("STaxedAmount"))
            gobjURTZ配列.TmDecDATA4(gintUrtzT_Co) = CDec(r("UTaxedAmount"))
            gobjURTZ配列.TmDecDATA5(gintUrtzT_Co) = CDec(r("STax"))
            gobjURTZ配列.TmDecDATA6(gintUrtzT_Co) = CDec(r("UTax"))
            gobjURTZ配列.TmDecDATA7(gintUrtzT_Co) = CDec(r("HTaxedAmount"))

            intGyo = intGyo + 1
        Next

        ' The log holds only the entry's key fields, each formatted with "#0" so it prints as a
        ' plain integer with no grouping, and each ends with a comma. Example: TENPO 12 appends
        ' "店舗:12,".
        strURTZ_MIX = strURTZ_MIX & "処理日付:" & Format(gudtURTZ(intLine).mintSDATE, "#0") & ","
        strURTZ_MIX = strURTZ_MIX & "店舗:" & Format(gudtURTZ(intLine).mintTENPO, "#0") & ","
        strURTZ_MIX = strURTZ_MIX & "レジ番号:" & Format(gudtURTZ(intLine).mintREGNO, "#0") & ","
        strURTZ_MIX = strURTZ_MIX & "区分:" & Format(gudtURTZ(intLine).mintKUBN, "#0") & ","
        strURTZ_MIX = strURTZ_MIX & "伝票番号:" & Format(gudtURTZ(intLine).mintDENP, "#0") & ","
        ' The prefix is prepended only after all the fields are joined, so it comes first in the
        ' line.
        strURTZ_MIX = "売上登録," & strURTZ_MIX
        ' One log line is written per entry, after all of its rows, not one per row.
        gobjCommDB.psbログ出力(strURTZ_MIX)
    End Sub

    '****************************************
    '　URTZT 配列Set１
    '****************************************
    Private Sub SubURTZT_配列_Set1()

        '初期化
        gintUrtzT_Co = gintUrtzT_Co + 1
        ' gintUrtzT_Co is advanced before anything is written, so after this returns it indexes
        ' the row just started, and the callers keep writing at that same index.
        With gobjURTZ配列
            ' The creation date and time are taken from Now and assigned as formatted strings
            ' (yyyyMMdd and HHmmss) with no explicit conversion, which Option Strict Off permits.
            .TmintSETDATE(gintUrtzT_Co) = Format(Now(), "yyyyMMdd")
            ' A new row starts with change and delete dates of 0.
            .TmintHENDATE(gintUrtzT_Co) = 0
            .TmintDELDATE(gintUrtzT_Co) = 0
            .TmintKOSDATE(gintUrtzT_Co) = Format(Now(), "yyyyMMdd")
            .TmintKOSTIME(gintUrtzT_Co) = Format(Now(), "HHmmss")
            ' Terminal, program ID and priority sequence come from shared state, so all rows
            ' written in the same call carry the values current at that time.
            .TmintTNMTNO(gintUrtzT_Co) = gintIni端末
            .TmstrPGMID(gintUrtzT_Co) = gstrPGMID
            .TmintPRSEQ(gintUrtzT_Co) = gobjCommDB.mintUritzSEQ_888    '売上優先
            .TmintPRMODE(gintUrtzT_Co) = 1                      '処理区分
        End With
    End Sub

    '****************************************
    '　URTZT 配列Set２
    '****************************************
    Private Sub SubURTZT_配列_Set2(ByVal intLine As Integer, ByVal intGyo As Integer)

        ' Copies the entry-level key fields from gudtURTZ(intLine) and resets the value columns it
        ' touches to defaults (DKUBN 1, DATA1 the sales total, the others 0, memos a single
        ' space), so each caller overwrites only what differs for its row kind.
        With gobjURTZ配列
            .TmintKAISYA(gintUrtzT_Co) = gintIni会社
            .TmintSDATE(gintUrtzT_Co) = gudtURTZ(intLine).mintSDATE
            .TmintTENPO(gintUrtzT_Co) = gudtURTZ(intLine).mintTENPO
            .TmintREGNO(gintUrtzT_Co) = gudtURTZ(intLine).mintREGNO
            .TmintKUBN(gintUrtzT_Co) = gudtURTZ(intLine).mintKUBN
            .TmlngKYAKU(gintUrtzT_Co) = gudtURTZ(intLine).mlngKYAKU
            .TmlngCCD(gintUrtzT_Co) = gudtURTZ(intLine).mlngCCD
            .TmintDDATE(gintUrtzT_Co) = gudtURTZ(intLine).mintDDATE
            .TmintDENP(gintUrtzT_Co) = gudtURTZ(intLine).mintDENP
            ' The line number is passed in because Set2 keeps no count of its own; the caller owns
            ' intGyo.
            .TmintGYO(gintUrtzT_Co) = intGyo
            ' Same staff-code rule as the summary row, using the same flag and header panel value.
            If gudt項目Data(13).intFlag = 1 Then
                .TmlngTANTO(gintUrtzT_Co) = gudtURTZ(intLine).mlngTANTO
            Else
                .TmlngTANTO(gintUrtzT_Co) = CLng(CntHP.mcntHP_NAME(8))      '担当者コード
            End If
            .TmintKYKSO(gintUrtzT_Co) = gudtURTZ(intLine).mintKYKSO
            .TmintUTIME(gintUrtzT_Co) = gudtURTZ(intLine).mintUTIME
            .TmintDKUBN(gintUrtzT_Co) = 1
            .TmDecDATA1(gintUrtzT_Co) = gdecURKEIS                       '売上計
            .TmDecDATA2(gintUrtzT_Co) = 0
            .TmDecDATA3(gintUrtzT_Co) = 0
            .TmDecDATA4(gintUrtzT_Co) = 0
            .TmDecDATA7(gintUrtzT_Co) = 0
            .TmDecDATA8(gintUrtzT_Co) = 0
            .TmDecDATA9(gintUrtzT_Co) = 0
            .TmDecDATA10(gintUrtzT_Co) = 0
            .TmDecDATA11(gintUrtzT_Co) = 0
            .TmDecDATA12(gintUrtzT_Co) = 0
            .TmDecDATA13(gintUrtzT_Co) = 0
            ' Memos are set to a single space, not an empty string, matching the summary row.
            .TmstrMEMO1(gintUrtzT_Co) = " "
            .TmstrMEMO2(gintUrtzT_Co) = " "
            .TmintSENDFLAG(gintUrtzT_Co) = 0
        End With

    End Sub


    '********************************************************************************
    '*  処理概要/* 実行後処理（正常・異常終了時の最後にコールされます）
    '*  パラメータ説明/ 
    '*  備考/ 
    '********************************************************************************
    Private Function Fnc実行後処理() As Boolean
        ' The result starts as True and turns False only when Fnc実行後処理_Go fails; exceptions from
        ' Close or Delete are not caught here and reach the caller.
        Fnc実行後処理 = True

        ' Each stream is closed only when its flag marks it open, and the flag is cleared right
        ' afterwards, so a second call does not close the same stream again.
        If gblnRead_File_Lock Then
            '何かファイルOpen/Lock処理を追加されておられる場合

            'データファイルClose
            Fs_READ.Close()

            gblnRead_File_Lock = False
        End If


        ' The OK and NG streams follow the same flag rule as the read stream, each independently.
        If gblnOK_File_Lock Then

            Fs_OK.Close()

            gblnOK_File_Lock = False
        End If


        If gblnNG_File_Lock Then

            Fs_NG.Close()

            gblnNG_File_Lock = False
        End If


        ' The follow-up step runs only after all three streams are closed, and the input file is
        ' deleted only when that step returns True; on failure the file is left in place.
        If Fnc実行後処理_Go() Then

            'ファイル削除
            Dim deleteFile As New System.IO.FileInfo(gstrReadFile)
            ' Fs_READ was closed above when its flag was set, so this process no longer holds the
            ' file through that stream; FileInfo.Delete does nothing if the file does not exist.
            deleteFile.Delete()

        Else
            ' Failure is reported only through the return value; no stream is reopened.
            Fnc実行後処理 = False
        End If
    End Function

End Class
