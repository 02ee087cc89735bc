' Provides the base for slides that take no poll, giving default answers to the slide interface:
' no chart, no results, no objects, and empty handlers that subclasses override as needed. The
' wrapped PowerPoint slide lives in _slide, which LoadSlide and PopulateSlide assign and which
' SaveSlide, ValidateSlide and DemoteSlide then use, so one of the first two must run before
' those. ValidateSlide can end in DemoteSlide, which removes the slide's type tags and clears the
' global edit selection. AnimationTime is a shared helper that estimates how long the next click's
' animations will run.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Forms
Imports Turning
Imports Turning.TTNamedPipe.Messages
Imports Lorvonia.TTSessionLibrary
Public MustInherit Class TPNonPollingSlide

    Implements ITPSlide

    ''' <summary>
    ''' Upper bound, in the same units as the effect timings, on the value AnimationTime returns;
    ''' the loop also stops early once the summed duration passes it.
    ''' </summary>
    Private Const ANIMATION_DELAY_LIMIT As Single = 10

    Protected _slide As Slide

    Public Event PollingClosed() Implements ITPSlide.PollingClosed

    Public Event PollingOpened() Implements ITPSlide.PollingOpened

    Public Property SlideGUID As Guid Implements ITPSlide.SlideGUID
        Get
        End Get
        Set(value As Guid)
        End Set
    End Property

    Public ReadOnly Property PowerPointSlide As Slide Implements ITPSlide.PowerPointSlide
        Get
            Return _slide
        End Get
    End Property

    Public Overridable ReadOnly Property ChartType As ITPChart.TpChartType Implements ITPSlide.ChartType
        Get
            Return ITPChart.TpChartType.None
        End Get
    End Property

    Public Overridable ReadOnly Property ChartProvider As ITPSlide.TPChartProvider Implements ITPSlide.ChartProvider
        Get
            Return ITPSlide.TPChartProvider.None
        End Get
    End Property

    Public Overridable ReadOnly Property IsNonPollingSlide As Boolean Implements ITPSlide.IsNonPollingSlide
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property IsResultSlide As Boolean Implements ITPSlide.IsResultSlide
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsChartSlide As Boolean Implements ITPSlide.IsChartSlide
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsInformationSlide As Boolean Implements ITPSlide.IsInformationSlide
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsLeaderBoardSlide As Boolean Implements ITPSlide.IsLeaderBoardSlide
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsValid As Boolean Implements ITPSlide.IsValid
        Get
            Try
                ' An index of zero makes the slide invalid, and so does any exception raised while
                ' reading the index.
                Return _slide.SlideIndex <> 0
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public ReadOnly Property IsPollingSlide As Boolean Implements ITPSlide.IsPollingSlide
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsQuestionSlide As Boolean Implements ITPSlide.IsQuestionSlide
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub ApplySetting(ByVal setting As String, ByVal value As String) Implements ITPSlide.ApplySetting
    End Sub

    Public Sub HandleFeedback(ByVal deviceID As String, ByVal feedback As String) Implements ITPSlide.HandleFeedback
    End Sub

    Public Overridable Sub HandleSlideShowNextSlide() Implements ITPSlide.HandleSlideShowNextSlide
    End Sub

    Public Sub HandleNextAnimation() Implements ITPSlide.HandleNextAnimation
    End Sub

    Public Overridable Sub HandlePreviousAnimation() Implements ITPSlide.HandlePreviousAnimation
    End Sub
    Public Overridable Sub HandleWindowBeforeRightClick(Sel As PowerPoint.Selection, ByRef Cancel As Boolean) Implements ITPSlide.HandleWindowBeforeRightClick
    End Sub
    Public Sub HandleResponse(ByVal deviceID As String, ByVal response As String) Implements ITPSlide.HandleResponse
    End Sub

    Public Overridable Sub HandleSlideClose() Implements ITPSlide.HandleSlideClose
    End Sub

    Public Overridable Sub HandleSlideOpen() Implements ITPSlide.HandleSlideOpen
    End Sub

    ''' <summary>
    ''' Validates the globally tracked slide under edit, not this instance, whenever the window
    ''' selection changes; nothing happens when no slide is being edited.
    ''' </summary>
    Public Sub HandleWindowSelectionChanged(ByRef Sel As PowerPoint.Selection) Implements ITPSlide.HandleWindowSelectionChanged
        If g_oCurrentEditTPSlide IsNot Nothing Then
            g_oCurrentEditTPSlide.ValidateSlide()
        End If
    End Sub

    Public ReadOnly Property HasResults As Boolean Implements ITPSlide.HasResults
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property HasSlideObject(ByVal iObject As iTPSlideObject.TpSlideObjectType) As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns a new empty list on each call.
    ''' </summary>
    Public Overridable Function GetSlideObject(ByVal iObject As iTPSlideObject.TpSlideObjectType) As List(Of iTPSlideObject) Implements ITPSlide.GetSlideObject
        Return New List(Of iTPSlideObject)
    End Function

    Public Overridable Sub PopulateSlide(ByRef slide As Slide) Implements ITPSlide.PopulateSlide
        _slide = slide
    End Sub

    Public Overridable Sub LoadSlide(ByRef slide As Slide) Implements ITPSlide.LoadSlide
        _slide = slide
    End Sub

    Public Overridable Sub SaveSlide() Implements ITPSlide.SaveSlide
        ' Stores the slide type as its enum member name, so for this base class the Type tag reads
        ' as the text PowerPointSlide.
        _slide.Tags.Add("Type", [Enum].GetName(GetType(ITPSlide.TPSlideType), SlideType))
    End Sub

    Public Overridable Sub AddChart(slideType As ITPSlide.TPSlideType, iTPChartType As ITPChart.TpChartType, isNewSlide As Boolean) Implements ITPSlide.AddChart
    End Sub

    Public Overridable Sub AddCorrectAnswerIndicator(ByVal iTPSlideType As ITPSlide.TPSlideType, ByVal iTPCAIType As TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType) Implements ITPSlide.AddCorrectAnswerIndicator
    End Sub

    Public Overridable Function AddCountdownTimer(iTPSlideType As ITPSlide.TPSlideType, iTPCountdownType As TPCountdownTimer.TpCountdownType) As TPCountdownTimer Implements ITPSlide.AddCountdownTimer
        Return Nothing
    End Function

    Public Overridable Sub AddPrompt(ByVal iTPSlideType As ITPSlide.TPSlideType, iTPPromptType As TPPrompts.TpPromptType) Implements ITPSlide.AddPrompt
    End Sub

    Public Overridable Sub AddResponseCounter(ByVal iTPSlideType As ITPSlide.TPSlideType, iTPResponseCounterType As TPResponseCounter.TpResponseCounterType) Implements ITPSlide.AddResponseCounter
    End Sub

    Public Overridable Sub AddStat(ByVal iTPSlideType As ITPSlide.TPSlideType, iTPStatType As TPStats.TpStatsType) Implements ITPSlide.AddStat
    End Sub

    Public Overridable Sub AddGrid(ByVal iTPSlideType As ITPSlide.TPSlideType, iTPGridType As TPPollingSlide.TpGridType) Implements ITPSlide.AddGrid
    End Sub

    Public Overridable Sub Convert2008Slide(ByRef oSlide As Slide) Implements ITPSlide.Convert2008Slide
    End Sub

    Public Overridable ReadOnly Property Name As String Implements ITPSlide.Name
        Get
            ' Defaults to the application's product name; subclasses override it with their own
            ' display name.
            Return My.Application.Info.ProductName
        End Get
    End Property

    Public Overridable ReadOnly Property DisplaySlideType As ITPSlide.TPSlideType Implements ITPSlide.DisplaySlideType
        Get
            ' Follows SlideType unless overridden, so subclasses that override only SlideType
            ' report the same value here.
            Return SlideType
        End Get
    End Property

    Public Overridable ReadOnly Property SlideType As ITPSlide.TPSlideType Implements ITPSlide.SlideType
        Get
            Return ITPSlide.TPSlideType.PowerPointSlide
        End Get
    End Property

    ReadOnly Property NeedsConverted As Boolean Implements ITPSlide.NeedsConverted
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub ResetSlide() Implements ITPSlide.ResetSlide

    End Sub

    Public Overridable Sub ValidateSlide() Implements ITPSlide.ValidateSlide
        ' Only ranking data slides are checked here. One without a shape named TPChart triggers a
        ' prompt; answering No marks the slide for demotion, and Yes leaves it unchanged in this
        ' method.
        Dim foundChart As Boolean
        Dim needsDemoted As Boolean
        If GetShape(_slide, "TPChart") IsNot Nothing Then foundChart = True
        Select Case SlideType
            Case ITPSlide.TPSlideType.RankingDataSlide
                If Not foundChart Then
                    If CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbNewLine + vbNewLine & "-" & My.Resources.Localization.MustContainChart + vbNewLine + vbNewLine & My.Resources.Localization.AutoFixPrompt + vbNewLine & My.Resources.Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = DialogResult.No Then
                        needsDemoted = True
                    End If
                End If
        End Select

        If needsDemoted Then DemoteSlide()
    End Sub


    ''' <summary>
    ''' Turns the slide back into a plain slide by deleting its Type and TPQuestionXML tags. It then
    ''' clears the current edit slide and passes Nothing to the settings pane.
    ''' </summary>
    Public Sub DemoteSlide()
        _slide.Tags.Delete("Type")
        _slide.Tags.Delete("TPQuestionXML")
        g_oCurrentEditTPSlide = Nothing
        questionSettingsPane.ShowTPSlide(Nothing)
    End Sub

    Public Overridable Sub HandleColorSchemeChanged() Implements ITPSlide.HandleColorSchemeChanged

    End Sub

    ''' <summary>
    ''' Estimates how long the animations started by the next click will run, and returns zero
    ''' unless the show is running or paused. Effects that start with the previous one form a group
    ''' whose length is its longest duration plus trigger delay. An effect that starts after the
    ''' previous one adds that group's length to the total and opens a new group. The result is
    ''' clamped between zero and ANIMATION_DELAY_LIMIT.
    ''' </summary>
    Public Shared Function AnimationTime(ByVal currentView As SlideShowView) As Single
        Dim animationDuration As Single = 0
        Dim tempDuration As Single = 0
        Dim nextClick = currentView.GetClickIndex()
        If currentView.State = PpSlideShowState.ppSlideShowPaused OrElse currentView.State = PpSlideShowState.ppSlideShowRunning Then
            Dim mainSeq As Sequence = currentView.Slide.TimeLine.MainSequence
            Dim currentEffect As Effect = mainSeq.FindFirstAnimationForClick(nextClick)

            ' Example: effect A lasts 1 with a 0.5 delay, B runs with previous for 2, and C runs
            ' after previous for 1. The groups give 2 and then 1, so the result is 3.
            While currentEffect IsNot Nothing
                Dim parentDuration = currentEffect.Timing.Duration + currentEffect.Timing.TriggerDelayTime
                If parentDuration > tempDuration Then tempDuration = parentDuration
                ' Effect indexes are one-based, so Count greater than Index means a following
                ' effect exists; a following effect that starts on a click ends the walk.
                If mainSeq.Count > currentEffect.Index Then
                    If mainSeq.Item(currentEffect.Index + 1).Timing.TriggerType = Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious Then
                        currentEffect = mainSeq.Item(currentEffect.Index + 1)
                        animationDuration += tempDuration
                        tempDuration = 0
                    ElseIf mainSeq.Item(currentEffect.Index + 1).Timing.TriggerType = Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious Then
                        currentEffect = mainSeq.Item(currentEffect.Index + 1)
                    Else
                        currentEffect = Nothing
                    End If
                Else
                    currentEffect = Nothing
                End If

                ' Returns the limit as soon as the completed groups exceed it, without walking any
                ' further effects.
                If animationDuration > ANIMATION_DELAY_LIMIT Then
                    Return ANIMATION_DELAY_LIMIT
                End If
            End While
        End If
        ' Adds the last open group, which no after-previous effect has closed.
        animationDuration += tempDuration
        Return Math.Max(Math.Min(animationDuration, ANIMATION_DELAY_LIMIT), 0)
    End Function

End Class
