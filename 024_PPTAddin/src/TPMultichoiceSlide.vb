' Lets a PowerPoint add-in treat a slide as a multiple-choice polling question. The same class
' also handles priority-ranking, group-assignment and team-assignment slides. Convert2008Slide
' reads an older slide's tags and shapes into a new MultiChoiceQuestion, and PopulateSlide does
' the reverse, writing the answers and bullet style back into the "TPAnswers" shape.
' ConvertToPictureSlide turns chosen shapes into grouped picture choices named "TPPictureChoice1",
' "TPPictureChoice2" and so on. UpdatePictureSlide later renumbers those groups and pads or trims
' the answer paragraphs to match. Shapes are found again by name, so the names set here tie the
' methods together.
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Lorvonia.TTSessionLibrary

Public Class TPMultichoiceSlide
    Inherits TPPollingSlide
    
    ''' <summary>
    ''' Adds no checks of its own and defers fully to the base validation.
    ''' </summary>
    Public Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
    End Sub

    ''' <summary>
    ''' Returns True, reporting that this slide type can show statistics.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsStats() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns True, reporting that this slide type can mark a correct answer.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsCorrectAnswerIndicator() As Boolean
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Rebuilds the question from an older slide's tags and shapes, then writes a new "Type" tag
    ''' and the polling tags before the base conversion and SaveSlide run. Tags are compared as
    ''' text, so "True" must match exactly.
    ''' </summary>
    Public Overrides Sub Convert2008Slide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim answerShape As Shape
        Dim questionShape As Shape
        Dim paragraphsCount As Integer
        Dim paragraphsAddNumber As Integer
        Dim bulletNumber As Integer

        ' A fresh session is made only so that AddQuestion can create a question object, which is
        ' then kept in _question.
        Dim session As New TTSession(TTSessionType.DraleZa)
        ' Set Question Type
        _slide = slide
        
        ' The question type depends only on "NumResponses". A missing tag or a value of 1 gives
        ' SingleResponse. Any other count gives PriorityRanking if that tag is "True", and
        ' MultiResponse otherwise.
        If slide.Tags("NumResponses") <> "" Then

            If CInt(slide.Tags("NumResponses")) = 1 Then
                _question = session.AddQuestion(TTQuestionType.SingleResponse)
            ElseIf slide.Tags("PriorityRanking") = "True" Then
                _question = session.AddQuestion(TTQuestionType.PriorityRanking)
            Else
                _question = session.AddQuestion(TTQuestionType.MultiResponse)
            End If
        Else
            _question = session.AddQuestion(TTQuestionType.SingleResponse)
        End If
        ' This is the same object as _question, typed as MultiChoiceQuestion, so each change made
        ' through it also changes _question.
        Dim question As MultiChoiceQuestion = _question

        questionShape = GetShape(slide, "TPQuestion")
        If Not questionShape Is Nothing Then
            If questionShape.HasTextFrame Then
                Try
                    Dim result As String = questionShape.TextFrame.TextRange.Text
                    ' Tabs and vertical tabs are removed from the question text before it is
                    ' stored.
                    result = Replace(result, vbTab, "")
                    result = Replace(result, vbVerticalTab, "")
                    question.Text = result 
                Catch ex As Exception
                     MsgBox(ex.ToString())
                End Try
            End If
        End If

        answerShape = GetShape(slide, "TPAnswers")
        If Not answerShape Is Nothing Then
            ' Add answers into question

            If answerShape.HasTextFrame Then
                ' Paragraphs(-1, -1) covers the whole text, so its Count is the number of
                ' paragraphs. Each paragraph index then gives one answer, in order.
                paragraphsCount = answerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count
                For paragraphsAddNumber = 1 To paragraphsCount
                    question.AddAnswer(answerShape.TextFrame.TextRange.Paragraphs(paragraphsAddNumber, -1).Text)
                Next
            End If

            ' Both the period and right-parenthesis variants of a lettered tag map to the same
            ' question style, and the shape is reset to the period form. Any unknown or missing
            ' tag falls back to Arabic numbering.
            Select Case answerShape.Tags("BulletType")
                Case "ppBulletAlphaLCPeriod", "ppBulletAlphaLCParenRight"
                    question.BulletStyle = TTBulletStyle.ALPHA_LOWER
                    answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletAlphaLCPeriod
                Case "ppBulletAlphaUCPeriod", "ppBulletAlphaUCParenRight"
                    question.BulletStyle = TTBulletStyle.ALPHA_UPPER
                    answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletAlphaUCPeriod
                Case "ppBulletRomanLCPeriod"
                    question.BulletStyle = TTBulletStyle.ROMAN_LOWER
                    answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletRomanLCPeriod
                Case "ppBulletRomanUCPeriod"
                    question.BulletStyle = TTBulletStyle.ROMAN_UPPER
                    answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletRomanUCPeriod
                Case Else
                    question.BulletStyle = TTBulletStyle.NUMERIC
                    answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletArabicPeriod
            End Select
        End If

        ' The "Demographic" tag takes precedence over "PriorityRanking" when the "Type" tag is
        ' chosen. Only plain multichoice slides, the final Else branch, read correct/incorrect
        ' values and point scores.
        If slide.Tags("Demographic") = "True" Then
            If slide.Tags("TeamAssign") = "True" Then
                slide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.TeamAssignmentSlide)))
                question.Team = True
            Else
                slide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.GroupAssignmentSlide)))
                question.GroupAssignment = True
            End If

        ElseIf slide.Tags("PriorityRanking") = "True" Then
            slide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.PriorityRankingSlide)))
        Else
            slide.Tags.Add("Type", CStr(CLng(ITPSlide.TPSlideType.MultiChoiceSlide)))


            If slide.Tags("Values") <> "" Then
                Dim values() As String
                ' "Values" holds one entry per answer, separated by "|smicln|". Entries past the
                ' answer count are ignored. Entries other than CORRECT or INCORRECT, compared
                ' case-insensitively, leave that answer's value type unchanged.
                values = Split(slide.Tags("Values"), "|smicln|")
                For count As Integer = 0 To values.Length - 1
                    If count < question.AnswerCount Then
                        If values(count).ToUpper = "CORRECT" Then
                            question.Answers(count).ValueType = TTValueType.Correct
                        ElseIf values(count).ToUpper = "INCORRECT" Then
                            question.Answers(count).ValueType = TTValueType.Incorrect
                        End If

                    End If
                Next
            End If


            If slide.Tags("CorrectPointValue") <> "" Then
                ' Val reads the leading number of the tag text, so "5 pts" gives 5 and non-numeric
                ' text gives 0.
                question.ScoringInfo.Correct = Val(slide.Tags("CorrectPointValue"))
            End If
            If slide.Tags("IncorrectPointValue") <> "" Then
                question.ScoringInfo.Incorrect = Val(slide.Tags("IncorrectPointValue"))
            End If

        End If

        If slide.Tags("NumResponses") <> "" Then
            ' Adding the tag string to 0 forces a numeric conversion through late binding. A
            ' missing tag leaves the limit at 1.
            question.ResponseLimit = 0 + slide.Tags("NumResponses")
        Else
            question.ResponseLimit = 1
        End If


        ' Zero-based numbering sets each bullet character to 47 plus the paragraph number.
        ' Paragraph 1 gets 48, the character code of "0", so bullets read 0, 1, 2 and so on.
        If slide.Tags("Zerobased") = "True" Then
            question.BulletStyle = TTBulletStyle.NUMERIC_ZERO
            If Not answerShape Is Nothing Then
                answerShape.Tags.Add("Zerobased", "True")
                For paragraphsAddNumber = 1 To answerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count
                    answerShape.TextFrame.TextRange.Paragraphs(paragraphsAddNumber, -1).ParagraphFormat.Bullet.Character = 47 + paragraphsAddNumber
                Next
            End If
        End If

        If slide.Tags("Anonymous") = "True" Then
            question.Anonymous = True
        End If

        If slide.Tags("SpeedScoring") <> "" Then
            question.ScoringInfo.SpeedScoring = CBool(slide.Tags("SpeedScoring"))
        End If

        If slide.Tags("ReviewOnly") = "True" Then
            question.ShowResults = False
        Else
            question.ShowResults = True
        End If

        ' Shapes whose names start with "Picture Choice" are renamed "TPPictureChoice1",
        ' "TPPictureChoice2" and so on, in slide shape order. This is the naming that
        ' UpdatePictureSlide looks for.
        If slide.Tags("PictureSlide") = "True" Then
            slide.Tags.Add("IsPictureSlide", "True")
            For pictureChoiceNumber As Integer = 1 To slide.Shapes.Count
                If slide.Shapes.Item(pictureChoiceNumber).Name.StartsWith("Picture Choice") Then
                    bulletNumber += 1
                    slide.Shapes.Item(pictureChoiceNumber).Name = "TPPictureChoice" & bulletNumber
                End If
            Next
        End If

        ' Every converted slide gets these three polling tags, whatever its question type.
        slide.Tags.Add("AutoOpenPoll", "True")
        slide.Tags.Add("AutoFormatChart", "True")
        slide.Tags.Add("LiveCharting", "False")

        ' The base conversion runs only after the tags above are written, and SaveSlide comes last
        ' so that it stores the finished question.
        MyBase.Convert2008Slide(slide)

        SaveSlide()
    End Sub


    ''' <summary>
    ''' Writes the current question into the slide after the base class has populated it. The shape
    ''' at index 2 is taken to be the answer box.
    ''' </summary>
    Public Overrides Sub PopulateSlide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim shp As Shape

        Dim question As MultiChoiceQuestion
        Dim answerText As String = Nothing


        MyBase.PopulateSlide(slide)

        question = _question

        ' get answer shape
        shp = slide.Shapes.Item(2)
        ' Naming the shape "TPAnswers" is what lets later GetShape calls, in Convert2008Slide and
        ' ConvertToPictureSlide, find the answer box.
        shp.Name = "TPAnswers"
        PPSetShapeTitle(shp, My.Resources.AccessibilityText.AnswerText)

        ' Answers are joined with CrLf so that each answer becomes its own paragraph. For answers
        ' "Red" and "Blue" the text is "Red", CrLf, "Blue".
        For Each answer As TTAnswer In question.Answers
            If answerText Is Nothing Then
                answerText = answer.Text
            Else
                answerText = answerText & vbCrLf & answer.Text
            End If
        Next
        shp.TextFrame.TextRange.Text = answerText

        shp.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNumbered
        ' The "Zerobased" tag is reset to "False" here and set to "True" again only in the
        ' NUMERIC_ZERO case.
        shp.Tags.Add("Zerobased", "False")
        Select Case question.BulletStyle
            Case TTBulletStyle.ALPHA_LOWER
                shp.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletAlphaLCPeriod
            Case TTBulletStyle.ALPHA_UPPER
                shp.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletAlphaUCPeriod
            Case TTBulletStyle.ROMAN_LOWER
                shp.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletRomanLCPeriod
            Case TTBulletStyle.ROMAN_UPPER
                shp.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletRomanUCPeriod
            ' The zero-based case sets no numbered style. It sets each paragraph's bullet
            ' character to 47 + n, the same scheme used in Convert2008Slide.
            Case TTBulletStyle.NUMERIC_ZERO
                shp.Tags.Add("Zerobased", "True")
                For paragraphsAddNumber As Integer = 1 To shp.TextFrame.TextRange.Paragraphs(-1, -1).Count
                    shp.TextFrame.TextRange.Paragraphs(paragraphsAddNumber, -1).ParagraphFormat.Bullet.Character = 47 + paragraphsAddNumber
                Next
            Case Else 'TTBulletStyle.NUMERIC
                shp.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PpNumberedBulletStyle.ppBulletArabicPeriod
        End Select


    End Sub


    ''' <summary>
    ''' The checks run in a fixed order: priority ranking, then group assignment, then team. A
    ''' question flagged for more than one reports the first that matches.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            If _question.TPQuestionType = TTQuestionType.PriorityRanking Then
                Return "Priority Ranking"
            ElseIf _question.GroupAssignment Then
                Return "Demographic"
            ElseIf _question.Team Then
                Return "Team Assignement"
            Else
                Return "Multichoice"
            End If
        End Get
    End Property


    ''' <summary>
    ''' Uses the same order of checks as Name, so the displayed type and the name always agree.
    ''' </summary>
    Public Overrides ReadOnly Property DisplaySlideType() As ITPSlide.TPSlideType
        Get
            Dim st As ITPSlide.TPSlideType

            If _question.TPQuestionType = TTQuestionType.PriorityRanking Then
                st = ITPSlide.TPSlideType.PriorityRankingSlide
            ElseIf _question.GroupAssignment Then
                st = ITPSlide.TPSlideType.GroupAssignmentSlide
            ElseIf _question.Team Then
                st = ITPSlide.TPSlideType.TeamAssignmentSlide
            Else
                st = ITPSlide.TPSlideType.MultiChoiceSlide
            End If

            Return st

        End Get
    End Property

    ''' <summary>
    ''' Always MultiChoiceSlide, unlike DisplaySlideType, which varies with the question flags.
    ''' </summary>
    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.MultiChoiceSlide
        End Get

    End Property

    ''' <summary>
    ''' The setting name is lowercased, so "TPDefaultBulletStyle" matches in any case. Every other
    ''' setting goes to the base class.
    ''' </summary>
    Public Overrides Sub ApplySetting(ByVal setting As String, ByVal value As String)
        Dim question As MultiChoiceQuestion
        Dim lSetting As String = LCase(setting)


        If lSetting = "tpdefaultbulletstyle" Then
            question = _question
            ' The string value is assigned to the enum-typed BulletStyle through implicit
            ' conversion, and the converted value is then passed to SetBulletStyle.
            question.BulletStyle = value

            SetBulletStyle(question.BulletStyle)

        Else
            MyBase.ApplySetting(setting, value)
        End If
    End Sub

    ''' <summary>
    ''' Groups each chosen shape with a label and an arrow to form a picture choice. It then makes
    ''' the answer count equal the number of choices. Nothing happens if the slide has no
    ''' "TPAnswers" shape.
    ''' </summary>
    Public Sub ConvertToPictureSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim oAnswerShape As Shape
        Dim strBullets() As String = Nothing
        oAnswerShape = GetShape(oSlide, "TPAnswers")  'Get the answers shape

        If Not oAnswerShape Is Nothing Then
            '   Validate the bullet style for the Picture Slide
            strBullets = GetBullets(CType(_question, MultiChoiceQuestion).BulletStyle)

            ' A user selection is first filtered down to eligible shapes. If that leaves no shape
            ' selection, or fewer than two shapes, every eligible shape on the slide is selected
            ' instead.
            If PPApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
                '   If shapes are selected then validate that these shapes can be
                '   selected.
                ValidatePictureShapes(oSlide, PPApp.ActiveWindow.Selection)
                If PPApp.ActiveWindow.Selection.Type <> PpSelectionType.ppSelectionShapes OrElse PPApp.ActiveWindow.Selection.ShapeRange.Count < 2 Then
                    SelectPictureShapes(oSlide)
                End If
            Else
                '   Select all shapes that can be selected and are questions
                SelectPictureShapes(oSlide)
            End If

            ' Add numbers to selected shapes
            Dim bulletNumber As Integer = 0
            Dim shp As Shape

            Dim tb As Shape

            Dim arr As Shape


            ' The loop walks the current selection, so the shapes chosen above decide both the
            ' number and the order of the choices.
            If PPApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes AndAlso PPApp.ActiveWindow.Selection.ShapeRange.Count > 0 Then
                For Each shp In PPApp.ActiveWindow.Selection.ShapeRange
                    bulletNumber += 1

                    ' The picture, label and arrow get matching numbered names so that
                    ' Shapes.Range can fetch all three by name for grouping.
                    shp.Name = "PSPic" & bulletNumber

                    ' Add bullet next to shape
                    tb = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 50, 30)

                    tb.Name = "PSText" & bulletNumber
                    tb.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
                    tb.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
                    tb.TextFrame.TextRange.Text = strBullets(bulletNumber - 1)
                    tb.TextFrame.TextRange.Font.Size = 18
                    tb.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignLeft
                    tb.Top = shp.Top - tb.Height
                    tb.Left = shp.Left

                    ' add arrow
                    arr = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeCurvedRightArrow, -100, 100, 15, 40)
                    arr.Name = "PSArrow" & bulletNumber

                    ' The arrow is placed 20 points below the label's top and 15 points to its
                    ' left, which links the label to its picture.
                    arr.Top = tb.Top + 20
                    arr.Left = tb.Left - 15

                    Dim oGrp As Shape = oSlide.Shapes.Range(New String() {"PSPic" & bulletNumber, "PSText" & bulletNumber, "PSArrow" & bulletNumber}).Group
                    oGrp.Name = "TPPictureChoice" & bulletNumber
                    ' Each group is brought to the front so that later choices are not hidden
                    ' behind other slide content.
                    oGrp.ZOrder(MsoZOrderCmd.msoBringToFront)
                Next
            End If


            ' The answer box is hidden and the slide is tagged only when at least one choice was
            ' made.
            If bulletNumber > 0 Then
                oAnswerShape.Visible = MsoTriState.msoFalse
                oSlide.Tags.Add("IsPictureSlide", "True")

                Dim answerCount As Integer

                If Not _question Is Nothing Then
                    Dim question As MultiChoiceQuestion = _question
                    ' Answers are padded with placeholder text or removed from the end until the
                    ' count equals the number of choices. For 5 answers and 3 pictures, the last
                    ' answer is removed twice.
                    If question.AnswerCount < bulletNumber Then
                        For answerCount = 1 To bulletNumber - question.AnswerCount
                            question.AddAnswer(My.Resources.Localization.EnterAnswerText)
                        Next
                    ElseIf question.AnswerCount > bulletNumber Then
                        For removeBulletNumber As Integer = 1 To question.AnswerCount - bulletNumber
                            ' The index is re-read on each pass, so the answer removed is always
                            ' the current last one.
                            question.RemoveAnswer(question.AnswerCount - 1)
                        Next
                    End If
                End If
                ' The chart, the stored slide and the settings pane are refreshed only after the
                ' answer count has been changed.
                PopulateChart()
                SaveSlide()
                questionSettingsPane.ShowTPSlide(g_oCurrentEditTPSlide)
                ' If the answer box holds only the placeholder paragraph, that paragraph is
                ' deleted so no placeholder text is left on the slide.
                With oAnswerShape.TextFrame.TextRange
                    If .Paragraphs(-1, -1).Count = 1 Then
                        If .Paragraphs(1, -1).Text = My.Resources.Localization.EnterAnswerText Then
                            .Paragraphs(1, -1).Delete()
                        End If
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps from the user's selection only the shapes that may become picture choices, then
    ''' reselects just those. Placeholders named "TPAnswers" or "TPResults" and shapes tagged
    ''' "IsCAI" are left out. Chart-related names are left out as well, though this list has two
    ''' names fewer than SelectPictureShapes.
    ''' </summary>
    Private Sub ValidatePictureShapes(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByRef oSelection As Microsoft.Office.Interop.PowerPoint.Selection)
        Dim i As Integer
        Dim j As Integer
        Dim count As Integer
        Dim arrShapeIds() As Integer = Nothing
        Dim arrShapeIndexes() As Integer = Nothing
        Dim bAddToList As Boolean = False

        '   collect the index of all shapes that should be selected

        For count = 1 To oSelection.ShapeRange.Count
            bAddToList = False
            ' Only four kinds of shape are considered: object or bitmap placeholders, OLE objects
            ' whose ProgID contains "Equation", and freeform, picture, auto or text-effect shapes.
            ' Any other type is skipped.
            Select Case oSelection.ShapeRange.Item(count).Type
                Case MsoShapeType.msoPlaceholder
                    '.     can select TextBox(ppPlaceholderObject) or ContentPlaceholder(ppPlaceholderBitmap) that stores pictures
                    Select Case oSelection.ShapeRange.Item(count).PlaceholderFormat.Type
                        Case PpPlaceholderType.ppPlaceholderObject, PpPlaceholderType.ppPlaceholderBitmap
                            If oSelection.ShapeRange.Item(count).Name <> "TPAnswers" And oSelection.ShapeRange.Item(count).Name <> "TPResults" Then
                                '   only if this object contains a picture (links with function CopyPic()), can this element be moved
                                bAddToList = True
                            End If
                    End Select

                Case MsoShapeType.msoEmbeddedOLEObject
                    'Office2010 - if equation then can be workarount though hacking the ptx file
                    If InStr(oSelection.ShapeRange.Item(count).OLEFormat.ProgID, "Equation") Then
                        bAddToList = True

                    End If

                Case MsoShapeType.msoFreeform, MsoShapeType.msoPicture, MsoShapeType.msoAutoShape, MsoShapeType.msoTextEffect
                    Dim oShape As Shape
                    oShape = oSelection.ShapeRange.Item(count)
                    '   can select groups, autoshape, textbox, text, picture
                    Select Case True
                        Case oShape.Tags("IsCAI") = "True"
                            'donothing CAI ust be selected first as one object

                            '   Charting objects CANNOT be selected
                        Case oShape.Name = "TPResponseCounter" Or oShape.Name = "TPChart" Or oShape.Name = "TPStat" Or oShape.Name = "TPPrompt" Or _
                             oShape.Name = "TPGrid" Or oShape.Name = "TPCountdownTrigger" Or _
                             oShape.Name = "TPStartPoll"
                            'donothing

                            '   Nothing else should be moved up or down on the slides
                        Case Else
                            bAddToList = True
                    End Select
                    oShape = Nothing

            End Select
            If bAddToList Then
                ReDim Preserve arrShapeIds(j)
                ' IDs are stored rather than positions because a ShapeRange item number is a
                ' position within the selection, not within the slide.
                arrShapeIds(j) = oSelection.ShapeRange.Item(count).Id
                j = j + 1
            End If
        Next count

        ' The selection is cleared before the kept shapes are reselected. If no shape qualifies,
        ' the selection is left empty.
        oSelection.Unselect()
        If j > 0 Then
            If arrShapeIds IsNot Nothing Then
                ' Each stored ID is turned back into its slide index by a linear scan, because
                ' Shapes.Range here is given indexes.
                For count = 0 To arrShapeIds.Count - 1
                    '   convert the Id into the index
                    ReDim Preserve arrShapeIndexes(count)
                    For i = 1 To oSlide.Shapes.Count
                        If oSlide.Shapes.Item(i).Id = arrShapeIds(count) Then
                            arrShapeIndexes(count) = i
                            Exit For
                        End If
                    Next i
                Next count

                '   now select the shapes
                Try
                    oSlide.Shapes.Range(arrShapeIndexes).Select()
                Catch oError As Exception
                    MsgBox(oError.ToString)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects every shape on the slide that may become a picture choice, using the same type rules
    ''' as ValidatePictureShapes. Here slide indexes are collected directly. If no shape qualifies,
    ''' the selection is left as it was.
    ''' </summary>
    Private Sub SelectPictureShapes(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim i As Integer
        Dim j As Integer
        Dim arrShapeIndexes() As Integer = Nothing
        Dim bAddToList As Boolean = False

        '   collect the index of all shapes that should be selected

        For i = 1 To oSlide.Shapes.Count
            bAddToList = False
            Select Case oSlide.Shapes.Item(i).Type
                Case MsoShapeType.msoPlaceholder
                    '.     can select TextBox(ppPlaceholderObject) or ContentPlaceholder(ppPlaceholderBitmap) that stores pictures
                    Select Case oSlide.Shapes.Item(i).PlaceholderFormat.Type
                        Case PpPlaceholderType.ppPlaceholderObject, PpPlaceholderType.ppPlaceholderBitmap
                            If oSlide.Shapes.Item(i).Name <> "TPAnswers" And oSlide.Shapes.Item(i).Name <> "TPResults" Then
                                '   only if this object contains a picture (links with function CopyPic()), can this element be moved
                                bAddToList = True
                            End If
                    End Select

                Case MsoShapeType.msoEmbeddedOLEObject
                    'Office2010 - Algebra designer equation ( image can be used as we back out if don't click on Image
                    If InStr(oSlide.Shapes.Item(i).OLEFormat.ProgID, "Equation") Then
                        bAddToList = True

                    End If

                Case MsoShapeType.msoFreeform, MsoShapeType.msoPicture, MsoShapeType.msoAutoShape, MsoShapeType.msoTextEffect
                    Dim oShape As Shape
                    oShape = oSlide.Shapes.Item(i)
                    '   can select groups, autoshape, textbox, text, picture
                    Select Case True
                        ' Shapes tagged "IsCAI" are never picked here.
                        Case oShape.Tags("IsCAI") = "True"
                            'donothing CAI ust be selected first as one object

                            '   Charting objects CANNOT be selected
                        Case oShape.Name = "TPResponseCounter" Or oShape.Name = "TPChart" Or oShape.Name = "TPStat" Or oShape.Name = "TPPrompt" Or _
                             oShape.Name = "TPGrid" Or oShape.Name = "TPCountdownTrigger" Or _
                             oShape.Name = "TPStartPoll" Or oShape.Name = "TPPolling" Or oShape.Name = "TPEditChart"
                            'donothing

                            '   Nothing else should be moved up or down on the slides
                        Case Else
                            bAddToList = True
                    End Select
                    oShape = Nothing

            End Select

            If bAddToList Then
                ReDim Preserve arrShapeIndexes(j)
                arrShapeIndexes(j) = i
                j = j + 1
            End If
        Next i

        If j > 0 Then
            oSlide.Shapes.Range(arrShapeIndexes).Select()
        End If

    End Sub

    ''' <summary>
    ''' Renumbers picture-choice groups in slide shape order and adds or removes answer paragraphs
    ''' until their count equals the number of choices.
    ''' </summary>
    Public Sub UpdatePictureSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim i As Integer
        Dim oAnswerShape As Shape
        Dim totalChoice As Integer

        oAnswerShape = GetShape(oSlide, "TPAnswers")

        For i = 1 To oSlide.Shapes.Count
            ' Both the current "TPPictureChoice" names and older "Picture Choice " names are
            ' matched and renamed into one unbroken sequence starting at 1.
            If oSlide.Shapes(i).Name.Contains("TPPictureChoice") OrElse oSlide.Shapes(i).Name.Contains("Picture Choice ") Then
                totalChoice += 1
                oSlide.Shapes(i).Name = "TPPictureChoice" & CStr(totalChoice)
            End If
        Next

        If oAnswerShape IsNot Nothing Then
            If oAnswerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count > totalChoice Then
                ' A VB For loop fixes its bounds once at the start, so deleting the last paragraph
                ' does not change the number of passes. With 5 paragraphs and 3 choices it runs
                ' twice.
                For i = 1 To oAnswerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count - totalChoice
                    oAnswerShape.TextFrame.TextRange.Paragraphs(oAnswerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count, -1).Delete()
                Next i
            ElseIf oAnswerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count < totalChoice Then
                For i = 1 To totalChoice - oAnswerShape.TextFrame.TextRange.Paragraphs(-1, -1).Count
                    ' Empty text gets no leading CrLf, so no blank first paragraph is created
                    ' before the placeholder answer.
                    If oAnswerShape.TextFrame.TextRange.Text = "" Then
                        oAnswerShape.TextFrame.TextRange.InsertAfter(My.Resources.Localization.EnterAnswerText)
                    Else
                        oAnswerShape.TextFrame.TextRange.InsertAfter(vbCrLf & My.Resources.Localization.EnterAnswerText)
                    End If
                Next
            End If
        End If
    End Sub
End Class
