' Holds the shared list of parsed questions and running totals per question type. PostProcess
' resets every counter and then labels each question from its ANS property and answer count. It
' writes a display label into QuestionType and tallies it. These labels ("Single", "Multi", "Short
' Answer") differ from the type attribute that Question.Save computes separately.
Imports Itenso.Rtf.Converter.Html
Imports Itenso.Rtf.Parser
Imports System
Imports System.Collections.Generic

Module QuestionInfo

    Public CntSingleResponse As Integer = 0
    Public CntShortAnswer As Integer = 0
    Public CntNumeric As Integer = 0
    Public CntEssay As Integer = 0
    Public CntUnknown As Integer = 0
    Public CntMultiResponse As Integer = 0
    Public oQuestions As New List(Of Question)


    Public Sub PostProcess()
        Dim strType As String
        Dim i As Integer
        CntUnknown = 0
        CntSingleResponse = 0
        CntShortAnswer = 0
        CntNumeric = 0
        CntEssay = 0
        CntMultiResponse = 0

        For i = 0 To oQuestions.Count - 1
            ' Every question needs an ANS entry, because the indexer throws for a missing key. A
            ' key that is present with a Nothing value is counted as Unknown.
            strType = oQuestions(i).Properties("ANS")

            If strType Is Nothing Then
                oQuestions(i).QuestionType = "Unknown"
                CntUnknown = CntUnknown + 1
            Else
                ' The numeric check runs first, so "5" is Numeric rather than Single.
                If IsNumeric(strType) Then
                    oQuestions(i).QuestionType = "Numeric"
                    CntNumeric = CntNumeric + 1
                Else
                    ' A one-character ANS such as "B" is a single response.
                    If strType.Length = 1 Then
                        oQuestions(i).QuestionType = "Single"
                        CntSingleResponse = CntSingleResponse + 1
                    Else
                        ' "A,C" counts as Multi only when the question has answers; with none, its
                        ' 3 characters make it Short Answer.
                        If oQuestions(i).Answers.Count > 0 AndAlso Split(strType, ",").Length > 1 Then
                            CntMultiResponse += 1
                            oQuestions(i).QuestionType = "Multi"
                        Else
                            ' Empty ANS text or text longer than 16 characters is an Essay, which
                            ' matches the thresholds in Question.GetQuestionTypeString.
                            If (strType.Length = 0) Then
                                oQuestions(i).QuestionType = "Essay"
                                CntEssay = CntEssay + 1
                            Else
                                If (strType.Length > 16) Then
                                    oQuestions(i).QuestionType = "Essay"
                                    CntEssay = CntEssay + 1
                                Else
                                    oQuestions(i).QuestionType = "Short Answer"
                                    CntShortAnswer = CntShortAnswer + 1
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Next

    End Sub


End Module
