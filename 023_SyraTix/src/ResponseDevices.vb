' Connects the application's polling workflow to a response source. It builds quick-poll questions
' or copies questions from the loaded test into the session, then opens polling with a mode and
' answer list derived from the question type. On close it scores and saves the question, or
' discards it when no responses came in. Incoming device events (responses, cleared responses,
' feedback, user data, connection requests) pass through device validation and then go either to
' an attached polling object or into the session question and response grid. Presenter card key
' presses drive the main form and slide navigation, and PresenterWare requests are answered with
' small XML documents sent as ASCII bytes. Initialize must run before most members, and
' module-level flags set by the Poll methods are read later by StartPolling and EndPolling.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Lorvonia.TTSessionLibrary
Imports System.Collections.Generic
Imports Turning.Repository
Imports Lorvonia.TTResponseSources

Module ResponseDevices

    ''' <summary>
    ''' Response source assigned by Initialize. Its events are handled by the Handles methods below,
    ''' and many members here use it without a Nothing check, so Initialize has to run first.
    ''' </summary>
    Friend WithEvents m_oResponseSource As Lorvonia.TTResponseSources.TTResponseSource
    ''' <summary>
    ''' Taken from the response source in Initialize so that its DevicesChanged event refreshes the
    ''' login info display.
    ''' </summary>
    Friend WithEvents m_oChannelManager As Lorvonia.TTResponseSources.TTChannelManager
    ''' <summary>
    ''' PresenterWare link taken from the response source in Initialize. Each of its request events
    ''' is answered by one handler in the PresenterWare region, which builds an XML reply and passes
    ''' it to Send.
    ''' </summary>
    Friend WithEvents m_oPresenterware As Lorvonia.TTResponseSources.TTPresenterWare

    Private _bOverWriteUserData As Boolean

    Private Delegate Sub PollPWMultiChoiceQuestion(ByVal AnswerCount As Integer)
    Private Delegate Sub PollPWMultiChoiceQuestionCustom(ByVal QuestionTitle As String, ByVal Answers() As String)
    Private Delegate Sub PollPWEssayQuestion()
    Private Delegate Sub PollPWNumericResponseQuestion()
    Private Delegate Sub PollPWShortAnswerQuestion()
    Private Delegate Sub TogglePolling()
    Private Delegate Sub ToggleResponseGrid(ByVal bDoNotToggle As Boolean)
    Private Delegate Sub ToggleNonResponseGrid(ByVal bDoNotToggle As Boolean)
    Private Delegate Sub MakeAnonymous()
    Private Delegate Sub TogglePresWindowVisibility()
    Private Delegate Sub ToggleCountdownMain()
    Private Delegate Sub DisplayQuestion(ByVal oQuestion As TTQuestion)
    Private Delegate Sub ShowChartWindow(ByVal keepChartOpen As Boolean)
    Private Delegate Sub HideChartWindow(ByVal forceHide As Boolean)
    Private Delegate Sub SetQLlistComboIndex(ByVal index As Integer)
    Private Delegate Sub ToggleCountdown()
    Private Delegate Sub ChangeWindowMode()
    Private Delegate Function DetectCanFocus() As Boolean

    ''' <summary>
    ''' Win32 calls used by the presenter card handler to find the process that owns the foreground
    ''' window.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32.dll" () As IntPtr
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hwnd As IntPtr, ByRef lpdwProcessID As Integer) As Integer
    Private Declare Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (ByVal hwnd As Long) As Integer

    Private bCountdownTimerLastState As Boolean = True
    Private bPresenterCardShowHide As Boolean = True
    ''' <summary>
    ''' Time of the last accepted presenter card press. Nothing gives DateTime.MinValue, so the very
    ''' first press always passes the 500 ms check.
    ''' </summary>
    Private oPresenterCardLastKeyPress As DateTime = Nothing
    ''' <summary>
    ''' Question that was just closed with at least one response. EndPolling keeps it here while it
    ''' is made anonymous, scored and added to the participant list.
    ''' </summary>
    Private oLastQuestion As TTSessionLibrary.TTQuestion
    ''' <summary>
    ''' When set, responses, feedback and user data are forwarded to this object instead of being
    ''' stored in the session question. The private StartPolling sets it back to Nothing, so a poll
    ''' of a session question routes device events into the session.
    ''' </summary>
    Private WithEvents oPollingObject As TTUserControls.TTPollingObject
    ''' <summary>
    ''' Passes the synchronization target on to the response source. Does nothing until Initialize
    ''' has assigned the source.
    ''' </summary>
    Public Sub ChangeSyncObject(ByVal oSync As ISynchronizeInvoke)
        If Not m_oResponseSource Is Nothing Then
            m_oResponseSource.ChangeSyncSource(oSync)
        End If
    End Sub
    ''' <summary>
    ''' Assigns the participant list used by the response source. Ignored before Initialize.
    ''' </summary>
    Public Sub SetParticipantList(ByVal oList As Lorvonia.TTSessionLibrary.TTParticipantList)
        If Not m_oResponseSource Is Nothing Then
            m_oResponseSource.ParticipantList = oList
        End If
    End Sub
    ''' <summary>
    ''' Sets the poll-test flag on the response source. While it is set, StateRequest reports
    ''' polling as closed.
    ''' </summary>
    Public Sub SetPollTest(ByVal bIsPollTest As Boolean)
        If Not m_oResponseSource Is Nothing Then
            m_oResponseSource.PollTest = bIsPollTest
        End If
    End Sub
    ''' <summary>
    ''' False before Initialize, otherwise the response source's PollTest flag.
    ''' </summary>
    Public ReadOnly Property PollTest() As Boolean
        Get
            Return Not m_oResponseSource Is Nothing AndAlso m_oResponseSource.PollTest
        End Get
    End Property
    ''' <summary>
    ''' True when the response source is simulating or has a real response source. It reads
    ''' m_oResponseSource directly, so it needs Initialize first.
    ''' </summary>
    Public ReadOnly Property PollingAvailable() As Boolean
        Get
            Return m_oResponseSource.UseSimulated OrElse m_oResponseSource.HasResponseSource
        End Get
    End Property
    ''' <summary>
    ''' Starts a multiple-choice poll for an external polling object. The title comes from the
    ''' object, no answer texts are sent, the response limit is 1 and duplicates are off. The bullet
    ''' style is numeric or alpha depending on the DefaultNumericBulletFormat setting. No session
    ''' question is created; responses reach the polling object only if SetPollingObject attached
    ''' it.
    ''' </summary>
    Public Sub StartPolling(ByVal oPollObject As TTUserControls.TTPollingObject)
        Dim vChoices(0) As String

        If ControlModule.g_oSettings.DefaultNumericBulletFormat Then
            m_oResponseSource.StartPolling(TTResponseSources.TTResponseSource.TPPollingMode.MultipleChoice, oPollObject.Title, Nothing, eBulletStyle.Numeric, 1, False, "", eQuestionType.None)
        Else
            m_oResponseSource.StartPolling(TTResponseSources.TTResponseSource.TPPollingMode.MultipleChoice, oPollObject.Title, Nothing, eBulletStyle.Alpha, 1, False, "", eQuestionType.None)
        End If

    End Sub
    ''' <summary>
    ''' Sends results through the ControlModule response source, with a divisor chosen by the
    ''' AWResponseDivisor chart setting. Participants and Responses pick those counts, and any other
    ''' value picks the responder count. For example, with 20 participants, 15 of whom answered with
    ''' 30 responses in total, the divisor is 20, 30 or 15 respectively.
    ''' </summary>
    Public Sub ShowResults(ByVal oResults As TTResults)
        Select Case CType(ControlModule.g_oSettings, TTChart.ITTChartSettings).AWResponseDivisor
            Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                ControlModule.g_oResponseSource.ShowResults(oResults, oResults.Participants)
            Case TTChart.ITTChartSettings.TTResponseDivisor.Responses
                ControlModule.g_oResponseSource.ShowResults(oResults, oResults.Responses)
            Case Else
                ControlModule.g_oResponseSource.ShowResults(oResults, oResults.Responders)
        End Select
    End Sub

    ''' <summary>
    ''' Sends a message to all session devices through the response source.
    ''' </summary>
    Public Sub SendSessionMessage(ByVal Message As String)
        m_oResponseSource.SendSessionMessage(Message)
    End Sub
    ''' <summary>
    ''' Sends a message to the one device named by Destination.
    ''' </summary>
    Public Sub SendDeviceMessage(ByVal Destination As String, ByVal Message As String)
        m_oResponseSource.SendDeviceMessage(Destination, Message)
    End Sub
    ''' <summary>
    ''' Shows the response source's form with the repository FIPS flag. The login info is refreshed
    ''' afterwards so that session or channel changes made in that form appear.
    ''' </summary>
    Public Sub ShowResponseWare()
        m_oResponseSource.ShowResponseWareForm(Turning.Repository.Repository.FIPSEnabled)
        SoldaLin.LoginInfo.UpdateLoginInfo()
    End Sub
    ''' <summary>
    ''' Every quick-poll entry point follows one pattern. It checks IsSessionReady, flags the
    ''' question as a default one, and adds a question of the wanted type to the session. It copies
    ''' the anonymous menu state and settings onto the question and gives it numbered default text.
    ''' Finally it applies the quick-poll font and calls the private StartPolling. The number in the
    ''' default text comes from QuestionCount read after AddQuestion, so it includes the question
    ''' just added.
    ''' </summary>
    Public Sub PollEssayQuestion()
        If Not IsSessionReady() Then
            Exit Sub
        End If
        ' Marks this as a quick poll, so EndPolling and CanRepoll leave the test questions' Asked
        ' flags alone.
        bUseDefaultQuestion = True
        ControlModule.m_oSession.AddQuestion(eQuestionType.Essay)
        ControlModule.m_oSession.CurrentQuestion.Anonymous = m_ofrmMain.mnuAnonymousQuestion.Checked
        ControlModule.m_oSession.CurrentQuestion.FirstResponseOnly = ControlModule.g_oSettings.AcceptFirstResponseOnly
        ControlModule.m_oSession.CurrentQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, ControlModule.m_oSession.QuestionCount)
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub
    ''' <summary>
    ''' Same pattern as the essay poll, but it turns on the correct-answer indicator. It does not
    ''' copy the first-response-only setting here; StartPolling applies that setting anyway, because
    ''' this is not a question-list poll.
    ''' </summary>
    Public Sub PollShortAnswerQuestion()
        If Not IsSessionReady() Then
            Exit Sub
        End If
        bUseDefaultQuestion = True
        ControlModule.m_oSession.AddQuestion(eQuestionType.ShortAnswer)
        ControlModule.m_oSession.CurrentQuestion.Anonymous = m_ofrmMain.mnuAnonymousQuestion.Checked
        ControlModule.m_oSession.CurrentQuestion.UseCorrectAnswerIndicator = True
        ControlModule.m_oSession.CurrentQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, ControlModule.m_oSession.QuestionCount)

        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub
    ''' <summary>
    ''' Numeric counterpart of the short-answer poll. StartPolling maps it to the NumericResponse
    ''' polling mode and hides the chart.
    ''' </summary>
    Public Sub PollNumericResponseQuestion()
        If Not IsSessionReady() Then
            Exit Sub
        End If
        bUseDefaultQuestion = True
        ControlModule.m_oSession.AddQuestion(eQuestionType.NumericResponse)
        ControlModule.m_oSession.CurrentQuestion.Anonymous = m_ofrmMain.mnuAnonymousQuestion.Checked
        ControlModule.m_oSession.CurrentQuestion.UseCorrectAnswerIndicator = True
        ControlModule.m_oSession.CurrentQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, ControlModule.m_oSession.QuestionCount)
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub
    'QuickPoll HTML Font
    Private Sub ApplyQuickPollHTMLFont()
        'Sets the HTML fonts in Quickpoll and in the Results Window. There's a lot of code here because I wanted to make sure 
        'that the text can be left as is with no changes to HTML tags and the there wasn't unwanted HTML/Font tags appearing
        'in the results
        Dim oQuestion As MultiChoiceQuestion
        Dim oAnswer As TTAnswer

        ' There is nothing to style when the session has no current question.
        If IsNothing(ControlModule.m_oSession.CurrentQuestion) Then
            Exit Sub
        End If

        ' Wraps the plain text in a SPAN carrying the quick-poll font. For family sans-serif, size
        ' 24 and text Question 1, HTML becomes <SPAN style='FONT-FAMILY: sans-serif; FONT-SIZE:
        ' 24px;'>Question 1</SPAN>. Text itself is not modified.
        ControlModule.m_oSession.CurrentQuestion.HTML = "<SPAN style='FONT-FAMILY: " & ControlModule.g_oSettings.QuickPollFontFamily & "; FONT-SIZE: " & ControlModule.g_oSettings.QuickPollFontSize & "px;'>" & ControlModule.m_oSession.CurrentQuestion.Text & "</SPAN>"
        ' Only multiple-choice, multiple-response and true/false questions have answers to style
        ' here, and the cast to MultiChoiceQuestion depends on those three types being that class.
        If ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.MultipleChoice OrElse ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.MultipleResponse OrElse ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.TrueFalse Then
            oQuestion = CType(ControlModule.m_oSession.CurrentQuestion, MultiChoiceQuestion)

            For Each oAnswer In oQuestion.Answers
                oAnswer.HTML = "<SPAN style='FONT-FAMILY: " & ControlModule.g_oSettings.QuickPollFontFamily & "; FONT-SIZE: " & ControlModule.g_oSettings.QuickPollFontSize & "px;'>" & oAnswer.Text & "</SPAN>"
            Next

        End If

        ' The session template fonts change only when no test is loaded. With a test loaded, the
        ' template is left as it is.
        If IsNothing(ControlModule.m_oTest) Then
            ControlModule.m_oSession.Template.QuestionFont = ControlModule.g_oSettings.QuickPollFontFamily
            ControlModule.m_oSession.Template.QuestionFontSize = ControlModule.g_oSettings.QuickPollFontSize
            ControlModule.m_oSession.Template.AnswerFont = ControlModule.g_oSettings.QuickPollFontFamily
            ControlModule.m_oSession.Template.AnswerFontSize = ControlModule.g_oSettings.QuickPollFontSize
        End If

    End Sub
    ''' <summary>
    ''' True for questions built by the quick-poll methods, False for questions copied from the test
    ''' by PollQuestion. EndPolling and CanRepoll read it to decide whether a test question's Asked
    ''' flag is involved.
    ''' </summary>
    Private bUseDefaultQuestion As Boolean
    ''' <summary>
    ''' Builds a ten-answer multiple-choice question marked GroupAssignment. Each answer is the
    ''' localized group word plus the bullet for an index from 0 to 9. Setting m_bOnTheFlyTeamSlide
    ''' makes EndPolling trim the answers above the highest one chosen. This method raises
    ''' bUseDefaultQuestion before IsSessionReady, and it does not copy the anonymous menu state.
    ''' </summary>
    Public Sub PollGroupAssignmentQuestion()
        Dim oQuestion As MultiChoiceQuestion
        Dim iIndex As Integer

        bUseDefaultQuestion = True
        If Not IsSessionReady() Then
            Exit Sub
        End If
        m_bOnTheFlyTeamSlide = True

        oQuestion = CType(ControlModule.m_oSession.AddQuestion(eQuestionType.MultipleChoice), MultiChoiceQuestion)
        oQuestion.FirstResponseOnly = ControlModule.g_oSettings.AcceptFirstResponseOnly
        oQuestion.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle
        ControlModule.m_oSession.CurrentQuestion.GroupAssignment = True
        ControlModule.m_oSession.CurrentQuestion.Text = My.Resources.Localization.PleaseSelectGroup

        For iIndex = 0 To 9
            oQuestion.AddAnswer(My.Resources.Localization.Group & " " & oQuestion.GetBullet(iIndex))
        Next
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub
    ''' <summary>
    ''' Same as the group question, but it also sets Team and uses the team label.
    ''' First-response-only is not copied here; StartPolling applies it from settings.
    ''' </summary>
    Public Sub PollTeamAssignmentQuestion()
        Dim oQuestion As MultiChoiceQuestion
        Dim iIndex As Integer

        bUseDefaultQuestion = True
        If Not IsSessionReady() Then
            Exit Sub
        End If
        m_bOnTheFlyTeamSlide = True

        oQuestion = CType(ControlModule.m_oSession.AddQuestion(eQuestionType.MultipleChoice), MultiChoiceQuestion)
        oQuestion.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle
        ControlModule.m_oSession.CurrentQuestion.GroupAssignment = True
        ControlModule.m_oSession.CurrentQuestion.Team = True
        ControlModule.m_oSession.CurrentQuestion.Text = My.Resources.Localization.PleaseSelectTeam

        For iIndex = 0 To 9
            oQuestion.AddAnswer(My.Resources.Localization.Team & " " & oQuestion.GetBullet(iIndex))
        Next
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub
    ''' <summary>
    ''' Multiple-choice quick poll with AnswerCount default answers, each formatted with its bullet.
    ''' AnswerCount 4 gives answers for bullets 0 to 3. AnswerCount 0 gives no answers, because the
    ''' loop body never runs.
    ''' </summary>
    Public Sub PollMultiChoiceQuestion(ByVal AnswerCount As Integer)
        Dim oQuestion As MultiChoiceQuestion
        Dim iIndex As Integer

        bUseDefaultQuestion = True
        If Not IsSessionReady() Then
            Exit Sub
        End If

        oQuestion = CType(ControlModule.m_oSession.AddQuestion(eQuestionType.MultipleChoice), MultiChoiceQuestion)
        oQuestion.Anonymous = m_ofrmMain.mnuAnonymousQuestion.Checked
        oQuestion.ResponseLimit = 1
        oQuestion.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle
        oQuestion.FirstResponseOnly = ControlModule.g_oSettings.AcceptFirstResponseOnly
        ControlModule.m_oSession.CurrentQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, ControlModule.m_oSession.QuestionCount)

        For iIndex = 0 To AnswerCount - 1
            oQuestion.AddAnswer(DisplayString(My.Resources.Localization.DefAnswerText, oQuestion.GetBullet(iIndex)))
        Next
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub

    ''' <summary>
    ''' Variant that takes an explicit title and answer texts. A Nothing array returns before the
    ''' session is touched, while an empty array yields a question with no answers. No bullet style
    ''' is set here, but StartPolling sets it from settings.
    ''' </summary>
    Public Sub PollMultiChoiceQuestion(ByVal QuestionTitle As String, ByVal Answers() As String)
        'Overloaded... could be done better but this works
        Dim oQuestion As MultiChoiceQuestion
        Dim iIndex As Integer

        If Answers Is Nothing Then
            Exit Sub
        End If
        bUseDefaultQuestion = True
        If Not IsSessionReady() Then
            Exit Sub
        End If

        oQuestion = CType(ControlModule.m_oSession.AddQuestion(eQuestionType.MultipleChoice), MultiChoiceQuestion)
        oQuestion.Anonymous = m_ofrmMain.mnuAnonymousQuestion.Checked
        oQuestion.ResponseLimit = 1
        oQuestion.FirstResponseOnly = ControlModule.g_oSettings.AcceptFirstResponseOnly
        ControlModule.m_oSession.CurrentQuestion.Text = QuestionTitle

        For iIndex = 0 To Answers.Length - 1
            oQuestion.AddAnswer(Answers(iIndex))
        Next
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub

    ''' <summary>
    ''' Multiple-choice question that lets each device pick up to ResponseLimit answers, with
    ''' AllowDuplicates controlling repeated picks. The type stays MultipleChoice, so StartPolling
    ''' uses the multiple-choice polling mode and passes the limit through to the response source.
    ''' </summary>
    Public Sub PollMultipleReponseQuestion(ByVal AnswerCount As Integer, ByVal ResponseLimit As Integer, ByVal AllowDuplicates As Boolean)
        Dim oQuestion As MultiChoiceQuestion
        Dim iIndex As Integer

        bUseDefaultQuestion = True
        If Not IsSessionReady() Then
            Exit Sub
        End If

        oQuestion = CType(ControlModule.m_oSession.AddQuestion(eQuestionType.MultipleChoice), MultiChoiceQuestion)
        oQuestion.Anonymous = m_ofrmMain.mnuAnonymousQuestion.Checked
        oQuestion.AllowDuplicates = AllowDuplicates
        oQuestion.ResponseLimit = ResponseLimit
        oQuestion.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle
        oQuestion.FirstResponseOnly = ControlModule.g_oSettings.AcceptFirstResponseOnly
        ControlModule.m_oSession.CurrentQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, ControlModule.m_oSession.QuestionCount)

        For iIndex = 0 To AnswerCount - 1
            oQuestion.AddAnswer(DisplayString(My.Resources.Localization.DefAnswerText, oQuestion.GetBullet(iIndex)))
        Next
        ApplyQuickPollHTMLFont()
        StartPolling()
    End Sub
    Private bRePoll As Boolean = False
    ''' <summary>
    ''' True while a test question is being polled. StartPolling reads it to skip the default
    ''' settings and clears it at its end. EndPolling reads it to move the question list forward.
    ''' </summary>
    Private bPollingFromQuestionList As Boolean = False
    ''' <summary>
    ''' Polls the test question at the 1-based QuestionInfo.Index. The index is stored as
    ''' CurrentPolledQuestion, and the question at Index - 1 is copied into the session. The
    ''' anonymous menu can only switch anonymity on for the copy, never off. When the copied
    ''' question has a countdown time above zero and its countdown enabled, the timer button is
    ''' selected and the countdown is started.
    ''' </summary>
    Public Sub PollQuestion()
        bUseDefaultQuestion = False
        If Not IsSessionReady() Then
            Exit Sub
        End If

        TTQuestionInfo.QuestionInfo.CurrentPolledQuestion = TTQuestionInfo.QuestionInfo.Index
        ControlModule.m_oSession.CopyQuestion(ControlModule.m_oTest.Question(TTQuestionInfo.QuestionInfo.Index - 1))
        ControlModule.m_oSession.MakeDirty()
        If m_ofrmMain.mnuAnonymousQuestion.Checked Then
            ControlModule.m_oSession.CurrentQuestion.Anonymous = True
        End If
        If ControlModule.m_oSession.CurrentQuestion.CountdownTime > 0 AndAlso ControlModule.m_oSession.CurrentQuestion.CountdownTimer Then
            m_ofrmMain.btnTimer.Selected = True
            m_ofrmMain.ToggleCountdown(True)
        End If

        ' Set before StartPolling, so the copied question keeps its own settings instead of
        ' receiving the defaults.
        bPollingFromQuestionList = True
        ' A read-only test makes the polled question read-only, which makes MarkCorrectAnswer do
        ' nothing. For quick polls, StartPolling clears this flag.
        If ControlModule.m_oTest.IsReadOnly Then
            _isCurrentQuestionReadOnly = True
        End If

        StartPolling()
        ' StartPolling clears the flag when it finishes, so it is raised again here, and
        ' EndPolling can then advance the question list.
        bPollingFromQuestionList = True
    End Sub
    ''' <summary>
    ''' Attaches the polling object that receives forwarded device events. Its StartPolling and
    ''' EndPolling events are handled in the region near the end of the module.
    ''' </summary>
    Public Sub SetPollingObject(ByVal oPollObject As TTUserControls.TTPollingObject)
        oPollingObject = oPollObject
    End Sub
    ''' <summary>
    ''' Device IDs that already sent a "?" during the current poll. Cleared when polling starts and
    ''' by ClearFeedback.
    ''' </summary>
    Private oGaveFeedbackList As New SortedList(Of String, Integer)
    ''' <summary>
    ''' Index of the answer that the next mark-correct press makes correct. Reset to 0 when polling
    ''' starts and after each full cycle.
    ''' </summary>
    Private iCorrectButtonPressCount As Integer = 0
    ''' <summary>
    ''' Closes polling. It restores the start button, stops the response source, hides the anonymous
    ''' overlay and closes the countdown form. For a question-list poll it advances the question
    ''' list; if the last test question was polled, it selects the combo's last item instead, with
    ''' bPopulatingQuestionListCombo set around the change. The current question is kept and saved
    ''' when it received responses, and removed when it received none.
    ''' </summary>
    Public Sub EndPolling()
        Dim iQuestionCount As Integer
        Dim iIndex As Integer
        Dim oAnswer As Lorvonia.TTSessionLibrary.TTAnswer

        m_ofrmMain.DisplayStartPollingButton()
        m_oResponseSource.EndPolling()
        OverlayForm.HideOverlay()
        If Not ControlModule.m_ofrmCountdown Is Nothing Then
            If Not ControlModule.m_ofrmCountdown.IsDisposed Then
                ControlModule.m_ofrmCountdown.Close()
            End If
            ControlModule.m_ofrmCountdown = Nothing
        End If
        m_ofrmMain.btnTimer.Selected = False
        ControlModule.m_bShowPresentation = False
        If bPollingFromQuestionList = True Then
            ' Index is 1-based, so being equal to QuestionCount means the last test question was
            ' just polled.
            If TTQuestionInfo.QuestionInfo.Index = ControlModule.m_oTest.QuestionCount Then
                m_ofrmMain.bPopulatingQuestionListCombo = True
                m_ofrmMain.cmbQuestionList.SelectedIndex = m_ofrmMain.cmbQuestionList.Items.Count - 1
                m_ofrmMain.bPopulatingQuestionListCombo = False
            Else
                TTQuestionInfo.QuestionInfo.NextQuestion()
                TTQuestionInfo.QuestionInfo.RefreshQuestions()
            End If
        End If
        bPollingFromQuestionList = False
        ' Read before the current question may be removed further down, so the closing event shows
        ' the number of the question that was just polled.
        iQuestionCount = ControlModule.m_oSession.QuestionCount
        If Not ControlModule.m_oSession.CurrentQuestion Is Nothing Then
            If ControlModule.m_oSession.CurrentQuestion.ResponseCount > 0 Then
                ControlModule.m_oSession.CurrentQuestion.EndTime = Now
                ' For group and team questions this trims unused trailing answers. With 10 answers
                ' and HighestResponse 3, the loop removes indices 9 down to 4 and leaves 0 through
                ' 3. It walks downward so that each removal leaves the lower indices unchanged.
                If m_bOnTheFlyTeamSlide Then
                    With CType(ControlModule.m_oSession.CurrentQuestion, MultiChoiceQuestion)
                        For iIndex = ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1 To .HighestResponse + 1 Step -1
                            ControlModule.m_oSession.CurrentQuestion.RemoveAnswer(iIndex)
                        Next
                    End With
                End If
                m_bOnTheFlyTeamSlide = False
                ' Only a test question marks its source question as asked. CurrentPolledQuestion
                ' is 1-based like Index, hence the minus one.
                If bUseDefaultQuestion = False AndAlso Not ControlModule.m_oTest Is Nothing Then
                    If Not (ControlModule.m_oTest.Question(TTQuestionInfo.QuestionInfo.CurrentPolledQuestion - 1)) Is Nothing Then
                        ControlModule.m_oTest.Question(TTQuestionInfo.QuestionInfo.CurrentPolledQuestion - 1).Asked = True
                    End If
                End If

                ' Anonymity is applied here when the anonymous menu is checked. Scoring runs
                ' before the question is added to the participant list, which happens only when
                ' IncludeinParticipantList is set.
                oLastQuestion = ControlModule.m_oSession.CurrentQuestion
                If m_ofrmMain.mnuAnonymousQuestion.Checked AndAlso Not oLastQuestion Is Nothing Then
                    oLastQuestion.MakeAnonymous()
                End If

                oLastQuestion.Score()
                If oLastQuestion.IncludeinParticipantList Then
                    oLastQuestion.AddToParticipantList()
                End If

                ControlModule.m_oSession.MakeDirty()
                ' After every poll that received responses, the whole session is saved to
                ' TTSession.xml in the session's working directory. HasFreshData then reports
                ' True.
                ControlModule.m_oSession.SaveFile(ControlModule.m_oSession.WorkingDirectory & "TTSession.xml")
                bHasFreshData = True
            Else
                ' No responses: the question is removed from the session. For a test question its
                ' Asked flag is cleared, so CanRepoll returns False.
                m_bOnTheFlyTeamSlide = False
                If bUseDefaultQuestion = False AndAlso Not ControlModule.m_oTest Is Nothing Then
                    ControlModule.m_oTest.Question(TTQuestionInfo.QuestionInfo.CurrentPolledQuestion - 1).Asked = False
                End If
                ControlModule.m_oSession.CurrentQuestion.Remove()
                bHasFreshData = False
            End If

        End If
        bRePoll = False
        ' Lets pending window messages run before the main form refreshes its polling status.
        Application.DoEvents()
        m_ofrmMain.UpdatePollingStatus()
        ControlModule.m_oSession.AddEvent(DisplayString(My.Resources.Localization.QuestionPollingClosedEvent, iQuestionCount), Now)
    End Sub

    ''' <summary>
    ''' Set True by EndPolling when the closed question had responses, and False when the question
    ''' was discarded. No other code in this module changes it.
    ''' </summary>
    Private bHasFreshData As Boolean = False

    ''' <summary>
    ''' Get whether or not the current question in PW has Fresh incoming responses
    ''' </summary>
    Public ReadOnly Property HasFreshData() As Boolean
        Get
            Return bHasFreshData
        End Get
    End Property

    ''' <summary>
    ''' Must run before the other members. It stores the response source, starts its device layer
    ''' and pushes settings into it. ResetSession(True) then clears the valid-device cache without
    ''' resetting the remote session. Finally it takes the channel manager and PresenterWare objects
    ''' so their events are wired. PresenterWare is told which app is polling, and it accepts data
    ''' only when the EnableiPadPresenter setting is on.
    ''' </summary>
    Public Sub Initialize(ByVal oRS As TTResponseSources.TTResponseSource)

        m_oResponseSource = oRS
        m_oResponseSource.RIDeviceStart()

        ReadSettings()
        ResetSession(True)
        m_oChannelManager = m_oResponseSource.ChannelManager
        m_oPresenterware = m_oResponseSource.PresenterWare
        m_oPresenterware.PollingApp = TTResponseSources.TTPresenterWare.ePollingApp.SyraTix
        m_oPresenterware.AcceptData = ControlModule.g_oSettings.EnableiPadPresenter
    End Sub
    ''' <summary>
    ''' Clearing the response source and channel manager references detaches their event handlers.
    ''' PresenterWare is then shut down through its own reference, which stays set.
    ''' </summary>
    Public Sub Terminate()
        m_oResponseSource = Nothing
        m_oChannelManager = Nothing
        m_oPresenterware.Shutdown()
    End Sub

    ''' <summary>
    ''' IDs of devices from sources other than "ResponseWare" that were accepted during this
    ''' session, after LTrimZeros. Its count is compared with the license capacity, and an ID that
    ''' is already here passes validation at once.
    ''' </summary>
    Dim oValidDevices As New Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' Clears the accepted devices. When IsConnecting is False it also calls RWWReset on the
    ''' response source; Initialize passes True to skip that reset.
    ''' </summary>
    Public Sub ResetSession(Optional IsConnecting As Boolean = False)
        oValidDevices.Clear()
        If Not IsConnecting Then
            m_oResponseSource.RWWReset()
        End If
    End Sub
    ''' <summary>
    ''' Nothing before Initialize, otherwise the response source's current channel manager.
    ''' </summary>
    Public ReadOnly Property ChannelManager() As Lorvonia.TTResponseSources.TTChannelManager
        Get
            If m_oResponseSource Is Nothing Then
                Return Nothing
            End If
            Return m_oResponseSource.ChannelManager
        End Get
    End Property
    ''' <summary>
    ''' Builds the connection text. In simulated mode it returns the localized Simulated text;
    ''' otherwise it shows a session ID line followed by one channel or a list of channels. For
    ''' session ABC and one receiver on channel 41, the result is the session label, " = ABC", a new
    ''' line, then the channel label and " 41". With receivers on 41 and 52, the second line is the
    ''' channels label followed by " 41 52". With no session ID and no RF receivers, it returns the
    ''' IR-only text if IR receivers exist, or the no-source text otherwise.
    ''' </summary>
    Public ReadOnly Property LoginInfo() As String
        Get
            Dim sInfo As String
            Dim oReceiver As TPReceiverInfo

            If m_oResponseSource.UseSimulated Then
                Return My.Resources.Localization.Simulated
            Else
                sInfo = m_oResponseSource.SessionID
                If sInfo <> "" Then
                    sInfo = My.Resources.Localization.SessionID & " = " & sInfo
                End If

                If m_oResponseSource.ChannelManager.RFReceivers.Count = 1 Then
                    If sInfo <> "" Then
                        sInfo = sInfo & vbNewLine
                    End If
                    sInfo = sInfo & My.Resources.Localization.Channel & " " & m_oResponseSource.ChannelManager.RFReceivers.Item(0).Channel
                ElseIf m_oResponseSource.ChannelManager.RFReceivers.Count > 0 Then
                    If sInfo <> "" Then
                        sInfo = sInfo & vbNewLine
                    End If
                    sInfo = sInfo & My.Resources.Localization.Channels
                    For Each oReceiver In m_oResponseSource.ChannelManager.RFReceivers
                        sInfo = sInfo & " " & oReceiver.Channel
                    Next
                End If

                If sInfo = "" Then
                    If m_oResponseSource.ChannelManager.IRReceivers.Count > 0 Then
                        Return My.Resources.Localization.IROnly
                    Else
                        Return My.Resources.Localization.NoResponseSource
                    End If
                End If
                Return sInfo
            End If
        End Get
    End Property
    ''' <summary>
    ''' Comma-separated list of RF channels. Receivers on 41 and 52 build "41, 52, ", and the final
    ''' Substring drops the last two characters to give "41, 52". The result is empty before
    ''' Initialize or with no RF receivers, so Substring never runs on an empty string.
    ''' </summary>
    Public ReadOnly Property Channels() As String
        Get
            Dim sReturn As String = ""
            Dim iIndex As Integer

            If Not m_oResponseSource Is Nothing AndAlso m_oResponseSource.ChannelManager.RFReceivers.Count > 0 Then
                For iIndex = 0 To m_oResponseSource.ChannelManager.RFReceivers.Count - 1
                    With m_oResponseSource.ChannelManager.RFReceivers.Item(iIndex)
                        sReturn = sReturn & .Channel & ", "
                    End With
                Next

                sReturn = sReturn.Substring(0, sReturn.Length - 2)
            End If

            Return sReturn
        End Get
    End Property
    ''' <summary>
    ''' This wrapper and the ones that follow it return an empty string or False before Initialize
    ''' instead of dereferencing the missing source.
    ''' </summary>
    Public ReadOnly Property Session() As String
        Get
            If m_oResponseSource Is Nothing Then
                Return ""
            End If
            Return m_oResponseSource.SessionID
        End Get
    End Property
    Public ReadOnly Property Simulated() As Boolean
        Get
            If m_oResponseSource Is Nothing Then
                Return False
            End If
            Return m_oResponseSource.UseSimulated
        End Get
    End Property
    Public ReadOnly Property UsingIR() As Boolean
        Get
            If m_oResponseSource Is Nothing Then
                Return False
            End If
            Return m_oResponseSource.ChannelManager.IRReceivers.Count > 0
        End Get
    End Property
    Public ReadOnly Property IsPolling() As Boolean
        Get
            If m_oResponseSource Is Nothing Then
                Return False
            End If
            Return m_oResponseSource.IsPolling
        End Get
    End Property
    ''' <summary>
    ''' When True, IsValidDevice ignores the capacity limit.
    ''' </summary>
    Public ReadOnly Property UnlimitedLicense() As Boolean
        Get
            If m_oResponseSource Is Nothing Then
                Return False
            End If
            Return m_oResponseSource.Unlimited
        End Get
    End Property
    ''' <summary>
    ''' Reports the response source's LabEnabled flag.
    ''' </summary>
    Public ReadOnly Property PresenterLicense() As Boolean
        Get
            If m_oResponseSource Is Nothing Then
                Return False
            End If
            Return m_oResponseSource.LabEnabled
        End Get
    End Property

    ''' <summary>
    ''' No Nothing check. IsValidDevice compares this value with the number of accepted devices.
    ''' </summary>
    Public ReadOnly Property Capacity() As Integer
        Get
            Return m_oResponseSource.Capacity
        End Get
    End Property
    ''' <summary>
    ''' True only after a test question was polled and then marked Asked by EndPolling. It is False
    ''' after a quick poll, with no test loaded, or when the polled question was discarded. AndAlso
    ''' stops the evaluation before the test is indexed in those cases.
    ''' </summary>
    Public ReadOnly Property CanRepoll() As Boolean
        Get
            Return ((Not ControlModule.m_oTest Is Nothing) AndAlso (bUseDefaultQuestion = False AndAlso Not (ControlModule.m_oTest.Question(TTQuestionInfo.QuestionInfo.CurrentPolledQuestion - 1)) Is Nothing AndAlso ControlModule.m_oTest.Question(TTQuestionInfo.QuestionInfo.CurrentPolledQuestion - 1).Asked))
        End Get
    End Property

    ''' <summary>
    ''' Accepts or rejects the connecting device using only the participant-list rule in
    ''' IsValidRWDevice. The name, user info and license arguments are not used.
    ''' </summary>
    Private Sub m_oResponseSource_ConnectionRequest(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal IsLicensed As Boolean) Handles m_oResponseSource.ConnectionRequest
        If IsValidRWDevice(DeviceID) Then
            m_oResponseSource.RWWAccept(DeviceID)
        Else
            m_oResponseSource.RWWRejct(DeviceID)
        End If
    End Sub

    Private Sub m_oResponseSource_WarningMessage(ByVal Message As String) Handles m_oResponseSource.WarningMessage

    End Sub
    ''' <summary>
    ''' Every error is logged first. The four channel-in-use and channel-initializing codes are also
    ''' written to the session event log when a session exists. For any other code, a disconnect
    ''' dialog appears only when the message is exactly RWHOSTDISCONNECT; otherwise the error is
    ''' only logged.
    ''' </summary>
    Private Sub m_oResponseSource_ErrorMessage(ByVal ErrorCode As Lorvonia.TTResponseSources.TTResponseSourceCodes, ByVal Message As String) Handles m_oResponseSource.ErrorMessage
        TTLog.LogMessage("TTResponseSource_ErrorMessage", ErrorCode & vbNewLine & Message)
        Select Case ErrorCode
            Case TTResponseSources.TTResponseSourceCodes.TTRS_ERROR_NETWORK_CHANNEL_IN_USE
                If Not ControlModule.m_oSession Is Nothing Then
                    ControlModule.m_oSession.AddEvent(Message, Now)
                End If
            Case TTResponseSources.TTResponseSourceCodes.TTRS_ERROR_PRESENTER_CHANNEL_IN_USE
                If Not ControlModule.m_oSession Is Nothing Then
                    ControlModule.m_oSession.AddEvent(Message, Now)
                End If
            Case TTResponseSources.TTResponseSourceCodes.TTRS_ERROR_NETWORK_CHANNEL_INITIALIZING
                If Not ControlModule.m_oSession Is Nothing Then
                    ControlModule.m_oSession.AddEvent(Message, Now)
                End If
            Case TTResponseSources.TTResponseSourceCodes.TTRS_ERROR_PRESENTER_CHANNEL_INITIALIZING
                If Not ControlModule.m_oSession Is Nothing Then
                    ControlModule.m_oSession.AddEvent(Message, Now)
                End If
            Case Else
                Select Case Message
                    Case "RWHOSTDISCONNECT"
                        ControlModule.DisplayError(My.Resources.Localization.RWWDisconnectMsg, "", MessageBoxButtons.OK, "DraleZa")
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Allows each device one "?" per poll. The first call for a device records it and returns
    ''' True; later calls return False until the list is cleared.
    ''' </summary>
    Private Function AllowFeedback(ByVal DeviceID As String) As Boolean
        If oGaveFeedbackList.ContainsKey(DeviceID) Then
            Return False
        End If

        oGaveFeedbackList.Add(DeviceID, 0)
        Return True
    End Function
    ''' <summary>
    ''' Lets callers reset the one-question-mark-per-device record outside of StartPolling.
    ''' </summary>
    Public Sub ClearFeedback()
        If Not oGaveFeedbackList Is Nothing Then
            oGaveFeedbackList.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Ignored when messaging is off or the text is empty. The device ID gets the right-to-left
    ''' prefix first, so validation and storage both use the prefixed form. With a polling object
    ''' attached, the feedback goes straight to it. Otherwise the sender is validated:
    ''' "ResponseWare" devices by the participant list, other devices by IsValidDevice plus the
    ''' one-question-mark rule. The feedback is then stored in the session and shown in the
    ''' messaging form.
    ''' </summary>
    Public Sub m_oResponseSource_NewFeedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String) Handles m_oResponseSource.NewFeedback
        If ControlModule.g_oSettings.AllowMessaging = False Or Feedback = "" Then
            Exit Sub
        End If

        DeviceID = NewDeviceID(DeviceID)

        If Not oPollingObject Is Nothing Then
            oPollingObject.Feedback(Source, DeviceID, Feedback)
        Else
            If Source = "ResponseWare" Then
                If Not IsValidRWDevice(DeviceID) Then
                    Exit Sub
                End If
            Else
                If Not IsValidDevice(DeviceID) Then
                    Exit Sub
                End If
                If Feedback = "?" AndAlso Not AllowFeedback(DeviceID) Then
                    Exit Sub
                End If
            End If

            ' The messaging button switches to the exclamation image when the messaging form is
            ' hidden or not focused. StartPolling restores the plain image.
            If Not MessagingForm.MessagingForm.FormVisible() OrElse Not MessagingForm.MessagingForm.HasFocus() Then
                m_ofrmMain.btnMessaging.Image = My.Resources.Resources.showbar_messaging_exclamation
            End If
            ControlModule.m_oSession.AddFeedback(DeviceID, Feedback, Now)

            MessagingForm.MessagingForm.AddFeedback(DeviceID, "", Feedback)

        End If

    End Sub
    ''' <summary>
    ''' The arguments are ByRef, so the prefixed DeviceID also flows back to the code that raised
    ''' the event. Responses are dropped while the source is in polling mode None. With a polling
    ''' object attached, the response is forwarded to it. Otherwise the sender is validated like
    ''' feedback, and the response is added to the current question, counted on the main form,
    ''' toggled in the grid and flagged for a chart update.
    ''' </summary>
    Public Sub m_oResponseSource_NewResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As String) Handles m_oResponseSource.NewResponse
        Dim oResp As TTResponse
        Dim oParticipant As TTParticipant

        DeviceID = NewDeviceID(DeviceID)
        If m_oResponseSource.PollingMode = TTResponseSource.TPPollingMode.None Then
            Exit Sub
        End If

        If Not oPollingObject Is Nothing Then
            oPollingObject.Response(Source, DeviceID, Response)
        Else
            If Source = "ResponseWare" Then
                If Not IsValidRWDevice(DeviceID) Then
                    Exit Sub
                End If
            Else
                If Not IsValidDevice(DeviceID) Then
                    Exit Sub
                End If
            End If

            oResp = ControlModule.m_oSession.CurrentQuestion.AddResponse(DeviceID, Response, Now)

            m_ofrmMain.lblResponses.Text = CStr(ControlModule.m_oSession.CurrentQuestion.ResponseCount)

            If Not ControlModule.m_oGrid Is Nothing Then
                ' When AddResponse returns Nothing, the grid is toggled with only the participant
                ' key, the same call ClearResponse makes. Otherwise the grid gets the responder's
                ' participant key and the response.
                If oResp Is Nothing Then
                    oParticipant = ControlModule.m_oSession.Participants(DeviceID)
                    If Not oParticipant Is Nothing Then
                        ControlModule.m_oGrid.Toggle(oParticipant.Key)
                    End If
                Else
                    ControlModule.m_oGrid.Toggle(oResp.Responder.Participant.Key, oResp.Response)
                End If
            End If

            m_ofrmMain.UpdateChartFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Removes the device's response from the current question and toggles its grid cell. DeviceID
    ''' is looked up as received, with no NewDeviceID call.
    ''' </summary>
    Private Sub m_oResponseSource_ClearResponse(ByRef DeviceID As String) Handles m_oResponseSource.ClearResponse
        Dim oResp As TTResponse

        oResp = ControlModule.m_oSession.CurrentQuestion.Responses(DeviceID)
        If Not oResp Is Nothing Then
            oResp.Remove()
            If Not ControlModule.m_oGrid Is Nothing Then
                ControlModule.m_oGrid.Toggle(oResp.Responder.Participant.Key)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Debounces presenter card presses by only updating the timestamp when a press is accepted.
    ''' Presses at 0, 300 and 600 ms give True, False, True, because the press at 300 ms does not
    ''' move the reference time.
    ''' </summary>
    Private Function presenterCardCheckTime() As Boolean

        If Now.Subtract(oPresenterCardLastKeyPress).TotalMilliseconds > 500 Then
            oPresenterCardLastKeyPress = Now
            Return True
        End If
        Return False

    End Function


    ''' <summary>
    ''' Handles presenter card key presses. Values other than the seven command keys are ignored. A
    ''' press acts only when the main form exists, is not disposed and can take focus, and when
    ''' DeviceID equals the paired device ID from settings, an Object compared late-bound under
    ''' Option Strict Off. Presses within 500 ms of the last accepted one are dropped. When the
    ''' foreground window belongs to the process AcroRd32, the main form is not activated, so the
    ''' paging keys go to that window.
    ''' </summary>
    Private Sub m_oResponseSource_PresentationData(ByRef Source As String, ByRef DeviceID As String, ByRef PresentationData As String) Handles m_oResponseSource.NewPresentationData
        Dim oPresentationCardCmdList As ArrayList
        Dim pwVisible As Boolean = False
        Dim tpAcrobarReaderProcess As Process = Nothing
        Dim acrobatReaderActive As Boolean = False
        Dim presentationCardDeviceId As Object  'this may be an int or a string... keep it generic
        Dim presentationCardKeypressValue As String = PresentationData.ToLower()

        presentationCardDeviceId = ControlModule.g_oSettings.PresentationCardPairedDeviceId

        oPresentationCardCmdList = New ArrayList

        oPresentationCardCmdList.AddRange(New String() {"2", "4", "6", "7", "8", "9", ":"})

        If Not oPresentationCardCmdList.Contains(presentationCardKeypressValue) Then
            'we don't care about the key press
            Exit Sub
        End If

        'allow presenter car button presses if:
        '1) The main window is availble
        '2) the main window can focus
        '3) The press came from a paired device if sent from RF
        If ControlModule.m_ofrmMain IsNot Nothing AndAlso _
           Not ControlModule.m_ofrmMain.IsDisposed AndAlso _
           ControlModule.m_ofrmMain.CanFocus AndAlso _
           DeviceID = presentationCardDeviceId Then

            If Not presenterCardCheckTime() Then
                Exit Sub
            End If

            ' Any failure while looking up the foreground process is swallowed and leaves
            ' acrobatReaderActive False.
            Try


                Dim handle As IntPtr = GetForegroundWindow()
                Dim pid As Int32
                GetWindowThreadProcessId(handle, pid)
                tpAcrobarReaderProcess = Process.GetProcessById(pid)


                If Not tpAcrobarReaderProcess Is Nothing Then
                    If tpAcrobarReaderProcess.ProcessName = "AcroRd32" Then
                        acrobatReaderActive = True
                    End If
                End If

            Catch ex As Exception

            End Try


            If Not acrobatReaderActive Then
                If Not pwVisible Then
                    ControlModule.m_ofrmMain.Activate()
                End If

            End If


            ' Key 2 clicks the poll button, 4 steps back and 6 steps forward. Keys 7, 8 and 9 run
            ' the three programmable actions from settings, and ":" toggles the main window
            ' between normal and minimized.
            Select Case PresentationData.ToLower()
                Case "2"
                    ControlModule.m_ofrmMain.btnPoll.PerformClick()
                Case "4"   'go backward in PowerPoint
                    HandleForwardBack(False, acrobatReaderActive)
                Case "6"   'go forward in PowerPoint
                    HandleForwardBack(True, acrobatReaderActive)
                Case "7"
                    DoActionProgButton(ControlModule.g_oSettings.PresentationCardProg1)
                Case "8"
                    DoActionProgButton(ControlModule.g_oSettings.PresentationCardProg2)
                Case "9"
                    DoActionProgButton(ControlModule.g_oSettings.PresentationCardProg3)
                Case ":"
                    PresenterCardShowHide()


            End Select

            ' After the command, the presentation and results windows are raised and then the main
            ' form is activated, so the main form ends up in front.
            If acrobatReaderActive = False Then
                If Not pwVisible Then
                    PresentationWindowsBringToFront()
                    ControlModule.m_ofrmMain.Activate()

                End If
            End If


        End If


    End Sub

    ''' <summary>
    ''' Raises and activates the presentation and results forms, but only those that exist and are
    ''' not disposed.
    ''' </summary>
    Private Sub PresentationWindowsBringToFront()

        If Not ControlModule.m_ofrmPresentation Is Nothing Then
            If Not m_ofrmPresentation.IsDisposed Then
                ControlModule.m_ofrmPresentation.BringToFront()
                ControlModule.m_ofrmPresentation.Activate()
            End If
        End If
        If Not ControlModule.oResultsForm Is Nothing Then
            If Not oResultsForm.IsDisposed Then
                ControlModule.oResultsForm.BringToFront()
                ControlModule.oResultsForm.Activate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the main window between Normal and Minimized; a Maximized window keeps its state and
    ''' nothing is closed. On minimizing, the presentation, results and countdown forms are closed,
    ''' the grid is hidden and the login info is hidden. Their main-form buttons are deselected so
    ''' the toolbar matches. The connection-info button is deselected only when the login info is
    ''' not docked.
    ''' </summary>
    Private Sub PresenterCardShowHide()

        Dim wState As FormWindowState = ControlModule.m_ofrmMain.WindowState

        If wState = FormWindowState.Normal Then
            wState = FormWindowState.Minimized
        ElseIf wState = FormWindowState.Minimized Then
            wState = FormWindowState.Normal
        End If

        ControlModule.m_ofrmMain.WindowState = wState

        If wState = FormWindowState.Minimized Then
            'hide all windows.
            'close all open TurnigPoint child windows.
            If Not ControlModule.m_ofrmPresentation Is Nothing Then
                ControlModule.m_ofrmPresentation.Close()
                ControlModule.m_ofrmMain.btnPresentation.Selected = False
            End If

            If Not ControlModule.oResultsForm Is Nothing Then
                ControlModule.oResultsForm.Close()
                ControlModule.m_ofrmMain.btnCharts.Selected = False

            End If

            If Not ControlModule.m_ofrmCountdown Is Nothing Then
                ControlModule.m_ofrmCountdown.Close()
                ControlModule.m_ofrmMain.btnTimer.Selected = False
            End If

            If Not ControlModule.m_oGrid Is Nothing Then
                ControlModule.m_oGrid.Visible = False
                ControlModule.m_ofrmMain.btnResponseGrid.Selected = False
            End If

            SoldaLin.LoginInfo.HideLoginInfo()
            If SoldaLin.LoginInfo.IsDocked = False Then
                ControlModule.m_ofrmMain.btnConnInfo.Selected = False
            End If

        End If

    End Sub
    ''' <summary>
    ''' Runs the action assigned to a programmable card key. None does nothing. Most other options
    ''' click the matching main-form control so that control's own handler runs. The chart option
    ''' shows or hides the chart depending on IsChartVisible.
    ''' </summary>
    Private Sub DoActionProgButton(ByRef PresCardProgButtonPressed As TTResponseSources.Settings.TPPresentationCardProgOptions)

        Select Case PresCardProgButtonPressed

            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.None

            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.ChartResponseGrid

                If ControlModule.m_ofrmMain.IsChartVisible Then
                    ControlModule.m_ofrmMain.HideChart(True)
                Else
                    ControlModule.m_ofrmMain.ShowChart(True)
                End If

            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.Timer 'timer
                ToggleCountdownTimer()
            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.ViewResposeGrid 'Response Grid
                ControlModule.m_ofrmMain.btnResponseGrid.PerformClick()
            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.ViewPresentation 'Presentation
                ControlModule.m_ofrmMain.btnPresentation.PerformClick()
            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.AnonymousQuestion 'anonymous question
                ControlModule.m_ofrmMain.mnuAnonymousQuestion.PerformClick()
            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.ConnectionInfo 'connection info
                ControlModule.m_ofrmMain.btnConnInfo.PerformClick()
            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.MarkCorrectAnswer 'correct answer
                MarkCorrectAnswer()
            Case Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions.ShowCountAndPercent 'Percent
                TogglePercentCount()


        End Select


    End Sub

    ''' <summary>
    ''' Acts only when polling is closed, the results form is visible, and the current question is
    ''' multiple choice or multiple response. Team, group-assignment and read-only questions are
    ''' excluded. Each press moves the correct mark to the next answer. With 3 answers, presses 1 to
    ''' 3 make answer 0, then 1, then 2 correct and all others wrong. Press 4 sets every answer to
    ''' NonScored and resets the counter. Edit mode is switched on first so that UpdateData can show
    ''' the change.
    ''' </summary>
    Private Sub MarkCorrectAnswer()
        Dim iIndex As Integer
        Dim oMultiChoiceQ As MultiChoiceQuestion = Nothing

        If Not IsPolling Then
            If ControlModule.oResultsForm IsNot Nothing AndAlso ControlModule.oResultsForm.Visible Then
                If Not ControlModule.m_oSession.CurrentQuestion Is Nothing AndAlso (ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.MultipleChoice Or ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.MultipleResponse) Then
                    oMultiChoiceQ = CType(ControlModule.m_oSession.CurrentQuestion, MultiChoiceQuestion)

                    If oMultiChoiceQ.Team Or oMultiChoiceQ.GroupAssignment Then
                        Exit Sub
                    End If
                    If _isCurrentQuestionReadOnly = True Then
                        Exit Sub
                    End If

                    If Not ControlModule.oResultsForm.EditMode Then
                        ControlModule.oResultsForm.ToggleEditMode()
                    End If

                    If iCorrectButtonPressCount < ControlModule.m_oSession.CurrentQuestion.AnswerCount Then

                        For iIndex = 0 To ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1
                            If iIndex = iCorrectButtonPressCount Then
                                ControlModule.m_oSession.CurrentQuestion.Answers(iIndex).ValueType = eValueType.CorrectAnswer


                            Else

                                ControlModule.m_oSession.CurrentQuestion.Answers(iIndex).ValueType = eValueType.WrongAnswer

                            End If
                        Next
                        iCorrectButtonPressCount = iCorrectButtonPressCount + 1

                        If ControlModule.oResultsForm.EditMode Then
                            ControlModule.oResultsForm.UpdateData(ControlModule.m_oSession.CurrentQuestion)
                        End If

                    ElseIf iCorrectButtonPressCount = ControlModule.m_oSession.CurrentQuestion.AnswerCount Then
                        For iIndex = 0 To ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1

                            ControlModule.m_oSession.CurrentQuestion.Answers(iIndex).ValueType = eValueType.NonScored
                        Next
                        iCorrectButtonPressCount = 0
                        If ControlModule.oResultsForm.EditMode Then
                            ControlModule.oResultsForm.UpdateData(ControlModule.m_oSession.CurrentQuestion)
                        End If
                    Else
                        ' A counter above AnswerCount is reset to 0 without changing any answer.
                        iCorrectButtonPressCount = 0
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Toggles between counts and percentages, but only on a results form that exists, is not
    ''' disposed and is visible.
    ''' </summary>
    Private Sub TogglePercentCount()


        If IsNothing(ControlModule.oResultsForm) = False Then
            If ControlModule.oResultsForm.IsDisposed = True Then
                Exit Sub
            End If
            If ControlModule.oResultsForm.Visible = False Then
                Exit Sub
            End If
            ControlModule.oResultsForm.TogglePercentCount()
        End If


    End Sub

    ''' <summary>
    ''' When the AcroRd32 window is in front, sends Page Down or Page Up to the foreground window
    ''' with SendKeys. Otherwise it starts the forward or back script file in the VBScripts folder
    ''' under EXECPATH. Failures, such as a missing script file, are swallowed.
    ''' </summary>
    Private Sub HandleForwardBack(ByRef bForward As Boolean, ByRef bAcrobatReaderActive As Boolean)

        Try

            If bForward Then
                If bAcrobatReaderActive Then
                    SendKeys.Send("{PGDN}")
                    Return
                Else
                    Process.Start(ControlModule.g_oSettings.EXECPATH & "\VBScripts\PresenterCardKeyPressForward.vbs")
                End If
            Else
                If bAcrobatReaderActive Then
                    SendKeys.Send("{PGUP}")
                    Return
                Else
                    Process.Start(ControlModule.g_oSettings.EXECPATH & "\VBScripts\PresenterCardKeyPressBack.vbs")
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' True when at least one process named POWERPNT is running.
    ''' </summary>
    Private Function IsPowerPointRunning() As Boolean
        Dim myProcesNaam As String = "POWERPNT"
        Dim myProceslijst() As Process

        myProceslijst = System.Diagnostics.Process.GetProcessesByName(myProcesNaam)

        If myProceslijst.Length = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Validates the sender as for responses, except that UserInfo is passed to IsValidDevice for
    ''' sources other than "ResponseWare". With a polling object attached, an unknown device is
    ''' added as a responder with empty fields, and a known responder is left as it is. Without a
    ''' polling object, the names and info either create a new responder or are added to the
    ''' existing one.
    ''' </summary>
    Public Sub m_oResponseSource_NewUserData(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String) Handles m_oResponseSource.NewUserData
        DeviceID = NewDeviceID(DeviceID)

        If Source = "ResponseWare" Then
            If Not IsValidRWDevice(DeviceID) Then
                Exit Sub
            End If
        Else
            If Not IsValidDevice(DeviceID, UserInfo) Then
                Exit Sub
            End If
        End If

        If Not oPollingObject Is Nothing Then
            If ControlModule.m_oSession.Responder(DeviceID) Is Nothing Then
                ControlModule.m_oSession.AddResponder(DeviceID, "", "", "")
            End If
        Else
            If ControlModule.m_oSession.Responder(DeviceID) Is Nothing Then
                ControlModule.m_oSession.AddResponder(DeviceID, FirstName, LastName, UserInfo)
            Else
                ControlModule.m_oSession.Responder(DeviceID).AddUserData(FirstName, LastName, UserInfo)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Accepts a device once and then caches it. A known ID passes at once. A new ID is refused
    ''' when a limited license is full. It is also refused when the participant list is enforced,
    ''' the session is neither auto-list nor anonymous, and the ID is not on the list. With capacity
    ''' 2, the first two new devices are accepted and keep passing, and a third new device is
    ''' refused.
    ''' </summary>
    Private Function IsValidDevice(ByVal DeviceID As String, Optional ByVal UserId As String = Nothing) As Boolean
        Dim bIsValid As Boolean = True

        ' Normalized with LTrimZeros, so the cache and the participant lookup both use the same
        ' form of the ID.
        DeviceID = LTrimZeros(DeviceID)
        If oValidDevices.ContainsKey(DeviceID) Then
            Return True
        End If

        If Not m_oResponseSource.Unlimited AndAlso m_oResponseSource.Capacity <= oValidDevices.Count Then
            bIsValid = False
        ElseIf ControlModule.g_oSettings.EnforceParticipantList AndAlso Not ControlModule.m_oSession.IsAutoList AndAlso Not ControlModule.m_oSession.Anonymous AndAlso ControlModule.m_oSession.ParticipantList.Participants(DeviceID) Is Nothing Then
            bIsValid = False
        End If
        If bIsValid Then
            oValidDevices.Add(DeviceID, "")
        End If
        Return bIsValid
    End Function
    ''' <summary>
    ''' Applies only the participant-list rule, with no capacity check and no caching. It uses the
    ''' response source's EnforceParticipantList, which ReadSettings copies from the settings.
    ''' </summary>
    Private Function IsValidRWDevice(ByVal DeviceID As String) As Boolean
        If m_oResponseSource.EnforceParticipantList AndAlso Not ControlModule.m_oSession.IsAutoList AndAlso Not ControlModule.m_oSession.Anonymous AndAlso ControlModule.m_oSession.ParticipantList.Participants(DeviceID) Is Nothing Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Copies participant-list enforcement and invalid-response notification to the response
    ''' source. When a session exists, user data is accepted only for a non-anonymous session, and
    ''' new devices are accepted only when the participant list is not enforced.
    ''' </summary>
    Private Sub ReadSettings()
        m_oResponseSource.EnforceParticipantList = ControlModule.g_oSettings.EnforceParticipantList
        m_oResponseSource.InvalidResponseNotification = ControlModule.g_oSettings.InvalidResponseNotification
        If Not ControlModule.m_oSession Is Nothing Then
            m_oResponseSource.AcceptUserData = Not ControlModule.m_oSession.Anonymous
            ControlModule.m_oSession.AcceptNewDevices = Not m_oResponseSource.EnforceParticipantList
        End If
    End Sub

    ''' <summary>
    ''' Opens polling for the session's current question. Unless the poll came from the question
    ''' list, default settings overwrite the question's show-results, scoring, bullet style,
    ''' countdown and first-response values. The question type is then mapped to a polling mode and
    ''' an answer list. The response source is started with the question text, bullet style,
    ''' response limit, duplicates flag, GUID and type. Afterwards the grid, feedback and messaging
    ''' state are cleared and the chart state is set.
    ''' </summary>
    Private Sub StartPolling()
        If bPollingFromQuestionList = False Then
            _isCurrentQuestionReadOnly = False
        End If
        m_ofrmMain.DisplayStopPollingButton()
        ' Each new poll restarts the mark-correct cycle at the first answer.
        iCorrectButtonPressCount = 0
        Dim ePollingMode As TTResponseSources.TTResponseSource.TPPollingMode
        Dim sAnswers() As String
        Dim oMultiChoiceQ As MultiChoiceQuestion
        Dim oMatchQ As MatchingQuestion

        If bPollingFromQuestionList = False Then
            ControlModule.m_oSession.CurrentQuestion.ShowResults = CType(ControlModule.g_oSettings, TTChart.ITTChartSettings).AWShowResults
            ControlModule.m_oSession.CurrentQuestion.ScoringInfo.Correct = ControlModule.g_oSettings.DefaultCorrectPointValue
            ControlModule.m_oSession.CurrentQuestion.ScoringInfo.Incorrect = ControlModule.g_oSettings.DefaultIncorrectPointValue
            If ControlModule.m_oSession.CurrentQuestion.BaseQuestionType = eQuestionType.MultipleChoice Or ControlModule.m_oSession.CurrentQuestion.BaseQuestionType = eQuestionType.MultipleResponse Then
                oMultiChoiceQ = CType(ControlModule.m_oSession.CurrentQuestion, MultiChoiceQuestion)
                oMultiChoiceQ.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle
            ElseIf ControlModule.m_oSession.CurrentQuestion.BaseQuestionType = eQuestionType.Matching Then
                oMatchQ = CType(ControlModule.m_oSession.CurrentQuestion, MatchingQuestion)
                oMatchQ.BulletStyle = ControlModule.g_oSettings.DefaultBulletStyle
                oMatchQ.AllowDuplicates = True
            End If
            ControlModule.m_oSession.CurrentQuestion.CountdownTime = ControlModule.g_oSettings.DefaultCountdownTime
            ControlModule.m_oSession.CurrentQuestion.FirstResponseOnly = ControlModule.g_oSettings.AcceptFirstResponseOnly
        End If

        ' The presentation window shows the question when a test is loaded and the
        ' ShowPresentationWindow setting is on, or whenever the window is already visible.
        If Not ControlModule.m_oTest Is Nothing AndAlso ControlModule.g_oSettings.ShowPresentationWindow = True Then
            SyraTix.frmPresentation.DisplayQuestion(ControlModule.m_oSession.CurrentQuestion)
        ElseIf SyraTix.frmPresentation.IsVisible Then
            SyraTix.frmPresentation.DisplayQuestion(ControlModule.m_oSession.CurrentQuestion)
        End If
        ' Detaching the polling object makes device events update the session question for this
        ' poll.
        oPollingObject = Nothing
        m_ofrmMain.lblResponses.Text = "0"
        sAnswers = Nothing

        ' Essay questions use the short-answer mode. Matching uses the multiple-response mode and
        ' hides the chart. True/false switches to multiple response when ResponseLimit is above 1.
        ' The GroupAssignment type polls with mode None, which NewResponse treats as not polling.
        ' List and any other type return here, before StartTime is set and before the response
        ' source is started.
        Select Case ControlModule.m_oSession.CurrentQuestion.TPQuestionType
            Case eQuestionType.ShortAnswer
                ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.ShortAnswer
                m_ofrmMain.HideChart(False)
                m_ofrmMain.btnCharts.Enabled = False
            Case eQuestionType.NumericResponse
                ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.NumericResponse
                m_ofrmMain.HideChart(False)
                m_ofrmMain.btnCharts.Enabled = False

            Case eQuestionType.MultipleChoice
                ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.MultipleChoice
                Dim i As Integer = 0
                ' The array is sized from AnswerCount and filled in enumeration order, so
                ' AnswerCount has to match the Answers collection. With 0 answers, ReDim to -1
                ' gives an empty array.
                ReDim sAnswers(ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1)
                For Each oAns As TTAnswer In ControlModule.m_oSession.CurrentQuestion.Answers
                    sAnswers(i) = oAns.Text
                    i += 1
                Next
            Case eQuestionType.MultipleResponse, eQuestionType.Matching
                ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.MultipleResponse
                Dim i As Integer = 0
                ReDim sAnswers(ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1)
                For Each oAns As TTAnswer In ControlModule.m_oSession.CurrentQuestion.Answers
                    sAnswers(i) = oAns.Text
                    i += 1
                Next
                If ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.Matching Then
                    m_ofrmMain.HideChart(True)
                    m_ofrmMain.btnCharts.Enabled = False
                End If
            Case eQuestionType.Essay
                ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.ShortAnswer
                m_ofrmMain.HideChart(False)
                m_ofrmMain.btnCharts.Enabled = False

            Case Lorvonia.TTSessionLibrary.eQuestionType.TrueFalse
                If ControlModule.m_oSession.CurrentQuestion.ResponseLimit > 1 Then
                    ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.MultipleResponse
                Else
                    ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.MultipleChoice
                End If
                'true/false questions have 2 answers so save them in this array
                ReDim sAnswers(ControlModule.m_oSession.CurrentQuestion.AnswerCount - 1)
                Dim i As Integer = 0
                For Each oAns As TTAnswer In ControlModule.m_oSession.CurrentQuestion.Answers
                    sAnswers(i) = oAns.Text
                    i += 1
                Next
            Case eQuestionType.GroupAssignment
                ePollingMode = TTResponseSources.TTResponseSource.TPPollingMode.None
            Case eQuestionType.List
                Exit Sub
            Case Else
                Exit Sub
        End Select
        ControlModule.m_oSession.CurrentQuestion.StartTime = Now
        ' Clears the one-question-mark-per-device record and restores the plain messaging icon for
        ' the new poll.
        oGaveFeedbackList.Clear()

        m_ofrmMain.btnMessaging.Image = My.Resources.Resources.showbar_messaging

        ' EndPolling hides this overlay again.
        If m_ofrmMain.mnuAnonymousQuestion.Checked OrElse ControlModule.m_oSession.CurrentQuestion.Anonymous Then
            OverlayForm.ShowOverlay(My.Resources.Localization.plwiz_Anon)
        End If

        m_oResponseSource.StartPolling(ePollingMode, ControlModule.m_oSession.CurrentQuestion.Text, sAnswers, ControlModule.m_oSession.CurrentQuestion.BulletStyle, ControlModule.m_oSession.CurrentQuestion.ResponseLimit, ControlModule.m_oSession.CurrentQuestion.AllowDuplicates, ControlModule.m_oSession.CurrentQuestion.GUID.ToString, ControlModule.m_oSession.CurrentQuestion.TPQuestionType)
        If Not ControlModule.m_oGrid Is Nothing Then
            ControlModule.m_oGrid.Clear()
        End If

        m_ofrmMain.SetAnonymousState()

        ' A results form left open is taken out of leaderboard and edit mode for the new poll.
        If Not oResultsForm Is Nothing AndAlso Not oResultsForm.IsDisposed Then
            oResultsForm.LeaderBoard = frmResults.TPLeaderBoard.None
            oResultsForm.EditMode = False
        End If

        ' A question that hides its results also turns off keep-chart-open, so the chart is hidden
        ' instead of refreshed.
        If ControlModule.m_oSession.CurrentQuestion.ShowResults = False Then
            m_ofrmMain._KeepChartOpen = False
        End If
        If m_ofrmMain._KeepChartOpen = True Then
            m_ofrmMain.UpdateChartFlag = True
            m_ofrmMain.UpdatePollingStatus()
            m_ofrmMain.UpdateResultsForm(True)
        Else
            m_ofrmMain.UpdateChartFlag = False
            m_ofrmMain.UpdatePollingStatus()
            m_ofrmMain.HideChart(True)
        End If
        ' Cleared here, which is why PollQuestion raises the flag again after this call returns.
        bPollingFromQuestionList = False
        ControlModule.m_oSession.AddEvent(DisplayString(My.Resources.Localization.QuestionPollingOpenEvent, ControlModule.m_oSession.QuestionCount), Now)
    End Sub
    ''' <summary>
    ''' Creates an Anywhere session when none exists. It refuses a simulated session while the
    ''' response source is not simulating, and refuses when neither a real nor a simulated source is
    ''' available, showing a warning in both cases. On the first call it also waits, pumping
    ''' messages every 100 ms, until WorkNeedsUpdated is False. The static flag then stays True, so
    ''' later calls never wait again, even after ReadDevices.
    ''' </summary>
    Public Function IsSessionReady() As Boolean
        Static bDevicesRead As Boolean = False

        If ControlModule.m_oSession Is Nothing Then
            ControlModule.m_oSession = New TTSession(TTSessionType.Anywhere)
        End If
        If ControlModule.m_oSession.Simulated AndAlso Not m_oResponseSource.UseSimulated Then
            ControlModule.DisplayWarning(My.Resources.Localization.SimulatedWarning, MessageBoxButtons.OK, "DraleZa")
            Return False
        End If

        Do While Not bDevicesRead
            Application.DoEvents()
            If Not m_oResponseSource.WorkNeedsUpdated Then
                bDevicesRead = True
            End If
            Threading.Thread.Sleep(100)
        Loop

        If Not m_oResponseSource.UseSimulated AndAlso Not m_oResponseSource.HasResponseSource Then
            ControlModule.DisplayWarning(My.Resources.Localization.NoResponseSourceWarning, MessageBoxButtons.OK, "DraleZa")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Uses the platform's network availability check on each read.
    ''' </summary>
    Public ReadOnly Property HasNetworkConnection() As Boolean
        Get
            Return My.Computer.Network.IsAvailable()
        End Get
    End Property
    ''' <summary>
    ''' Set by the group and team quick polls. EndPolling trims unused answers while it is set, and
    ''' clears it after every poll that has a current question.
    ''' </summary>
    Private m_bOnTheFlyTeamSlide As Boolean = False
    ''' <summary>
    ''' Under right-to-left layout, prefixes U+200E, the Unicode left-to-right mark, so the ID keeps
    ''' left-to-right order when displayed. The prefixed ID is also the form that is stored and
    ''' validated.
    ''' </summary>
    Private Function NewDeviceID(ByVal sDeviceID As String) As String

        If m_bRightToLeft Then
            Return ChrW(&H200E) & sDeviceID

        Else
            Return sDeviceID

        End If

    End Function

    ''' <summary>
    ''' Setting WorkNeedsUpdated here does not make IsSessionReady wait again, because its wait loop
    ''' runs only on its first call.
    ''' </summary>
    Public Sub ReadDevices()
        'called to control up chart timer... only rw readdevices fires in response space
        m_oResponseSource.WorkNeedsUpdated = True
    End Sub

    ''' <summary>
    ''' Any device change reported by the channel manager refreshes the login info display.
    ''' </summary>
    Private Sub m_oChannelManager_DevicesChanged() Handles m_oChannelManager.DevicesChanged
        SoldaLin.LoginInfo.UpdateLoginInfo()
    End Sub

#Region "Polling Object Event Handlers"

    ''' <summary>
    ''' When the polling object ends polling, the module's own EndPolling runs, exactly as for a
    ''' session poll.
    ''' </summary>
    Private Sub oPollingObject_EndPolling() Handles oPollingObject.EndPolling
        EndPolling()
    End Sub
    ''' <summary>
    ''' Routes to the public StartPolling overload, which starts a title-only multiple-choice poll.
    ''' </summary>
    Private Sub oPollingObject_StartPolling(ByVal oPollingObject As TTUserControls.TTPollingObject) Handles oPollingObject.StartPolling

        StartPolling(oPollingObject)

    End Sub
#End Region

#Region "PresenterWare Event Handlers"

    ''' <summary>
    ''' Replies with a fixed catalog of twelve slides: ids 1 to 9 for 2 to 10 answers, 10 for short
    ''' answer, 11 for numeric response and 12 for essay. When the PresenterWare client is not
    ''' authenticated, the reply is an empty availableslides element.
    ''' </summary>
    Private Sub m_Presenterware_AvailableSlidesRequest() Handles m_oPresenterware.AvailableSlidesRequest
        'sends list of questions polled from presenterware
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oSlideElem As Xml.XmlElement
        Dim oChild As Xml.XmlElement
        Dim oAvailableSlidesElem As Xml.XmlElement
        Dim oBytes() As Byte

        oAvailableSlidesElem = oXmlDoc.CreateElement("availableslides")
        oXmlDoc.AppendChild(oAvailableSlidesElem)

        If m_oPresenterware.oClient.Authenticated Then

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "1")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "2 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "2")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "3 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "3")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "4 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "4")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "5 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "5")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "6 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "6")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "7 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "7")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "8 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "8")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "9 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "9")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "10 Answers"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "10")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "Short Answer"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "11")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "Numeric Response"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

            oSlideElem = oXmlDoc.CreateElement("slide")
            oSlideElem.SetAttribute("id", "12")
            oChild = oXmlDoc.CreateElement("title")
            oChild.InnerText = "Essay"
            oAvailableSlidesElem.AppendChild(oSlideElem)
            oSlideElem.AppendChild(oChild)

        End If

        ' Every PresenterWare reply is encoded as ASCII, so any character outside that range is
        ' sent as a question mark.
        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)

        m_oPresenterware.Send(oBytes)

        oXmlDoc = Nothing
        oSlideElem = Nothing
        oChild = Nothing
        oBytes = Nothing
        oAvailableSlidesElem = Nothing

    End Sub
    ''' <summary>
    ''' Accepts only when the version attribute parses to 1 with Val. "1" and "1.0" are accepted,
    ''' while "2" or a missing attribute gets a denied element. The accept reply carries type 2,
    ''' version 1.0 and an id built from the Windows user name followed by the first WMI
    ''' Win32_BaseBoard serial number with its dots removed. The reply goes out through the response
    ''' source's PresenterWare object.
    ''' </summary>
    Private Sub m_Presenterware_Connect(ByRef oCommandNode As Xml.XmlNode) Handles m_oPresenterware.Connect

        Dim oXmlDoc As New Xml.XmlDocument
        Dim oChild As Xml.XmlElement
        Dim oBytes() As Byte

        'minimum version
        If Not oCommandNode.Attributes("version") Is Nothing AndAlso Val(oCommandNode.Attributes("version").Value) = 1 Then

            'accept connection
            Dim cpu_id As String = ""

            Dim oSearcher As System.Management.ManagementObjectSearcher
            oSearcher = New System.Management.ManagementObjectSearcher("Select * From Win32_BaseBoard")
            Dim objCol As System.Management.ManagementObjectCollection = oSearcher.Get()
            Dim objMO As System.Management.ManagementObject

            For Each objMO In objCol
                cpu_id = CStr(objMO("SerialNumber"))
                cpu_id = Replace(cpu_id, ".", "")
                Exit For
            Next

            cpu_id = Environment.UserName & cpu_id

            oChild = oXmlDoc.CreateElement("accept")
            oChild.SetAttribute("type", "2")
            oChild.SetAttribute("version", "1.0")
            oChild.SetAttribute("id", cpu_id)
            oXmlDoc.AppendChild(oChild)

            objCol.Dispose()
            oSearcher.Dispose()
            oSearcher = Nothing
            objCol = Nothing
            objMO = Nothing
        Else
            'reject connection because of insufficient version
            oChild = oXmlDoc.CreateElement("denied")
            oXmlDoc.AppendChild(oChild)
        End If

        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)
        m_oResponseSource.PresenterWare.Send(oBytes)

        oXmlDoc = Nothing
        oChild = Nothing
        oBytes = Nothing

    End Sub
    ''' <summary>
    ''' When authenticated, replies with a channels element listing each RF channel. A
    ''' responsewaresession element holding the session ID is added when the ID is not empty.
    ''' Exceptions inside the block are swallowed, so a partly built connection element is still
    ''' sent.
    ''' </summary>
    Private Sub m_Presenterware_ConnectionRequest() Handles m_oPresenterware.ConnectionRequest
        Dim i As Integer
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oChild As Xml.XmlElement
        Dim oGrandChild As Xml.XmlElement
        Dim oBytes() As Byte
        Dim oRoot As Xml.XmlElement

        oRoot = oXmlDoc.CreateElement("connection")
        oXmlDoc.AppendChild(oRoot)

        Try
            If m_oPresenterware.oClient.Authenticated Then
                oChild = oXmlDoc.CreateElement("channels")
                If ChannelManager.RFReceivers.Count > 0 Then
                    For i = 0 To ChannelManager.RFReceivers.Count - 1
                        oGrandChild = oXmlDoc.CreateElement("channel")
                        oGrandChild.InnerText = ChannelManager.RFReceivers(i).Channel
                        oChild.AppendChild(oGrandChild)
                    Next
                End If
                oRoot.AppendChild(oChild)
                If Not Session = "" Then
                    oChild = oXmlDoc.CreateElement("responsewaresession")
                    oChild.InnerText = Session
                End If
                oRoot.AppendChild(oChild)
            End If
        Catch ex As Exception

        End Try
        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)
        m_oPresenterware.Send(oBytes)

        oXmlDoc = Nothing
        oChild = Nothing
        oGrandChild = Nothing
        oRoot = Nothing
        oBytes = Nothing

    End Sub
    ''' <summary>
    ''' For a multiple-choice or multiple-response current question, the reply gets a divisor
    ''' attribute chosen as in ShowResults, with none for any other setting, plus one result element
    ''' per count from GetResults. Other questions give an empty results element. When the client is
    ''' not authenticated the root is never appended, so InnerXml is empty and zero bytes are sent.
    ''' </summary>
    Private Sub m_Presenterware_ResultsRequest() Handles m_oPresenterware.ResultsRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oChild As Xml.XmlElement
        Dim oRoot As Xml.XmlElement
        Dim oBytes() As Byte
        Dim i As Integer
        Dim oResults As TTResults
        Dim dCounts() As Double

        Try

            oRoot = oXmlDoc.CreateElement("results")

            If m_oPresenterware.oClient.Authenticated Then
                If Not ControlModule.m_oSession Is Nothing AndAlso Not ControlModule.m_oSession.CurrentQuestion Is Nothing Then
                    If ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.MultipleChoice OrElse ControlModule.m_oSession.CurrentQuestion.TPQuestionType = eQuestionType.MultipleResponse Then
                        oResults = ControlModule.m_oSession.CurrentQuestion.GetResults()
                        dCounts = oResults.GetCounts
                        Select Case CType(ControlModule.g_oSettings, TTChart.ITTChartSettings).AWResponseDivisor
                            Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                                oRoot.SetAttribute("divisor", oResults.Participants)
                            Case TTChart.ITTChartSettings.TTResponseDivisor.Responders
                                oRoot.SetAttribute("divisor", oResults.Responders)
                            Case TTChart.ITTChartSettings.TTResponseDivisor.Responses
                                oRoot.SetAttribute("divisor", oResults.Responses)
                        End Select
                        oXmlDoc.AppendChild(oRoot)
                        For i = 0 To dCounts.Length - 1
                            oChild = oXmlDoc.CreateElement("result")
                            oChild.InnerText = dCounts(i)
                            oRoot.AppendChild(oChild)
                        Next
                    Else
                        oXmlDoc.AppendChild(oRoot)

                    End If

                Else
                    oXmlDoc.AppendChild(oRoot)

                End If

            End If

        Catch ex As Exception

        End Try

        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)

        m_oPresenterware.Send(oBytes)

        oXmlDoc = Nothing
        oRoot = Nothing
        oChild = Nothing
        oBytes = Nothing

    End Sub
    ''' <summary>
    ''' Lists the text of each loaded test question as a slide title, in order. With no
    ''' authentication, no test or no questions, the slidelist element is empty.
    ''' </summary>
    Private Sub m_Presenterware_SlideListRequest() Handles m_oPresenterware.SlideListRequest
        'sends list of questions polled from presenterware
        Dim i As Integer
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oChild As Xml.XmlElement
        Dim oGrandChild As Xml.XmlElement
        Dim oSlideListElem As Xml.XmlElement
        Dim oBytes() As Byte

        oSlideListElem = oXmlDoc.CreateElement("slidelist")
        oXmlDoc.AppendChild(oSlideListElem)

        Try
            If m_oPresenterware.oClient.Authenticated AndAlso Not ControlModule.m_oTest Is Nothing AndAlso ControlModule.m_oTest.QuestionCount > 0 Then
                For i = 0 To ControlModule.m_oTest.QuestionCount - 1
                    oChild = oXmlDoc.CreateElement("slide")
                    oSlideListElem.AppendChild(oChild)
                    oGrandChild = oXmlDoc.CreateElement("title")
                    oGrandChild.InnerText = ControlModule.m_oTest.Question(i).Text
                    oChild.AppendChild(oGrandChild)
                Next
            End If
        Catch ex As Exception

        End Try

        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)

        m_oPresenterware.Send(oBytes)

        oXmlDoc = Nothing
        oBytes = Nothing
        oSlideListElem = Nothing
        oChild = Nothing
        oGrandChild = Nothing

    End Sub
    ''' <summary>
    ''' Reads the 1-based index attribute and converts it to 0-based. An empty notes element is
    ''' added when the session holds a question at that position. Otherwise, or on any exception, a
    ''' bare slide element is returned. The ByRef command node is set to Nothing afterwards, which
    ''' also clears the caller's reference.
    ''' </summary>
    Private Sub m_oPresenterware_SlideRequest(ByRef oCommandNode As Xml.XmlNode) Handles m_oPresenterware.SlideRequest
        Dim iIndex As Integer
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oChild As Xml.XmlElement
        Dim oSlide As Xml.XmlElement
        Dim oBytes() As Byte

        'send back sud for the given slide unless slide is polled in which case send back the actual slide contents re-worded as an sud per the presenterware spec
        oSlide = oXmlDoc.CreateElement("slide")

        Try
            If m_oPresenterware.oClient.Authenticated AndAlso Not oCommandNode.Attributes("index") Is Nothing AndAlso Not oCommandNode.Attributes("index").Value = "" Then
                iIndex = Val(oCommandNode.Attributes("index").Value)
                iIndex = iIndex - 1
                If Not ControlModule.m_oSession Is Nothing AndAlso Not ControlModule.m_oSession.Question(iIndex) Is Nothing Then
                    oChild = oXmlDoc.CreateElement("notes")
                    oSlide.AppendChild(oChild)
                End If
            End If
        Catch ex As Exception

        End Try

        oXmlDoc.AppendChild(oSlide)
        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)
        m_oPresenterware.Send(oBytes)

        oCommandNode = Nothing
        oXmlDoc = Nothing
        oBytes = Nothing
        oSlide = Nothing

        oChild = Nothing


    End Sub
    ''' <summary>
    ''' Marks the analytics session as having used PresenterWare on every request, including
    ''' unauthenticated ones. Polling is reported open only while polling and not in a poll test.
    ''' The response and feedback counts come from the current question and the session. The index
    ''' is the 1-based QuestionInfo.Index minus one, and the count comes from the loaded test.
    ''' </summary>
    Private Sub m_Presenterware_StateRequest() Handles m_oPresenterware.StateRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oRoot As Xml.XmlElement
        Dim oBytes() As Byte

        Turning.Repository.Analytics.PollingSession.usedPresenterWare = True
        oRoot = oXmlDoc.CreateElement("state")

        Try
            If m_oPresenterware.oClient.Authenticated Then
                If IsPolling AndAlso Not PollTest Then
                    oRoot.SetAttribute("polling", "open")
                Else
                    oRoot.SetAttribute("polling", "closed")
                End If
                If Not m_oSession Is Nothing Then
                    If Not m_oSession.CurrentQuestion Is Nothing Then
                        oRoot.SetAttribute("response", m_oSession.CurrentQuestion.ResponseCount)
                        oRoot.SetAttribute("feedback", m_oSession.UserSubmittedFeedbackCount)
                    Else
                        oRoot.SetAttribute("response", "0")
                        oRoot.SetAttribute("feedback", "0")
                    End If
                    If Not ControlModule.m_oTest Is Nothing Then
                        oRoot.SetAttribute("index", TTQuestionInfo.QuestionInfo.Index - 1)
                        oRoot.SetAttribute("count", ControlModule.m_oTest.QuestionCount)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        oXmlDoc.AppendChild(oRoot)
        oBytes = System.Text.ASCIIEncoding.ASCII.GetBytes(oXmlDoc.InnerXml)
        m_oPresenterware.Send(oBytes)

        oXmlDoc = Nothing
        oBytes = Nothing

    End Sub

#End Region

End Module
