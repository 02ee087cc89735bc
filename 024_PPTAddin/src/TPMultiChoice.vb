' Provides two polling slide types built on a multiple-choice question. The ranking data slide
' converts older slides: it reads the question and answers from named shapes and links the
' question to a ranking shared through TPRankingChartSlide's static ConversionData and
' ConversionItems dictionaries, so every slide with the same rank ID fills one TTRankingData. The
' true/false slide writes answers as a numbered list styled by the question's bullet style. When
' answers are updated it reads the shape's bullet style back into the question and the "Zerobased"
' tag.
Imports Microsoft.Office.Interop
Imports PPTAddin.PowerPointConvienceMethods

Public Class TPRankingDataSlide
    Inherits TPPollingSlide

    Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
    End Sub

    Public Overrides ReadOnly Property SupportsStats As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds a new single-response question in a fresh session and sets _question and _slide
    ''' before any tag is read. It stamps the slide's Type tag, copies the shape text, attaches the
    ''' question to its ranking, sets display tags, then runs the base conversion and saves.
    ''' </summary>
    Public Overrides Sub Convert2008Slide(ByRef oSlide As PowerPoint.Slide)

        Dim TTSession As New Lorvonia.TTSessionLibrary.TTSession(Lorvonia.TTSessionLibrary.TTSessionType.Unknown)
        _question = TTSession.AddQuestion(Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse)
        Dim MCQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = _question
        _slide = oSlide

        oSlide.Tags.Add("Type", CType(ITPSlide.TPSlideType.RankingDataSlide, String))


        'Get question from question shape
        Dim questionShape As PowerPoint.Shape = GetShape(oSlide, "TPQuestion")

        If Not questionShape Is Nothing Then
            If questionShape.HasTextFrame Then
                ' If reading the text fails, a message box shows the error and the question text
                ' stays unset while conversion goes on.
                Try
                    Dim Question As String = questionShape.TextFrame.TextRange.Text
                    ' Tab (9) and vertical-tab (11) characters are removed from the question text.
                    Question = Replace(Question, Chr(9), "")
                    Question = Replace(Question, Chr(11), "")
                    MCQuestion.Text = Question
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        End If

        'Get answers from answer shape
        Dim answerShape As PowerPoint.Shape = GetShape(oSlide, "TPAnswers")

        If Not answerShape Is Nothing Then
            If answerShape.HasTextFrame Then
                ' Each paragraph of the answer shape becomes one answer, in order. Paragraphs are
                ' indexed from 1.
                Dim nrAnswers As Integer = answerShape.TextFrame.TextRange.Paragraphs.Count
                For i As Integer = 1 To nrAnswers
                    MCQuestion.AddAnswer(answerShape.TextFrame.TextRange.Paragraphs(i).Text)
                Next
            End If
        End If

        ' Only the part before the first "|smicln|" is the rank ID, so "A|smicln|B" yields "A".
        Dim rankID As String = Split(oSlide.Tags("RANKID"), "|smicln|")(0)
        Dim rankData As Lorvonia.TTSessionLibrary.TTRankingData
        ' The first slide seen for a rank ID creates its ranking data and registers it, and later
        ' slides with that ID reuse it. The ID must parse as a GUID or the Guid constructor
        ' throws.
        If TPRankingChartSlide.ConversionData.ContainsKey(rankID) Then
            rankData = TPRankingChartSlide.ConversionData(rankID)
        Else
            rankData = New Lorvonia.TTSessionLibrary.TTRankingData(Nothing)
            rankData.ID = New System.Guid(rankID)
            TPRankingChartSlide.ConversionData.Add(rankID, rankData)
        End If

        Dim rankQuestion As Lorvonia.TTSessionLibrary.TTRankingQuestionInfo
        ' A non-empty RANKITEMTEXT tag means a single-item question. Otherwise the question pairs
        ' the ONEPAIREDTEXT and TWOPAIREDTEXT items.
        If oSlide.Tags("RANKITEMTEXT") <> "" Then
            Dim rankItem As Lorvonia.TTSessionLibrary.TTRankingItem
            ' Items are keyed by rank ID and text and are added to rankData.Items only when
            ' first created, so a repeated text adds no second item to the same ranking.
            Dim itemKey As String = rankID & "|" & oSlide.Tags("RANKITEMTEXT")
            If TPRankingChartSlide.ConversionItems.ContainsKey(itemKey) Then
                rankItem = TPRankingChartSlide.ConversionItems(itemKey)
            Else
                rankItem = New Lorvonia.TTSessionLibrary.TTRankingItem(oSlide.Tags("RANKITEMTEXT"))
                TPRankingChartSlide.ConversionItems.Add(itemKey, rankItem)
                rankData.Items.Add(rankItem)
            End If
            ' The AXISLETTER tag is read as an integer and lowered by one, so "1" becomes 0.
            rankQuestion = New Lorvonia.TTSessionLibrary.TTRankingQuestionInfo(PublicMethods.ShowGUID(MCQuestion.GUID), CInt(oSlide.Tags("AXISLETTER")) - 1, rankItem)
        Else
            Dim rankItem As Lorvonia.TTSessionLibrary.TTRankingItem
            ' Both paired texts are looked up with the same rank ID and text key as in the
            ' single-item branch, so slides that share a paired text share one item.
            Dim itemKey As String = rankID & "|" & oSlide.Tags("ONEPAIREDTEXT")
            If TPRankingChartSlide.ConversionItems.ContainsKey(itemKey) Then
                rankItem = TPRankingChartSlide.ConversionItems(itemKey)
            Else
                rankItem = New Lorvonia.TTSessionLibrary.TTRankingItem(oSlide.Tags("ONEPAIREDTEXT"))
                TPRankingChartSlide.ConversionItems.Add(itemKey, rankItem)
                rankData.Items.Add(rankItem)
            End If
            Dim rankItem2 As Lorvonia.TTSessionLibrary.TTRankingItem
            Dim itemKey2 As String = rankID & "|" & oSlide.Tags("TWOPAIREDTEXT")
            If TPRankingChartSlide.ConversionItems.ContainsKey(itemKey2) Then
                rankItem2 = TPRankingChartSlide.ConversionItems(itemKey2)
            Else
                rankItem2 = New Lorvonia.TTSessionLibrary.TTRankingItem(oSlide.Tags("TWOPAIREDTEXT"))
                TPRankingChartSlide.ConversionItems.Add(itemKey2, rankItem2)
                rankData.Items.Add(rankItem2)
            End If
            rankQuestion = New Lorvonia.TTSessionLibrary.TTRankingQuestionInfo(PublicMethods.ShowGUID(MCQuestion.GUID), CInt(oSlide.Tags("AXISLETTER")) - 1, rankItem, rankItem2)
        End If

        ' Scale is overwritten by each converted slide of the ranking, so the last one's answer
        ' count stands. Five answers give a scale of 5.
        rankData.Questions.Add(rankQuestion)
        rankData.Scale = MCQuestion.AnswerCount
        ' Only the exact string "True" turns on zero-based numbering.
        If oSlide.Tags("Zerobased") = "True" Then
            MCQuestion.BulletStyle = Lorvonia.TTSessionLibrary.TTBulletStyle.NUMERIC_ZERO
        End If
        ' Results are hidden only for "True". Any other value, including an absent tag, shows
        ' them.
        If oSlide.Tags("ReviewOnly") = "True" Then
            MCQuestion.ShowResults = False
        Else
            MCQuestion.ShowResults = True
        End If
        ' These tags are added after the question is built and before the base conversion and the
        ' save.
        oSlide.Tags.Add("AutoOpenPoll", "True")
        oSlide.Tags.Add("AutoFormatChart", "True")
        oSlide.Tags.Add("LiveCharting", "False")
        MyBase.Convert2008Slide(oSlide)
        SaveSlide()
    End Sub

    Public Overrides Sub PopulateSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)

        Dim MCQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = _question

        ' Naming shape 2 "TPAnswers" lets UpdateAnswers find it by name later.
        Dim answerShape As PowerPoint.Shape = oSlide.Shapes(2)
        answerShape.Name = "TPAnswers"
        PPSetShapeTitle(answerShape, My.Resources.AccessibilityText.AnswerText)
        Dim sAnswers As String = Nothing
        ' Answers are joined with CR/LF so each becomes its own paragraph, and "Low", "High"
        ' become two bullets, "1." and "2.". The separator is added only after the first answer.
        For Each answer As Lorvonia.TTSessionLibrary.TTAnswer In MCQuestion.Answers
            If sAnswers Is Nothing Then
                sAnswers = answer.Text
            Else
                sAnswers = sAnswers & vbCrLf & answer.Text
            End If
        Next
        answerShape.TextFrame.TextRange.Text = sAnswers
        ' Ranking answers always use Arabic numbering whatever the question's BulletStyle is.
        answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
        answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Ranking Data"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.RankingDataSlide
        End Get
    End Property

    Friend Overrides Sub UpdateQuestion()
        ' Looks up the shape directly by name, so a slide without a "TPQuestion" shape makes this
        ' call throw.
        _slide.Shapes("TPQuestion").TextFrame.TextRange.Text = _question.Text
    End Sub

    Protected Overrides Sub UpdateAnswers()
        Dim answerShape As PowerPoint.Shape = GetShape(_slide, "TPAnswers")

        If Not answerShape Is Nothing Then
            ' Paragraphs(-1, -1) takes every paragraph, and empty ones are cleared before the text
            ' is rewritten from the question's answers.
            Dim paras As PowerPoint.TextRange = answerShape.TextFrame.TextRange.Paragraphs(-1, -1)
            ClearEmptyParagraphs(paras)

            Dim MCQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = _question

            Dim sAnswers As String = Nothing
            For Each answer As Lorvonia.TTSessionLibrary.TTAnswer In MCQuestion.Answers
                If sAnswers Is Nothing Then
                    sAnswers = answer.Text
                Else
                    sAnswers = sAnswers & vbCrLf & answer.Text
                End If
            Next

            answerShape.TextFrame.TextRange.Text = sAnswers
            ' Only the style is reset here, so the bullet type already on the shape is kept.
            answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
        End If
    End Sub
End Class

Public Class TPTrueFalseSlide
    Inherits TPPollingSlide

    Public Overrides ReadOnly Property Name As String
        Get
            Return "True / False"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.TrueFalse
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsStats As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsCorrectAnswerIndicator As Boolean
        Get
            Return True
        End Get
    End Property

    Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
    End Sub

    ''' <summary>
    ''' Same answer-list build as the ranking slide, but the numbered style follows the question's
    ''' BulletStyle.
    ''' </summary>
    Public Overrides Sub PopulateSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)

        Dim MCQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = _question

        Dim answerShape As PowerPoint.Shape = oSlide.Shapes(2)
        answerShape.Name = "TPAnswers"
        PPSetShapeTitle(answerShape, My.Resources.AccessibilityText.AnswerText)
        Dim sAnswers As String = Nothing
        For Each answer As Lorvonia.TTSessionLibrary.TTAnswer In MCQuestion.Answers
            If sAnswers Is Nothing Then
                sAnswers = answer.Text
            Else
                sAnswers = sAnswers & vbCrLf & answer.Text
            End If
        Next
        answerShape.TextFrame.TextRange.Text = sAnswers
        answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
        Select Case MCQuestion.BulletStyle
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_LOWER
                answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_UPPER
                answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.ROMAN_LOWER
                answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
            Case Lorvonia.TTSessionLibrary.TTBulletStyle.ROMAN_UPPER
                answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
            ' Numeric, zero-based and any other style all fall back to Arabic numbering with a
            ' period.
            Case Else
                answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
        End Select
    End Sub

    ''' <summary>
    ''' Runs the reverse of PopulateSlide: it rewrites the answer text, then maps the shape's
    ''' current bullet style back onto the question's BulletStyle and the shape's "Zerobased" tag.
    ''' </summary>
    Protected Overrides Sub UpdateAnswers()
        Dim answerShape As PowerPoint.Shape = GetShape(_slide, "TPAnswers")

        If Not answerShape Is Nothing Then
            Dim paras As PowerPoint.TextRange = answerShape.TextFrame.TextRange.Paragraphs(-1, -1)
            ClearEmptyParagraphs(paras)

            Dim MCQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = _question

            Dim sAnswers As String = Nothing
            For Each answer As Lorvonia.TTSessionLibrary.TTAnswer In MCQuestion.Answers
                If sAnswers Is Nothing Then
                    sAnswers = answer.Text
                Else
                    sAnswers = sAnswers & vbCrLf & answer.Text
                End If
            Next

            answerShape.TextFrame.TextRange.Text = sAnswers
            ' GetName gives the style's member name, for example "ppBulletRomanUCPeriod", which is
            ' then matched by substring.
            Dim sStyle As String = System.Enum.GetName(answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style.GetType, answerShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style)
            If sStyle.Contains("RomanUC") Then
                MCQuestion.BulletStyle = Lorvonia.TTSessionLibrary.TTBulletStyle.ROMAN_UPPER
                ' Letter and Roman styles can't be zero-based, so the tag is forced to "False".
                answerShape.Tags.Add("Zerobased", "False")
            ElseIf sStyle.Contains("RomanLC") Then
                MCQuestion.BulletStyle = Lorvonia.TTSessionLibrary.TTBulletStyle.ROMAN_LOWER
                answerShape.Tags.Add("Zerobased", "False")
            ElseIf sStyle.Contains("AlphaUC") Then
                MCQuestion.BulletStyle = Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_UPPER
                answerShape.Tags.Add("Zerobased", "False")
            ElseIf sStyle.Contains("AlphaLC") Then
                MCQuestion.BulletStyle = Lorvonia.TTSessionLibrary.TTBulletStyle.ALPHA_LOWER
                answerShape.Tags.Add("Zerobased", "False")
            Else
                ' An absent or empty tag is set to "False" first so that CBool gets a value it can
                ' parse.
                If answerShape.Tags("Zerobased") = "" Then
                    answerShape.Tags.Add("Zerobased", "False")
                End If
                ' For zero-based lists each paragraph's bullet character is set from its index: 47
                ' + 1 = 48, the character code for "0", so paragraphs show 0, 1, 2 and so on.
                ' BulletStyle is left unchanged in this branch.
                If CBool(answerShape.Tags("Zerobased")) Then
                    Dim count As Integer = answerShape.TextFrame.TextRange.Paragraphs.Count
                    Dim i As Integer = 1
                    Do Until i > count
                        answerShape.TextFrame.TextRange.Paragraphs(i).ParagraphFormat.Bullet.Character = 47 + i
                        i += 1
                    Loop
                Else
                    ' Any remaining Arabic-style list that isn't zero-based is recorded as plain
                    ' Numeric.
                    MCQuestion.BulletStyle = Lorvonia.TTSessionLibrary.TTBulletStyle.Numeric
                    answerShape.Tags.Add("Zerobased", "False")
                End If
            End If
        End If
    End Sub

End Class
