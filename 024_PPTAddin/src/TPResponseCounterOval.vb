Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Drawing
Imports Microsoft.Office.Core
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop

Public Class TPResponseCounterOval
	Inherits TPResponseCounter


	''' <summary>
	''' Builds the counter as two ovals of the same size grouped as "TPResponseCounter": the lower
	''' one gives a half-transparent fill, the upper one carries the label image.
	''' </summary>
	Public Overrides Sub AddObject(ByVal oQuestion As TTQuestion, ByRef slide As PPTAddin.TPPollingSlide)
		MyBase.AddObject(oQuestion, slide)

		Dim responseTextBox As PowerPoint.Shape
		Dim responseGroup As PowerPoint.Shape
		Dim responseShape As PowerPoint.Shape

		Dim responseTextName As String = "TPResponseCounterText"
		Dim responseShapeName As String = "TPResponseCounterShape"

		' Shapes are created off-slide at -1000,-1000 and only moved once sized, so the slide
		' never shows them in a half-built state.
		responseShape = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOval, -1000, -1000, 150, 70) ' Add oval to hold textframe
		responseShape.Name = responseShapeName
		responseShape.Fill.Transparency = 0.5
		responseShape.Fill.BackColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppAccent3


		' Bottom-left corner, 10 points above the slide edge: on a 540-point-high slide the
		' 70-point oval gets Top 460.
		responseShape.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - responseShape.Height - 10
		responseShape.Left = 20

		responseTextBox = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOval, -1000, -1000, 150, 70) ' Add a second oval to hold the text frame. Default size always = 150 wide 70 tall
		responseTextBox.Name = responseTextName
		responseTextBox.Line.Weight = 0
		responseTextBox.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - responseTextBox.Height - 10
		responseTextBox.Left = 20

		' Text area setup
		responseTextBox.TextFrame.TextRange.Text = "" ' This will be deleted when the responses come in
		responseTextBox.TextFrame.TextRange.Font.Name = "Segoe UI"
		responseTextBox.TextFrame.TextRange.Font.Size = 20
		responseTextBox.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
		responseTextBox.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppForeground
		responseTextBox.TextFrame.TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
		responseTextBox.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
		responseTextBox.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
		responseTextBox.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
		responseTextBox.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

		' Group the shapes
		responseGroup = slide.PowerPointSlide.Shapes.Range(New String() {responseTextName, responseShapeName}).Group
		responseGroup.Name = "TPResponseCounter"
		' Locks the group's shape so resizing keeps the proportions that the label image at
		' WriteTextImageToShape is sized from.
		responseGroup.LockAspectRatio = MsoTriState.msoTrue

        responseTextBox.ZOrder(MsoZOrderCmd.msoBringForward)

        ' The tag records OVAL on the slide so the counter type can be read back from the group.
        responseGroup.Tags.Add("Type", TPResponseCounter.TpResponseCounterType.OVAL)

		If Not originalShape Is Nothing Then
			originalShape.Apply(responseGroup)
		End If

        ' The image is 350 wide and keeps the oval's ratio: 150x70 gives 350x163.3. The size is
        ' read after originalShape.Apply, so any applied size counts.
        TPSlideObject.WriteTextImageToShape(responseTextBox, My.Resources.Localization.ResponseCounter, 30, Color.White, 350, 350 * responseTextBox.Height / responseTextBox.Width)
        PowerPointConvienceMethods.PPSetShapeTitle(responseGroup, My.Resources.AccessibilityText.ResponseCounter)

		' animation will always be trigger with previous as we don't add a trigger with previous and a on click trigger for the counter - it has to be with the prev as there is no point it displaying with no effect
		AddAnimation(slide, responseGroup, True) 'trigger with previous is true so the group of shapes don't move at all when the effect starts
	End Sub

	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Sub FormatObject(ByRef oSlide As PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
		MyBase.FormatObject(oSlide, iTPSlideType)
	End Sub

	''' <summary>
	''' Fixed to OVAL, matching the tag written in AddObject.
	''' </summary>
	Public Overrides ReadOnly Property ResponseCounterType As TpResponseCounterType
		Get
			Return TpResponseCounterType.OVAL

		End Get
	End Property

End Class
