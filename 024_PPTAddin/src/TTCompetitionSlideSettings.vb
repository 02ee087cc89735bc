' Shows the options that fit the selected competition slide and saves each choice as a PowerPoint
' tag on that slide. SetTPSlide is the entry point: it resets the slide references, keeps the
' slide in one typed field chosen by its slide type, and stacks that type's panels with
' ShowControl. SetControls then loads the tag values into the controls and writes a default tag
' for each missing one. bUpdating stays True during this load, so the change handlers skip their
' writes. After that, each user change is turned into a tag value, and the typed slide fields
' decide which slide is written.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Core = Microsoft.Office.Core
Imports Lorvonia.TTSessionLibrary

Public Class TTCompetitionSlideSettings

    ''' <summary>
    ''' Set by SetTPSlide for the four leaderboard-style slide types. SetControls and the Set*
    ''' writers check this field before m_oRacingSlide, so it takes precedence when both are set.
    ''' </summary>
    Private m_oLeaderBoardSlide As TPLeaderBoardSlide = Nothing
    Private m_oWagerSlide As TPWagerSlide = Nothing
    Private m_oRacingSlide As TPTeamRacingBoard = Nothing
    ''' <summary>
    ''' Holds the current slide whatever its type. The AutoOpenPoll checkbox reads and writes
    ''' through this field.
    ''' </summary>
    Private m_oTPSlide As ITPSlide = Nothing
    ''' <summary>
    ''' True while SetTPSlide fills the controls from code. Every change handler except the image
    ''' button checks it, so loading a slide does not write its values straight back into the tags.
    ''' </summary>
    Private bUpdating As Boolean = False
    ''' <summary>
    ''' Running tab order counter that ShowControl increases by one on each call. Nothing shown here
    ''' resets it, so the tab indices keep rising each time a slide is loaded.
    ''' </summary>
    Private iTabIndex As Integer = 0

    ''' <summary>
    ''' Clears all typed slide references, so that none from an earlier slide stays set and sends
    ''' later writes to the wrong slide.
    ''' </summary>
    Private Sub Initialize()
        m_oTPSlide = Nothing
        m_oWagerSlide = Nothing
        m_oRacingSlide = Nothing
        m_oLeaderBoardSlide = Nothing
    End Sub
    ''' <summary>
    ''' The layout is suspended while panels are shown and moved, so the control redraws once at the
    ''' end. Initialize must run before the typed field is assigned. A slide type not listed below
    ''' leaves all typed fields Nothing and every panel hidden. SetControls then falls to its
    ''' plain-defaults branch.
    ''' </summary>
    Public Sub SetTPSlide(oTPSlide As ITPSlide)
        SuspendLayout()
        Initialize()
        m_oTPSlide = oTPSlide
        ' Set before any control value changes, because the Add* methods below select combo items,
        ' and that fires the SelectedIndexChanged handlers.
        bUpdating = True
        HideAllSlideTypeControls()
        Select Case oTPSlide.SlideType
            Case ITPSlide.TPSlideType.WagerSlide
                ' The ITPSlide reference is converted to the concrete wager class here. The later
                ' calls read its Question and SetBulletStyle members.
                m_oWagerSlide = oTPSlide
                AddWagerControls()
            Case ITPSlide.TPSlideType.TeamLeaderboardSlide
                m_oLeaderBoardSlide = oTPSlide
                AddTeamLeaderboardControls()
            Case ITPSlide.TPSlideType.ParticipantLeaderboardSlide
                m_oLeaderBoardSlide = oTPSlide
                AddParticipantLeaderboardControls()
            Case ITPSlide.TPSlideType.FastestResponderSlide
                m_oLeaderBoardSlide = oTPSlide
                AddFastestResponderControls()
            Case ITPSlide.TPSlideType.TeamMVPSlide
                m_oLeaderBoardSlide = oTPSlide
                AddTeamMVPControls()
            Case ITPSlide.TPSlideType.RacingSlide
                m_oRacingSlide = oTPSlide
                AddRacingBoardControls()
        End Select
        bUpdating = False
        ResumeLayout()
    End Sub
    ''' <summary>
    ''' The bullet list is rebuilt first, so that ShowBulletStyle can select one of its texts. The
    ''' question is cast to MultiChoiceQuestion to read the style it currently has.
    ''' </summary>
    Private Sub AddWagerControls()
        PopulateBulletStyles()
        ShowBulletStyle(CType(m_oWagerSlide.Question, MultiChoiceQuestion).BulletStyle)
        ' Layout starts 5 pixels from the top. ShowControl moves this running Y value past each
        ' panel it places.
        Dim height As Integer = 5
        ShowControl(pnlWagerSettings, height)
        SetControls()
    End Sub
    ''' <summary>
    ''' The number list offers 1 to 20. This type also shows the correct-responders checkbox, which
    ''' no other slide type shows.
    ''' </summary>
    Private Sub AddFastestResponderControls()
        Dim height As Integer = 5
        ' The items are cleared and refilled each time, because the same combo serves every slide
        ' type with a different range: 20, 10 or 5 entries.
        cboNumberToDisplay.Items.Clear()
        For i As Integer = 1 To 20
            cboNumberToDisplay.Items.Add(i)
        Next
        ShowControl(chkDisplayCorrectRespondersOnly, height)
        ShowControl(pnlDisplayParticipant, height)
        ShowControl(pnlNumberToDisplay, height)
        SetControls()
    End Sub
    Private Sub AddParticipantLeaderboardControls()
        Dim height As Integer = 5
        cboNumberToDisplay.Items.Clear()
        For i As Integer = 1 To 20
            cboNumberToDisplay.Items.Add(i)
        Next
        ShowControl(pnlDisplayParticipant, height)
        ShowControl(pnlNumberToDisplay, height)
        ShowControl(pnlScoreCalculations, height)
        SetControls()
    End Sub
    Private Sub AddTeamLeaderboardControls()
        Dim height As Integer = 5
        cboNumberToDisplay.Items.Clear()
        For i As Integer = 1 To 20
            cboNumberToDisplay.Items.Add(i)
        Next
        ShowControl(pnlNumberToDisplay, height)
        ShowControl(pnlScoreCalculations, height)
        ShowControl(chkIncludeTeamsLessThanOne, height)
        SetControls()
    End Sub
    ''' <summary>
    ''' Team MVP caps the choice at 10, against 20 for the other leaderboards.
    ''' </summary>
    Private Sub AddTeamMVPControls()
        Dim height As Integer = 5
        cboNumberToDisplay.Items.Clear()
        For i As Integer = 1 To 10
            cboNumberToDisplay.Items.Add(i)
        Next
        ShowControl(pnlDisplayParticipant, height)
        ShowControl(pnlNumberToDisplay, height)
        ShowControl(pnlScoreCalculations, height)
        ShowControl(chkIncludeTeamsLessThanOne, height)
        SetControls()
    End Sub
    ''' <summary>
    ''' Racing offers only 1 to 5 entries. It adds the racing options panel with the animation and
    ''' image settings.
    ''' </summary>
    Private Sub AddRacingBoardControls()
        Dim height As Integer = 5
        cboNumberToDisplay.Items.Clear()
        ' A stored NumberToDisplay above 5 has no matching item in this list when SetControls
        ' selects it.
        For i As Integer = 1 To 5
            cboNumberToDisplay.Items.Add(i)
        Next
        ShowControl(pnlNumberToDisplay, height)
        ShowControl(pnlScoreCalculations, height)
        ShowControl(pnlRacingOptions, height)
        SetControls()
    End Sub
    ''' <summary>
    ''' Only the leaderboard reference and the panels are reset here. m_oTPSlide, m_oWagerSlide and
    ''' m_oRacingSlide keep their values until the next SetTPSlide.
    ''' </summary>
    Public Sub Clear()
        m_oLeaderBoardSlide = Nothing
        HideAllSlideTypeControls()
    End Sub
    ''' <summary>
    ''' Makes the control visible, gives it the next tab index, and places it at the running Y
    ''' value. Y then grows by the control's height plus a 5-pixel gap. Example: panels 30 and 20
    ''' pixels high, starting at 5, go to Y=5 and Y=40, and height ends at 65. The X position is
    ''' left as set at design time.
    ''' </summary>
    Private Sub ShowControl(ByRef oControl As Control, ByRef height As Integer)
        oControl.Visible = True
        oControl.TabIndex = iTabIndex
        iTabIndex += 1
        oControl.Location = New Point(oControl.Location.X, height)
        height += oControl.Height + 5
    End Sub
    ''' <summary>
    ''' Places oInsertControl 5 pixels below oExistingControl. Every other control in oPanel lying
    ''' below oExistingControl moves down by the inserted control's height plus 5. Example: an
    ''' existing control at Y=10 with height 20 puts a 25-pixel control at Y=35, and a sibling at
    ''' Y=35 moves to Y=65.
    ''' </summary>
    Private Sub InsertControl(ByRef oInsertControl As Control, ByRef oExistingControl As Control, ByRef oPanel As Panel)
        oInsertControl.Visible = True
        Dim iControlHeight As Integer = oInsertControl.Height + 5
        oInsertControl.Location = New Point(oInsertControl.Location.X, oExistingControl.Location.Y + oExistingControl.Height + 5)
        For Each oControl As Control In oPanel.Controls
            If oControl.Location.Y > oExistingControl.Location.Y AndAlso oControl IsNot oInsertControl Then
                oControl.Location = New Point(oControl.Location.X, oControl.Location.Y + iControlHeight)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The reverse of InsertControl. It hides the control and moves every other control in oPanel
    ''' lying below it up by its height plus 5. Example: removing a 25-pixel control at Y=35 moves a
    ''' sibling at Y=65 back to Y=35.
    ''' </summary>
    Private Sub RemoveControl(ByRef oRemoveControl As Control, ByRef oPanel As Panel)
        oRemoveControl.Visible = False
        Dim iControlHeight As Integer = oRemoveControl.Height + 5
        For Each oControl As Control In oPanel.Controls
            If oControl.Location.Y > oRemoveControl.Location.Y AndAlso oControl IsNot oRemoveControl Then
                oControl.Location = New Point(oControl.Location.X, oControl.Location.Y - iControlHeight)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Hides every type-specific panel and checkbox, so a later ShowControl pass shows only what
    ''' the current type needs. The bullet and AutoOpenPoll controls are not touched here.
    ''' </summary>
    Private Sub HideAllSlideTypeControls()
        pnlNumberToDisplay.Visible = False
        pnlScoreCalculations.Visible = False
        chkIncludeTeamsLessThanOne.Visible = False
        chkDisplayCorrectRespondersOnly.Visible = False
        pnlDisplayParticipant.Visible = False
        pnlWagerSettings.Visible = False
        pnlRacingOptions.Visible = False
    End Sub
    Private Sub HideControl(ByVal oControl As Panel)
        oControl.Visible = False
    End Sub
    ''' <summary>
    ''' Loads the controls from the slide's tags. For leaderboard and racing slides, a tag that is
    ''' missing gets a default, which is shown and also written back with Tags.Add, so the slide has
    ''' the value from then on. Any other slide, such as a wager slide, gets plain control defaults
    ''' and no tags are written.
    ''' </summary>
    Private Sub SetControls()
        If m_oTPSlide IsNot Nothing AndAlso m_oTPSlide.PowerPointSlide IsNot Nothing Then
            ' Any stored text other than FALSE (compared in upper case) ticks the box. An unset
            ' tag, which PowerPoint returns as an empty string, also leaves it ticked. No default
            ' tag is written for this one.
            If m_oTPSlide.PowerPointSlide.Tags.Item("AutoOpenPoll").ToUpper = "FALSE" Then
                chkAutomaticallyOpenPolling.Checked = False
            Else
                chkAutomaticallyOpenPolling.Checked = True
            End If
        End If

        If m_oLeaderBoardSlide IsNot Nothing AndAlso m_oLeaderBoardSlide.PowerPointSlide IsNot Nothing Then
            'Participant Display
            Dim iParticipantDisplay As TPLeaderBoardSlide.ParticipantDisplay = Nothing
            If m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("ParticipantDisplay") <> "" Then
                ' Enum.Parse accepts either the member name or its numeric text. This matters
                ' because the writers store enum values, which reach the tag as text. A value that
                ' is neither throws here.
                iParticipantDisplay = CType([Enum].Parse(GetType(TPLeaderBoardSlide.ParticipantDisplay), m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("ParticipantDisplay")), TPLeaderBoardSlide.ParticipantDisplay)
                Select Case iParticipantDisplay
                    Case TPLeaderBoardSlide.ParticipantDisplay.NAMES
                        cboDisplayParticipant.SelectedIndex = 0
                    Case TPLeaderBoardSlide.ParticipantDisplay.USER_ID
                        cboDisplayParticipant.SelectedIndex = 1
                    Case TPLeaderBoardSlide.ParticipantDisplay.DEVICE_ID
                        cboDisplayParticipant.SelectedIndex = 2
                End Select
            Else
                cboDisplayParticipant.SelectedIndex = 0
                ' The default written as "1" is stored, while index 0 is shown.
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("ParticipantDisplay", "1")
            End If
            'Number to Display
            If m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("NumberToDisplay") <> "" Then
                ' CInt turns the tag text into an Integer, so it can match the boxed Integer items
                ' added by the Add* methods.
                cboNumberToDisplay.SelectedItem = CInt(m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("NumberToDisplay"))
            Else
                cboNumberToDisplay.SelectedItem = 5
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("NumberToDisplay", "5")
            End If
            'Score Calculations
            Dim iScoreCalculation As TPLeaderBoardSlide.ScoreCalculation = Nothing
            If m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("ScoreCalculation") <> "" Then
                iScoreCalculation = CType([Enum].Parse(GetType(TPLeaderBoardSlide.ScoreCalculation), m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("ScoreCalculation")), TPLeaderBoardSlide.ScoreCalculation)
                Select Case iScoreCalculation
                    Case TPLeaderBoardSlide.ScoreCalculation.CUMULATIVE_SCORE
                        cboScoreCalculations.SelectedIndex = 0
                    Case TPLeaderBoardSlide.ScoreCalculation.SINGLE_SCORE
                        cboScoreCalculations.SelectedIndex = 1
                End Select
            Else
                cboScoreCalculations.SelectedIndex = 0
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("ScoreCalculation", "1")
            End If
            ' Only TRUE, compared in upper case, ticks the box. Any other value, including an
            ' unset tag, unticks it and writes "False", so the tag always exists after loading.
            If m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("DisplayPointsLessThanOne").ToUpper = "TRUE" Then
                chkIncludeTeamsLessThanOne.Checked = True
            Else
                chkIncludeTeamsLessThanOne.Checked = False
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("DisplayPointsLessThanOne", "False")
            End If
            ' Same rule as above for the correct-responders-only flag. This runs for every
            ' leaderboard-style slide, even those whose layout hides the checkbox.
            If m_oLeaderBoardSlide.PowerPointSlide.Tags.Item("CorrectOnly").ToUpper = "TRUE" Then
                chkDisplayCorrectRespondersOnly.Checked = True
            Else
                chkDisplayCorrectRespondersOnly.Checked = False
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("CorrectOnly", "False")
            End If
        ElseIf m_oRacingSlide IsNot Nothing AndAlso m_oRacingSlide.PowerPointSlide IsNot Nothing Then
            'Number to Display
            If m_oRacingSlide.PowerPointSlide.Tags.Item("NumberToDisplay") <> "" Then
                cboNumberToDisplay.SelectedItem = CInt(m_oRacingSlide.PowerPointSlide.Tags.Item("NumberToDisplay"))
            Else
                cboNumberToDisplay.SelectedItem = 5
                m_oRacingSlide.PowerPointSlide.Tags.Add("NumberToDisplay", "5")
            End If
            'Score Calculations
            Dim iScoreCalculation As TPLeaderBoardSlide.ScoreCalculation = Nothing
            If m_oRacingSlide.PowerPointSlide.Tags.Item("ScoreCalculation") <> "" Then
                iScoreCalculation = CType([Enum].Parse(GetType(TPLeaderBoardSlide.ScoreCalculation), m_oRacingSlide.PowerPointSlide.Tags.Item("ScoreCalculation")), TPLeaderBoardSlide.ScoreCalculation)
                Select Case iScoreCalculation
                    Case TPLeaderBoardSlide.ScoreCalculation.CUMULATIVE_SCORE
                        cboScoreCalculations.SelectedIndex = 0
                    Case TPLeaderBoardSlide.ScoreCalculation.SINGLE_SCORE
                        cboScoreCalculations.SelectedIndex = 1
                End Select
            Else
                cboScoreCalculations.SelectedIndex = 0
                m_oRacingSlide.PowerPointSlide.Tags.Add("ScoreCalculation", "1")
            End If
            Dim iAnimation As TPLeaderBoardSlide.Animation = Nothing
            If m_oRacingSlide.PowerPointSlide.Tags.Item("Animation") <> "" Then
                iAnimation = CType([Enum].Parse(GetType(TPLeaderBoardSlide.Animation), m_oRacingSlide.PowerPointSlide.Tags.Item("Animation")), TPLeaderBoardSlide.Animation)
                Select Case iAnimation
                    Case TPLeaderBoardSlide.Animation.HORIZONTAL
                        cboAnimation.SelectedIndex = 0
                    Case TPLeaderBoardSlide.Animation.VERTICAL
                        cboAnimation.SelectedIndex = 1
                End Select
            Else
                cboAnimation.SelectedIndex = 0
                ' The enum member is passed straight to Tags.Add and stored as text. Enum.Parse
                ' above reads it back on the next load.
                m_oRacingSlide.PowerPointSlide.Tags.Add("Animation", TPLeaderBoardSlide.Animation.HORIZONTAL)
            End If
            If m_oRacingSlide.PowerPointSlide.Tags.Item("AnimatedImage") <> "" Then
                txtAnimatedImage.Text = m_oRacingSlide.PowerPointSlide.Tags.Item("AnimatedImage")
            Else
                ' With no image tag set, the box shows the g_oSettings value but writes no tag.
                ' The slide stays without an AnimatedImage tag until the user picks a file.
                txtAnimatedImage.Text = g_oSettings.AnimatedImage
            End If
            Dim iAnimationSpeed As TPLeaderBoardSlide.AnimationSpeed = Nothing
            If m_oRacingSlide.PowerPointSlide.Tags.Item("AnimationSpeed") <> "" Then
                iAnimationSpeed = CType([Enum].Parse(GetType(TPLeaderBoardSlide.AnimationSpeed), m_oRacingSlide.PowerPointSlide.Tags.Item("AnimationSpeed")), TPLeaderBoardSlide.AnimationSpeed)
                Select Case iAnimationSpeed
                    Case TPLeaderBoardSlide.AnimationSpeed.SLOWEST
                        cboAnimationSpeed.SelectedIndex = 0
                    Case TPLeaderBoardSlide.AnimationSpeed.SLOW
                        cboAnimationSpeed.SelectedIndex = 1
                    Case TPLeaderBoardSlide.AnimationSpeed.MEDIUM
                        cboAnimationSpeed.SelectedIndex = 2
                    Case TPLeaderBoardSlide.AnimationSpeed.FAST
                        cboAnimationSpeed.SelectedIndex = 3
                    Case TPLeaderBoardSlide.AnimationSpeed.FASTEST
                        cboAnimationSpeed.SelectedIndex = 4
                End Select
            Else
                ' MEDIUM is the default speed and sits at index 2 of the five ordered speeds, from
                ' SLOWEST at 0 to FASTEST at 4.
                cboAnimationSpeed.SelectedIndex = 2
                m_oRacingSlide.PowerPointSlide.Tags.Add("AnimationSpeed", TPLeaderBoardSlide.AnimationSpeed.MEDIUM)
            End If
        Else
            ' Reached for wager slides, and for any slide whose PowerPointSlide is Nothing. It
            ' only sets control values; no slide tags change.
            cboDisplayParticipant.SelectedIndex = 0
            cboNumberToDisplay.SelectedItem = 5
            cboScoreCalculations.SelectedIndex = 0
            chkIncludeTeamsLessThanOne.Checked = False
            chkDisplayCorrectRespondersOnly.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Selects the display text for a bullet style. Any style not listed falls back to the numeric
    ''' text. Selecting an item from code fires cboBulletStyle_SelectedIndexChanged, which returns
    ''' early only while bUpdating is True.
    ''' </summary>
    Public Sub ShowBulletStyle(ByVal style As TTBulletStyle)
        Select Case style
            Case TTBulletStyle.NUMERIC
                cboBulletStyle.SelectedItem = "1, 2, 3, 4"
            Case TTBulletStyle.ALPHA_UPPER
                cboBulletStyle.SelectedItem = "A, B, C, D"
            Case TTBulletStyle.ALPHA_LOWER
                cboBulletStyle.SelectedItem = "a, b, c, d"
            Case TTBulletStyle.ROMAN_UPPER
                cboBulletStyle.SelectedItem = "I, II, III, IV"
            Case TTBulletStyle.ROMAN_LOWER
                cboBulletStyle.SelectedItem = "i, ii, iii, iv"
            Case TTBulletStyle.NUMERIC_ZERO
                cboBulletStyle.SelectedItem = "0, 1, 2, 3"
            Case Else
                cboBulletStyle.SelectedItem = "1, 2, 3, 4"
        End Select
    End Sub
    ''' <summary>
    ''' Fills the combo with four text items. The same texts are matched word for word by
    ''' ShowBulletStyle and by the change handler below.
    ''' </summary>
    Private Sub PopulateBulletStyles()
        cboBulletStyle.Items.Clear()
        cboBulletStyle.Items.Add("A, B, C, D")
        cboBulletStyle.Items.Add("a, b, c, d")
        cboBulletStyle.Items.Add("1, 2, 3, 4")
        cboBulletStyle.Items.Add("0, 1, 2, 3")
    End Sub
    ''' <summary>
    ''' Turns the chosen text back into a style. Text that matches no case keeps the ALPHA_UPPER
    ''' starting value.
    ''' </summary>
    Private Sub cboBulletStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBulletStyle.SelectedIndexChanged
        If Not bUpdating Then
            Dim iBulletStyle As TTBulletStyle = TTBulletStyle.ALPHA_UPPER
            Select Case cboBulletStyle.Text
                Case "a, b, c, d"
                    iBulletStyle = TTBulletStyle.ALPHA_LOWER
                Case "i, ii, iii, iv"
                    iBulletStyle = TTBulletStyle.ROMAN_LOWER
                Case "1, 2, 3, 4"
                    iBulletStyle = TTBulletStyle.NUMERIC
                Case "A, B, C, D"
                    iBulletStyle = TTBulletStyle.ALPHA_UPPER
                Case "I, II, III, IV"
                    iBulletStyle = TTBulletStyle.ROMAN_UPPER
                Case "0, 1, 2, 3"
                    iBulletStyle = TTBulletStyle.NUMERIC_ZERO
            End Select
            SetBulletStyle(iBulletStyle)
        End If
    End Sub
    ''' <summary>
    ''' Returns early when the style is unchanged, so reselecting the same item does not rewrite the
    ''' slide. Otherwise it updates the question model first, then the slide itself.
    ''' </summary>
    Private Sub SetBulletStyle(ByVal style As TTBulletStyle)
        Dim oMultiChoiceQuestion As MultiChoiceQuestion = m_oWagerSlide.Question
        If oMultiChoiceQuestion.BulletStyle = style Then Exit Sub
        oMultiChoiceQuestion.BulletStyle = style
        m_oWagerSlide.SetBulletStyle(style)
    End Sub
    Private Sub cboNumberToDisplay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNumberToDisplay.SelectedIndexChanged
        If Not bUpdating Then
            ' SelectedItem is an Object holding one of the Integer items. It is converted to
            ' Integer when passed to SetNumberToDisplay.
            SetNumberToDisplay(cboNumberToDisplay.SelectedItem)
        End If
    End Sub
    Private Sub cboScoreCalculations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScoreCalculations.SelectedIndexChanged
        If Not bUpdating Then
            Dim iScoreCalculation As TPLeaderBoardSlide.ScoreCalculation
            ' Index 0 maps to cumulative and 1 to single, matching the order SetControls uses. Any
            ' other index leaves the variable at its default value.
            Select Case cboScoreCalculations.SelectedIndex
                Case 0
                    iScoreCalculation = TPLeaderBoardSlide.ScoreCalculation.CUMULATIVE_SCORE
                Case 1
                    iScoreCalculation = TPLeaderBoardSlide.ScoreCalculation.SINGLE_SCORE
            End Select
            SetScoreCalculations(iScoreCalculation)
        End If
    End Sub
    Private Sub chkIncludeTeamsLessThanOne_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeTeamsLessThanOne.CheckedChanged
        If Not bUpdating Then
            SetIncludeTeamsWithLessThanOnePoint(chkIncludeTeamsLessThanOne.Checked)
        End If
    End Sub
    Private Sub chkAcceptCorrectRespondersOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisplayCorrectRespondersOnly.CheckedChanged
        If Not bUpdating Then
            SetAcceptCorrectRespondersOnly(chkDisplayCorrectRespondersOnly.Checked)
        End If
    End Sub
    Private Sub cboDisplayParticipant_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDisplayParticipant.SelectedIndexChanged
        If Not bUpdating Then
            Dim iParticipantDisplay As TPLeaderBoardSlide.ParticipantDisplay
            ' The indexes follow SetControls: 0 is NAMES, 1 is USER_ID, 2 is DEVICE_ID.
            Select Case cboDisplayParticipant.SelectedIndex
                Case 0
                    iParticipantDisplay = TPLeaderBoardSlide.ParticipantDisplay.NAMES
                Case 1
                    iParticipantDisplay = TPLeaderBoardSlide.ParticipantDisplay.USER_ID
                Case 2
                    iParticipantDisplay = TPLeaderBoardSlide.ParticipantDisplay.DEVICE_ID
            End Select
            SetDisplayParticipant(iParticipantDisplay)
        End If
    End Sub
    ''' <summary>
    ''' Writes only when a leaderboard slide is loaded and reports IsLeaderBoardSlide. Tags.Add
    ''' replaces any value already stored under the same name.
    ''' </summary>
    Private Sub SetDisplayParticipant(ByVal iParticipantDisplay As TPLeaderBoardSlide.ParticipantDisplay)
        If m_oLeaderBoardSlide IsNot Nothing AndAlso m_oLeaderBoardSlide.IsLeaderBoardSlide Then
            If m_oLeaderBoardSlide.PowerPointSlide IsNot Nothing Then
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("ParticipantDisplay", iParticipantDisplay)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The leaderboard slide is tried first and the racing slide second. A racing slide is written
    ''' only if its IsLeaderBoardSlide property is True.
    ''' </summary>
    Private Sub SetNumberToDisplay(ByVal iNumberToDisplay As Integer)
        If m_oLeaderBoardSlide IsNot Nothing AndAlso m_oLeaderBoardSlide.IsLeaderBoardSlide Then
            If m_oLeaderBoardSlide.PowerPointSlide IsNot Nothing Then
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("NumberToDisplay", iNumberToDisplay)
            End If
        ElseIf m_oRacingSlide IsNot Nothing AndAlso m_oRacingSlide.IsLeaderBoardSlide Then
            If m_oRacingSlide.PowerPointSlide IsNot Nothing Then
                m_oRacingSlide.PowerPointSlide.Tags.Add("NumberToDisplay", iNumberToDisplay)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same leaderboard-then-racing order as SetNumberToDisplay. The enum value is stored
    ''' as text, and SetControls parses it back.
    ''' </summary>
    Private Sub SetScoreCalculations(ByVal iScoreCalculation As TPLeaderBoardSlide.ScoreCalculation)
        If m_oLeaderBoardSlide IsNot Nothing AndAlso m_oLeaderBoardSlide.IsLeaderBoardSlide Then
            If m_oLeaderBoardSlide.PowerPointSlide IsNot Nothing Then
                m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("ScoreCalculation", iScoreCalculation)
            End If
        ElseIf m_oRacingSlide IsNot Nothing AndAlso m_oRacingSlide.IsLeaderBoardSlide Then
            If m_oRacingSlide.PowerPointSlide IsNot Nothing Then
                m_oRacingSlide.PowerPointSlide.Tags.Add("ScoreCalculation", iScoreCalculation)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the literal text True or False, which SetControls compares in upper case on the next
    ''' load.
    ''' </summary>
    Private Sub SetIncludeTeamsWithLessThanOnePoint(ByVal bEnabled As Boolean)
        If m_oLeaderBoardSlide IsNot Nothing AndAlso m_oLeaderBoardSlide.IsLeaderBoardSlide Then
            If m_oLeaderBoardSlide.PowerPointSlide IsNot Nothing Then
                If bEnabled Then
                    m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("DisplayPointsLessThanOne", "True")
                Else
                    m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("DisplayPointsLessThanOne", "False")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same True/False text for the CorrectOnly tag. It writes to leaderboard slides only.
    ''' </summary>
    Private Sub SetAcceptCorrectRespondersOnly(ByVal bEnabled As Boolean)
        If m_oLeaderBoardSlide IsNot Nothing AndAlso m_oLeaderBoardSlide.IsLeaderBoardSlide Then
            If m_oLeaderBoardSlide.PowerPointSlide IsNot Nothing Then
                If bEnabled Then
                    m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("CorrectOnly", "True")
                Else
                    m_oLeaderBoardSlide.PowerPointSlide.Tags.Add("CorrectOnly", "False")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Has no bUpdating check, because it runs only on a button click. The tag and text box change
    ''' only when the dialog returns OK and the chosen file exists. A cancelled dialog leaves both
    ''' as they were.
    ''' </summary>
    Private Sub btnAnimatedImage_Click(sender As System.Object, e As System.EventArgs) Handles btnAnimatedImage.Click
        If m_oRacingSlide IsNot Nothing AndAlso m_oRacingSlide.PowerPointSlide IsNot Nothing Then
            Dim ofd As New OpenFileDialog
            ' The filter joins the localized label to one pattern list, separated by a pipe, so
            ' every listed picture type shows under a single entry.
            ofd.Filter = My.Resources.Localization.AllPictures + "|*.emf;*.wmf;*.jpg;*.jpeg;*.jfif;*.jpe;*.png;*.bmp;*.dib;*.rle;*.bmz;*.gif;*.gfa;*.emz;*.wmz;*.pcz;*.tif;*.tiff;*.cdr;*.cgm;*.eps;*.pct;*.pict;*.wpg"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK AndAlso IO.File.Exists(ofd.FileName) Then
                m_oRacingSlide.PowerPointSlide.Tags.Add("AnimatedImage", ofd.FileName)
                txtAnimatedImage.Text = ofd.FileName
            End If
        End If
    End Sub
    Private Sub cboAnimation_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAnimation.SelectedIndexChanged
        If Not bUpdating AndAlso m_oRacingSlide IsNot Nothing AndAlso m_oRacingSlide.PowerPointSlide IsNot Nothing Then
            ' Index 0 stores HORIZONTAL and 1 stores VERTICAL. Any other index writes nothing.
            Select Case cboAnimation.SelectedIndex
                Case 0
                    m_oRacingSlide.PowerPointSlide.Tags.Add("Animation", TPLeaderBoardSlide.Animation.HORIZONTAL)
                Case 1
                    m_oRacingSlide.PowerPointSlide.Tags.Add("Animation", TPLeaderBoardSlide.Animation.VERTICAL)
            End Select
        End If
    End Sub
    Private Sub cboAnimationSpeed_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAnimationSpeed.SelectedIndexChanged
        If Not bUpdating AndAlso m_oRacingSlide IsNot Nothing AndAlso m_oRacingSlide.PowerPointSlide IsNot Nothing Then
            ' The five indexes map in order from SLOWEST to FASTEST, matching the selection logic
            ' in SetControls.
            Select Case cboAnimationSpeed.SelectedIndex
                Case 0
                    m_oRacingSlide.PowerPointSlide.Tags.Add("AnimationSpeed", TPLeaderBoardSlide.AnimationSpeed.SLOWEST)
                Case 1
                    m_oRacingSlide.PowerPointSlide.Tags.Add("AnimationSpeed", TPLeaderBoardSlide.AnimationSpeed.SLOW)
                Case 2
                    m_oRacingSlide.PowerPointSlide.Tags.Add("AnimationSpeed", TPLeaderBoardSlide.AnimationSpeed.MEDIUM)
                Case 3
                    m_oRacingSlide.PowerPointSlide.Tags.Add("AnimationSpeed", TPLeaderBoardSlide.AnimationSpeed.FAST)
                Case 4
                    m_oRacingSlide.PowerPointSlide.Tags.Add("AnimationSpeed", TPLeaderBoardSlide.AnimationSpeed.FASTEST)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Acts only on slides reporting IsPollingSlide, then casts to TPPollingSlide to reach
    ''' FindEffect. The tag is always written. The effect named TPPolling is changed only if
    ''' FindEffect finds it.
    ''' </summary>
    Private Sub chkAutomaticallyOpenPolling_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAutomaticallyOpenPolling.CheckedChanged
        If Not bUpdating AndAlso m_oTPSlide IsNot Nothing AndAlso m_oTPSlide.PowerPointSlide IsNot Nothing AndAlso m_oTPSlide.IsPollingSlide Then
            Dim oPollingSlide As TPPollingSlide = CType(m_oTPSlide, TPPollingSlide)
            Dim oEffect As PowerPoint.Effect = Nothing
            If chkAutomaticallyOpenPolling.Checked Then
                m_oTPSlide.PowerPointSlide.Tags.Add("AutoOpenPoll", "True")
                oEffect = oPollingSlide.FindEffect("TPPolling", Core.MsoTriState.msoFalse, False)
                If oEffect IsNot Nothing Then
                    ' With Previous makes the polling effect start together with the animation
                    ' before it, without a click.
                    oEffect.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious
                End If
            Else
                m_oTPSlide.PowerPointSlide.Tags.Add("AutoOpenPoll", "False")
                oEffect = oPollingSlide.FindEffect("TPPolling", Core.MsoTriState.msoFalse, False)
                If oEffect IsNot Nothing Then
                    ' On Page Click makes the polling effect wait for a click during the show,
                    ' matching the False tag.
                    oEffect.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick
                End If
            End If
        End If
    End Sub
End Class
