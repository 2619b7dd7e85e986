' Stand-in for GrapeCity ActiveReports, a report renderer that cannot be had here. It stays
' plain: a report lays its rows out as pages of text lines, the viewer shows the pages, the PDF
' export writes a small valid PDF of them, and printing (the printer is a device) appends them
' to the spool file PRINT_SPOOL.txt beside the program.
Imports System.IO
Imports System.Text

Namespace GrapeCity.ActiveReports

    ''' <summary>A report; a subclass overrides Run to lay its pages out into Document.</summary>
    Public Class SectionReport

        Public ReadOnly Property Document As New Document.SectionDocument

        Public Overridable Sub Run()
            Document.Pages.Clear()
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Document.Section

    Public Class Page
        Public ReadOnly Property Lines As New List(Of String)
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Document

    Public Class Printer
        Public Property PrinterName As String = ""
    End Class

    Public Class SectionDocument
        Public Const SPOOL_FILE As String = "PRINT_SPOOL.txt"

        Public ReadOnly Property Pages As New List(Of Section.Page)
        Public ReadOnly Property Printer As New Printer

        ''' <summary>Sends the pages to the printer: appends them to the spool file.</summary>
        Public Function Print(ByVal showPrintDialog As Boolean, ByVal showStatusDialog As Boolean, ByVal usePrintingThread As Boolean) As Boolean
            Dim sb As New StringBuilder
            sb.AppendLine("=== " & If(Printer.PrinterName = "", "(default printer)", Printer.PrinterName) & " " & Format(Now, "yyyy/MM/dd HH:mm:ss") & " ===")
            For Each pg In Pages
                pg.Lines.ForEach(Sub(s) sb.AppendLine(s))
                sb.Append(vbFormFeed)
            Next
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SPOOL_FILE), sb.ToString(), Encoding.UTF8)
            Return True
        End Function
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Export.Pdf.Section

    ''' <summary>Writes the pages as a PDF: A4 landscape, one text line per line, in a Japanese CID font that is not embedded.</summary>
    Public Class PdfExport
        Public Sub Export(ByVal document As Document.SectionDocument, ByVal filePath As String)
            Dim lstObj As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "",
                "<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiKakuGo-W5 /Encoding /UniJIS-UCS2-H /DescendantFonts [4 0 R] >>",
                "<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiKakuGo-W5 /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >> /FontDescriptor 5 0 R /DW 1000 /W [1 95 500] >>",
                "<< /Type /FontDescriptor /FontName /HeiseiKakuGo-W5 /Flags 4 /FontBBox [-92 -250 1010 922] /ItalicAngle 0 /Ascent 752 /Descent -221 /CapHeight 737 /StemV 114 >>"}
            Dim lstKids As New List(Of String)
            For Each pg In document.Pages
                Dim sb As New StringBuilder("BT /F1 9 Tf 12 TL 30 565 Td")
                For Each strLine In pg.Lines
                    sb.Append(" <" & String.Concat(strLine.Select(Function(c) AscW(c).ToString("X4"))) & "> Tj T*")
                Next
                sb.Append(" ET")
                lstObj.Add("<< /Length " & sb.Length & " >>" & vbLf & "stream" & vbLf & sb.ToString() & vbLf & "endstream")
                lstObj.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 842 595] /Resources << /Font << /F1 3 0 R >> >> /Contents " & lstObj.Count & " 0 R >>")
                lstKids.Add(lstObj.Count & " 0 R")
            Next
            lstObj(1) = "<< /Type /Pages /Kids [" & String.Join(" ", lstKids) & "] /Count " & lstKids.Count & " >>"

            Dim sbPdf As New StringBuilder("%PDF-1.4" & vbLf)
            Dim lstOffset As New List(Of Integer)
            For i As Integer = 0 To lstObj.Count - 1
                lstOffset.Add(sbPdf.Length)
                sbPdf.Append((i + 1) & " 0 obj" & vbLf & lstObj(i) & vbLf & "endobj" & vbLf)
            Next
            Dim intXref As Integer = sbPdf.Length
            sbPdf.Append("xref" & vbLf & "0 " & (lstObj.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            lstOffset.ForEach(Sub(n) sbPdf.Append(n.ToString("0000000000") & " 00000 n " & vbLf))
            sbPdf.Append("trailer" & vbLf & "<< /Size " & (lstObj.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & intXref & vbLf & "%%EOF" & vbLf)
            File.WriteAllText(filePath, sbPdf.ToString(), Encoding.ASCII)
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Viewer.Win

    ''' <summary>Shows the pages of a document as text.</summary>
    Public Class Viewer
        Inherits UserControl

        Friend ReadOnly txtPages As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Name = "txtPages"}
        Private mdocShown As ActiveReports.Document.SectionDocument

        Public Sub New()
            Controls.Add(txtPages)
        End Sub

        Public Property Document As ActiveReports.Document.SectionDocument
            Get
                Return mdocShown
            End Get
            Set(ByVal value As ActiveReports.Document.SectionDocument)
                mdocShown = value
                Dim sb As New StringBuilder
                For i As Integer = 0 To value.Pages.Count - 1
                    value.Pages(i).Lines.ForEach(Sub(s) sb.AppendLine(s))
                    sb.AppendLine("---- " & (i + 1) & " / " & value.Pages.Count & " ----")
                Next
                txtPages.Text = sb.ToString()
            End Set
        End Property
    End Class

End Namespace
