' Drives this maintenance form's startup, function-key commands, operator check, shutdown and
' error-CSV export. On Shown it builds the read, OK and NG file paths from gudt項目Data entries
' 201–203, sets up the header and function panels, and loops until a valid operator number is in
' the header; in auto-run mode it then reads, executes and closes. The Fkey array (slots 1–24)
' holds which keys are enabled: handlers change Fkey and then call subFkey_Function to push it
' onto the panel. Key presses come back from CntFP as cntFkey_Down with a key number 1–24. On
' close, the operator and last CSV paths go into Xml初期設定 before the shared objects are released.
Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

#Region "画面初期設定"
    Private Sub FrmH0591MTA_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim intCount As Integer

        ' Clears mbln有効 for indexes 0 through 80, which is 81 entries.
        For intCount = 0 To 80
            ModH0591MTA_Main.gobjSyohn.mbln有効(intCount) = False
        Next

        ' Command() returns the whole command line after the program name as one string.
        mstrCommand = Command()

        Call subXml_画面定義_Read()

        ' These paths read gudt項目Data, so they are built after subXml_画面定義_Read in this sequence;
        ' gstrReadFile can later be replaced by an F11 file choice.
        gstrReadFile = gudt項目Data(201).strDummy & "\" & gudt項目Data(201).strName
        ' Only the OK file name carries today's date, as <folder>\<name>_yyyyMMdd.csv, so each day
        ' gets a new OK file while the NG file keeps one fixed name.
        gstrOKFile = gudt項目Data(202).strDummy & "\" & gudt項目Data(202).strName & "_" & Format(Now, "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(203).strDummy & "\" & gudt項目Data(203).strName & ".csv"

        CntHP.mcntHP_Init()   'ヘッダーパネル初期設定
        CntFP.mcntFP_Init()   'ファンクションパネル初期設定

        Me.Text = " "
        'ヘッダー見出し設定
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        CntHP.mcntHP_NAME(1) = gstrPGMID
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        ' "####0" prints at least one digit with no leading zeros: 7 gives "7" and 0 gives "0".
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        CntHP.mcntHP_Disp()
        ' Slots 1–12 are labelled F1–F12. Slots 13, 17 and 21 reuse the labels F1, F5 and F9,
        ' which are their slot numbers minus 12, and KeyDown shows panel page 2 while Shift is
        ' held.
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
        CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black
        CntFP.mcntFPintF_FUNC(3) = True
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
        CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red

        CntFP.mcntFPintF_FUNC(5) = True
        CntFP.mcntFPstrL_NAME(5) = "F5"
        CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示"
        CntFP.mcntFPcolBColor(5) = gcolBフリー
        CntFP.mcntFPcolFColor(5) = gcolFフリー

        CntFP.mcntFPintF_FUNC(6) = True
        CntFP.mcntFPstrL_NAME(6) = "F6"
        CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字"
        CntFP.mcntFPcolBColor(6) = gcolB新規
        CntFP.mcntFPcolFColor(6) = gcolF新規

        CntFP.mcntFPintF_FUNC(7) = True
        CntFP.mcntFPstrL_NAME(7) = "F7"
        CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ"
        CntFP.mcntFPcolBColor(7) = gcolB変更
        CntFP.mcntFPcolFColor(7) = gcolF変更

        CntFP.mcntFPintF_FUNC(8) = True
        CntFP.mcntFPstrL_NAME(8) = "F8"
        CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰCSV"
        CntFP.mcntFPcolBColor(8) = gcolB削除
        CntFP.mcntFPcolFColor(8) = gcolF削除

        CntFP.mcntFPintF_FUNC(9) = True
        CntFP.mcntFPstrL_NAME(9) = "F9"
        CntFP.mcntFPstrB_NAME(9) = "定義確認"
        CntFP.mcntFPcolBColor(9) = gcolB印字
        CntFP.mcntFPcolFColor(9) = gcolF印字

        CntFP.mcntFPintF_FUNC(10) = True
        CntFP.mcntFPstrL_NAME(10) = "F10"
        CntFP.mcntFPstrB_NAME(10) = "読込"
        CntFP.mcntFPcolBColor(10) = System.Drawing.Color.LightGray
        CntFP.mcntFPcolFColor(10) = System.Drawing.Color.Black

        ' F11 検索 starts disabled, though the key handler has a case for it.
        CntFP.mcntFPintF_FUNC(11) = False
        CntFP.mcntFPstrL_NAME(11) = "F11"
        CntFP.mcntFPstrB_NAME(11) = "検索"
        CntFP.mcntFPcolBColor(11) = System.Drawing.Color.LightGray
        CntFP.mcntFPcolFColor(11) = System.Drawing.Color.Black

        CntFP.mcntFPintF_FUNC(12) = True
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = System.Drawing.Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = System.Drawing.Color.DarkGreen
        CntFP.mcntFPintF_FUNC(13) = True
        CntFP.mcntFPstrL_NAME(13) = "F1 "
        CntFP.mcntFPstrB_NAME(13) = "担当者"
        CntFP.mcntFPcolBColor(13) = System.Drawing.Color.LightGray
        CntFP.mcntFPcolFColor(13) = System.Drawing.Color.Black

        CntFP.mcntFPintF_FUNC(21) = True
        CntFP.mcntFPstrL_NAME(21) = "F9 "
        CntFP.mcntFPstrB_NAME(21) = "定義変更"
        CntFP.mcntFPcolBColor(21) = System.Drawing.Color.LightPink
        CntFP.mcntFPcolFColor(21) = System.Drawing.Color.Red
        CntFP.mcntFPintF_FUNC(17) = True
        CntFP.mcntFPstrL_NAME(17) = "F5 "
        CntFP.mcntFPstrB_NAME(17) = "設定"
        CntFP.mcntFPcolBColor(17) = System.Drawing.Color.LightGray
        CntFP.mcntFPcolFColor(17) = System.Drawing.Color.Black
        ' Snapshot of the enable flags for slots 1–24; slot 0, set at the top, is not copied.
        For intCount = 1 To 24
            Fkey(intCount) = CntFP.mcntFPintF_FUNC(intCount)
        Next
        CntFP.cntsubFP_Disp(1)   'ファンクションパネル表示
        Call sub画面初期化()
        Call ModH0591MTA_Main.SubOK_File_Delete()
        ' Must be False here, or subTANTO_Get would only redraw the header and skip the check.
        mblnChk_Cancel = False
        ' Passing False skips the password prompt at startup.
        Call subTANTO_Get(False)
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        ' Repeats the check until the header holds an operator number above zero; each failed
        ' check opens the operator lookup through subHome_Key_Down.
        Do
            If CLng(CntHP.mcntHP_NAME(8)) <= 0 Then
                Call subTANTO_Get(False)
            Else
                Exit Do
            End If
        Loop
        CntHP.mcntHP_Disp()
        SubDataTable_set()

        ' Execution runs only if the read returned True, each failing step is logged, and the form
        ' closes with no user input.
        If gblnAutoRun = True Then
            gobjCommDB.psbログ出力("自動実行開始しました。")
            If FncCSV読込処理() Then
                If Fnc実行処理() = False Then
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "実行処理失敗しました。", Nothing)
                End If
            Else
                gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "読込処理失敗しました。", Nothing)
            End If

            gobjCommDB.psbログ出力("自動実行終了しました。")
            Me.Close()
        End If

    End Sub
#End Region

#Region "Fkey制御処理"
    ''' <summary>
    ''' Copies Fkey 1–24 back onto the panel and redraws page 1, so a handler's Fkey changes only
    ''' show after this call.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim intCount As Integer
        For intCount = 1 To 24
            CntFP.mcntFPintF_FUNC(intCount) = Fkey(intCount)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

#End Region

#Region "テキストボックスリーブ処理"
    Private Sub subTextBox_Leave(sender As Object, e As EventArgs)
        mconCONTROL = Me.ActiveControl
    End Sub
#End Region


#Region "キーダウン制御"
    ''' <summary>
    ''' Keys.F1 to Keys.F24 are consecutive enum values, so Keys.F5 - Keys.F1 + 1 gives 5 and F13
    ''' gives 13.
    ''' </summary>
    Private Sub FrmH0591MTA_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)
        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        ElseIf e.KeyCode = Keys.Home Then
        End If
    End Sub

    Private Sub subForcus実行(ByVal intTabIndex As Integer)

    End Sub

    ''' <summary>
    ''' Releasing Shift returns the panel to page 1; every key-up is marked handled.
    ''' </summary>
    Private Sub FrmH0591MTA_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            Call CntFP.cntsubFP_Disp(1)
        End If
        e.Handled = True
    End Sub
#End Region

#Region "CntFPイベント"
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

    End Sub

    ''' <summary>
    ''' e is the panel key number, 1–24. The e = 0 at the end only changes this ByVal copy.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim intRtn As Integer
        Select Case e
            Case 1
                Me.Close()

            Case 3
                ' 中止 lets go of the files the read holds, so that they can be read again.
                If gblnRead_File_Lock Then Fs_READ.Close() : gblnRead_File_Lock = False
                If gblnOK_File_Lock Then Fs_OK.Close() : gblnOK_File_Lock = False
                If gblnNG_File_Lock Then Fs_NG.Close() : gblnNG_File_Lock = False
                ' The screen is reset after the streams are closed.
                Call sub画面初期化()

            ' F5, F6 and F7 set gintPrintType to 1, 2 and 3 before opening mFrmRptPrint.
            Case 5      'ｴﾗｰ表示
                Dim objRpt As New mFrmRptPrint
                gintPrintType = 1
                objRpt.ShowDialog()
                objRpt = Nothing

            Case 6      'ｴﾗｰ印字
                Dim objRpt As New mFrmRptPrint
                gintPrintType = 2
                With gobjCommDB
                    If .FncGET_MSG(24, 24) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                ' Message 24 is shown before the report dialog and message 25 after it; Refresh
                ' paints the panel before the modal dialog blocks.
                CntFP.cntsubFP_Disp(5)
                CntFP.Refresh()
                objRpt.ShowDialog()
                objRpt = Nothing
                With gobjCommDB
                    If .FncGET_MSG(25, 25) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case 7      'ｴﾗｰＰＤＦ
                Dim objRpt As New mFrmRptPrint
                With gobjCommDB
                    If .FncGET_MSG(28, 28) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                ' Message 28 is shown before the PDF output runs.
                CntFP.cntsubFP_Disp(5)
                ' The PDF preview opens only when FncPDFFile_Out returns 0.
                intRtn = FncPDFFile_Out()
                If intRtn = 0 Then
                    gintPrintType = 3
                    objRpt.ShowDialog()
                    objRpt = Nothing
                End If

            Case 8      'ｴﾗｰcsv
                Call subＣＳＶ書出処理()

            ' Opens the definition form read-only; slot 21 opens the same form editable with the
            ' current mXml画面定義.
            Case 9      '定義確認
                Dim objForm As New FrmH0591MTA_変更
                objForm.gblnRead_only = True
                objForm.ShowDialog()
                objForm = Nothing
                CntFP.cntsubFP_Disp(1)
            ' On a failed or cancelled search the screen is reset and the handler returns; on
            ' success the chosen file replaces both the text box and gstrReadFile.
            Case 11
                If FncCSV検索処理() = False Then
                    sub画面初期化()
                    Exit Sub
                End If
                txtRead_File.Text = gstrCSV_File_Name
                gstrReadFile = gstrCSV_File_Name

            ' After a good read, the error keys F5–F8 are on only when OK/NG plus NG rows are
            ' above zero. With 10 OK, 0 OK/NG and 0 NG they are off and F12 is on. F9, F10, F11
            ' and slots 13, 17 and 21 are turned off, so another read needs an F3 reset.
            Case 10
                If FncCSV読込処理() = False Then
                    sub画面初期化()
                    Exit Sub
                End If
                lblOK_Co.Text = Format(gintOK_Co, "#0")
                lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
                lblNG_CO.Text = Format(gintNG_Co, "#0")


                Fkey(1) = True
                Fkey(3) = True

                If gintOKNG_Co + gintNG_Co = 0 Then
                    Fkey(5) = False
                    Fkey(6) = False
                    Fkey(7) = False
                    Fkey(8) = False
                Else
                    Fkey(5) = True
                    Fkey(6) = True
                    Fkey(7) = True
                    Fkey(8) = True
                End If

                Fkey(10) = False
                Fkey(9) = False
                Fkey(11) = False

                ' F12 execute is enabled only when some rows are OK or OK/NG.
                If gintOK_Co + gintOKNG_Co = 0 Then
                    Fkey(12) = False
                Else
                    Fkey(12) = True
                End If
                Fkey(13) = False
                Fkey(21) = False
                Fkey(17) = False
                Call subFkey_Function()
                ' Moves focus to the F12 key so execution is the next step.
                CntFP.cntsubFP_Focus(12)

            Case 12

                ' The result is not checked here.
                Fnc実行処理()


            ' Opens the operator lookup for gudt項目Data(0).
            Case 13      '前へ 担当者
                mblnChk_Cancel = True
                Call subHome_Key_Down(0)

            Case 17     'F5 設定
                Dim objForm As New FrmH0591MTA_設定
                objForm.ShowDialog()
                objForm = Nothing
                CntFP.cntsubFP_Disp(1)

            Case 21

                Dim objForm As New FrmH0591MTA_変更
                objForm.mXml画面定義 = mXml画面定義
                objForm.gblnRead_only = False
                objForm.ShowDialog()
                ' The screen is reset only when the edit form reports that the definition was
                ' saved. It hands the saved copy back into mXml画面定義 and converts it first.
                If objForm.gblnSetFlag Then
                    Call sub画面初期化()
                End If
                objForm = Nothing
                CntFP.cntsubFP_Disp(1)

        End Select
        e = 0
    End Sub
#End Region

    Private Sub sub処理区分画面設定()

    End Sub

#Region "F1処理 forcus処理"
    ''' <summary>
    ''' intTag picks the gudt項目Data entry whose intColam becomes the lookup form's master number. A
    ''' row picked from master 14 becomes the operator code and is checked with password. If the
    ''' lookup is cancelled and intTag is 0, Fkey is pushed back onto the panel.
    ''' </summary>
    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        Dim intCol As Integer
        Dim objForm As frmMASTER_GET.mfrmMASTER_GET

        intCol = gudt項目Data(intTag).intColam

        objForm = New frmMASTER_GET.mfrmMASTER_GET

        '初期値セット
        With objForm
            .mobjCmn = gobjCommDB    'クラス
            .mcnnMate = gobjCommDB.mcnnMate   'コネクション
            .mblnInCond1_Flag = False    　　'検索条件１有無
            .mstrInCond1_Name = ""           '検索条件１項目
            .mlngInCond1_From = 0        　　'検索条件１from
            .mlngInCond1_To = 0          　　'検索条件１to
            .mblnInCond2_Flag = False    　　'検索条件２有無
            .mstrInCond2_Name = ""           '検索条件２項目
            .mlngInCond2_From = 0        　　'検索条件２from
            .mlngInCond2_To = 0          　　'検索条件２to
            .mintInMaster = intCol           'マスター
            .mintInKaisya = gintIni会社         '会社CD

            ' Left True when the lookup is cancelled, so the subTANTO_Get that called this only
            ' redraws the header.
            mblnChk_Cancel = True
            Select Case .mintInMaster
                Case Else
            End Select
            If .mblnInCond1_Flag = True Then
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If

            End If
            .ShowDialog()
            If .mblnOutFlag = True Then
                Select Case .mintInMaster
                    Case 14
                        ' "0000" gives at least four digits, so code 7 becomes "0007"; subTANTO_OK
                        ' later reformats it to five.
                        CntHP.mcntHP_NAME(8) = Format(.mlngOutCD, "0000")
                        mblnChk_Cancel = False
                        ' Passing True asks for the password when the operator has one, and this
                        ' can call subHome_Key_Down again, nesting lookup and check.
                        Call subTANTO_Get(True)
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        subFkey_Function()
                    Case 25

                End Select
            Else
                If intTag = 0 Then
                    subFkey_Function()

                End If
            End If
            objForm = Nothing
        End With
    End Sub
#End Region

#Region "担当者CHEK処理"
    ''' <summary>
    ''' Reads the operator number from header slot 8 and checks it with gobjTanto for company
    ''' gintIni会社. With blnCheck False, or a stored password of 0, the operator is accepted at once;
    ''' otherwise the entered password must match. mblnERR_On stays True until subTANTO_OK clears
    ''' it.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        Dim blnCheck_Okey As Boolean
        Dim lngTANTO As Long
        mblnERR_On = True
        ' One-shot skip: a set cancel flag only redraws the header and is cleared, so the next
        ' call checks normally.
        If mblnChk_Cancel = True Then

            CntHP.mcntHP_Disp()

            mblnChk_Cancel = False
            Exit Sub
        End If
        ' The header text is converted to Long implicitly.
        lngTANTO = CntHP.mcntHP_NAME(8)
        gobjTanto.mintKAISYA = gintIni会社
        gobjTanto.mlngCD = lngTANTO
        blnCheck_Okey = gobjTanto.fncTANTO_Check()
        If blnCheck_Okey = True Then
            If blnCheck = False Then
                Call subTANTO_OK(lngTANTO)
            ElseIf gobjTanto.mintPassWord = 0 Then
                Call subTANTO_OK(lngTANTO)
            Else
                gobjPassWord.ShowDialog()

                If gobjTanto.mintPassWord <> gobjPassWord.mintPassWord Then
                    MsgBox("パスワードが違います。担当者入力できません")
                    mblnERR_On = True
                    Call subHome_Key_Down(0)
                Else
                    Call subTANTO_OK(lngTANTO)
                End If
            End If
        Else
            ' An unknown operator is shown in header slot 9 and the lookup opens again.
            CntHP.mcntHP_NAME(9) = "担当者未登録"
            mblnERR_On = True
            Call subHome_Key_Down(0)
        End If

        CntHP.mcntHP_Disp()

        mblnChk_Cancel = False

    End Sub
    ''' <summary>
    ''' Accepts the operator. "00000" turns 123 into "00123", and the number and level are saved to
    ''' settings on close.
    ''' </summary>
    Private Sub subTANTO_OK(lngTANTO As Long)
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name

        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False

    End Sub

#End Region

#Region "FormClosed時の終了処理"

    ''' <summary>
    ''' The Xml初期設定 values are set before psb共通終了 runs. The connection is closed only when
    ''' mblnDBOpen is True, before gobjCommDB is released.
    ''' </summary>
    Private Sub mFrmH0591MTA_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        With gobjCommDB
            .Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")            'system.xml
            .Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")            'system.xml
            .Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast      'system.xml
            .Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast        'system.xml

            .psb共通終了()                                  ' 共通処理クラス 終了処理
        End With

        If mblnDBOpen = True Then   ' DBオープンされている時
            gobjCommDB.mcnnMate.Close()             ' DBクローズ
        End If

        gobjCommDB = Nothing                    ' 共通処理クラス 削除
        gobjTenpo = Nothing                     'クラス解放
        gobjBumon = Nothing                     'クラス解放
        gobjTanto = Nothing                     'クラス解放
        gobjSiire = Nothing                     'クラス解放
        gobjSystm = Nothing                     'クラス解放
        gobjMaker = Nothing                     'クラス解放
        gobjClass = Nothing                     'クラス解放
        gobjHinban = Nothing
        gobjSname = Nothing
        gobjSyohn = Nothing
        gobjTaxMF = Nothing
        gobjRegMF = Nothing
        gobjKMF = Nothing
        gobjMIXMT = Nothing
        gobjPassWord = Nothing
        gobjJan = Nothing
        gFrm店舗選択 = Nothing
        gobjURTZ = Nothing

    End Sub


#End Region

#Region "ＣＳＶ書込処理"
    ''' <summary>
    ''' Status 0 stores the chosen file in gstrCSV_File_Name and returns True. Statuses 1 and 2 show
    ''' messages 21 and 22 on the panel and return False, status 3 returns False silently, and any
    ''' other status leaves the starting True.
    ''' </summary>
    Private Function FncCSV検索処理() As Boolean
        Dim RtnVal As Boolean

        RtnVal = True
        With gobjCommDB
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
            ' The dialog opens in the last-used read folder when gintIniCSV_READ_Last is 1,
            ' otherwise in the default folder.
            If gintIniCSV_READ_Last = 1 Then
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATHLast
            Else
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATH
            End If
            .mstrCSV_Read_File_Name = "*.CSV"
            .mstrCSV_Raed_Name = "*.CSV"
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

            .pfcCSV_READ_Main()            '共通ダイアログ表示
            Select Case .mintCSV_Read_Status
                Case 0        ' 実行
                    RtnVal = True
                    gstrCSV_File_Name = .mstrCSV_Read_File_Name
                Case 1
                    If .FncGET_MSG(21, 21) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    RtnVal = False
                Case 2
                    If .FncGET_MSG(22, 22) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    RtnVal = False
                Case 3
                    RtnVal = False
            End Select
        End With
        FncCSV検索処理 = RtnVal
    End Function


    ''' <summary>
    ''' Shows message 26, then the save dialog. The default file name strips half- and full-width
    ''' spaces from gHeaderTitle, so "売上 一覧" with id X gives "売上一覧_X.csv".
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim strName As String
        Dim intCheck As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"

        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"


        gobjCommDB.pfcCSV_Write_Main()
        strName = gobjCommDB.mstrCSV_Write_File_Name
        intCheck = gobjCommDB.mintCSV_Write_Status
        ' Message 27 appears and the folder is remembered only when both the header and item
        ' writes succeed. Status 1 shows message 21, 2 shows 23, and any other value shows 20.
        If intCheck = 0 Then        ' 実行
            If fncCSV_Write_Head() Then
                If fncCSV_Write_Item() Then

                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intCheck = 1 Then
            If gobjCommDB.FncGET_MSG(21, 21) = True Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf intCheck = 2 Then
            If gobjCommDB.FncGET_MSG(23, 23) = True Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        Else
            If gobjCommDB.FncGET_MSG(20, 20) = True Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        End If

    End Sub
    ''' <summary>
    ''' Writes the title line, the space-stripped header title plus "(id)" and CRLF, with False as
    ''' the second argument, and then the column row. A failed write shows message 20 in a message
    ''' box rather than on the panel.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strTitle As String

        strTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strTitle) Then
            If fncCSV_Write_Title() Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function

    ''' <summary>
    ''' Joins the eight header names of gudt帳票ヘッダー項目Data(0), each followed by a comma, so "A" to "H"
    ''' give "A,B,C,D,E,F,G,H," with a trailing comma.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strTitle As String
        strTitle = ""
        With gudt帳票ヘッダー項目Data(0)
            strTitle = strTitle & .mstrHeaderNm1 & ","
            strTitle = strTitle & .mstrHeaderNm2 & ","
            strTitle = strTitle & .mstrHeaderNm3 & ","
            strTitle = strTitle & .mstrHeaderNm4 & ","
            strTitle = strTitle & .mstrHeaderNm5 & ","
            strTitle = strTitle & .mstrHeaderNm6 & ","
            strTitle = strTitle & .mstrHeaderNm7 & ","
            strTitle = strTitle & .mstrHeaderNm8 & ","
        End With
        ' The column row is written with True as the second argument, unlike the title line.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
            fncCSV_Write_Title = False
        End If

    End Function
#End Region
End Class
