' Converts a parsed RTF question export into a TTSession. LoadExamviewRTF parses the file with
' TTRTFConverter. LoadConversionObject then builds one question per parsed item, chosen by its
' type string, and LoadQuestion fills the fields that every type shares. Afterwards the image
' files listed on each question are moved from the converter's working directory into the
' session's. The converter is cleaned up on both the failure path and the success path.
Imports RTFConverter
Imports System.IO
Imports Turning.Repository.Repository
Imports Lorvonia.TTSessionLibrary
Public Class TTImportRTF
    ''' <summary>
    ''' Property keys written onto each imported question: the flag marks it as coming from this
    ''' import, and the other key holds its HTML text.
    ''' </summary>
    Public Const kRTFFLAG As String = "RTFIMPORT"
    Public Const kHTMLTEXT As String = "HTMLTEXT"

    Private Sub LoadQuestion(oQuestion As TTQuestion, oData As TTRTFConverter, I As Integer)
        oQuestion.Text = oData.QuestionText(I)
        oQuestion.TTProperty(kHTMLTEXT) = Replace(oData.QuestionHTML(I), "<img src=", "<img src=", Compare:=vbTextCompare)
        oQuestion.TTProperty(kRTFFLAG) = "True"
        oQuestion.ScoringInfo.Correct = oData.QuestionPoints(I)
        oQuestion.ScoringInfo.KeywordValueType = TTValueType.Correct
        ' A standard is added to each question, whatever the parsed standard value is.
        oQuestion.Standards.Add(New TTStandard("", oData.QuestionStandard(I), "", ""))
        If oData.QuestionImages(I) IsNot Nothing Then
            Dim sImageFilename As String
            For Each sImageFilename In oData.QuestionImages(I)
                oQuestion.AddFile(sImageFilename)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when parsing fails; otherwise returns the session built from the parsed
    ''' data, which may hold no questions.
    ''' </summary>
    Public Function LoadExamviewRTF(ByVal sFilename As String, Optional oCounts As QuestionTypeCounts = Nothing) As TTSession
        Dim oImportRTFData As New TTRTFConverter
        Dim oSession As TTSession
        If oImportRTFData.Parse(sFilename) = False Then
            oImportRTFData.Clean()
            Return Nothing
        End If
        oSession = LoadConversionObject(oImportRTFData)
        If oSession IsNot Nothing AndAlso oSession.QuestionCount > 0 Then
            For Each oQuestion As TTQuestion In oSession.Questions
                For Each sImageFilename As String In oQuestion.Files
                    ' Paths are joined by plain concatenation, so both working directories must
                    ' end with a path separator. Only files that exist in the converter's
                    ' directory are moved.
                    If File.Exists(oImportRTFData.WorkingDirectory & sImageFilename) Then
                        If (Directory.Exists(oSession.WorkingDirectory & "images") = False) Then
                            Directory.CreateDirectory(oSession.WorkingDirectory & "images")
                        End If
                        ' File.Move throws when the target already exists, so an earlier file with
                        ' the same name is deleted first.
                        If (File.Exists(oSession.WorkingDirectory & sImageFilename)) Then
                            File.Delete(oSession.WorkingDirectory & sImageFilename)
                        End If
                        File.Move(oImportRTFData.WorkingDirectory & sImageFilename, oSession.WorkingDirectory & sImageFilename)
                    End If
                Next

                Replace(oQuestion.TTProperty(kHTMLTEXT), "<img src=", "<img src=", Compare:=vbTextCompare)
            Next
        End If
        ' Clean runs only after the images have been moved, because the moves read from the
        ' converter's working directory.
        oImportRTFData.Clean()
        Return oSession
    End Function

    Private Function LoadConversionObject(ByVal oData As TTRTFConverter) As TTSession
        Dim oSession As New TTSession(TTSessionType.Unknown)
        oSession.WorkingDirectory = WorkingQuestionListPath
        ' An exception while loading one item, such as an out-of-range answer letter or a
        ' non-numeric value, goes to the catch below, and the loop continues with the next item.
        For I As Integer = 0 To oData.QuestionCount - 1
            Try
                Select Case UCase(oData.QuestionType(I))
                    Case "SINGLE"
                        Dim oQ As TTQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                        Dim oMC As MultiChoiceQuestion = oQ
                        LoadQuestion(oQ, oData, I)
                        ' No parsed answers means a true/false item. Two answers are created, and
                        ' "T" or "F" marks index 0 or 1 as correct. Exit Select then leaves the
                        ' outer Select, so the lettered-answer code is skipped.
                        If oData.AnswerCount(I) = 0 Then
                            oMC.AddAnswer("True", TTValueType.NoValue)    'True
                            oMC.AddAnswer("False", TTValueType.NoValue)    'False
                            Select Case UCase(oData.QuestionCorrectAnswer(I))
                                Case "T"
                                    oMC.Answers(0).ValueType = TTValueType.Correct
                                Case "F"
                                    oMC.Answers(1).ValueType = TTValueType.Correct
                            End Select
                            Exit Select
                        End If

                        Dim J As Integer
                        For J = 0 To oData.AnswerCount(I) - 1
                            oMC.AddAnswer(oData.AnswerText(I, J), TTValueType.NoValue)
                            With oMC.Answers(J)
                                .Text = oData.AnswerText(I, J)
                                .TTProperty(kHTMLTEXT) = Replace(oData.AnswerHTML(I, J), "<img src=", "<img src=", Compare:=vbTextCompare)
                            End With
                        Next
                        ' The correct letter maps to a zero-based answer index. For example, "c"
                        ' becomes "C", and AscW("C") - AscW("A") = 2, which is the third answer.
                        J = AscW(UCase(oData.QuestionCorrectAnswer(I))) - AscW("A"c)
                        oMC.Answers(J).ValueType = TTValueType.Correct

                    Case "MULTI"
                        Dim oQ As TTQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                        Dim oMC As MultiChoiceQuestion = oQ
                        LoadQuestion(oQ, oData, I)
                        Dim J As Integer
                        For J = 0 To oData.AnswerCount(I) - 1
                            oMC.AddAnswer(oData.AnswerText(I, J), TTValueType.NoValue)
                            With oMC.Answers(J)
                                .Text = oData.AnswerText(I, J)
                                .TTProperty(kHTMLTEXT) = Replace(oData.AnswerHTML(I, J), "<img src=", "<img src=", Compare:=vbTextCompare)
                            End With
                        Next
                        ' The correct answer is a comma-separated list of letters. For example,
                        ' "A, C" splits into "A" and " C", which are trimmed to indices 0 and 2,
                        ' and ResponseLimit becomes 2.
                        Dim Letters() As String = Split(UCase(oData.QuestionCorrectAnswer(I)), ",", , vbBinaryCompare)
                        For Each s As String In Letters
                            J = AscW(Trim(s)) - AscW("A"c)
                            oMC.Answers(J).ValueType = TTValueType.Correct
                        Next
                        oMC.ResponseLimit = Letters.Length
                    Case "SHORT ANSWER"
                        Dim oQ As TTQuestion = oSession.AddQuestion(TTQuestionType.ShortAnswer)
                        Dim oSA As ShortAnswerQuestion = oQ
                        LoadQuestion(oQ, oData, I)
                        ' The whole correct-answer string becomes a single keyword.
                        oSA.AddKeyword(oData.QuestionCorrectAnswer(I))
                    Case "ESSAY"
                        Dim oQ As TTQuestion = oSession.AddQuestion(TTQuestionType.Essay)
                        LoadQuestion(oQ, oData, I)
                    Case "NUMERIC"
                        Dim oQ As TTQuestion = oSession.AddQuestion(TTQuestionType.Numeric)
                        LoadQuestion(oQ, oData, I)
                        Dim oNR As NumericResponseQuestion = oQ
                        With oNR
                            .NumericValueType = NumericResponseValueType.CorrectOnly
                            ' CDbl converts the answer text using the current culture. Text that
                            ' cannot be converted throws into the catch below.
                            .ScoringInfo.Correct = CDbl(oData.QuestionCorrectAnswer(I))
                        End With
                End Select
            Catch ex As Exception
            End Try
        Next
        Return oSession
    End Function
End Class
