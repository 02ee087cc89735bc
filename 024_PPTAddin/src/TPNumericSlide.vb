' Turns an older numeric-response slide's tags into a numeric question and rebuilds the slide
' around it. Convert2008Slide reads the scoring, keyword and range tags into the question and
' marks the slide for automatic polling. It then strips every shape not named TPQuestion and adds
' a vertical chart, a results table and a keywords table. Only after that does it call the base
' conversion and save. PopulateSlide lets the base fill the slide first, then replaces one shape
' with fresh tables.
Imports Microsoft.Office.Interop
Imports Lorvonia.TTSessionLibrary
Public Class TPNumericSlide
    Inherits PagedResultsSlide


    Sub New()
    End Sub

    Public Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
    End Sub

    Public Overrides ReadOnly Property SupportsStats As Boolean
        Get
            Return True
        End Get
    End Property


    Public Overrides Sub Convert2008Slide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim input As New TTSession(TTSessionType.QuestionList)
        ' _slide must be set before AddChart and the table helpers run further down.
        _slide = slide
        slide.Tags.Add("Type", "103")
        _question = input.AddQuestion(TTQuestionType.Numeric)

        Dim nr As NumericResponseQuestion = _question
        nr.ShowResults = True

        ' Val reads leading digits and yields 0 for text that does not start with a number, so
        ' "5pts" scores 5.
        If slide.Tags.Item("CorrectPointValue") <> "" Then nr.ScoringInfo.Correct = Val(slide.Tags("CorrectPointValue"))
        If slide.Tags.Item("IncorrectPointValue") <> "" Then nr.ScoringInfo.Incorrect = Val(slide.Tags("IncorrectPointValue"))
        If slide.Tags.Item("Values") <> "" Then
            Select Case slide.Tags.Item("Values").ToUpper()
                Case "CORRECT" : nr.ScoringInfo.KeywordValueType = TTValueType.Correct
                Case "INCORRECT" : nr.ScoringInfo.KeywordValueType = TTValueType.Incorrect
                Case "NO VALUE" : nr.ScoringInfo.KeywordValueType = TTValueType.NoValue
            End Select
        End If
        If slide.Tags.Item("Keywords") <> "" Then
            nr.NumericValueType = NumericResponseValueType.CorrectAndRange
            nr.AcceptableValue = Val(slide.Tags.Item("Keywords"))
            nr.UseCorrectAnswerIndicator = True
        End If
        ' If there is no Values tag, keyword matches default to counting as correct.
        If slide.Tags.Item("Values") = "" Then nr.ScoringInfo.KeywordValueType = TTValueType.Correct

        If slide.Tags.Item("NRMinimum") <> "" Then
            If nr.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                ' Both flags combine, so Keywords "42" with NRMinimum "10" gives an accepted value
                ' of 42 and a range starting at 10.
                nr.NumericValueType = NumericResponseValueType.RangeOnly + NumericResponseValueType.CorrectAndRange
            Else
                nr.NumericValueType = NumericResponseValueType.RangeOnly
            End If
            nr.MinimumValue = Val(slide.Tags.Item("NRMinimum"))
        End If
        If slide.Tags.Item("NRMaximum") <> "" Then nr.MaximumValue = Val(slide.Tags.Item("NRMaximum"))

        slide.Tags.Add("AutoOpenPoll", "True")
        slide.Tags.Add("AutoFormatChart", "True")
        slide.Tags.Add("LiveCharting", "False")

        ' The loop counts down because each Delete shifts the indexes of later shapes.
        For x As Integer = slide.Shapes.Count To 1 Step -1
            If slide.Shapes.Item(x).Name <> "TPQuestion" Then slide.Shapes.Item(x).Delete()
        Next
        AddChart(ITPSlide.TPSlideType.NumericSlide, ITPChart.TpChartType.VERTICAL, False)
        AddResultsTable(slide)
        AddKeywordsTable(slide, -1, -1)
        MyBase.Convert2008Slide(slide)
        SaveSlide()
    End Sub
    Public Overrides Sub PopulateSlide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.PopulateSlide(slide)
        Dim nr As NumericResponseQuestion = _question
        ' After the base populates the slide, the second shape is removed and the tables are
        ' rebuilt.
        slide.Shapes.Item(2).Delete()
        AddResultsTable(slide)
        AddKeywordsTable(slide, -1, -1)
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Numeric"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.NumericSlide
        End Get
    End Property

End Class
