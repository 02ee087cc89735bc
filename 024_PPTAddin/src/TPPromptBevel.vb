' Adds the bevel-style prompt after the base prompt setup: a 180 by 35 shape named TPPrompt that
' shows the configured prompt message. The shape is tagged with its prompt type, centred
' horizontally 10 points above the slide's bottom edge, styled, and passed to FinishAddObject.
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Public Class TPPromptBevel
    Inherits TPPrompts

    Public Overrides ReadOnly Property PromptType As TPPrompts.TpPromptType
        Get
            Return TpPromptType.BEVEL
        End Get
    End Property
    Public Overrides Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)
        Dim promptShape As PowerPoint.Shape

        MyBase.AddObject(question, slide)
        promptShape = slide.PowerPointSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeBevel, -1000, -1000, 180, 35)
        promptShape.Name = "TPPrompt"
        promptShape.Tags.Add("Type", CStr(TpPromptType.BEVEL))
        promptShape.Fill.Transparency = 0.5
        promptShape.Line.Weight = 2
        ' On a 720 by 540 slide this gives top 495 and left 270.
        promptShape.Top = (Common.PPApp.ActivePresentation.PageSetup.SlideHeight - promptShape.Height) - 10
        promptShape.Left = (Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2) - (promptShape.Width / 2)
        ' The text is styled after it is set: Garamond 24 bold in the scheme's foreground colour,
        ' no bullet and centred both ways. Auto-size is turned off so the shape keeps its 180 by
        ' 35 size.
        promptShape.TextFrame.TextRange.Text = ControlModule.g_oSettings.PromptMessage
        promptShape.TextFrame.TextRange.Font.Name = "Garamond"
        promptShape.TextFrame.TextRange.Font.Size = 24
        promptShape.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
        promptShape.TextFrame.TextRange.Font.Color.SchemeColor = Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppForeground
        promptShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
        promptShape.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
        promptShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
        promptShape.TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
        promptShape.TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
        FinishAddObject(slide, promptShape)
    End Sub
    Public Overrides Sub FormatObject(ByRef slide As PowerPoint.Slide, slideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(slide, slideType)
    End Sub
End Class
