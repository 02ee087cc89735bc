' Defines a polling slide for wager questions, whose answers are a fixed ladder: 0%, 25%, 50%, 75%
' and 100%. PopulateSlide builds that answer list on the question, writes it into the slide's
' second shape and renames that shape TPAnswers. Convert2008Slide builds the same list and maps an
' existing TPAnswers box's bullet style onto the question. UpdateAnswers finds the box by that
' name, rewrites its text from the question and reads the bullet style back. StartPolling
' serialises the question list and sends it with the slide's HTML through the named pipe client.
Imports TPSlideType = PPTAddin.ITPSlide.TPSlideType
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop

Public Class TPWagerSlide
    Inherits TPPollingSlide

    Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
        ' no Validation necessary
    End Sub

#Region " Implemented Properties "
    Public Overrides ReadOnly Property SupportsObjects As Boolean
        Get
            Return False
        End Get
    End Property
#End Region
    Public Overrides Sub Convert2008Slide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)

        ' To be robust against accidental changes, create the question using ApplicationException as the session type.
        ' this prevents an inadvertant traverseable path if TTSession was coerced to PP2007 for some reason.
        ' subsequent fcalls to TTSession should be explicit so proper type can be honored going forward
        Dim oSession As TTSessionLibrary.TTSession
        Dim oNewMultiChoiceQuestion As MultiChoiceQuestion
        Dim oTPAnswers As Microsoft.Office.Interop.PowerPoint.Shape
        ' The question added below comes from this fresh session, not from any existing one.
        oSession = New Lorvonia.TTSessionLibrary.TTSession(TTSessionLibrary.TTSessionType.Unknown)

        _slide = oSlide
        ' _slide and the Type tag are set before the base conversion runs; the extra tags and
        ' SaveSlide come after it.
        oSlide.Tags.Add("Type", CStr(TPSlideType.WagerSlide))
        _question = oSession.AddQuestion(TTQuestionType.SingleResponse)


        oNewMultiChoiceQuestion = CType(_question, MultiChoiceQuestion)
        oNewMultiChoiceQuestion.Text = My.Resources.Localization.WagerDefaultText
        ' Existing answers are cleared first so the five percentages are the only ones, each with
        ' no value type and a value of 0.
        oNewMultiChoiceQuestion.ClearAnswers()
        oNewMultiChoiceQuestion.AddAnswer("0%", TTValueType.NoValue, 0)
        oNewMultiChoiceQuestion.AddAnswer("25%", TTValueType.NoValue, 0)
        oNewMultiChoiceQuestion.AddAnswer("50%", TTValueType.NoValue, 0)
        oNewMultiChoiceQuestion.AddAnswer("75%", TTValueType.NoValue, 0)
        oNewMultiChoiceQuestion.AddAnswer("100%", TTValueType.NoValue, 0)


        oTPAnswers = GetShape(oSlide, "TPAnswers")
        If oTPAnswers IsNot Nothing Then
            ' The period and right-parenthesis forms of a letter style map to the same question
            ' style and are normalised to the period form. Any unlisted style, plain numbers
            ' included, becomes NUMERIC with Arabic-period bullets. Without a TPAnswers shape no
            ' style is mapped.
            Select Case oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style
                Case PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod, PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCParenRight
                    oNewMultiChoiceQuestion.BulletStyle = TTBulletStyle.ALPHA_LOWER
                    oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod
                Case PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod, PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCParenRight
                    oNewMultiChoiceQuestion.BulletStyle = TTBulletStyle.ALPHA_UPPER
                    oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod
                Case PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
                    oNewMultiChoiceQuestion.BulletStyle = TTBulletStyle.ROMAN_LOWER
                    oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
                Case PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
                    oNewMultiChoiceQuestion.BulletStyle = TTBulletStyle.ROMAN_UPPER
                    oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
                Case Else
                    oNewMultiChoiceQuestion.BulletStyle = TTBulletStyle.NUMERIC
                    oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
            End Select
        End If

        MyBase.Convert2008Slide(oSlide)

        ' These tags are added after the base conversion, and SaveSlide runs last, once the
        ' question and every tag are in place.
        oSlide.Tags.Add("AutoOpenPoll", "True")
        oSlide.Tags.Add("AutoFormatChart", "True")
        oSlide.Tags.Add("LiveCharting", "False")

        SaveSlide()
    End Sub

    Public Overrides Sub PopulateSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim oTPAnswers As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oNamedQuestion As MultiChoiceQuestion
        Dim TPAnswerString As String
        ' _question is cast only after the base call; a question of another type makes CType throw
        ' InvalidCastException.
        MyBase.PopulateSlide(oSlide)

        oNamedQuestion = CType(_question, MultiChoiceQuestion)
        oNamedQuestion.Text = My.Resources.Localization.WagerDefaultText
        oNamedQuestion.ClearAnswers()
        oNamedQuestion.AddAnswer("0%", TTValueType.NoValue, 0)
        oNamedQuestion.AddAnswer("25%", TTValueType.NoValue, 0)
        oNamedQuestion.AddAnswer("50%", TTValueType.NoValue, 0)
        oNamedQuestion.AddAnswer("75%", TTValueType.NoValue, 0)
        oNamedQuestion.AddAnswer("100%", TTValueType.NoValue, 0)

        ' The slide's second shape is taken as the answers box; Convert2008Slide and UpdateAnswers
        ' look it up by the name TPAnswers.
        oTPAnswers = oSlide.Shapes(2)
        oTPAnswers.Name = "TPAnswers"
        PowerPointConvienceMethods.PPSetShapeTitle(oTPAnswers, My.Resources.AccessibilityText.AnswerText)
        TPAnswerString = Nothing
        ' Answer texts are joined with line breaks, so each answer becomes its own paragraph; here
        ' that is 0% through 100% on five lines.
        For Each oAnswer As TTAnswer In oNamedQuestion.Answers
            If TPAnswerString Is Nothing Then
                TPAnswerString = oAnswer.Text
            Else
                TPAnswerString &= vbNewLine & oAnswer.Text
            End If
        Next
        oTPAnswers.TextFrame.TextRange.Text = TPAnswerString

        oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
        ' Zerobased starts as False and is set to True only in the NUMERIC_ZERO case below.
        oTPAnswers.Tags.Add("Zerobased", "False")

        Select Case (oNamedQuestion.BulletStyle)
            Case TTBulletStyle.ALPHA_LOWER
                oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod
            Case TTBulletStyle.ALPHA_UPPER
                oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod
            Case TTBulletStyle.ROMAN_LOWER
                oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
            Case TTBulletStyle.ROMAN_UPPER
                oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
            Case TTBulletStyle.NUMERIC_ZERO
                oTPAnswers.Tags.Add("Zerobased", "True")

                Dim iAnswer As Integer
                ' Each paragraph gets the bullet code &H2F plus its position. Paragraphs 1 to 5
                ' therefore get &H30 to &H34, the digits 0 to 4, which gives zero-based numbering.
                For iAnswer = 1 To oTPAnswers.TextFrame.TextRange.Paragraphs(-1, -1).Count
                    oTPAnswers.TextFrame.TextRange.Paragraphs(iAnswer, -1).ParagraphFormat.Bullet.Character = (&H2F + iAnswer)
                Next
            ' NUMERIC and any other style fall back to Arabic-period numbering.
            Case Else
                oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
        End Select

    End Sub


    ' Must Override
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Wager"
        End Get
    End Property

    ' Must Override
    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return TPSlideType.WagerSlide
        End Get
    End Property

    Public Overrides ReadOnly Property IsQuestionSlide() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Sub UpdateAnswers()
        Dim oTPAnswers As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oTPAnswerRange As PowerPoint.TextRange
        Dim iAnswer As Integer
        Dim oAnswer As TTAnswer
        Dim oThisQuestion As MultiChoiceQuestion
        Dim TPAnswerString As String
        Dim TPBulletStyle As String

        ' Nothing happens if the slide has no shape named TPAnswers.
        oTPAnswers = GetShape(_slide, "TPAnswers")
        If oTPAnswers IsNot Nothing Then

            ' Empty paragraphs are cleared, then the text is replaced with one line per answer,
            ' built as in PopulateSlide.
            oTPAnswerRange = oTPAnswers.TextFrame.TextRange.Paragraphs(-1, -1)
            ClearEmptyParagraphs(oTPAnswerRange)
            ' But now update the Power Point
            oThisQuestion = CType(_question, MultiChoiceQuestion)
            TPAnswerString = Nothing

            For Each oAnswer In oThisQuestion.Answers
                If TPAnswerString Is Nothing Then
                    TPAnswerString = oAnswer.Text
                Else
                    TPAnswerString &= vbNewLine & oAnswer.Text
                End If
            Next

            oTPAnswers.TextFrame.TextRange.Text = TPAnswerString

            ' The bullet style becomes its enum member name, so substring tests cover both period
            ' and parenthesis forms. For example, ppBulletAlphaUCParenRight contains AlphaUC and
            ' becomes ALPHA_UPPER.
            TPBulletStyle = [Enum].GetName(oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style.GetType(), oTPAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style)

            ' These properties are really the same as their equivalent autoformatted versions,
            ' but they may not correspond exactly to their autoshape versions, so we'll pick what is closest
            If TPBulletStyle.Contains("RomanUC") Then
                oThisQuestion.BulletStyle = TTBulletStyle.ROMAN_UPPER
            ElseIf TPBulletStyle.Contains("RomanLC") Then
                oThisQuestion.BulletStyle = TTBulletStyle.ROMAN_LOWER
            ElseIf TPBulletStyle.Contains("AlphaUC") Then
                oThisQuestion.BulletStyle = TTBulletStyle.ALPHA_UPPER
            ElseIf TPBulletStyle.Contains("AlphaLC") Then
                oThisQuestion.BulletStyle = TTBulletStyle.ALPHA_LOWER
            ElseIf oThisQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                oThisQuestion.BulletStyle = TTBulletStyle.NUMERIC_ZERO
                ' start with some character code unlikely to be the same one Office chooses for follow on custom charcters
                For iAnswer = 1 To oTPAnswers.TextFrame.TextRange.Paragraphs(-1, -1).Count
                    oTPAnswers.TextFrame.TextRange.Paragraphs(iAnswer, -1).ParagraphFormat.Bullet.Character = (&H2F + iAnswer)
                Next
            Else ' TPBulletStyle.Contains("ArabicPeriod")
                oThisQuestion.BulletStyle = TTBulletStyle.NUMERIC
            End If

        End If

    End Sub

    Protected Overrides Sub StartPolling()
        Dim strQuestionList As String
        Dim oStream As System.IO.MemoryStream
        Dim qListbytes As Byte()
        oStream = _question.Parent.SaveQuestionList()

        ' The buffer is sized from the stream's Position, which is the byte count if
        ' SaveQuestionList leaves it at the end. The stream is then rewound, read in full and
        ' decoded as UTF-8.
        ReDim qListbytes(oStream.Position - 1)
        oStream.Position = 0
        oStream.Read(qListbytes, 0, qListbytes.Length)
        strQuestionList = System.Text.ASCIIEncoding.UTF8.GetString(qListbytes)

        ' The message carries WagerType Original, the question list and the slide HTML. A clone is
        ' sent, and only afterwards is the stream closed and IsPolling set.
        With g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.StartPolling)
            .Value("WagerType") = "Original"
            .Value("Question") = strQuestionList
            .Value("QuestionHTML") = GetSlideImageHTML()
            g_oPipeClient.SendMessage(CType(.Clone, Turning.TTNamedPipe.TTMessage))
        End With

        oStream.Close()

        IsPolling = True

    End Sub


End Class
