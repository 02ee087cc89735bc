' The Anywhere bar's controller: BaseController with the bar's windows, its quick polls, session files and PresenterWare commands.
Imports System.IO
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources
Imports Turning.Repository
Imports TTPollingController
Imports TTResponseGrids
Imports TTUserControls

Public Class AnyWhereController
    Inherits BaseController

    Private _backupFile As String = ""
    Private _responseGrid As frmResponseGrid
    Private _responseDisplayForm As frmResponseDisplay
    Private _resultsForm As frmResults
    Private _presentationForm As frmPresentation
    Private _countDownForm As frmCountdown
    Private _messagingForm As Form
    ' The settings as the bar's own interface, for the presenter settings it announces.
    Private WithEvents _awSettings As iTTTPAWSettings
    ' The WPF messaging control, reached late-bound so its type is loaded only where the window is shown.
    Private _messageControl As Object

    Public Property MainForm As frmMainAnyWhere

    ''' <summary>The loaded question list (Nothing when none is); its name names auto-saved sessions.</summary>
    Public Property QuestionList As TTSession
        Get
            Return _questionList
        End Get
        Set(value As TTSession)
            _questionList = value
            _questionListName = If(value Is Nothing, "", value.PlainFileName)
        End Set
    End Property
    Private _questionList As TTSession

    Public Overrides ReadOnly Property ApplicationName As String
        Get
            Return "DraleZa"
        End Get
    End Property

    Public Overrides ReadOnly Property BackupFile As String
        Get
            Return _backupFile
        End Get
    End Property

    Public ReadOnly Property Settings As iTTTPAWSettings
        Get
            Return CType(_settings, iTTTPAWSettings)
        End Get
    End Property

    Public ReadOnly Property ResponseSource As TTResponseSource
        Get
            Return _responseSource
        End Get
    End Property

    Public ReadOnly Property IsCurrentQuestionReadOnly As Boolean
        Get
            Return _isCurrentQuestionReadOnly
        End Get
    End Property

#Region " Windows "

    Public ReadOnly Property ResponseGrid As frmResponseGrid
        Get
            If _responseGrid Is Nothing OrElse _responseGrid.IsDisposed Then
                _responseGrid = New frmResponseGrid(Settings, frmResponseGrid.TTSettingsType.frmResponseGrid)
                AddHandler _responseGrid.FormClosing, AddressOf ResponseGrid_FormClosing
                _responseGrid.LoadParticipants(_session.ParticipantList)
            End If
            Return _responseGrid
        End Get
    End Property

    Public ReadOnly Property ResponseDisplayForm As frmResponseDisplay
        Get
            If _responseDisplayForm Is Nothing OrElse _responseDisplayForm.IsDisposed Then
                _responseDisplayForm = New frmResponseDisplay(_session.ParticipantList, Settings, CurrentQuestion)
                AttachPollingViewer(_responseDisplayForm)
                AttachParticipantListViewer(_responseDisplayForm)
                AddHandler _responseDisplayForm.FormClosed, Sub(sender, e)
                                                                 DetachPollingViewer(CType(sender, frmResponseDisplay))
                                                                 DetachParticipantListViewer(CType(sender, frmResponseDisplay))
                                                             End Sub
            End If
            Return _responseDisplayForm
        End Get
    End Property

    ''' <summary>The chart window follows polling and the session as their viewer; closing it only hides it while the bar is shown.</summary>
    Public ReadOnly Property ResultsForm As frmResults
        Get
            If _resultsForm Is Nothing OrElse _resultsForm.IsDisposed Then
                _resultsForm = New frmResults(Settings)
                AttachPollingViewer(_resultsForm)
                AttachSessionViewer(_resultsForm)
            End If
            Return _resultsForm
        End Get
    End Property

    Public ReadOnly Property PresentationForm As frmPresentation
        Get
            If _presentationForm Is Nothing OrElse _presentationForm.IsDisposed Then
                _presentationForm = New frmPresentation()
                AttachPollingViewer(_presentationForm)
                AttachSessionViewer(_presentationForm)
            End If
            Return _presentationForm
        End Get
    End Property

    ''' <summary>The countdown of the current question (its own time when it has one, else the default); a closed one is made anew.</summary>
    Public ReadOnly Property CountDownForm As frmCountdown
        Get
            If _countDownForm Is Nothing OrElse _countDownForm.IsDisposed Then
                If _session.CurrentQuestion IsNot Nothing AndAlso _session.CurrentQuestion.CountdownTimer AndAlso _session.CurrentQuestion.CountdownTime > 0 Then
                    _countDownForm = New frmCountdown(MainForm, _session.CurrentQuestion.CountdownTime)
                Else
                    _countDownForm = New frmCountdown(MainForm, 0)
                End If
            End If
            Return _countDownForm
        End Get
    End Property

    ''' <summary>The messaging window; it hosts 026's WPF messaging control, which is put in when the window is first shown.</summary>
    Public ReadOnly Property MessagingForm As Form
        Get
            If _messagingForm Is Nothing OrElse _messagingForm.IsDisposed Then
                _messagingForm = New Form With {.Text = My.Resources.Localization.Messaging, .Size = New Size(640, 480), .ShowInTaskbar = False}
                AddHandler _messagingForm.Load, Sub()
                                                    Try
                                                        AddMessagingControl()
                                                    Catch ex As Exception
                                                        ' Where WPF is missing (Mono) the window stays empty; the session still keeps the messages.
                                                        TTLog.LogMessage(TTLog.LogEventType.Warning, "Messaging panel", ex.Message)
                                                    End Try
                                                End Sub
                AddHandler _messagingForm.FormClosing, AddressOf MessagingForm_FormClosing
            End If
            Return _messagingForm
        End Get
    End Property

    Private Sub AddMessagingControl()
        Dim control As New TTMessaging.TTMessageControl()
        control.Initialize(_session, Me, CType(_settings, TTMessaging.iTTMessageSettings))
        control.ResponseWareSessionIsActive = IsResponseWareConnected
        AddHandler control.ShowAlert, Sub(message, title) CYVIRO.TTMsgBox.ShowForm(message, MsgBoxStyle.OkOnly, title, _messagingForm, "OK")
        AttachMessagingViewer(control)
        AttachParticipantListViewer(control)
        _messageControl = control
        _messagingForm.Controls.Add(New Integration.ElementHost With {.Dock = DockStyle.Fill, .Child = control})
    End Sub

    Private Sub MessagingForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' Closing by the user only hides the window, so its conversations stay.
        If e.CloseReason = CloseReason.UserClosing AndAlso MainForm IsNot Nothing AndAlso MainForm.Visible Then
            e.Cancel = True
            _messagingForm.Hide()
            MainForm.btnMessaging.Selected = False
        End If
    End Sub

    Private Sub ResponseGrid_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' This keeps the bar's button in step when the grid is closed directly.
        If MainForm IsNot Nothing Then MainForm.btnResponseGrid.Selected = False
    End Sub

    ''' <summary>The bar's buttons show which of its windows are open.</summary>
    Public Overrides Sub FormVisibilityChanged(changedForm As Form, isVisible As Boolean)
        If MainForm Is Nothing Then Exit Sub
        If changedForm Is _resultsForm Then
            MainForm.btnCharts.Selected = isVisible
        ElseIf changedForm Is _presentationForm Then
            MainForm.btnPresentation.Selected = isVisible
        End If
    End Sub

    ''' <summary>
    ''' Displays a warning message to the user and returns the pressed button. A nested call, while a
    ''' warning is open, returns Cancel without showing a second one.
    ''' </summary>
    Public Function DisplayWarning(ByVal prompt As String, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal title As String = "") As DialogResult
        Static bShowing As Boolean = False
        If bShowing Then Return DialogResult.Cancel
        bShowing = True
        DisplayWarning = CYVIRO.TTMsgBox.ShowForm(prompt, If(buttons = MessageBoxButtons.OKCancel, MsgBoxStyle.OkCancel, MsgBoxStyle.OkOnly), If(title = "", ApplicationName, title), MainForm)
        bShowing = False
    End Function

#End Region

#Region " Startup & ShutDown "

    ''' <summary>The session is polled into the repository's working session folder; the backup file is named once per session.</summary>
    Public Overrides Sub Initialize(responseSource As TTResponseSource, settings As ITTControllerSettings)
        MyBase.Initialize(responseSource, settings)
        _session.SessionType = TTSessionType.TPAW
        _session.ProductName = "DraleZa"
        _session.WorkingDirectory = Repository.WorkingSessionPath
        If Not Directory.Exists(_session.WorkingDirectory) Then Directory.CreateDirectory(_session.WorkingDirectory)
        SetBackupFile()
        _awSettings = Me.Settings
        ' The chart and presentation windows exist (hidden) from the start, so they follow every poll.
        ResultsForm.Hide()
        PresentationForm.Hide()
    End Sub

    Public Overrides Sub Dispose(ByRef Cancel As Boolean)
        _awSettings = Nothing
        If _messageControl IsNot Nothing Then _messageControl.Cleanup()
        For Each oForm As Form In New Form() {_responseGrid, _responseDisplayForm, _resultsForm, _presentationForm, _countDownForm, _messagingForm}
            If oForm IsNot Nothing AndAlso Not oForm.IsDisposed Then oForm.Dispose()
        Next
        MyBase.Dispose(Cancel)
    End Sub

    ''' <summary>
    ''' Slashes and colons from the culture's short date and time are replaced because they cannot
    ''' appear in file names; "Name (2)", "Name (3)" ... is taken when the name is in use.
    ''' </summary>
    Private Sub SetBackupFile()
        _backupFile = HandleDuplicateNames("tpaw_" & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-"), Repository.RepositoryBackupDirectory, ".tpzx") & ".tpzx"
    End Sub

#End Region

#Region " Polling "

    ''' <summary>Polls a question of the loaded list: a copy goes into the session, with the list's read-only state.</summary>
    Public Sub PollQuestion(ByVal question As TTQuestion)
        _questionSource = ITTPollingController.QuestionSource.QuestionList
        _isCurrentQuestionReadOnly = QuestionList IsNot Nothing AndAlso QuestionList.IsReadOnly
        StartPolling(question)
    End Sub

    ''' <summary>An AnswerCount of 0 or less adds no answers.</summary>
    Public Sub PollMultiChoiceQuestion(ByVal answerCount As Integer)
        If Not IsSessionReady() Then Exit Sub
        Dim oQuestion As MultiChoiceQuestion = AddMultiChoiceQuestion(TTQuestionType.SingleResponse)
        ' A response limit of 1 makes this a single-choice poll.
        oQuestion.ResponseLimit = 1
        oQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, CStr(_session.QuestionCount))
        For iIndex As Integer = 0 To answerCount - 1
            oQuestion.AddAnswer(DisplayString(My.Resources.Localization.DefAnswerText, oQuestion.GetBullet(iIndex)))
        Next
        StartQuickPoll()
    End Sub

    ''' <summary>A custom question: each answer is one line of its body. Nothing is polled without answers.</summary>
    Public Sub PollMultiChoiceQuestion(ByVal questionTitle As String, ByVal answers() As String)
        If answers Is Nothing OrElse Not IsSessionReady() Then Exit Sub
        Dim oQuestion As MultiChoiceQuestion = AddMultiChoiceQuestion(TTQuestionType.SingleResponse)
        oQuestion.ResponseLimit = 1
        oQuestion.Text = questionTitle
        For iIndex As Integer = 0 To answers.Length - 1
            oQuestion.AddAnswer(answers(iIndex))
        Next
        StartQuickPoll()
    End Sub

    Public Sub PollMultipleReponseQuestion(ByVal answerCount As Integer, ByVal responseLimit As Integer, ByVal allowDuplicates As Boolean)
        If Not IsSessionReady() Then Exit Sub
        Dim oQuestion As MultiChoiceQuestion = AddMultiChoiceQuestion(TTQuestionType.MultiResponse)
        oQuestion.AllowDuplicates = allowDuplicates
        oQuestion.ResponseLimit = responseLimit
        oQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, CStr(_session.QuestionCount))
        For iIndex As Integer = 0 To answerCount - 1
            oQuestion.AddAnswer(DisplayString(My.Resources.Localization.DefAnswerText, oQuestion.GetBullet(iIndex)))
        Next
        StartQuickPoll()
    End Sub

    Public Sub PollShortAnswerQuestion()
        PollTextQuestion(TTQuestionType.ShortAnswer)
    End Sub

    Public Sub PollNumericResponseQuestion()
        PollTextQuestion(TTQuestionType.Numeric)
    End Sub

    Public Sub PollEssayQuestion()
        PollTextQuestion(TTQuestionType.Essay)
    End Sub

    ''' <summary>Short answer and numeric questions show the correct answer indicator; an essay does not.</summary>
    Private Sub PollTextQuestion(ByVal questionType As TTQuestionType)
        If Not IsSessionReady() Then Exit Sub
        _session.AddQuestion(questionType)
        _session.CurrentQuestion.UseCorrectAnswerIndicator = (questionType <> TTQuestionType.Essay)
        _session.CurrentQuestion.Text = DisplayString(My.Resources.Localization.DefQuestText, CStr(_session.QuestionCount))
        StartQuickPoll()
    End Sub

    Public Sub PollGroupAssignmentQuestion()
        PollAssignmentQuestion(False)
    End Sub

    Public Sub PollTeamAssignmentQuestion()
        PollAssignmentQuestion(True)
    End Sub

    ''' <summary>
    ''' Group and team polls always offer ten answers; the on-the-fly flag makes EndPolling trim the
    ''' answers above the highest one chosen.
    ''' </summary>
    Private Sub PollAssignmentQuestion(ByVal team As Boolean)
        If Not IsSessionReady() Then Exit Sub
        _onTheFlyTeamAssignment = True
        Dim oQuestion As MultiChoiceQuestion = AddMultiChoiceQuestion(TTQuestionType.SingleResponse)
        oQuestion.GroupAssignment = True
        oQuestion.Team = team
        oQuestion.Text = If(team, My.Resources.Localization.PleaseSelectTeam, My.Resources.Localization.PleaseSelectGroup)
        For iIndex As Integer = 0 To 9
            oQuestion.AddAnswer(If(team, My.Resources.Localization.Team, My.Resources.Localization.Group) & " " & oQuestion.GetBullet(iIndex))
        Next
        StartQuickPoll()
    End Sub

    ''' <summary>The bullets are set first, since the default answer texts name them.</summary>
    Private Function AddMultiChoiceQuestion(ByVal questionType As TTQuestionType) As MultiChoiceQuestion
        Dim oQuestion As MultiChoiceQuestion = CType(_session.AddQuestion(questionType), MultiChoiceQuestion)
        oQuestion.BulletStyle = Settings.DefaultBulletStyle
        Return oQuestion
    End Function

    ''' <summary>
    ''' Quick polls take their display, scoring, countdown and first-response settings from the
    ''' defaults, and the quick poll font; then the session's new current question is polled.
    ''' </summary>
    Private Sub StartQuickPoll()
        Dim oQuestion As TTQuestion = _session.CurrentQuestion
        oQuestion.Anonymous = AnonymousToggle
        oQuestion.ShowResults = Settings.AWShowResults
        oQuestion.ScoringInfo.Correct = Settings.DefaultCorrectPointValue
        oQuestion.ScoringInfo.Incorrect = Settings.DefaultIncorrectPointValue
        oQuestion.CountdownTime = Settings.DefaultCountdownTime
        oQuestion.FirstResponseOnly = Settings.AcceptFirstResponseOnly

        Dim sFontSpan As String = "<SPAN style='FONT-FAMILY: " & Settings.QuickPollFontFamily & "; FONT-SIZE: " & Settings.QuickPollFontSize & "px;'>"
        oQuestion.HTML = sFontSpan & oQuestion.Text & "</SPAN>"
        If TypeOf oQuestion Is MultiChoiceQuestion Then
            For Each oAnswer As TTAnswer In CType(oQuestion, MultiChoiceQuestion).Answers
                oAnswer.HTML = sFontSpan & oAnswer.Text & "</SPAN>"
            Next
        End If
        ' The session template fonts change only when no question list is loaded, so a loaded list
        ' keeps its own.
        If QuestionList Is Nothing Then
            _session.Template.QuestionFont = Settings.QuickPollFontFamily
            _session.Template.QuestionFontSize = Settings.QuickPollFontSize
            _session.Template.AnswerFont = Settings.QuickPollFontFamily
            _session.Template.AnswerFontSize = Settings.QuickPollFontSize
        End If

        _questionSource = ITTPollingController.QuestionSource.CustomQuestion
        StartPolling(CType(Nothing, ITTQuestion))
    End Sub

    ''' <summary>Each poll starts on a cleared grid of the session's participants; an open response display shows the new question.</summary>
    Private Sub Controller_PollingStateChanged(ByVal newType As ITTPollingController.PollingType, ByVal newState As ITTPollingController.PollingState) Handles MyBase.PollingStateChanged
        If newType = ITTPollingController.PollingType.Presentation AndAlso newState = ITTPollingController.PollingState.Open Then
            ResponseGrid.LoadParticipants(_session.ParticipantList)
            ResponseGrid.Clear()
            If _responseDisplayForm IsNot Nothing AndAlso Not _responseDisplayForm.IsDisposed Then _responseDisplayForm.SetQuestion(CurrentQuestion)
        End If
    End Sub

    ''' <summary>Whether the messaging control can send depends on the web responders being connected.</summary>
    Private Sub Controller_DevicesChanged() Handles MyBase.DevicesChanged
        If _messageControl IsNot Nothing Then _messageControl.ResponseWareSessionIsActive = IsResponseWareConnected
    End Sub

    Private Sub Controller_ResponseReceived(ByVal response As TTResponse) Handles MyBase.ResponseReceived
        If response IsNot Nothing AndAlso response.Responder IsNot Nothing AndAlso response.Responder.Participant IsNot Nothing Then
            ResponseGrid.Toggle(response.Responder.Participant.Key, response.Response)
        End If
    End Sub

    Private Sub Controller_ResponseCleared(ByVal response As TTResponse) Handles MyBase.ResponseCleared
        If response IsNot Nothing AndAlso response.Responder IsNot Nothing AndAlso response.Responder.Participant IsNot Nothing Then
            ResponseGrid.Toggle(response.Responder.Participant.Key)
        End If
    End Sub

#End Region

#Region " Polling Object "

    ' A registration or attendance form polls through the controller while it is the polling
    ' object; it stays the polling object between its polls, until the bar clears it.
    Private Sub PollingObject_StartPolling(ByVal oPollingObject As TTPollingObject) Handles _pollingObject.StartPolling
        StartPolling(oPollingObject)
    End Sub

    Private Sub PollingObject_EndPolling() Handles _pollingObject.EndPolling
        Dim oPollingObject As TTPollingObject = _pollingObject
        EndPolling()
        _pollingObject = oPollingObject
    End Sub

#End Region

#Region " PresenterWare "

    ' PresenterWare commands arrive off the UI thread: each is acknowledged, and acted on at the bar
    ' only for an authenticated presenter.
    Private Sub PresenterWare_CountdownTimer() Handles _presenterWare.CountdownTimer
        _presenterWare.SendACK()
        If _presenterWare.oClient.Authenticated AndAlso MainForm IsNot Nothing Then
            MainForm.Invoke(New MethodInvoker(Sub()
                                                  ' Showing or hiding the timer is limited to polling.
                                                  If IsPolling Then MainForm.ToggleCountdown(False)
                                              End Sub))
        End If
    End Sub

    Private Sub PresenterWare_ToggleResponseGrid() Handles _presenterWare.ToggleResponseGrid, _presenterWare.ToggleNonResponseGrid
        _presenterWare.SendACK()
        If _presenterWare.oClient.Authenticated AndAlso MainForm IsNot Nothing Then
            MainForm.Invoke(New MethodInvoker(Sub() MainForm.ToggleResponseGrid(False)))
        End If
    End Sub

    ' The presenter's requests are answered in XML, off the UI thread. After Connect, only an
    ' authenticated presenter gets more than the empty reply; an error still sends what was built.

    ''' <summary>
    ''' A presenter of version 1 ("1" or "1.0") is accepted as Anywhere polling (type 2), with the user name and
    ''' the first baseboard serial number without dots as the id; any other version is denied.
    ''' </summary>
    Private Sub PresenterWare_Connect(ByRef oCommandNode As Xml.XmlNode) Handles _presenterWare.Connect
        Dim oXmlDoc As New Xml.XmlDocument
        If oCommandNode.Attributes("version") IsNot Nothing AndAlso Val(oCommandNode.Attributes("version").Value) = 1 Then
            Dim sId As String = ""
            Try
                Using oSearcher As New Management.ManagementObjectSearcher("Select * From Win32_BaseBoard"), oBoards As Management.ManagementObjectCollection = oSearcher.Get()
                    For Each oBoard As Management.ManagementObject In oBoards
                        sId = Replace(CStr(oBoard("SerialNumber")), ".", "")
                        oBoard.Dispose()
                        Exit For
                    Next
                End Using
            Catch ex As NotImplementedException
                ' Mono has no WMI: the id is the user name alone.
            End Try
            Dim oAccept As Xml.XmlElement = oXmlDoc.CreateElement("accept")
            oAccept.SetAttribute("type", "2")
            oAccept.SetAttribute("version", "1.0")
            oAccept.SetAttribute("id", Environment.UserName & sId)
            oXmlDoc.AppendChild(oAccept)
        Else
            oXmlDoc.AppendChild(oXmlDoc.CreateElement("denied"))
        End If
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>The channels of the RF receivers (an empty list when there are none) and the web session, when there is one.</summary>
    Private Sub PresenterWare_ConnectionRequest() Handles _presenterWare.ConnectionRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oRoot As Xml.XmlNode = oXmlDoc.AppendChild(oXmlDoc.CreateElement("connection"))
        Try
            If _presenterWare.oClient.Authenticated Then
                Dim oChannels As Xml.XmlNode = oRoot.AppendChild(oXmlDoc.CreateElement("channels"))
                For Each oReceiver As TPReceiverInfo In _channelManager.RFReceivers
                    oChannels.AppendChild(oXmlDoc.CreateElement("channel")).InnerText = CStr(oReceiver.Channel)
                Next
                If _responseSource.SessionID <> "" Then oRoot.AppendChild(oXmlDoc.CreateElement("responsewaresession")).InnerText = _responseSource.SessionID
            End If
        Catch ex As Exception
        End Try
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>
    ''' Polling is open only while a question (not a poll test) is polled; response and feedback counts come from the
    ''' session, and with a question list loaded its zero-based index and question count. Each request counts as use.
    ''' </summary>
    Private Sub PresenterWare_StateRequest() Handles _presenterWare.StateRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oState As Xml.XmlElement = oXmlDoc.CreateElement("state")
        oXmlDoc.AppendChild(oState)
        Analytics.PollingSession.usedPresenterWare = True
        Try
            If _presenterWare.oClient.Authenticated Then
                oState.SetAttribute("polling", If(IsPolling AndAlso Not PollTest, "open", "closed"))
                If _session IsNot Nothing Then
                    oState.SetAttribute("response", If(_session.CurrentQuestion Is Nothing, "0", CStr(_session.CurrentQuestion.ResponseCount)))
                    oState.SetAttribute("feedback", If(_session.CurrentQuestion Is Nothing, "0", CStr(_session.UserSubmittedFeedbackCount)))
                    If QuestionList IsNot Nothing Then
                        oState.SetAttribute("index", CStr(TTQuestionInfo.QuestionInfo.Index - 1))
                        oState.SetAttribute("count", CStr(QuestionList.QuestionCount))
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>The titles of the loaded question list's questions, in order.</summary>
    Private Sub PresenterWare_SlideListRequest() Handles _presenterWare.SlideListRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oList As Xml.XmlNode = oXmlDoc.AppendChild(oXmlDoc.CreateElement("slidelist"))
        Try
            If _presenterWare.oClient.Authenticated AndAlso QuestionList IsNot Nothing Then
                For iIndex As Integer = 0 To QuestionList.QuestionCount - 1
                    oList.AppendChild(oXmlDoc.CreateElement("slide")).AppendChild(oXmlDoc.CreateElement("title")).InnerText = QuestionList.Question(iIndex).Text
                Next
            End If
        Catch ex As Exception
        End Try
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>The index counts from 1; a slide whose question the session holds gets an (empty) notes element.</summary>
    Private Sub PresenterWare_SlideRequest(ByRef oCommandNode As Xml.XmlNode) Handles _presenterWare.SlideRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oSlide As Xml.XmlNode = oXmlDoc.AppendChild(oXmlDoc.CreateElement("slide"))
        Try
            If _presenterWare.oClient.Authenticated AndAlso oCommandNode.Attributes("index") IsNot Nothing AndAlso oCommandNode.Attributes("index").Value <> "" Then
                If _session IsNot Nothing AndAlso _session.Question(CInt(Val(oCommandNode.Attributes("index").Value)) - 1) IsNot Nothing Then oSlide.AppendChild(oXmlDoc.CreateElement("notes"))
            End If
        Catch ex As Exception
        End Try
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>
    ''' The answer counts of the current multiple-choice question, in answer order, with the divisor the chart
    ''' setting names; other questions give an empty results element.
    ''' </summary>
    Private Sub PresenterWare_ResultsRequest() Handles _presenterWare.ResultsRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Try
            If _presenterWare.oClient.Authenticated Then
                Dim oRoot As Xml.XmlElement = oXmlDoc.CreateElement("results")
                oXmlDoc.AppendChild(oRoot)
                Dim oQuestion As TTQuestion = If(_session Is Nothing, Nothing, _session.CurrentQuestion)
                If oQuestion IsNot Nothing AndAlso (oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse oQuestion.TPQuestionType = TTQuestionType.MultiResponse) Then
                    Dim oResults As TTResults = oQuestion.GetResults()
                    Select Case Settings.AWResponseDivisor
                        Case TTChart.ITTChartSettings.TTResponseDivisor.Participants
                            oRoot.SetAttribute("divisor", CStr(oResults.Participants))
                        Case TTChart.ITTChartSettings.TTResponseDivisor.Responders
                            oRoot.SetAttribute("divisor", CStr(oResults.Responders))
                        Case TTChart.ITTChartSettings.TTResponseDivisor.Responses
                            oRoot.SetAttribute("divisor", CStr(oResults.Responses))
                    End Select
                    For Each dCount As Double In oResults.GetCounts()
                        oRoot.AppendChild(oXmlDoc.CreateElement("result")).InnerText = CStr(dCount)
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>The presenter's quick-poll menu, with fixed ids: 1 to 9 multiple choice with 2 to 10 answers, 10 short answer, 11 numeric response, 12 essay.</summary>
    Private Sub PresenterWare_AvailableSlidesRequest() Handles _presenterWare.AvailableSlidesRequest
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oSlides As Xml.XmlNode = oXmlDoc.AppendChild(oXmlDoc.CreateElement("availableslides"))
        If _presenterWare.oClient.Authenticated Then
            Dim sTitles As New List(Of String)
            For iAnswers As Integer = 2 To 10
                sTitles.Add(iAnswers & " Answers")
            Next
            sTitles.AddRange({"Short Answer", "Numeric Response", "Essay"})
            For iIndex As Integer = 0 To sTitles.Count - 1
                Dim oSlide As Xml.XmlElement = oXmlDoc.CreateElement("slide")
                oSlide.SetAttribute("id", CStr(iIndex + 1))
                oSlide.AppendChild(oXmlDoc.CreateElement("title")).InnerText = sTitles(iIndex)
                oSlides.AppendChild(oSlide)
            Next
        End If
        _presenterWare.Send(oXmlDoc.InnerXml)
    End Sub

    ''' <summary>The presenter settings reach the listener as they change; the names match in any case.</summary>
    Private Sub Settings_PW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String) Handles _awSettings.PW_PropertyChanged
        Select Case PropertyName.ToUpper
            Case "ENABLEIPADPRESENTER"
                _presenterWare.AcceptData = CBool(PropertyValue)
            Case "IPADPRESENTERPORT"
                _presenterWare.LocalPort = CInt(PropertyValue)
            Case "BONJOURNAME"
                _presenterWare.BonjourName = PropertyValue
        End Select
    End Sub

#End Region

#Region " Session "

    ''' <summary>
    ''' True when the caller may go on: nothing worth saving, the save succeeded, or the user chose
    ''' not to save. False when the user cancels or a save chosen at the prompt fails.
    ''' </summary>
    Public Function CheckForUnsavedData() As Boolean
        If _session Is Nothing OrElse _session.QuestionCount = 0 OrElse Not _session.IsDirty Then Return True
        ' A session whose only question has no responses counts as nothing to save.
        If _session.QuestionCount = 1 AndAlso _session.CurrentQuestion IsNot Nothing AndAlso _session.CurrentQuestion.ResponseCount = 0 Then Return True

        If Settings.AutoSaveSessions Then
            If _session.FileName = "" Then
                _session.FileName = TTDirectory.FreeFileName(Repository.SessionDirectory & If(String.IsNullOrEmpty(_questionListName), Repository.DefaultSessionName(Now), _questionListName & "_" & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-") & ".tpzx"))
            End If
            ' A failed automatic save falls through, so the user is still asked.
            If SaveSession(False) <> DialogResult.Cancel Then Return True
        End If

        Dim frmUnsaved As New frmUnsavedSession
        frmUnsaved.Text = ApplicationName
        Dim oRes As DialogResult = frmUnsaved.ShowDialog(MainForm)
        frmUnsaved.Dispose()
        If oRes = DialogResult.Yes Then
            ' An open question with no responses is removed so it is not stored as an empty result.
            If _session.CurrentQuestion IsNot Nothing AndAlso _session.CurrentQuestion.ResponseCount = 0 Then _session.CurrentQuestion.Remove()
            Return SaveSession(False) <> DialogResult.Cancel
        ElseIf oRes = DialogResult.No Then
            ' Not saving still writes a backup when backups are on, so the results stay recoverable.
            If Settings.BackupSessions Then Repository.SaveBackupSessionFile(_session, Nothing)
        ElseIf oRes = DialogResult.Cancel Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>A session without a file name asks for one; with upload, the grades go to the course first.</summary>
    Public Overrides Function SaveSession(upload As Boolean) As DialogResult
        If _session.FileName = "" Then Return SaveSessionPrompt(upload)
        If upload Then ELLEREN.TurningGradeUpload.UploadGradesAfterSave(_session)
        Dim DR As DialogResult = TurningFileIO.SaveSessionFile(_session, _session.MetaData, _session.FileName, True)
        If DR = DialogResult.OK Then Repository.SecondarySave(_session.FileName)
        Return DR
    End Function

    ''' <summary>Saves under a name the user picks; a new name drops the repository ID and metadata.</summary>
    Public Overrides Function SaveSessionPrompt(upload As Boolean) As DialogResult
        Using oSaveFile As New SaveFileDialog
            oSaveFile.Filter = Repository.SessionFilter
            If _session.FileName = "" Then
                oSaveFile.InitialDirectory = Repository.SessionDirectory
                oSaveFile.FileName = Repository.DefaultSessionName(Now)
            Else
                oSaveFile.InitialDirectory = Path.GetDirectoryName(_session.FileName)
                oSaveFile.FileName = _session.PlainFileName
            End If
            If oSaveFile.ShowDialog(MainForm) = DialogResult.Cancel Then Return DialogResult.Cancel

            _session.RepositoryID = Guid.Empty
            _session.MetaData = Nothing
            _session.FileName = oSaveFile.FileName
        End Using
        Return SaveSession(upload)
    End Function

    ''' <summary>A new session (after the unsaved-data check) with a new backup name; it takes its questions from the loaded list.</summary>
    Public Overrides Sub ResetSession()
        If Not CheckForUnsavedData() Then Return
        SetBackupFile()
        InternalResetSession()
        If QuestionList IsNot Nothing Then
            _session.IsReadOnly = QuestionList.IsReadOnly
            _session.SetQuestionListSource(QuestionList.CopyQuestionListSource())
        End If
        ResetSessionWindows(False)
    End Sub

    ''' <summary>A saved session the user picks replaces the current one (after the unsaved-data check) and polling goes on in it.</summary>
    Public Overrides Sub ContinueSession()
        If Not CheckForUnsavedData() Then Return
        Dim sFile As String
        Using oOpenFile As New OpenFileDialog
            oOpenFile.InitialDirectory = Repository.SessionDirectory
            oOpenFile.Filter = Repository.SessionFilter
            If oOpenFile.ShowDialog(MainForm) = DialogResult.Cancel Then Return
            sFile = oOpenFile.FileName
        End Using

        Dim sWorkingPath As String = Repository.WorkingSessionPath
        TTDirectory.ClearFolder(sWorkingPath)
        Dim oSession As TTSession = TurningFileIO.LoadSessionFile(sFile, sWorkingPath)
        If oSession Is Nothing Then
            Repository.DisplayCorruptedSessionMessage()
            Return
        End If
        Analytics.EndPollingSession(_session)
        Analytics.PollingSession.continued = True
        InternalContinueSession(oSession)
        _responseSource.ParticipantList = _session.ParticipantList
        ResetSessionWindows(True)
    End Sub

    ''' <summary>The grid, the response display and the messaging control follow the new session.</summary>
    Private Sub ResetSessionWindows(ByVal continued As Boolean)
        frmResponseDisplay.SessionContinued = continued
        ResponseGrid.LoadParticipants(_session.ParticipantList)
        If _responseDisplayForm IsNot Nothing AndAlso Not _responseDisplayForm.IsDisposed Then
            _responseDisplayForm.LoadParticipants(_session.ParticipantList)
            _responseDisplayForm.ClearResponseData()
        End If
        If _messageControl IsNot Nothing Then
            If continued Then
                _messageControl.OnContinueSession(_session)
            Else
                _messageControl.OnResetSession(_session)
            End If
        End If
    End Sub

#End Region

End Class
