' Converts a legacy short-answer slide and builds its result layout. Convert2008Slide sets _slide
' and _question, then copies scoring, keyword and anonymity tags into a new ShortAnswerQuestion.
' It clears every shape except TPQuestion and adds a chart, a results table and a keywords table,
' then runs the base conversion and saves. PopulateSlide and ShowRawResults reuse the base class's
' populate and result display.
Imports Microsoft.Office.Interop
Imports Turning

Public Class TPShortAnswerSlide
    Inherits PPTAddin.PagedResultsSlide
    Public Overrides Sub ValidateSlide()

        MyBase.ValidateSlide()
    End Sub
    Overrides Sub Convert2008Slide(ByRef oSlide As PowerPoint.Slide)

        ' The question comes from a new TTSession constructed with -500 rather than from an
        ' existing session.
        Dim MySession As New TTSessionLibrary.TTSession(-500)
        ''sets the slide's slide object
        Me._slide = oSlide


        oSlide.Tags.Add("Type", ITPSlide.TPSlideType.ShortAnswerSlide)

        Me._question = MySession.AddQuestion(TTSessionLibrary.TTQuestionType.ShortAnswer)

        Dim oQ As TTSessionLibrary.ShortAnswerQuestion = Me._question

        oQ.ShowResults = True

        ' Point values go through Val, so non-numeric text becomes 0 and text with leading digits
        ' such as 5pts gives 5.
        If oSlide.Tags.Item("CorrectPointValue") <> "" Then
            oQ.ScoringInfo.Correct = Val(oSlide.Tags.Item("CorrectPointValue"))
        End If

        If oSlide.Tags.Item("IncorrectPointValue") <> "" Then
            oQ.ScoringInfo.Incorrect = Val(oSlide.Tags.Item("IncorrectPointValue"))
        End If
        If oSlide.Tags.Item("Values") <> "" Then
            ' Values is matched without regard to case; any text other than the three names leaves
            ' KeywordValueType unchanged.
            Select Case oSlide.Tags.Item("Values").ToUpper
                Case "CORRECT"
                    oQ.ScoringInfo.KeywordValueType = TTSessionLibrary.TTValueType.Correct

                Case "INCORRECT"
                    oQ.ScoringInfo.KeywordValueType = TTSessionLibrary.TTValueType.Incorrect
                Case "NO VALUE"
                    oQ.ScoringInfo.KeywordValueType = TTSessionLibrary.TTValueType.NoValue

            End Select

        End If


        If oSlide.Tags.Item("Keywords") <> "" Then
            ' Keywords are separated by semicolons, and each piece is added as it is: red;blue
            ' adds two keywords, and a trailing semicolon adds an empty one.
            Dim keyword() As String = Split(oSlide.Tags.Item("Keywords"), ";")
            Dim i As Integer
            For i = 0 To keyword.Count - 1
                oQ.AddKeyword(keyword(i))
            Next
        End If

        If oSlide.Tags.Item("Anonymous") = "True" Then
            oQ.Anonymous = True
        End If
        oQ.ShowResults = True
        If oSlide.Tags.Item("Values") = "Correct" Then
            oQ.ScoringInfo.KeywordValueType = TTSessionLibrary.TTValueType.Correct
        End If
        oSlide.Tags.Add("AutoOpenPoll", "True")
        oSlide.Tags.Add("AutoFormatChart", "True")
        oSlide.Tags.Add("LiveCharting", "False")

        Dim i1 As Integer
        ' Runs backwards so that deletions do not shift unvisited indexes; only the shape named
        ' TPQuestion remains before the new chart and tables are added.
        For i1 = oSlide.Shapes.Count To 1 Step -1

            If oSlide.Shapes.Item(i1).Name <> "TPQuestion" Then
                oSlide.Shapes.Item(i1).Delete()
            End If
        Next
        AddChart(ITPSlide.TPSlideType.ShortAnswerSlide, ITPChart.TpChartType.VERTICAL, False)
        AddResultsTable(oSlide)
        AddKeywordsTable(oSlide, -1, -1)
        MyBase.Convert2008Slide(oSlide)
        SaveSlide()


    End Sub
    Public Overrides Sub PopulateSlide(ByRef oSlide As PowerPoint.Slide)
        MyBase.PopulateSlide(oSlide)

        Dim oQ As TTSessionLibrary.ShortAnswerQuestion = Me._question
        ' Deletes whichever shape is at position 2 after the base populate, then adds the results
        ' and keywords tables again; the slide needs at least two shapes.
        oSlide.Shapes.Item(2).Delete()


        AddResultsTable(oSlide)
        AddKeywordsTable(oSlide, -1, -1)
    End Sub
    Public Overrides Sub ShowRawResults(ByVal results As TTSessionLibrary.TTResults)
        ' Results that are Nothing are ignored; all others are shown with False as the second
        ' argument.
        If results Is Nothing = False Then
            ShowResults(results, False)
        End If
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Short Answer"
        End Get
    End Property
    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.ShortAnswerSlide
        End Get
    End Property
End Class
