' Implements the main form's side of the polling, participant-list, messaging and session viewer
' interfaces, plus the question combo, custom title-bar painting and several menu handlers.
' Controller callbacks update toolbar state. Participant-list changes decide whether the response
' grid and grade upload are available, incoming messages flag the messaging button, and question
' removal or a session change refreshes the response count. Choosing a question list file loads it
' through Repository and stores it as AnywhereObject.QuestionList. OnQuestionListChangedSuccess
' then reinitialises QuestionInfo and passes the list's settings to the current session, falling
' back to a no-list state if anything throws. Several interface members have empty bodies, so
' those notifications change nothing here.
Option Strict Off
Option Explicit On
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports TTPollingController
Imports TTMessaging
Imports CYVIRO

Partial Public Class frmMainAnyWhere
    Inherits CYVIRO.PillBoxForm
    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTParticipantListViewer
    Implements TTPollingController.ITTMessagingViewer
    Implements TTPollingController.ITTSessionViewer

    ' Scaling

    ' Seat Warning

    Private Sub cmbQuestionList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbQuestionList.SelectedIndexChanged
        ' SelectedIndex is zero-based, so adding 1 gives the one-based question number. The second
        ' argument is False while bPopulatingQuestionListCombo is set, that is, while the combo is
        ' being filled by code.
        setQuestionNumber(cmbQuestionList.SelectedIndex + 1, Not bPopulatingQuestionListCombo)
    End Sub

    ''' <summary>
    ''' Draw the form.
    ''' </summary>
    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The title bar is 18 pixels scaled by scaleFactor.Height, and the gradient body fills the
        ' client area below it. The outline is one pixel smaller in each dimension so
        ' DrawRectangle's right and bottom edges stay inside the form.
        Dim recTitlebar As Rectangle = New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, 18 * scaleFactor.Height)
        Dim recForm As Rectangle = New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y + recTitlebar.Height, Me.ClientRectangle.Width, Me.ClientRectangle.Height - recTitlebar.Height)
        Dim recOutline As Rectangle = New Rectangle(recForm.X, recForm.Y, recForm.Width - 1, recForm.Height - 1)

        ' Titlebar Rectangle
        Using titlebarBrush As New SolidBrush(Color.FromArgb(67, 67, 67))
            e.Graphics.FillRectangle(titlebarBrush, recTitlebar)
        End Using

        ' Form Title
        Dim titleFont As New Font(Me.Font, FontStyle.Bold)
        Dim formTitleSize As Integer = e.Graphics.MeasureString(FormTitle, titleFont).Width
        ' Narrows the area the centred title is drawn in, in proportion to the title width
        ' relative to the minimize button's left edge. Example: width 400, btnMinimize.Left 300
        ' and a title 150 wide give 400 - 100 * 0.5 = 350.
        recTitlebar.Width -= (recTitlebar.Width - btnMinimize.Left) * (formTitleSize / btnMinimize.Left)

        Dim titleFormat As New StringFormat()
        titleFormat.Alignment = StringAlignment.Center
        titleFormat.LineAlignment = StringAlignment.Center

        Using titleBrush As New SolidBrush(Color.FromArgb(190, 190, 190))
            e.Graphics.DrawString(FormTitle, titleFont, titleBrush, recTitlebar, titleFormat)
        End Using
        titleFont.Dispose()

        ' Form Rectangle
        Dim formBrush As New Drawing2D.LinearGradientBrush(New Point(recForm.X, recForm.Y), New Point(recForm.X, recForm.Y + recForm.Height), Color.FromArgb(215, 217, 215), Color.FromArgb(180, 180, 180))
        e.Graphics.FillRectangle(formBrush, recForm)
        formBrush.Dispose()

        Using outlinePen As New Pen(Color.FromArgb(136, 136, 136))
            e.Graphics.DrawRectangle(outlinePen, recOutline)
        End Using
    End Sub

    Private Sub lblResponses_TextChanged(sender As System.Object, e As EventArgs) Handles lblResponses.TextChanged
        ' Synchronize the text of the response count label.
        lblResponseCount.Text = lblResponses.Text
    End Sub

    Private Sub mnuResponseWare_Click(sender As System.Object, e As EventArgs) Handles mnuResponseWare.Click
        AnywhereObject.ShowResponseWareForm(Repository.FIPSEnabled)
    End Sub

    Private Sub mnuMultipleResponse_Click(sender As Object, e As EventArgs) Handles mnuMultipleResponse.Click

        Using multResDialog As New frmMultipleResponseQuestion

            ' The readiness check runs before the dialog opens, so the user is never asked for
            ' answer settings when nothing can collect responses.
            If Not AnywhereObject.IsReadyToPoll Then
                'Warn them and exit if no response source
                AnywhereObject.DisplayWarning(My.Resources.Localization.NoResponseSourceWarning, MessageBoxButtons.OK, "")
                Return
            End If

            If multResDialog.ShowDialog() = DialogResult.Cancel Then
                Return
            End If

            AnywhereObject.PollMultipleReponseQuestion(multResDialog.NumberOfAnswers,
                                      multResDialog.ResponseLimit,
                                      multResDialog.AllowDuplicates)
        End Using

    End Sub

    Public Sub OnFilterChanged() Implements ITTParticipantListViewer.OnFilterChanged
    End Sub

    Public Sub OnParticipantInserted(newParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInserted
    End Sub

    Public Sub OnParticipantListChanged() Implements ITTParticipantListViewer.OnParticipantListChanged

        ' Anonymous sessions never offer the response grid; otherwise the grid button is enabled
        ' only while polling.
        If AnywhereObject.CurrentSession.IsAnonymous Then
            AnywhereObject.ResponseGrid.Hide()
            btnResponseGrid.Enabled = False
        Else
            btnResponseGrid.Enabled = AnywhereObject.IsPolling
        End If

        'Show the upload button if course exists and participant list guid matches the course guid
        Dim course As TTCourseInfo
        ' The course is looked up by the participant list's GUID; Nothing means the list has no
        ' matching course.
        course = Repository.FindCourse(AnywhereObject.CurrentSession.ParticipantList.GUID)

        'Add the upload button if the course allows uploads

        Dim foundLive As Boolean = False
        ' The upload item is shown when any live course in the repository supports posting grades.
        ' Below, it is enabled only when the current list's own course does, so it can be visible
        ' yet disabled.
        For Each c In Repository.Courses
            If c.CourseType = TTCourseInfo.TTCourseType.Live AndAlso (DirectCast(c.OpenCourse, TTLiveCourse)).IsActionSupported(TTCourse.Actions.PostGradesApi) Then
                foundLive = True
                Exit For
            End If
        Next
        mnuSaveAndUpload.Visible = foundLive     'If allowed, show the upload button

        ' allowUpload is kept in step with the upload item's Enabled state in both branches.
        If (course IsNot Nothing) AndAlso TypeOf course.OpenCourse Is TTLiveCourse AndAlso DirectCast(course.OpenCourse, TTLiveCourse).IsActionSupported(TTCourse.Actions.PostGradesApi) Then
            'Enable the Upload button

            allowUpload = True
            mnuSaveAndUpload.Enabled = True
            mnuSaveAndUpload.ToolTipText = My.Resources.Localization.UploadEnabledTooltip

        Else
            allowUpload = False
            mnuSaveAndUpload.Enabled = False 'Button disabled and Tooltip shown
            mnuSaveAndUpload.ToolTipText = My.Resources.Localization.UploadDisabledTooltip

        End If

    End Sub

    Public Sub OnParticipantMoved(participant As TTParticipant, oldPosition As Integer, newPosition As Integer) Implements ITTParticipantListViewer.OnParticipantMoved
    End Sub

    Public Sub OnParticipantRemoved(oldParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantRemoved
    End Sub

    Public Sub OnMessageReceived(sender As String, message As String, timestamp As Date, type As TTMessage.MessageType) Implements ITTMessagingViewer.OnMessageReceived
        ' A message arriving while the messaging form is open and holds focus leaves the button
        ' unchanged.
        If AnywhereObject.MessagingForm.Visible = True Then
            If AnywhereObject.MessagingForm.ContainsFocus = True Then
                Return
            End If
        End If

        ' Join and leave events flag the button only when the message settings ask for participant
        ' events; every other message type always flags it. Refresh repaints the button at once.
        If CType(AnywhereObject._settings, iTTMessageSettings).ShowParticipantEvents OrElse ((type <> TTMessage.MessageType.JOIN_EVENT) AndAlso (type <> TTMessage.MessageType.LEAVE_EVENT)) Then
            btnMessaging.Image = My.Resources.showbar_messaging_exclamation
            btnMessaging.Refresh()
        End If
    End Sub
    Public Sub OnMessagesCleared() Implements ITTMessagingViewer.OnMessagesCleared
        btnMessaging.Image = My.Resources.showbar_messaging
        btnMessaging.Refresh()
    End Sub
    Public Sub OnMessageSent(destination As String, message As String, timeStamp As Date) Implements ITTMessagingViewer.OnMessageSent
    End Sub

    Public Sub OnFailedChatSend(errorCode As TTPollingController.ITTMessagingController.ChatErrorCode, messageText As String) Implements ITTMessagingViewer.OnFailedChatSend
    End Sub

    Public Sub OnQuestionInserted(newQuestion As ITTQuestion) Implements ITTSessionViewer.OnQuestionInserted
    End Sub

    Public Sub OnQuestionListChanged() Implements ITTSessionViewer.OnQuestionListChanged
    End Sub

    Public Sub OnQuestionMoved(question As ITTQuestion, oldIndex As Integer, newIndex As Integer) Implements ITTSessionViewer.OnQuestionMoved
    End Sub

    Public Sub OnQuestionRemoved(oldQuestion As ITTQuestion) Implements ITTSessionViewer.OnQuestionRemoved
        ' After a removal, the count shown is for the session's remaining current question, or is
        ' cleared if there is none.
        If AnywhereObject.CurrentSession.CurrentQuestion IsNot Nothing Then
            UpdateResponseCount()
        Else
            ClearResponseCount()
        End If
    End Sub

    Public Sub OnVersionInserted(newVersion As TTVersion) Implements ITTSessionViewer.OnVersionInserted
    End Sub

    Public Sub OnVersionRemoved(newVersion As TTVersion) Implements ITTSessionViewer.OnVersionRemoved
    End Sub

    Public Sub OnQuestionPollingCompleted(question As TTQuestion) Implements ITTSessionViewer.OnQuestionPollingCompleted

        ' Deleting the last question becomes available once a question finishes polling;
        ' mnuDeleteLastQuestion_Click disables it again after a delete.
        If AnywhereObject.CurrentQuestion IsNot Nothing Then
            mnuDeleteLastQuestion.Enabled = True
        End If

    End Sub

    Public Sub OnSessionChanged() Implements ITTSessionViewer.OnSessionChanged
        ClearResponseCount()
    End Sub

    Public Sub OnSessionSaved() Implements ITTSessionViewer.OnSessionSaved
    End Sub

    Public Sub OnParticipantInfoChanged(participant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInfoChanged
    End Sub

    Private Sub mnuDeleteLastQuestion_Click(sender As Object, e As EventArgs) Handles mnuDeleteLastQuestion.Click
        ' Because of AndAlso, the confirmation appears only when a current question exists.
        ' Removing the question, saving, disabling the menu and clearing displayed responses all
        ' happen only on OK.
        If AnywhereObject.CurrentQuestion IsNot Nothing AndAlso TTMsgBox.ShowForm(My.Resources.Localization.DeleteQuestionWarning,
                                   MsgBoxStyle.OkCancel,
                                   My.Resources.Localization.DeleteQuestionTitle,
                                   Me,
                                   My.Resources.Localization.Delete) = DialogResult.OK Then
            'User selected to delete the question so go ahead and do so
            AnywhereObject.CurrentSession.RemoveLastQuestion()
            ' Saved straight after the removal so the stored session data no longer contains the
            ' deleted question.
            TurningFileIO.SaveSessionData(AnywhereObject.CurrentSession)
            mnuDeleteLastQuestion.Enabled = False
            AnywhereObject.ResponseDisplayForm.ClearResponseData()

            'Log this Analytic
            Analytics.PollingSession.delete_last_question_count += 1
        End If
    End Sub

    Private Sub mnuChangeQuestionList_Click(sender As Object, e As System.EventArgs) Handles mnuChangeQuestionList.Click
        'Open a dialog to select the question list
        Dim fileDlg As New System.Windows.Forms.OpenFileDialog()

        fileDlg.FileName = ""
        fileDlg.Filter = "Question List File (*.tpqx)|*.tpqx"
        fileDlg.InitialDirectory = Repository.QuestionListDirectory
        fileDlg.Multiselect = False

        Try
            If fileDlg.ShowDialog(Me) = DialogResult.OK Then
                ' A Nothing result is reported as a corrupted file. Exceptions from the dialog or
                ' loading are logged and not rethrown, and Finally always disposes the dialog.
                Dim setupSession = Repository.LoadQuestionListFile(fileDlg.FileName, Repository.WorkingQuestionListPath, True)

                If setupSession IsNot Nothing Then
                    'Update the app to use this question list
                    AnywhereObject.QuestionList = setupSession
                    OnQuestionListChangedSuccess()

                Else
                    Repository.DisplayCorruptedFileMessage(fileDlg.FileName)
                End If

            End If
        Catch ex As Exception
            TTLog.LogTrace(TTLog.LogEventType.Log, ex.Message, ex.StackTrace)
        Finally
            fileDlg.Dispose()
        End Try

    End Sub

    Private Sub OnQuestionListChangedSuccess()
        Try
            mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon + " " + AnywhereObject.QuestionList.PlainFileName
            mnuChangeQuestionList.Text = My.Resources.Localization.ChangeQuestionList

            ' Moves the question cursor to the first question of the new list and refills the
            ' question combo.
            TTQuestionInfo.QuestionInfo.InitializeQuestionInfo(AnywhereObject.QuestionList)
            If Not IsNothing(AnywhereObject.QuestionList) Then
                AnywhereObject.CurrentSession.IsReadOnly = AnywhereObject.QuestionList.IsReadOnly
                ' The current session takes the new list's read-only flag, question list source
                ' and template.
                AnywhereObject.CurrentSession.SetQuestionListSource(AnywhereObject.QuestionList.CopyQuestionListSource())

                ' Update the Session's Template File with the selected Question List's saved Template Info
                AnywhereObject.CurrentSession.Template = AnywhereObject.QuestionList.Template.CreateCopy()
            End If

            If Not cmbQuestionList.Enabled Then
                cmbQuestionList.Enabled = True
            End If

            ' The panel is synced to the ShowQuestionList setting only when the view item is being
            ' enabled, which happens when it was disabled because no list was loaded. PerformClick
            ' runs the item's click handler, so it is invoked only when Checked disagrees with the
            ' setting.
            If mnuViewQuestionList.Enabled = False Then
                mnuViewQuestionList.Enabled = True
                If AnywhereObject.Settings.ShowQuestionList = True AndAlso mnuViewQuestionList.Checked = False Then
                    mnuViewQuestionList.PerformClick()
                ElseIf AnywhereObject.Settings.ShowQuestionList = False AndAlso mnuViewQuestionList.Checked = True Then
                    mnuViewQuestionList.PerformClick()
                End If
            End If

            If mnuCloseQuestionList.Enabled = False Then
                mnuCloseQuestionList.Enabled = True
            End If
        Catch ex As Exception
            TTLog.LogTrace(TTLog.LogEventType.Log, ex.Message, ex.StackTrace)

            ' Any failure above puts the form into its no-list state: the list is cleared, a blank
            ' question is shown, the menu offers Load again, the question view is disabled and
            ' hidden, and the combo is disabled.
            AnywhereObject.QuestionList = Nothing
            mnuSelectedQuestionList.Text = My.Resources.Localization.ListColon + " " + My.Resources.Localization.None
            SetBlankQuestion()

            mnuChangeQuestionList.Text = My.Resources.Localization.LoadQuestionList
            mnuViewQuestionList.Enabled = False
            mnuViewQuestionList.Checked = False
            QuestionPanelVisible = False

            cmbQuestionList.Enabled = False
        End Try
    End Sub

    Private Sub tmrMarquee_Tick(sender As Object, e As EventArgs) Handles tmrMarquee.Tick
        ' Toggle the draw of the seat warning
        If pnlSeatWarning.Visible Then
            ' TimeSpan.Milliseconds is only the 0-999 millisecond part of the elapsed time. The
            ' icon therefore shows in the first half of each second since seatWarningStart and
            ' hides in the second half: 2.3 s elapsed shows it, 2.7 s hides it.
            If (Now - seatWarningStart).Milliseconds < 500 Then
                pnlSeatWarning.BackgroundImage = My.Resources.rosterfull_icon_16px
            Else
                pnlSeatWarning.BackgroundImage = Nothing
            End If
        End If
    End Sub
End Class
