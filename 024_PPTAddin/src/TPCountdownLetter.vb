' Builds the scroll-style countdown: a parchment-textured vertical scroll with a half-transparent,
' outlined text box in a blackletter font. The pieces are grouped as "TPCountdown", tagged with
' the style and with the default seconds and sound from the settings, and placed 10 points in from
' the slide's bottom-right corner. As in the other countdown styles, the base AddObject runs
' first, and FinishAddObject gets the group while _countdownText is set.
Imports System.Drawing
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPCountdownLetter
    Inherits TPCountdownTimer

    Public Overrides ReadOnly Property CountdownType As TpCountdownType
        Get
            Return TpCountdownType.LETTER
        End Get
    End Property

    Public Overrides Sub AddObject(question As TTQuestion, ByRef slide As TPPollingSlide)

        MyBase.AddObject(question, slide)

        'add shapes
        Dim countdownTime As PowerPoint.Shape
        Dim countdownBackground As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddShape _
        (Microsoft.Office.Core.MsoAutoShapeType.msoShapeVerticalScroll, -1000, -1000, 85, 65)
        countdownBackground.Name = "CountdownShape"
        ' The preset parchment texture serves as the fill, so no fill color is set on the scroll.
        countdownBackground.Fill.PresetTextured(MsoPresetTexture.msoTextureParchment)
        countdownBackground.Top = 450
        countdownBackground.Left = 610

        Dim countdownText As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddTextbox _
        (Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        countdownText.Name = "CountdownText"
        countdownText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        countdownText.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        countdownText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        ' AutoSize is off above, so the box keeps its set size whatever this font's metrics are.
        countdownText.TextFrame.TextRange.Font.Name = "Old English Text MT"
        countdownText.TextFrame.TextRange.Font.Size = 18
        countdownText.TextFrame.TextRange.Text = ""
        ' The 55 by 40 box at 625,465 sits inside the 85 by 65 scroll at 610,450. That leaves 15
        ' points on the left and right, 15 above and 10 below.
        countdownText.Height = 40
        countdownText.Width = 55
        countdownText.Top = 465
        countdownText.Left = 625
        countdownText.Fill.Solid()
        ' A half-transparent fill in the background color lets the parchment show through behind
        ' the digits.
        countdownText.Fill.Transparency = 0.5
        countdownText.Fill.ForeColor.SchemeColor = PpColorSchemeIndex.ppBackground
        countdownText.Line.Visible = MsoTriState.msoTrue
        countdownText.Line.ForeColor.SchemeColor = PpColorSchemeIndex.ppForeground
        countdownText.Line.BackColor.RGB = RGB(255, 255, 255)
        countdownText.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        countdownText.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

        'group and tag shapes
        countdownTime = slide.PowerPointSlide.Shapes.Range(New String() {"CountdownText", "CountdownShape"}).Group
        countdownTime.Name = "TPCountdown"
        countdownTime.Visible = MsoTriState.msoFalse
        countdownTime.Tags.Add("Type", TpCountdownType.LETTER)
        countdownTime.Tags.Add("TPCountdownSeconds", ControlModule.g_oSettings.DefaultCountdownTime)
        countdownTime.Tags.Add("TPCountdownSound", ControlModule.g_oSettings.CountdownSound)

        ' For example, with a 540-point slide height and a 65-point group, Top = 540 - 65 - 10 =
        ' 465.
        countdownTime.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - countdownTime.Height - 10
        countdownTime.Left = Common.PPApp.ActivePresentation.PageSetup.SlideWidth - countdownTime.Width - 10
        countdownTime.LockAspectRatio = MsoTriState.msoTrue
        countdownTime.Visible = MsoTriState.msoTrue
        ' The reference shows the default time; later updates find the box again in the group.
        _countdownText = countdownText

        FinishAddObject(slide, countdownTime)

        'release all the objects
        ReleaseCOMObjects(countdownTime)
        ReleaseCOMObjects(countdownBackground)
        ReleaseCOMObjects(countdownText)
        ' Cleared right after FinishAddObject, so the reference is not kept beyond that call.
        _countdownText = Nothing

    End Sub

End Class
