' Shows the results of a polled question in a window: a bar or pie chart, a short-answer or
' numeric table, an essay word cloud, one of three leaderboards, or a "no results" label. One
' constructor takes a live question and loads it through UpdateData; the other takes ready-made
' axis labels, counts and a divisor and never sets a question. UpdateData reads the question's
' results into the shared fields m_oAxisLabels, m_oElements, m_oDivisor and m_CorrectValue, then
' calls DisplayControls, which picks the panels and enables controls based on the LeaderBoard
' mode, the question type, the polling state and edit mode. For single- and multi-response
' questions UpdateData then calls UpdateLinkedQuestions, which fills the comparison combo. It also
' stores the question and linked question in LastState so the same link can be selected again
' later.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Turning.ResponseGrids
Imports System.Math
Imports Turning.TTMessaging

Imports System.Drawing.Drawing2D
Imports SyraTix.SyraTix

Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTSessionViewer

    Private oZeroPoint As New System.Drawing.Point(0, 0)
    Private oSeriesPaths As New System.Collections.Generic.List(Of System.Drawing.Rectangle)

    ''' <summary>
    ''' Denominator for the chart values. UpdateData sets it from oRes.Denominator using the
    ''' configured response divisor, and the array constructor takes it as an argument. The question
    ''' constructor sets it to 0 before calling UpdateData, so it stays 0 if the question has no
    ''' results.
    ''' </summary>
    Private m_oDivisor As Integer = 0

#Region "Correct Answer stuff"

#End Region

    Private eResultType As iTTTPAWSettings.TTResultsDisplay


#Region "FIBNumeric"

    ''' <summary>
    ''' VB array bounds are upper bounds, so each of these label arrays has seven slots, indices 0
    ''' to 6.
    ''' </summary>
    Private oAnswerLabels(6) As Windows.Forms.Label
    Private oCountLabels(6) As Windows.Forms.Label

#End Region


    ''' <summary>
    ''' Builds the window for a live question. The placeholder arrays and zero divisor are set
    ''' before DisplayControls and UpdateData run, so the chart fields are never Nothing even when
    ''' the question has no results. DisplayControls runs here before any data is loaded. UpdateData
    ''' runs it again when the question returns results.
    ''' </summary>
    Public Sub New(ByVal settings As iTTTPAWSettings, ByVal oQuestion As Lorvonia.TTSessionLibrary.ITTQuestion)
        Me.InitializeComponent()
        m_Settings = settings

        ' Gives a one-slot label array holding an empty string and a one-slot element array, which
        ' defaults to 0.
        ReDim m_oAxisLabels(0)
        m_oAxisLabels(0) = ""
        ReDim m_oElements(0)
        m_oDivisor = 0

        cmsRightClick.Enabled = False
        DisplayControls()
        ' Sets a provisional title. UpdateData replaces it with the question title when results
        ' exist, or with the product name when the question is Nothing.
        If Not AnyWhereControllerModule.AnywhereObject Is Nothing Then
            Me.Text = My.Application.Info.ProductName
        End If
        UpdateData(oQuestion)

        cmsChangeDisplay.Renderer = New CYVIRO.TPMenuRenderer
        cmsRightClick.Renderer = New CYVIRO.TPMenuRenderer
        cmsToggle.Renderer = New CYVIRO.TPMenuRenderer

        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Builds the window from precomputed data with no question object. The arrays are stored as
    ''' references, so later changes the caller makes to them are seen here. The title comes from
    ''' the given question title after special characters are replaced.
    ''' </summary>
    Public Sub New(ByVal settings As iTTTPAWSettings, ByVal oAxisLabels() As String, ByVal oElements() As Double, iDivisor As Integer, ByVal sQuestionTitle As String)

        Me.InitializeComponent()
        m_Settings = settings

        m_oAxisLabels = oAxisLabels
        m_oElements = oElements
        m_oDivisor = iDivisor
        m_oQuestionTitle = sQuestionTitle

        Me.Text = Common.ReplaceSpecialChars(sQuestionTitle)

        cmsRightClick.Enabled = True
        DisplayControls()

        cmsChangeDisplay.Renderer = New CYVIRO.TPMenuRenderer
        cmsRightClick.Renderer = New CYVIRO.TPMenuRenderer
        cmsToggle.Renderer = New CYVIRO.TPMenuRenderer

        Me.BringToFront()
    End Sub


    ''' <summary>
    ''' Toggles between chart/figure views
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ToggleChart()
        ' Requires AnyWhereControllerModule.AnywhereObject to be set. The method only acts when
        ' polling is closed; otherwise the call does nothing.
        If AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Closed Then
            ' KeepChartOpen is set before Show, and only on the show path. Hiding leaves the flag
            ' as it is.
            If Not Me.Visible Then
                KeepChartOpen = True
                Me.Show()
            Else
                Me.Hide()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Last scale factor WinForms passed to ScaleControl during auto-scaling. It stays (1,1) until
    ''' the framework scales the form.
    ''' </summary>
    Private _scaleFactor As SizeF = New SizeF(1, 1)
    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    ''' <summary>
    ''' Sets panel visibility, enabled states and the title from the current LeaderBoard mode. In
    ''' the None mode it branches on the question type and, for charts, on the link selection,
    ''' polling state and edit mode. The session-editor block at the end overrides every branch, so
    ''' it must stay after the Select.
    ''' </summary>
    Public Sub DisplayControls()

        ' The demographics menu is rebuilt on every call when demographics exist, not only once at
        ' start-up.
        If HasDemographics() Then
            PopulateDemographicsMenu()
        End If

        Select Case LeaderBoard

            Case TPLeaderBoard.None
                If m_oQuestion IsNot Nothing Then
                    Dim sText As String = m_oQuestion.Text
                    If sText = "" Then
                        sText = m_oQuestion.Base.EmptyQuestionText
                    End If

                    Me.Text = Common.ReplaceSpecialChars(Common.DisplayString(My.Resources.Localization.ResultsFor, sText))
                ElseIf Not AnyWhereControllerModule.AnywhereObject Is Nothing Then
                    Me.Text = My.Application.Info.ProductName
                End If
                mnuNone.Checked = True
                mnuTeamLeaderboard.Checked = False
                mnuFastestResponders.Checked = False
                mnuPartLeaderBoard.Checked = False

                If m_oQuestion IsNot Nothing Then
                    ' Short-answer and numeric questions use the table panel. Its correct-answer
                    ' data pane appears only when the question uses the correct-answer indicator.
                    If m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer OrElse m_oQuestion.TPQuestionType = TTQuestionType.Numeric Then ' FIB Numeric
                        pnlChart.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlEssayCloud.Visible = False
                        pnlFIBNumericMain.Visible = True
                        If m_oQuestion.Base.UseCorrectAnswerIndicator Then
                            pnlFIBNumericData.Visible = True
                        Else
                            pnlFIBNumericData.Visible = False
                        End If
                        lblNoResults.Visible = False
                        lblNoResults.SendToBack()
                        cmsRightClick.Enabled = False
                        cmsToggle.Enabled = True

                        ' Changing the display is blocked while polling is open. When no
                        ' controller object exists, it is allowed.
                        If Not AnyWhereControllerModule.AnywhereObject Is Nothing AndAlso AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Open Then

                            btnChangeDisplay.Enabled = False

                        Else
                            btnChangeDisplay.Enabled = True

                        End If
                        btnEditMode.Visible = True
                        lblChartToggle.Visible = False
                        btnToggle.Visible = True
                        m_CanToggleResultType = True

                        pnlDemographics.Visible = False
                        cboLink.Visible = False
                        lblComparative.Visible = False
                        btnEditMode.Enabled = False
                        ' Resets the result display to the settings default each time this branch
                        ' runs, so an earlier toggle does not survive a later DisplayControls
                        ' call.
                        eResultsDisplay = m_Settings.DefaultResultsDisplay
                        SetFIBNumericDisplayControls()

                        UpdateText()

                    ElseIf m_oQuestion.TPQuestionType = TTQuestionType.Matching Then ' Matching

                        ' Matching questions use the chart panel with every toggle and menu
                        ' disabled. UpdateData draws the hot-spot image into that panel.
                        pnlFIBNumericMain.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlChart.Visible = True
                        lblNoResults.Visible = False
                        lblNoResults.SendToBack()
                        cmsRightClick.Enabled = False
                        cmsToggle.Enabled = False
                        btnChangeDisplay.Enabled = False
                        btnEditMode.Visible = False
                        btnToggle.Enabled = False
                        lblChartToggle.Visible = False
                        btnToggle.Visible = False
                        m_CanToggleResultType = False
                        pnlDemographics.Visible = False
                        cboLink.Visible = False
                        lblComparative.Visible = False

                    ElseIf m_oQuestion.TPQuestionType = TTQuestionType.Essay Then ' Essay

                        pnlFIBNumericMain.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlChart.Visible = False
                        pnlEssayCloud.Visible = True
                        lblNoResults.Visible = False
                        ' The word-count button appears only in debug mode. UpdateData hides it
                        ' first on every update, so it shows only when this branch runs.
                        If Turning.Repository.TTConfig.DebugMode Then
                            btnShowWordCount.Visible = True
                        End If
                        DisplayEssayWordCloud()
                        pnlEssayCloud.BringToFront()

                        cmsRightClick.Enabled = False
                        cmsToggle.Enabled = False
                        If Not AnyWhereControllerModule.AnywhereObject Is Nothing AndAlso AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Open Then

                            btnChangeDisplay.Enabled = False

                        Else
                            btnChangeDisplay.Enabled = True

                        End If
                        btnEditMode.Visible = False
                        lblChartToggle.Visible = False
                        btnToggle.Visible = False
                        m_CanToggleResultType = False
                        pnlDemographics.Visible = False
                        cboLink.Visible = False
                        lblComparative.Visible = False

                    Else ' Chart or PieChart
                        ' Covers every other question type, such as single and multi response,
                        ' drawn as a bar or pie chart.
                        pnlFIBNumericMain.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlDemographics.Visible = False
                        pnlEssayCloud.Visible = False
                        pnlChart.Visible = True
                        lblNoResults.Visible = False
                        lblNoResults.SendToBack()

                        ' SelectedIndex 0 is the "None" item UpdateLinkedQuestions adds first, and
                        ' -1 means the combo is empty or nothing is selected. Either one means no
                        ' comparison is active. The inner If then handles three states in priority
                        ' order: polling open, edit mode, then idle.
                        If cboLink.SelectedIndex = 0 OrElse cboLink.SelectedIndex = -1 Then ' Linked dropdown shows 'None (Display Only)' option
                            cmsToggle.Enabled = True
                            cmsRightClick.Enabled = True
                            If Not AnyWhereControllerModule.AnywhereObject Is Nothing AndAlso AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Open Then
                                btnEditMode.Enabled = False
                                btnChangeDisplay.Enabled = False
                                btnToggle.Enabled = True
                                m_CanToggleResultType = True
                                btnEditMode.Selected = False
                                lblComparative.Visible = True
                                cboLink.Enabled = False

                            ElseIf m_bEditMode Then

                                btnChangeDisplay.Enabled = False
                                btnToggle.Enabled = False
                                m_CanToggleResultType = False
                                cboLink.Visible = False
                                lblComparative.Visible = False

                            Else

                                ' Edit mode is offered only for a question without group
                                ' assignment, with a controller present, and only when that
                                ' controller reports the current question as writable.
                                If Not m_oQuestion.Base.GroupAssignment AndAlso Not AnyWhereControllerModule.AnywhereObject Is Nothing AndAlso AnyWhereControllerModule.AnywhereObject.IsCurrentQuestionReadOnly = False Then
                                    btnEditMode.Enabled = True
                                Else
                                    btnEditMode.Enabled = False
                                End If
                                btnChangeDisplay.Enabled = True
                                btnEditMode.Selected = False
                                cboLink.Visible = True
                                lblComparative.Visible = True

                            End If

                            btnToggle.Visible = True
                            m_CanToggleResultType = True
                            btnEditMode.Visible = True

                        Else
                            ' A comparison question is selected. The chart can only be toggled,
                            ' and editing, changing the display and the right-click menu are all
                            ' locked.
                            cmsToggle.Enabled = True
                            cmsRightClick.Enabled = False
                            btnEditMode.Enabled = False
                            btnChangeDisplay.Enabled = False
                            btnToggle.Enabled = True
                            m_CanToggleResultType = True
                            btnEditMode.Selected = False

                        End If
                    End If

                Else
                    ' With no question, every data panel is hidden and the "no results" label is
                    ' shown on top.
                    pnlChart.Visible = False
                    pnlFIBNumericMain.Visible = False
                    pnlLeaderBoard.Visible = False
                    pnlEssayCloud.Visible = False
                    lblNoResults.Visible = True
                    lblNoResults.BringToFront()
                    cmsRightClick.Enabled = False
                    cmsToggle.Enabled = False
                    btnEditMode.Visible = False
                    lblChartToggle.Visible = False
                    btnToggle.Visible = False
                    m_CanToggleResultType = False
                    pnlDemographics.Visible = False
                    cboLink.Visible = False
                    lblComparative.Visible = False
                End If

            ' Each leaderboard mode sets a localized title, checks exactly one leaderboard menu
            ' item, hides the chart, table and essay panels, and brings the leaderboard panel to
            ' the front.
            Case TPLeaderBoard.TeamLeaderBoard
                Me.Text = My.Resources.Localization.TeamLeaderboard
                mnuNone.Checked = False
                mnuTeamLeaderboard.Checked = True
                mnuFastestResponders.Checked = False
                mnuPartLeaderBoard.Checked = False
                btnShowWordCount.Visible = False
                pnlChart.Visible = False
                pnlFIBNumericTable.Visible = False
                pnlEssayCloud.Visible = False
                pnlLeaderBoard.Visible = True
                pnlLeaderBoard.BringToFront()
                btnToggle.Visible = False
                m_CanToggleResultType = False
                btnEditMode.Visible = False
                pnlDemographics.Visible = False
                lblChartToggle.Visible = False
                cboLink.Visible = False
                lblComparative.Visible = False

            Case TPLeaderBoard.ParticipantLeaderBoard

                Me.Text = My.Resources.Localization.ParticipantLeaderboard
                mnuNone.Checked = False
                mnuTeamLeaderboard.Checked = False
                mnuFastestResponders.Checked = False
                mnuPartLeaderBoard.Checked = True
                btnShowWordCount.Visible = False
                pnlChart.Visible = False
                pnlFIBNumericTable.Visible = False
                pnlEssayCloud.Visible = False
                pnlLeaderBoard.Visible = True
                pnlLeaderBoard.BringToFront()
                mnuPartLeaderBoard.Checked = True
                btnToggle.Visible = False
                m_CanToggleResultType = False
                btnEditMode.Visible = False
                pnlDemographics.Visible = False
                lblChartToggle.Visible = False
                cboLink.Visible = False
                lblComparative.Visible = False


            Case TPLeaderBoard.FastestResponders
                Me.Text = My.Resources.Localization.FastestResponder
                mnuNone.Checked = False
                mnuTeamLeaderboard.Checked = False
                mnuFastestResponders.Checked = True
                mnuPartLeaderBoard.Checked = False
                btnShowWordCount.Visible = False
                pnlChart.Visible = False
                pnlFIBNumericTable.Visible = False
                pnlEssayCloud.Visible = False
                pnlLeaderBoard.Visible = True
                pnlLeaderBoard.BringToFront()
                mnuFastestResponders.Checked = True
                btnToggle.Visible = False
                m_CanToggleResultType = False
                btnEditMode.Visible = False
                pnlDemographics.Visible = False
                lblChartToggle.Visible = False
                cboLink.Visible = False
                lblComparative.Visible = False

        End Select

        ' Session-editor mode always hides the comparison controls and disables display changes
        ' and editing, whatever the branch above set.
        If m_IsSessionEditor Then
            lblComparative.Visible = False
            cboLink.Visible = False
            btnChangeDisplay.Enabled = False
            btnEditMode.Enabled = False
            lblChartToggle.Visible = False
        End If

    End Sub

    Private Sub frmResults_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Pressing Escape closes the results window.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets the dropdown values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetLinkComboIndex()
        ' Index 0 is the "None" entry. The guard avoids setting an index on an empty combo, which
        ' would throw.
        If cboLink.Items.Count > 0 Then
            cboLink.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Updates the data in the list and the chart, based on selected question.
    ''' </summary>
    ''' <param name="oQuestion"></param>
    ''' <param name="oPartList">Generally null, unless this method was called from the ParticipantsChanged method of the PowerpointViewer</param>
    ''' <remarks></remarks>
    Public Sub UpdateData(ByVal oQuestion As ITTQuestion, Optional ByVal oPartList As List(Of TTParticipant) = Nothing, Optional ByVal bUpdateLinkedQuestions As Boolean = True)
        ' Hidden first on every update. DisplayControls shows it again only for essay questions in
        ' debug mode.
        btnShowWordCount.Visible = False
        If Not oQuestion Is Nothing Then

            ' A different question clears the linked comparison. Reloading the same question keeps
            ' it.
            If Not m_oQuestion Is oQuestion Then
                m_oLinkedQuestion = Nothing
            End If
            m_oQuestion = oQuestion

            Dim oRes As TTResults
            ' When a participant list is given, results are computed from the base question for
            ' that subset. Otherwise the question's own result set is used.
            If Not oPartList Is Nothing Then
                oRes = m_oQuestion.Base.GetResults(oPartList)
            Else
                oRes = m_oQuestion.GetResults()
            End If

            If Not oRes Is Nothing Then

                ' Short-answer and numeric questions skip this step. Their labels and counts are
                ' filled further down from a reduced result set.
                If m_oQuestion.TPQuestionType <> TTQuestionType.ShortAnswer AndAlso m_oQuestion.TPQuestionType <> TTQuestionType.Numeric Then

                    If m_Settings.AWChartLabelFormat = TTChart.ITTChartSettings.LabelFormat.Number Then

                        ' In Number label format, single- and multi-response questions use bullet
                        ' labels, one per result. For example, 4 results give an array with
                        ' indices 0 to 3 holding GetBullet(0) to GetBullet(3). Other types fall
                        ' back to the answer texts.
                        If m_oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse m_oQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
                            Dim mcq = CType(m_oQuestion.Base, MultiChoiceQuestion)
                            ReDim m_oAxisLabels(oRes.Results.Count - 1)
                            For i As Integer = 0 To oRes.Results.Count - 1
                                m_oAxisLabels(i) = mcq.GetBullet(i)
                            Next
                        Else
                            m_oAxisLabels = oRes.GetAnswers
                        End If
                    Else
                        m_oAxisLabels = oRes.GetAnswers
                    End If

                    m_oElements = oRes.GetCounts()
                End If

                ' The divisor is recomputed for every question type with results, including the
                ' table types.
                m_oDivisor = oRes.Denominator(m_Settings.AWResponseDivisor)

                If m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
                    If Not oCorrectValueDescription Is Nothing Then oCorrectValueDescription.Text = My.Resources.Localization.KeywordsColon
                    Dim fib = CType(m_oQuestion.Base, ShortAnswerQuestion)
                    ' The array is sized KeywordCount - 1. With no keywords this is Dim
                    ' oKeywords(-1), an empty array, so Join returns "" and the match count is
                    ' cleared instead of computed.
                    Dim oKeywords(fib.KeywordCount - 1) As String
                    For i As Integer = 0 To fib.KeywordCount - 1
                        oKeywords(i) = fib.Keywords(i)
                    Next
                    m_CorrectValue = Join(oKeywords, "; ")
                    If m_CorrectValue <> "" Then
                        m_MatchCount = fib.GetMatchCount(oRes)
                    Else
                        m_MatchCount = ""
                    End If
                ElseIf m_oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                    If Not oCorrectValueDescription Is Nothing Then oCorrectValueDescription.Text = My.Resources.Localization.ValueColon
                    Dim nrq = CType(m_oQuestion.Base, NumericResponseQuestion)
                    ' Builds the correct-value text from the value type. For example, an
                    ' acceptable value of 5 with range 3 to 7 gives "5" for CorrectOnly, "{3,7}"
                    ' for RangeOnly and "5, {3,7}" for CorrectAndRange. Any other type gives "",
                    ' which skips the match count.
                    Select Case nrq.NumericValueType
                        Case NumericResponseValueType.CorrectOnly
                            m_CorrectValue = nrq.AcceptableValue
                        Case NumericResponseValueType.RangeOnly
                            m_CorrectValue = "{" & nrq.MinimumValue & "," & nrq.MaximumValue & "}"
                        Case NumericResponseValueType.CorrectAndRange
                            m_CorrectValue = nrq.AcceptableValue & ", {" & nrq.MinimumValue & "," & nrq.MaximumValue & "}"
                        Case Else
                            m_CorrectValue = ""
                    End Select
                    If m_CorrectValue <> "" Then
                        m_MatchCount = nrq.GetMatchCount(oRes)
                    Else
                        m_MatchCount = ""
                    End If
                ElseIf m_oQuestion.TPQuestionType = TTQuestionType.Matching Then
                    ' Matching results are drawn as a hot-spot image on the chart panel, not as
                    ' bars.
                    DrawHotSpot(pnlChart)
                End If

                ' Short-answer and numeric tables take their labels and counts from the result set
                ' returned by ShowTopResults with a limit of 6. This replaces anything set for
                ' them earlier in this method.
                If m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Or m_oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                    Dim oFIBNumericRes As TTResults = oRes.ShowTopResults(6, True)
                    m_oAxisLabels = oFIBNumericRes.GetAnswers()
                    m_oElements = oFIBNumericRes.GetCounts()
                End If


                ' Falls back to the question's empty-question text so the title never shows a
                ' blank question.
                Dim sText As String = m_oQuestion.Text
                If sText = "" Then
                    sText = m_oQuestion.Base.EmptyQuestionText
                End If
                Me.Text = Common.ReplaceSpecialChars(Common.DisplayString(My.Resources.Localization.ResultsFor, sText))

                ' Syncs the value-format menu check marks with the settings. A format not listed
                ' here leaves the menu as it is.
                Select Case m_Settings.AWChartValueFormat
                    Case TTChart.ITTChartSettings.DataValueFormat.Number
                        CheckAbsoluteCountToolStripMenuItem()
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentNoDec
                        CheckPercentageNoDecimalPlacesToolStripMenuItem()
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentOneDec
                        CheckPercentageOneDecimalPlaceToolStripMenuItem()
                    Case TTChart.ITTChartSettings.DataValueFormat.PercentTwoDec
                        CheckPercentageTwoDecimalPlacesToolStripMenuItem()
                End Select

                ' When a participant list is given, the current panel layout is kept and only the
                ' data changes.
                If oPartList Is Nothing Then
                    Me.DisplayControls()
                End If

                ' Only single- and multi-response questions can be compared. Passing False for
                ' bUpdateLinkedQuestions keeps the combo's current items and selection. Any other
                ' type drops the link.
                If m_oQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse m_oQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
                    If bUpdateLinkedQuestions = True Then
                        UpdateLinkedQuestions(oQuestion)
                    End If
                Else
                    m_oLinkedQuestion = Nothing
                End If

                ' Refresh runs only on a live form, and any exception it raises is swallowed so a
                ' drawing failure does not end the update.
                Try
                    If Not Me.IsDisposed Then
                        Me.Refresh()
                    End If
                Catch

                End Try

            End If

            ' Fastest responders needs participant identities, so the menu item is disabled for
            ' anonymous questions. This runs even when the question returned no results.
            If oQuestion.Base.Anonymous Then
                mnuFastestResponders.Enabled = False
            Else
                mnuFastestResponders.Enabled = True
            End If


            ' Stores what is shown now. When the same question is shown again,
            ' UpdateLinkedQuestions uses this to select the same comparison.
            LastState.oLastQuestion = m_oQuestion
            LastState.oLinkedQuestion = m_oLinkedQuestion
        Else
            ' With no question, the stored state is cleared and the window falls back to the empty
            ' chart with the "no results" label on top.
            m_oQuestion = Nothing
            Me.Text = My.Application.Info.ProductName

            LastState.oLastQuestion = Nothing
            LastState.oLinkedQuestion = Nothing

            mnuTeamLeaderboard.Checked = False
            mnuFastestResponders.Checked = False
            mnuPartLeaderBoard.Checked = False
            mnuNone.Checked = True
            pnlChart.Visible = True ' Chart by Default
            pnlFIBNumericTable.Visible = False
            pnlLeaderBoard.Visible = False
            cmsRightClick.Enabled = False
            cmsToggle.Enabled = False
            lblNoResults.Visible = True
            btnEditMode.Visible = False
            lblChartToggle.Visible = False
            btnToggle.Visible = False
            m_CanToggleResultType = False
            btnChangeDisplay.Enabled = True
            cboLink.Enabled = False
            lblNoResults.BringToFront()
        End If


    End Sub

    Private Sub UpdateLinkedQuestions(ByVal oQuestion As ITTQuestion)
        ' The combo starts disabled and is enabled again only at the end. While polling is open,
        ' the link is dropped and the existing combo items are left untouched.
        cboLink.Enabled = False
        If Not AnyWhereControllerModule.AnywhereObject Is Nothing AndAlso AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Open Then
            m_oLinkedQuestion = Nothing
            Exit Sub
        End If

        Dim sLabel As String
        ' The first item pairs the localized "None" text with a Nothing question. DisplayMember
        ' and ValueMember bind to the Text and Question members of each item.
        Dim oDefault As New MyComboItem(My.Resources.Localization.NoneParen, Nothing)
        cboLink.Items.Clear()
        cboLink.Items.Add(oDefault)
        cboLink.DisplayMember = "Text"
        cboLink.ValueMember = "Question"
        Dim oItem As MyComboItem
        Dim oDefaultToSelect As MyComboItem = Nothing

        ' Candidates are the sibling single- and multi-response questions under the same parent,
        ' excluding the question being shown.
        For i As Integer = 0 To oQuestion.Base.Parent.QuestionCount - 1
            Dim oCurrentQuestion = oQuestion.Base.Parent.Question(i)
            If oCurrentQuestion.TPQuestionType = TTQuestionType.SingleResponse OrElse oCurrentQuestion.TPQuestionType = TTQuestionType.MultiResponse Then
                If Not oCurrentQuestion Is m_oQuestion Then

                    sLabel = Common.ReplaceSpecialChars(oCurrentQuestion.Text)

                    If sLabel = "" Then
                        sLabel = oCurrentQuestion.EmptyQuestionText
                    End If
                    oItem = New MyComboItem(sLabel, oCurrentQuestion)
                    cboLink.Items.Add(oItem)
                    ' Restores the previous comparison only when this is the same question as last
                    ' time and the sibling matches the stored linked question.
                    If m_oQuestion Is LastState.oLastQuestion AndAlso oCurrentQuestion Is LastState.oLinkedQuestion Then
                        oDefaultToSelect = oItem
                    End If
                End If
            End If
        Next

        ' If the list holds only the "None" item, the combo stays disabled with its selection
        ' unchanged. Otherwise an item is selected and the combo is enabled, except in edit mode.
        If cboLink.Items.Count > 1 Then

            If oDefaultToSelect Is Nothing Then
                cboLink.SelectedIndex = 0 'None(Display Only)
            Else
                cboLink.SelectedItem = oDefaultToSelect
            End If
            If Not m_bEditMode Then
                cboLink.Enabled = True
            End If

        End If


    End Sub


End Class
