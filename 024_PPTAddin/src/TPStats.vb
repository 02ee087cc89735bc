Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

''' <summary>
''' Base for the four statistic boxes; each subclass only supplies StatsType. The enum value ends up
''' in shape names and tags, so the numbers must stay stable for slides already built.
''' </summary>
Public MustInherit Class TPStats
	Inherits TPSlideObject

	'================================
	' enums, types and structures
	'================================

	Public Enum TpStatsType As Long
		''' <summary>
		''' No subclass shown returns NONE.
		''' </summary>
		NONE = -1
		MEAN = 0
		MEDIAN = 1
		VARIANCE = 2
		STANDARD_DEVIATION = 3
	End Enum


	'=====================================
	' constructors
	'=====================================
	''' <summary>
	''' The constructor has to be marked as protected as this object shouldn't be instantiated on its own. It should be extended to create other slide shape objects
	''' </summary>
	''' <remarks></remarks>
	Protected Sub New()
	End Sub


	'=====================================
	' methods
	'=====================================
	Public Overrides Sub AddAnimation(ByRef slide As TPPollingSlide, ByRef slideShape As PowerPoint.Shape, ByVal triggerWithPrevious As Boolean)
		' The flag is inverted before being passed on; AddObject passes True, so False goes to
		' AddAppearAnimation.
		slide.AddAppearAnimation(Me, slideShape, Not triggerWithPrevious)
	End Sub

	''' <summary>
	''' Gets a stats shape from a slide
	''' </summary>
	''' <param name="slide">Slide to get from</param>
	''' <param name="statsType">Type of stat to find</param>
	''' <returns>Returns the stats shape or nothing if not found</returns>
	''' <remarks></remarks>
	Public Shared Function GetStatsShape(slide As PowerPoint.Slide, statsType As TpStatsType) As PowerPoint.Shape
		If slide Is Nothing Then
			Return Nothing
		End If

		Dim iIndex As Integer
		For iIndex = 1 To slide.Shapes.Count
			' The tag holds the enum number as text, so it is converted before comparing. Both the
			' group "TPStat_n" and its inner "TPStatShape_n" carry the tag. Only top-level shapes
			' are scanned, so after grouping the group is what matches.
			If slide.Shapes(iIndex).Name.StartsWith("TPStat") AndAlso CDbl(slide.Shapes(iIndex).Tags.Item("Type")) = statsType Then
				Return slide.Shapes(iIndex)
			End If
		Next

		Return Nothing
	End Function

	'====================================================================================
	' FindFreePlacement finds a new placement for the Response Counter box if
	' the result graph has been placed on top of the text box - the graph is
	' then shown above the result graph.
	' NB this is designed to work specifically with PowerPoint graphs (PPSlideObjects)
	' and not the new (LL) TPChart.
	' original VBScript function GraphR.asp::FindFreePlacement()
	Private Sub FindFreePlacement(ByVal slide As PowerPoint.Slide, ByVal shape As PowerPoint.Shape)
		' Rectangle holds whole numbers, so shape positions in points are rounded here.
		Dim aShapes As New List(Of Rectangle) ' Create list Box of objects to avoid
		Dim recShape As Rectangle   'This holds the shape we are trying to place
		Dim iCount As Integer       'Loop Counter
		Dim bFree As Boolean = False 'Loop Variable

		If slide Is Nothing Then
			Exit Sub
		End If

		' Go through each shape in the slide
		For iCount = 1 To slide.Shapes.Count
			' If the shape is not the Chart, question, answers or results storage then store in list
            If (slide.Shapes(iCount).Name <> "TPChart") AndAlso (slide.Shapes(iCount).Name <> "TPAnswers") AndAlso (slide.Shapes(iCount).Name <> "TPQuestion") AndAlso (slide.Shapes(iCount).Name <> "TPResults") Then
                ' Skips the shape being placed so it does not collide with itself.
                If (shape.Id <> slide.Shapes(iCount).Id) Then
                    aShapes.Add(New Rectangle(slide.Shapes(iCount).Left, slide.Shapes(iCount).Top, slide.Shapes(iCount).Width, slide.Shapes(iCount).Height))
                End If
            End If
        Next

		' Assign the Shape to be measured to recShape
        recShape = New Rectangle(shape.Left, shape.Top, shape.Width, shape.Height)

		' Loop to find free placement
		Do While bFree = False
			' Each overlap moves the box to just above the shape it hit, so Y strictly falls and
			' the loop ends. Only Top is written back; Left never changes.
			bFree = True

			' If the ResponseBox is in the list try placing it above and check it doesn't overlap anything else
			For iCount = 0 To (aShapes.Count - 1)
				If aShapes(iCount).IntersectsWith(recShape) Then
					recShape.Y = aShapes(iCount).Top - recShape.Height - 1

					bFree = False ' Need to go round again to check that we have not got another overlap

					' Leaves the shape where it was rather than pushing it above the slide top.
					If recShape.Y < 0 Then
						Exit Sub ' Nowhere else to place - have to stay with original position.
					End If

					Exit For
				End If
			Next
		Loop

        If bFree = True Then
            shape.Top = recShape.Top ' Move Response counter to free space.
        End If

	End Sub

    ''' <summary>
    ''' Replaces every existing box of this type first, so repeated calls leave one box per
    ''' statistic.
    ''' </summary>
    Public Overrides Sub AddObject(question As TTQuestion, ByRef slide As PPTAddin.TPPollingSlide)
        ' We are NOT calling the base because we are writing our own shape

        Dim iWidth As Integer
        ' The enum appends as its number, e.g. MEAN gives "TPStatText_0" and the group "TPStat_0".
        Dim responseTextName As String = "TPStatText_" & Me.StatsType
        Dim responseShapeName As String = "TPStatShape_" & Me.StatsType
        Dim responseTextBox As PowerPoint.Shape = Nothing
        Dim responseGroup As PowerPoint.Shape = Nothing
        Dim responseShape As PowerPoint.Shape


        responseTextBox = GetStatsShape(slide.PowerPointSlide, StatsType)
        ' Loops rather than deleting once so duplicate boxes of the same type are all removed.
        While responseTextBox IsNot Nothing
            responseTextBox.Delete()
            responseTextBox = GetStatsShape(slide.PowerPointSlide, StatsType)
        End While

        ' Standard deviation requires a slightly different layout
        If StatsType = TpStatsType.STANDARD_DEVIATION Then
            ' 400 points instead of 250 for the longer standard deviation label.
            iWidth = 400
        Else
            iWidth = 250
        End If

        responseShape = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, iWidth, 35) ' Add rectangle to hold textframe
        responseShape.Name = responseShapeName
        responseShape.Tags.Add("Type", StatsType)
        responseShape.Line.Weight = 2
        responseShape.Fill.Transparency = 0.5
        ' Centred near the bottom: on a 720x540 slide a 250x35 box gets Left 235 and Top 495.
        responseShape.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - responseShape.Height - 10
        responseShape.Left = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - responseShape.Width / 2

        responseTextBox = slide.PowerPointSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, iWidth, 35) ' Add rectangle to hold the text frame
        responseTextBox.Name = responseTextName
        responseTextBox.Line.Weight = 0

        responseTextBox.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - responseTextBox.Height - 10
        responseTextBox.Left = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - responseTextBox.Width / 2

        ' Group the two shapes together
        responseGroup = slide.PowerPointSlide.Shapes.Range(New String() {responseTextName, responseShapeName}).Group
        responseGroup.Name = "TPStat_" & StatsType
        responseGroup.Tags.Add("Type", StatsType)

        ' Runs after grouping so the whole box moves as one shape.
        FindFreePlacement(slide.PowerPointSlide, responseGroup) ' Avoid the answers and chart objects

        ' Text area setup
        responseTextBox.TextFrame.TextRange.Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppForeground
        responseTextBox.TextFrame.TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
        responseTextBox.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
        responseTextBox.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
        responseTextBox.TextFrame.TextRange.Font.Size = 24
        responseTextBox.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        responseTextBox.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        responseTextBox.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter

        If Not originalShape Is Nothing Then
            originalShape.Apply(responseGroup)
        End If

        ' The font is read after formatting and originalShape.Apply so the rendered image matches
        ' the text settings.
        Dim labelFont As Font = New Font(responseTextBox.TextEffect.FontName, responseTextBox.TextEffect.FontSize, FontStyle.Bold)
        Dim labelText As String = ""
        Dim labelAccessibility As String = ""
        Dim myColor As System.Drawing.Color

        ' NONE has no case and leaves the text empty.
        Select Case StatsType
            Case TpStatsType.MEAN
                labelText = Common.DisplayString(My.Resources.Localization.MeanX, "")
                labelAccessibility = My.Resources.AccessibilityText.Stat_Mean

            Case TpStatsType.MEDIAN
                labelText = Common.DisplayString(My.Resources.Localization.MedianX, "")
                labelAccessibility = My.Resources.AccessibilityText.Stat_Median

            Case TpStatsType.STANDARD_DEVIATION
                labelText = Common.DisplayString(My.Resources.Localization.StandardDeviationX, "")
                labelAccessibility = My.Resources.AccessibilityText.Stat_StdDev

            Case TpStatsType.VARIANCE
                labelText = Common.DisplayString(My.Resources.Localization.VarianceX, "")
                labelAccessibility = My.Resources.AccessibilityText.Stat_Variance

        End Select

        ' The colour comes from the formatted text so the image uses the same colour as the slide
        ' text.
        myColor = Color.FromArgb(TPChart.FixColor(responseTextBox.TextFrame.TextRange.Font.Color.RGB))

        Try
            ' The label is drawn at 1.5 times the box size, e.g. 250x35 gives 375x52.5, and used
            ' as a picture fill instead of frame text.
            Dim tmpFilename As String = TPSlideObject.WriteTextToImage(labelText, labelFont, myColor, responseTextBox.Width * 1.5, responseTextBox.Height * 1.5)
            responseTextBox.Fill.UserPicture(tmpFilename)
            System.IO.File.Delete(tmpFilename)
        Catch e As Exception
            ' On failure the error is only logged; the box is still finished, without a label
            ' picture.
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, e.Message, e.StackTrace.ToString)
        Finally
            labelFont.Dispose()
        End Try

        responseTextBox.Fill.Visible = MsoTriState.msoTrue

        PowerPointConvienceMethods.PPSetShapeTitle(responseGroup, labelAccessibility)

        ' Add the magic animation
        AddAnimation(slide, responseGroup, True)
    End Sub

    ''' <summary>
    ''' Returns Type of Slide object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property SlideObjectType() As iTPSlideObject.TpSlideObjectType
        Get
            Return iTPSlideObject.TpSlideObjectType.STATS
        End Get
    End Property

    ''' <summary>
    ''' Moves the shape to a location where the stats objects can not overlap
    ''' </summary>
    ''' <param name="Slide">The Slide where the content should be moved to</param>
    ''' <param name="myEffect">The Stats Effect</param>
    ''' <remarks></remarks>
    Public Overrides Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As Microsoft.Office.Interop.PowerPoint.Effect)
        ' Orders the stat's effect after the chart effect that follows polling. If there is no
        ' chart effect, it goes right after the polling effect. If there is no polling effect,
        ' order is unchanged.
        Dim compareEffect As PowerPoint.Effect = Nothing
        Dim pollingEffect As PowerPoint.Effect = Slide.FindEffect("TPPolling", MsoTriState.msoTrue, False)
        If Not pollingEffect Is Nothing Then
            compareEffect = Slide.FindEffectAfterEffect("TPChart", pollingEffect, MsoTriState.msoFalse, False)
            If compareEffect Is Nothing Then
                compareEffect = pollingEffect
            End If
        End If
        If Not compareEffect Is Nothing Then
            Slide.MoveAfter(myEffect, compareEffect)
        End If
    End Sub

    ' tags
    'TPStat (group shape)
    '--------------------------
    ' TYPE                  string representation of enumerated type

    'TPStatShape (shape of response counter)
    '-------------------------------------
    'n/a

    'TPStatText (textbox above TPStatShape)
    '----------------------------------
    ' n/a

    Public MustOverride ReadOnly Property StatsType As TpStatsType
End Class
