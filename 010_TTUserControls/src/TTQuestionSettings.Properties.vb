' Holds the state and public entry points of a question-settings pane. SetQuestion takes a
' question, builds the controls for its question type, enables or disables them according to the
' question's read-only flag, and then syncs the narrative checkbox and combo. While it loads,
' bUpdating and bIgnoreBladePropertyChange stay raised and are cleared at the end. The four option
' buttons expose their expanded state, and SettingsPaneChanged fires only on a real change. Clear
' and LoseFocus let the host empty the pane or flush an edit in progress.
Imports Lorvonia.TTSessionLibrary

Partial Public Class TTQuestionSettings
    Inherits System.Windows.Forms.UserControl

    Private bInDraleZa As Boolean = False
    Private bIsOffice2007 As Boolean = False

    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub RegisterClass(ByVal key As String)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub UnregisterClass(ByVal key As String)
    End Sub

    Private m_IsInSessionEditor As Boolean = False

    ''' <summary>
    ''' The getter reads only the polling button, while the setter writes all four buttons, so the
    ''' value stays consistent as long as it is set through this property.
    ''' </summary>
    Public Property HasTransition() As Boolean
        Get
            Return btnPollingOptions.HasTransition
        End Get
        Set(ByVal value As Boolean)
            btnPollingOptions.HasTransition = value
            btnQuestionOptions.HasTransition = value
            btnGroupingOptions.HasTransition = value
            btnScoringOptions.HasTransition = value
        End Set
    End Property

    Public Property IsInSessionEditor() As Boolean
        Get
            Return m_IsInSessionEditor
        End Get
        Set(ByVal value As Boolean)
            m_IsInSessionEditor = value
        End Set
    End Property

    Public Property InDraleZa() As Boolean
        Get
            Return bInDraleZa
        End Get
        Set(ByVal value As Boolean)
            bInDraleZa = value
        End Set
    End Property

    Public Property IsOffice2007() As Boolean
        Get
            Return bIsOffice2007
        End Get
        Set(ByVal value As Boolean)
            bIsOffice2007 = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1,1, and each ScaleControl call replaces it with the latest factor rather than
    ''' multiplying it in.
    ''' </summary>
    Private _scaleFactor As New SizeF(1, 1)
    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub
    ''' <summary>
    ''' SettingsPaneChanged fires only when the value actually differs, so assigning the current
    ''' state raises nothing; the three expansion properties below follow the same rule.
    ''' </summary>
    Public Property QuestionOptionsExpanded() As Boolean
        Get
            Return btnQuestionOptions.Expanded
        End Get
        Set(ByVal value As Boolean)
            If btnQuestionOptions.Expanded <> value Then
                btnQuestionOptions.Expanded = value
                RaiseEvent SettingsPaneChanged()
            End If
        End Set
    End Property
    Public Property ScoringOptionsExpanded() As Boolean
        Get
            Return btnScoringOptions.Expanded
        End Get
        Set(ByVal value As Boolean)
            If btnScoringOptions.Expanded <> value Then
                btnScoringOptions.Expanded = value
                RaiseEvent SettingsPaneChanged()
            End If
        End Set
    End Property
    Public Property PollingOptionsExpanded() As Boolean
        Get
            Return btnPollingOptions.Expanded
        End Get
        Set(ByVal value As Boolean)
            If btnPollingOptions.Expanded <> value Then
                btnPollingOptions.Expanded = value
                RaiseEvent SettingsPaneChanged()
            End If
        End Set
    End Property
    Public Property GroupingOptionsExpanded() As Boolean
        Get
            Return btnGroupingOptions.Expanded
        End Get
        Set(ByVal value As Boolean)
            If btnGroupingOptions.Expanded <> value Then
                btnGroupingOptions.Expanded = value
                RaiseEvent SettingsPaneChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so the question's events reach this control's handlers; it stays Nothing
    ''' until SetQuestion and again after Clear.
    ''' </summary>
    Private WithEvents oQuestion As ITTQuestion = Nothing
    Private bUpdating As Boolean = False
    Private bIgnoreBladePropertyChange As Boolean = False
    Private bIgnoreAnswersChanged As Boolean = False
    ''' <summary>
    ''' Assigning this property reloads the combo at once, whereas SetQuestion writes _narratives
    ''' directly and reloads the combo itself at the end.
    ''' </summary>
    Public Property Narratives() As List(Of TTNarrative)
        Get
            Return _narratives
        End Get
        Set(ByVal value As List(Of TTNarrative))
            _narratives = value
            loadNarrativesOnCombo()
        End Set
    End Property

    Private iTabIndex As Integer = 0

    Private CorrectValueBackColor1 As Color = System.Drawing.Color.FromArgb(255, 230, 230, 230)
    Private CorrectValueBackColor2 As Color = System.Drawing.Color.FromArgb(255, 179, 179, 179)

    Private matchingItems As New List(Of CYVIRO.TTDoubleBufferedPanel)

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        cboResponses.SelectedItem = "2"
        cboBulletStyle.SelectedItem = "Normal"

        ' Ends the label five scaled pixels before the minimum box; for example, tbMinimum.Left
        ' 120, lblMin.Left 10 and scale 1 give width 105, and lblMax copies that width so both
        ' labels line up.
        lblMin.Width = CInt(tbMinimum.Left - (lblMin.Left) - (5 * _scaleFactor.Width))
        lblMax.Width = lblMin.Width

        For i As Integer = 1 To 60
            cboPollingCycle.Items.Add(i)
        Next
        ' The items run from 1 to 60, so index 1 selects the value 2.
        cboPollingCycle.SelectedIndex = 1

        tips.SetToolTip(btnExcludeFromGrading, btnExcludeFromGrading.ButtonText)
        tips.SetToolTip(btnConvert, btnConvert.ButtonText)
        Me.DoubleBuffered = True

        'To make sure a new question doesn't have previous controls showing
        HideAllControls()

        lblNoQuestionSelected.Visible = True
        ' oQuestion is still Nothing here, so this unchecks the narrative box and hides the combo.
        hideOrShowNarr(oQuestion)

    End Sub


    ''' <summary>
    ''' Existing controls are torn down only when a different question object arrives, so reloading
    ''' the same object keeps them. SuspendLayout is paired with the ResumeLayout further down.
    ''' </summary>
    Public Sub SetQuestion(ByRef Question As ITTQuestion, narratives As List(Of TTNarrative))
        Me.SuspendLayout()

        If oQuestion IsNot Question Then
            HideAllControls()
        End If

        oQuestion = Question
        btnPollingOptions.Visible = True
        ' Turn off the event that handles the value changed events in the controls for
        ' the scoringpane so that setting the values from the question doesn't trigger
        ' those events.
        bUpdating = True

        ' Setting the selected item text doesn't trigger a change event if it's the 
        ' same as what is already selected.  But the setting of the selection above does 
        ' trigger the change event that sets the number of responses to 2.  So we set the
        ' number of responses to 2 here to make sure any change events get triggered.
        cboResponses.SelectedItem = "2"
        bIgnoreBladePropertyChange = True

        ' Restarts at 1 on every load.
        iTabIndex = 1

        _narratives = narratives


        ' Reset on every load because the HotSpot branch hides it, and otherwise a later question
        ' type would inherit that hidden state.
        chkSpeedScoring.Visible = True

        ' Question must not be Nothing here.
        Select Case oQuestion.TPQuestionType
            ' Both single- and multi-response questions use the same control set, and a type not
            ' listed here adds no controls.
            Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse
                AddMultipleChoiceControls()
            Case TTQuestionType.ShortAnswer
                AddShortAnswerControls()
            Case TTQuestionType.Numeric
                AddNumericControls()
            Case TTQuestionType.Essay
                AddEssayControls()
            Case TTQuestionType.PriorityRanking
                AddPriorityRankingControls()
            Case TTQuestionType.Matching
                AddMatchingControls()
            Case TTQuestionType.HotSpot
                AddHotSpotControls()
                chkSpeedScoring.Visible = False
                chkCorrectAnswerIndicator.Visible = False
            Case TTQuestionType.M2M
                AddM2MControls()

        End Select

        ' Recursively enables or disables the whole tree to match the question's read-only flag.
        ToggleControls(Me, Not Question.Base.IsReadOnly)

        ' Applied after ToggleControls, so the narrative checkbox stays hidden in that mode
        ' whatever its enabled state.
        If Me.InDraleZa Then
            cbkNarratives.Visible = False
        End If
        ' Session-editor adjustments apply only to editable questions.
        If Not Question.Base.IsReadOnly Then
            ToggleSettingsForSessionEditor()
        End If
        btnPollingOptions.Visible = True

        ' Reset the update flag now that we've set the question into the control
        bUpdating = False
        bIgnoreBladePropertyChange = False
        ' The message shows only in the session editor and only while saving to the participant
        ' list is checked.
        lblSaveToPListMsg.Visible = m_IsInSessionEditor AndAlso chkSaveToParticipantList.Checked
        Me.ResumeLayout()
        'As of Dec 27 make sure to refresh the response weights panel after setting the question above
        If Not pnlResponseWeights Is Nothing Then
            ' An invisible panel is skipped because it has nothing to repaint.
            If pnlResponseWeights.Visible Then
                pnlResponseWeights.Refresh()
            End If
        End If
        'Sept 14 - Set instance of narrative
        hideOrShowNarr(Question)
        ' Runs after hideOrShowNarr, so the combo is filled once its visibility has already been
        ' decided.
        loadNarrativesOnCombo()
    End Sub

    ''' <summary>
    ''' The handler is detached while Checked is set from code so cbkNarratives_CheckedChanged does
    ''' not react, then reattached. The callers shown pass either Nothing or the current oQuestion,
    ''' so the Nothing test on the argument also guards the read of oQuestion.NarrativeGUID.
    ''' </summary>
    Private Sub hideOrShowNarr(question As ITTQuestion)
        RemoveHandler cbkNarratives.CheckedChanged, AddressOf cbkNarratives_CheckedChanged
        If question IsNot Nothing AndAlso Not oQuestion.NarrativeGUID = Guid.Empty Then
            cbkNarratives.Checked = True
            cmbNarratives.Visible = True
        Else
            cbkNarratives.Checked = False
            cmbNarratives.Visible = False
        End If
        AddHandler cbkNarratives.CheckedChanged, AddressOf cbkNarratives_CheckedChanged

    End Sub


    ''' <summary>
    ''' Panels, labels, TTButtons and this control itself are always left enabled, because a
    ''' disabled container in WinForms disables all of its children; only the leaf input controls
    ''' take enableControls.
    ''' </summary>
    Public Sub ToggleControls(ByRef parentCtrl As Control, ByVal enableControls As Boolean)

        If Not (TypeOf parentCtrl Is Panel OrElse TypeOf parentCtrl Is Label OrElse TypeOf parentCtrl Is CYVIRO.TTButton OrElse TypeOf parentCtrl Is TTQuestionSettings) Then
            parentCtrl.Enabled = enableControls
        Else
            parentCtrl.Enabled = True
        End If

        If parentCtrl.HasChildren Then
            For Each ctrl As Control In parentCtrl.Controls
                ToggleControls(ctrl, enableControls)
            Next
        End If

    End Sub

    

    ''' <summary>
    ''' Dropping the reference also detaches the WithEvents handlers from the old question.
    ''' </summary>
    Public Sub Clear()
        Me.oQuestion = Nothing
        HideAllControls()
        lblNoQuestionSelected.Visible = True
    End Sub

    ''' <summary>
    ''' Raises LostFocus on whichever numeric or short-answer text box has focus, so its own handler
    ''' commits a typed value before focus is cleared. Other question types and other controls just
    ''' lose focus, and nothing happens when no question is loaded.
    ''' </summary>
    Public Sub LoseFocus()
        If Not (oQuestion Is Nothing) Then
            Dim args As System.EventArgs = New EventArgs
            If (oQuestion.TPQuestionType = TTQuestionType.Numeric) Then
                If (Me.ActiveControl Is tbAcceptableValue) Then
                    Me.InvokeLostFocus(tbAcceptableValue, args)
                End If

                If (Me.ActiveControl Is tbMinimum) Then
                    Me.InvokeLostFocus(tbMinimum, args)
                End If

                If (Me.ActiveControl Is tbMaximum) Then
                    Me.InvokeLostFocus(tbMaximum, args)
                End If
            End If

            If (oQuestion.TPQuestionType = TTQuestionType.ShortAnswer) Then
                If (Me.ActiveControl Is tbKeywords) Then
                    Me.InvokeLostFocus(tbKeywords, args)
                End If
            End If

            Me.ActiveControl = Nothing
        End If
    End Sub

End Class
