' Exports rows flagged with errors to a CSV, and reads and validates an import file into the
' gudtURTZ array. FncCSV読込処理 is the entry point. It releases the import file, rejects the file if
' any data row is dated on or before the lock date, and then calls FncCSV読込処理_GO. That routine
' parses each row and then groups the rows into slips in SubITEM_SEQ_Set, giving them slip and
' line numbers and marking duplicates. Counts and the progress display are kept in form labels and
' globals that the other routines read, such as lblRead_Co for the row count. FncTanakan_Up_Go
' then turns the distinct non-zero JANs of the accepted rows into a delete-and-insert on
' gobjTANAKAN配列.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Public Class mFrmH0591MTA
	Inherits System.Windows.Forms.Form

#Region "CSV書込処理1月"
	''' <summary>
	''' Writes one CSV line per gudtURTZ entry whose mintERR is non-zero. Each line holds the index,
	''' sale date, store, register, slip, line, JAN, error label and the stored error text, with a
	''' trailing comma. It returns False as soon as one write fails, leaving the rest unwritten.
	''' </summary>
	Private Function fncCSV_Write_Item() As Boolean
		Dim cntFor As Integer
		Dim strDATA As String
		
		'戻り値
		fncCSV_Write_Item = True
		
		cntFor = 0
		
		'プログレスバー(最大値)
        CntFP.mcntFPintPbar(0) = gudtURTZ.Length - 1
		'プログレスバー(値)
        CntFP.mcntFPintPbar(1) = 0
		'メッセージ表示
        CntFP.cntsubFP_Disp(6)
		
        ' Index 0 is never read; data rows start at 1, matching the numbering used when the file
        ' is read.
        For cntFor = 1 To gudtURTZ.Length - 1
            With gudtURTZ(cntFor)
                'エラーデータか確認
                strDATA = ""
                ' Both kinds of error are exported: 9 (duplicates and rejected rows) and any other
                ' non-zero code.
                If .mintERR <> 0 Then
                    '問題のシーケンスID
                    strDATA = strDATA & Format(cntFor, "#0") & ","
                    '売上日（日付）
                    strDATA = strDATA & Format(.mintSDATE, "#0") & ","
                    '店舗id
                    strDATA = strDATA & Format(.mintTENPO, "#0") & ","
                    '登録
                    strDATA = strDATA & Format(.mintREGNO, "#0") & ","
                    '伝票番号
                    strDATA = strDATA & Format(.mintDENP, "#0") & ","
                    '行
                    strDATA = strDATA & Format(.mintGYO, "#0") & ","
                    'JAN
                    strDATA = strDATA & Format(.mlngJAN, "#0") & ","
                    ' Only code 9 gets the 未処理 label; every other non-zero code is written as
                    ' 処理エラー.
                    If .mintERR = 9 Then
                        strDATA = strDATA & "未処理エラー,"
                    Else
                        strDATA = strDATA & "処理エラー,"
                    End If
                    '取込時エラーを書く
                    strDATA = strDATA & .mstrErr & ","
                    ' A failed write stops the export at once. The progress bar stays where it was
                    ' and the caller gets False.
                    If FncCSV_Write(strDATA) = False Then
                        fncCSV_Write_Item = False
                        Exit Function
                    End If
                    '値セット
                    CntFP.mcntFPintPbar(1) = cntFor
                    CntFP.cntsubFP_Disp(6)
                End If
            End With
        Next 

        ' After a completed For loop cntFor is one past the upper bound. With Length 11 it ends at
        ' 11, so 10 fills the bar to its maximum. With Length 1 the loop never runs and the value
        ' is 0.
        CntFP.mcntFPintPbar(1) = cntFor - 1
        CntFP.cntsubFP_Disp(6)

		CntFP.Refresh()
	End Function
	
	
	
	'''------------------------------------------------------------------------------------
	'''　機能：ＣＳＶファイル書き込み処理
	'''　戻値：False=エラー、    True=正常
	'''------------------------------------------------------------------------------------
	Private Function FncCSV_Write(ByVal strData As String) As Boolean
		'戻り値
		FncCSV_Write = True
		
		With gobjCommDB
			' The program id and True are passed through unchanged. Only the Boolean result of the
			' write is used here.
			If .pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
			Else
				' The error text is shown only when message 20/20 could be fetched. The write
				' failure is reported as False either way.
				If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
				End If
				FncCSV_Write = False
				Exit Function
			End If
		End With
	End Function
#End Region
	
	'''---------------------------------------------------------------------------------------
	'''　機能：データファイル読込処理
	'''---------------------------------------------------------------------------------------
	Private Function FncCSV読込処理() As Boolean
        ' Drives the whole import: choose the error mode, check the file, check the lock date,
        ' parse, show the counts, then re-lock the file. Every exit passes through PROC_EXIT so
        ' the progress message is always cleared.
        Dim blnRtnCd As Boolean

        '戻り値
        Dim RtnVal As Boolean = True

        With CntFP
            .mcntFPstrMsg = "ＣＳＶファイル読込処理中です。"
            .cntsubFP_Disp(5)
            .Refresh()
        End With
        gobjCommDB.psbログ出力("読込処理開始しました。")


        '読み込みＦｉｌｅ　Check

        '不正データまで取り込むの場合
        If rbnERROff.Checked = True Then
            ' 9 is used when the 不正データ option is off, otherwise 1. The routines that mark rows
            ' read this global to decide the error code.
            gintERRType = 9
        Else
            gintERRType = 1
        End If

        If FncFile_Check() Then
            ' The check leaves Fs_READ open. It is closed here so that the StreamReaders in
            ' JudgeLockDate and FncCSV読込処理_GO can open the same file, and it is reopened after a
            ' successful read.
            Fs_READ.Close()


            '移動ロック日チェック
            'ロックマスタ（移動　SDATE)に設定されている最大の日付（A)より前の日付の全伝票データが含まれたデータの場合
            If JudgeLockDate() = False Then
                ' gintLockDate is an integer shown through the "0000/00/00" mask, so its digits
                ' are laid out as a slashed date.
                Dim strMsg As String = "移動ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前のデータが含まれています。取り込みできません。"
                MessageBox.Show(strMsg, "確認", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                gobjCommDB.psbログ出力("移動ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前のデータが含まれています。")
                RtnVal = False
                ' The stream was already closed above, so only the flag is cleared. This lets the
                ' cleanup branch of a later call skip a second Close.
                gblnRead_File_Lock = False
                GoTo PROC_EXIT
            End If
            blnRtnCd = FncCSV読込処理_GO()
            ' A file of another kind ends the read here: nothing is counted and the file stays free.
            If blnRtnCd = False Then
                gblnRead_File_Lock = False
                RtnVal = False
                GoTo PROC_EXIT
            End If

            ' These totals come from SubITEM_SEQ_Set's recount. Only the OK and NG totals are
            ' logged.
            lblOK_Co.Text = Format(gintOK_Co, "#0")
            lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
            lblNG_CO.Text = Format(gintNG_Co, "#0")
            gobjCommDB.psbログ出力("読込処理正常件数 ," & Format(gintOK_Co, "#0") & "件")
            gobjCommDB.psbログ出力("読込処理未処理エラー件数 ," & Format(gintNG_Co, "#0") & "件")

            ' File.Open with this overload uses no sharing, so the import file stays exclusively
            ' held until another path closes Fs_READ.
            Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
            gblnRead_File_Lock = True
        Else
            ' On a failed file check, each stream whose flag is set is closed and the flag
            ' cleared. This way a later call never closes a stream twice.
            If gblnRead_File_Lock = True Then
                Fs_READ.Close()
                gblnRead_File_Lock = False
            End If
            If gblnOK_File_Lock = True Then
                Fs_OK.Close()
                gblnOK_File_Lock = False
            End If
            If gblnNG_File_Lock = True Then
                Fs_NG.Close()
                gblnNG_File_Lock = False
            End If
            RtnVal = False
            GoTo PROC_EXIT

        End If

' Both the lock-date and the parse failures jump here, so the progress message is cleared on every
' path.
PROC_EXIT:
        With CntFP
            .mcntFPstrMsg = ""
            .cntsubFP_Disp(5)
            .Refresh()
        End With

        Return RtnVal


    End Function

    '''------------------------------------------------------------------------------------
    '''　機能：取込データの移動ロック日チェック
    '''　戻値：False=エラー、  True=正常
    '''------------------------------------------------------------------------------------
    Private Function JudgeLockDate() As Boolean
        ' Scans the import file line by line and returns False at the first row that CheckLockDate
        ' rejects. Header lines are skipped by the same flags the parser uses.
        Dim RtnCd As Boolean = True

        '読込み（ファイルＯＰＥＮ）
        Dim sr As New StreamReader(gstrReadFile, System.Text.Encoding.Default)

        '1行読込む（項目行）
        Dim IntCnt As Integer = 0
        While sr.Peek() <> -1
            Dim strLine As String = sr.ReadLine()
            IntCnt += 1

            If IntCnt = 1 Then
                If gint1LineFlag + gint2LineFlag = 0 Then
                    If CheckLockDate(strLine) = False Then RtnCd = False
                End If

            ElseIf IntCnt = 2 Then
                If gint1LineFlag + gint2LineFlag <= 1 Then
                    If CheckLockDate(strLine) = False Then RtnCd = False
                End If

            ElseIf IntCnt > 2 Then
                If CheckLockDate(strLine) = False Then RtnCd = False
            End If

            ' Once one row fails, the rest of the file is not read.
            If RtnCd = False Then Exit While
        End While


        'ファイルクローズ
        sr.Close()

        Return RtnCd
    End Function
    '''------------------------------------------------------------------------------------
    '''　機能：取込データの移動ロック日チェック（１行単位チェック）
    '''　戻値：False=エラー、　True=正常
    '''------------------------------------------------------------------------------------
    Private Function CheckLockDate(ByVal strData As String) As Boolean
        ' Rejects a row when either the move date or the transfer date column is on or before
        ' gintLockDate. Each check runs only if its column is configured, the row is long enough,
        ' its enable flag is set and gintLockDate is positive.
        Dim RtnCd As Boolean = True

        Try
            Dim strUri_Data() As String
            ' Fields are split on plain commas, so a quoted field holding a comma shifts every
            ' later column.
            strUri_Data = Split(strData, ",")
            '移動日(YYYY/MM/DD)によるエラーチェック
            If gudt項目Data(2).intColam <> 0 And strUri_Data.Length >= gudt項目Data(2).intColam Then
                If gblnEnableLockDate_SDate = True AndAlso gintLockDate > 0 Then
                    ' Val turns a non-numeric field into 0. Any positive lock date is then not
                    ' smaller, so such a row is rejected. A value equal to the lock date is also
                    ' rejected.
                    If CInt(Val(strUri_Data(gudt項目Data(2).intColam - 1))) <= gintLockDate Then
                        RtnCd = False   'チェックＮＧ
                    End If
                End If
            End If

            '伝票転記日(YYYY/MM/DD)によるエラーチェック
            If gudt項目Data(9).intColam <> 0 And strUri_Data.Length >= gudt項目Data(9).intColam Then
                If gblnEnableLockDate_DDate = True AndAlso gintLockDate > 0 Then
                    If CInt(Val(strUri_Data(gudt項目Data(9).intColam - 1))) <= gintLockDate Then
                        RtnCd = False   'チェックＮＧ
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any conversion failure, such as CInt overflowing on a very long number, counts as a
            ' rejected row.
            RtnCd = False   'チェックＮＧ
        End Try

        Return RtnCd
    End Function
    ''' <summary>
    ''' Parses every data line into gudtURTZ through FncCSV_Data_処理, numbering data rows from 1 with
    ''' intJ. It then runs SubITEM_SEQ_Set and shows the counts. It returns False only when the
    ''' first line's kind field does not match gstr種別.
    ''' </summary>
    Private Function FncCSV読込処理_GO() As Boolean
        '戻り値
        Dim RtnVal As Boolean = True

        Dim strData As String
        Dim strUri_Data() As String

        '読込み（ファイルＯＰＥＮ）
        Dim sr As New StreamReader(gstrReadFile, System.Text.Encoding.Default)

        '1行読込む（項目行）
        Dim IntCnt As Integer = 0
        gintOK_Co = 0
        gintOKNG_Co = 0
        gintNG_Co = 0
        Dim intJ As Integer
        intJ = 0	'書き込み用カウント
        ' ReDim without Preserve discards the previous import, so every slot starts with default
        ' values. The array holds gintRead_Max rows after slot 0, and a file with more data rows
        ' than that would index past the end.
        ReDim gudtURTZ(0)
        ReDim gudtURTZ(gintRead_Max)

        ' The bar maximum is the row count already shown in lblRead_Co. The string is converted
        ' implicitly under Option Strict Off.
        CntFP.mcntFPintPbar(0) = Trim(lblRead_Co.Text)
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        CntFP.Refresh()

        While sr.Peek() <> -1

            strData = sr.ReadLine()
            strUri_Data = Split(strData, ",")

            'ヘッダー行が１行
            '２行のチェックは必要ない
            IntCnt += 1

            If IntCnt = 1 Then
                ' The kind check applies only when a first header line is expected and a kind is
                ' set. It compares the trimmed first field, so " A" matches "A".
                If gint1LineFlag > 0 And IntCnt = 1 And gstr種別 <> "" Then
                    If Trim(strUri_Data(0)) <> Trim(gstr種別) Then
                        MsgBox("ファイルの種別が違います。")
                        RtnVal = False
                        Exit While

                    End If
                End If
                If gint1LineFlag > 0 Or gint2LineFlag > 0 Then
                Else
                    intJ = intJ + 1
                    FncCSV_Data_処理(strData, intJ)
                End If
            End If
            If IntCnt = 2 Then
                If gint1LineFlag > 0 And gint2LineFlag > 0 Then
                Else
                    intJ = intJ + 1
                    FncCSV_Data_処理(strData, intJ)
                End If
            End If
            If IntCnt > 2 Then
                intJ = intJ + 1
                FncCSV_Data_処理(strData, intJ)

            End If
            ' The labels are repainted every 100 data rows to limit redraw cost. intJ is still 0
            ' while headers are skipped, so that case also repaints once.
            If intJ Mod 100 = 0 Then
                lblOK_Co.Text = Format(gintOK_Co, "#,##0")
                lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
                lblNG_CO.Text = Format(gintNG_Co, "#,##0")
                lblOK_Co.Refresh()
                lblOKNG_Co.Refresh()
                lblNG_CO.Refresh()
            End If

            CntFP.mcntFPintPbar(1) = intJ
            CntFP.cntsubFP_Disp(6)
        End While

        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込後処理中です。"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        'ここから値セット
        SubITEM_SEQ_Set()


        sr.Close()

        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
        lblNG_CO.Text = Format(gintNG_Co, "#,##0")

        lblOK_Co.Refresh()
        lblOKNG_Co.Refresh()
        lblNG_CO.Refresh()
        Return RtnVal

    End Function
    Private Sub SubITEM_SEQ_Set()
        Dim intSAVE_GYO As Integer
        Dim intI As Integer
        Dim blnBREAK As Boolean
        Dim intTARGET As Integer
        Dim intSEQ_SAVE As Integer


        ' Walks rows 1..lblRead_Co and splits them into slips. A new slip starts on a key change,
        ' after an internal (GYO 999) row, or when the line limit gintURDENGYO is reached. It
        ' assigns slip and line numbers, flags duplicates with code 9, marks slip ends with
        ' mintLine 999, and recounts OK and NG.
        intTARGET = CInt(lblRead_Co.Text)

        intSAVE_GYO = 0

        blnBREAK = False
        intSEQ_SAVE = 0

        gintBack_SDATE = 0
        gintBack_TENPO = 0
        gintBack_REGNO = 0
        gintBack_KUBN = 0
        gintBack_DENP = 0
        glngBack_Kyaku = 0
        glngBack_Ccd = 0

        intSAVE_GYO = 0
        blnBREAK = False


        ' One internal slip number and one batch number are fetched up front. The batch number
        ' (888) is stamped on every row of this run.
        gobjCommDB.pfcGetUriitzSEQ_999()   '内部伝票用伝票SEQ
        gobjCommDB.pfcGetUritzSEQ_888()    '受信一覧保持用SEQ

        ' The duplicate tables are per import, so keys from an earlier run cannot cause false
        ' duplicates.
        gdtbDenpErr.Clear()
        gdtbGyoErr.Clear()

        For intI = 1 To intTARGET
            ' Rows already at code 9 are skipped entirely. They neither start a slip nor update
            ' the previous-row keys.
            If gudtURTZ(intI).mintERR < 9 Then
                gintData_SDATE = gudtURTZ(intI).mintSDATE
                gintData_TENPO = gudtURTZ(intI).mintTENPO
                gintData_REGNO = gudtURTZ(intI).mintREGNO
                gintData_KUBN = gudtURTZ(intI).mintKUBN
                gintData_DENP = gudtURTZ(intI).mintDENP
                glngData_Kyaku = gudtURTZ(intI).mlngKYAKU
                glngData_Ccd = gudtURTZ(intI).mlngCCD
                '内部伝票の場合
                If gudtURTZ(intI).mintGYO = 999 Then
                    ' An internal-slip row that follows a duplicated slip is flagged as a
                    ' duplicate itself and gets no number; it ends that slip, so the flag is
                    ' cleared for the rows after it.
                    If blnBREAK = True Then
                        gudtURTZ(intI).mstrErr = gudtURTZ(intI).mstrErr & ",(伝票重複エラー)"
                        gudtURTZ(intI).mintERR = 9
                        blnBREAK = False
                    Else
                        blnBREAK = False
                        ' The internal row joins the current slip under the current number. The
                        ' next number is fetched right after, so the following rows use a new one.
                        intSAVE_GYO = intSAVE_GYO + 1
                        Call SubUrtz_Denp_Set_999(intI)
                        gobjCommDB.pfcGetUriitzSEQ_999()

                        ' The keys are zeroed so that the saved previous keys become all zero, and
                        ' the next row takes the all-zero branch and starts a new slip.
                        gintData_SDATE = 0
                        gintData_TENPO = 0
                        gintData_REGNO = 0
                        gintData_KUBN = 0
                        gintData_DENP = 0
                        glngData_Kyaku = 0
                        glngData_Ccd = 0
                        Call SubUrtz_Gyo_Set(intI, intSAVE_GYO)
                        If FncDENP_Check(intI) = False Then
                            If FncGYO_Check(intI) = False Then
                            End If
                        Else
                            '重複あり
                            blnBREAK = True
                        End If
                        ' The internal row itself is marked as a slip end.
                        gudtURTZ(intI).mintLine = 999
                    End If
                ElseIf gintBack_SDATE = 0 And gintBack_TENPO = 0 And gintBack_REGNO = 0 And gintBack_KUBN = 0 And gintBack_DENP = 0 And glngBack_Kyaku = 0 And glngBack_Ccd = 0 Then
                    'ブレーク判定
                    intSAVE_GYO = 1
                    Call SubUrtz_Denp_Set(intI)

                    Call SubUrtz_Gyo_Set(intI, intSAVE_GYO)

                    If FncDENP_Check(intI) = False Then
                        If FncGYO_Check(intI) = False Then
                        End If
                    Else
                        '重複あり
                        blnBREAK = True
                    End If
                    gudtURTZ(intI).mintLine = 0
                ElseIf (intSAVE_GYO > (gintURDENGYO - 1)) Then
                    '次に行有り
                    blnBREAK = False
                    ' The line limit is checked before the key comparison, so even rows with the
                    ' same key are split. With gintURDENGYO 5, the sixth row of one key starts a
                    ' new slip.
                    intSAVE_GYO = 1
                    Call SubUrtz_Denp_Set(intI)

                    Call SubUrtz_Gyo_Set(intI, intSAVE_GYO)

                    If FncDENP_Check(intI) = False Then
                        If FncGYO_Check(intI) = False Then
                        End If
                    Else
                        '重複あり
                        blnBREAK = True
                    End If
                    ' intSEQ_SAVE is the last error-free row, so the previous slip's end mark goes
                    ' there rather than onto a duplicate.
                    gudtURTZ(intSEQ_SAVE).mintLine = 999

                ElseIf gintData_SDATE <> gintBack_SDATE Or _
                    gintData_TENPO <> gintBack_TENPO Or _
                    gintData_REGNO <> gintBack_REGNO Or _
                    gintData_KUBN <> gintBack_KUBN Or _
                    gintData_DENP <> gintBack_DENP Or _
                    glngData_Kyaku <> glngBack_Kyaku Or _
                    glngData_Ccd <> glngBack_Ccd Then
                    '全部ブレークの場合
                    blnBREAK = False
                    intSAVE_GYO = 1
                    Call SubUrtz_Denp_Set(intI)
                    Call SubUrtz_Gyo_Set(intI, intSAVE_GYO)

                    If FncDENP_Check(intI) = False Then
                        If FncGYO_Check(intI) = False Then
                        End If
                    Else
                        '重複あり
                        blnBREAK = True
                    End If
                    ' Same as the limit case: close the previous slip at its last error-free row,
                    ' then start a new one.
                    gudtURTZ(intSEQ_SAVE).mintLine = 999
                ElseIf blnBREAK = True Then
                    '無理矢理重複エラーブレーク時
                    gudtURTZ(intI).mstrErr = gudtURTZ(intI).mstrErr & ",(伝票重複エラー)"
                    ' The key is unchanged but the slip's first row was a duplicate, so each later
                    ' row of that slip is also rejected.
                    gudtURTZ(intI).mintERR = 9
                Else
                    ' A continuation row takes the next line number and reuses the current slip
                    ' number. Only the line-level duplicate check applies.
                    gudtURTZ(intI).mintLine = 0
                    intSAVE_GYO = intSAVE_GYO + 1
                    Call SubUrtz_Denp_Set_999(intI)
                    Call SubUrtz_Gyo_Set(intI, intSAVE_GYO)

                    Call FncGYO_Check(intI)
                End If
                ' The keys are saved after every processed row. For an internal row they are the
                ' zeroed values.
                gintBack_SDATE = gintData_SDATE
                gintBack_TENPO = gintData_TENPO
                gintBack_REGNO = gintData_REGNO
                gintBack_KUBN = gintData_KUBN
                gintBack_DENP = gintData_DENP
                glngBack_Kyaku = glngData_Kyaku
                glngBack_Ccd = glngData_Ccd

                ' Only rows that are still error-free can receive the closing mark. If none are,
                ' index 0 is marked.
                If gudtURTZ(intI).mintERR = 0 Then
                    intSEQ_SAVE = intI
                End If
            End If
        Next
        ' Closes the final slip, since no later key change will do it.
        gudtURTZ(intSEQ_SAVE).mintLine = 999

        gintOK_Co = 0
        gintNG_Co = 0

        ' Every non-zero code counts as NG here, not only 9. gintOKNG_Co is not recomputed.
        For intI = 1 To intTARGET
            With gudtURTZ(intI)
                If .mintERR = 0 Then
                    gintOK_Co = gintOK_Co + 1
                Else
                    gintNG_Co = gintNG_Co + 1
                End If
            End With
        Next

        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblNG_CO.Text = Format(gintNG_Co, "#,##0")
        lblOK_Co.Refresh()
        lblNG_CO.Refresh()
    End Sub
    ''' <summary>
    ''' Used for the first row of a slip. It stamps the batch number and draws a new slip number
    ''' unless the file supplies slip numbers (flag 1 on item 10).
    ''' </summary>
    Private Sub SubUrtz_Denp_Set(ByVal intI As Integer)
        With gudtURTZ(intI)
            .mintPRSEQ = gobjCommDB.mintUritzSEQ_888

            If gudt項目Data(10).intFlag = 0 Then
                '通常伝票の時　又は、内部取込中に３回カウントアップが発生した時の対応
                'エラー項目の有無
                gobjCommDB.pfcGetUriitzSEQ_999()
                ' Each call advances the sequence, so every new slip gets its own number.
                .mintDENP = gobjCommDB.mintUritzSEQ_999
            End If

        End With
    End Sub

    '''------------------------------------------------------------------------------------
    '''　機能：内部伝票の値をセット
    '''　戻値：無し
    '''------------------------------------------------------------------------------------
    Private Sub SubUrtz_Denp_Set_999(ByVal intI As Integer)
        '内部伝票の場合!!
        With gudtURTZ(intI)
            ' Unlike SubUrtz_Denp_Set, this does not fetch. It reuses the number already drawn, so
            ' all rows of one slip share it.
            .mintPRSEQ = gobjCommDB.mintUritzSEQ_888
            'エラー項目の有無
            If gudt項目Data(10).intFlag = 0 Then
                '内部取込中に３回カウントアップが発生した時の対応
                .mintDENP = gobjCommDB.mintUritzSEQ_999
            End If

        End With
    End Sub
    Private Sub SubUrtz_Gyo_Set(ByVal intI As Integer, ByVal intLine As Integer)
        With gudtURTZ(intI)
            .mintPRSEQ = gobjCommDB.mintUritzSEQ_888

            'エラー項目の有無
            If gudt項目Data(11).intFlag = 0 Then
                ' Line numbers are overwritten only when the file does not supply them (flag 0 on
                ' item 11).
                .mintGYO = intLine
            End If

        End With
    End Sub

    '''------------------------------------------------------------------------------------
    '''　機能：外部伝票と内部伝票データのチェック
    '''　戻値：True=重複あり、    False=重複なし
    '''------------------------------------------------------------------------------------
    Private Function FncDENP_Check(ByVal intI As Integer) As Boolean
        ' Duplicate checks run only when the file supplies slip numbers. Generated numbers are
        ' new, so they are not checked.
        FncDENP_Check = False
        With gudtURTZ(intI)
            '伝票番号が項目にある時
            If gudt項目Data(10).intFlag = 1 Then
                ' The in-file check runs first and records the key, so a later slip with the same
                ' key is caught by it. The imported-data lookup runs only for keys new to this
                ' file.
                If FncIN_DENP_Check(intI) = True Then
                    .mstrErr = .mstrErr & ",(内部伝票重複エラー)"
                    .mintERR = 9
                    FncDENP_Check = True
                Else
                    If FncOut_DENP_Check(intI) = True Then
                        .mstrErr = .mstrErr & ",(外部伝票重複エラー)"
                        .mintERR = 9
                        FncDENP_Check = True
                    End If
                End If
            End If
        End With
    End Function
    '''------------------------------------------------------------------------------------
    '''　機能：取込データ内の伝票重複チェック
    '''　戻値：True=重複あり、    False=重複なし
    '''------------------------------------------------------------------------------------
    Private Function FncIN_DENP_Check(ByVal intI As Integer) As Boolean
        FncIN_DENP_Check = False
        Dim KeyValue(4) As Object
        Dim D_row As DataRow

        With gudtURTZ(intI)
            KeyValue(0) = .mintSDATE
            KeyValue(1) = .mintTENPO
            KeyValue(2) = .mintREGNO
            KeyValue(3) = .mintKUBN
            KeyValue(4) = .mintDENP

            ' Rows.Find needs gdtbDenpErr's primary key to be these five columns in this order. A
            ' missing key adds the row and reports no duplicate.
            D_row = gdtbDenpErr.Rows.Find(KeyValue)
            If D_row Is Nothing Then
                D_row = gdtbDenpErr.NewRow()
                D_row("SDATE") = .mintSDATE
                D_row("TENPO") = .mintTENPO
                D_row("REGNO") = .mintREGNO
                D_row("KUBN") = .mintKUBN
                D_row("DENP") = .mintDENP
                gdtbDenpErr.Rows.Add(D_row)
                FncIN_DENP_Check = False
            Else
                FncIN_DENP_Check = True
            End If
        End With

    End Function
    '''------------------------------------------------------------------------------------
    '''　機能：取込済み伝票との重複チェック
    '''　戻値：True=重複あり、    False=重複なし
    '''------------------------------------------------------------------------------------
    Private Function FncOut_DENP_Check(ByVal intI As Integer) As Boolean
        '伝票チェック
        FncOut_DENP_Check = False
        ' Builds a query whose from/to ranges are equal for date, store, register and slip.
        ' Customer and staff are left open from 0 to 9999999999999, so any stored slip with that
        ' key matches.
        With gobjURTZ
            .mintKaisya = gintIni会社

            .intInS_Date_F = gudtURTZ(intI).mintSDATE      ' 売上日開始
            .intInS_Date_T = gudtURTZ(intI).mintSDATE      ' 売上日終了
            .intInTENPO_F = gudtURTZ(intI).mintTENPO      ' 店舗開始
            .intInTENPO_T = gudtURTZ(intI).mintTENPO      ' 店舗終了
            .intInREGNO_F = gudtURTZ(intI).mintREGNO      ' ＰＯｽ番号開始 
            .intInREGNO_T = gudtURTZ(intI).mintREGNO      ' ＰＯｽ番号終了 
            .lngInKYAKU_F = 0                             ' 客数開始      
            .lngInKYAKU_T = 9999999999999                               ' 客数終了      
            .intInDENP_F = gudtURTZ(intI).mintDENP
            .intInDENP_T = gudtURTZ(intI).mintDENP    ' 伝票番号終了  
            .lngInTANTO_F = 0         ' 担当者開始    
            .lngInTANTO_T = 9999999999999           ' 担当者終了    

            ' Any non-zero result counts as an already imported slip.
            If .Fnc売上_Data_Chk() = 0 Then
                FncOut_DENP_Check = False
            Else
                '取込済みの伝票を読み込んでいる
                FncOut_DENP_Check = True
            End If
        End With
    End Function

    Private Function FncGYO_Check(ByVal intI As Integer) As Boolean
        ' Returns True and marks code 9 when date, store, register, kind, slip and line repeat
        ' within the file. When the file does not supply line numbers, the generated ones cannot
        ' repeat, so nothing is checked.
        FncGYO_Check = False
        Dim KeyValue(5) As Object
        Dim D_row As DataRow
        '外部データ取込時にエラー項目の行追加の選択
        If gudt項目Data(11).intFlag = 0 Then Exit Function
        With gudtURTZ(intI)
            KeyValue(0) = .mintSDATE
            KeyValue(1) = .mintTENPO
            KeyValue(2) = .mintREGNO
            KeyValue(3) = .mintKUBN
            KeyValue(4) = .mintDENP
            KeyValue(5) = .mintGYO

            ' As in FncIN_DENP_Check, Find relies on a six-column primary key in this order. The
            ' first occurrence is recorded and later ones are flagged.
            D_row = gdtbGyoErr.Rows.Find(KeyValue)
            If D_row Is Nothing Then
                D_row = gdtbGyoErr.NewRow()
                D_row("SDATE") = .mintSDATE
                D_row("TENPO") = .mintTENPO
                D_row("REGNO") = .mintREGNO
                D_row("KUBN") = .mintKUBN
                D_row("DENP") = .mintDENP
                D_row("GYO") = .mintGYO
                gdtbGyoErr.Rows.Add(D_row)
                FncGYO_Check = False
            Else
                .mstrErr = .mstrErr & ",(行重複エラー)"
                .mintERR = 9
                FncGYO_Check = True
            End If
        End With
    End Function
    Private Sub subCrossMall_Table_Set()
        gdtbCrossMall.Clear()

        Dim clmPrimaryKey(0) As DataColumn
        ' JAN is the primary key, so Rows.Find in FncTanakan_Up_Go can look up by JAN. This setup
        ' must run before that routine.
        clmPrimaryKey(0) = gdtbCrossMall.Columns.Add("JAN", GetType(Long))
        gdtbCrossMall.Columns("JAN").DefaultValue = 0
        gdtbCrossMall.PrimaryKey = clmPrimaryKey

    End Sub
    ''' <summary>
    ''' Collects each distinct non-zero JAN from rows below code 9 with non-zero quantity. If there
    ''' is at least one, it deletes the existing entries for this company, store, terminal and
    ''' program and inserts the collected JANs. It returns False if the delete or the insert fails.
    ''' </summary>
    Private Function FncTanakan_Up_Go() As Boolean
        FncTanakan_Up_Go = True

        Dim intTARGET As Integer
        intTARGET = CInt(lblRead_Co.Text)

        Dim intI As Integer

        Dim KeyValue(0) As Object
        Dim D_row As DataRow

        gdtbCrossMall.Clear()
        For intI = 1 To intTARGET
            With gudtURTZ(intI)
                'エラーの無い行限定
                If .mintERR < 9 Then
                    'Ｃｒｏｓｓｍａｌｌの場合
                    If .mlngJAN <> 0 Then
                        If .mdecKOSU = 0 Then
                            '全て移動した時之処理をする必要がない。
                        Else
                            KeyValue(0) = .mlngJAN
                            D_row = gdtbCrossMall.Rows.Find(KeyValue)
                            If D_row Is Nothing Then
                                D_row = gdtbCrossMall.NewRow()
                                D_row("JAN") = .mlngJAN
                                gdtbCrossMall.Rows.Add(D_row)

                            End If
                            ' gintSEQ ends up from the last qualifying row. Slip 1234567 gives
                            ' 34567, which the overload receives as its store value.
                            gintSEQ = .mintDENP Mod 100000
                        End If
                    End If
                End If
            End With
        Next
        ' With no qualifying JANs nothing is deleted or inserted, and the result stays True.
        gintCrossMall_Max = gdtbCrossMall.Rows.Count
        'Ｃｒｏｓｓｍａｌｌの棚間を削除
        If gintCrossMall_Max <> 0 Then
            With gobjTANAKAN配列
                .gintKAISYA = gintIni会社
                .gintTENPO = gintIni店舗
                .gintTNMTNO = gintIni端末
                .gstrPGMID = gstrPGMID
                If .FncTANAKAN_SUB_Delete Then
                    ' The call with an argument selects the overload below, so the insert runs
                    ' only after a successful delete.
                    FncTanakan_Up_Go = FncTanakan_Up_Go(gintSEQ)
                Else
                    FncTanakan_Up_Go = False
                End If
            End With
        End If

    End Function
    Private Function FncTanakan_Up_Go(ByVal intTTenpo As Integer) As Boolean
        FncTanakan_Up_Go = True

        Dim intI As Integer
        Dim D_row As DataRow

        With gobjTANAKAN配列
            ' The arrays are sized to the JAN count, and slot i is filled from table row i.
            ' Department, you and shelf are written as 0, and the store comes from the caller.
            .SubTANAKAN_配列_ReDim(gintCrossMall_Max)
            For intI = 0 To gintCrossMall_Max - 1
                D_row = gdtbCrossMall.Rows.Item(intI)
                .mintKAISYA(intI) = gintIni会社
                .mintTENPO(intI) = gintIni店舗
                .mintTNMTNO(intI) = gintIni端末
                .mintTTENPO(intI) = intTTenpo
                .mintTBUMON(intI) = 0
                .mlngTJAN(intI) = D_row.Item("JAN")
                .mintTYOU(intI) = 0
                .mintTANA(intI) = 0
            Next
            .gintMax = gintCrossMall_Max
            FncTanakan_Up_Go = .FncTANAKAN_Insert配列
        End With


    End Function

End Class
