' Base of the countdown objects on polling slides: the group named TPCountdown with its seconds and sound tags. In a
' show the add-in counts down on the slide itself and closes polling at zero (the flexible kind is counted by the
' main program instead).
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Gives every countdown kind its shared behaviour: adding one removes any earlier TPCountdown
''' group, and FinishAddObject writes the time and adds appear and disappear effects. In a show,
''' StartCountdownTimer reads the seconds tag into _secondsLeft and starts a one-second timer. Each
''' tick redraws the text, and at zero an open poll is ended, with a jump to the next slide when the
''' slide is tagged to auto-advance. Sounds are kept in a shared table keyed by slide, so any timer
''' object can pause, resume or replace a slide's sound.
''' </summary>
Public MustInherit Class TPCountdownTimer
    Inherits TPSlideObject

    ''' <summary>The values the main program's settings use.</summary>
    Public Enum TpCountdownType
        NONE = -1
        SQUARE = 0
        LETTER = 1
        CLOCK = 2
        GEMSTONE = 3
        FLEXIBLE = 4
    End Enum

    ''' <summary>
    ''' This is the text shape inside the group. SetText does nothing while it is Nothing, so
    ''' SetTime and StartCountdownTimer find it lazily.
    ''' </summary>
    Protected _countdownText As PowerPoint.Shape
    Protected _isPaused As Boolean = False
    ''' <summary>
    ''' It is created on the first start and reused afterwards. Its ticks arrive through the message
    ''' loop of the thread that created it.
    ''' </summary>
    Private WithEvents _tmrCountdown As Windows.Forms.Timer
    ''' <summary>
    ''' Seconds still to count. StartCountdownTimer sets it and each tick takes one away; it is kept
    ''' while the countdown is paused.
    ''' </summary>
    Private _secondsLeft As Integer
    Private _tpSlide As TPPollingSlide
    ''' <summary>
    ''' Shared by all timer objects, so an object made afresh by LoadCountdownTimer still reaches
    ''' the sound that an earlier object started.
    ''' </summary>
    Private Shared ReadOnly _players As New Dictionary(Of PowerPoint.Slide, CountdownPlayer)

    Public MustOverride ReadOnly Property CountdownType As TpCountdownType

    Public Overrides ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER
        End Get
    End Property

    ''' <summary>The sound playing for a slide's countdown, or Nothing.</summary>
    Default Public ReadOnly Property Item(ByVal oSlide As PowerPoint.Slide) As CountdownPlayer
        Get
            Dim oPlayer As CountdownPlayer = Nothing
            _players.TryGetValue(oSlide, oPlayer)
            Return oPlayer
        End Get
    End Property

    ''' <summary>A slide holds one countdown: the old one goes first.</summary>
    Public Overrides Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)
        Dim oOld As PowerPoint.Shape = GetShape(slide.PowerPointSlide, "TPCountdown")
        ' Looping rather than deleting once removes every group named TPCountdown, so no old
        ' countdown is left beside the new one.
        Do Until oOld Is Nothing
            oOld.Delete()
            oOld = GetShape(slide.PowerPointSlide, "TPCountdown")
        Loop
    End Sub

    ''' <summary>Shows the default time, names the group for screen readers and animates it.</summary>
    Protected Sub FinishAddObject(ByRef slide As TPPollingSlide, ByRef countdownShape As PowerPoint.Shape)
        PowerPointConvienceMethods.PPSetShapeTitle(countdownShape, My.Resources.AccessibilityText.CountdownTimer)
        ' Only an empty text gets the default time, so a subclass that has already written its
        ' text keeps it.
        If _countdownText IsNot Nothing AndAlso _countdownText.TextFrame.TextRange.Text = "" Then SetText(CInt(countdownShape.Tags("TPCountdownSeconds")))
        AddAnimation(slide, countdownShape, False)
    End Sub

    ''' <summary>The countdown appears once polling is open and goes when it closes.</summary>
    Public Overrides Sub AddAnimation(ByRef slide As TPPollingSlide, ByRef countdownShape As PowerPoint.Shape, ByVal triggerWithPrevious As Boolean)
        slide.AddAppearAnimation(Me, countdownShape, False)
        slide.AddDisappearAnimation(Me, countdownShape, False)
    End Sub

    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As PowerPoint.Effect)
        ' Finds the TPPolling effect of the same kind (entrance for entrance, exit for exit) and
        ' moves this effect after it. With no polling effect the order is left as it is.
        Dim oPollEffect As PowerPoint.Effect = Slide.FindEffect("TPPolling", myEffect.Exit, False)
        If oPollEffect IsNot Nothing Then Slide.MoveAfter(myEffect, oPollEffect)
    End Sub

    Public Overrides Sub FormatObject(ByRef slide As PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
    End Sub

    ''' <summary>The time shown on the countdown, as minutes and seconds.</summary>
    Protected Sub SetText(ByVal iSeconds As Integer)
        If _countdownText Is Nothing Then Return
        ' Integer division gives the minutes and Mod gives the seconds, padded to two digits: 90
        ' gives 1:30, and 5 gives 0:05.
        _countdownText.TextFrame.TextRange.Text = CStr(iSeconds \ 60) & ":" & (iSeconds Mod 60).ToString("00")
    End Sub

    Public Sub SetTime(ByVal oSlide As PowerPoint.Slide, ByVal iSeconds As Integer)
        Dim oShape As PowerPoint.Shape = GetShape(oSlide, "TPCountdown")
        If oShape IsNot Nothing Then
            If _countdownText Is Nothing Then _countdownText = GetGroupShape(oShape, "CountdownText")
            ' Tags.Add overwrites the existing value, so the new time is the one
            ' StartCountdownTimer reads next.
            oShape.Tags.Add("TPCountdownSeconds", CStr(iSeconds))
            SetText(iSeconds)
        End If
    End Sub

    Public Shared Sub SetCountdownTime(ByVal countdownShape As PowerPoint.Shape, ByVal iSeconds As Integer)
        Dim oTimer As TPCountdownTimer = LoadCountdownTimer(countdownShape)
        If oTimer IsNot Nothing Then oTimer.SetTime(CType(countdownShape.Parent, PowerPoint.Slide), iSeconds)
    End Sub

    Public Shared Sub ClearCountdownSound(ByVal oSlide As PowerPoint.Slide)
        Dim oShape As PowerPoint.Shape = GetShape(oSlide, "TPCountdown")
        If oShape IsNot Nothing Then oShape.Tags.Add("TPCountdownSound", "")
    End Sub

    ''' <summary>The countdown object of a TPCountdown group, by its Type tag.</summary>
    Public Shared Function LoadCountdownTimer(ByVal countdownShape As PowerPoint.Shape) As TPCountdownTimer
        Dim oTimer As TPCountdownTimer
        ' IsNumeric is False for the empty string of a missing tag, so an untagged shape returns
        ' Nothing instead of failing in CInt.
        If countdownShape Is Nothing OrElse Not IsNumeric(countdownShape.Tags("Type")) Then Return Nothing
        Select Case CType(CInt(countdownShape.Tags("Type")), TpCountdownType)
            Case TpCountdownType.SQUARE
                oTimer = New TPCountdownSquare
            Case TpCountdownType.LETTER
                oTimer = New TPCountdownLetter
            Case TpCountdownType.CLOCK
                oTimer = New TPCountdownClock
            Case TpCountdownType.GEMSTONE
                oTimer = New TPCountdownGemstone
            Case TpCountdownType.FLEXIBLE
                oTimer = New TPCountdownExternal
            Case Else
                Return Nothing
        End Select
        oTimer._countdownText = GetGroupShape(countdownShape, "CountdownText")
        Return oTimer
    End Function

    Public Shared Function IsAutoAdvanceSlide(ByVal oSlide As TPPollingSlide) As Boolean
        Return oSlide.PowerPointSlide.Tags("AutoAdvanceSlide").ToUpper = "TRUE"
    End Function

    ''' <summary>Moves the show to the slide after this one (past its remaining click effects), or to its end.</summary>
    Public Shared Sub DoAutoAdvanceSlide(ByVal oSlide As TPPollingSlide)
        If Common.PPApp.SlideShowWindows.Count = 0 Then Return
        Dim oView = Common.PPApp.SlideShowWindows(1).View
        ' If the show has already moved to another slide, the jump is skipped.
        If oView.Slide IsNot oSlide.PowerPointSlide Then Return
        ' Slide 4 of 10 goes to slide 5. On the last slide View.Next is used instead, since there
        ' is no later index to go to.
        If oSlide.PowerPointSlide.SlideIndex < Common.PPApp.SlideShowWindows(1).Presentation.Slides.Count Then
            oView.GotoSlide(oSlide.PowerPointSlide.SlideIndex + 1)
        Else
            oView.Next()
        End If
    End Sub

#Region "Show time"
    Public Overridable Sub StartCountdownTimer(ByRef tpSlide As TPPollingSlide, ByVal slideType As ITPSlide.TPSlideType)
        Dim oShape As PowerPoint.Shape = GetShape(tpSlide.PowerPointSlide, "TPCountdown")
        If oShape Is Nothing Then Return
        _tpSlide = tpSlide
        ' A missing or non-numeric tag falls back to the default time in the settings.
        _secondsLeft = If(IsNumeric(oShape.Tags("TPCountdownSeconds")), CInt(oShape.Tags("TPCountdownSeconds")), g_oSettings.DefaultCountdownTime)
        If _countdownText Is Nothing Then _countdownText = GetGroupShape(oShape, "CountdownText")
        SetText(_secondsLeft)
        _isPaused = False
        If _tmrCountdown Is Nothing Then _tmrCountdown = New Windows.Forms.Timer With {.Interval = 1000}
        _tmrCountdown.Start()
        StartSound(oShape)
    End Sub

    Public Overridable Sub StopCountdownTimer(ByRef tpSlide As TPPollingSlide, ByVal slideType As ITPSlide.TPSlideType)
        If _tmrCountdown IsNot Nothing Then _tmrCountdown.Stop()
        If Me(tpSlide.PowerPointSlide) IsNot Nothing Then Me(tpSlide.PowerPointSlide).controls.pause()
    End Sub

    Public Overridable Sub ToggleCountdownTimer(ByRef tpSlide As TPPollingSlide, ByVal slideType As ITPSlide.TPSlideType)
        If _tmrCountdown Is Nothing Then Return
        ' Enabled follows the pause flag, so ticks stop without losing the remaining seconds.
        ' SoundPlayer has no pause: pause stops the sound, and play starts the file again from its
        ' beginning.
        _isPaused = Not _isPaused
        _tmrCountdown.Enabled = Not _isPaused
        If Me(tpSlide.PowerPointSlide) IsNot Nothing Then
            If _isPaused Then Me(tpSlide.PowerPointSlide).controls.pause() Else Me(tpSlide.PowerPointSlide).controls.play()
        End If
    End Sub

    ''' <summary>At zero polling closes, as when the main program's countdown ends.</summary>
    Private Sub _tmrCountdown_Tick(sender As Object, e As EventArgs) Handles _tmrCountdown.Tick
        ' The count drops before it is shown: from 3 seconds the ticks show 0:02, 0:01 and 0:00,
        ' and the third tick stops the timer.
        _secondsLeft -= 1
        SetText(Math.Max(_secondsLeft, 0))
        If _secondsLeft > 0 Then Return
        _tmrCountdown.Stop()
        ' A countdown that reaches zero after polling has closed, or with no slide kept, only
        ' stops.
        If _tpSlide Is Nothing OrElse Not _tpSlide.IsPolling Then Return
        If IsAutoAdvanceSlide(_tpSlide) Then
            ' On an auto-advance slide the second EndPolling argument is False and
            ' DoAutoAdvanceSlide moves the show. Otherwise that argument comes from the
            ' AutoAdvanceAfterObjects setting.
            _tpSlide.EndPolling(False, False, False)
            DoAutoAdvanceSlide(_tpSlide)
        Else
            _tpSlide.EndPolling(False, g_oSettings.AutoAdvanceAfterObjects, False)
        End If
    End Sub

    ''' <summary>Plays the countdown's sound file (a wave file) while it runs.</summary>
    Protected Sub StartSound(ByVal countdownShape As PowerPoint.Shape)
        Dim sFile As String = countdownShape.Tags("TPCountdownSound")
        Dim oSlide As PowerPoint.Slide = CType(countdownShape.Parent, PowerPoint.Slide)
        ' Any sound kept for this slide is stopped and dropped first, so a restart does not leave
        ' a second player for the slide.
        If Me(oSlide) IsNot Nothing Then Me(oSlide).controls.pause()
        _players.Remove(oSlide)
        ' An empty tag, or a file that no longer exists, starts no sound and leaves the slide with
        ' no entry.
        If sFile = "" OrElse Not IO.File.Exists(sFile) Then Return
        _players(oSlide) = New CountdownPlayer(sFile)
        _players(oSlide).controls.play()
    End Sub

    ''' <summary>A countdown sound that can be paused and played again.</summary>
    Public Class CountdownPlayer
        Private ReadOnly _player As Media.SoundPlayer
        Public Sub New(ByVal sFile As String)
            _player = New Media.SoundPlayer(sFile)
        End Sub
        Public ReadOnly Property controls As CountdownPlayer
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' SoundPlayer.Play plays on another thread, so the countdown keeps ticking while the sound
        ''' plays. Failures are logged rather than thrown.
        ''' </summary>
        Public Sub play()
            Try
                _player.Play()
            Catch ex As Exception
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Countdown sound", ex)
            End Try
        End Sub
        Public Sub pause()
            _player.Stop()
        End Sub
    End Class
#End Region

End Class
