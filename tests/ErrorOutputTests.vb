Imports H0591MTA

''' <summary>F5 ｴﾗｰ表示, F6 ｴﾗｰ印字, F7 ｴﾗｰＰＤＦ, F8 ｴﾗｰCSV after F10 found an error line (line 2, store 9).</summary>
Public Class ErrorOutputTests

    ''' <summary>
    ''' F10 reads the two prepared lines; exactly one error line is required before any error output
    ''' key is tried.
    ''' </summary>
    Private Shared Sub ReadWithError(ByVal frm As mFrmH0591MTA)
        Key(frm, 10)
        Assert.Equal("1", frm.lblNG_CO.Text)
    End Sub

    Private Shared Sub PrepareWithError(Optional definition As DefinitionEdit = Nothing)
        Prepare(definition:=definition)
        ' The Replace changes the store field in front of the date from 1 to 9, which the error
        ' output later names as store 9.
        WriteCsv(ImportTests.GOOD_LINE, ImportTests.GOOD_LINE.Replace("1,20261201", "9,20261201"))
    End Sub

    <Fact>
    Public Sub F5_ShowsErrorLinesOnScreen()
        InDomain(AddressOf F5Scenario)
    End Sub

    Private Shared Sub F5Scenario()
        PrepareWithError()
        Dim strShown As String = Nothing
        RunMain(Sub(frm)
                    ReadWithError(frm)
                    ' Registered before F5 because the report viewer opens modally; its page text
                    ' is copied out and the viewer closed so that Key can return.
                    Answer(Of mFrmRptPrint)(Sub(rpt)
                                                strShown = rpt.Viewer1.txtPages.Text
                                                rpt.Close()
                                            End Sub)
                    Key(frm, 5)
                End Sub)
        Assert.Contains("ライン", strShown)
        Assert.Matches("2 +20261201 +9 +1 +1001 +1 +4901234567894 +未処理エラー +,店舗\(9\)", strShown)
    End Sub

    <Fact>
    Public Sub F6_PrintsOnTheDefinitionsPrinter()
        InDomain(AddressOf F6Scenario)
    End Sub

    Private Shared Sub F6Scenario()
        ' Only the definition's printer name changes; the spool file's first line must name that
        ' printer.
        PrepareWithError(Sub(ByRef d As mFrmH0591MTA.XmlData) d.Xmlプリンター = "PRN-売上")
        RunMain(Sub(frm)
                    ReadWithError(frm)
                    Key(frm, 6)
                    Assert.Equal("印刷が終了しました。", frm.CntFP.mcntFPstrMsg)
                End Sub)
        ' Prepare deletes this spool file from AppDir, so its text comes from this run's print
        ' alone.
        Dim strSpool As String = File.ReadAllText(Path.Combine(AppDir, GrapeCity.ActiveReports.Document.SectionDocument.SPOOL_FILE))
        Assert.StartsWith("=== PRN-売上 ", strSpool)
        Assert.Contains("未処理エラー", strSpool)
    End Sub

    <Fact>
    Public Sub F7_WritesPdfToChosenFile()
        InDomain(AddressOf F7Scenario)
    End Sub

    Private Shared Sub F7Scenario()
        PrepareWithError()
        Dim strPdf As String = Path.Combine(PdfDir, "errors.PDF")
        RunMain(Sub(frm)
                    ReadWithError(frm)
                    ' A cancelled dialog must write nothing: the PDF folder, emptied by Prepare,
                    ' stays empty until the second F7 gives a file name.
                    AnswerFileDialog(Nothing)
                    Key(frm, 7)
                    Assert.Empty(Directory.GetFiles(PdfDir))
                    AnswerFileDialog(strPdf)
                    Key(frm, 7)
                End Sub)
        Dim strText As String = File.ReadAllText(strPdf)
        ' The file is checked as text: the PDF 1.4 header, one page in the page tree, and the end
        ' marker followed by a line feed.
        Assert.StartsWith("%PDF-1.4", strText)
        Assert.Contains("/Count 1", strText)
        Assert.EndsWith("%%EOF" & vbLf, strText)
    End Sub

    <Fact>
    Public Sub F8_WritesCsvAndRemembersFolder()
        InDomain(AddressOf F8Scenario)
    End Sub

    Private Shared Sub F8Scenario()
        PrepareWithError()
        Dim strCsv As String = Path.Combine(PdfDir, "errors.csv")
        RunMain(Sub(frm)
                    ReadWithError(frm)
                    ' Same cancel-then-save order as F7, here for the CSV written into the PDF
                    ' folder.
                    AnswerFileDialog(Nothing)
                    Key(frm, 8)
                    Assert.Empty(Directory.GetFiles(PdfDir))
                    AnswerFileDialog(strCsv)
                    Key(frm, 8)
                    Assert.Equal("ＣＳＶ書出しが終了しました。", frm.CntFP.mcntFPstrMsg)
                    ' F1 is pressed last; system.xml is read only after RunMain returns, once the
                    ' form has closed.
                    Key(frm, 1)
                End Sub)
        ' Expected file: a title line, then the column heading and the error row, both ending with
        ' a comma, each line followed by CRLF.
        Assert.Equal("売上ＣＳＶ取込処理(H0591MTA)" & vbCrLf &
                     "ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ," & vbCrLf &
                     "2,20261201,9,1,1001,1,4901234567894,未処理エラー,,店舗(9),レジ(1)," & vbCrLf, File.ReadAllText(strCsv))
        ' The last write folder starts as CsvDir in Prepare; after the save into PdfDir, that
        ' folder must be the one remembered.
        Assert.Equal(PdfDir, Settings().XmlCSV_WRITE_PATHLast)
    End Sub

End Class
