''' <summary>
''' 売上CSV取込エラーリスト：gudtURTZ のエラー行（mintERR が 0 以外）を、帳票ヘッダーAの見出しで1ページ LINES_PER_PAGE 行ずつ並べる
''' </summary>
Public Class rptH0591MTA
    Inherits GrapeCity.ActiveReports.SectionReport

    Private Const LINES_PER_PAGE As Integer = 40

    Public Overrides Sub Run()
        MyBase.Run()

        Dim lstRows As New List(Of String)
        ' Index 0 of gudtURTZ is skipped, so the loop index is the line number shown in the first
        ' column, counting from 1.
        For intLine As Integer = 1 To gudtURTZ.Length - 1
            With gudtURTZ(intLine)
                If .mintERR <> 0 Then
                    lstRows.Add(FncLine(Format(intLine, "#0"), Format(.mintSDATE, "#0"), Format(.mintTENPO, "#0"),
                                        Format(.mintREGNO, "#0"), Format(.mintDENP, "#0"), Format(.mintGYO, "#0"),
                                        Format(.mlngJAN, "#0"), If(.mintERR = 9, "未処理エラー", "処理エラー"), .mstrErr))
                End If
            End With
        Next

        ' Ceiling division with a floor of one page: 81 error rows give (81+39)\40 = 3 pages,
        ' while 0 rows still give 1 page that holds only the headings.
        Dim intPages As Integer = Math.Max(1, (lstRows.Count + LINES_PER_PAGE - 1) \ LINES_PER_PAGE)
        For intPage As Integer = 1 To intPages
            Dim objPage As New GrapeCity.ActiveReports.Document.Section.Page
            objPage.Lines.Add(gHeaderTitle & "  エラーリスト    " & Format(Now, "yyyy/MM/dd HH:mm") & "    " & intPage & " / " & intPages & " 頁")
            With gudt帳票ヘッダー項目Data(0)
                ' The headings go through the same FncLine widths as the data rows, so the columns
                ' line up.
                objPage.Lines.Add(FncLine(.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5,
                                          .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9))
            End With
            objPage.Lines.Add(New String("-"c, 120))
            ' Page n takes rows (n-1)*40 through n*40-1, so the last page may be shorter.
            objPage.Lines.AddRange(lstRows.Skip((intPage - 1) * LINES_PER_PAGE).Take(LINES_PER_PAGE))
            Document.Pages.Add(objPage)
        Next
    End Sub

    ''' <summary>ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,エラー内容 を桁揃えで1行にする</summary>
    Private Shared Function FncLine(ParamArray strItems() As String) As String
        ' These are the column widths in the order FncLine's items are passed. The final 0 leaves
        ' the error text unpadded, and a tenth item would be out of range.
        Dim intWidth() As Integer = {6, 10, 6, 8, 10, 5, 15, 12, 0}
        Dim strLine As String = ""
        For i As Integer = 0 To strItems.Length - 1
            ' A Nothing item prints as blank. PadRight never cuts, so a value wider than its
            ' column pushes every later column to the right.
            strLine &= If(strItems(i), "").PadRight(intWidth(i)) & " "
        Next
        ' TrimEnd drops the separator space and any padding after the last column.
        Return strLine.TrimEnd()
    End Function

End Class
