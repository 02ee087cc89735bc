Imports System.Reflection
Imports CYVIRO

Public Class NoticeTests

    <Fact>
    Public Sub ExceptionForm_CopiesMessageAndDetailsToTheClipboard()
        Dim copied As String = Nothing
        WhenShown(Of TTExceptionForm)(
            Sub(f)
                Dim link = Find(Of LinkLabel)(f, "lnkCopyDetails")
                ' LinkLabel raises LinkClicked only from protected code, so OnLinkClicked is
                ' invoked through reflection with the first link, as a click would.
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                ' The clipboard is read inside the handler, on the UI thread, while the form is
                ' still open.
                copied = Clipboard.GetText()
                Click(f, "btnExit")
            End Sub)
        ' The outer exception wraps an inner IOException, and the message is the header.
        Dim result = TTExceptionForm.Display(New InvalidOperationException("outer", New IOException("disk full")), "Saving failed.")
        Assert.Equal(DialogResult.OK, result)
        ' The copied text starts with the header, then a rule of equals signs, and later carries
        ' the outer message and the inner one after "Caused by:".
        Assert.StartsWith("Saving failed." & vbCrLf & "=====", copied)
        Assert.Contains("outer", copied)
        Assert.Contains("Caused by:" & vbCrLf & "disk full", copied)
    End Sub

    <Fact>
    Public Sub Progress_ShowsTextAndCompletionUntilStopped()
        Dim progress = frmProgress.GetForm()
        ' StartProgress shows the form and returns a value that is kept for StopProgress.
        Dim lock = progress.StartProgress("Loading session", False)
        Assert.True(progress.Visible)
        ' A second start while the form is running returns 2.
        Assert.Equal(2, progress.StartProgress("Another job", False))
        progress.UpdateProgressText("Loading responses")
        progress.UpdateCompletion(40)
        Assert.Equal("Loading responses", Find(Of Label)(progress, "lblProgressText").Text)
        Assert.Equal(40, Find(Of ProgressBar)(progress, "PBar").Value)
        ' Stopping with the first value hides the form here, even after the second start.
        progress.StopProgress(lock)
        Assert.False(progress.Visible)
        progress.Dispose()
    End Sub

    Private Class CountingJob
        Implements frmProgress.ProgressCallback
        Public Event UpdateProgressText(sText As String) Implements frmProgress.ProgressCallback.UpdateProgressText
        Public Event UpdateProgress(value As Integer) Implements frmProgress.ProgressCallback.UpdateProgress
        Public Seen As String
        Public Shown As Boolean
        Public Sub Process() Implements frmProgress.ProgressCallback.Process
            RaiseEvent UpdateProgressText("Step 2 of 2")
            RaiseEvent UpdateProgress(100)
            Dim f = frmProgress.GetForm()
            ' Shown records whether the progress form was visible while Process ran.
            Shown = f.Visible
            Seen = Find(Of Label)(f, "lblProgressText").Text & "|" & Find(Of ProgressBar)(f, "PBar").Value
        End Sub
        Public Sub Cancel() Implements frmProgress.ProgressCallback.Cancel
        End Sub
    End Class

    <Fact>
    Public Sub Progress_RunsTheProcessWhileShownAndClosesAfterIt()
        Dim job As New CountingJob
        Dim progress = frmProgress.GetForm()
        progress.ProgressProcess = job
        ' Without delay, Process has already run by the time StartProgress returns, so Seen is
        ' filled before StopProgress.
        Dim lock = progress.StartProgress("Exporting", False)
        progress.StopProgress(lock)
        progress.Dispose()
        Assert.Equal("Step 2 of 2|100", job.Seen)
        Assert.False(progress.Visible)
    End Sub

    <Fact>
    Public Sub Progress_DelayedRunsTheProcessOnceShownAndClosesAfterIt()
        Dim job As New CountingJob
        Dim progress = frmProgress.GetForm()
        progress.ProgressProcess = job
        ' With delay, Process runs only after the form is shown. The loop pumps messages for up to
        ' 5 s until Seen is set.
        Dim lock = progress.StartProgress("Exporting", True)
        Dim started = Date.Now
        While job.Seen Is Nothing AndAlso (Date.Now - started).TotalSeconds < 5
            Application.DoEvents()
        End While
        progress.StopProgress(lock)
        progress.Dispose()
        ' Process ran while the form was visible, and the form showed the text and 100 that it
        ' raised.
        Assert.True(job.Shown)
        Assert.Equal("Step 2 of 2|100", job.Seen)
    End Sub

    <Fact>
    Public Sub CreatePassword_NeedsEightCharactersTwiceTheSame()
        Dim log As New List(Of String)
        Using f As New frmCreatePassword
            WhenShown(Of frmCreatePassword)(
                Sub(dlg)
                    Dim pwd = Find(Of TextBox)(dlg, "txtPassword"), again = Find(Of TextBox)(dlg, "txtVerification")
                    Dim ok = Find(Of Control)(dlg, "btnOk")
                    ' OK starts out disabled.
                    log.Add("start:" & ok.Enabled)
                    pwd.Text = "1234567" : again.Text = "1234567"
                    ' Seven matching characters still leave OK disabled.
                    log.Add("seven:" & ok.Enabled)
                    ' Eight characters that do not match. OK shows the mismatch message as the box
                    ' title, then both fields are cleared.
                    pwd.Text = "12345678" : again.Text = "12345679"
                    ' This is registered before clicking OK because the message box is modal and
                    ' blocks the click until it closes.
                    WhenShown(Of CYVIRO.TTMessageBox)(Sub(msg)
                                                          log.Add(msg.Text)
                                                          ButtonWithText(msg, "OK").PerformClick()
                                                      End Sub)
                    Click(dlg, "btnOk")
                    log.Add("cleared:" & (pwd.Text = "" AndAlso again.Text = ""))
                    ' Matching entries of eight or more characters let OK close the dialog with OK
                    ' and set Password.
                    pwd.Text = "secret-42" : again.Text = "secret-42"
                    Click(dlg, "btnOk")
                End Sub)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
            Assert.Equal("secret-42", f.Password)
        End Using
        ' The log holds each step in order, with the message box title between the seven-character
        ' check and the cleared check.
        Assert.Equal({"start:False", "seven:False", "Passwords Do Not Match", "cleared:True"}, log)
    End Sub

    <Fact>
    Public Sub CustomQuestion_KeepsTheQuestionAndNonEmptyAnswerLines()
        Using f As New frmCustomQuestion(False, False)
            WhenShown(Of frmCustomQuestion)(Sub(dlg)
                                                Find(Of TextBox)(dlg, "txtTitle").Text = "Best day?"
                                                ' The body has a blank line and a trailing line
                                                ' break. Body keeps only Monday and Friday, joined
                                                ' by one line break.
                                                Find(Of TextBox)(dlg, "txtBody").Text = "Monday" & vbCrLf & vbCrLf & "Friday" & vbCrLf
                                                ' UserClick toggles the check box, so Anonymous
                                                ' comes back True.
                                                UserClick(Find(Of CheckBox)(dlg, "chkAnonymous"))
                                                Click(dlg, "btnStartPolling")
                                            End Sub)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
            Assert.Equal("Best day?", f.Title)
            Assert.Equal("Monday" & vbCrLf & "Friday", f.Body)
            Assert.True(f.Anonymous)
        End Using
    End Sub

    <Fact>
    Public Sub CustomQuestion_WithoutQuestionTextStaysOpen()
        Dim complaint As String = Nothing
        Using f As New frmCustomQuestion(True, True)
            WhenShown(Of frmCustomQuestion)(Sub(dlg)
                                                Find(Of TextBox)(dlg, "txtBody").Text = "Yes"
                                                WhenShown(Of CYVIRO.TTMessageBox)(Sub(msg)
                                                                                      complaint = Find(Of Label)(msg, "lblMessage").Text
                                                                                      ButtonWithText(msg, "OK").PerformClick()
                                                                                  End Sub)
                                                ' Without question text, Start Polling shows the
                                                ' complaint and leaves the dialog open, so Cancel
                                                ' still closes it next.
                                                Click(dlg, "btnStartPolling")
                                                Click(dlg, "btnCancel")
                                            End Sub)
            Assert.Equal(DialogResult.Cancel, f.ShowDialog())
            Assert.Equal("Please enter the question text.", complaint)
            ' After Cancel, Body is empty and Anonymous is False.
            Assert.Equal("", f.Body)
            Assert.False(f.Anonymous)
        End Using
    End Sub

    <Fact>
    Public Sub MultipleResponseQuestion_ReturnsTheChosenCounts()
        Using f As New frmMultipleResponseQuestion
            WhenShown(Of frmMultipleResponseQuestion)(Sub(dlg)
                                                          ' The combo boxes take the item strings.
                                                          ' NumberOfAnswers and ResponseLimit come back as the
                                                          ' numbers 6 and 3.
                                                          Find(Of ComboBox)(dlg, "cboNumberAnswers").SelectedItem = "6 Answers"
                                                          Find(Of ComboBox)(dlg, "cboResponseLimit").SelectedItem = "3 Responses"
                                                          Click(dlg, "btnStartPolling")
                                                      End Sub)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
            Assert.Equal(6, f.NumberOfAnswers)
            Assert.Equal(3, f.ResponseLimit)
            ' AllowDuplicates stays False when nothing else is changed.
            Assert.False(f.AllowDuplicates)
        End Using
    End Sub

    <Fact>
    Public Sub PowerPointFailed_LinksTheSupportNumber()
        Using f As New PPTFail
            Dim lbl = Find(Of LinkLabel)(f, "lblMessage")
            ' The message text holds the repository's phone number constant. Its LinkArea covers
            ' the support address, including the leading space.
            Assert.Contains(Turning.Repository.Repository.TurningPhoneNumber, lbl.Text)
            Assert.Equal(" support@helpdesk.example", lbl.Text.Substring(lbl.LinkArea.Start, lbl.LinkArea.Length))
            WhenShown(Of PPTFail)(Sub(dlg) Click(dlg, "btnOK"))
            ' ShowDialog blocks until OK is clicked from the timer, and afterwards the form is no
            ' longer visible.
            f.ShowDialog()
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PdfErrorPrompt_ShowsUntilOk()
        Dim icon As Image = Nothing
        WhenShown(Of frmPDFErrorPrompt)(Sub(dlg)
                                            ' The dialog must show an icon image.
                                            icon = Find(Of PictureBox)(dlg, "pbIcon").Image
                                            Click(dlg, "btnOk")
                                        End Sub)
        ' DisplayPrompt blocks until OK is clicked.
        frmPDFErrorPrompt.DisplayPrompt()
        Assert.NotNull(icon)
    End Sub

    <Fact>
    Public Sub JavaDownload_ShowsTheMessageUntilOk()
        Dim message As String = Nothing
        WhenShown(Of frmJavaDownload)(Sub(dlg)
                                          message = Find(Of Label)(dlg, "lblMessage").Text
                                          Click(dlg, "btnOK")
                                      End Sub)
        ' The text passed to Display appears unchanged in lblMessage.
        frmJavaDownload.Display("Importing Word files needs Java.")
        Assert.Equal("Importing Word files needs Java.", message)
    End Sub

End Class
