Imports GrapeCity.ActiveReports.Export.Pdf.Section

''' <summary>
''' エラーリストの出力画面。gintPrintType 1:画面表示 2:印刷 3:PDF出力（gobjCommDB.mstrCSV_Write_File_Name）
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The viewer fills the whole form, and it only shows something when gintPrintType is 1; for
    ''' print and PDF output the form closes itself in Shown.
    ''' </summary>
    Friend WithEvents Viewer1 As New GrapeCity.ActiveReports.Viewer.Win.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.Text = gHeaderTitle & " エラーリスト"
        Me.Size = New Size(1000, 700)
        Me.StartPosition = FormStartPosition.CenterScreen
        ' KeyPreview lets the form's KeyDown handler see Escape even while the viewer has the
        ' focus.
        Me.KeyPreview = True
        Me.Controls.Add(Viewer1)
    End Sub

    Private Sub mFrmRptPrint_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim rpt As New rptH0591MTA
        ' The report is laid out once, before the Select, so all three output types work on the
        ' same finished Document.
        rpt.Run()
        ' Any value other than 1, 2 or 3 neither shows, prints nor exports anything, and the form
        ' stays open with an empty viewer.
        Select Case gintPrintType
            Case 1      'ｴﾗｰ表示
                Viewer1.Document = rpt.Document
            Case 2      'ｴﾗｰ印字
                ' An empty gstrPrinterNm leaves the document's own printer setting unchanged.
                If gstrPrinterNm <> "" Then
                    rpt.Document.Printer.PrinterName = gstrPrinterNm
                End If
                ' The three False arguments mean no print dialog, no progress dialog and no
                ' separate printing thread, so printing finishes before the Close below.
                rpt.Document.Print(False, False, False)
                Me.Close()
            Case 3      'ｴﾗｰＰＤＦ
                Dim objPdf As New PdfExport
                objPdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub

    Private Sub mFrmRptPrint_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
