' The square countdown: a filled square with the remaining time in it, grouped as TPCountdown (the square first, then
' the text, which older presentations' conversion relies on).
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Adds the square countdown to a polling slide. The base call first clears any earlier TPCountdown
''' group. A filled rectangle and a text box with the same 60-point bounds are then stacked, grouped
''' and tagged, and FinishAddObject writes the default time and animates the group.
''' </summary>
Public Class TPCountdownSquare
    Inherits TPCountdownTimer

    Public Overrides ReadOnly Property CountdownType As TpCountdownType
        Get
            Return TpCountdownType.SQUARE
        End Get
    End Property

    Public Overrides Sub AddObject(question As TTQuestion, ByRef slide As TPPollingSlide)
        MyBase.AddObject(question, slide)

        Dim countdownBackground As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 650, 470, 60, 60)
        countdownBackground.Name = "CountdownShape"
        countdownBackground.Fill.ForeColor.SchemeColor = PpColorSchemeIndex.ppAccent1
        countdownBackground.Fill.Solid()

        ' The text box lies over the square with the same bounds. No autosize, centred alignment
        ' and a middle anchor keep the white time centred in the square.
        Dim countdownText As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 650, 470, 60, 60)
        countdownText.Name = "CountdownText"
        countdownText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        countdownText.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        countdownText.TextFrame.TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        countdownText.TextFrame.TextRange.Font.Name = "Segoe UI"
        countdownText.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        countdownText.TextFrame.TextRange.Font.Size = 20
        countdownText.TextFrame.TextRange.Font.Color.RGB = RGB(255, 255, 255)
        countdownText.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle

        ' Shapes.Range picks both shapes by name, the square first and then the text. The group
        ' takes the TPCountdown name and the tags that StartCountdownTimer and StartSound read
        ' later.
        Dim countdownTime As PowerPoint.Shape = slide.PowerPointSlide.Shapes.Range(New String() {"CountdownShape", "CountdownText"}).Group
        countdownTime.Name = "TPCountdown"
        countdownTime.Tags.Add("Type", CStr(TpCountdownType.SQUARE))
        countdownTime.Tags.Add("TPCountdownSeconds", CStr(ControlModule.g_oSettings.DefaultCountdownTime))
        countdownTime.Tags.Add("TPCountdownSound", ControlModule.g_oSettings.CountdownSound)
        ' The group sits 10 points in from the bottom-right corner: on a 720 by 540 slide the
        ' 60-point group ends at left 650, top 470.
        countdownTime.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - countdownTime.Height - 10
        countdownTime.Left = Common.PPApp.ActivePresentation.PageSetup.SlideWidth - countdownTime.Width - 10
        ' This is set before FinishAddObject, whose SetText writes the default time only while
        ' this text is still empty.
        _countdownText = countdownText

        FinishAddObject(slide, countdownTime)
    End Sub

End Class
