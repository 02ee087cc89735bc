' Builds and refreshes the results form's fixed text tables and the three leaderboard views: a
' table of answer labels and counts, a keyword table, a participant score board and a
' fastest-responder board. DrawText creates the label controls once and keeps references to them
' in form fields. UpdateText later rewrites only those stored labels, so DrawText has to run first
' or UpdateText finds Nothing and skips the cells. The leaderboard menu handlers keep exactly one
' view item checked, store the choice in LeaderBoard, rebuild pnlLeaderBoard through
' ClearLeaderBoard and a Populate method, and then call DisplayControls to show the right panels.
Imports TTCore
Imports Lorvonia.TTSessionLibrary
Imports SyraTix.Common
Imports SyraTix.Controls

Partial Public Class frmResults
    Inherits System.Windows.Forms.Form

    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTSessionViewer

#Region " Private Members "

#Region " Leaderboard "

#End Region

#End Region

    ''' <summary>
    ''' Fills pnlFIBNumericTable (2 columns by 6 rows) with answer and count labels, and
    ''' pnlFIBNumericData (2 by 2) with the keyword and match-count cells. Each cell is a docked
    ''' Panel that gives the row its background colour, with a docked Label inside it. The Labels
    ''' are saved into oAnswerLabels, oCountLabels, oCorrectValue, oCorrectValueDescription and
    ''' oMatchCountLabel so that UpdateText can reach them later.
    ''' </summary>
    Public Sub DrawText()

        Dim bTable As Panel
        Dim lblTable As Label
        Dim row As Integer
        Dim column As Integer
        Dim iAnswer As Integer = 0
        Dim iCount As Integer = 0
        ' True when no polling controller exists or its polling state is anything other than
        ' Closed. Only then is data written into the table cells; while polling is closed, the
        ' cells are built empty.
        Dim optimizing As Boolean
        If AnyWhereControllerModule.AnywhereObject Is Nothing Then
            optimizing = True
        Else
            optimizing = Not AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Closed
        End If

        ' Column 0 holds the answer text and column 1 holds the counts, so each column creates six
        ' labels and writes six array slots (0 to 5). Both arrays therefore need room for at least
        ' six entries.
        For column = 0 To 1
            For row = 0 To 5 Step 1

                ' draw background panel.. 
                bTable = New Panel
                bTable.Dock = DockStyle.Fill

                lblTable = New Label
                ' UseMnemonic is off so that an ampersand in answer text is shown as typed and is
                ' not read as an access-key marker.
                lblTable.UseMnemonic = False
                lblTable.Dock = DockStyle.Fill
                ' Because 0 Mod 2 = 0, the first test adds nothing: even rows get White and odd
                ' rows get WhiteSmoke. For example, row 3 gives 3 Mod 2 = 1, so it is WhiteSmoke.
                If row = 0 Or row Mod 2 = 0 Then
                    bTable.BackColor = Color.White
                Else
                    bTable.BackColor = Color.WhiteSmoke
                End If
                If column Mod 2 = 0 Then
                    ' The answer column's label is stored whether or not it gets text, so
                    ' UpdateText can fill it later when more axis labels are present.
                    oAnswerLabels(iAnswer) = lblTable
                    lblTable.TextAlign = ContentAlignment.MiddleLeft
                    ' Rows past the end of m_oAxisLabels stay blank. For example, with 4 axis
                    ' labels, rows 4 and 5 of column 0 get no text.
                    If (iAnswer <= m_oAxisLabels.Length - 1) Then
                        If optimizing = True Then
                            lblTable.Text = Trim(m_oAxisLabels(iAnswer))
                        End If
                    End If
                Else
                    oCountLabels(iCount) = lblTable
                    lblTable.TextAlign = ContentAlignment.MiddleRight
                    ' The count column is guarded by its own array's length, so a shorter
                    ' m_oElements leaves the lower count cells blank even when the answer cells
                    ' have text.
                    If (iCount <= m_oElements.Length - 1) Then
                        If optimizing = True Then
                            lblTable.Text = m_oElements(iCount)
                        End If

                    End If
                End If

                lblTable.Font = Me.m_Settings.TableFont


                bTable.Controls.Add(lblTable)

                ' The (control, column, row) overload places the panel in a specific table cell.
                ' The cell order does not depend on the order of the Add calls.
                pnlFIBNumericTable.Controls.Add(bTable, column, row)
                ' Each counter advances only in its own column, so iAnswer goes 0 to 5 during
                ' column 0 and iCount goes 0 to 5 during column 1.
                If (column Mod 2 = 0) Then
                    iAnswer += 1
                Else
                    iCount += 1
                End If
            Next
        Next

        'keywords data table
        For column = 0 To 1
            ' Keyword table: column 0 holds the fixed captions and column 1 holds the current
            ' values. Row 0 is the keywords row and row 1 is the matched-count row, shaded
            ' WhiteSmoke like the odd rows above.
            For row = 0 To 1 Step 1
                ' draw background panel.. 
                bTable = New Panel
                bTable.BackColor = Color.White
                bTable.Dock = DockStyle.Fill

                lblTable = New Label
                With lblTable
                    .UseMnemonic = False
                    .AutoEllipsis = True
                    .Dock = DockStyle.Fill
                End With

                ' Only the caption in row 0 is kept in a field. The "Matched" caption label has no
                ' reference after this method ends.
                If column = 0 And row = 0 Then
                    lblTable.Text = My.Resources.Localization.KeywordsColon
                    oCorrectValueDescription = lblTable
                ElseIf column = 0 And row = 1 Then
                    lblTable.Text = My.Resources.Localization.MatchedColon
                    bTable.BackColor = Color.WhiteSmoke
                ElseIf row = 0 Then
                    ' The values come from m_CorrectValue and m_MatchCount as they are at build
                    ' time. Later changes reach the screen only through UpdateText.
                    lblTable.Text = m_CorrectValue
                    oCorrectValue = lblTable
                ElseIf row = 1 Then
                    bTable.BackColor = Color.WhiteSmoke
                    lblTable.Text = m_MatchCount
                    oMatchCountLabel = lblTable
                End If

                lblTable.Font = Me.m_Settings.TableFont

                bTable.Controls.Add(lblTable)
                ' AutoSize is set after Dock = Fill and after the label is added to its panel.
                lblTable.AutoSize = True
                pnlFIBNumericData.Controls.Add(bTable, column, row)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the stored table labels from the current field values without rebuilding any
    ''' controls. While polling is open (or there is no controller), it refreshes fonts and text.
    ''' Otherwise it blanks every stored cell but still applies the table font, so a later font
    ''' change is not lost while the table is hidden.
    ''' </summary>
    Public Sub UpdateText()
        Dim i As Integer
        Dim optimizing As Boolean
        If AnyWhereControllerModule.AnywhereObject Is Nothing Then
            optimizing = True
        Else
            optimizing = Not AnyWhereControllerModule.AnywhereObject.CurrentPollingState = TTPollingController.ITTPollingController.PollingState.Closed
        End If

        ' Uses the same open-or-no-controller test as DrawText, so both methods agree on when the
        ' table shows data.
        If optimizing = True Then

            For i = 0 To 5 Step 1
                ' A row is updated only when both its answer label and its count label exist. If
                ' DrawText has not run yet, the loop does nothing.
                If Not oAnswerLabels(i) Is Nothing AndAlso Not oCountLabels(i) Is Nothing Then
                    oAnswerLabels(i).Font = Me.m_Settings.TableFont
                    oAnswerLabels(i).AutoEllipsis = True
                    oCountLabels(i).Font = Me.m_Settings.TableFont
                    ' The row count follows m_oAxisLabels, and m_oElements is read at the same
                    ' index. m_oElements therefore needs at least as many entries as
                    ' m_oAxisLabels. Rows at or past that length are cleared, so a question with
                    ' fewer answers leaves no text from an earlier one.
                    If i < m_oAxisLabels.Length Then
                        ' Unlike DrawText, the answer text is not trimmed here. AutoEllipsis is
                        ' turned on instead so that long text is cut off with an ellipsis.
                        oAnswerLabels(i).Text = m_oAxisLabels(i)
                        oCountLabels(i).Text = m_oElements(i)
                    Else
                        oAnswerLabels(i).Text = ""
                        oCountLabels(i).Text = ""
                    End If
                End If
            Next

            If Not oCorrectValue Is Nothing Then
                oCorrectValue.Font = Me.m_Settings.TableFont
                oCorrectValue.AutoEllipsis = True
                oCorrectValue.Text = m_CorrectValue
            End If  'Changes to Keywords 

            If Not oMatchCountLabel Is Nothing Then
                oMatchCountLabel.Font = Me.m_Settings.TableFont
                oMatchCountLabel.Text = m_MatchCount
            End If  'Changes to Keywords 
        Else
            ' With polling closed, both branches of the length test blank the row, so every stored
            ' answer and count label ends up empty.
            For i = 0 To 5 Step 1
                If Not oAnswerLabels(i) Is Nothing AndAlso Not oCountLabels(i) Is Nothing Then
                    oAnswerLabels(i).Font = Me.m_Settings.TableFont
                    oCountLabels(i).Font = Me.m_Settings.TableFont
                    If i < m_oAxisLabels.Length Then
                        oAnswerLabels(i).Text = ""
                        oCountLabels(i).Text = ""
                    Else
                        oAnswerLabels(i).Text = ""
                        oCountLabels(i).Text = ""
                    End If
                End If

            Next
            'Changes to Keywords 
            If Not oCorrectValue Is Nothing Then
                oCorrectValue.Font = Me.m_Settings.TableFont
                oCorrectValue.Text = ""
            End If
            If Not oMatchCountLabel Is Nothing Then
                oMatchCountLabel.Font = Me.m_Settings.TableFont
                oMatchCountLabel.Text = ""
            End If
        End If

    End Sub

#Region " Controls "

    ''' <summary>
    ''' Runs when the user commits a choice in the linked-question combo box. It loads that
    ''' question's results into the second data set (m_oDivisor2, m_oElements2), redraws the main
    ''' question's data and saves the choice in the shared LastState.
    ''' </summary>
    Private Sub cboLink_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLink.SelectionChangeCommitted

        If Not cboLink.SelectedItem Is Nothing Then
            ' SelectedItem is typed Object, so the question member is looked up at run time. An
            ' item without that member raises an error here.
            m_oLinkedQuestion = cboLink.SelectedItem.question
        Else
            m_oLinkedQuestion = Nothing
        End If

        If Not m_oLinkedQuestion Is Nothing Then
            ' The divisor is worked out with the same AWResponseDivisor setting used elsewhere on
            ' the form, so the primary and linked figures are scaled the same way.
            Dim oResults As TTResults = m_oLinkedQuestion.GetResults

            m_oDivisor2 = oResults.Denominator(Me.m_Settings.AWResponseDivisor)
            m_oElements2 = oResults.GetCounts
        Else
            ' With no linked question, the counts become a one-element array instead of Nothing,
            ' so code that reads m_oElements2 still finds an array.
            ReDim m_oElements2(0)
            m_oDivisor2 = Nothing
        End If

        If Not m_oQuestion Is Nothing Then
            ' Redraws only when the first demographics menu item is not selected. The False flag
            ' passed here differs from the True flag used when returning to the original results.
            If Me.cmsDemographics.Items(0).Selected = False Then
                UpdateData(m_oQuestion, Nothing, False)
            End If
        End If

        ' LastState is reached through the class name, so the linked question is kept at class
        ' level and not only on this form instance.
        frmResults.LastState.oLinkedQuestion = m_oLinkedQuestion
        DisplayControls()
        Refresh()

    End Sub

    Private Sub mnuNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNone.Click
        DisplayOriginalResults()
    End Sub

    ''' <summary>
    ''' Resets the view to the plain results: it checks only mnuNone, clears the display button's
    ''' Selected state and sets LeaderBoard to None. DisplayControls then shows the normal panels,
    ''' and if a question is loaded it is redrawn through UpdateData with True.
    ''' </summary>
    Private Sub DisplayOriginalResults()
        ' SuspendLayout and ResumeLayout group the menu, button and panel changes into one layout
        ' pass instead of one pass per property change.
        SuspendLayout()
        mnuNone.Checked = True
        mnuTeamLeaderboard.Checked = False
        mnuPartLeaderBoard.Checked = False
        mnuFastestResponders.Checked = False
        btnChangeDisplay.Selected = False
        LeaderBoard = TPLeaderBoard.None
        DisplayControls()
        If Not m_oQuestion Is Nothing Then
            UpdateData(m_oQuestion, Nothing, True)
        End If
        ResumeLayout()
    End Sub

    ''' <summary>
    ''' Each leaderboard handler follows the same order: check only its own menu item, mark the
    ''' display button selected, set LeaderBoard, fill pnlLeaderBoard, then call DisplayControls.
    ''' The board is filled before DisplayControls runs, so the grid already has its cells when it
    ''' is shown.
    ''' </summary>
    Private Sub mnuTeamLeaderboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTeamLeaderboard.Click
        SuspendLayout()
        mnuNone.Checked = False
        mnuTeamLeaderboard.Checked = True
        mnuPartLeaderBoard.Checked = False
        mnuFastestResponders.Checked = False
        btnChangeDisplay.Selected = True
        LeaderBoard = TPLeaderBoard.TeamLeaderBoard
        PopulateTeamLeaderBoard()
        DisplayControls()
        ResumeLayout()
    End Sub

    Private Sub mnuPartLeaderBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPartLeaderBoard.Click
        SuspendLayout()
        mnuNone.Checked = False
        mnuTeamLeaderboard.Checked = False
        mnuPartLeaderBoard.Checked = True
        mnuFastestResponders.Checked = False
        btnChangeDisplay.Selected = True
        LeaderBoard = TPLeaderBoard.ParticipantLeaderBoard
        PopulateParticipantLeaderboard()
        DisplayControls()
        ResumeLayout()
    End Sub

    Private Sub mnuFastestResponders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFastestResponders.Click
        SuspendLayout()
        mnuNone.Checked = False
        mnuTeamLeaderboard.Checked = False
        mnuPartLeaderBoard.Checked = False
        mnuFastestResponders.Checked = True
        btnChangeDisplay.Selected = True
        LeaderBoard = TPLeaderBoard.FastestResponders
        PopulateFastestResponders()
        DisplayControls()
        ResumeLayout()
        'for fastest responder 

    End Sub

    ''' <summary>
    ''' Rebuilds pnlLeaderBoard as a ranked list of participant scores and names. Items 0 to 9 go in
    ''' columns 0 and 1, and items from 10 on go in columns 4 and 5. The score is in the left column
    ''' of each pair and the name is in the right column. Every iteration adds two cells even past
    ''' the end of the list, so the grid keeps its full shape with blank rows.
    ''' </summary>
    Private Sub PopulateParticipantLeaderboard()
        Dim r As Integer ' Row
        Dim c As Integer  'Setting col
        Dim pnlLeader As Panel 'leader panel
        Dim lblLeader As Label 'label for leaderobard
        Dim i As Integer
        Dim iteration As Integer = 0

        Dim oResponse As TTResponse = Nothing
        ' Records in the session analytics that the participant leaderboard was opened. This is
        ' set before sorting, so it is set even when sorting then fails.
        Turning.Repository.Analytics.PollingSession.used_participant_leaderboard = True
        ' get Participant list

        Dim lst As TTParticipant()

        ' With SESSION scoring, participants are ranked with no question (Nothing). Every other
        ' setting ranks against the current question. Both calls ask for every participant in the
        ' session.
        Try
            'Refers to the question for participant scores--would be a seperate field for each of participant scores, session, and participant average scores
            If Me.m_Settings.ScoreCalculation_ParticipantScores = iTTTPAWSettings.TTScoreCalculation.SESSION Then
                'sort by running total
                lst = AnyWhereControllerModule.AnywhereObject.CurrentSession.SortParticipantsByScore(AnyWhereControllerModule.AnywhereObject.CurrentSession.ParticipantList.Count, Nothing)
            Else
                lst = AnyWhereControllerModule.AnywhereObject.CurrentSession.SortParticipantsByScore(
                    AnyWhereControllerModule.AnywhereObject.CurrentSession.ParticipantList.Count, AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion)
                ''For other two scoring options used.


            End If
        Catch
            ' Any exception, for example when there is no current session, gives an empty list.
            ' The board is then rebuilt with all cells blank and the error is not passed on.
            lst = New TTParticipant() {}
        End Try


        If Not lst Is Nothing Then
            ClearLeaderBoard()
            ' When r reaches 10 it wraps to 0 and c moves to 4. Example: iteration 10 goes to row
            ' 0 of columns 4 and 5, and iteration 13 goes to row 3 of those columns, shaded
            ' WhiteSmoke.
            For iteration = 0 To kMaxLeaderboardTableItems - 1 '--Do 20 iterations
                If r > 9 Then
                    r = 0
                    c = 4
                End If
                ' The two branches differ only in background colour and the label's Anchor,
                ' because Dock = Fill takes precedence over Anchor. Even rows are White and odd
                ' rows are WhiteSmoke.
                If r = 0 Or r Mod 2 = 0 Then
                    pnlLeader = New Panel
                    pnlLeader.BackColor = Color.White
                    pnlLeader.Dock = DockStyle.Fill
                    lblLeader = New Label
                    lblLeader.UseMnemonic = False
                    lblLeader.AutoEllipsis = True
                    lblLeader.Dock = DockStyle.Fill
                    lblLeader.TextAlign = ContentAlignment.MiddleLeft

                    ' A row shows data only when the list has an entry at this position and the
                    ' position is below the ParticipantCount_ParticipantScores setting. Example:
                    ' with 12 participants and a setting of 5, rows 5 to 19 are blank.
                    If iteration < lst.Length AndAlso iteration < Me.m_Settings.ParticipantCount_ParticipantScores Then

                        If (Not lst(iteration) Is Nothing) Then
                            Select Case Me.m_Settings.ScoreCalculation_ParticipantScores
                                Case iTTTPAWSettings.TTScoreCalculation.SESSION
                                    ' The "#.##" format drops trailing zeros and any leading zero:
                                    ' 12.5 gives "12.5", 3 gives "3", 0.456 gives ".46", and 0
                                    ' gives no digits at all.
                                    lblLeader.Text = lst(iteration).TotalPoints.ToString("#.##")
                                Case iTTTPAWSettings.TTScoreCalculation.LAST_QUESTION
                                    ' LAST_QUESTION shows the points from this participant's
                                    ' response to the current question, looked up by device ID. A
                                    ' participant with no response leaves the cell text empty.
                                    oResponse = AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.Responses(lst(iteration).AssignedDeviceID)
                                    If Not IsNothing(oResponse) Then
                                        lblLeader.Text = oResponse.Points.ToString("#.##")
                                    End If
                            End Select
                            ' Covers the empty text left by a zero score, a missing response, or a
                            ' score setting that neither Case matches, by writing 0 into the cell.
                            If lblLeader.Text Is String.Empty Then lblLeader.Text = 0
                        End If

                    End If

                    lblLeader.Font = Me.m_Settings.TableFont

                    pnlLeader.Controls.Add(lblLeader)
                    pnlLeaderBoard.Controls.Add(pnlLeader, c, r)

                    pnlLeader = New Panel
                    pnlLeader.BackColor = Color.White
                    pnlLeader.Dock = DockStyle.Fill
                    lblLeader = New Label
                    lblLeader.UseMnemonic = False
                    lblLeader.AutoEllipsis = True
                    lblLeader.Dock = DockStyle.Fill
                    lblLeader.TextAlign = ContentAlignment.MiddleLeft

                    If iteration < lst.Length AndAlso iteration < Me.m_Settings.ParticipantCount_ParticipantScores Then
                        i += 1

                        If (Not lst(iteration) Is Nothing) Then
                            ' Anonymous sessions always show the formatted anonymous name,
                            ' whatever the ParticipantInfo setting is. When neither first nor last
                            ' name is set, the device ID is shown in the same format.
                            If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous Then
                                lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, lst(iteration).AnonymousName)
                            Else
                                If lst(iteration).FirstName = "" AndAlso lst(iteration).LastName = "" Then
                                    lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, lst(iteration).AssignedDeviceID)
                                Else
                                    Select Case Me.m_Settings.ParticipantInfo_ParticipantScores
                                        ' The NAME setting joins whichever name parts are present,
                                        ' with a space only when both exist. DEVICE_ID and USER_ID
                                        ' show that field instead, even when names exist.
                                        Case Is = iTTTPAWSettings.TTParticipantInfo.NAME
                                            If lst(iteration).FirstName <> "" AndAlso lst(iteration).LastName <> "" Then
                                                lblLeader.Text = lst(iteration).FirstName & " " & lst(iteration).LastName
                                            ElseIf lst(iteration).FirstName <> "" AndAlso lst(iteration).LastName = "" Then
                                                lblLeader.Text = lst(iteration).FirstName
                                            ElseIf lst(iteration).FirstName = "" AndAlso lst(iteration).LastName <> "" Then
                                                lblLeader.Text = lst(iteration).LastName
                                            End If
                                        Case Is = iTTTPAWSettings.TTParticipantInfo.DEVICE_ID
                                            lblLeader.Text = lst(iteration).AssignedDeviceID
                                        Case Is = iTTTPAWSettings.TTParticipantInfo.USER_ID
                                            lblLeader.Text = lst(iteration).Userinfo
                                    End Select
                                End If
                            End If
                        End If

                    End If

                    lblLeader.Font = Me.m_Settings.TableFont

                    pnlLeader.Controls.Add(lblLeader)
                    pnlLeaderBoard.Controls.Add(pnlLeader, c + 1, r)

                Else
                    pnlLeader = New Panel
                    pnlLeader.BackColor = Color.WhiteSmoke
                    pnlLeader.Dock = DockStyle.Fill
                    lblLeader = New Label
                    lblLeader.UseMnemonic = False
                    lblLeader.AutoEllipsis = True
                    lblLeader.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                    lblLeader.Dock = DockStyle.Fill
                    lblLeader.TextAlign = ContentAlignment.MiddleLeft

                    If iteration < lst.Length AndAlso iteration < Me.m_Settings.ParticipantCount_ParticipantScores Then

                        If (Not lst(iteration) Is Nothing) Then
                            Select Case Me.m_Settings.ScoreCalculation_ParticipantScores
                                Case iTTTPAWSettings.TTScoreCalculation.SESSION
                                    lblLeader.Text = lst(iteration).TotalPoints.ToString("#.##")
                                Case iTTTPAWSettings.TTScoreCalculation.LAST_QUESTION
                                    oResponse = AnyWhereControllerModule.AnywhereObject.CurrentSession.CurrentQuestion.Responses(lst(iteration).AssignedDeviceID)
                                    If Not IsNothing(oResponse) Then
                                        lblLeader.Text = oResponse.Points.ToString("#.##")
                                    End If
                            End Select
                            If lblLeader.Text Is String.Empty Then lblLeader.Text = 0
                        End If

                    End If

                    lblLeader.Font = Me.m_Settings.TableFont

                    pnlLeader.Controls.Add(lblLeader)
                    pnlLeaderBoard.Controls.Add(pnlLeader, c, r)

                    pnlLeader = New Panel
                    pnlLeader.BackColor = Color.WhiteSmoke
                    pnlLeader.Dock = DockStyle.Fill
                    lblLeader = New Label
                    lblLeader.UseMnemonic = False
                    lblLeader.AutoEllipsis = True
                    lblLeader.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                    lblLeader.Dock = DockStyle.Fill
                    lblLeader.TextAlign = ContentAlignment.MiddleLeft

                    If iteration < lst.Length AndAlso iteration < Me.m_Settings.ParticipantCount_ParticipantScores Then
                        i += 1
                        If (Not lst(iteration) Is Nothing) Then
                            If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous Then
                                lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, lst(iteration).AnonymousName)
                            Else
                                If lst(iteration).FirstName = "" AndAlso lst(iteration).LastName = "" Then
                                    lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, lst(iteration).AssignedDeviceID)
                                Else
                                    Select Case Me.m_Settings.ParticipantInfo_ParticipantScores
                                        Case Is = iTTTPAWSettings.TTParticipantInfo.NAME
                                            If lst(iteration).FirstName <> "" AndAlso lst(iteration).LastName <> "" Then
                                                lblLeader.Text = lst(iteration).FirstName & " " & lst(iteration).LastName
                                            ElseIf lst(iteration).FirstName <> "" AndAlso lst(iteration).LastName = "" Then
                                                lblLeader.Text = lst(iteration).FirstName
                                            ElseIf lst(iteration).FirstName = "" AndAlso lst(iteration).LastName <> "" Then
                                                lblLeader.Text = lst(iteration).LastName
                                            End If
                                        Case Is = iTTTPAWSettings.TTParticipantInfo.DEVICE_ID
                                            lblLeader.Text = lst(iteration).AssignedDeviceID
                                        Case Is = iTTTPAWSettings.TTParticipantInfo.USER_ID
                                            lblLeader.Text = lst(iteration).Userinfo
                                    End Select
                                End If
                            End If
                        End If

                    End If

                    lblLeader.Font = Me.m_Settings.TableFont

                    pnlLeader.Controls.Add(lblLeader)
                    pnlLeaderBoard.Controls.Add(pnlLeader, c + 1, r)
                End If
                r += 1
            Next iteration
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds pnlLeaderBoard with the current question's responders in the order
    ''' GetFastestResponders returns them. It uses the same two-block, 20-cell-pair layout as the
    ''' participant board, but the left cell holds the response time in seconds instead of a score.
    ''' </summary>
    Private Sub PopulateFastestResponders()
        Dim r As Integer ' Row
        Dim c As Integer  'Setting col
        Dim pnlLeader As Panel 'leader panel
        Dim lblLeader As Label 'label for leaderobard
        Dim i As Integer
        Dim iteration As Integer = 0
        Dim Parts As List(Of TTParticipant)

        ' Records in the session analytics that the fastest-responder board was opened.
        Turning.Repository.Analytics.PollingSession.used_fastest_responder = True

        If Not Me.m_oQuestion Is Nothing Then
            ' When DisplayCorrectRespondersOnly is set, the question is asked for correct
            ' responders only. Without a current question, Parts stays Nothing and every cell is
            ' created blank.
            Parts = m_oQuestion.Base.GetFastestResponders(Me.m_Settings.DisplayCorrectRespondersOnly)
        End If

        ' Old cells are removed first because Controls.Add on an occupied cell does not remove the
        ' control already there.
        ClearLeaderBoard()
        For iteration = 0 To kMaxLeaderboardTableItems - 1
            If r > 9 Then
                r = 0
                c = 4
            End If
            If r = 0 Or r Mod 2 = 0 Then
                pnlLeader = New Panel
                pnlLeader.BackColor = Color.White
                pnlLeader.Dock = DockStyle.Fill
                lblLeader = New Label
                lblLeader.UseMnemonic = False
                lblLeader.AutoEllipsis = True
                lblLeader.Dock = DockStyle.Fill
                lblLeader.TextAlign = ContentAlignment.MiddleLeft
                If Not Parts Is Nothing Then
                    ' The count is limited by the ParticipantCount_FastestResponders setting,
                    ' which is separate from the participant-score count. i counts the rows shown
                    ' so far, and the name cell uses it.
                    If iteration < Parts.Count AndAlso iteration < Me.m_Settings.ParticipantCount_FastestResponders Then
                        i += 1
                        ' The time is (response time minus question start time) in seconds,
                        ' rounded to two places with midpoints rounded up. Example: 2125 ms gives
                        ' 2.125, which becomes 2.13. Anonymous questions look up the response by
                        ' list position, and other questions look it up by the participant's
                        ' device ID.
                        If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous OrElse Me.m_oQuestion.Base.Anonymous Then
                            lblLeader.Text = System.Math.Round((m_oQuestion.Base.Responses(iteration).Time - Me.m_oQuestion.Base.StartTime).TotalMilliseconds / 1000, 2, MidpointRounding.AwayFromZero)
                        Else
                            lblLeader.Text = System.Math.Round((m_oQuestion.Base.Responses(Parts.Item(iteration).AssignedDeviceID).Time - Me.m_oQuestion.Base.StartTime).TotalMilliseconds / 1000, 2, MidpointRounding.AwayFromZero)
                        End If
                    End If
                End If
                lblLeader.Font = Me.m_Settings.TableFont
                pnlLeader.Controls.Add(lblLeader)
                pnlLeaderBoard.Controls.Add(pnlLeader, c, r)

                pnlLeader = New Panel
                pnlLeader.BackColor = Color.White
                pnlLeader.Dock = DockStyle.Fill
                lblLeader = New Label
                lblLeader.UseMnemonic = False
                lblLeader.AutoEllipsis = True
                lblLeader.Dock = DockStyle.Fill
                lblLeader.TextAlign = ContentAlignment.MiddleLeft

                If Not Parts Is Nothing Then
                    If iteration < Parts.Count AndAlso iteration < Me.m_Settings.ParticipantCount_FastestResponders Then
                        If Parts.Item(iteration).FirstName = "" AndAlso Parts.Item(iteration).LastName = "" Then
                            If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous OrElse Me.m_oQuestion.Base.Anonymous Then
                                ' With no names in an anonymous session or question, the label is
                                ' numbered by i, which has already been incremented for this row.
                                ' The first row therefore shows participant 1 and the third row
                                ' shows participant 3, and no device ID is shown.
                                lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, i)
                            Else
                                lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, Parts.Item(iteration).AssignedDeviceID)
                            End If
                        Else
                            ' When any name part exists, the display follows
                            ' ParticipantInfo_FastestResponders even in anonymous mode. The rules
                            ' are the same as on the participant board: joined names, device ID,
                            ' or user info.
                            Select Case Me.m_Settings.ParticipantInfo_FastestResponders
                                Case Is = iTTTPAWSettings.TTParticipantInfo.NAME
                                    If Parts.Item(iteration).FirstName <> "" AndAlso Parts.Item(iteration).LastName <> "" Then
                                        lblLeader.Text = Parts.Item(iteration).FirstName & " " & Parts.Item(iteration).LastName
                                    ElseIf Parts.Item(iteration).FirstName <> "" AndAlso Parts.Item(iteration).LastName = "" Then
                                        lblLeader.Text = Parts.Item(iteration).FirstName
                                    ElseIf Parts.Item(iteration).FirstName = "" AndAlso Parts.Item(iteration).LastName <> "" Then
                                        lblLeader.Text = Parts.Item(iteration).LastName
                                    End If
                                Case Is = iTTTPAWSettings.TTParticipantInfo.DEVICE_ID
                                    lblLeader.Text = Parts.Item(iteration).AssignedDeviceID
                                Case Is = iTTTPAWSettings.TTParticipantInfo.USER_ID
                                    lblLeader.Text = Parts.Item(iteration).Userinfo
                            End Select
                        End If
                    End If
                End If
                lblLeader.Font = Me.m_Settings.TableFont
                pnlLeader.Controls.Add(lblLeader)
                pnlLeaderBoard.Controls.Add(pnlLeader, c + 1, r)
            Else
                pnlLeader = New Panel
                pnlLeader.BackColor = Color.WhiteSmoke
                pnlLeader.Dock = DockStyle.Fill
                lblLeader = New Label
                lblLeader.UseMnemonic = False
                lblLeader.AutoEllipsis = True
                lblLeader.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                lblLeader.Dock = DockStyle.Fill
                lblLeader.TextAlign = ContentAlignment.MiddleLeft
                If Not Parts Is Nothing Then
                    If iteration < Parts.Count AndAlso iteration < Me.m_Settings.ParticipantCount_FastestResponders Then
                        ' The odd-row branch repeats the time cell with WhiteSmoke shading, and i
                        ' advances here in the same way, so the numbering stays in step with the
                        ' rows shown.
                        i += 1
                        If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous OrElse Me.m_oQuestion.Base.Anonymous Then
                            lblLeader.Text = System.Math.Round((m_oQuestion.Base.Responses(iteration).Time - Me.m_oQuestion.Base.StartTime).TotalMilliseconds / 1000, 2, MidpointRounding.AwayFromZero)
                        Else
                            lblLeader.Text = System.Math.Round((m_oQuestion.Base.Responses(Parts.Item(iteration).AssignedDeviceID).Time - Me.m_oQuestion.Base.StartTime).TotalMilliseconds / 1000, 2, MidpointRounding.AwayFromZero)
                        End If
                    End If
                End If
                lblLeader.Font = Me.m_Settings.TableFont
                pnlLeader.Controls.Add(lblLeader)
                pnlLeaderBoard.Controls.Add(pnlLeader, c, r)

                pnlLeader = New Panel
                pnlLeader.BackColor = Color.WhiteSmoke
                pnlLeader.Dock = DockStyle.Fill
                lblLeader = New Label
                lblLeader.UseMnemonic = False
                lblLeader.AutoEllipsis = True
                lblLeader.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                lblLeader.Dock = DockStyle.Fill
                lblLeader.TextAlign = ContentAlignment.MiddleLeft

                If Not Parts Is Nothing Then
                    If iteration < Parts.Count AndAlso iteration < Me.m_Settings.ParticipantCount_FastestResponders Then
                        If Parts.Item(iteration).FirstName = "" AndAlso Parts.Item(iteration).LastName = "" Then
                            If AnyWhereControllerModule.AnywhereObject.CurrentSession.IsAnonymous OrElse Me.m_oQuestion.Base.Anonymous Then
                                lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, i)
                            Else
                                lblLeader.Text = DisplayString(My.Resources.Localization.ParticipantParam, Parts.Item(iteration).AssignedDeviceID)
                            End If
                        Else

                            Select Case Me.m_Settings.ParticipantInfo_FastestResponders
                                Case Is = iTTTPAWSettings.TTParticipantInfo.NAME
                                    If Parts.Item(iteration).FirstName <> "" AndAlso Parts.Item(iteration).LastName <> "" Then
                                        lblLeader.Text = Parts.Item(iteration).FirstName & " " & Parts.Item(iteration).LastName
                                    ElseIf Parts.Item(iteration).FirstName <> "" AndAlso Parts.Item(iteration).LastName = "" Then
                                        lblLeader.Text = Parts.Item(iteration).FirstName
                                    ElseIf Parts.Item(iteration).FirstName = "" AndAlso Parts.Item(iteration).LastName <> "" Then
                                        lblLeader.Text = Parts.Item(iteration).LastName
                                    End If
                                Case Is = iTTTPAWSettings.TTParticipantInfo.DEVICE_ID
                                    lblLeader.Text = Parts.Item(iteration).AssignedDeviceID
                                Case Is = iTTTPAWSettings.TTParticipantInfo.USER_ID
                                    lblLeader.Text = Parts.Item(iteration).Userinfo
                            End Select
                        End If
                    End If
                End If
                lblLeader.Font = Me.m_Settings.TableFont
                pnlLeader.Controls.Add(lblLeader)
                pnlLeaderBoard.Controls.Add(pnlLeader, c + 1, r)
            End If
            r += 1
        Next iteration
    End Sub

    ''' <summary>
    ''' Disposes every cell panel and then empties the collection. Disposing a child removes it from
    ''' its parent's Controls, which shifts the positions after it. Looping from the last index down
    ''' to 0 keeps each index pointing at a control that has not been handled yet.
    ''' </summary>
    Private Sub ClearLeaderBoard()
        For idx As Integer = pnlLeaderBoard.Controls.Count - 1 To 0 Step -1
            pnlLeaderBoard.Controls(idx).Dispose()
        Next
        ' Clears anything the dispose loop left, so a Populate method always starts from an empty
        ' grid.
        pnlLeaderBoard.Controls.Clear()
    End Sub

#End Region

End Class
