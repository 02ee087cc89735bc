''' <summary>
''' Runs a modal progress dialog that converts a file in two stages. A background worker calls
''' RTFDocumentParser.Parse to get HTML. The UI thread loads that HTML into a WebBrowser, and when
''' the document completes, HTMLQuestionParser reads its body and QuestionInfo post-processes the
''' results. The worker blocks on the shared bWaiting flag until the DocumentCompleted handler
''' clears it, so it is still running while the second stage uses it. Progress below 50 shows the
''' RTF parser's status and 50 or above the HTML parser's; the dialog ends on a success or error
''' panel.
''' </summary>
Friend Class frmParser
    Private Shared oParser As frmParser = Nothing
    ''' <summary>
    ''' Builds a new form on each call and clears the shared cancel flag first, so an earlier cancel
    ''' cannot abort this run.
    ''' </summary>
    Shared Function Parse(ByVal sFile As String) As System.Windows.Forms.DialogResult
        oParser = New frmParser()
        RTFDocumentParser.Cancel = False
        oParser.sFileName = sFile
        Return oParser.ShowDialog()
    End Function

    Private Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Private sFileName As String = ""
    Private bWaiting As Boolean = False

    Private Sub frmParser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Adds the border height (Height minus client height) to the panel height plus a 50 pixel
        ' margin, e.g. 200 + 300 - 270 + 50 = 280.
        Me.Height = (pnlConverting.Height + Me.Height) - Me.ClientRectangle.Height + 50
        oWorker.RunWorkerAsync()
    End Sub
    Private Sub oWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles oWorker.DoWork

        Try
            Dim HTML As String = RTFDocumentParser.Parse(oWorker, sFileName)
            bWaiting = True
            ' The flag is set before the Invoke so the handler that clears it cannot run first;
            ' Invoke moves the WebBrowser update onto the UI thread.
            Me.Invoke(New SetDocumentTextDelegate(AddressOf SetDocumentText), HTML)
            ' Reporting 50 switches the labels to the HTML parser's status.
            oWorker.ReportProgress(50)
            ' Polls every 100 ms until DocumentCompleted clears the flag, which it does on every
            ' exit path.
            While bWaiting
                Threading.Thread.Sleep(100)
            End While

        Catch ex As System.Exception
            'Something went wrong
            Dim dShowFail As New ShowFailureDelegate(AddressOf ShowFailure)
            ' Invoke is needed because the error panel must be changed on the UI thread.
            Me.Invoke(dShowFail)
        End Try


    End Sub
    Private Sub oWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles oWorker.ProgressChanged
        If e.ProgressPercentage < 50 Then
            lblStatus.Text = RTFDocumentParser.Status
            lblDetails.Text = RTFDocumentParser.Detail
        Else
            lblStatus.Text = HTMLQuestionParser.Status
            lblDetails.Text = HTMLQuestionParser.Detail
        End If
        prbarProgress.Value = e.ProgressPercentage
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only sets the flag; the form closes once DocumentCompleted sees it.
        RTFDocumentParser.Cancel = True
    End Sub

    Private Sub ShowFailure()
        pnlConverting.Visible = False
        pnlSuccess.Visible = False
        pnlError.Visible = True
        Dim sMessage As String = "Failed to Parse File"
        sMessage &= vbCrLf & "unknown format"
        lblFailureDetails.Text = sMessage
        Me.CancelButton = Nothing
        Me.AcceptButton = btnCancel
        btnCancel.Text = "Finish"
    End Sub
    Private Delegate Sub ShowFailureDelegate()

    Private Sub SetDocumentText(ByVal sHTML As String)
        Me.oBrowser.DocumentText = sHTML
    End Sub
    Private Delegate Sub SetDocumentTextDelegate(ByVal sHTML As String)

    Private Sub oBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles oBrowser.DocumentCompleted
        Dim oHTML As New Xml.XmlDocument
        If RTFDocumentParser.Cancel Then
            Me.Close()
            ' Cleared after closing so the waiting worker loop ends.
            bWaiting = False
            Return
        End If
        Try
            HTMLQuestionParser.ParseHTML(oWorker, oBrowser.Document.Body)
            QuestionInfo.PostProcess()
        Catch ex As Exception
            bWaiting = False
            ShowFailure()
            'Something went wrong
            Return
        End Try
        bWaiting = False
        ' Finding no questions counts as a failure even when parsing raised no exception.
        If QuestionInfo.oQuestions.Count = 0 Then
            Call ShowFailure()
            Return
        End If

        pnlConverting.Visible = False
        pnlSuccess.Visible = True

        Dim sMessage As String = QuestionInfo.oQuestions.Count & " questions found"
        sMessage &= vbCrLf & "     " & QuestionInfo.CntSingleResponse & " single response"
        sMessage &= vbCrLf & "     " & QuestionInfo.CntMultiResponse & " multiple response"
        sMessage &= vbCrLf & "     " & QuestionInfo.CntShortAnswer & " short answer"
        sMessage &= vbCrLf & "     " & QuestionInfo.CntNumeric & " numeric response"
        sMessage &= vbCrLf & "     " & QuestionInfo.CntEssay & " essay"
        lblConversionDetails.Text = sMessage
        ' Escape no longer triggers the button, and Enter now presses it as Finish.
        Me.CancelButton = Nothing
        Me.AcceptButton = btnCancel
        btnCancel.Text = "Finish"
    End Sub
End Class
