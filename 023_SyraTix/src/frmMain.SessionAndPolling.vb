Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports SyraTix.MessagingForm.MessagingForm
Imports Turning.Repository
Imports Turning.Repository.Recovery
Imports Lorvonia.TTSessionLibrary
Imports TTUserControls
Imports Turning

Partial Public Class frmMain
    Inherits CYVIRO.PillBoxForm


    ' if this flag is true data events raised from changing the question
    ' list combo index are ignored - used because the startup index depends
    ' on the session being opened, which is not known until after the question
    ' list is populated

    ''' <summary>
    ''' The steps run in order. The backup file is set and the analytics session ended while the old
    ''' session is still current, and only then is it replaced.
    ''' </summary>
    Public Sub ResetSession()

        If Not (CheckForUnsavedData()) Then Return

        Dim oRes As DialogResult = DialogResult.Yes

        If oRes <> DialogResult.Cancel Then

            'Set the backup file for this reset session, so when the session is reset
            'you are not opening the contents of the previous session into this new session.
            SetBackupFile()

            'Flag this as the end of a polling session. This will create a new polling
            'session stoped event.
            Analytics.EndPollingSession(m_oSession)

            'Create a new session
            m_oSession = New TTSession(TTSessionType.FileBased)
            m_oSession.WorkingDirectory = ControlModule.m_WorkingSessionPath
            m_oSession.ProductName = "DraleZa"
            'This has to happen before it gets cleared - Important!
            TTDirectory.ClearFolder(m_oSession.WorkingDirectory)

            ResponseDevices.ResetSession(False)

            ' Only one participant mode applies: automatic, then anonymous, then the participant
            ' list.
            If m_Auto Then
                m_oSession.MakeAutoList()
            ElseIf m_Anonymous Then
                m_oSession.MakeAnonymous()
            ElseIf Not m_ParticipantList Is Nothing Then
                m_oSession.ApplyParticipantList(m_ParticipantList, Nothing, False)
            End If

            m_ofrmMain.bShowLastPolled = False
            If Not m_oTest Is Nothing Then
                'we may end up reloading the Q list if we move the PowerPoint stuff
                'somewhere else - the issue here is that the last question that was loaded
                'from the list, *may* get sent to anywhere if we'd not closed the list prior
                'to doing the reset session

                'if a Q list was opened to clear (from standby) and reset session, make sure
                'feedback in messaging form gets cleared and pointer is reset to first entry in Q list cmb box
                m_ofrmMain.cmbQuestionList.SelectedIndex = 0
            Else
                m_ofrmMain.SetBlankQuestion()
            End If

            lblResponses.Text = "0"
            ClearFeedback()

            If Not m_ofrmPresentation Is Nothing Then m_ofrmPresentation.Close()
            ControlModule.m_oScreenshots.Clear()

            'avoid stack overflow exception due to same method being called repeatedly from both pres win and standalone after executing the close method 
            If Not _KeepChartOpen Then
                ' Close runs only on a live form. Dispose runs even when the chart is kept open,
                ' and the reference is cleared so the next chart uses a new form.
                If Not ControlModule.oResultsForm Is Nothing AndAlso Not ControlModule.oResultsForm.IsDisposed Then ControlModule.oResultsForm.Close()
            End If

            If Not ControlModule.oResultsForm Is Nothing Then
                ControlModule.oResultsForm.Dispose()
                ControlModule.oResultsForm = Nothing
            End If

            If Not m_oTest Is Nothing AndAlso m_oTest.QuestionCount > 0 Then
                ' Question info is reset only when the list actually has questions.
                SyraTix.TTQuestionInfo.QuestionInfo.ResetQuestionInfo()
            End If
            m_ofrmMain.btnCharts.Selected = False

            If Not IsNothing(m_oTest) Then
                'questions will be added from the active list
                m_oSession.IsReadOnly = m_oTest.IsReadOnly
                ' A session fed from a read-only question list is read-only too.
                m_oSession.SetQuestionListSource(m_oTest.CopyQuestionListSource)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True when the caller may go on: there was nothing worth saving, the save succeeded,
    ''' or the user chose not to save. Returns False when the user cancels or a save chosen at the
    ''' prompt fails.
    ''' </summary>
    Public Function CheckForUnsavedData() As Boolean
        If Not (m_oSession Is Nothing) Then
            If m_oSession.QuestionCount > 0 AndAlso m_oSession.IsDirty Then

                ' A session whose only question has no responses counts as nothing to save, so no
                ' save or prompt happens.
                If m_oSession.QuestionCount = 1 AndAlso Not m_oSession.CurrentQuestion Is Nothing AndAlso m_oSession.CurrentQuestion.ResponseCount = 0 Then
                    Return True
                End If

                If g_oSettings.AutoSaveSessions Then
                    If m_oSession.FileName = "" Then
                        If Not m_QuestionListName Is Nothing AndAlso m_QuestionListName <> "" Then
                            ' The short date and time follow the current culture and can contain
                            ' "/" and ":", which Windows file names cannot hold, so both are
                            ' replaced with "-".
                            m_oSession.FileName = Repository.SessionDirectory & m_QuestionListName & "_" & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
                        Else
                            m_oSession.FileName = Repository.SessionDirectory & Repository.DefaultSessionName(Now)
                        End If

                        'Determine an incrementer for the FileName
                        Dim strExt As String = ".tpzx"
                        Dim iIncrementer As Integer = 1

                        ' The first candidate has no suffix and numbering then starts at 2. If
                        ' X.tpzx and X_2.tpzx already exist, the session is saved as X_3.tpzx, so
                        ' an earlier automatic save is never overwritten.
                        Do Until Not File.Exists(m_oSession.FileName & strExt)
                            iIncrementer += 1
                            strExt = "_" & iIncrementer & ".tpzx"
                        Loop

                        m_oSession.FileName = m_oSession.FileName & strExt

                    End If

                    ' A successful automatic save skips the prompt. A failed one falls through, so
                    ' the user is still asked.
                    If SaveSession() Then Return True

                End If

                Dim frmUnsaved As New frmUnsavedSession
                frmUnsaved.Text = "DraleZa"
                Dim oRes As DialogResult = frmUnsaved.ShowDialog(Me)
                frmUnsaved.Dispose()

                If oRes = DialogResult.Yes Then
                    ' An open question with no responses is removed before saving so it is not
                    ' stored as an empty result.
                    If Not m_oSession.CurrentQuestion Is Nothing AndAlso m_oSession.CurrentQuestion.ResponseCount = 0 Then
                        m_oSession.CurrentQuestion.Remove()
                    End If
                    Return SaveSession()
                ElseIf oRes = DialogResult.No Then
                    ' Choosing not to save still writes a backup file when backups are enabled, so
                    ' the results stay recoverable.
                    If g_oSettings.BackupSessions Then
                        Repository.SaveBackupSessionFile(m_oSession, Nothing)
                    End If
                ElseIf oRes = DialogResult.Cancel Then
                    Return False
                End If

            End If
        End If
        Return True
    End Function

    Private Sub btnPoll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' The right-click menu is offered only while the toolbar is collapsed, and it opens
        ' directly below the button.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Not ShowbarExpanded Then
                Me.mnuPoll.Show(Me.btnPoll, 0, Me.btnPoll.Height)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Everything that changes the question type, the session or the settings is disabled while
    ''' polling. The timer button works only while polling.
    ''' </summary>
    Public Sub UpdatePollingStatus()

        Dim bPolling As Boolean = ResponseDevices.IsPolling

        mnu2Answer.Enabled = Not bPolling
        mnu3Answer.Enabled = Not bPolling
        mnu4Answer.Enabled = Not bPolling
        mnu5Answer.Enabled = Not bPolling
        mnu6Answer.Enabled = Not bPolling
        mnu7Answer.Enabled = Not bPolling
        mnu8Answer.Enabled = Not bPolling
        mnu9Answer.Enabled = Not bPolling
        mnu10Answer.Enabled = Not bPolling
        mnuNumericResp.Enabled = Not bPolling
        mnuShortAnswer.Enabled = Not bPolling
        mnuEssay.Enabled = Not bPolling
        mnuGroupAssignment.Enabled = Not bPolling
        mnuTeamAssignment.Enabled = Not bPolling
        mnuCustomQuestion.Enabled = Not bPolling
        mnuMultipleResponse.Enabled = Not bPolling
        mnuContinueSession.Enabled = Not bPolling
        mnuResetSession.Enabled = Not bPolling
        mnuSaveSession.Enabled = Not bPolling
        mnuSaveAsNewSession.Enabled = Not bPolling
        mnuSettings.Enabled = Not bPolling

        btnTimer.Enabled = bPolling

        ' The registration tool needs a named participant list and no open poll.
        If Not (m_oSession Is Nothing) AndAlso Not m_Anonymous AndAlso Not m_Auto AndAlso Not bPolling Then
            mnuRegistrationTool.Enabled = ValidRegistrationParticipants(m_oSession.ParticipantList)
        Else
            mnuRegistrationTool.Enabled = False
        End If

        If bPolling Then
            mnuCloseQuestionList.Enabled = False
            btnCloseQList.Enabled = False
            cmbQuestionList.Enabled = False
        Else
            mnuCloseQuestionList.Enabled = Not (m_oTest Is Nothing)
            btnCloseQList.Enabled = Not (m_oTest Is Nothing)
            cmbQuestionList.Enabled = Not (m_oTest Is Nothing)
        End If

        If ResponseDevices.IsPolling Then
            ' A question marked anonymous stays anonymous for the whole poll, and the menu item is
            ' locked.
            If mnuAnonymousQuestion.Checked Then
                mnuAnonymousQuestion.Enabled = False
                ControlModule.SetAnonymous(True)
            End If
            Me.DisplayStopPollingButton()
        Else
            Me.DisplayStartPollingButton()
        End If

        UpdateStatusLabel(bPolling)

        If ControlModule.g_oSettings.ShowBalloonTip Then
            SetBalloonText(bPolling)
        End If

        mnuStopPolling.Visible = bPolling
        ToolStripSeparator12.Visible = bPolling

        ' While polling, the timer backs up the session periodically. When polling closes, a final
        ' backup captures the last responses.
        If bPolling Then
            oUnsavedDataTimer.Start()
        Else
            oUnsavedDataTimer.Stop()
            BackupUnsavedData()
        End If

    End Sub

    Public Sub EndPolling(Optional ByVal OverrideShowResults As Boolean = False)

        ResponseDevices.EndPolling()

        ' The grid is hidden only once the devices report that polling has really stopped.
        If Not (ResponseDevices.IsPolling) Then
            HideResponseGrid()
            btnResponseGrid.Enabled = False
            btnCharts.Enabled = True
        End If

        ' Unless the whole session is anonymous, anonymity set for a single question is undone
        ' when its poll ends.
        If Not (m_Anonymous) Then
            m_ofrmMain.SetAnonymousState()
            ControlModule.SetAnonymous(False)
        End If

        mnuAnonymousQuestion.Checked = False

        ' With no current question this returns early, which also skips clearing
        ' bStartPollingButtonFlag and the session backup at the end.
        If m_oSession.CurrentQuestion Is Nothing Then Return

        If Not m_ofrmPresentation Is Nothing Then
            'distinguish between just closing and stopping a question list presentation?
            If Not IsNothing(m_oTest) Then
                ' Only question types that show answers are redrawn. Content, message slides and
                ' scored questions are left as they are.
                If g_oSettings.ShowPresentationWindow AndAlso m_ofrmPresentation.Visible AndAlso _
                        Not (m_oSession.CurrentQuestion Is Nothing) AndAlso _
                        m_oSession.CurrentQuestion.TPQuestionType <> eQuestionType.Content AndAlso m_oSession.CurrentQuestion.TPQuestionType <> eQuestionType.MessageSlide AndAlso _
                        m_oSession.CurrentQuestion.TPQuestionType <> eQuestionType.Scored Then

                    frmPresentation.DisplayQuestion(m_oSession.CurrentQuestion, m_oSession.CurrentQuestion.UseCorrectAnswerIndicator)
                End If
            End If
        End If

        btnCharts.Enabled = True

        ' if fresh responses, show results if appropriate
        If ResponseDevices.HasFreshData Then

            Dim oResults As TTResults = m_oSession.CurrentQuestion.GetResults()

            ' Answers are truncated only for multiple choice polls started from the start polling
            ' button.
            If bStartPollingButtonFlag AndAlso Not oResults Is Nothing AndAlso m_oSession.CurrentQuestion.BaseQuestionType = eQuestionType.MultipleChoice Then

                TruncateAnswers(oResults)

            End If

            If g_oSettings.IncludeScreenshots Then
                Dim bmpCapture As Bitmap = GetScreenShot()

                If Not bmpCapture Is Nothing Then

                    If Not System.IO.Directory.Exists(m_oSession.WorkingDirectory & "Screenshots\") Then
                        System.IO.Directory.CreateDirectory(m_oSession.WorkingDirectory & "Screenshots\")
                    End If

                    ' The file is named after the question GUID, so polling the same question
                    ' again replaces its earlier screenshot. The path is built by plain
                    ' concatenation, so WorkingDirectory must end with a path separator.
                    bmpCapture.Save(m_oSession.WorkingDirectory & "Screenshots\" & Common.ShowGUID(m_oSession.CurrentQuestion.GUID) & ".jpg",
                               Imaging.ImageFormat.Jpeg)

                End If

                If Not bmpCapture Is Nothing Then bmpCapture.Dispose()
                bmpCapture = Nothing

            End If

            ' show chart after polling if showbar chart button is currently selected, or if
            ' the On-end of poll - show results setting is on, or special case: session loaded
            If Not OverrideShowResults AndAlso (m_oSession.CurrentQuestion.ShowResults Or _KeepChartOpen) Then

                ' don't try to show results if question type is scored, or question list is present and
                ' option is turned off for same
                If Not m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.Content And _
                        ((Not m_oTest Is Nothing AndAlso m_oSession.CurrentQuestion.ShowResults) Or m_oTest Is Nothing) Then
                    ResponseDevices.ShowResults(oResults)
                End If

                ' The main menu is disabled while results and the chart start up. It is always
                ' re-enabled after this block, whether or not results were shown.
                mnuMain.Enabled = False

                If m_oSession.CurrentQuestion.TPQuestionType <> eQuestionType.Content Then
                    ' show results chart in a show thread since user needs to be able to do other
                    ' things before charting completes
                    ' Hack - serveral of the methods involved in creating/updating/displaying
                    ' charts were written so that they would not have to be thread safe yet still
                    ' work when invoked on a thread (which will be the case here);  the result
                    ' was they ended up getting written as complex and shared methods for other
                    ' sources; technically, they should be rewritten to be nonshared and threadsafe,
                    ' and should be redesigned to work efficiently in the  threaded environment,
                    ' but for now, it seems OK to leave them as is
                    ShowChart(btnCharts.Selected)
                End If

            End If

            mnuMain.Enabled = True

            ' if no fresh data, just close and destroy results charts that might have been open
        Else
            ' Without fresh responses, an open chart is refreshed for the current question with no
            ' results, then destroyed unless it is kept open.
            If Not ControlModule.oResultsForm Is Nothing AndAlso Not ControlModule.oResultsForm.IsDisposed Then
                ControlModule.oResultsForm.UpdateData(m_oSession.CurrentQuestion, Nothing, True)
            End If

            If Not _KeepChartOpen Then
                DestroyResultsForm()
            End If

        End If
        ' The flag is cleared here so it applies only to the poll started from the button.
        m_ofrmMain.bStartPollingButtonFlag = False

        BackupSessionData(m_oSession)
    End Sub

    Public Sub UpdateStatusLabel(ByVal bPolling As Boolean)

        If bPolling Then

            Me.Text = PollingTypeText()

        Else

            ' if not polling, time since last session started no longer shown - label text
            ' set to show overall status (closed); time is shown again if restart polling session
            Me.Text = My.Resources.Localization.PollingClosed

        End If

        ' The title is shown only while the toolbar is expanded.
        If ShowbarExpanded Then
            FormTitle = Me.Text
        Else
            FormTitle = ""
        End If

    End Sub

    Public Function BackupUnsavedData() As Boolean
        Turning.Repository.Recovery.BackupSessionData(m_oSession)
    End Function

    Private Sub oUnsavedDataTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oUnsavedDataTimer.Tick
        BackupUnsavedData()
    End Sub


    Public Function GetScreenShot() As Bitmap

        ' Any failure yields Nothing, and the caller then skips saving a screenshot.
        Try
            Dim bmp As Bitmap
            Dim r As Rectangle = Rectangle.Empty
            Dim screens() As Screen = Screen.AllScreens
            Dim xMin As Integer = System.Int32.MaxValue
            Dim yMin As Integer = System.Int32.MaxValue

            Dim oScreen As Screen
            ' The capture spans every monitor. xMin and yMin are the top-left of the whole desktop
            ' and can be negative. With a 1920x1080 monitor at (-1920,0) beside the primary at
            ' (0,0), r is 3840x1080 and copying starts at (-1920,0) into the bitmap at (0,0).
            For Each oScreen In Screen.AllScreens
                r = Rectangle.Union(r, oScreen.Bounds)

                If (oScreen.Bounds.Left < xMin) Then
                    xMin = oScreen.Bounds.Left
                End If

                If (oScreen.Bounds.Top < yMin) Then
                    yMin = oScreen.Bounds.Top
                End If

            Next

            Dim szCapture As New Size()
            szCapture.Width = r.Width
            szCapture.Height = r.Height
            bmp = New Bitmap(r.Width, r.Height)

            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(xMin, yMin, 0, 0, szCapture, CopyPixelOperation.SourceCopy)
            End Using

            Return bmp
        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    Public Sub DisplayStartPollingButton()
        ToolTip1.SetToolTip(btnPoll, My.Resources.Localization.OpenPollingMsg)
        ' The image set is chosen by _ShowbarInfoEnabled: small images when it is set, collapsed
        ' images otherwise.
        If _ShowbarInfoEnabled Then
            Me.btnPoll.Image = My.Resources.poll_small4
        Else
            Me.btnPoll.Image = My.Resources.poll_collapsed

        End If
    End Sub

    Public Sub DisplayStopPollingButton()
        ToolTip1.SetToolTip(btnPoll, My.Resources.Localization.ClosePollingMsg)

        If _ShowbarInfoEnabled Then
            Me.btnPoll.Image = My.Resources.stop_small
        Else
            Me.btnPoll.Image = My.Resources.stop_collapsed
        End If
    End Sub

#Region "Question Info Properties"
    Public Property QuestionPanelVisible() As Boolean
        Get
            Return Me.pnlQuestionInfo.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.pnlQuestionInfo.Visible = value
            Me.mnuItemQuestionInfo.Checked = value
            If value Then
                Me.PillGradientOffset = -19
                ' The form grows only when the gap between the group boxes is too small for the
                ' panel, and shrinks only when the gap is larger than the panel. Setting the same
                ' value twice therefore does not resize twice.
                If gbButtons.Top - gbPoll.Bottom < pnlQuestionInfo.Height Then Me.Height += pnlQuestionInfo.Height
                m_bQListDisplayed = True
            Else
                Me.PillGradientOffset = -2
                If gbButtons.Top - gbPoll.Bottom > pnlQuestionInfo.Height Then Me.Height -= pnlQuestionInfo.Height
                m_bQListDisplayed = False
            End If
        End Set
    End Property

#End Region

    Public Sub populateQuestionListCombo()
        ' The flag stays set while items are replaced, so selection events raised during the
        ' rebuild are ignored.
        bPopulatingQuestionListCombo = True
        Dim iIndex As Integer = 0

        If Not m_oTest Is Nothing Then
            m_ofrmMain.cmbQuestionList.Items.Clear()
            m_ofrmMain.cmbQuestionList.ClearSeparators()
            Dim oQuestionText As String

            For iIndex = 0 To m_oTest.QuestionCount - 1
                oQuestionText = m_oTest.Question(iIndex).Text
                If oQuestionText = "" Then oQuestionText = m_oTest.Question(iIndex).EmptyQuestionText
                ' Items are numbered from 1, as in "1) text". A question with empty text shows its
                ' EmptyQuestionText instead.
                m_ofrmMain.cmbQuestionList.Items.Add(ReplaceSpecialChars(iIndex + 1 & ") " & oQuestionText))
            Next
            'the Blank entry follows the polling questions
            m_ofrmMain.cmbQuestionList.Items.Add(My.Resources.Localization.Blank)
            m_ofrmMain.cmbQuestionList.SetSeparator(-1)
            ' QuestionInfo.Index is 1-based, and the combo is 0-based.
            m_ofrmMain.cmbQuestionList.SelectedIndex = TTQuestionInfo.QuestionInfo.Index - 1
        End If
        bPopulatingQuestionListCombo = False
    End Sub

    Public Sub setCurrentQuestion(ByVal q As String)
        q = ControlModule.ReplaceSpecialChars(q)

    End Sub

    Public Sub setQLlistComboIndex(ByVal index As Integer)
        If cmbQuestionList.SelectedIndex <> index Then
            cmbQuestionList.SelectedIndex = index
        End If
    End Sub

    Public Sub setQuestionNumber(ByVal index As Integer, Optional ByVal bUpdatePresWindow As Boolean = True)
        setCurrentQuestion(TTQuestionInfo.QuestionInfo.NextQuestion(index))
        If bUpdatePresWindow Then
            ' Clearing the question makes updatePresentation fall back to the list question at the
            ' current index, unless the blank question replaces it first.
            m_oPresentationQuestion = Nothing
            ' An index past the last list question selects the blank entry, so a blank question is
            ' built.
            If index > TTQuestionInfo.QuestionInfo.Count Then
                SetBlankQuestion()
            End If
            If (frmPresentation.IsVisible) Then updatePresentation(m_oPresentationQuestion, False)
            bShowLastPolled = False
        Else
            ' When the presentation window is not updated now, it shows the last polled question
            ' once it is made visible.
            bShowLastPolled = True
        End If
    End Sub

    Public Sub SetBlankQuestion()

        'Properly manage the blank question answers on the presentation form.

        m_oPresentationQuestion = New MultiChoiceQuestion(New TTSession(TTSessionType.Unassigned))
        Dim oMultiChoice As MultiChoiceQuestion = DirectCast(m_oPresentationQuestion, MultiChoiceQuestion)

        If g_oSettings.QuickPollMultipleResponses Then
            oMultiChoice.ResponseLimit = g_oSettings.DefaultResponseLimit
        Else
            ' Without the multiple responses setting, only one answer is accepted.
            oMultiChoice.ResponseLimit = 1
        End If
        oMultiChoice.AllowDuplicates = g_oSettings.DefaultAllowDuplicates
        oMultiChoice.AllOrNothingScoring = g_oSettings.AllOrNothingScoring

        oMultiChoice.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle

        ' The text is numbered as the next question. After 3 polled questions it carries 4.
        oMultiChoice.Text = DisplayString(My.Resources.Localization.DefQuestText, m_oSession.QuestionCount + 1)
        ' The HTML span repeats the quick poll font. With size 24 it reads "FONT-SIZE: 24px".
        oMultiChoice.HTML = "<SPAN style='FONT-FAMILY: " & g_oSettings.QuickPollFontFamily & "; FONT-SIZE: " & g_oSettings.QuickPollFontSize & "px;'>" & oMultiChoice.Text & "</SPAN>"

        Dim oAnswer As TTAnswer = Nothing

        For iCounter As Integer = 0 To g_oSettings.DefaultAnswersCount - 1

            oAnswer = oMultiChoice.AddAnswer(DisplayString(My.Resources.Localization.DefAnswerText, oMultiChoice.GetBullet(iCounter)), eValueType.None, 0)
            oAnswer.HTML = "<SPAN style='FONT-FAMILY: " & g_oSettings.QuickPollFontFamily & "; FONT-SIZE: " & g_oSettings.QuickPollFontSize & "px;'>" & oAnswer.Text & "</SPAN>"

        Next

        ' Once the session has questions, the blank question uses the session template fonts.
        ' Before that it uses the quick poll settings.
        If m_oSession.QuestionCount > 0 Then
            m_oPresentationQuestion.Parent.Template.QuestionFont = m_oSession.Template.QuestionFont
            m_oPresentationQuestion.Parent.Template.QuestionFontSize = m_oSession.Template.QuestionFontSize
            m_oPresentationQuestion.Parent.Template.AnswerFont = m_oSession.Template.AnswerFont
            m_oPresentationQuestion.Parent.Template.AnswerFontSize = m_oSession.Template.AnswerFontSize
        Else
            m_oPresentationQuestion.Parent.Template.QuestionFont = g_oSettings.QuickPollFontFamily
            m_oPresentationQuestion.Parent.Template.QuestionFontSize = g_oSettings.QuickPollFontSize
            m_oPresentationQuestion.Parent.Template.AnswerFont = g_oSettings.QuickPollFontFamily
            m_oPresentationQuestion.Parent.Template.AnswerFontSize = g_oSettings.QuickPollFontSize
        End If

    End Sub

    Public Sub TogglePresWindowVisibility()
        If (frmPresentation.IsVisible) Then
            frmPresentation.MakeHidden()
        Else
            If Not ResponseDevices.IsPolling Or Not (Not ResponseDevices.IsPolling OrElse g_oSettings.ShowPresentationWindow) Then updatePresentation(m_oPresentationQuestion, False)
            frmPresentation.MakeVisible(bShowLastPolled)
        End If
    End Sub

    Private Sub btnPresentation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TogglePresWindowVisibility()

    End Sub

    Private Sub updatePresentation(Optional ByVal oQuestion As TTQuestion = Nothing, Optional ByVal bShowCAIndicator As Boolean = False)
        ' if new question type not yet completed, use last question
        If oQuestion Is Nothing AndAlso Not m_oTest Is Nothing AndAlso m_oTest.QuestionCount > TTQuestionInfo.QuestionInfo.Index - 1 Then
            oQuestion = m_oTest.Question(TTQuestionInfo.QuestionInfo.Index - 1)
        End If

        If Not oQuestion Is Nothing Then
            frmPresentation.DisplayQuestion(oQuestion, bShowCAIndicator)
        End If

    End Sub

#Region " Designer Declarations "
    ' NOTE: The following declarations were added for use by the Windows Forms Designer,
    '       so they may be modified with the designer.
    '       DO NOT MODIFY THEM WITH THE CODE EDITOR

#End Region

End Class
