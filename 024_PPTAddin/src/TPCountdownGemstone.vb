' Builds the gemstone-style countdown: a gradient oval with a centered text box laid over it,
' grouped as "TPCountdown". The group is tagged with the style and with the default seconds and
' sound from the settings, then placed 10 points in from the slide's bottom-right corner. The
' order is the same as in the other countdown styles: base AddObject, shape creation, grouping,
' tagging, positioning, then FinishAddObject while _countdownText is set, and finally release.
Imports System.Drawing
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPCountdownGemstone
    Inherits TPCountdownTimer

    Public Overrides ReadOnly Property CountdownType As TpCountdownType
        Get
            Return TpCountdownType.GEMSTONE
        End Get
    End Property

    Public Overrides Sub AddObject(question As TTQuestion, ByRef slide As TPPollingSlide)

        MyBase.AddObject(question, slide)

        'add shapes
        Dim countdownTime As PowerPoint.Shape
        Dim countdownBackground As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddShape _
        (Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 66, 48)
        countdownBackground.Name = "CountdownShape"
        ' The gradient blends the theme's Accent1 and background colors, so the oval follows the
        ' presentation's color scheme rather than fixed RGB values.
        countdownBackground.Fill.ForeColor.SchemeColor = PpColorSchemeIndex.ppAccent1
        countdownBackground.Fill.BackColor.SchemeColor = PpColorSchemeIndex.ppBackground
        countdownBackground.Fill.TwoColorGradient(MsoGradientStyle.msoGradientDiagonalUp, 1)
        countdownBackground.Top = 475
        countdownBackground.Left = 655

        Dim countdownText As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddTextbox _
        (Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        countdownText.Name = "CountdownText"
        countdownText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        countdownText.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        countdownText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        countdownText.TextFrame.TextRange.Font.Name = "Segoe UI"
        countdownText.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        ' Like the oval, the text color comes from the color scheme, so a scheme change recolors
        ' both.
        countdownText.TextFrame.TextRange.Font.Color.SchemeColor = PpColorSchemeIndex.ppForeground
        countdownText.TextFrame.TextRange.Font.Size = 20
        countdownText.TextFrame.TextRange.Text = ""
        ' At 66 by 50 from 655,475, the box covers the 66 by 48 oval placed at the same corner and
        ' extends 2 points below it, so the digits center on the oval.
        countdownText.Height = 50
        countdownText.Width = 66
        countdownText.Top = 475
        countdownText.Left = 655
        countdownText.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        countdownText.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

        'group and tag shapes
        countdownTime = slide.PowerPointSlide.Shapes.Range(New String() {"CountdownText", "CountdownShape"}).Group
        countdownTime.Name = "TPCountdown"
        countdownTime.Visible = MsoTriState.msoFalse
        countdownTime.Tags.Add("Type", TpCountdownType.GEMSTONE)
        countdownTime.Tags.Add("TPCountdownSeconds", ControlModule.g_oSettings.DefaultCountdownTime)
        countdownTime.Tags.Add("TPCountdownSound", ControlModule.g_oSettings.CountdownSound)

        ' For example, on a 720-point-wide slide with a 66-point-wide group, Left = 720 - 66 - 10
        ' = 644.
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
        ' The field holds the text box only for the duration of FinishAddObject.
        _countdownText = Nothing

    End Sub

End Class
