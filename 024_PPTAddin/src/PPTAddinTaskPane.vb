' Hosts the slide settings shown in the PowerPoint add-in's task pane and keeps it in step with
' the slide being edited. ShowTPSlide is the main entry: it records the slide in shared fields and
' decides which settings panels and tabs appear: question, object (chart and countdown) and
' competition. ShowTPChart and ShowTPCountdown focus the object settings on one shape. Events
' raised by the question settings control are passed back to the current edit slide, which is cast
' to the needed slide type. The expanded state of the option groups is copied to and from
' g_oSettings, and the InNew and InUpdateSettingsPane flags stop those copies from feeding back
' into each other.
Imports Lorvonia.TTSessionLibrary
Imports TTChart
Imports TTUserControls
Imports Microsoft.Office.Interop

''' <summary>
''' These COM attributes give the control a fixed ProgId and Guid so it can be created by name
''' through COM interop.
''' </summary>
<System.Runtime.InteropServices.ProgId("_DraleZa6.PPTAddinTaskPane")>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.Guid("19B0E2E6-45DE-4859-869B-70528885E55E")>
Public Class PPTAddinTaskPane
    Inherits System.Windows.Forms.UserControl

    <System.Runtime.InteropServices.ComRegisterFunction()>
    Private Shared Sub RegisterClass(key As String)
        ' Add code here for running when class is registered for COM interop.
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()>
    Private Shared Sub UnregisterClass(key As String)
        ' Add code to execute when user unregisters assembly. 
    End Sub


    ''' <summary>
    ''' InNew stays True until the very end, so SettingsPaneChanged events raised while the designer
    ''' builds the controls are not saved to g_oSettings.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        If PowerPointVersion = POWERPOINT2007 Then
            TtQuestionSettings.IsOffice2007 = True
        End If
        'Add any initialization after the InitializeComponent() call.
        InNew = False
    End Sub


    ''' <summary>
    ''' Set to False only at the end of the constructor; while True, SettingsPaneChanged does not
    ''' write back settings.
    ''' </summary>
    Private InNew As Boolean = True
    ''' <summary>
    ''' True while UpdateSettingsPane pushes stored values into the control, so the change events
    ''' this causes are not saved straight back.
    ''' </summary>
    Private InUpdateSettingsPane As Object = False

    ''' <summary>
    ''' These are Shared, so every instance of the pane sees the slide and shapes most recently
    ''' passed to any of them.
    ''' </summary>
    Private Shared _PollingSlide As TPPollingSlide = Nothing
    Private Shared _TPSlide As ITPSlide = Nothing
    Private Shared _TPChartShape As PowerPoint.Shape = Nothing
    Private Shared _TPCountdownShape As PowerPoint.Shape = Nothing

    ''' <summary>
    ''' Loads the saved expanded or collapsed state of the four option groups into the question
    ''' settings control. Any exception is swallowed, and the guard flag is cleared either way.
    ''' </summary>
    Public Sub UpdateSettingsPane()
        InUpdateSettingsPane = True
        Try
            TtQuestionSettings.ScoringOptionsExpanded = g_oSettings.ScoringOptionsExpanded
            TtQuestionSettings.GroupingOptionsExpanded = g_oSettings.GroupingOptionsExpanded
            TtQuestionSettings.PollingOptionsExpanded = g_oSettings.PollingOptionsExpanded
            TtQuestionSettings.QuestionOptionsExpanded = g_oSettings.QuestionOptionsExpanded
        Catch ex As Exception
        End Try
        InUpdateSettingsPane = False
    End Sub

    ''' <summary>
    ''' Shows object settings focused on the chart (chart group expanded, countdown collapsed) and
    ''' switches to the chart tab. The convert panel is hidden first and shown again only if a
    ''' polling slide is given and DetermineConvertVisibilty allows it.
    ''' </summary>
    Public Sub ShowTPChart(oPollingSlide As TPPollingSlide, ByRef oChartShape As PowerPoint.Shape)
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent)
        _TPChartShape = oChartShape
        pnlConvert.Visible = False

        If Not oChartShape Is Nothing Then
            questionSettingsPane.TTObjectSettings.Show()
            questionSettingsPane.TTObjectSettings.SetTPChart(g_oCurrentEditTPSlide, oChartShape)
            questionSettingsPane.TTObjectSettings.btnChart.Expanded = True
            questionSettingsPane.TTObjectSettings.btnCountdown.Expanded = False

            questionSettingsPane.tabOptions.SelectedTab = questionSettingsPane.tabChartOptions
        End If

        If Not oPollingSlide Is Nothing Then
            questionSettingsPane.TtQuestionSettings.Show()
            questionSettingsPane.TtQuestionSettings.SetQuestion(_PollingSlide.Question, _PollingSlide.Question.Parent.Narratives)
            picConditionalBranching.Visible = _PollingSlide.HasBranching
            pnlConvert.Visible = DetermineConvertVisibilty()
        End If
    End Sub
    ''' <summary>
    ''' Same steps as ShowTPChart, but with the countdown shape: the countdown group is expanded and
    ''' the chart group collapsed.
    ''' </summary>
    Public Sub ShowTPCountdown(oPollingSlide As TPPollingSlide, ByRef oCountdownShape As PowerPoint.Shape)
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent)
        _TPCountdownShape = oCountdownShape
        pnlConvert.Visible = False

        If Not oCountdownShape Is Nothing Then
            questionSettingsPane.TTObjectSettings.Show()
            questionSettingsPane.TTObjectSettings.SetTPCountdown(g_oCurrentEditTPSlide, oCountdownShape)
            questionSettingsPane.TTObjectSettings.btnChart.Expanded = False
            questionSettingsPane.TTObjectSettings.btnCountdown.Expanded = True

            questionSettingsPane.tabOptions.SelectedTab = questionSettingsPane.tabChartOptions
        End If

        If Not oPollingSlide Is Nothing Then
            questionSettingsPane.TtQuestionSettings.Show()
            questionSettingsPane.TtQuestionSettings.SetQuestion(_PollingSlide.Question, _PollingSlide.Question.Parent.Narratives)
            picConditionalBranching.Visible = _PollingSlide.HasBranching
            pnlConvert.Visible = DetermineConvertVisibilty()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the whole pane for a slide. It works out four flags, fills the panels, adjusts the
    ''' tab set, then applies the flags together at the end while layout is suspended.
    ''' </summary>
    Public Sub ShowTPSlide(oSlide As ITPSlide)

        Dim ShowSlideSettings As Boolean = False
        Dim ShowChartSettings As Boolean = False
        Dim ShowCompetitionSlideSettings As Boolean = False
        Dim ShowConvertButton As Boolean = False

        If oSlide Is Nothing Then
            TTLog.LogTrace(TTLog.LogEventType.DataEvent, "SlideType", "null")
        Else
            TTLog.LogTrace(TTLog.LogEventType.DataEvent, "SlideType", oSlide.Name)
        End If

        _TPSlide = oSlide
        _PollingSlide = Nothing
        ' Hidden at once; the final visibility comes from ShowChartSettings at the end.
        questionSettingsPane.TTObjectSettings.Visible = False
        'Stop redrawing while we figure out how we should look
        questionSettingsPane.SuspendLayout()

        ' With no slide, or while the presentation is being converted, all tabs are hidden and
        ' every flag stays False, so every panel ends up hidden.
        If oSlide Is Nothing OrElse TPSlides.IsConvertingPresentation Then
            tabOptions.Visible = False
            picConditionalBranching.Visible = False
        Else
            tabOptions.Visible = True
            ShowConvertButton = False
            ShowChartSettings = False
            ' Reads as (SlideType = WagerSlide) = False, meaning not a wager slide. Wager and
            ' ranking data slides go to the competition settings even though they are polling
            ' slides.
            If oSlide.IsPollingSlide AndAlso oSlide.SlideType = ITPSlide.TPSlideType.WagerSlide = False AndAlso
                    oSlide.SlideType <> ITPSlide.TPSlideType.RankingDataSlide Then
                _PollingSlide = CType(oSlide, TPPollingSlide)
                ShowChartSettings = True

                If _PollingSlide IsNot Nothing Then
                    ShowSlideSettings = True
                    questionSettingsPane.TtQuestionSettings.SetQuestion(_PollingSlide.Question, _PollingSlide.Question.Parent.Narratives)
                    picConditionalBranching.Visible = _PollingSlide.HasBranching
                    ShowConvertButton = DetermineConvertVisibilty()
                End If
            Else
                picConditionalBranching.Visible = False
                ShowSlideSettings = False
                ShowCompetitionSlideSettings = True
                questionSettingsPane.TtCompetitionSlideSettings.SetTPSlide(oSlide)
                ShowConvertButton = False
            End If

            'Decide if we need to show TPChart Settings options
            If GetShape(oSlide.PowerPointSlide, "TPEditChart") IsNot Nothing Then
                questionSettingsPane.TTObjectSettings.SetTPEditChart(oSlide)
                ShowChartSettings = True
            ElseIf oSlide.ChartType <> ITPChart.TpChartType.NONE Then
                questionSettingsPane.TTObjectSettings.SetTPChart(oSlide, GetShape(oSlide.PowerPointSlide, "TPChart"))
                ShowChartSettings = True
            Else
                questionSettingsPane.TTObjectSettings.SetTPChart(oSlide, Nothing)
            End If

            'Do we have a countdown timer?
            Dim tpTimer As List(Of iTPSlideObject) = oSlide.GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
            ' Countdown settings appear only when the slide has exactly one countdown timer. With
            ' zero or several timers, Nothing is passed.
            If tpTimer.Count = 1 Then
                ShowChartSettings = True
                questionSettingsPane.TTObjectSettings.SetTPCountdown(oSlide, GetShape(oSlide.PowerPointSlide, "TPCountdown"))
            Else
                questionSettingsPane.TTObjectSettings.SetTPCountdown(oSlide, Nothing)
            End If

            'Options for tabs are based on ShowChartSettings
            If ShowChartSettings = False Then
                ' The chart tab is removed or added back so it matches ShowChartSettings. The
                ' Contains checks stop it being added twice or removed when absent.
                If questionSettingsPane.tabOptions.TabPages.Contains(questionSettingsPane.tabChartOptions) Then
                    questionSettingsPane.tabOptions.TabPages.Remove(questionSettingsPane.tabChartOptions)
                End If
            Else
                If questionSettingsPane.tabOptions.TabPages.Contains(questionSettingsPane.tabChartOptions) = False Then
                    questionSettingsPane.tabOptions.TabPages.Add(questionSettingsPane.tabChartOptions)
                End If
            End If

            'Should be hide question settings?
            If oSlide.IsResultSlide AndAlso Not oSlide.IsPollingSlide Then
                If questionSettingsPane.tabOptions.TabPages.Contains(questionSettingsPane.tabQuestionOptions) Then
                    questionSettingsPane.tabOptions.TabPages.Remove(questionSettingsPane.tabQuestionOptions)
                End If
            Else
                If questionSettingsPane.tabOptions.TabPages.Contains(questionSettingsPane.tabQuestionOptions) = False Then
                    ' Inserted at index 0 so the question tab is always the first tab when it
                    ' comes back.
                    questionSettingsPane.tabOptions.TabPages.Insert(0, questionSettingsPane.tabQuestionOptions)
                End If
            End If

            ' With a single tab, button style with a fixed item size of 0 by 1 pixels shrinks the
            ' tab header strip to almost nothing. With more tabs, the normal headers come back,
            ' sized 42 by 18 scaled; for example, a scale of 1.5 gives 63 by 27.
            If questionSettingsPane.tabOptions.TabPages.Count = 1 Then
                questionSettingsPane.tabOptions.Appearance = TabAppearance.Buttons
                questionSettingsPane.tabOptions.SizeMode = TabSizeMode.Fixed
                questionSettingsPane.tabOptions.ItemSize = New Size(0, 1)
                questionSettingsPane.tabOptions.Multiline = True
            Else
                questionSettingsPane.tabOptions.Appearance = TabAppearance.Normal
                questionSettingsPane.tabOptions.SizeMode = TabSizeMode.Normal
                questionSettingsPane.tabOptions.ItemSize = New Size(42 * scaleFactor.Width, 18 * scaleFactor.Height)
                questionSettingsPane.tabOptions.Multiline = False
            End If
        End If

        'Are we to show either Pane?
        questionSettingsPane.TtQuestionSettings.Visible = ShowSlideSettings
        questionSettingsPane.TTObjectSettings.Visible = ShowChartSettings
        questionSettingsPane.TtCompetitionSlideSettings.Visible = ShowCompetitionSlideSettings
        pnlConvert.Visible = ShowConvertButton

        questionSettingsPane.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' True only when the current edit slide is a polling slide whose IsReadOnly tag is not "TRUE"
    ''' (compared case-insensitively), and is a multiple choice slide without group assignment whose
    ''' question type is single response. As a side effect it sets _PollingSlide to the current edit
    ''' slide whenever that slide is a polling slide.
    ''' </summary>
    Private Function DetermineConvertVisibilty() As Boolean
        If Not g_oCurrentEditTPSlide Is Nothing Then
            If g_oCurrentEditTPSlide.IsPollingSlide Then
                _PollingSlide = CType(g_oCurrentEditTPSlide, TPPollingSlide)
                If g_oCurrentEditTPSlide.PowerPointSlide.Tags.Item("IsReadOnly").ToUpper = "TRUE" Then
                    Return False
                ElseIf _PollingSlide.SlideType = ITPSlide.TPSlideType.MultiChoiceSlide AndAlso _PollingSlide.Question.GroupAssignment = False Then
                    If _PollingSlide.Question.TPQuestionType = TTQuestionType.SingleResponse Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function


    Private Sub picConditionalBranching_Click(sender As Object, e As EventArgs) Handles picConditionalBranching.Click
        DisplayConditionalBranching()
    End Sub

    ''' <summary>
    ''' After the user confirms, this turns the question into a group assignment: one response, not
    ''' anonymous, zero scoring, no speed scoring and no value on any answer. The slide is then
    ''' reloaded from its PowerPoint slide and the pane is rebuilt. Because GroupAssignment is now
    ''' True, the rebuilt pane no longer offers convert.
    ''' </summary>
    Private Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Dim oQuestion As MultiChoiceQuestion
        If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ConvertToDemoWarning, MsgBoxStyle.OkCancel, My.Application.Info.ProductName, Nothing,
        My.Resources.Localization.ConvertText) = DialogResult.OK Then

            oQuestion = Nothing
            oQuestion = CType(_PollingSlide.Question, MultiChoiceQuestion)
            oQuestion.GroupAssignment = True
            oQuestion.ResponseLimit = 1
            oQuestion.Anonymous = False
            oQuestion.ScoringInfo.Correct = 0
            oQuestion.ScoringInfo.Incorrect = 0
            oQuestion.ScoringInfo.SpeedScoring = False

            For Each answer As TTAnswer In oQuestion.Answers
                answer.ValueType = TTValueType.NoValue
            Next
            Dim oSlide As PowerPoint.Slide
            ' The question is written back and the chart recoloured before reloading, so LoadSlide
            ' reads the converted state.
            _PollingSlide.SetQuestion(oQuestion)
            _PollingSlide.UpdateChartColors()
            oSlide = _PollingSlide.PowerPointSlide
            _PollingSlide = CType(TPSlides.LoadSlide(oSlide), TPPollingSlide)
            ShowTPSlide(_PollingSlide)
        Else
            ' On cancel, only PPApp.Activate is called and the question is left unchanged.
            PPApp.Activate()
        End If
    End Sub

    ''' <summary>
    ''' These handlers act only when there is a current edit slide. They cast it to the slide type
    ''' each event needs (TPPollingSlide, or TPHotSpotSlide for the hot spot events), and CType
    ''' throws InvalidCastException if the slide is of another type.
    ''' </summary>
    Private Sub TtQuestionSettings_AnswerValueChange() Handles TtQuestionSettings.AnswerValueChange
        If Not g_oCurrentEditTPSlide Is Nothing Then
            CType(g_oCurrentEditTPSlide, TPPollingSlide).UpdateChartColors()
        End If
    End Sub

    Private Sub TtQuestionSettings_BulletStyleChanged(newStyle As TTBulletStyle) Handles TtQuestionSettings.BulletStyleChanged
        If Not g_oCurrentEditTPSlide Is Nothing Then
            ' The bullet style is saved at once, so the change is kept with the slide.
            With CType(g_oCurrentEditTPSlide, TPPollingSlide)
                .SetBulletStyle(newStyle)
                .SaveSlide()
            End With
        End If
    End Sub

    Private Sub TtQuestionSettings_SettingsPaneChanged() Handles TtQuestionSettings.SettingsPaneChanged
        ' Settings are saved only for changes made by the user, not during construction or
        ' UpdateSettingsPane.
        If Not InNew AndAlso InUpdateSettingsPane = False Then
            g_oSettings.QuestionOptionsExpanded = TtQuestionSettings.QuestionOptionsExpanded
            g_oSettings.ScoringOptionsExpanded = TtQuestionSettings.ScoringOptionsExpanded
            g_oSettings.GroupingOptionsExpanded = TtQuestionSettings.GroupingOptionsExpanded
            g_oSettings.PollingOptionsExpanded = TtQuestionSettings.PollingOptionsExpanded
            g_oSettings.SaveTaskPaneSettings(Me, True)
        End If
    End Sub

    Private Sub TtQuestionSettings_ResponseLimitChanged() Handles TtQuestionSettings.ResponseLimitChanged
        ' DetermineConvertVisibilty may replace _PollingSlide with the current edit slide before
        ' the wager check below. A wager slide has its question loaded again so the control
        ' rebuilds its options.
        pnlConvert.Visible = DetermineConvertVisibilty()
        If TypeOf _PollingSlide Is TPWagerSlide Then

            TtQuestionSettings.SetQuestion(_PollingSlide.Question, _PollingSlide.Question.Parent.Narratives)
        End If
        'We may need to hide or show options
    End Sub

    Private Sub TtQuestionSettings_SaveSlide() Handles TtQuestionSettings.SaveSlide
        If Not g_oCurrentEditTPSlide Is Nothing Then
            CType(g_oCurrentEditTPSlide, TPPollingSlide).SaveSlide()
        End If
    End Sub

    Private Sub TtQuestionSettings_ClearHotSpots() Handles TtQuestionSettings.ClearHotSpots
        If Not g_oCurrentEditTPSlide Is Nothing Then
            CType(g_oCurrentEditTPSlide, TPHotSpotSlide).ClearAreas()
        End If
    End Sub

    Private Sub TtQuestionSettings_AddHotSpot() Handles TtQuestionSettings.AddHotSpot
        If Not g_oCurrentEditTPSlide Is Nothing Then
            CType(g_oCurrentEditTPSlide, TPHotSpotSlide).AddArea()
        End If
    End Sub


    ''' <summary>
    ''' Set by ScaleControl; it stays 1 by 1 until the form is scaled for DPI.
    ''' </summary>
    Private _scaleFactor As New SizeF(1F, 1F)

    ReadOnly Property DefaultWidth As Integer
        Get
            ' 270 times the scale width; for example, a scale of 1.25 gives 337.5, which is
            ' converted to the Integer 338.
            Return 270F * _scaleFactor.Width
        End Get
    End Property
    ''' <summary>
    ''' Keeps the factor for later layout use, then limits the object settings width to between 240
    ''' and 300 scaled; at 1.5 that is 360 to 450. A height of 0 leaves height unconstrained.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
        'DPI scaling of Width needs to be adjust manually
        TTObjectSettings.MinimumSize = New Size(240 * factor.Width, 0)
        TTObjectSettings.MaximumSize = New Size(300 * factor.Width, 0)
    End Sub

    Private Sub PPTAddinTaskPane_ClientSizeChanged(sender As Object, e As EventArgs) Handles MyBase.ClientSizeChanged
        ' The settings panel is sized from the client size times the stored scale factor. The tab
        ' control matches the client size exactly, and the object settings are stretched to the
        ' chart tab's client width.
        pnlSettings.Size = New Size(ClientSize.Width * _scaleFactor.Width, ClientSize.Height * _scaleFactor.Height)
        tabOptions.Size = ClientSize
        TTObjectSettings.Width = tabChartOptions.ClientSize.Width
    End Sub

    Private Sub PPTAddinTaskPane_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sets the object settings width to fit the chart tab once on load, before any size change
        ' has happened.
        TTObjectSettings.Width = tabChartOptions.ClientSize.Width
    End Sub
End Class
