' Dialog that shows the EULA HTML, taken from an embedded resource, in a browser control. It has
' two modes, chosen by the constructor flag. In the first-time mode, a checkbox enables the Accept
' button and Decline is shown. In the view mode, the button just closes the dialog. The result
' stays Cancel unless Accept/Close sets OK. The Print button turns the displayed HTML into a PDF
' in a temp folder, loads it into a PDF viewer and opens a print dialog.
Imports System.IO
Imports System.Reflection
Imports ExpertPdf.HtmlToPdf
Imports PdfViewer4WinNet
Imports CYVIRO

' Declared in CYVIRO's namespace: the program opens it as CYVIRO.frmEULA.
Namespace Global.CYVIRO
Public Class frmEULA
    Private Const EXPERT_PDF_LICENSE As String = "YOUR_EXPERTPDF_LICENSE_KEY"

    Private _FirstTime As Boolean = False
    Private PDFPrinter As PdfViewer

    Public Sub New(bFirstTime As Boolean)
        MyBase.New

        InitializeComponent()
        _FirstTime = bFirstTime

        ' Starts from Cancel, so Decline and closing without accepting leave a non-OK result.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmEULA_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The resource is looked up by its full manifest name; an unknown name returns Nothing and
        ' the browser shows nothing.
        Dim EULAStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("EvraTro.EULA.html")

        If _FirstTime Then
            ' In first-time mode, Accept starts disabled and stays so until
            ' chkAccept_CheckedChanged sees the box checked.
            btnAcceptClose.Enabled = False
            chkAccept.Checked = False
            btnAcceptClose.ButtonText = Global.EvraTro.My.Resources.Localization.Accept
            btnDecline.Visible = True
            chkAccept.Visible = True
        Else
            btnAcceptClose.Enabled = True
            btnAcceptClose.ButtonText = Global.EvraTro.My.Resources.Localization.Close
            btnDecline.Visible = False
            chkAccept.Visible = False
        End If

        ' The stream is handed to the browser after the mode is set; its parsed text is read back
        ' later by btnPrint_Click.
        webEula.DocumentStream = EULAStream
    End Sub

    Private Sub chkAccept_CheckedChanged(sender As Object, e As EventArgs) Handles chkAccept.CheckedChanged
        If chkAccept.Checked Then
            btnAcceptClose.Enabled = True
        Else
            btnAcceptClose.Enabled = False
        End If
    End Sub

    Private Sub btnAcceptClose_Click(sender As Object, e As EventArgs) Handles btnAcceptClose.Click
        ' Setting DialogResult on a modal form closes it with that value.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnDecline_Click(sender As Object, e As EventArgs) Handles btnDecline.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        'Parameters (name of export PDF/Path of export PDF)
        Dim mEulaText As String
        Dim UserTemp As String
        Dim pdfFileName As String
        Dim test As New Drawing.Font("Segoe UI", 8, GraphicsUnit.Point)
        Dim expertPDF As New PdfConverter()

        'If Windows environment is different then test to see if environment is available.
        'Error message if failures occur.
        Try
            ' The viewer is created before any file work, so if it fails the user gets the error
            ' prompt and no PDF is written.
            PDFPrinter = New PdfViewer
        Catch ex As Exception
            frmPDFErrorPrompt.DisplayPrompt(Me)
            Exit Sub
        End Try

        'If all tests pass, then try printing PDF.
        UserTemp = Environment.GetEnvironmentVariable("Temp") & "\Northwind Response Systems\Printing\"
        pdfFileName = UserTemp & "EULA.pdf"

        ' The HTML now in the browser is converted, so the PDF matches what the dialog displayed.
        mEulaText = webEula.DocumentText

        expertPDF.LicenseKey = EXPERT_PDF_LICENSE
        expertPDF.PdfDocumentOptions.PdfCompressionLevel = PdfCompressionLevel.Normal
        expertPDF.PdfDocumentOptions.GenerateSelectablePdf = True

        expertPDF.PdfDocumentOptions.LeftMargin = 30
        expertPDF.PdfDocumentOptions.RightMargin = 30
        expertPDF.PdfDocumentOptions.TopMargin = 18
        expertPDF.PdfDocumentOptions.BottomMargin = 18
        expertPDF.PdfDocumentOptions.ShowHeader = False

        Try
            ' CreateDirectory makes any missing parent folders of the temp path.
            If Not Directory.Exists(UserTemp) Then
                System.IO.Directory.CreateDirectory(UserTemp)
            End If

            ' If the conversion or folder creation throws, the method returns without printing and
            ' shows no message.
            expertPDF.SavePdfFromHtmlStringToFile(mEulaText, pdfFileName)

        Catch ex As Exception
            Exit Sub
        End Try

        ' Loads the file just written, which replaced any EULA.pdf left by an earlier print.
        PDFPrinter.LoadFile(pdfFileName)
        PDFPrinter.PrintWithDialog()

    End Sub
End Class
End Namespace
