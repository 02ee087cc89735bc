' Adds a semi-transparent oval prompt with a dotted outline and the configured prompt message,
' centred near the bottom of the slide. The base AddObject deletes existing TPPrompt shapes first.
' FinishAddObject then adds the title and the appear and disappear animations.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Public Class TPPromptMarquis
    Inherits TPPrompts

    Public Overrides ReadOnly Property PromptType As TpPromptType
        Get
            Return TpPromptType.MARQUIS
        End Get
    End Property

    Public Overrides Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)
        MyBase.AddObject(question, slide)

        ' The oval is drawn off the slide at 200 by 70 and positioned only once, before the text
        ' is set.
        Dim oShape As PowerPoint.Shape = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOval, -1000, -1000, 200, 70)
        oShape.Name = "TPPrompt"
        oShape.Tags.Add("Type", TpPromptType.MARQUIS)
        oShape.Fill.Transparency = 0.5
        oShape.Line.DashStyle = MsoLineDashStyle.msoLineRoundDot
        ' On a 720 by 540 slide, the oval's top is 460 and its left is 260.
        oShape.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - oShape.Height - 10
        oShape.Left = Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - oShape.Width / 2
        oShape.TextFrame.TextRange.Text = ControlModule.g_oSettings.PromptMessage
        oShape.TextFrame.TextRange.Font.Name = "Broadway"
        oShape.TextFrame.TextRange.Font.Size = 20
        oShape.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
        oShape.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppForeground
        oShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
        ' With AutoSize off, a long message leaves the oval at 200 by 70 instead of resizing it to
        ' fit.
        oShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
        oShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
        oShape.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        oShape.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

        MyBase.FinishAddObject(slide, oShape)
    End Sub


    Public Overrides Sub FormatObject(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub


End Class
