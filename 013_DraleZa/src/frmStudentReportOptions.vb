' Collects the options for a student report and then previews, prints or exports it. Preview and
' Print record the chosen output in _print and call GenerateReport. GenerateReport fills a
' TTParticipantReport from the controls and renders it into a hidden WebBrowser. When that browser
' raises DocumentCompleted, the handler converts its HTML to a PDF in a temp folder and then opens
' the viewer or the printer. Export passes the same option values to frmExportToCSV instead.
' Course must be assigned before the form loads, and the temp folder is deleted when the form
' closes.
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports Turning.TTReports
Imports PdfViewer4WinNet

Public Class frmStudentReportOptions
    ''' <summary>
    ''' Read by the Load handler when it fills the participant list, so a caller must set Course
    ''' before the form is shown.
    ''' </summary>
    Private _course As Repository.TTCourse = Nothing
    Private _selectedParticipant As TTParticipant = Nothing
    ''' <summary>
    ''' Serves as the render target for the report HTML, and its DocumentText is the source of the
    ''' PDF.
    ''' </summary>
    Private WithEvents _reportBrowser As New Windows.Forms.WebBrowser ' This variable has to hang around to report on events. 
    Private _print As Boolean = False ' The report will print when it is finished if "_print = True", it will preview if "_print = False"
    ''' <summary>
    ''' Set just before a report is rendered and cleared by the first DocumentCompleted that
    ''' follows, so other navigations are ignored.
    ''' </summary>
    Private _reportRequested As Boolean = False
    ''' <summary>
    ''' Nothing when construction failed; previewing then shows the error prompt instead.
    ''' </summary>
    Private _pdfViewer As frmPDFView
    Private _pdfPrinter As PdfViewer
    Private _tempDirectory As String
    Private Const FILE_NAME As String = "StudentReport.pdf"
    ''' <summary>
    ''' Used as the footer text of every PDF page.
    ''' </summary>
    Private Const PAGE_NUMBER_STRING As String = "Page &p; of &P;"

    Public Sub New()
        InitializeComponent()

        ' Create a blank document
        _reportBrowser.Navigate("about:blank")
        _reportBrowser.Document.Write(String.Empty)

        ' Temporary directory for storing files
        _tempDirectory = Environment.GetEnvironmentVariable("Temp") & "\Sample Vendor\Printing"

        ' Preload 
        Try
            ' Both are created in one Try, so if either constructor throws, both stay Nothing and
            ' both preview and print fall back to the prompt.
            _pdfViewer = New frmPDFView
            _pdfPrinter = New PdfViewer()
        Catch ex As Exception
            _pdfViewer = Nothing
            _pdfPrinter = Nothing
        End Try


    End Sub

    Public Property Course() As Repository.TTCourse
        Get
            Return _course
        End Get
        Set(ByVal value As Repository.TTCourse)
            _course = value
        End Set
    End Property

    Public Property SelectedParticipant() As TTParticipant
        Get
            Return _selectedParticipant
        End Get
        Set(ByVal value As TTParticipant)
            _selectedParticipant = value
        End Set
    End Property


    Private Sub frmStudentReportOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 1 maps to IDNamePhoto and index 0 maps to Score in the Select Case blocks of
        ' GenerateReport and btnExport_Click.
        cboParticipantInfo.SelectedIndex = 1
        cboSessionDetails.SelectedIndex = 0
        Me.InitializeParticipantOptionMenu()
    End Sub

    Private Sub InitializeParticipantOptionMenu()

        ' Entry 0 is the all-participants choice, so combo index i + 1 corresponds to
        ' Participants(i); for example, combo index 3 reads Participants(2) later.
        cboParticipantOption.Items.Add(My.Resources.Localization.AllParticipants)

        For index As Integer = 0 To _course.MasterList.Count - 1

            Dim thisParticipant As TTParticipant = _course.MasterList.Participants(index)
            cboParticipantOption.Items.Add(thisParticipant.DisplayName)
            ' Is compares object identity, so the preselection works only for the same instance
            ' held in MasterList.
            If thisParticipant Is Me.SelectedParticipant Then
                cboParticipantOption.SelectedIndex = index + 1
            End If

        Next

        ' With no participant given, the all-participants entry is chosen; a participant not found
        ' in the list leaves the index at -1, which later code also treats as all participants.
        If IsNothing(_selectedParticipant) Then
            cboParticipantOption.SelectedIndex = 0
        End If

    End Sub

    Private Sub frmStudentReportOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not IsNothing(_pdfViewer) Then _pdfViewer.Close()
        If Not IsNothing(_pdfPrinter) Then _pdfPrinter.Dispose()
        _reportBrowser.Dispose()
        ' Removes the generated PDF along with its folder.
        If IO.Directory.Exists(_tempDirectory) Then IO.Directory.Delete(_tempDirectory, True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        _print = False
        GenerateReport()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        _print = True
        GenerateReport()
    End Sub

    Private Sub GenerateReport()

        Dim reporter As New TTParticipantReport()

        reporter.Course = _course

        ' Index 0, or -1, leaves SelectedParticipant unset so the report covers the whole course.
        If cboParticipantOption.SelectedIndex > 0 Then
            reporter.SelectedParticipant = _course.MasterList.Participants(cboParticipantOption.SelectedIndex - 1)
        End If

        ' Student Report Options
        Select Case cboParticipantInfo.SelectedIndex
            Case 0
                reporter.ParticipantInfo = TTParticipantReport.ParticipantInfoType.None
            Case 1
                reporter.ParticipantInfo = TTParticipantReport.ParticipantInfoType.IDNamePhoto
        End Select

        Select Case cboSessionDetails.SelectedIndex
            Case 0
                reporter.SessionDetails = TTParticipantReport.SessionDetailsType.Score
            Case 1
                reporter.SessionDetails = TTParticipantReport.SessionDetailsType.AnswerSummary
            Case 2
                reporter.SessionDetails = TTParticipantReport.SessionDetailsType.Summary
        End Select

        reporter.ShowPerformancePoints = chkPerformancePoints.Checked
        reporter.ShowAttendancePoints = chkAttendancePoints.Checked
        reporter.ShowBenchmark = chkBenchmark.Checked
        reporter.ShowPerformanceScale = chkPerformanceScale.Checked

        ' Must be set before InitiateReport so that the completion event caused by the report is
        ' processed rather than skipped.
        _reportRequested = True
        ' The report arrives asynchronously; the rest of the work continues in
        ' m_ReportBrowser_DocumentCompleted.
        reporter.InitiateReport(_reportBrowser, False)

    End Sub

    Private Sub m_ReportBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles _reportBrowser.DocumentCompleted
        ' Skips completions with no pending request, such as the about:blank load from the
        ' constructor, and clears the flag so that only one PDF is made per request.
        If Not _reportRequested Then Return
        _reportRequested = False
        If cboParticipantOption.SelectedIndex > 0 Then
            ' The document title is the chosen participant's display name, or the course name when
            ' all participants are selected.
            _reportBrowser.Document.Title = _course.MasterList.Participants(cboParticipantOption.SelectedIndex - 1).DisplayName()
        Else
            _reportBrowser.Document.Title = _course.Info.Name
        End If

        ' Runs only when the PDF was written; on failure the error message has already been shown.
        If CreateQuestionListPDF() Then
            If _print Then
                PrintReport()
            Else
                PreviewReport()
            End If
        End If
    End Sub
    Private Sub PreviewReport()
        ' Display the form
        If IsNothing(_pdfViewer) Then
            DisplayAdobeReaderPrompt()
        Else
            Dim fullPath As String = IO.Path.Combine(_tempDirectory, FILE_NAME)
            ' Returns without any message if the PDF is missing.
            If Not IO.File.Exists(fullPath) Then Return
            _pdfViewer.PDF = fullPath
            ' Modal, and the same viewer instance is reused for every preview.
            _pdfViewer.ShowDialog()
        End If
    End Sub

    Private Sub PrintReport()
        If IsNothing(_pdfPrinter) Then
            DisplayAdobeReaderPrompt()
        Else
            Dim fullPath As String = IO.Path.Combine(_tempDirectory, FILE_NAME)
            If Not IO.File.Exists(fullPath) Then Return
            _pdfPrinter.LoadFile(fullPath)
            _pdfPrinter.PrintWithDialog()
        End If
    End Sub

    Private Function CreateQuestionListPDF() As Boolean
        ' Initialize pdf converter
        Dim bodyFont As New Font("Tahoma", 8, GraphicsUnit.Point)

        ' Configured afresh on each call: Letter pages, low compression, selectable text, small
        ' margins, a date header and a page-number footer.
        Dim converter As New ExpertPdf.HtmlToPdf.PdfConverter()

        converter.LicenseKey = "YOUR_EXPERTPDF_LICENSE_KEY"
        converter.PdfDocumentOptions.PdfPageSize = ExpertPdf.HtmlToPdf.PdfPageSize.Letter
        ' Sets the width used to lay out the HTML before it is scaled onto the page.
        converter.PageWidth = 800
        converter.PdfDocumentOptions.PdfCompressionLevel = ExpertPdf.HtmlToPdf.PdfCompressionLevel.Low
        converter.PdfDocumentOptions.GenerateSelectablePdf = True

        converter.PdfDocumentOptions.LeftMargin = 30
        converter.PdfDocumentOptions.RightMargin = 30
        converter.PdfDocumentOptions.TopMargin = 18
        converter.PdfDocumentOptions.BottomMargin = 18

        ' Setup Header
        converter.PdfDocumentOptions.ShowHeader = True
        converter.PdfHeaderOptions.HeaderTextColor = Color.Black
        converter.PdfHeaderOptions.DrawHeaderLine = False
        converter.PdfHeaderOptions.HeaderHeight = 10

        ' Today's short date, right-aligned at the bottom of the 10-unit header.
        converter.PdfHeaderOptions.TextArea = New ExpertPdf.HtmlToPdf.TextArea(0, 0, DateAndTime.Today.ToShortDateString(), bodyFont)
        converter.PdfHeaderOptions.TextArea.EmbedTextFont = True
        converter.PdfHeaderOptions.TextArea.TextAlign = ExpertPdf.HtmlToPdf.HorizontalTextAlign.Right
        converter.PdfHeaderOptions.TextArea.VerticalTextAlign = ExpertPdf.HtmlToPdf.VerticalTextAlign.Bottom

        ' Pagination
        converter.PdfDocumentOptions.ShowFooter = True
        converter.PdfFooterOptions.FooterTextColor = Color.Black
        converter.PdfFooterOptions.DrawFooterLine = False
        converter.PdfFooterOptions.FooterHeight = 28

        ' Placed 16 units down inside the 28-unit footer and centred.
        converter.PdfFooterOptions.TextArea = New ExpertPdf.HtmlToPdf.TextArea(0, 16, PAGE_NUMBER_STRING, bodyFont)
        converter.PdfFooterOptions.TextArea.EmbedTextFont = True
        converter.PdfFooterOptions.TextArea.TextAlign = ExpertPdf.HtmlToPdf.HorizontalTextAlign.Center
        converter.PdfFooterOptions.TextArea.VerticalTextAlign = ExpertPdf.HtmlToPdf.VerticalTextAlign.Bottom
        ' Keeps each image on a single page instead of splitting it at a page break.
        converter.AvoidImageBreak = True
        ' Get full file path
        Dim fullPath As String = IO.Path.Combine(_tempDirectory, FILE_NAME)

        ' The folder is recreated here because FormClosing may have removed it; every report
        ' overwrites the same file name.
        Try
            ' If the directory doesn't exist, create it. 
            If Not IO.Directory.Exists(_tempDirectory) Then
                IO.Directory.CreateDirectory(_tempDirectory)
            End If
            ' Generate pdf.  
            converter.SavePdfFromHtmlStringToFile(_reportBrowser.DocumentText, fullPath)
        Catch ex As Exception
            ' On any failure the exception message is shown and False stops preview or print.
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return False
        Finally
            ' Runs on both success and failure, after the converter has finished with the font.
            bodyFont.Dispose()
        End Try

        Return True
    End Function

    Private Sub DisplayAdobeReaderPrompt()
        ' Shown modally when the viewer or printer could not be created; Using disposes it
        ' afterwards.
        Using promptForm As New CYVIRO.frmPDFErrorPrompt()
            promptForm.ShowDialog()
        End Using
    End Sub


    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Stays Nothing when the all-participants entry (or no entry) is selected.
        Dim exportParticipant As TTParticipant = Nothing
        Dim selectedParticipantInfo As TTParticipantReport.ParticipantInfoType
        Dim selectedSessionDetails As TTParticipantReport.SessionDetailsType

        ' Participant info
        Select Case cboParticipantInfo.SelectedIndex
            Case 0
                selectedParticipantInfo = TTParticipantReport.ParticipantInfoType.None
            Case 1
                selectedParticipantInfo = TTParticipantReport.ParticipantInfoType.IDNamePhoto
        End Select

        ' Session detail info
        Select Case cboSessionDetails.SelectedIndex
            Case 0
                selectedSessionDetails = TTParticipantReport.SessionDetailsType.Score
            Case 1
                selectedSessionDetails = TTParticipantReport.SessionDetailsType.AnswerSummary
            Case 2
                selectedSessionDetails = TTParticipantReport.SessionDetailsType.Summary
        End Select

        ' Get participant
        If cboParticipantOption.SelectedIndex > 0 Then
            exportParticipant = _course.MasterList.Participants(cboParticipantOption.SelectedIndex - 1)
        End If
        ' Receives the same option values as GenerateReport, plus the global settings object.
        Dim exportForm As New frmExportToCSV(_course, exportParticipant, selectedParticipantInfo, selectedSessionDetails, chkPerformancePoints.Checked, chkAttendancePoints.Checked, chkBenchmark.Checked, chkPerformanceScale.Checked, g_oSettings)
        ' The form is shown, hidden and closed within this handler, so it never stays open.
        exportForm.Show()
        exportForm.Visible = False
        exportForm.Close()

    End Sub
End Class
