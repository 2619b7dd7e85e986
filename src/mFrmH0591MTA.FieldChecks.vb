' Checks the input and output files for an import run and validates one CSV record at a time into
' the gudtURTZ array. FncFile_Check counts the records in the read file and then holds the read
' file open, along with the OK and NG files when they exist, setting a lock flag for each.
' FncCSV_Data_処理 splits a line, matches each column to a configured field by its intColam, and
' passes the value to FncCSV_Data_Check_Main. That method applies the empty, numeric, zero and
' length rules in that order. Failures are written through FncCSV_Data_Set into error slots 90, 91
' and 92, and each record adds to one of three counters.
Imports System.IO
Imports System.Text

Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

    '****************************************************************************************
    '*　機能      ：P-Ｆile読込みＣＨＥＣＫ
    '*
    '*　返り値    ：True    : 取込み処理開始
    '*              False   : 取込み処理出来ない
    '*
    '*　機能      ：取込Fileのある事を確認して読込に移る
    '*
    '*　備考      ：
    '*
    '****************************************************************************************
    Private Function FncFile_Check() As Boolean
        Dim Read_File As StreamReader
        Dim Wk_line As String
        Dim LineCntr As Integer

        FncFile_Check = True

        If File.Exists(gstrReadFile) Then
            Try
                ' Opening with ReadWrite and closing at once tests whether another process holds
                ' the file; if it does, the exception goes to the "in use" branch.
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                Fs_READ.Close()

                '   レコード数
                Read_File = New StreamReader(gstrReadFile, System.Text.Encoding.Default)
                ' Lines are counted by reading until Peek returns -1, and their text is thrown
                ' away.
                LineCntr = 0
                Do While Read_File.Peek <> -1
                    LineCntr = LineCntr + 1
                    Wk_line = Read_File.ReadLine()
                Loop

                ' Each flag takes one line off the count, so 10 physical lines with both flags set
                ' give 8.
                If gint1LineFlag > 0 Then
                    LineCntr = LineCntr - 1
                End If

                If gint2LineFlag > 0 Then
                    LineCntr = LineCntr - 1
                End If

                Read_File.Close()

                ' The file is opened again after the reader closes, and Fs_READ keeps it open;
                ' gblnRead_File_Lock records that this stream is now held.
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                gblnRead_File_Lock = True

                ' The count is shown with thousands separators, so 1234 shows as "1,234";
                ' gintRead_Max keeps the same adjusted number.
                lblRead_Co.Text = Format(LineCntr, "#,##0")
                gintRead_Max = LineCntr
                lblRead_Co.Refresh()
            Catch Exp As Exception
                ' Interactive runs show a message box and also log it; automatic runs only log.
                If gblnAutoRun = False Then
                    MsgBox("読込ファイルは使用中です。")
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                End If
                FncFile_Check = False
                Exit Function
            End Try
        Else
            If gblnAutoRun = False Then
                MsgBox("処理対象はありませんでした。")
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            End If
            FncFile_Check = False
            Exit Function
        End If

        '正常File
        If FncFile_Check AndAlso File.Exists(gstrOKFile) Then
            Try
                Fs_OK = File.Open(gstrOKFile, FileMode.Open, FileAccess.ReadWrite)
                gblnOK_File_Lock = True
            Catch Exp As Exception
                If gblnAutoRun = False Then
                    MsgBox("正常読込ファイルは使用中です。")
                    gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                End If
                FncFile_Check = False
                Exit Function
            End Try
        End If

        'エラーFile
        If FncFile_Check AndAlso File.Exists(gstrNGFile) Then
            Try
                Fs_NG = File.Open(gstrNGFile, FileMode.Open, FileAccess.ReadWrite)
                gblnNG_File_Lock = True
            Catch Exp As Exception
                If gblnAutoRun = False Then
                    MsgBox("エラーファイルは使用中です。")
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                Else
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                End If
                FncFile_Check = False
                Exit Function
            End Try
        End If

    End Function

    '****************************************************************************************
    '*　機能      ：CSV ﾌｧｲﾙの読込(１行)、ﾁｪｯｸ処理
    '*
    '*　返り値    ：True    : 正常
    '*              False   : 異常
    '*
    '*　機能      ：カンマにてレコードを分割し読込処理を行う
    '*
    '*　備考      ：
    '*
    '****************************************************************************************
    Private Function FncCSV_Data_処理(ByVal strData As String, ByVal intLine As Integer) As Boolean

        Dim strStr() As String
        Dim intColCtr As Integer
        Dim intXmlCtr As Integer

        FncCSV_Data_処理 = True

        'カンマ区切りにて分割
        strStr = Split(strData, ",")

        ' A line with fewer fields than gintMaxColumn is rejected, with "9" in slot 92 and the
        ' count in slot 91, for example "全体長(5)". Fields past gintMaxColumn are never read.
        If strStr.Length < gintMaxColumn Then
            Call FncCSV_Data_Set(intLine, 92, "9")
            Call FncCSV_Data_Set(intLine, 91, "全体長(" & strStr.Length & ")")
            FncCSV_Data_処理 = False
        Else
            ' Fixed values are set before any column is checked. mintSDATE is today's date as a
            ' yyyyMMdd integer, and mintDDATE copies it.
            With gudtURTZ(intLine)
                .mintSDATE = CInt(Format(Now(), "yyyyMMdd"))
                .mintTENPO = gintIni店舗
                .mintREGNO = 909
                .mintKUBN = 1
                .mintDDATE = .mintSDATE
                .mlngKYAKU = 0
            End With

            ' For each column, field definitions 2 to 150 are scanned for entries with intFlag 1
            ' and a 1-based intColam that matches this column. Double quotes are removed before
            ' the check, and the first failure ends both loops, so later columns are not stored.
            For intColCtr = 0 To gintMaxColumn - 1
                For intXmlCtr = 2 To 150
                    If gudt項目Data(intXmlCtr).intFlag = 1 Then
                        If gudt項目Data(intXmlCtr).intColam = intColCtr + 1 Then
                            If FncCSV_Data_Check_Main(intLine, intXmlCtr, Replace(strStr(intColCtr), """", "")) = False Then
                                FncCSV_Data_処理 = False
                                Exit For
                            End If
                        End If
                    End If
                Next intXmlCtr
                If FncCSV_Data_処理 = False Then
                    Exit For
                End If
            Next
        End If

        ' The record is counted by mintERR rather than by this function's return value.
        If gudtURTZ(intLine).mintERR = 0 Then
            With gobjSyohn
                Call .sub商品_Clear_All()
                Call subSyohn_Data_GET(intLine)
            End With

            '税区分
            If gudt項目Data(18).intCheck = 0 Then
                gudtURTZ(intLine).mintTAXKUBN = 1
            ElseIf gudtURTZ(intLine).mintTAXKUBN = 9 OrElse gudtURTZ(intLine).mlngJAN = 0 Then
                Call subBUMON_Data_GET(intLine)
            End If

            Call subDKINUKIN_SYORI(intLine)

            '正常件数
            gintOK_Co = gintOK_Co + 1
        Else
            'ｴﾗｰ件数ｶｳﾝﾄ
            If gudtURTZ(intLine).mintERR = 1 Then
                gintOKNG_Co = gintOKNG_Co + 1
            Else
                gintNG_Co = gintNG_Co + 1
            End If
        End If

    End Function

    '****************************************************************************************
    '*　機能      ：共通ＣＳＶチェック処理
    '*　返り値    ：True    : 正常
    '*              False   : 異常
    '*
    '*　機能      ：
    '*
    '*　備考      ：
    '*
    '****************************************************************************************
    Private Function FncCSV_Data_Check_Main(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean
        Dim strNAME As String

        Dim intByte As Integer
        Dim intNull As Integer
        Dim intNumeric As Integer
        Dim intZero As Integer

        FncCSV_Data_Check_Main = True

        strNAME = Trim(gudt項目Data(intXml).strName)

        intNumeric = gudt項目Data(intXml).intNumeric
        intZero = gudt項目Data(intXml).intZero
        intByte = gudt項目Data(intXml).intByte
        intNull = gudt項目Data(intXml).intNull

        ' An empty value gets a default when intNull is 0: " " for text or "0" for a number.
        ' Otherwise it fails with the "(Nu)" suffix.
        If strData = vbNullString Then
            If intNull = 0 Then '空白はなし
                If intNumeric = 0 Then '文字
                    strData = " "
                Else '数値
                    strData = "0"
                End If
                Call FncCSV_Data_Set(intLine, intXml, strData)
            Else  '空白はエラー
                Call FncCSV_Data_Set(intLine, 90, "1")
                Call FncCSV_Data_Set(intLine, 91, strNAME & "(Nu)")
                FncCSV_Data_Check_Main = False
                Exit Function
            End If
        ElseIf FncNumeric_check(strData, intNumeric) = True Then
            If FncZero_check(strData, intZero, intNumeric) = True Then
                If FncByte_check(strData, intByte, intNumeric) = True Then
                    Call FncCSV_Data_Set(intLine, intXml, strData)
                Else
                    Call FncCSV_Data_Set(intLine, 90, "1")
                    Call FncCSV_Data_Set(intLine, 91, strNAME & "(B)")
                    FncCSV_Data_Check_Main = False
                End If
            Else
                Call FncCSV_Data_Set(intLine, 90, "1")
                Call FncCSV_Data_Set(intLine, 91, strNAME & "(Z)")
                FncCSV_Data_Check_Main = False
            End If
        Else
            Call FncCSV_Data_Set(intLine, 90, "1")
            Call FncCSV_Data_Set(intLine, 91, strNAME & "(N)")
            FncCSV_Data_Check_Main = False
        End If

    End Function

    '****************************************************************************************
    '*　機能      ：数値ﾁｪｯｸ処理
    '*　返り値    ：True    : 正常
    '*              False   : 異常
    '*
    '*　機能      ：
    '*
    '*　備考      ：
    '*
    '****************************************************************************************
    Private Function FncNumeric_check(ByVal strData As String, ByVal intNumeric As Integer) As Boolean

        FncNumeric_check = True

        ' Only fields with intNumeric 1 are tested here; text fields always pass.
        If intNumeric = 1 Then
            If IsNumeric(strData) = False Then
                FncNumeric_check = False
            End If
        End If

    End Function

    Private Function FncZero_check(ByVal strData As String, ByVal intZero As Integer, ByVal intNumeric As Integer) As Boolean

        FncZero_check = True

        'ゼロチェック
        If intNumeric = 1 Then
            If intZero = 1 Then
                ' CLng rounds before the comparison, so "0.4" becomes 0 and fails when intZero is
                ' 1.
                If CLng(strData) = 0 Then
                    FncZero_check = False
                End If
            End If
        End If
    End Function

    Private Function FncByte_check(ByVal strData As String, ByVal intByte As Integer, ByVal intnumeric As Integer) As Boolean

        FncByte_check = True

        ' For text, intByte is a Shift_JIS byte limit, so a limit of 4 allows "ABCD" but only two
        ' full-width characters. For numbers it is a digit count: intByte 3 gives a maximum of
        ' 999, so "1000" fails.
        If intnumeric = 0 Then
            If Shift_JIS.GetByteCount(strData) > intByte Then
                FncByte_check = False
            End If
        Else
            If CLng(strData) > CLng((10 ^ intByte) - 1) Then
                FncByte_check = False
            End If
        End If
    End Function
End Class
