' Adds a semi-transparent explosion-shaped prompt holding the configured prompt message, centred
' near the bottom of the slide. The base AddObject first deletes any existing TPPrompt shapes.
' FinishAddObject then titles the new shape and gives it appear and disappear animations.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Public Class TPPromptExplosion
    Inherits TPPrompts

    Public Overrides ReadOnly Property PromptType As TpPromptType
        Get
            Return TpPromptType.EXPLOSION
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)
        MyBase.AddObject(question, slide)

        ' The shape is created off the slide at a fixed 325 by 75 and moved into place afterwards.
        Dim oShape As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeExplosion1, -1000, -1000, 325, 75)
        oShape.Name = "TPPrompt"
        oShape.Tags.Add("Type", TpPromptType.EXPLOSION)
        oShape.Fill.Transparency = 0.5
        oShape.Line.Weight = 2
        ' On a 720 by 540 slide, this gives a top of 455 and a left of 197.5, which centres the
        ' shape at mid-width.
        oShape.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - oShape.Height - 10
        oShape.Left = Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - oShape.Width / 2
        oShape.Rotation = 3
        oShape.TextFrame.TextRange.Text = ControlModule.g_oSettings.PromptMessage
        oShape.TextFrame.TextRange.Font.Name = "Comic Sans MS"
        oShape.TextFrame.TextRange.Font.Size = 24
        oShape.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        oShape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppForeground
        oShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
        ' Turning AutoSize off keeps the shape at 325 by 75 whatever the message length.
        oShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
        oShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
        oShape.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        oShape.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
        ' The shape is placed again after the text is set, now 8 points above the bottom edge, so
        ' its final top on a 540-point slide is 457.
        oShape.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - oShape.Height - 8
        oShape.Left = Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - oShape.Width / 2

        MyBase.FinishAddObject(slide, oShape)
    End Sub


    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub
End Class
