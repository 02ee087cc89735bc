' Builds and refreshes the results form's extra views: the two-block leaderboard grid, the
' demographic filter menu, the chart/table/word-cloud switch for fill-in and numeric questions,
' and word clouds for short-answer and essay responses. Polling callbacks drive the refreshes. A
' closed poll updates the data and may show the form, and an opened poll hides it. Each received
' or cleared response re-arms tmrLiveResults, so one tick turns a burst of responses into a single
' UpdateData call. Demographic navigation keeps iSelectedDemographic as an index into
' cmsDemographics, where entry 0 means no filter.
Imports Microsoft.VisualBasic.CallType
Imports Lorvonia.TTSessionLibrary
Imports System.ComponentModel

Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements TTPollingController.ITTPollingViewer, TTPollingController.ITTSessionViewer

    ''' <summary>
    ''' Holds a last-question and a linked-question reference, both reset to Nothing by the
    ''' constructor.
    ''' </summary>
    Private Class frmResultsLastState
        Public oLastQuestion As ITTQuestion
        Public oLinkedQuestion As ITTQuestion

        Public Sub New()
            oLastQuestion = Nothing
            oLinkedQuestion = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a display text with a question; both are set once in the constructor and exposed only
    ''' through read-only properties.
    ''' </summary>
    Private Class MyComboItem
        Private sText As String
        Private oQuestion As ITTQuestion

        Public Sub New(ByVal Text As String, ByVal Question As ITTQuestion)
            sText = Text
            oQuestion = Question
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return sText
            End Get
        End Property

        Public ReadOnly Property Question() As ITTQuestion
            Get
                Return oQuestion
            End Get
        End Property

    End Class

    ''' <summary>
    ''' None is the first member, so it is also the enum's default (zero) value.
    ''' </summary>
    Public Enum TPLeaderBoard
        None
        TeamLeaderBoard
        ParticipantLeaderBoard
        FastestResponders

    End Enum

    ''' <summary>
    ''' Takes the session-wide team leaderboard when team scores are calculated per SESSION and the
    ''' current question's leaderboard otherwise, passing the configured display count and inclusion
    ''' flags. Rows are filled in result order, and each score is formatted with two decimals (12.5
    ''' becomes "12.50"). A position with no matching cell in the table is skipped by
    ''' PopulateLeaderBoardItem.
    ''' </summary>
    Private Sub PopulateTeamLeaderBoard()
        Dim res As TTResults = Nothing
        Dim i As Integer = 0

        Turning.Repository.Analytics.PollingSession.used_team_scoring = True

        If m_Settings.ScoreCalculation_TeamScores = iTTTPAWSettings.TTScoreCalculation.SESSION Then
            res = AnyWhereControllerModule.AnywhereObject.CurrentSession.GetTeamLeaderboard(m_Settings.TeamDisplayCount, m_Settings.IncludeTeamPointsLessThanOne, m_Settings.IncludeNonResponders)
        Else
            res = AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.GetTeamLeaderboard(m_Settings.TeamDisplayCount, m_Settings.IncludeTeamPointsLessThanOne, m_Settings.IncludeNonResponders)
        End If

        'empty the table
        ClearLeaderBoardTable()

        For Each oTeamResult As TTResult In res.Results

            PopulateLeaderBoardItem(i, oTeamResult.Count.ToString("0.00"), oTeamResult.Name)
            i += 1

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds every leaderboard cell after ClearLeaderBoard. Each item gets two panels, a score
    ''' cell and a name cell. Items 0 to 9 fill rows 0 to 9 in columns 0 and 1. From the eleventh
    ''' item the row wraps to 0 and the pair moves to columns 4 and 5; for example, iCount 10 lands
    ''' in row 0, column 4.
    ''' </summary>
    Private Sub ClearLeaderBoardTable()
        ClearLeaderBoard()

        Dim iRow As Integer = 0
        Dim iCol As Integer = 0
        Dim evenRow = False

        For iCount As Integer = 0 To (kMaxLeaderboardTableItems - 1)
            If iRow > 9 Then
                iRow = 0
                iCol = 4
            End If
            ' True for odd row indexes, so rows 1, 3, 5 and so on get the WhiteSmoke shading and
            ' the others stay white.
            evenRow = (iRow Mod 2 <> 0)
            pnlLeaderBoard.Controls.Add(GenerateLeaderBoardPanel(evenRow), iCol, iRow)
            pnlLeaderBoard.Controls.Add(GenerateLeaderBoardPanel(evenRow), iCol + 1, iRow)
            iRow += 1
        Next

    End Sub

    ''' <summary>
    ''' Returns a panel that fills its cell and holds exactly one docked label.
    ''' PopulateLeaderBoardItem depends on that label being Controls(0). Long text is cut with an
    ''' ellipsis, and the font comes from the table font setting.
    ''' </summary>
    Private Function GenerateLeaderBoardPanel(isEvenRow As Boolean) As Panel
        Dim lblLeaderBoardItem As Label
        Dim pnlLeaderBoardItem As Panel

        pnlLeaderBoardItem = New Panel
        pnlLeaderBoardItem.Dock = DockStyle.Fill
        lblLeaderBoardItem = New Label
        'disable mnemonics so that an item named "&" can be displayed properly
        lblLeaderBoardItem.UseMnemonic = False
        lblLeaderBoardItem.AutoEllipsis = True
        lblLeaderBoardItem.Dock = DockStyle.Fill
        lblLeaderBoardItem.TextAlign = ContentAlignment.MiddleLeft
        lblLeaderBoardItem.Font = m_Settings.TableFont

        If isEvenRow Then
            pnlLeaderBoardItem.BackColor = Color.WhiteSmoke
        Else
            pnlLeaderBoardItem.BackColor = Color.White
        End If

        pnlLeaderBoardItem.Controls.Add(lblLeaderBoardItem)
        Return pnlLeaderBoardItem
    End Function

    ''' <summary>
    ''' Maps a zero-based leaderboard position to the same cells ClearLeaderBoardTable created. For
    ''' example, pos 12 becomes row 2, with the score in column 4 and the name in column 5, and pos
    ''' 3 becomes row 3 in columns 0 and 1.
    ''' </summary>
    Private Sub PopulateLeaderBoardItem(ByVal pos As Integer, ByVal data As String, ByVal id As String)
        Dim i As Integer = 0
        Dim iCol As Integer = 0
        Dim leaderBoardPnl As Panel
        Dim leaderBoardIdPnl As Panel
        Dim leaderBoardLbl As Label
        Dim leaderBoardIdLbl As Label

        If pos > 9 Then
            i = pos - 10
            iCol = 4
        Else
            iCol = 0
            i = pos
        End If

        ' GetControlFromPosition returns Nothing for an empty cell, so positions beyond the built
        ' table fall through without writing anything.
        leaderBoardPnl = pnlLeaderBoard.GetControlFromPosition(iCol, i)
        leaderBoardIdPnl = pnlLeaderBoard.GetControlFromPosition(iCol + 1, i)

        If Not IsNothing(leaderBoardPnl) And Not IsNothing(leaderBoardIdPnl) Then
            ' The first child of each cell panel is the label added by GenerateLeaderBoardPanel.
            leaderBoardLbl = leaderBoardPnl.Controls.Item(0)
            leaderBoardIdLbl = leaderBoardIdPnl.Controls.Item(0)

            If Not IsNothing(leaderBoardLbl) And Not IsNothing(leaderBoardIdLbl) Then
                leaderBoardLbl.Text = data
                leaderBoardIdLbl.Text = id
            End If

        End If

    End Sub

    Private Sub cboLink_VisibleChanged(sender As Object, e As EventArgs) Handles cboLink.VisibleChanged
        ' Keeps the comparative caption shown exactly when the link combo is shown.
        lblComparative.Visible = cboLink.Visible
    End Sub

    Private Sub frmResults_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Me.Activate()
        End If
        'If we're closing the chart, we probably want to reset this shared variable to False so the user 
        'doesn't see the chart if they skip to another other than the next question in the list.
        If Not Me.Visible Then
            KeepChartOpen = False
        End If
        ' The controller object may not exist yet, so it is checked before being told about the
        ' new visibility.
        If (AnyWhereControllerModule.AnywhereObject IsNot Nothing) Then
            AnyWhereControllerModule.AnywhereObject.FormVisibilityChanged(Me, Me.Visible)
        End If
    End Sub

    Private Sub btnToggleMenu_Click(sender As System.Object, e As System.EventArgs) Handles btnToggleMenu.Click
        ' Inverts the stored DisplayChartMenu setting rather than the panel's visibility, so the
        ' persisted setting decides the toggle.
        ToggleMenu(Not m_Settings.DisplayChartMenu)
    End Sub

    Private Sub ToggleMenu(showMenu As Boolean)
        If showMenu Then
            pnlMenuContent.Visible = True
            ' Expanded height is 88 scaled units; at a scale of 1.5 that is 132 pixels.
            pnlMenu.Height = 88 * _scaleFactor.Height
            btnToggleMenu.Image = My.Resources.windowShadeDown
            m_Settings.DisplayChartMenu = True
        Else
            pnlMenuContent.Visible = False
            ' Collapsed height is btnToggle's height minus 10 scaled units; with a 40-pixel button
            ' and scale 1.5 this gives 25.
            pnlMenu.Height = btnToggle.Height - 10 * _scaleFactor.Height
            btnToggleMenu.Image = My.Resources.windowShadeUp
            m_Settings.DisplayChartMenu = False
        End If
    End Sub

    ''' <summary>
    ''' True only for single- or multi-response questions that are not group assignments and whose
    ''' participant list reports demographics. The cast treats Base as a MultiChoiceQuestion for
    ''' those two types.
    ''' </summary>
    Private Function HasDemographics() As Boolean
        If m_oQuestion IsNot Nothing AndAlso (m_oQuestion.TPQuestionType = TTQuestionType.SingleResponse Or _
          m_oQuestion.TPQuestionType = TTQuestionType.MultiResponse) Then

            If CType(m_oQuestion.Base, Lorvonia.TTSessionLibrary.MultiChoiceQuestion).GroupAssignment Then
                Return False
            Else
                Return ((m_oQuestion.Base.Parent.ParticipantList.HasDemographics))
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Wired to every menu item through AddressOf in PopulateDemographicsMenu; the sender is the
    ''' clicked item.
    ''' </summary>
    Private Sub Demographic_Click(sender As Object, e As EventArgs)
        Dim mi As ToolStripMenuItem = sender
        SelectDemographic(mi)
    End Sub

    ''' <summary>
    ''' Leaves only the chosen item checked and records its index for the previous and next buttons.
    ''' An item whose Tag is Nothing (the "none" entry) restores the unfiltered results. Otherwise
    ''' the item's Name, which holds the group name, selects that group's participants, and
    ''' UpdateData redraws with that subset.
    ''' </summary>
    Private Sub SelectDemographic(selectedMenuItem As ToolStripMenuItem)
        For Each menuItem As ToolStripMenuItem In cmsDemographics.Items
            menuItem.Checked = False
        Next
        selectedMenuItem.Checked = True
        iSelectedDemographic = cmsDemographics.Items.IndexOf(selectedMenuItem)
        Dim demog As TTDemographic = selectedMenuItem.Tag

        If demog Is Nothing Then
            DisplayOriginalResults()
        Else
            pnlDemographics.Visible = True
            pnlDemographics.BringToFront()
            lblDemographicName.Text = selectedMenuItem.Text
            Dim Participants As List(Of TTParticipant) = demog.GroupList(selectedMenuItem.Name)
            UpdateData(m_oQuestion, Participants, True)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the menu. Entry 0 is the "none" item with a Nothing tag. It is followed by one item
    ''' per group of each non-null demographic, with the text "(Name) - Group", the group name as
    ''' its Name and the demographic as its Tag. A demographic "Year" with groups "1" and "2" adds
    ''' "(Year) - 1" and "(Year) - 2".
    ''' </summary>
    Private Sub PopulateDemographicsMenu()
        cmsDemographics.Items.Clear()

        Dim demographics As List(Of TTDemographic)
        Dim dem As TTDemographic

        Dim mi As ToolStripMenuItem = New ToolStripMenuItem(My.Resources.Localization.NoneSquareBrackets, Nothing, AddressOf Demographic_Click, My.Resources.Localization.NoneSquareBrackets)
        mi.Tag = Nothing
        cmsDemographics.Items.Add(mi)

        demographics = m_oQuestion.Base.Parent.ParticipantList.Demographics

        For i As Integer = 0 To demographics.Count - 1
            dem = demographics(i)
            If dem Is Nothing = False Then
                For z As Integer = 0 To dem.GroupCount - 1
                    Dim fullStr As String = "(" & dem.Name & ") - " & dem.GroupName(z)
                    mi = New ToolStripMenuItem(fullStr, Nothing, AddressOf Demographic_Click, dem.GroupName(z))
                    mi.Tag = dem
                    cmsDemographics.Items.Add(mi)
                Next
            End If
        Next
        mi = cmsDemographics.Items(0)
        mi.Checked = True
        ' Previous and next stay enabled only with more than two entries, meaning at least two
        ' groups to cycle between besides "none".
        If cmsDemographics.Items.Count > 2 Then
            btnPreviousDemographic.Enabled = True
            btnNextDemographic.Enabled = True
        Else
            btnPreviousDemographic.Enabled = False
            btnNextDemographic.Enabled = False
        End If
    End Sub


    Private Sub btnDemographic_Click(sender As System.Object, e As System.EventArgs) Handles btnDemographic.Click
        If Common.m_bRightToLeft Then
            ' In right-to-left layouts the X position is mirrored against pnlChart's width and the
            ' menu opens to the left; a chart 800 wide with the button at X 100 and 40 wide gives
            ' X 660.
            cmsDemographics.Show(pnlMenu, New Point(pnlChart.Width - btnDemographic.Location.X - btnDemographic.Width, btnDemographic.Location.Y + btnDemographic.Height), ToolStripDropDownDirection.BelowLeft)
        Else
            cmsDemographics.Show(pnlMenu, New Point(btnDemographic.Location.X, btnDemographic.Location.Y + btnDemographic.Height), ToolStripDropDownDirection.BelowRight)
        End If
    End Sub
    Private Sub btnPreviousDemographic_Click(sender As System.Object, e As System.EventArgs) Handles btnPreviousDemographic.Click
        ' Index -1 means nothing is selected, so the click does nothing.
        If Not iSelectedDemographic = -1 Then
            ' Cycles over indexes 1 to Count-1 and skips the "none" entry; from 1 (or 0) it wraps
            ' to the last item. With four items, 1 goes to 3.
            If (iSelectedDemographic <= 1) Then
                iSelectedDemographic = cmsDemographics.Items.Count - 1
            Else
                iSelectedDemographic -= 1
            End If
            Dim mi As ToolStripMenuItem = cmsDemographics.Items(iSelectedDemographic)
            SelectDemographic(mi)
        End If
    End Sub
    Private Sub btnNextDemographic_Click(sender As System.Object, e As System.EventArgs) Handles btnNextDemographic.Click
        If Not iSelectedDemographic = -1 Then
            ' From the last item it wraps to 1, and from 0 it moves to 1. With four items, 3 goes
            ' to 1.
            If (iSelectedDemographic = (cmsDemographics.Items.Count - 1)) Then
                iSelectedDemographic = 1
            Else
                iSelectedDemographic += 1
            End If
            Dim mi As ToolStripMenuItem = cmsDemographics.Items(iSelectedDemographic)
            SelectDemographic(mi)
        End If
    End Sub

#Region " ITTPollingViewer "

    ''' <summary>
    ''' Reacts only to presentation polling. A closed poll leaves edit mode and refreshes the data,
    ''' and with fresh data the form is shown when the question allows results or KeepChartOpen is
    ''' set. An opened poll leaves edit mode, hides the results form except in essay, numeric and
    ''' fill-in modes, hides this form unless KeepChartOpen is set, and then refreshes.
    ''' </summary>
    Public Sub OnPollingStateChanged(ByVal newType As TTPollingController.ITTPollingController.PollingType, ByVal newState As TTPollingController.ITTPollingController.PollingState) Implements TTPollingController.ITTPollingViewer.OnPollingStateChanged

        'update responses to current question
        If newType = TTPollingController.ITTPollingController.PollingType.Presentation Then
            Select Case newState

                Case TTPollingController.ITTPollingController.PollingState.Closed

                    If m_bEditMode Then
                        Me.ToggleEditMode()
                    End If

                    If AnyWhereControllerModule.AnywhereObject.HasFreshData Then
                        Me.UpdateData(AnyWhereControllerModule.AnywhereObject.CurrentResultsQuestion, Nothing, True)
                        If AnyWhereControllerModule.AnywhereObject.CurrentResultsQuestion.Base.ShowResults Or KeepChartOpen Then
                            Me.DisplayOriginalResults()
                            Me.Show()
                        End If

                    Else
                        Me.UpdateData(AnyWhereControllerModule.AnywhereObject.CurrentResultsQuestion, Nothing, True)
                    End If

                Case TTPollingController.ITTPollingController.PollingState.Open

                    btnShowWordCount.Visible = False

                    If m_bEditMode Then
                        Me.ToggleEditMode()
                    End If
                    If AnyWhereControllerModule.AnywhereObject.CurrentPollingMode <> Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.Essay AndAlso
                       AnyWhereControllerModule.AnywhereObject.CurrentPollingMode <> Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.Numeric AndAlso
                       AnyWhereControllerModule.AnywhereObject.CurrentPollingMode <> Lorvonia.TTResponseSources.TTResponseSource.TPPollingMode.FIB Then
                        ' Essay, numeric and fill-in polling keep the results form as it is. Any
                        ' other mode hides it and clears KeepChartOpen, which makes the following
                        ' Hide happen too.
                        AnyWhereControllerModule.AnywhereObject.ResultsForm.Hide()
                        KeepChartOpen = False
                    End If
                    'If this var is true, we want the question's previous results to remain open when it hasn't been closed yet.
                    If Not KeepChartOpen Then
                        Hide()
                    End If
                    Me.UpdateData(AnyWhereControllerModule.AnywhereObject.CurrentResultsQuestion, Nothing, True)

            End Select
        End If
    End Sub

    Public Sub OnResponseCleared(ByVal response As TTResponse) Implements TTPollingController.ITTPollingViewer.OnResponseCleared
        ' Only arms the timer; the refresh runs in tmrLiveResults_Tick.
        tmrLiveResults.Enabled = True
    End Sub

    Public Sub OnResponseReceived(ByVal response As TTResponse) Implements TTPollingController.ITTPollingViewer.OnResponseReceived
        ' Many responses arriving before the next tick still lead to one refresh, because the
        ' timer is merely re-enabled.
        tmrLiveResults.Enabled = True
    End Sub

    Private Sub tmrLiveResults_Tick(sender As Object, e As EventArgs) Handles tmrLiveResults.Tick
        ' Disabled first so the timer fires once per burst, until the next response re-arms it.
        tmrLiveResults.Enabled = False
        Me.UpdateData(AnyWhereControllerModule.AnywhereObject.CurrentResultsQuestion, Nothing, True)
    End Sub

    Public Sub OnDevicesChanged() Implements TTPollingController.ITTPollingViewer.OnDevicesChanged
    End Sub

    Public Sub OnFilterChanged() Implements TTPollingController.ITTSessionViewer.OnFilterChanged
    End Sub


#End Region

#Region " ITTSessionViewer "
    ''' <summary>
    ''' These session callbacks have empty bodies, so the events they report change nothing on this
    ''' form.
    ''' </summary>
    Public Sub OnParticipantInserted(ByVal newParticipant As TTParticipant) Implements TTPollingController.ITTSessionViewer.OnParticipantInserted
    End Sub

    Public Sub OnParticipantListChanged() Implements TTPollingController.ITTSessionViewer.OnParticipantListChanged
    End Sub

    Public Sub OnParticipantMoved(ByVal participant As TTParticipant, ByVal oldPosition As Integer, ByVal newPosition As Integer) Implements TTPollingController.ITTSessionViewer.OnParticipantMoved
    End Sub

    Public Sub OnParticipantRemoved(ByVal oldParticipant As TTParticipant) Implements TTPollingController.ITTSessionViewer.OnParticipantRemoved
    End Sub

    Public Sub OnQuestionInserted(ByVal newQuestion As ITTQuestion) Implements TTPollingController.ITTSessionViewer.OnQuestionInserted
    End Sub

    Public Sub OnQuestionListChanged() Implements TTPollingController.ITTSessionViewer.OnQuestionListChanged
    End Sub

    Public Sub OnQuestionMoved(ByVal question As ITTQuestion, ByVal oldIndex As Integer, ByVal newIndex As Integer) Implements TTPollingController.ITTSessionViewer.OnQuestionMoved
    End Sub

    Public Sub OnQuestionRemoved(ByVal oldQuestion As ITTQuestion) Implements TTPollingController.ITTSessionViewer.OnQuestionRemoved
        ' Only the removed question that is currently shown matters; the form drops its reference
        ' and redraws with no question.
        If m_oQuestion Is oldQuestion Then
            m_oQuestion = Nothing
            UpdateData(Nothing, Nothing, True)
        End If
    End Sub

    Public Sub OnVersionInserted(ByVal newVersion As TTVersion) Implements TTPollingController.ITTSessionViewer.OnVersionInserted
    End Sub

    Public Sub OnVersionRemoved(ByVal newVersion As TTVersion) Implements TTPollingController.ITTSessionViewer.OnVersionRemoved
    End Sub

    Public Sub OnQuestionPollingCompleted(ByVal question As TTQuestion) Implements TTPollingController.ITTSessionViewer.OnQuestionPollingCompleted
    End Sub

    Public Sub OnSessionChanged() Implements TTPollingController.ITTSessionViewer.OnSessionChanged
        ' Closes the form first and then clears its data, so nothing from the old session remains.
        Me.Close()
        UpdateData(Nothing, Nothing, True)
    End Sub

    Public Sub OnSessionSaved() Implements TTPollingController.ITTSessionViewer.OnSessionSaved
    End Sub

    Public Sub OnParticipantInfoChanged(ByVal participant As TTParticipant) Implements TTPollingController.ITTSessionViewer.OnParticipantInfoChanged
    End Sub

#End Region

    'what type of results do we show under content for MC, True/False and yes/NO


    Private Sub btnFIBNumericChart_CheckedChanged(sender As Object, e As EventArgs) Handles btnFIBNumericChart.CheckedChanged
        ' Acts only when the button becomes checked. WORDCLOUD is kept only for a numeric
        ' question, so that value is still saved as the default while SetFIBNumericDisplayControls
        ' shows the chart; in every other case the mode becomes CHART.
        If btnFIBNumericChart.Checked Then
            'folks shouldn't be able to see the word cloud for list of selections
            If eResultsDisplay <> iTTTPAWSettings.TTResultsDisplay.WORDCLOUD OrElse m_oQuestion.TPQuestionType <> TTQuestionType.Numeric Then
                eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.CHART
            End If
            Me.SetFIBNumericDisplayControls()
        End If
    End Sub

    Private Sub btnFIBNumericTable_CheckedChanged(sender As Object, e As EventArgs) Handles btnFIBNumericTable.CheckedChanged
        If btnFIBNumericTable.Checked Then
            eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.TABLE
            Me.SetFIBNumericDisplayControls()
        End If
    End Sub

    Private Sub btnFIBNumericCloud_CheckedChanged(sender As Object, e As EventArgs) Handles btnFIBNumericCloud.CheckedChanged
        If btnFIBNumericCloud.Checked Then
            eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.WORDCLOUD
            Me.SetFIBNumericDisplayControls()
        End If
    End Sub

    ''' <summary>
    ''' Applies eResultsDisplay to the fill-in/numeric panels and stores it as the default display.
    ''' Numeric questions never offer the cloud button. Setting a button's Checked here raises its
    ''' CheckedChanged handler only when the value actually changes, and the second pass finds it
    ''' already checked, so the handlers do not loop.
    ''' </summary>
    Private Sub SetFIBNumericDisplayControls()
        If m_oQuestion.TPQuestionType = TTQuestionType.Numeric Then
            btnFIBNumericCloud.Visible = False
        Else
            btnFIBNumericCloud.Visible = True
        End If

        m_Settings.DefaultResultsDisplay = eResultsDisplay
        If eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.CHART OrElse (eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.WORDCLOUD AndAlso m_oQuestion.TPQuestionType = TTQuestionType.Numeric) Then
            btnFIBNumericChart.Checked = True
            pnlFIBNumericChart.Visible = True
            pnlFIBNumericTable.Visible = False
            pnlFIBNumericWordCloud.Visible = False
            btnToggle.Enabled = True
            m_CanToggleResultType = True
            btnShowWordCount.Visible = False
            ' The chart-toggle hint is shown only while editing.
            If m_bEditMode Then
                lblChartToggle.Visible = True
            End If
        Else
            If eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.TABLE Then
                btnFIBNumericTable.Checked = True
                pnlFIBNumericChart.Visible = False
                pnlFIBNumericTable.Visible = True
                pnlFIBNumericWordCloud.Visible = False
                btnToggle.Enabled = False
                btnShowWordCount.Visible = False
                m_CanToggleResultType = False
                lblChartToggle.Visible = False
            Else
                If eResultsDisplay = iTTTPAWSettings.TTResultsDisplay.WORDCLOUD Then
                    If m_oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                        btnFIBNumericChart.Checked = True
                    Else
                        btnFIBNumericCloud.Checked = True
                        pnlFIBNumericWordCloud.Visible = True
                        pnlFIBNumericChart.Visible = False
                        pnlFIBNumericTable.Visible = False
                        btnToggle.Enabled = False
                        m_CanToggleResultType = False
                        lblChartToggle.Visible = False
                        DisplayWordCloud()
                        ' The word-count inspection button appears only in debug mode.
                        If Turning.Repository.TTConfig.DebugMode Then
                            btnShowWordCount.Visible = True
                        End If
                    End If
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Renders the cloud from the question's tallied results, using the first ten chart colors as
    ''' its palette. The image width is taken from the chart panel and its height from the cloud
    ''' panel. With no question the image is cleared.
    ''' </summary>
    Private Sub DisplayWordCloud()
        If m_oQuestion IsNot Nothing Then
            'populate wordcloud panel
            Dim oColors As New List(Of Color)
            For i As Integer = 0 To 9
                oColors.Add(m_Settings.AWChartColors(i))
            Next
            Dim oWordCloud As New TTChart.TTWordCloud(pnlFIBNumericChart.ClientSize.Width, pnlFIBNumericWordCloud.ClientSize.Height, oColors)
            pnlFIBNumericWordCloud.BackgroundImage = oWordCloud.GenerateWordCloudFromResults(m_oQuestion.GetResults)
        Else
            pnlFIBNumericWordCloud.BackgroundImage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Collects the raw text of every essay response, counts words across them, and renders a cloud
    ''' sized to pnlEssayCloud's client area. Any panel text is cleared first so only the image
    ''' shows.
    ''' </summary>
    Private Sub DisplayEssayWordCloud()
        If m_oQuestion IsNot Nothing Then
            'populate wordcloud panel
            Dim oColors As New List(Of Color)
            For i As Integer = 0 To 9
                oColors.Add(m_Settings.AWChartColors(i))
            Next
            Dim strResponses As New List(Of String)
            For Each response As TTResponse In m_oQuestion.Base.Responses
                strResponses.Add(response.Response)
            Next
            Dim oWordCount = TTChart.TTWordCloud.GenerateWordCounts(strResponses)
            Dim oWordCloud As New TTChart.TTWordCloud(pnlEssayCloud.ClientSize.Width, pnlEssayCloud.ClientSize.Height, oColors)
            pnlEssayCloud.Text = Nothing
            pnlEssayCloud.BackgroundImage = oWordCloud.GenerateWordCloud(oWordCount)
        Else
            pnlEssayCloud.BackgroundImage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The cloud image is generated at a fixed size, so it is regenerated on resize, but only for
    ''' short-answer questions; for other questions the image is removed.
    ''' </summary>
    Private Sub pnlFIBNumericWordCloud_SizeChanged(sender As Object, e As EventArgs) Handles pnlFIBNumericWordCloud.SizeChanged
        If m_oQuestion IsNot Nothing AndAlso m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
            DisplayWordCloud()
        Else
            pnlFIBNumericWordCloud.BackgroundImage = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Builds the word counts shown in the dialog. For short-answer questions they come from the
    ''' tallied results, with each count converted by CInt, which rounds. For essay questions they
    ''' are counted from the raw responses, and any other type gives an empty list. The dialog is
    ''' modal and disposed once it closes.
    ''' </summary>
    Private Sub btnShowWordCount_Click(sender As Object, e As EventArgs) Handles btnShowWordCount.Click
        Dim counts = New List(Of TTChart.TTWordCloud.WordCount)
        If m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer Then
            For Each r As TTResult In m_oQuestion.GetResults.Results
                counts.Add(New TTChart.TTWordCloud.WordCount(r.Name, CInt(r.Count)))
            Next
        ElseIf m_oQuestion.TPQuestionType = TTQuestionType.Essay Then
            Dim strResponses As New List(Of String)
            For Each response As TTResponse In m_oQuestion.Base.Responses
                strResponses.Add(response.Response)
            Next
            counts = TTChart.TTWordCloud.GenerateWordCounts(strResponses)
        End If

        Dim frmWordCounts As New frmWordCounts
        frmWordCounts.ShowWordCounts(counts)
        frmWordCounts.ShowDialog()
        frmWordCounts.Dispose()
    End Sub

    Private Sub pnlEssayCloud_SizeChanged(sender As Object, e As EventArgs) Handles pnlEssayCloud.SizeChanged
        ' Essay clouds are also regenerated at the new size, and the image is cleared for other
        ' question types.
        If m_oQuestion IsNot Nothing AndAlso m_oQuestion.TPQuestionType = TTQuestionType.Essay Then
            DisplayEssayWordCloud()
        Else
            pnlEssayCloud.BackgroundImage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Help page opened by btnHelp through the repository's help-link opener.
    ''' </summary>
    Const ANYWHERE_CHART_HELP_LINK As String = "http://help.example/Product8/PC/#P8/Polling/AP/AbouttheChartWindow.htm"
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Turning.Repository.Repository.OpenHelpLink(ANYWHERE_CHART_HELP_LINK)
    End Sub
End Class
