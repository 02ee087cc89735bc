' Builds the clock-style countdown on a polling slide. A dark cube, a red-text box and a thick
' horizontal bar are created, grouped as "TPCountdown", tagged with the style and with the default
' seconds and sound from the settings, and pinned to the slide's bottom-right corner. The base
' AddObject runs first. FinishAddObject receives the group while _countdownText still points at
' the text box, and the references are released only after that call.
Imports System.Drawing
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPCountdownClock
    Inherits TPCountdownTimer

    Public Overrides ReadOnly Property CountdownType As TpCountdownType
        Get
            Return TpCountdownType.CLOCK
        End Get
    End Property

    Public Overrides Sub AddObject(question As TTQuestion, ByRef slide As TPPollingSlide)

        MyBase.AddObject(question, slide)

        'add shapes
        Dim countdownTime As PowerPoint.Shape
        ' Each shape starts at -1000,-1000, off the slide, and is then moved to fixed coordinates.
        ' Only the offsets between the pieces matter, because the whole group is repositioned
        ' later.
        Dim countdownBackground As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddShape _
        (Microsoft.Office.Core.MsoAutoShapeType.msoShapeCube, -1000, -1000, 100, 50)
        countdownBackground.Name = "CountdownShape"
        countdownBackground.Top = 460
        countdownBackground.Left = 605
        countdownBackground.Fill.Solid()
        countdownBackground.Fill.ForeColor.RGB = RGB(51, 51, 51)
        countdownBackground.Line.Visible = MsoTriState.msoTrue
        countdownBackground.Line.ForeColor.SchemeColor = PpColorSchemeIndex.ppForeground
        countdownBackground.Line.BackColor.RGB = RGB(255, 255, 255)

        Dim countdownText As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddTextbox _
        (Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        countdownText.Name = "CountdownText"
        countdownText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        countdownText.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        countdownText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        countdownText.TextFrame.TextRange.Font.Name = "Segoe UI"
        countdownText.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        countdownText.TextFrame.TextRange.Font.Size = 24
        countdownText.TextFrame.TextRange.Text = ""
        countdownText.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        countdownText.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
        countdownText.TextFrame.TextRange.Font.Color.RGB = RGB(255, 0, 0)
        countdownText.Line.Visible = MsoTriState.msoTrue
        countdownText.Line.ForeColor.RGB = RGB(0, 0, 0)
        countdownText.Line.BackColor.RGB = RGB(255, 255, 255)
        ' The 70 by 30 box at 613,476 sits inside the 100 by 50 cube at 605,460. It spans 613 to
        ' 683 horizontally, against the cube's 605 to 705.
        countdownText.Height = 30
        countdownText.Width = 70
        countdownText.Top = 476
        countdownText.Left = 613

        ' The bar runs from x 630 to 670 at y 468, between the cube top (460) and the text top
        ' (476).
        Dim clockhand As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddLine(630, 468, 670, 468)
        clockhand.Name = "CountdownLine"
        clockhand.Line.Weight = 3

        'group and tag shapes
        countdownTime = slide.PowerPointSlide.Shapes.Range(New String() {"CountdownText", "CountdownShape", "CountdownLine"}).Group
        countdownTime.Name = "TPCountdown"
        countdownTime.Visible = MsoTriState.msoFalse
        countdownTime.Tags.Add("Type", TpCountdownType.CLOCK)
        countdownTime.Tags.Add("TPCountdownSeconds", ControlModule.g_oSettings.DefaultCountdownTime)
        countdownTime.Tags.Add("TPCountdownSound", ControlModule.g_oSettings.CountdownSound)

        ' The group sits 10 points in from the bottom and right edges. For a 540-point-high slide
        ' and a 50-point-high group, Top = 540 - 50 - 10 = 480.
        countdownTime.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - countdownTime.Height - 10
        countdownTime.Left = Common.PPApp.ActivePresentation.PageSetup.SlideWidth - countdownTime.Width - 10
        ' Locking the aspect ratio keeps the cube, box and bar in proportion if the group is
        ' resized.
        countdownTime.LockAspectRatio = MsoTriState.msoTrue
        countdownTime.Visible = MsoTriState.msoTrue
        ' The reference shows the default time; later updates find the box again in the group.
        _countdownText = countdownText

        FinishAddObject(slide, countdownTime)

        'release all the objects
        ReleaseCOMObjects(countdownTime)
        ReleaseCOMObjects(countdownBackground)
        ReleaseCOMObjects(countdownText)
        ' Cleared after FinishAddObject, so the field refers to the text box only during that
        ' call.
        _countdownText = Nothing

    End Sub

End Class
