' The rest of TPSlides: inserting essay and moment-to-moment slides, like the other question slides.
Imports Lorvonia.TTSessionLibrary

Partial Module TPSlides

    ''' <summary>
    ''' Each call builds the question on its own new session of unknown type. The text depends on
    ''' whether a slide show is running: with no show window open it is the placeholder prompt for
    ''' editing, and during a show it asks for a response.
    ''' </summary>
    Public Function InsertEssay(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Dim oQuestion As EssayQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.Essay)
        QuestionSettings(oQuestion)
        oQuestion.Text = If(PPApp.SlideShowWindows.Count = 0, My.Resources.Localization.EnterQuestionText, My.Resources.Localization.PleaseEnterYourResponse)
        Return CreatePollingSlide(oQuestion, ITPChart.TpChartType.NONE, bFromImport)
    End Function

    ''' <summary>
    ''' Unlike InsertEssay, the text is always the edit prompt, and the M2M chart type is passed
    ''' instead of NONE, so the new slide is asked for a chart.
    ''' </summary>
    Public Function InsertM2M(Optional ByVal bFromImport As Boolean = False) As ITPSlide
        Dim oQuestion As M2MQuestion = New TTSession(TTSessionType.Unknown).AddQuestion(TTQuestionType.M2M)
        QuestionSettings(oQuestion)
        oQuestion.Text = My.Resources.Localization.EnterQuestionText
        Return CreatePollingSlide(oQuestion, ITPChart.TpChartType.M2M, bFromImport)
    End Function

End Module
