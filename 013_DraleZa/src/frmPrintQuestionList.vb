' Lets the user preview or print a question-list session as a student copy, teacher copy or answer
' key, for the master list, one version, or all versions merged into one PDF. A button click
' records the pending action, and GenerateReport renders the chosen report into a hidden
' WebBrowser. The browser's DocumentCompleted event then calls HandlePrintAction, which converts
' the rendered HTML to a PDF and shows or prints it. The fields _action, _currentVersion and _pdfs
' carry state across these asynchronous steps: in all-versions mode each finished render starts
' the next one until every version has a PDF, and then the files are merged.
Imports System.IO
Imports ExpertPdf.HtmlToPdf
Imports PdfViewer4WinNet
Imports Turning.TTReports
Imports Lorvonia.TTSessionLibrary

Public Class frmPrintQuestionList

#Region " Private Members "

    ''' <summary>
    ''' The action from the last Preview or Print click. NONE means nothing is pending, so a
    ''' DocumentCompleted event in that state only sets the title and cursor.
    ''' </summary>
    Private Enum PrintActions
        NONE = 0
        PDF_PREVIEW = 1
        PDF_PRINT = 2
        BROWSER_PREVIEW = 3
        BROWSER_PRINT = 4
    End Enum

    Private _questionList As TTSession = Nothing
    ''' <summary>
    ''' The report HTML is rendered into this browser, and its DocumentCompleted event drives all
    ''' output.
    ''' </summary>
    Private WithEvents _browser As New WebBrowser
    Private _report As TTBaseSessionReport = Nothing
    ''' <summary>
    ''' Set when the report type or version selection changes. GenerateReport re-renders only when
    ''' this is set or when All versions is selected.
    ''' </summary>
    Private _reportChanged As Boolean = False
    ''' <summary>
    ''' This field and _pdfPrinter are Nothing when the PDF components could not be created. Preview
    ''' and print then fall back to the browser actions.
    ''' </summary>
    Private _pdfViewer As frmPDFView
    Private _pdfPrinter As PdfViewer
    Private _action As PrintActions = PrintActions.NONE
    ''' <summary>
    ''' Paths of the PDFs produced for the current request. In all-versions mode it holds one path
    ''' per version until the merge, then only the merged file.
    ''' </summary>
    Private _pdfs As New List(Of String)
    ''' <summary>
    ''' Zero-based index of the version being rendered in all-versions mode. It is also part of the
    ''' temp file name, so each version gets its own file.
    ''' </summary>
    Private _currentVersion As Integer = 0
    Private _tempDirectory As String
    ''' <summary>
    ''' When this is set before the form loads, InitializeVersionMenu selects the combo item that
    ''' has this version's code.
    ''' </summary>
    Private _initialVersion As TTVersion = Nothing

#End Region

#Region " Public Methods "

    Public Sub New(ByVal questionList As TTSession)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _questionList = questionList
        ' Starts the browser on an empty page before any report is loaded into it.
        _browser.Navigate("about:blank")
        _browser.Document.Write(String.Empty)
        ' If either PDF component fails to construct, both are dropped so only one of them is
        ' never used. The buttons then choose the browser actions, and the All versions item is
        ' not offered.
        Try
            _pdfViewer = New frmPDFView
            _pdfPrinter = New PdfViewer
            _pdfPrinter.LicenseKey = "YOUR-LICENSE-KEY"
        Catch ex As Exception
            'do nothing, just don't do pdf stuff
            _pdfViewer = Nothing
            _pdfPrinter = Nothing
        End Try

        ' Folder for intermediate PDFs; closing the form deletes it with all its contents.
        _tempDirectory = System.Environment.GetEnvironmentVariable("Temp") & "\Example Vendor\Printing"

    End Sub

#End Region

#Region " Public Properties "

    Public Property InitialVersion() As TTVersion
        Get
            Return _initialVersion
        End Get
        Set(ByVal value As TTVersion)
            _initialVersion = value
        End Set
    End Property

#End Region

#Region " Control Event Handlers "

    Private Sub frmPrintQuestionList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set the report type to student copy by default
        radioBtnStudentCopy.Checked = True

        'By default versions will start with the master version, if available
        If _questionList.VersionCount > 0 Then
            InitializeVersionMenu()
            lblVersions.Visible = True
            cboVersions.Visible = True
        Else
            lblVersions.Visible = False
            cboVersions.Visible = False
        End If

        ' The browser is parented to the form so it can load documents, but it is placed past the
        ' form's right edge so it stays out of view.
        _browser.Parent = Me
        _browser.Left = Me.Width + 10

    End Sub

    Private Sub frmPrintQuestionList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not IsNothing(_pdfViewer) Then _pdfViewer.Close()
        If Not IsNothing(_pdfPrinter) Then _pdfPrinter.Dispose()
        ' The recursive delete removes every per-version PDF written while the form was open.
        If System.IO.Directory.Exists(_tempDirectory) Then System.IO.Directory.Delete(_tempDirectory, True)
    End Sub

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        If Not IsNothing(_pdfViewer) Then
            _action = PrintActions.PDF_PREVIEW
        Else
            _action = PrintActions.BROWSER_PREVIEW
        End If
        GenerateReport()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If Not IsNothing(_pdfPrinter) Then
            _action = PrintActions.PDF_PRINT
        Else
            _action = PrintActions.BROWSER_PRINT
        End If
        GenerateReport()
    End Sub

    ''' <summary>
    ''' Runs when a rendered report finishes loading. It performs the pending action and restores
    ''' the wait cursor that GenerateReport set.
    ''' </summary>
    Private Sub m_Browser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles _browser.DocumentCompleted
        _browser.Document.Title = _questionList.Name
        HandlePrintAction()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons, so any change makes the next request rebuild the
    ''' report.
    ''' </summary>
    Private Sub radioBtnStudentCopy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioBtnStudentCopy.CheckedChanged, radioBtnTeacherCopy.CheckedChanged, radioBtnAnswerKey.CheckedChanged
        _reportChanged = True
    End Sub

    Private Sub cboVersions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVersions.SelectedIndexChanged
        _reportChanged = True
        ' Index 0 is the master entry, which allows only the teacher copy. The other two options
        ' are disabled and the teacher copy is selected.
        If cboVersions.SelectedIndex = 0 Then
            radioBtnStudentCopy.Enabled = False
            radioBtnAnswerKey.Enabled = False
            radioBtnTeacherCopy.Checked = True

        Else
            radioBtnStudentCopy.Enabled = True
            radioBtnAnswerKey.Enabled = True
        End If
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Item order matters: master at index 0, then each version code in session order, then All
    ''' versions last when PDF support exists. Other methods rely on index 0 being the master and
    ''' compare the selected text with the All versions string.
    ''' </summary>
    Private Sub InitializeVersionMenu()
        cboVersions.Items.Clear()
        cboVersions.Items.Add(My.Resources.Localization.MasterVersion)
        For Each ver As TTVersion In _questionList.Versions
            cboVersions.Items.Add(ver.Code)
        Next
        If Not IsNothing(_pdfViewer) AndAlso Not IsNothing(_pdfPrinter) Then
            cboVersions.Items.Add(My.Resources.Localization.AllVersions)
        End If
        If Not IsNothing(_initialVersion) Then
            cboVersions.SelectedItem = _initialVersion.Code
        Else
            cboVersions.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Either reuses the document already in the browser or builds a new report. Rendering is
    ''' asynchronous, so output happens later in DocumentCompleted.
    ''' </summary>
    Private Sub GenerateReport()
        ' With unchanged settings the HTML already rendered is reused. All versions always
        ' re-renders, because each pass shows a different version.
        If Not _reportChanged AndAlso cboVersions.SelectedItem <> My.Resources.Localization.AllVersions Then
            HandlePrintAction()
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        _reportChanged = False

        ' The teacher copy is the only report type that also shows standards and maximum points.
        If radioBtnStudentCopy.Checked Then
            Dim report As New TTStudentQuestionListReport
            _report = report
        ElseIf radioBtnTeacherCopy.Checked Then
            Dim report As New TTTeacherQuestionListReport
            report.ShowStandards = True
            report.ShowMaxPoints = True
            _report = report
        ElseIf radioBtnAnswerKey.Checked Then
            Dim report As New TTAnswerKeyQuestionListReport
            _report = report
        End If

        If _questionList.VersionCount = 0 Then
            _report.SetSession(_questionList, Nothing)
        Else
            ' Picks the list to render: the session itself for the master, a version looked up by
            ' its selected code, or in all-versions mode the version at _currentVersion.
            Dim version As ITTQuestionList = Nothing
            If cboVersions.SelectedIndex = 0 Then
                'master version
                version = _questionList
            ElseIf cboVersions.SelectedItem <> My.Resources.Localization.AllVersions Then
                version = _questionList.Version(cboVersions.SelectedItem)
            Else
                version = _questionList.Version(_currentVersion)
            End If
            _report.SetSession(version, Nothing)
        End If
        ' DoEvents lets the browser process the load so that DocumentCompleted can follow.
        _report.InitiateReport(_browser, False)
        Application.DoEvents()
    End Sub

    Private Sub HandlePrintAction()
        Dim html As String = _browser.DocumentText
        ' In all-versions mode the second pass writes QuestionList1.pdf, so it does not overwrite
        ' an earlier version's file.
        Dim fileName As String = "QuestionList" & _currentVersion & ".pdf"
        Select Case _action
            Case PrintActions.PDF_PREVIEW
                ' A False return means the conversion failed or more versions remain to render.
                ' _action is then left set, so the next DocumentCompleted continues the same
                ' request; _pdfs(0) is either the single file or the merged file.
                If Not CreateQuestionListPDF(html, _tempDirectory, fileName) Then Return
                DisplayQuestionListPDF(_pdfs(0))
                _pdfs.Clear()
            Case PrintActions.PDF_PRINT
                If Not CreateQuestionListPDF(html, _tempDirectory, fileName) Then Return
                PrintQuestionListPDF(_pdfs(0))
                _pdfs.Clear()
            ' Without the PDF components no preview or print takes place; the user only sees a
            ' prompt dialog.
            Case PrintActions.BROWSER_PREVIEW
                DisplayAdobeReaderPrompt()
            Case PrintActions.BROWSER_PRINT
                DisplayAdobeReaderPrompt()
        End Select
        ' Reached only after the request has finished.
        _action = PrintActions.NONE
    End Sub

    Private Sub DisplayQuestionListPDF(ByVal pdf As String)
        If pdf = "" Then Return
        _pdfViewer.PDF = pdf
        _pdfViewer.ShowDialog()
    End Sub

    Private Sub PrintQuestionListPDF(ByVal pdf As String)
        If pdf = "" Then Return
        _pdfPrinter.LoadFile(pdf)
        _pdfPrinter.PrintWithDialog()
    End Sub

    ''' <summary>
    ''' Converts the HTML into a PDF in dir and adds its path to _pdfs, and in all-versions mode
    ''' starts the next version's render. It returns True only when _pdfs(0) is ready to show or
    ''' print.
    ''' </summary>
    Private Function CreateQuestionListPDF(ByVal html As String, ByVal dir As String, Optional ByVal fileName As String = "QuestionList.pdf") As Boolean
        Dim font As New Font("Tahoma", 8, GraphicsUnit.Point)

        ' create the HTML to PDF converter object
        Dim pdfConverter As New PdfConverter
        pdfConverter.LicenseKey = "YOUR-LICENSE-KEY"

        pdfConverter.PdfDocumentOptions.PdfPageSize = PdfPageSize.Letter
        pdfConverter.PageWidth = 700

        pdfConverter.PdfDocumentOptions.PdfCompressionLevel = PdfCompressionLevel.Normal
        pdfConverter.PdfDocumentOptions.GenerateSelectablePdf = True

        'Set margins
        pdfConverter.PdfDocumentOptions.LeftMargin = 30
        pdfConverter.PdfDocumentOptions.RightMargin = 30
        pdfConverter.PdfDocumentOptions.TopMargin = 18
        pdfConverter.PdfDocumentOptions.BottomMargin = 18

        ' set the header options
        pdfConverter.PdfDocumentOptions.ShowHeader = True
        pdfConverter.PdfHeaderOptions.HeaderTextColor = Color.Black
        pdfConverter.PdfHeaderOptions.DrawHeaderLine = False
        pdfConverter.PdfHeaderOptions.HeaderHeight = 10
        ' The header shows today's short date, aligned to the top left.
        pdfConverter.PdfHeaderOptions.TextArea = New ExpertPdf.HtmlToPdf.TextArea(0, 0, DateAndTime.Today.ToShortDateString, font)
        pdfConverter.PdfHeaderOptions.TextArea.EmbedTextFont = True
        pdfConverter.PdfHeaderOptions.TextArea.TextAlign = ExpertPdf.HtmlToPdf.HorizontalTextAlign.Left
        pdfConverter.PdfHeaderOptions.TextArea.VerticalTextAlign = ExpertPdf.HtmlToPdf.VerticalTextAlign.Top

        'set footer properties
        Dim footerText As String = "Page &p; of &P;"

        ' Adds a footer prefix: the file name for the master, or "Version" plus the code for a
        ' version. For code B on page 2 of 5 the footer reads "Version B, Page 2 of 5".
        If _questionList.VersionCount > 0 Then
            If cboVersions.SelectedIndex = 0 Then
                footerText = _questionList.PlainFileName & ", " & footerText
            ElseIf cboVersions.SelectedItem <> My.Resources.Localization.AllVersions Then
                footerText = "Version " & _questionList.Version(cboVersions.SelectedItem).Code & ", " & footerText
            Else
                footerText = "Version " & _questionList.Version(_currentVersion).Code & ", " & footerText
            End If
        End If

        pdfConverter.PdfDocumentOptions.ShowFooter = True
        pdfConverter.PdfFooterOptions.FooterTextColor = Color.Black
        pdfConverter.PdfFooterOptions.DrawFooterLine = False
        pdfConverter.PdfFooterOptions.FooterHeight = 28
        pdfConverter.PdfFooterOptions.TextArea = New ExpertPdf.HtmlToPdf.TextArea(0, 16, footerText, font)
        pdfConverter.PdfFooterOptions.TextArea.EmbedTextFont = True
        pdfConverter.PdfFooterOptions.TextArea.TextAlign = ExpertPdf.HtmlToPdf.HorizontalTextAlign.Right
        pdfConverter.PdfFooterOptions.TextArea.VerticalTextAlign = ExpertPdf.HtmlToPdf.VerticalTextAlign.Top

        pdfConverter.AvoidImageBreak = True

        ' save pdf document to a file
        Dim outPdfFilePath As String = IO.Path.Combine(dir, fileName)
        Try
            If Not Directory.Exists(dir) Then
                Directory.CreateDirectory(dir)
            End If
            pdfConverter.SavePdfFromHtmlStringToFile(html, outPdfFilePath)
        Catch ex As Exception
            ' On failure the partial results are discarded and the version counter is reset, so
            ' the next request starts from the first version.
            MessageBox.Show(ex.Message)
            _pdfs.Clear()
            _currentVersion = 0
            Return False
        Finally
            font.Dispose()
        End Try
        If Not outPdfFilePath = "" Then _pdfs.Add(outPdfFilePath)
        ' With three versions, passes 0 and 1 each add a file, advance the counter, re-render and
        ' return False. Pass 2 finds 2 not less than 2, merges the three files, resets the counter
        ' and returns True.
        If cboVersions.SelectedItem = My.Resources.Localization.AllVersions Then
            If _currentVersion < _questionList.VersionCount - 1 Then
                _currentVersion += 1
                GenerateReport()
                Return False
            Else
                MergeQuestionListPDFs()
                _currentVersion = 0
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends each file in _pdfs in list order, then replaces the list with the merged path so
    ''' that HandlePrintAction uses it as _pdfs(0). On failure the list is left unchanged.
    ''' </summary>
    Private Sub MergeQuestionListPDFs(Optional ByVal fileName As String = "MergedQuestionLists.pdf")
        ' The merged file goes to the user's temp root rather than the printing folder, so closing
        ' the form does not delete it.
        Dim fullFilePath As String = Path.Combine(Path.GetTempPath(), fileName)

        Dim merge As ExpertPdf.MergePdf.PDFMerge = New ExpertPdf.MergePdf.PDFMerge
        merge.LicenseKey = "YOUR-LICENSE-KEY"

        Try
            ' merge files
            For Each file As String In _pdfs
                merge.AppendPDFFile(file)
            Next

            ' save merged pdf to file
            merge.SaveMergedPDFToFile(fullFilePath)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return
        End Try
        _pdfs.Clear()
        _pdfs.Add(fullFilePath)
    End Sub

    ''' <summary>
    ''' This is the fallback for both buttons when the PDF components are unavailable.
    ''' </summary>
    Private Sub DisplayAdobeReaderPrompt()
        Using frmError As New CYVIRO.frmPDFErrorPrompt
            frmError.ShowDialog()
        End Using
    End Sub

#End Region

End Class
