' Adds a half-transparent oval speech-bubble prompt named "TPPrompt" that shows the configured
' prompt message, centered horizontally near the bottom of the slide. The base AddObject runs
' first, and FinishAddObject receives the shape last.
Imports System.Drawing
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class TPPromptSpeech
    Inherits TPPrompts

    Public Overrides ReadOnly Property PromptType As TpPromptType
        Get
            Return TpPromptType.SPEECH

        End Get
    End Property

    Public Overrides Sub AddObject(ByVal oQuestion As TTQuestion, ByRef slide As TPPollingSlide)

        MyBase.AddObject(oQuestion, slide)

        Dim shapePrompt As PowerPoint.Shape

        ' Created off the slide at 150 by 75. That size is needed before Top and Left can be
        ' computed from it.
        shapePrompt = slide.PowerPointSlide.Shapes.AddShape _
         (MsoAutoShapeType.msoShapeOvalCallout, -1000, -1000, 150, 75)

        'add settings to newly created prompt
        shapePrompt.Name = "TPPrompt"
        shapePrompt.Tags.Add("Type", TpPromptType.SPEECH)
        shapePrompt.Fill.Transparency = 0.5
        shapePrompt.Top = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - shapePrompt.Height - 15
        ' Centers the bubble horizontally; on a 720-point slide, Left = 360 - 75 = 285. Top leaves
        ' 15 points between the bubble and the bottom edge.
        shapePrompt.Left = (Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2) - (shapePrompt.Width / 2)

        shapePrompt.TextFrame.TextRange.Text = ControlModule.g_oSettings.PromptMessage
        shapePrompt.TextFrame.TextRange.Font.Name = "Impact"
        shapePrompt.TextFrame.TextRange.Font.Size = 24
        shapePrompt.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
        shapePrompt.TextFrame.TextRange.Font.Color.SchemeColor = PpColorSchemeIndex.ppForeground
        shapePrompt.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        ' With AutoSize off, the bubble stays 150 by 75 however long PromptMessage is.
        shapePrompt.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        shapePrompt.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        shapePrompt.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        shapePrompt.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

        FinishAddObject(slide, shapePrompt)

    End Sub

    ''' <summary>
    ''' Adds nothing to the base formatting.
    ''' </summary>
    Public Overrides Sub FormatObject(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(oSlide, iTPSlideType)
    End Sub
End Class
