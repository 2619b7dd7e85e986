Imports H0591MTA

''' <summary>The rules F10 and F12 rest on.</summary>
Public Class ImportRuleTests

    ''' <summary>
    ''' Reused from ImportTests so that each case below differs from the good line in one field, and
    ''' its error can be traced to that field.
    ''' </summary>
    Private Const GOOD_LINE As String = ImportTests.GOOD_LINE

    <Fact>
    Public Sub F10_LineChecks_MarkErrorLines()
        InDomain(AddressOf LineChecksScenario)
    End Sub

    Private Shared Sub LineChecksScenario()
        ' A blank register is allowed: it is read as 0, which the register check refuses.
        Prepare(definition:=Sub(ByRef d As mFrmH0591MTA.XmlData) d.Xmlレジ = d.Xmlレジ.Replace(",0004,1,", ",0004,0,"))
        ' In order, the CSV lines are: one cut to 10 fields against GOOD_LINE's 16, one with
        ' register 5, one whose JAN differs in the last digit, one whose total of 2000 does not
        ' match 2 × 1100 = 2200, one with 3 in the seventh field, and one with an empty register.
        WriteCsv("1,20261201,101500,1001,1,1,1,4901234567894,,10",
                 GOOD_LINE.Replace(",1001,1,1,1,", ",1002,1,5,1,"),
                 GOOD_LINE.Replace(",4901234567894,", ",4901234567890,"),
                 GOOD_LINE.Replace(",2,1100,770,2200,", ",2,1100,770,2000,"),
                 GOOD_LINE.Replace(",1,1,1,4901", ",1,1,3,4901"),
                 GOOD_LINE.Replace(",1001,1,1,1,", ",1003,1,,1,"))
        ' gudtURTZ is indexed from 1 in file order, so gudtURTZ(n) holds the error text of the
        ' n-th CSV line; all six lines are refused, so the OK count is 0.
        RunMain(Sub(frm)
                    Key(frm, 10)
                    Assert.Equal("0", frm.lblOK_Co.Text)
                    Assert.Equal("6", frm.lblNG_CO.Text)
                    Assert.Contains("全体長(10)", gudtURTZ(1).mstrErr)
                    Assert.Contains("レジ(5)", gudtURTZ(2).mstrErr)
                    Assert.Contains("商品(4901234567890)", gudtURTZ(3).mstrErr)
                    Assert.Contains("売上売価合計税込(C)", gudtURTZ(4).mstrErr)
                    Assert.Contains("区分(C)", gudtURTZ(5).mstrErr)
                    Assert.Contains("レジ(0)", gudtURTZ(6).mstrErr)
                    ' With no line accepted, F12 stays off and nothing can be executed.
                    Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
                End Sub)
    End Sub

    <Fact>
    Public Sub F10_DuplicateSlips_InFileAndStored()
        InDomain(AddressOf DuplicateScenario)
    End Sub

    Private Shared Sub DuplicateScenario()
        ' Stores slip 2000 with the same date, store, register and 区分 as GOOD_LINE, so a file line
        ' using that slip number clashes with the table.
        Prepare(strSQL:={"INSERT INTO URTZT (KAISYA, SDATE, TENPO, REGNO, KUBN, DENP, KYAKU, TANTO, GYO) VALUES (1, 20261201, 1, 1, 1, 2000, 0, 1, 1)"})
        ' Line 999 ends a slip: the one of slip 2000 goes with it, that of slip 1003 is a slip of its own.
        WriteCsv(GOOD_LINE, GOOD_LINE.Replace(",1001,", ",1002,"), GOOD_LINE, GOOD_LINE.Replace(",1001,", ",2000,"),
                 GOOD_LINE.Replace(",1001,1,", ",2000,999,"), GOOD_LINE.Replace(",1001,1,", ",1003,999,"))
        ' The OK count of 3 covers the first, second and sixth CSV lines. The third repeats the
        ' first inside the file, and the fourth repeats the stored slip. The fifth gets the plain
        ' 伝票重複 error, and the sixth carries no error (mintERR 0).
        RunMain(Sub(frm)
                    Key(frm, 10)
                    Assert.Equal("3", frm.lblOK_Co.Text)
                    Assert.Contains("(内部伝票重複エラー)", gudtURTZ(3).mstrErr)
                    Assert.Contains("(外部伝票重複エラー)", gudtURTZ(4).mstrErr)
                    Assert.Contains("(伝票重複エラー)", gudtURTZ(5).mstrErr)
                    Assert.Equal(0, gudtURTZ(6).mintERR)
                End Sub)
    End Sub

    <Fact>
    Public Sub F10_LockDate_RefusesOlderSlips()
        InDomain(AddressOf LockDateScenario)
    End Sub

    Private Shared Sub LockDateScenario()
        ' The lock date is 20261130 and the second line is dated that same day, so a date equal to
        ' the lock date is refused too.
        Prepare(strSQL:={"UPDATE SYSTM SET URILOCK = 20261130", "INSERT INTO SNAME VALUES (1, 999, 179, 'ロック', 1, 0)"})
        WriteCsv(GOOD_LINE, GOOD_LINE.Replace(",20261201,", ",20261130,"))
        Dim lstMsg As New List(Of String)
        ' AnswerMsgBox gathers the shown messages into lstMsg. A single lock message, an empty OK
        ' label (not "0") and F12 off show that the whole read stops rather than marking lines NG.
        RunMain(Sub(frm)
                    AnswerMsgBox(lstMsg)
                    Key(frm, 10)
                    Assert.Equal({"移動ロック日 2026/11/30 以前のデータが含まれています。取り込みできません。"}, lstMsg)
                    Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
                    Assert.Equal("", frm.lblOK_Co.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub F10_FileOfAnotherKind_ReadsNothing()
        InDomain(AddressOf KindScenario)
    End Sub

    Private Shared Sub KindScenario()
        ' The definition's 種別 entry is changed from 0000 to 0001, and the file then opens with
        ' 仕入データ where 売上データ is awaited.
        Prepare(definition:=Sub(ByRef d As mFrmH0591MTA.XmlData) d.Xml種別 = d.Xml種別.Replace("売上データ,0000", "売上データ,0001"))
        File.WriteAllLines(ReadFile, {"仕入データ", CSV_HEAD, GOOD_LINE})
        Dim lstMsg As New List(Of String)
        RunMain(Sub(frm)
                    AnswerMsgBox(lstMsg)
                    Key(frm, 10)
                    Assert.Equal({"ファイルの種別が違います。"}, lstMsg)
                    Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
                    Assert.Equal("", frm.lblOK_Co.Text)
                    ' The file is free again: it can be mended and read.
                    File.WriteAllLines(ReadFile, {"売上データ", CSV_HEAD, GOOD_LINE})
                    Key(frm, 10)
                    Assert.Equal("1", frm.lblOK_Co.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub F12_SlipNumbersFromSequence_SplitAtLineLimit()
        InDomain(AddressOf SplitScenario)
    End Sub

    Private Shared Sub SplitScenario()
        ' URDENGYO 4 leaves 2 lines a slip; without slip and line columns the numbers are the program's.
        Prepare(definition:=Sub(ByRef d As mFrmH0591MTA.XmlData)
                                d.Xml伝票番号 = d.Xml伝票番号.Replace(",0001,004,", ",0000,004,")
                                d.Xml行番号 = d.Xml行番号.Replace(",0001,005,", ",0000,005,")
                            End Sub,
                strSQL:={"UPDATE SYSTM SET URDENGYO = 4", "UPDATE SEQ SET VAL = 500 WHERE NAME = 'URTZ999'"})
        ' Three identical lines raise no duplicate error here, because the slip and line numbers
        ' come from the program and not from the file.
        WriteCsv(GOOD_LINE, GOOD_LINE, GOOD_LINE)
        Dim lstMsg As List(Of String) = Nothing
        RunMain(Sub(frm) lstMsg = ReadAndExecute(frm))
        Dim dtbM = Query("SELECT DENP, GYO FROM URTZM ORDER BY DENP, GYO")
        Dim intFirst As Integer = CInt(dtbM.Rows(0)("DENP"))
        Assert.True(intFirst > 500)
        Assert.Equal({intFirst & ":1", intFirst & ":2", (intFirst + 1) & ":1"}, dtbM.Rows.Cast(Of DataRow).Select(Function(r) r("DENP") & ":" & r("GYO")).ToArray())
        ' One DKUBN 0 row is expected per slip, matching the single such row F12Scenario gets for
        ' its one slip.
        Assert.Equal(2, Query("SELECT * FROM URTZT WHERE DKUBN = 0").Rows.Count)
    End Sub

    <Fact>
    Public Sub F12_PricesWithoutTax_FollowRateOfDateAndRounding()
        InDomain(AddressOf PriceScenario)
    End Sub

    Private Shared Sub PriceScenario()
        ' HASU 3 rounds up; the seed's tax 1 is 8 % before 2019/10/01 and 10 % from then.
        Prepare(strSQL:={"UPDATE SYSTM SET HASU = 3"})
        ' The first line is dated 20190930 at 8 %, and its 1080 amounts give 1080 / 1.08 = 1000
        ' for both URKEI and DKIN. The second is at 10 %: URKEI is 1000 / 1.1 = 909.09…, rounded
        ' up to 909.1, and DKIN is 770 / 1.1 = 700.
        WriteCsv(GOOD_LINE.Replace(",20261201,101500,1001,", ",20190930,101500,1001,").Replace(",2,1100,770,2200,", ",1,1080,1080,1080,"),
                 GOOD_LINE.Replace(",1001,", ",1002,").Replace(",2,1100,770,2200,", ",1,1000,770,1000,"))
        Dim lstMsg As List(Of String) = Nothing
        RunMain(Sub(frm) lstMsg = ReadAndExecute(frm))
        Dim dtbM = Query("SELECT TAXRATE, URKEI, DKIN FROM URTZM ORDER BY DENP")
        Assert.Equal({"8:1000:1000", "10:909.1:700"}, dtbM.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("TAXRATE")) & ":" & CDec(r("URKEI")) & ":" & CDec(r("DKIN"))).ToArray())
    End Sub

    <Fact>
    Public Sub F12_FailedStep_WritesNothing()
        InDomain(AddressOf FailScenario)
    End Sub

    Private Shared Sub FailScenario()
        ' The trigger aborts every insert into URTZT, so the F12 run fails. The asserts then
        ' expect no URTZM row and the read file left in place.
        Prepare(strSQL:={"CREATE TRIGGER REFUSE BEFORE INSERT ON URTZT BEGIN SELECT RAISE(ABORT, 'refused'); END"})
        WriteCsv(GOOD_LINE)
        Dim lstMsg As List(Of String) = Nothing
        RunMain(Sub(frm)
                    lstMsg = ReadAndExecute(frm)
                    Assert.Equal(0, Query("SELECT * FROM URTZM").Rows.Count)
                    Assert.True(File.Exists(ReadFile))
                    ' Nothing stays locked: once the refusal is gone, 中止 and a new read put the file in.
                    Query("DROP TRIGGER REFUSE")
                    Key(frm, 3)
                    AnswerMsgBox(lstMsg)
                    Key(frm, 10)
                    Key(frm, 12)
                End Sub)
        ' The list holds the failing run's error first, then, gathered through AnswerMsgBox, the
        ' completion message of the second F12.
        Assert.Equal({"実行中にエラーが発生しました。", "実行処理を終了しました。"}, lstMsg)
        Assert.Equal(1, Query("SELECT * FROM URTZM").Rows.Count)
        Assert.False(File.Exists(ReadFile))
    End Sub

    <Fact>
    Public Sub F12_Options_WriteHistoryStockAndCrossMall()
        InDomain(AddressOf OptionsScenario)
    End Sub

    Private Shared Sub OptionsScenario()
        ' 履歴実行 1; 999/25 stock on, 999/40 all stores under store 0 and per store, 999/451 CrossMall on.
        Prepare(settings:=Sub(x) x.Xml履歴実行 = "1",
                strSQL:={"INSERT INTO SNAME VALUES (1, 999, 25, '在庫', 1, 0)", "INSERT INTO SNAME VALUES (1, 999, 40, '店舗', 1, 1)",
                         "INSERT INTO SNAME VALUES (1, 999, 451, 'CrossMall', 0, 1)", "INSERT INTO TANRI VALUES (1, 1, 20260101)"})
        ' These are two lines of slip 1001, each with quantity 2, so stock drops by 2 × 2 = 4 both
        ' in SYOHN under store 0 and in BSYOHN under store 1.
        WriteCsv(GOOD_LINE, GOOD_LINE.Replace(",1001,1,", ",1001,2,"))
        Dim lstMsg As List(Of String) = Nothing
        RunMain(Sub(frm) lstMsg = ReadAndExecute(frm))
        ' Two URPRM rows and three URPRT rows match the URTZM and URTZT counts F12Scenario gets
        ' for one slip of two lines.
        Assert.Equal(2, Query("SELECT * FROM URPRM").Rows.Count)
        Assert.Equal(3, Query("SELECT * FROM URPRT").Rows.Count)
        Assert.Equal(-4D, CDec(Query("SELECT ZKOSU FROM SYOHN WHERE TENPO = 0").Rows(0)(0)))
        Assert.Equal(-4D, CDec(Query("SELECT ZKOSU FROM BSYOHN WHERE TENPO = 1 AND CD = 4901234567894").Rows(0)(0)))
        Assert.Equal(4901234567894L, CLng(Query("SELECT TJAN FROM TANAKAN WHERE TTENPO = 1001").Rows(0)(0)))
        Dim strLog As String = Path.Combine(AppDir, "H0171MT.log")
        ' The log is polled up to 100 times at 100 ms, about ten seconds. If it never appears,
        ' ReadAllText throws and the test fails.
        For i As Integer = 1 To 100
            If File.Exists(strLog) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("1001", File.ReadAllText(strLog).Trim())
    End Sub

End Class
