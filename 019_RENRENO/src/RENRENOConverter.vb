' Turns HTML into a PDF file for the viewer (through the HTML-to-PDF converter), giving up after ConversionTimeoutSeconds.
Public Class RENRENOConverter
    Private ReadOnly m_ScaleWidth As Single

    ''' <param name="scaleWidth">The DPI scale of the screen; the page is laid out that much wider.</param>
    Public Sub New(scaleWidth As Single)
        m_ScaleWidth = scaleWidth
    End Sub

    Public Property ConversionTimeoutSeconds As Integer = 60

    ''' <summary>Writes the PDF of html to pdfPath; False when the conversion fails or takes longer than the timeout.</summary>
    Public Function GeneratePDF(html As String, pdfPath As String) As Boolean
        Dim converter As New ExpertPdf.HtmlToPdf.PdfConverter With {.PageWidth = CInt(1024 * m_ScaleWidth)}
        Dim work = Threading.Tasks.Task.Run(Sub() converter.SavePdfFromHtmlStringToFile(html, pdfPath))
        Try
            Return work.Wait(TimeSpan.FromSeconds(ConversionTimeoutSeconds))
        Catch ex As AggregateException
            Return False
        End Try
    End Function
End Class
