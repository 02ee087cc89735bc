' Adds questions to a new question list as its template (TTQuestionListTemplate) describes them.
Imports Lorvonia.TTSessionLibrary

Friend Module TemplateModule
    Public Function AddQuestion(ByVal questionList As TTSession) As TTQuestion
        Return questionList.AddQuestionFromTemplate()
    End Function
End Module
