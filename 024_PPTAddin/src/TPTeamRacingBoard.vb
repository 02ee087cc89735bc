' Two PowerPoint slide types are built from team scores requested over the pipe client. The racing
' board writes its settings into slide tags when a slide is populated or converted. Each time the
' slide is shown, HandleSlideShowNextSlide deletes everything except the title, reads those tags,
' fetches scores, and lays out one image, name box and score box per team. Motion-path effects
' then move each image a distance that is its share of the highest score, in a horizontal or
' vertical layout. The winner slide is built once in PopulateSlide: an image appears first, then
' each team tied at the top score is shown in turn, with the previous one fading out on each
' click.
Imports System.Drawing
Imports TurningControls
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports Turning.TTNamedPipe.Messages
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

''' <summary>
''' All settings live in the slide's tags, so each slide keeps its own settings. Shapes are rebuilt
''' from live scores every time the slide is shown.
''' </summary>
Public Class TPTeamRacingBoard
    Inherits TPLeaderBoardSlide

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.RacingSlide
        End Get
    End Property

    Public Overrides Sub Convert2008Slide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' _slide is assigned before the tags are written, so this instance works on the slide
        ' being converted. The tags written here match the ones PopulateSlide writes.
        _slide = slide
        slide.Tags.Add("Type", CStr(ITPSlide.TPSlideType.RacingSlide))
        slide.Tags.Add("NumberToDisplay", g_oSettings.TeamDisplayCount)
        SetScoringCalculation(g_oSettings.ScoreCalculation_TeamScores)
        ' The Animation and AnimationSpeed tags are stored as numbers. HandleSlideShowNextSlide
        ' later turns them back into enum members with Enum.Parse.
        slide.Tags.Add("Animation", 2)
        slide.Tags.Add("AnimatedImage", g_oSettings.AnimatedImage)
        slide.Tags.Add("AnimationSpeed", 3)
    End Sub

    Public Overrides Sub ResetSlide()
        ' The loop runs backwards because deleting shape i shifts every later shape down one
        ' index; a forward loop would skip the shape after each deletion.
        For i As Integer = _slide.Shapes.Count To 1 Step -1
            If _slide.Shapes.Item(i).Name <> "TPLeaderBoardTitle" Then
                _slide.Shapes.Item(i).Delete()
            End If
        Next
    End Sub

    Public Overrides Sub ApplySetting(setting As String, value As String)
        ' The setting name is lower-cased before the match, so any capitalisation of
        ' "TPAnimatedImage" is caught here. Every other setting goes to the base class.
        Select Case LCase(setting)
            Case "tpanimatedimage"
                _slide.Tags.Add("AnimatedImage", value)
            Case Else
                MyBase.ApplySetting(setting, value)
        End Select
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: clear old shapes, read the tag settings, fetch scores, build
    ''' each team's shapes and motion effects, then add the appear effects for the scores.
    ''' </summary>
    Public Overrides Sub HandleSlideShowNextSlide()
        Dim iShapeHeight As Double
        Dim iHighestScore As Double
        Dim iImageWidth As Integer
        Dim iImageHeightMargin As Integer

        Dim bFirstEffect As Boolean
        Dim lShapeTop As Double

        Dim iThisPage As Integer
        Dim iTeamDisplayCount As Integer
        ' Every name and score text box is 30 high and 100 wide. The layout arithmetic below
        ' depends on these two sizes.
        Dim iTextHeight As Double = 30
        Dim iMargin As Integer
        Dim oShapeTitle As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim thisShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim nameShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim imageShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim iTextWidth As Double = 100
        Dim iShapeLeft As Integer  'Left coordinate of shapes
        Dim iShapeTotal As Integer  'The total number of shapes
        Dim imageEffect As PowerPoint.Effect
        Dim eAnimationStyle As Animation
        Dim eAnimationSpeed As AnimationSpeed
        Dim sAnimatedImageFile As String
        Dim oResult As TTResults
        Dim oResults As TTResults
        Dim nameScore As Double
        Dim maxShapeHeight As Double
        Dim pathTo As Double
        Dim position As Double

        iShapeTotal = _slide.Shapes.Count
        ' Clearing first means a run starts with only the title. Otherwise leftover TPScore shapes
        ' would also get appear effects in the final loop.
        For iThisPage = iShapeTotal To 1 Step -1
            If _slide.Shapes.Item(iThisPage).Name <> "TPLeaderBoardTitle" Then
                _slide.Shapes.Item(iThisPage).Delete()
            End If
        Next

        ' Each tag falls back when it is empty: the display count to the global setting, the
        ' animation to VERTICAL and the speed to MEDIUM. Enum.Parse accepts either a member name
        ' or its number.
        If _slide.Tags.Item("NumberToDisplay") <> "" Then
            iTeamDisplayCount = CInt(_slide.Tags.Item("NumberToDisplay"))
        Else
            iTeamDisplayCount = g_oSettings.TeamDisplayCount
        End If

        If _slide.Tags.Item("Animation") <> "" Then
            eAnimationStyle = CType([Enum].Parse(GetType(Animation), _slide.Tags.Item("Animation")), Animation)
        Else
            eAnimationStyle = Animation.VERTICAL
        End If

        If _slide.Tags.Item("AnimationSpeed") <> "" Then
            eAnimationSpeed = CType([Enum].Parse(GetType(AnimationSpeed), _slide.Tags.Item("AnimationSpeed")), AnimationSpeed)
        Else
            eAnimationSpeed = AnimationSpeed.MEDIUM
        End If

        ' If the configured image is missing on disk, HotAirBalloon.png is used instead. Its path
        ' is the Resources folder next to the add-in assembly, found by cutting the assembly path
        ' at its last backslash.
        If _slide.Tags.Item("AnimatedImage") <> "" Then
            If IO.File.Exists(_slide.Tags.Item("AnimatedImage")) Then
                sAnimatedImageFile = _slide.Tags.Item("AnimatedImage")
            Else
                sAnimatedImageFile = Reflection.Assembly.GetExecutingAssembly().Location.Substring(0, Reflection.Assembly.GetExecutingAssembly().Location.LastIndexOf("\")) & "\Resources\HotAirBalloon.png"
            End If
        Else
            sAnimatedImageFile = Reflection.Assembly.GetExecutingAssembly().Location.Substring(0, Reflection.Assembly.GetExecutingAssembly().Location.LastIndexOf("\")) & "\Resources\HotAirBalloon.png"
        End If

        ' The request carries the data-point count and the slide's own ScoreCalculation tag, and
        ' marks itself as a racing request. GetData is called with 2000 as its timeout argument.
        Dim oMessage As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.RequestGraphScoreData)
        oMessage.Value("Count") = _dataPoints
        oMessage.Value("ScoreCalculation") = _slide.Tags.Item("ScoreCalculation")
        oMessage.Value("DisplayPointsLessThanOne") = "True"
        oMessage.Value("IsRacingSlide") = "True"

        oMessage = g_oPipeClient.GetData(oMessage, 2000)
        oResults = GetResults(oMessage.Value("Results"))

        ' The display count is limited to the number of teams returned. For example, a setting of
        ' 5 with 3 teams draws 3 lanes.
        If oResults.Results.Count < iTeamDisplayCount Then
            iTeamDisplayCount = oResults.Results.Count
        End If

        ' The top N teams are picked by score and then re-sorted by name, so lanes run
        ' alphabetically rather than by rank. The Highest count still scales every motion path.
        oResult = oResults.ShowTopResults(iTeamDisplayCount, False)
        If oResult IsNot Nothing Then
            oResult.SortByName()

            If oResult.Highest IsNot Nothing Then
                iHighestScore = oResult.Highest.Count
            End If

            If oResult.Lowest IsNot Nothing Then
                iShapeHeight = oResult.Lowest.Count
            End If

            Select Case eAnimationStyle
                Case Animation.HORIZONTAL
                    Dim shapeWidth As Double

                    ' The gap between lanes shrinks as more teams are shown. Counts outside 1 to 5
                    ' leave iMargin at 0.
                    Select Case iTeamDisplayCount
                        Case 1
                            iMargin = 100
                        Case 2
                            iMargin = 50
                        Case 3
                            iMargin = 30
                        Case 4
                            iMargin = 20
                        Case 5
                            iMargin = 10
                    End Select
                    iShapeLeft = 10
                    oShapeTitle = Common.GetShape(_slide, "TPLeaderBoardTitle")
                    If oShapeTitle IsNot Nothing Then
                        ' Lanes start just below the title. Without a title, lShapeTop stays 0 and
                        ' lanes start at the top of the slide.
                        lShapeTop = oShapeTitle.Top + oShapeTitle.Height
                    End If

                    ' The space under the title is split into equal rows with a gap above, between
                    ' and below them. For example, height 540, title bottom 100 and 4 teams with
                    ' gap 20 give (540 - 100 - 5*20) / 4 = 85. Images are square because the width
                    ' equals the height.
                    maxShapeHeight = (Common.PPApp.ActivePresentation.PageSetup.SlideHeight - lShapeTop - (iTeamDisplayCount + 1) * iMargin) / iTeamDisplayCount
                    shapeWidth = maxShapeHeight

                    For iThisPage = 1 To iTeamDisplayCount
                        If Not iThisPage = 1 Then
                            ' The image's left edge sits just past the name column, at 100 + 10 =
                            ' 110. Its top for lane i is lShapeTop + i*margin + (i-1)*height. For
                            ' lane 1 this reduces to the else branch.
                            imageShape = _slide.Shapes.AddPicture(sAnimatedImageFile, Core.MsoTriState.msoTrue, Core.MsoTriState.msoTrue, iTextWidth + iShapeLeft, lShapeTop + iThisPage * iMargin + (iThisPage - 1) * maxShapeHeight, shapeWidth, maxShapeHeight)
                        Else
                            imageShape = _slide.Shapes.AddPicture(sAnimatedImageFile, Core.MsoTriState.msoTrue, Core.MsoTriState.msoTrue, iTextWidth + iShapeLeft, lShapeTop + iMargin, shapeWidth, maxShapeHeight)
                        End If

                        If imageShape IsNot Nothing Then
                            ' The name box is centred vertically on the image: image top + (image
                            ' height - 30) / 2.
                            nameShape = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, iShapeLeft, imageShape.Top + (imageShape.Height - iTextHeight) / 2, iTextWidth, iTextHeight)
                        End If

                        If nameShape IsNot Nothing Then
                            ' The score box sits against the right edge at SlideWidth - 100, level
                            ' with the name box.
                            thisShape = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, Common.PPApp.ActivePresentation.PageSetup.SlideWidth - iTextWidth, nameShape.Top, iTextWidth, iTextHeight)
                        End If

                        If thisShape IsNot Nothing Then
                            thisShape.TextFrame.TextRange.ParagraphFormat.Alignment = Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                            thisShape.TextFrame.TextRange.Font.Bold = Core.MsoTriState.msoTrue
                            ' The score is rounded to two decimal places.
                            thisShape.TextFrame.TextRange.Text = Math.Round(oResult.Result(iThisPage - 1).Count, 2)

                            'Set the name of the shape to "Score" and concatenate the current number, e.g. "Score1" 
                            thisShape.Name = "TPScore" & iThisPage
                        End If

                        If nameShape IsNot Nothing Then
                            nameShape.TextFrame.TextRange.ParagraphFormat.Alignment = Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                            nameShape.TextFrame.TextRange.Font.Bold = Core.MsoTriState.msoTrue
                            nameShape.TextFrame.TextRange.Text = oResult.Results(iThisPage - 1).Name
                            ' The TPTeam, TPScore and TPImage names carry the lane number, so each
                            ' team's shapes can be found by name.
                            nameShape.Name = "TPTeam" & iThisPage
                        End If

                        If imageShape IsNot Nothing Then
                            imageEffect = Nothing
                            ' Only lane 1's effect starts on a click; the rest start with the
                            ' previous effect, so all the images move together. A team scoring 0
                            ' or less gets no effect and stays at the start.
                            If iThisPage = 1 Then
                                If oResult.Results(iThisPage - 1).Count > 0 Then
                                    imageEffect = _slide.TimeLine.MainSequence.AddEffect(imageShape, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                                End If
                            Else
                                If oResult.Results(iThisPage - 1).Count > 0 Then
                                    imageEffect = _slide.TimeLine.MainSequence.AddEffect(imageShape, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                                End If
                            End If

                            If imageEffect IsNot Nothing Then
                                ' Sets the motion duration in seconds, from 5 for SLOWEST down to
                                ' 0.5 for FASTEST.
                                Select Case eAnimationSpeed
                                    Case AnimationSpeed.SLOWEST
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 5
                                    Case AnimationSpeed.SLOW
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 3
                                    Case AnimationSpeed.MEDIUM
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 2
                                    Case AnimationSpeed.FAST
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 1
                                    Case AnimationSpeed.FASTEST
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 0.5
                                End Select

                                ' The travel distance is the slide width minus both text columns,
                                ' one image width and both side gaps. For example, width 720 and
                                ' image 85 give 720 - (200 + 85 + 20) = 415, so position = 415 /
                                ' 720 ≈ 0.576 of the slide width.
                                pathTo = Common.PPApp.ActivePresentation.PageSetup.SlideWidth - (iTextWidth * 2 + shapeWidth + 2 * iShapeLeft)
                                position = pathTo / Common.PPApp.ActivePresentation.PageSetup.SlideWidth
                                ' Each team moves its fraction of the highest score. For example,
                                ' 30 out of 60 moves 0.5 × 0.576 ≈ 0.288 of the slide width, and
                                ' the top team moves the full distance.
                                nameScore = (oResult.Results(iThisPage - 1).Count) / iHighestScore
                                ' The en-US culture makes the number use "." as its decimal
                                ' separator while the path string is built; RestoreCulture puts
                                ' the previous culture back.
                                Common.SetCulture(New System.Globalization.CultureInfo("en-US"))
                                ' The path moves right by the computed fraction and has no
                                ' vertical change.
                                imageEffect.Behaviors.Item(1).MotionEffect.Path = "M 0 0 L " & nameScore * position & " 0 E"
                                Common.RestoreCulture()

                            End If
                            imageShape.Name = "TPImage" & iThisPage
                        End If
                    Next

                    ' This runs after all lanes exist. It scans shapes in slide order and gives
                    ' every TPScore box an Appear effect: the first on a new click and the rest
                    ' with it, so all scores appear together on the click after the race.
                    iShapeTotal = _slide.Shapes.Count
                    For iThisPage = 1 To iShapeTotal
                        If _slide.Shapes(iThisPage).Name.StartsWith("TPScore") = True Then
                            If bFirstEffect = False Then
                                bFirstEffect = True
                                _slide.TimeLine.MainSequence.AddEffect(_slide.Shapes.Item(iThisPage), Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                            Else
                                _slide.TimeLine.MainSequence.AddEffect(_slide.Shapes.Item(iThisPage), Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)

                            End If
                        End If
                    Next
                ' In the vertical layout, teams are columns side by side and images rise from the
                ' bottom of the slide.
                Case Animation.VERTICAL
                    ' Here iImageWidth is the gap between columns, not an image size. Counts
                    ' outside 1 to 5 leave it at 0.
                    Select Case iTeamDisplayCount
                        Case 1
                            iImageWidth = 250
                        Case 2
                            iImageWidth = 100
                        Case 3
                            iImageWidth = 30
                        Case 4
                            iImageWidth = 20
                        Case 5
                            iImageWidth = 10
                    End Select
                    iImageHeightMargin = 10
                    ' Calculate shape width and height
                    Dim maxShapeWidth As Double = (Common.PPApp.ActivePresentation.PageSetup.SlideWidth - (iTeamDisplayCount + 1) * iImageWidth) / iTeamDisplayCount
                    maxShapeHeight = maxShapeWidth
                    ' Images start high enough to leave room for the score row and the name row (2
                    ' × 30) plus a 10 gap. For example, height 540 and image 200 put the image top
                    ' at 540 - 60 - 10 - 200 = 270.
                    Dim totalHeight As Double = Common.PPApp.ActivePresentation.PageSetup.SlideHeight - 2.0 * iTextHeight - iImageHeightMargin - maxShapeHeight
                    oShapeTitle = Common.GetShape(_slide, "TPLeaderBoardTitle")
                    If oShapeTitle IsNot Nothing Then
                        ' The travel distance runs from the image's starting top up to the bottom
                        ' of the title, or up to the top of the slide when there is no title.
                        pathTo = totalHeight - (oShapeTitle.Top + oShapeTitle.Height)
                    Else
                        pathTo = totalHeight
                    End If

                    For iThisPage = 1 To iTeamDisplayCount
                        If iThisPage = 1 Then
                            ' Column i starts at i*gap + (i-1)*width. In each column the score box
                            ' is in the bottom row, the name box sits 10 above it, and the image
                            ' sits above the name.
                            thisShape = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, iImageWidth, Common.PPApp.ActivePresentation.PageSetup.SlideHeight - iTextHeight, maxShapeWidth, iTextHeight)
                            nameShape = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, iImageWidth, Common.PPApp.ActivePresentation.PageSetup.SlideHeight - (2.0 * iTextHeight + iImageHeightMargin), maxShapeWidth, iTextHeight)
                            imageShape = _slide.Shapes.AddPicture(sAnimatedImageFile, Core.MsoTriState.msoTrue, Core.MsoTriState.msoTrue, iImageWidth, totalHeight, maxShapeWidth, maxShapeHeight)
                        Else
                            thisShape = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, iThisPage * iImageWidth + (iThisPage - 1) * maxShapeWidth, Common.PPApp.ActivePresentation.PageSetup.SlideHeight - iTextHeight, maxShapeWidth, iTextHeight)
                            nameShape = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, iThisPage * iImageWidth + (iThisPage - 1) * maxShapeWidth, Common.PPApp.ActivePresentation.PageSetup.SlideHeight - (2.0 * iTextHeight + iImageHeightMargin), maxShapeWidth, iTextHeight)
                            imageShape = _slide.Shapes.AddPicture(sAnimatedImageFile, Core.MsoTriState.msoTrue, Core.MsoTriState.msoTrue, iThisPage * iImageWidth + (iThisPage - 1) * maxShapeWidth, totalHeight, maxShapeWidth, maxShapeHeight)
                        End If

                        If thisShape IsNot Nothing Then
                            thisShape.TextFrame.TextRange.ParagraphFormat.Alignment = Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                            thisShape.TextFrame.TextRange.Font.Bold = Core.MsoTriState.msoTrue
                            thisShape.TextFrame.TextRange.Text = Math.Round(oResult.Result(iThisPage - 1).Count, 2)
                            'Set the name of the shape To "Score" and concatenate the current number, e.g. "Score1" 
                            thisShape.Name = "TPScore" & iThisPage
                        End If

                        If nameShape IsNot Nothing Then
                            nameShape.TextFrame.TextRange.ParagraphFormat.Alignment = Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                            nameShape.TextFrame.TextRange.Font.Bold = Core.MsoTriState.msoTrue
                            nameShape.TextFrame.TextRange.Text = oResult.Results(iThisPage - 1).Name
                            nameShape.Name = "TPTeam" & iThisPage
                        End If

                        If imageShape IsNot Nothing Then
                            imageShape.Name = "TPImage" & iThisPage
                            imageEffect = Nothing
                            ' The trigger pattern is the same as in the horizontal layout: lane 1
                            ' moves on a click, the other lanes move with it, and teams scoring 0
                            ' or less get no effect.
                            If iThisPage = 1 Then
                                If oResult.Results(iThisPage - 1).Count > 0 Then
                                    imageEffect = _slide.TimeLine.MainSequence.AddEffect(imageShape, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                                End If
                            Else
                                If oResult.Results(iThisPage - 1).Count > 0 Then
                                    imageEffect = _slide.TimeLine.MainSequence.AddEffect(imageShape, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                                End If
                            End If

                            If imageEffect IsNot Nothing Then
                                Select Case eAnimationSpeed
                                    Case AnimationSpeed.SLOWEST
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 5
                                    Case AnimationSpeed.SLOW
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 3
                                    Case AnimationSpeed.MEDIUM
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 2
                                    Case AnimationSpeed.FAST
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 1
                                    Case AnimationSpeed.FASTEST
                                        imageEffect.Behaviors.Item(1).Timing.Duration = 0.5
                                End Select

                                ' Here the distance is a fraction of the slide height, because
                                ' vertical paths are measured against the slide height.
                                position = pathTo / Common.PPApp.ActivePresentation.PageSetup.SlideHeight
                                nameScore = (oResult.Results(iThisPage - 1).Count) / iHighestScore
                                Common.SetCulture(New System.Globalization.CultureInfo("en-US"))
                                ' A negative vertical offset moves the image upward.
                                imageEffect.Behaviors.Item(1).MotionEffect.Path = "M 0 0 L 0" & (-1 * (nameScore * position))
                                Common.RestoreCulture()

                                imageShape.Name = "TPImage" & iThisPage
                            End If
                        End If
                    Next

                    ' Score boxes appear on the next click, in the same way as in the horizontal
                    ' layout.
                    iShapeTotal = _slide.Shapes.Count
                    For iThisPage = 1 To iShapeTotal
                        If _slide.Shapes(iThisPage).Name.StartsWith("TPScore") = True Then
                            If bFirstEffect = False Then
                                bFirstEffect = True
                                _slide.TimeLine.MainSequence.AddEffect(_slide.Shapes.Item(iThisPage), Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                            Else
                                _slide.TimeLine.MainSequence.AddEffect(_slide.Shapes.Item(iThisPage), Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                            End If
                        End If
                    Next
            End Select
        End If
    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' The first shape becomes the title. It is named TPLeaderBoardTitle so that ResetSlide and
        ' the clearing loop keep it. The tags written next match the ones Convert2008Slide writes.
        MyBase.PopulateSlide(slide)

        Dim textboxtitle As Interop.PowerPoint.Shape = slide.Shapes(1)
        textboxtitle.TextFrame.TextRange.Text = My.Resources.Localization.TeamRacingScores
        textboxtitle.Name = "TPLeaderBoardTitle"

        'delete content placeholder
        slide.Shapes(2).Delete()
        slide.Tags.Add("NumberToDisplay", g_oSettings.TeamDisplayCount)
        SetScoringCalculation(g_oSettings.ScoreCalculation_TeamScores)
        slide.Tags.Add("Animation", 2)
        slide.Tags.Add("AnimatedImage", g_oSettings.AnimatedImage)
        slide.Tags.Add("AnimationSpeed", 3)
    End Sub

End Class

''' <summary>
''' Everything on this slide is built once in PopulateSlide from the scores at that moment.
''' </summary>
Public Class TPTeamWinnerSlide
    Inherits TPLeaderBoardSlide

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Team Winner"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.TeamWinnerSlide
        End Get
    End Property


    ''' <summary>
    ''' Does nothing, so the winner shapes built in PopulateSlide stay unchanged during the show.
    ''' </summary>
    Public Overrides Sub HandleSlideShowNextSlide()

    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.PopulateSlide(slide)

        Dim textboxtitle As Interop.PowerPoint.Shape
        Dim currentTeam As Interop.PowerPoint.Shape
        Dim previousTeam As Interop.PowerPoint.Shape

        ' Shape 1 becomes the bold title, and shape 2 is deleted next. The title has to be picked
        ' up first, because the deletion would change the numbering if the order were reversed.
        textboxtitle = slide.Shapes(1)
        With textboxtitle
            .TextFrame.TextRange.Text = My.Resources.Localization.Winner_
            .TextFrame.TextRange.Font.Bold = Core.MsoTriState.msoTrue
            .Name = "TPLeaderBoardTitle"
        End With
        slide.Shapes(2).Delete()

        Dim imageFile As String
        ' The image is chosen the same way as on the racing board, with the same HotAirBalloon.png
        ' fallback. Here it comes from the global setting, not from a slide tag.
        If g_oSettings.AnimatedImage <> "" Then
            If IO.File.Exists(g_oSettings.AnimatedImage) Then
                imageFile = g_oSettings.AnimatedImage
            Else
                imageFile = Reflection.Assembly.GetExecutingAssembly().Location.Substring(0, Reflection.Assembly.GetExecutingAssembly().Location.LastIndexOf("\")) & "\Resources\HotAirBalloon.png"
            End If
        Else
            imageFile = Reflection.Assembly.GetExecutingAssembly().Location.Substring(0, Reflection.Assembly.GetExecutingAssembly().Location.LastIndexOf("\")) & "\Resources\HotAirBalloon.png"
        End If

        Dim lTop As Double
        Dim margin As Double
        Dim imageHeight As Double
        Dim imageWidth As Double

        margin = 20
        imageWidth = 220
        imageHeight = 220
        lTop = textboxtitle.Top + textboxtitle.Height + margin

        Dim imageShape As Interop.PowerPoint.Shape
        Dim lLeft As Double
        ' The 220 × 220 image is centred: for a slide width of 720 its left edge is 360 - 110 =
        ' 250. Its top sits 20 below the title.
        lLeft = (Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2) - (imageWidth / 2)
        imageShape = _slide.Shapes.AddPicture(imageFile, Core.MsoTriState.msoTrue, Core.MsoTriState.msoTrue, lLeft, lTop, imageWidth, imageHeight)

        ' The image appears on the first click.
        _slide.TimeLine.MainSequence.AddEffect(imageShape, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)

        Dim oResults As TTResults
        Dim winnerNumber As Integer

        Dim oMessage As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.RequestGraphScoreData)
        oMessage.Value("Count") = _dataPoints
        ' The score calculation is fixed at 1 here; the slide's ScoreCalculation tag is not used.
        oMessage.Value("ScoreCalculation") = 1
        oMessage.Value("DisplayPointsLessThanOne") = "True"

        oMessage = g_oPipeClient.GetData(oMessage, 2000)
        oResults = GetResults(oMessage.Value("Results"))

        If oResults IsNot Nothing Then
            oResults.SortByName()
            For index = 0 To oResults.Results.Count - 1
                ' Every team whose count equals the highest is a winner, taken in name order. For
                ' example, two teams tied at 80 produce the text boxes Team1 and Team2.
                If oResults.Results(index).Count = oResults.Highest.Count Then
                    winnerNumber += 1

                    ' All winner boxes share one position: full slide width, 20 below the image,
                    ' and as tall as the title. They are shown one at a time instead of stacked.
                    currentTeam = _slide.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, 0, imageShape.Top + imageShape.Height + margin, Common.PPApp.ActivePresentation.PageSetup.SlideWidth, textboxtitle.Height)
                    currentTeam.Name = "Team" & winnerNumber
                    currentTeam.TextFrame.TextRange.ParagraphFormat.Alignment = Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                    currentTeam.TextFrame.TextRange.Text = oResults.Results.Item(index).Name & ": " & Math.Round(oResults.Results.Item(index).Count, 2)
                    currentTeam.TextFrame.TextRange.Font.Name = textboxtitle.TextFrame.TextRange.Font.Name
                    currentTeam.TextFrame.TextRange.Font.Size = textboxtitle.TextFrame.TextRange.Font.Size
                    currentTeam.TextFrame.TextRange.Font.Bold = Core.MsoTriState.msoTrue

                    ' The first winner appears together with the image. Each later winner needs a
                    ' click: the previous box fades out, then the new one appears right after.
                    If winnerNumber = 1 Then
                        _slide.TimeLine.MainSequence.AddEffect(currentTeam, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                    Else
                        ' The & operator binds looser than -, so this finds "Team" followed by
                        ' winnerNumber - 1, for example "Team2" when winnerNumber is 3.
                        previousTeam = Common.GetShape(_slide, "Team" & winnerNumber - 1)
                        If previousTeam IsNot Nothing Then
                            ' Setting Exit on the returned effect makes this fade an exit, so the
                            ' previous winner disappears.
                            _slide.TimeLine.MainSequence.AddEffect(previousTeam, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectFade, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick).Exit = Core.MsoTriState.msoTrue
                            _slide.TimeLine.MainSequence.AddEffect(currentTeam, Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious)
                        End If

                    End If

                End If
            Next
        End If
    End Sub


End Class
