Imports H0591MTA

''' <summary>F10 読込, F12 実行, F11 検索 and the unattended run.</summary>
Public Class ImportTests

    ''' <summary>A good line of the shipped layout: store 1, slip 1001, line 1, JAN of the seed, 2 × 1100 with tax.</summary>
    Public Const GOOD_LINE As String = "1,20261201,101500,1001,1,1,1,4901234567894,,10,2,1100,770,2200,1,"

    <Fact>
    Public Sub F10_CountsLinesAndTurnsExecuteOn()
        InDomain(AddressOf F10Scenario)
    End Sub

    Private Shared Sub F10Scenario()
        Prepare()
        ' The third line's store becomes 9, which the store check refuses, giving 3 read, 2 OK and
        ' 1 NG.
        WriteCsv(GOOD_LINE, GOOD_LINE.Replace(",1001,1,", ",1001,2,"), GOOD_LINE.Replace("1,20261201", "9,20261201"))
        RunMain(Sub(frm)
                    Key(frm, 10)
                    Assert.Equal("3", frm.lblRead_Co.Text)
                    Assert.Equal("2", frm.lblOK_Co.Text)
                    Assert.Equal("1", frm.lblNG_CO.Text)
                    ' A read with OK lines turns F12, F3 and F5 on and F10 off, the reverse of the
                    ' start state checked in StartTests.
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(12))
                    Assert.False(frm.CntFP.mcntFPintF_FUNC(10))
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(3))
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(5))
                    Assert.Contains("店舗(9)", gudtURTZ(3).mstrErr)
                End Sub)
    End Sub

    <Fact>
    Public Sub F12_WritesSalesTablesAndFiles()
        InDomain(AddressOf F12Scenario)
    End Sub

    Private Shared Sub F12Scenario()
        Prepare()
        WriteCsv(GOOD_LINE, GOOD_LINE.Replace(",1001,1,", ",1001,2,"), GOOD_LINE.Replace("1,20261201", "9,20261201"))
        RunMain(Sub(frm)
                    ' The NG line is left out, so both the processed count and the registered
                    ' count are 2.
                    Assert.Equal({"実行処理を終了しました。"}, ReadAndExecute(frm))
                    Assert.Equal("2", frm.lblSyori_Co.Text)
                    Assert.Equal("2", frm.lblTouroku_Co.Text)
                End Sub)
        Dim dtbM = Query("SELECT * FROM URTZM ORDER BY GYO")
        Assert.Equal(2, dtbM.Rows.Count)
        ' URKEIS keeps the line's 2200 as given, URKEI is 2200 / 1.1 = 2000, and DKIN is 770 / 1.1
        ' = 700.
        Assert.Equal(2200D, CDec(dtbM.Rows(0)("URKEIS")))
        Assert.Equal(2000D, CDec(dtbM.Rows(0)("URKEI")))
        Assert.Equal(700D, CDec(dtbM.Rows(0)("DKIN")))
        Dim dtbT = Query("SELECT DKUBN, DATA1 FROM URTZT ORDER BY GYO")
        ' One slip of two lines yields three URTZT rows: DATA1 4400 is 2 × 2200, and 10 is
        ' GOOD_LINE's tenth field.
        Assert.Equal({"0:1", "1:4400", "101:10"}, dtbT.Rows.Cast(Of DataRow).Select(Function(r) r("DKUBN") & ":" & CDec(r("DATA1"))).ToArray())
        Assert.False(File.Exists(ReadFile))
        ' Accepted lines go to the OK file as 正常 lines, and the refused third line goes to the NG
        ' file tagged with its number, 3.
        Assert.Equal(2, File.ReadAllLines(OkFile).Count(Function(s) s.StartsWith("正常,")))
        Assert.StartsWith("未処理エラー,3,", File.ReadAllLines(NgFile).Single())
    End Sub

    <Fact>
    Public Sub F11_ChosenFileIsShownAndRead()
        InDomain(AddressOf F11Scenario)
    End Sub

    Private Shared Sub F11Scenario()
        Prepare()
        Dim strOther As String = Path.Combine(CsvDir, "OTHER.CSV")
        File.WriteAllLines(strOther, {CSV_HEAD, GOOD_LINE}, New Text.UTF8Encoding(False))
        RunMain(Sub(frm)
                    ' Cancelling the dialog keeps the default path; backslashes become slashes
                    ' only for the comparison.
                    AnswerFileDialog(Nothing)
                    Key(frm, 11)
                    Assert.Equal(ReadFile, frm.txtRead_File.Text.Replace("\", "/"))

                    AnswerFileDialog(strOther)
                    Key(frm, 11)
                    Assert.Equal(strOther, frm.txtRead_File.Text)
                    ' Only OTHER.CSV is written in this scenario, so the OK count of 1 comes from
                    ' the chosen file.
                    Key(frm, 10)
                    Assert.Equal("1", frm.lblOK_Co.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub UnattendedRun_ReadsExecutesAndEnds()
        Prepare()
        WriteCsv(GOOD_LINE)
        ' Runs the program with argument "1" instead of through the form. Exit code 0, one URTZM
        ' row, the removed file and both log lines show a full read and execute.
        Assert.Equal(0, RunProgram("1"))
        Assert.Equal(1, Query("SELECT * FROM URTZM").Rows.Count)
        Assert.False(File.Exists(ReadFile))
        Assert.Contains("自動実行開始しました。", LogText())
        Assert.Contains("自動実行終了しました。", LogText())

        ' The first run removed the read file, so the second finds nothing, logs a failed read,
        ' and still exits with 0.
        Assert.Equal(0, RunProgram("1"))
        Assert.Contains("処理対象はありませんでした。", LogText())
        Assert.Contains("読込処理失敗しました。", LogText())
    End Sub

End Class
