' Builds the flexible countdown for a polling slide, a grouped octagon and centred text box named
' TPCountdown, and drives it through the base timer class. AddObject lays out the group, stores
' its seconds and sound in tags, and hands it to FinishAddObject. StartCountdownTimer later reads
' those tags back, sends the seconds through the named-pipe client and starts the sound. Pausing
' and resuming act on the object the default indexer returns for the slide, with the state tracked
' in _isPaused.
Imports System.ComponentModel
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Public Class TPCountdownExternal
    Inherits TPCountdownTimer

    Public Sub New()

    End Sub
    Public Overrides ReadOnly Property CountdownType As TPCountdownTimer.TpCountdownType
        Get
            Return TpCountdownType.FLEXIBLE
        End Get
    End Property
    Public Overrides Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)
        Dim groupShape As PowerPoint.Shape
        Dim countdownShape As PowerPoint.Shape
        Dim countdownText As PowerPoint.Shape

        MyBase.AddObject(question, slide)
        ' Both shapes are created off the slide at -1000 and then moved to the same 475/655 spot,
        ' so their 50 by 50 bounds coincide when grouped.
        countdownShape = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOctagon, -1000, -1000, 50, 50)
        countdownShape.Name = "CountdownShape"
        countdownShape.Top = 475
        countdownShape.Left = 655
        countdownText = slide.PowerPointSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        countdownText.Name = "CountdownText"
        countdownText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
        countdownText.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
        countdownText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
        countdownText.TextFrame.TextRange.Font.Name = "Segoe UI"
        countdownText.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
        countdownText.TextFrame.TextRange.Font.Size = 18
        countdownText.TextFrame.TextRange.Text = ""
        countdownText.Height = 50
        countdownText.Width = 50
        countdownText.Top = 475
        countdownText.Left = 655
        countdownText.TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
        countdownText.TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
        ' Grouping relies on the two names set above. The group stays hidden while its tags and
        ' final position are set.
        groupShape = slide.PowerPointSlide.Shapes.Range(New String() {"CountdownText", "CountdownShape"}).Group
        groupShape.Name = "TPCountdown"
        groupShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        groupShape.Tags.Add("Type", CStr(TpCountdownType.FLEXIBLE))
        ' StartCountdownTimer reads this seconds tag; the sound tag holds the configured countdown
        ' sound.
        groupShape.Tags.Add("TPCountdownSeconds", CStr(ControlModule.g_oSettings.DefaultCountdownTime))
        groupShape.Tags.Add("TPCountdownSound", ControlModule.g_oSettings.CountdownSound)
        ' Places the group 10 points in from the bottom-right corner. On a 720 by 540 slide, a 50
        ' by 50 group lands at top 480, left 660.
        groupShape.Top = (Common.PPApp.ActivePresentation.PageSetup.SlideHeight - groupShape.Height) - 10
        groupShape.Left = (Common.PPApp.ActivePresentation.PageSetup.SlideWidth - groupShape.Width) - 10
        groupShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        ' _countdownText points at the new text box around FinishAddObject and SetText, and is
        ' cleared after the COM references are released.
        _countdownText = countdownText
        FinishAddObject(slide, groupShape)
        _countdownText = countdownText
        SetText(ControlModule.g_oSettings.DefaultCountdownTime)
        Common.ReleaseCOMObjects(groupShape)
        Common.ReleaseCOMObjects(countdownShape)
        Common.ReleaseCOMObjects(countdownText)
        _countdownText = Nothing
    End Sub
    ''' <summary>
    ''' Adds three effects to the same group, in this order: an appear effect with its flag set, a
    ''' transparency effect and a disappear effect.
    ''' </summary>
    Public Overrides Sub AddAnimation(ByRef slide As TPPollingSlide, ByRef countdownShape As PowerPoint.Shape, triggerWithPrevious As Boolean)
        slide.AddAppearAnimation(Me, countdownShape, True)
        slide.AddTransparencyAnimation(Me, countdownShape, False)
        slide.AddDisappearAnimation(Me, countdownShape, False)
    End Sub
    Public Overrides Sub FormatObject(ByRef slide As PowerPoint.Slide, slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub
    ''' <summary>
    ''' Sends nothing when the slide has no TPCountdown group. An empty seconds tag falls back to
    ''' the default time, while a non-numeric one makes CInt throw. For example, a tag of 30 sends
    ''' Seconds = 30 and then starts the sound.
    ''' </summary>
    Public Overrides Sub StartCountdownTimer(ByRef tpSlide As TPPollingSlide, slideType As ITPSlide.TPSlideType)
        Dim iSecs As Integer
        Dim oMsg As TTNamedPipe.TTMessage
        Dim countdownShape As PowerPoint.Shape

        iSecs = 0
        countdownShape = Common.GetShape(tpSlide.PowerPointSlide, "TPCountdown")
        If (countdownShape IsNot Nothing) Then
            If (countdownShape.Tags("TPCountdownSeconds") <> "") Then
                iSecs = CInt(countdownShape.Tags("TPCountdownSeconds"))
            Else
                iSecs = ControlModule.g_oSettings.DefaultCountdownTime
            End If
            oMsg = ControlModule.g_oPipeClient.CreateMessage(TTNamedPipe.Messages.ClientMessages.SetCountdownTimer)
            oMsg.Value("Seconds") = CStr(iSecs)
            ControlModule.g_oPipeClient.SendMessage(oMsg)
            StartSound(countdownShape)
        End If
    End Sub
    ''' <summary>
    ''' Flips _isPaused and plays or pauses the slide's indexed object to match; if there is none,
    ''' only the flag changes.
    ''' </summary>
    Public Overrides Sub ToggleCountdownTimer(ByRef tpSlide As TPPollingSlide, slideType As ITPSlide.TPSlideType)
        If (_isPaused) Then
            _isPaused = False
            If (Me(tpSlide.PowerPointSlide) IsNot Nothing) Then Me(tpSlide.PowerPointSlide).controls.play()
        Else
            _isPaused = True
            If (Me(tpSlide.PowerPointSlide) IsNot Nothing) Then Me(tpSlide.PowerPointSlide).controls.pause()
        End If
    End Sub
    ''' <summary>
    ''' Stopping only pauses the slide's indexed object.
    ''' </summary>
    Public Overrides Sub StopCountdownTimer(ByRef tpSlide As TPPollingSlide, slideType As ITPSlide.TPSlideType)
        If (Me(tpSlide.PowerPointSlide) IsNot Nothing) Then Me(tpSlide.PowerPointSlide).controls.pause()
    End Sub
End Class
