' Carries out the run step of the form. Fnc実行処理 gathers the selected store codes, then
' Fnc実行処理_Main sizes and fills the gobjURTZ配列 arrays in two passes over gudtURTZ. It then inserts
' them, plus the optional history, stock and CrossMall updates, under one transaction on mcnnMate,
' and commits or rolls back the whole set. The two passes must skip and group lines alike, because
' the first only counts rows and the second fills arrays sized by those counts. Fnc実行後処理_Go
' rereads the input file and copies each data line to the OK or NG file by its error code, while
' sub画面初期化 resets the screen.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports GrapeCity.ActiveReports

Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

#Region "XMLポイント宣言"

    ''' <summary>
    ''' Every member is a String, so even numeric items such as quantity, cost or tax rate are held
    ''' as text in this structure; the trailing numbers mark groups of related members.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String                       '-------------------
        Public Xmlタイトル As String                 '------------------- 0
        Public Xml種別 As String
        Public Xmlヘダー As String                  '------------------- 1
        Public Xml処理日付 As String
        Public Xml店舗 As String                       '------------------- 2
        Public Xmlレジ As String
        Public Xml区分 As String
        Public Xml履歴 As String
        Public Xmlカード As String
        Public Xml伝票日付 As String                 '　                 3
        Public Xml伝票番号 As String
        Public Xml行番号 As String
        Public Xml担当者 As String
        Public Xml仕入先 As String                     '                    4
        Public Xmlメーカー As String
        Public Xml部門 As String
        Public Xml部門客数 As String
        Public Xml商品 As String                        '                   5
        Public Xmlミックス As String
        Public Xml委託 As String
        Public Xml特売 As String
        Public Xml税区分 As String
        Public Xml数量 As String
        Public Xml原価 As String
        Public Xml原価S As String
        Public Xml売価 As String
        Public Xml売価S As String
        Public Xml売上売価 As String
        Public Xml売上売価S As String
        Public Xml原価合計 As String
        Public Xml原価合計S As String
        Public Xml売価合計 As String
        Public Xml売価合計S As String
        Public Xml売上売価合計 As String
        Public Xml売上売価合計S As String
        Public Xml値引区分 As String
        Public Xml値引 As String
        Public Xml値引S As String
        Public Xml小計按分 As String
        Public Xmlミックス按分 As String
        Public Xml税金按分 As String
        Public Xml客層 As String
        Public Xml客層1 As String
        Public Xml売上時刻 As String
        Public Xml在庫更新 As String
        Public Xml品番 As String                        '                   6
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xmlカラー名称 As String
        Public Xmlサイズ名称 As String
        Public XmlDummy As String
        Public Xml売価税コード As String
        Public Xml売価税率 As String
        Public Xml原価税コード As String
        Public Xml原価税率 As String
        Public Xml計1 As String
        Public Xml計2 As String
        Public Xml計3 As String
        Public Xml計4 As String
        Public Xml計5 As String
        Public Xml計6 As String
        Public Xml計7 As String
        Public Xml計8 As String
        Public Xml計9 As String
        Public Xml計10 As String
        Public Xml計11 As String
        Public Xml計12 As String
        Public Xml計13 As String
        Public Xml計14 As String
        Public Xml計15 As String
        Public Xml計16 As String
        Public Xml計17 As String
        Public Xml計18 As String
        Public Xml計19 As String
        Public Xml計20 As String
        Public XmlCREDIT_No As String
        Public XmlCREDIT_KAI As String
        Public Xml読込ファイル As String
        Public Xml正常ファイル As String
        Public Xmlエラーファイル As String
        Public Xml帳票ヘッダーA As String
        Public Xmlプリンター As String
    End Structure

#End Region

    '集計用

    Private Function Fnc実行後処理_Go() As Boolean
        Dim Row As String
        Dim stRead As StreamReader

        Dim intReadCo As Integer
        Dim intCo As Integer

        ' The result is set once and never changed, so the caller always sees True, even when some
        ' lines were written to the NG file.
        Fnc実行後処理_Go = True

        intCo = 0
        intReadCo = 0
        ' System.Text.Encoding.Default reads the file in the system's ANSI code page, so the input
        ' must be written in that encoding.
        stRead = New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default)

        CntFP.mcntFPstrMsg = "後処理中です。"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        ' The progress bar's maximum is the read count shown on the form, which lets intCo, the
        ' data-line number, be used directly as the bar's current value.
        CntFP.mcntFPintPbar(0) = Trim(lblRead_Co.Text)
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        '行数合わせ
        Select Case True
            Case gint1LineFlag > 0 And gint2LineFlag > 0
                intCo = -2
            Case gint1LineFlag > 0 Or gint2LineFlag > 0
                intCo = -1
        End Select

MsgLoop:

        Do Until stRead.Peek = -1
            Row = stRead.ReadLine
            intCo = intCo + 1
            If intCo > 0 Then
                ' An error code of 0 means the line was posted. The OK row is prefixed with the
                ' status, the line number and the processing date and time stamped in
                ' SubURTZ_配列_Data_set.
                If gudtURTZ(intCo).mintERR = 0 Then
                    gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile
                    ' The "00000000" format pads the time too, so a time of 93015 is written as
                    ' 00093015.
                    Row = "正常," & Format(intCo, "#0") & "," & Format(gudtURTZ(intCo).mintSyoriDate, "00000000") & "," & Format(gudtURTZ(intCo).mintSyoriTime, "00000000") & "," & Row
                    gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, Row)

                Else
                    gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile
                    ' Code 9 marks lines excluded before posting (both passes skip mintERR >= 9);
                    ' lower nonzero codes are reported as processing errors.
                    If gudtURTZ(intCo).mintERR = 9 Then
                        ' Commas are stripped from the message so the prefixed row keeps the same
                        ' number of CSV columns as the original line that follows it.
                        Row = "未処理エラー," & Format(intCo, "#0") & "," & Replace(gudtURTZ(intCo).mstrErr, ",", "") & "," & Row
                    Else
                        Row = "処理エラー," & Format(intCo, "#0") & "," & Replace(gudtURTZ(intCo).mstrErr, ",", "") & "," & Row
                    End If
                    gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, Row)
                End If
                CntFP.mcntFPintPbar(1) = intCo
                CntFP.cntsubFP_Disp(6)
            End If
        Loop

        stRead.Close()

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

    End Function

    ''' <summary>
    ''' Returns True without running anything when no target stores are configured, because the
    ''' message box branch leaves the initial True in place.
    ''' </summary>
    Private Function Fnc実行処理() As Boolean

        Dim i, intTenpoCd As Integer

        Fnc実行処理 = True

        ' When item 3's flag is 1 the store list is not built, and the main step runs with
        ' whatever gintTenpo already holds.
        If gudt項目Data(3).intFlag = 1 Then

            Fnc実行処理 = Fnc実行処理_Main()

        Else
            If gFrm店舗選択.mintTenpo_Max = 0 Then
                MsgBox("対象店舗が設定されていません。")
            Else
                With gFrm店舗選択
                    gintTenpo_max = 0

                    ' Builds gintTenpo as a 1-based list of the ticked stores' codes; slot 0 stays
                    ' unused. With stores 0 to 4 where 1 and 3 are ticked, gintTenpo(1) is store
                    ' 1's code, gintTenpo(2) is store 3's code, and gintTenpo_max ends at 2. If
                    ' none are ticked, the main step still runs with gintTenpo_max at 0.
                    For i = 0 To .mintTenpo_Max - 1
                        If .mudtTENPO_SET(i).blnTSEL = True Then

                            intTenpoCd = .mudtTENPO_SET(i).intCd

                            gintTenpo_max = gintTenpo_max + 1

                            ReDim Preserve gintTenpo(gintTenpo_max)

                            gintTenpo(gintTenpo_max) = intTenpoCd

                        End If
                    Next i

                End With

                Fnc実行処理 = Fnc実行処理_Main()

            End If
        End If

    End Function


    ''' <summary>
    ''' Returns False as soon as any database step fails; each later step is guarded by the result
    ''' so far, so the first failure stops further work and leads to a rollback.
    ''' </summary>
    Private Function Fnc実行処理_Main() As Boolean

        Dim objProcess As Process

        Fnc実行処理_Main = True

        gintWrite_Co = 0
        gintTouroku_Co = 0

        lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

        gobjCommDB.psbログ出力("実行処理開始しました。")
        CntFP.mcntFPstrMsg = "実行処理中です。"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        'テーブル作成
        Urtzt101Rows = CreateUrtzt101DataTable()

        '配列サイズ設定
        With gobjURTZ配列
            ' Sizing must come before filling: SubURTZ_配列_Max_Get counts the rows each array
            ' needs, the arrays are ReDimmed to those counts, and the write indexes are set to -1
            ' so the first stored row goes to index 0.
            .SubUrtzM_配列_Clear()
            .SubUrtzT_配列_Clear()

            gintUrtzM_Max = 0
            gintUrtzT_Max = 0

            SubURTZ_配列_Max_Get()

            .SubUrtzM_配列_ReDim(gintUrtzM_Max)
            .SubUrtzT_配列_ReDim(gintUrtzT_Max)

            gintUrtzM_Co = -1
            gintUrtzT_Co = -1
            SubURTZ_配列_Data_set()

            ' The arrays are filled in memory before the transaction opens; only the inserts and
            ' updates below run inside it, so a rollback discards all of them together.
            mtrnOracle = mcnnMate.BeginTransaction()
            gobjURTZ配列.mtrnOracle = mtrnOracle

            'URTZM_InSert処理
            .gintMax = gintUrtzM_Max
            If .FncURTZM_InSert配列 = True Then
            Else
                Fnc実行処理_Main = False
            End If

            'URTZT_InSert処理
            If Fnc実行処理_Main = True Then
                .gintMax = gintUrtzT_Max
                If .FncURTZT_InSert配列 = True Then
                Else
                    Fnc実行処理_Main = False
                End If
            End If

            If Fnc実行処理_Main = True Then
                ' The history tables URPRM and URPRT receive the same rows, sized by the same
                ' counts, only when the setting is 1.
                If gintIni履歴実行 = 1 Then
                    'URPRM_InSert処理
                    .gintMax = gintUrtzM_Max
                    If .FncURPRM_InSert配列 = True Then
                    Else
                        Fnc実行処理_Main = False
                    End If

                    'URPRT_InSert処理
                    If Fnc実行処理_Main = True Then
                        .gintMax = gintUrtzT_Max
                        If .FncURPRT_InSert配列 = True Then
                        Else
                            Fnc実行処理_Main = False
                        End If
                    End If
                End If
            End If
        End With

        If Fnc実行処理_Main = True Then
            If mintZaikoUp = 1 Then
                ' The stock objects are handed the same transaction so their updates commit or
                ' roll back with the inserts above.
                gobjSyohn配列.mtrnOracle = mtrnOracle
                gobjBSyohn.mtrnOracle = mtrnOracle

                Call subZAIKO_Table_Data_Set()

                Fnc実行処理_Main = FncSyohn_在庫_Up_Go()

                If Fnc実行処理_Main = True Then
                    If gintBSyohn_Zaiko = 1 Then
                        Fnc実行処理_Main = FncBSyohn_在庫_Up_Go()
                    End If
                End If

                ' The stock work tables are cleared whether or not the update succeeded, so a
                ' later run starts empty.
                gdtbZaikoS.Clear()
                gdtbZaikoB.Clear()

            End If
        End If

        If Fnc実行処理_Main = True Then
            If mintCrossMall = 1 Then
                gobjTANAKAN配列.mtrnOracle = mtrnOracle

                Fnc実行処理_Main = FncTanakan_Up_Go()

                gdtbCrossMall.Clear()
            End If
        End If

        lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        If Fnc実行処理_Main = True Then
            ' Commit happens only when every step succeeded; otherwise nothing is kept.
            mtrnOracle.Commit()
        Else
            mtrnOracle.Rollback()
        End If

        If Fnc実行処理_Main = True Then
            If mintCrossMall = 1 Then
                If gintCrossMall_Max <> 0 Then
                    ' H0171MT.exe is started only after a successful commit and only when
                    ' CrossMall rows exist. It receives gintSEQ as its argument, and this code
                    ' does not wait for it; disposing the Process object does not stop the started
                    ' program.
                    objProcess = New Process
                    With objProcess.StartInfo
                        .FileName = gstrAPL_PATH & "\" & "H0171MT.exe"
                        .Arguments = " " & Format(gintSEQ, "0") & " "
                    End With
                    objProcess.Start()
                    objProcess.Dispose()
                End If
            End If
        End If

        If Fnc実行処理_Main = True Then
            Fnc実行処理_Main = Fnc実行後処理()
        End If

        If Fnc実行処理_Main = True Then
            ' In auto-run mode no message box is shown; the Shown handler that runs it logs the
            ' end and closes the form, on success as well as on failure.
            If gblnAutoRun = False Then
                MsgBox("実行処理を終了しました。")
                gobjCommDB.psbログ出力("実行処理を終了しました。")
            Else
                gobjCommDB.psbログ出力("実行処理を終了しました。")
            End If
        Else
            If gblnAutoRun = False Then
                MsgBox("実行中にエラーが発生しました。")
                gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            Else
                gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            End If
        End If

        ' F12 is turned off and the function keys redrawn after every run, successful or not, so
        ' the same data cannot be posted twice from this screen.
        Fkey(12) = False
        Call subFkey_Function()

    End Function

    ''' <summary>
    ''' First pass: counts one URTZM row per line with an error code below 9, and collects each
    ''' slip's distinct tax-rate and tax-number pairs so that the slip's URTZT rows can be counted
    ''' when its closing line is reached.
    ''' </summary>
    Private Sub SubURTZ_配列_Max_Get()

        Dim intMax As Integer
        Dim intLine As Integer

        Dim dtrowTemp As DataRow

        ' The read count is taken from the label text, so the label must already hold a number
        ' when this runs.
        intMax = CInt(lblRead_Co.Text)

        Urtzt101Rows.Clear()

        For intLine = 1 To intMax
            If gudtURTZ(intLine).mintERR < 9 Then
                gintUrtzM_Max = gintUrtzM_Max + 1
                With gudtURTZ(intLine)
                    ' Find looks up by the table's primary key, so the values must be given in key
                    ' order, tax rate then tax number. Only new pairs are added, and their amount
                    ' columns start at 0.
                    dtrowTemp = Urtzt101Rows.Rows.Find( _
                           New Object() {.mdecTAXRATE, .mintTAXNO})
                    If dtrowTemp Is Nothing = True Then
                        dtrowTemp = Urtzt101Rows.NewRow
                        dtrowTemp("TaxRate") = .mdecTAXRATE
                        dtrowTemp("TaxNo") = .mintTAXNO

                        Urtzt101Rows.Rows.Add(dtrowTemp)
                    End If

                    If FncMax_Get_Main(intLine) = True Then

                    End If

                End With
            End If
        Next intLine

    End Sub

    Private Function FncMax_Get_Main(ByVal intLine As Integer) As Boolean

        FncMax_Get_Main = True

        ' A line number of 999 closes a slip: its URTZT rows are counted, then the tax pairs are
        ' cleared so the next slip starts fresh. The function always returns True.
        If gudtURTZ(intLine).mintLine = 999 Then
            subURTZT_Max_get(intLine)
            Urtzt101Rows.Clear()
        End If

    End Function

    ''' <summary>
    ''' Counts the URTZT rows for one closing line: one base row, then one payment row for each
    ''' nonzero KEI field, or a single row when they sum to zero, then one row per distinct tax
    ''' pair. For example, KEI1=1000 and KEI3=500 with two tax pairs gives 1 + 2 + 2 = 5.
    ''' </summary>
    Private Sub subURTZT_Max_get(ByVal intLine As Integer)

        Dim decCreditKei As Decimal
        Dim Row As DataRow
        With gudtURTZ(intLine)

            gintUrtzT_Max = gintUrtzT_Max + 1

            decCreditKei = .mdecKEI1 + .mdecKEI2 + .mdecKEI3 + .mdecKEI4 + .mdecKEI5 _
                        + .mdecKEI6 + .mdecKEI7 + .mdecKEI8 + .mdecKEI9 + .mdecKEI10 _
                        + .mdecKEI11 + .mdecKEI12 + .mdecKEI13 + .mdecKEI14 + .mdecKEI15 _
                        + .mdecKEI16 + .mdecKEI17 + .mdecKEI18 + .mdecKEI19 + .mdecKEI20

            ' The test is on the sum, so nonzero fields that cancel out, such as 100 and -100,
            ' also take the single-row branch.
            If decCreditKei = 0 Then
                gintUrtzT_Max = gintUrtzT_Max + 1

            Else
                If .mdecKEI1 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI2 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI3 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI4 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI5 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI6 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI7 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI8 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI9 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI10 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI11 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI12 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI13 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI14 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI15 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI16 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI17 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI18 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI19 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

                If .mdecKEI20 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If

            End If

            For Each Row In Urtzt101Rows.Rows

                gintUrtzT_Max = gintUrtzT_Max + 1

            Next Row
        End With

    End Sub


    ''' <summary>
    ''' Second pass: fills the arrays in the same line order and with the same skip and slip rules
    ''' as the first pass, so the number of rows written matches the sizes already allocated.
    ''' </summary>
    Private Sub SubURTZ_配列_Data_set()

        Dim intMax As Integer
        Dim intLine As Integer

        intMax = CInt(lblRead_Co.Text)

        gintWrite_Co = 0
        gintTouroku_Co = 0
        gintUrtzM_Co = -1
        gintUrtzT_Co = -1

        Urtzt101Rows.Clear()

        For intLine = 1 To intMax

            If gudtURTZ(intLine).mintERR < 9 Then
                gintWrite_Co = gintWrite_Co + 1

                If FncWrite_Item_main(intLine) = True Then

                    ' The stamp converts the formatted date and time text to integers (Option
                    ' Strict is off), and Fnc実行後処理_Go later writes them to the OK file.
                    gudtURTZ(intLine).mintSyoriDate = Format(Now, "yyyyMMdd")
                    gudtURTZ(intLine).mintSyoriTime = Format(Now, "HHmmss")

                End If

            End If

            ' Skipped lines leave the count unchanged, so when it sits on a multiple of 100,
            ' including 0, the label is refreshed again on the following lines.
            If gintWrite_Co Mod 100 = 0 Then
                lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
                lblSyori_Co.Refresh()
            End If

            If gintTouroku_Co Mod 100 = 0 Then
                lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")
                lblTouroku_Co.Refresh()
            End If

            ' The progress bar advances on every line, including skipped ones, so it reaches the
            ' read count at the end.
            CntFP.mcntFPintPbar(1) = intLine
            CntFP.cntsubFP_Disp(6)

        Next intLine

    End Sub

    Private Function FncWrite_Item_main(ByVal intLine As Integer) As Boolean
        FncWrite_Item_main = True

        If gudtURTZ(intLine).mintLine = 999 Then
            Call subURTZM_Set(intLine)

            Call subURTZT_Set(intLine)

            gdecKOSU = 0
            gdecURKEIS = 0
            gdecNEBK = 0
            gdecSTAX_ALL = 0
            gdecUTAX_ALL = 0
            gdecHTAX_ALL = 0

            gdecSTAX = 0
            gdecUTAX = 0

            Urtzt101Rows.Clear()

        Else
            Call subURTZM_Set(intLine)

        End If

    End Function

    ''' <summary>
    ''' The table is keyed on tax rate plus tax number, so each pair occurs once per slip. All
    ''' amount columns default to 0, so rows added with only key values, as in the first pass, can
    ''' be summed into at once.
    ''' </summary>
    Private Function CreateUrtzt101DataTable() As DataTable
        '集計用テーブルスキーマ作成

        Dim Urtzt101Table As New DataTable

        'キー項目
        Dim CTaxRate As DataColumn = Urtzt101Table.Columns.Add("TaxRate", _
                                        System.Type.GetType("System.Decimal"))
        Dim CTaxNo As DataColumn = Urtzt101Table.Columns.Add("TaxNo", _
                                        System.Type.GetType("System.Decimal"))
        Urtzt101Table.PrimaryKey = New DataColumn() {CTaxRate, CTaxNo}
        '集計項目
        Urtzt101Table.Columns.Add("STaxedAmount", _
                System.Type.GetType("System.Decimal")).DefaultValue = 0
        Urtzt101Table.Columns.Add("UTaxedAmount", _
                System.Type.GetType("System.Decimal")).DefaultValue = 0
        Urtzt101Table.Columns.Add("HTaxedAmount", _
                System.Type.GetType("System.Decimal")).DefaultValue = 0
        Urtzt101Table.Columns.Add("STax", _
            System.Type.GetType("System.Decimal")).DefaultValue = 0
        Urtzt101Table.Columns.Add("UTax", _
            System.Type.GetType("System.Decimal")).DefaultValue = 0

        Return Urtzt101Table
    End Function

    Public Sub sub画面初期化()

        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        lblRead_Co.Text = ""
        lblOK_Co.Text = ""
        lblOKNG_Co.Text = ""
        lblNG_CO.Text = ""
        lblSyori_Co.Text = ""
        rbnERROff.Checked = True

        ' The warning reflects only whether an NG file exists from an earlier run; its contents
        ' are not checked.
        If System.IO.File.Exists(gstrNGFile) = True Then
            lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Memo.Text = ""
        End If

        ' The type and header flags shown here are the same ones Fnc実行後処理_Go uses to skip leading
        ' lines of the read file.
        If gint1LineFlag = 1 Then

            If gstr種別 = "" Then
                lbl種別.Text = "ファイル種別の行があります。"
            Else
                lbl種別.Text = "ファイル種別の行があります。種別は : " & gstr種別 & " :です。 "
            End If
        Else
            lbl種別.Text = "種別の行はありません。"
        End If

        If gint2LineFlag = 1 Then
            lblヘッド.Text = "ヘダーの行があります。"
        Else
            lblヘッド.Text = "ヘダーの行はありません。"
        End If

        lblTouroku_Co.Text = ""

        '初期化
        gFrm店舗選択.mstr名称 = "対象店舗自由"
        gFrm店舗選択.subProc_Ｇ全解除()

        Fkey(eFnKeys.F2) = True
        Fkey(eFnKeys.F4) = False
        Fkey(eFnKeys.F6) = False
        Fkey(eFnKeys.F7) = False
        Fkey(eFnKeys.F8) = False
        Fkey(eFnKeys.F9) = False
        Fkey(eFnKeys.F11) = True
        Fkey(eFnKeys.F10) = True
        ' F12, which triggers the run, starts disabled when the system type is 1 and enabled
        ' otherwise.
        If gobjCommDB.gintSYS_TYPE = 1 Then
            Fkey(eFnKeys.F12) = False
        Else
            Fkey(eFnKeys.F12) = True
        End If
        Fkey(eFnKeys.F13) = False
        Fkey(eFnKeys.F14) = True
        Fkey(eFnKeys.F18) = True
        Fkey(eFnKeys.F22) = True

        Call subFkey_Function()

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        CntFP.mcntFPintPbar(0) = 0
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

    End Sub


    '/ /-------------------------------------------------------
    '    / / <機能>       PDFファイルパス取得
    '    / / <機能説明>   PDFファイルパス取得を行う
    '    / / <備考>       なし
    '    / /-------------------------------------------------------
    Private Function FncPDFFile_Out() As Integer

        Dim strFileName As String

        ' Full-width and half-width spaces are both removed from the header title before it is
        ' used for the dialog title and the default file name.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' pfcCSV_Write_Main runs the save step with the settings above; its status code becomes
        ' this function's result and chooses the message shown: 0, 1 and 2 map to messages 29, 21
        ' and 22, and any other code maps to 20.
        Call gobjCommDB.pfcCSV_Write_Main()
        strFileName = gobjCommDB.mstrCSV_Write_File_Name
        '動作状況の表示

        FncPDFFile_Out = gobjCommDB.mintCSV_Write_Status

        Select Case FncPDFFile_Out
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)

        End Select
    End Function

End Class
