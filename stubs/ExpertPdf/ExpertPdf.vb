' Stand-in for the ExpertPdf HTML-to-PDF converter (ExpertPdf.HtmlToPdf) and PDF merger (ExpertPdf.MergePdf):
' writes a real PDF holding the page's text (no layout or images), with header and footer text, through PDFsharp.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace ExpertPdf.HtmlToPdf

    Public Enum PdfPageSize
        Letter
    End Enum

    Public Enum PdfCompressionLevel
        Normal
        Low
    End Enum

    Public Enum HorizontalTextAlign
        Left
        Center
        Right
    End Enum

    Public Enum VerticalTextAlign
        Top
        Bottom
    End Enum

    Public Class TextArea
        Public Sub New(x As Single, y As Single, text As String, font As Font)
            Me.X = x : Me.Y = y : Me.Text = text : Me.Font = font
        End Sub
        Public Property X As Single
        Public Property Y As Single
        Public Property Text As String
        Public Property Font As Font
        Public Property EmbedTextFont As Boolean
        Public Property TextAlign As HorizontalTextAlign
        Public Property VerticalTextAlign As VerticalTextAlign
    End Class

    Public Class PdfDocumentOptions
        Public Property PdfPageSize As PdfPageSize
        Public Property PdfCompressionLevel As PdfCompressionLevel
        Public Property GenerateSelectablePdf As Boolean
        Public Property LeftMargin As Integer
        Public Property RightMargin As Integer
        Public Property TopMargin As Integer
        Public Property BottomMargin As Integer
        Public Property ShowHeader As Boolean
        Public Property ShowFooter As Boolean
    End Class

    Public Class PdfHeaderOptions
        Public Property HeaderTextColor As Color = Color.Black
        Public Property DrawHeaderLine As Boolean
        Public Property HeaderHeight As Integer
        Public Property TextArea As TextArea
    End Class

    Public Class PdfFooterOptions
        Public Property FooterTextColor As Color = Color.Black
        Public Property DrawFooterLine As Boolean
        Public Property FooterHeight As Integer
        Public Property TextArea As TextArea
    End Class

    Public Class PdfConverter
        Public Property LicenseKey As String
        Public Property PageWidth As Integer
        Public Property AvoidImageBreak As Boolean
        Public ReadOnly Property PdfDocumentOptions As New PdfDocumentOptions
        Public ReadOnly Property PdfHeaderOptions As New PdfHeaderOptions
        Public ReadOnly Property PdfFooterOptions As New PdfFooterOptions

        Shared Sub New()
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New FileFontResolver
        End Sub

        ''' <summary>Writes the text of html, wrapped and paginated on Letter pages, to path.</summary>
        Public Sub SavePdfFromHtmlStringToFile(html As String, path As String)
            ' Of the document options, only the margins and the header and footer switches are
            ' read. Page size, compression level, selectable text, PageWidth and AvoidImageBreak
            ' have no effect, and every page is 612 by 792 points, whereas the library's converter
            ' lays out the rendered page according to them.
            Dim opt = PdfDocumentOptions
            Dim doc As New PdfDocument
            Dim font As New XFont("Arial", 10)
            Dim top = opt.TopMargin + If(opt.ShowHeader, PdfHeaderOptions.HeaderHeight, 0)
            Dim bottom = 792 - opt.BottomMargin - If(opt.ShowFooter, PdfFooterOptions.FooterHeight, 0)
            Dim measure = XGraphics.CreateMeasureContext(New XSize(612, 792), XGraphicsUnit.Point, XPageDirection.Downwards)
            Dim gfx As XGraphics = Nothing, y As Double = bottom
            For Each paragraph In HtmlToText(html).Split(ControlChars.Lf)
                For Each line In Wrap(paragraph, Function(t) measure.MeasureString(t, font).Width, 612 - opt.LeftMargin - opt.RightMargin)
                    If y + font.GetHeight() > bottom Then
                        If gfx IsNot Nothing Then gfx.Dispose()
                        Dim page = doc.AddPage()
                        page.Width = XUnit.FromPoint(612) : page.Height = XUnit.FromPoint(792)
                        gfx = XGraphics.FromPdfPage(page)
                        y = top
                    End If
                    gfx.DrawString(line, font, XBrushes.Black, opt.LeftMargin, y, XStringFormats.TopLeft)
                    y += font.GetHeight()
                Next
            Next
            If gfx IsNot Nothing Then gfx.Dispose()
            ' Header and footer text go on afterwards, once the page count that "&P;" stands for is known.
            For i = 0 To doc.PageCount - 1
                Using g = XGraphics.FromPdfPage(doc.Pages(i))
                    ' DrawHeaderLine and DrawFooterLine are ignored here, so no separator line is
                    ' ever drawn, unlike in the library's converter.
                    If opt.ShowHeader Then DrawArea(g, PdfHeaderOptions.TextArea, PdfHeaderOptions.HeaderTextColor, opt.TopMargin, PdfHeaderOptions.HeaderHeight, i + 1, doc.PageCount)
                    If opt.ShowFooter Then DrawArea(g, PdfFooterOptions.TextArea, PdfFooterOptions.FooterTextColor, 792 - opt.BottomMargin - PdfFooterOptions.FooterHeight, PdfFooterOptions.FooterHeight, i + 1, doc.PageCount)
                End Using
            Next
            doc.Save(path)
        End Sub

        Private Sub DrawArea(g As XGraphics, area As TextArea, color As Color, bandTop As Double, bandHeight As Double, pageNumber As Integer, pageCount As Integer)
            If area Is Nothing OrElse String.IsNullOrEmpty(area.Text) Then Return
            Dim text = area.Text.Replace("&p;", pageNumber.ToString()).Replace("&P;", pageCount.ToString())
            ' Only the family name and size of the given font are used, so bold or italic styles
            ' are lost and EmbedTextFont has no effect, whereas the library draws the text in the
            ' font as given.
            Dim f = If(area.Font Is Nothing, New XFont("Arial", 8), New XFont(area.Font.Name, area.Font.SizeInPoints))
            Dim left = PdfDocumentOptions.LeftMargin + area.X
            Dim rect As New XRect(left, bandTop + area.Y, 612 - PdfDocumentOptions.RightMargin - left, Math.Max(bandHeight - area.Y, f.GetHeight()))
            Dim fmt As New XStringFormat With {
                .Alignment = If(area.TextAlign = HorizontalTextAlign.Left, XStringAlignment.Near, If(area.TextAlign = HorizontalTextAlign.Center, XStringAlignment.Center, XStringAlignment.Far)),
                .LineAlignment = If(area.VerticalTextAlign = VerticalTextAlign.Top, XLineAlignment.Near, XLineAlignment.Far)}
            g.DrawString(text, f, New XSolidBrush(XColor.FromArgb(color.ToArgb())), rect, fmt)
        End Sub

        ''' <summary>The text of the page: scripts and styles dropped, block ends as line breaks, entities decoded.</summary>
        Friend Shared Function HtmlToText(html As String) As String
            Dim s = Regex.Replace(If(html, ""), "<(script|style|head)[^>]*>.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            s = Regex.Replace(s, "\s+", " ")
            s = Regex.Replace(s, "<(br|/p|/div|/tr|/li|/h[1-6]|/table|/title)\b[^>]*>", ControlChars.Lf, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<[^>]*>", "")
            Dim lines = WebUtility.HtmlDecode(s).Split(ControlChars.Lf).Select(Function(l) l.Trim())
            Return Regex.Replace(String.Join(ControlChars.Lf, lines), "\n{3,}", ControlChars.Lf & ControlChars.Lf).Trim(ControlChars.Lf)
        End Function

        Private Shared Iterator Function Wrap(paragraph As String, measure As Func(Of String, Double), width As Double) As IEnumerable(Of String)
            Dim line = ""
            For Each word In paragraph.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim candidate = If(line = "", word, line & " " & word)
                If line <> "" AndAlso measure(candidate) > width Then
                    Yield line
                    line = word
                Else
                    line = candidate
                End If
            Next
            Yield line
        End Function
    End Class

    ''' <summary>Finds font files by family name in the system's font folders; any family not found uses the first sans font there is.</summary>
    Friend Class FileFontResolver
        Implements IFontResolver

        Private Shared ReadOnly Folders As String() = {Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts", "/usr/local/share/fonts"}

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Dim file = FindFile(familyName.Replace(" ", "") & ".ttf")
            For Each fallback In {"arial.ttf", "DejaVuSans.ttf", "LiberationSans-Regular.ttf"}
                If file Is Nothing Then file = FindFile(fallback)
            Next
            If file Is Nothing Then Return Nothing
            Return New FontResolverInfo(file, bold, italic)
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(faceName)
        End Function

        Private Shared Function FindFile(name As String) As String
            For Each folder In Folders
                If Not String.IsNullOrEmpty(folder) AndAlso Directory.Exists(folder) Then
                    Dim hit = Directory.EnumerateFiles(folder, "*.ttf", SearchOption.AllDirectories).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase))
                    If hit IsNot Nothing Then Return hit
                End If
            Next
            Return Nothing
        End Function
    End Class

End Namespace

Namespace ExpertPdf.MergePdf

    Public Class PDFMerge
        Private ReadOnly _files As New List(Of String)

        Public Property LicenseKey As String

        Public Sub AppendPDFFile(path As String)
            _files.Add(path)
        End Sub

        ''' <summary>Writes every page of the appended files, in order, to one PDF.</summary>
        Public Sub SaveMergedPDFToFile(path As String)
            Using merged As New PdfDocument
                For Each f In _files
                    Using source = PdfReader.Open(f, PdfDocumentOpenMode.Import)
                        For Each p As PdfPage In source.Pages
                            merged.AddPage(p)
                        Next
                    End Using
                Next
                merged.Save(path)
            End Using
        End Sub
    End Class

End Namespace
