' Gives index-based access to the question list in QuestionInfo.oQuestions after a file has been
' run through frmParser.Parse. Parse also adds True/False answers to single-choice questions that
' have none. All the properties read that shared list, so they reflect the most recent Parse.
' Clean removes the files left in the folders that RTFDocumentParser set up.
Imports System.IO

Public Class TTRTFConverter
    ''' <summary>
    ''' Returns False when the question list is empty. Each question whose type is SINGLE in any
    ''' letter case and has no answers gets answer A "True" and answer B "False". Its ANS value is
    ''' rewritten to match: "t" becomes "A", "F" becomes "B", and any other value is left as it is.
    ''' </summary>
    Public Function Parse(ByVal sFile As String) As Boolean
        frmParser.Parse(sFile)

        If QuestionInfo.oQuestions.Count = 0 Then Return False

        Dim oQuestion As Question
        For Each oQuestion In QuestionInfo.oQuestions
            ' Questions that already have answers are left untouched, including their ANS value.
            If UCase(oQuestion.QuestionType) = "SINGLE" And oQuestion.Answers.Count = 0 Then
                If oQuestion.Properties.ContainsKey("ANS") Then
                    If UCase(oQuestion.Properties("ANS")) = "T" Then
                        oQuestion.Properties("ANS") = "A"
                    ElseIf UCase(oQuestion.Properties("ANS")) = "F" Then
                        oQuestion.Properties("ANS") = "B"
                    End If
                End If
                oQuestion.Answers.Add("A", New Answer("A", "True"))
                oQuestion.Answers.Add("B", New Answer("B", "False"))
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Deletes each file directly in the output folder, then each file in its images subfolder,
    ''' then that subfolder itself. Before RTFDocumentParser.Parse has run, OutputDirectory is
    ''' empty, Directory.Exists returns False, and nothing is deleted. A failed delete throws rather
    ''' than returning False.
    ''' </summary>
    Public Function Clean() As Boolean
        If Directory.Exists(RTFDocumentParser.OutputDirectory) Then
            Dim sFileName As String
            For Each sFileName In System.IO.Directory.GetFiles(RTFDocumentParser.OutputDirectory)
                System.IO.File.Delete(sFileName)
            Next

            If Directory.Exists(ImageDirectory) Then
                For Each sFileName In System.IO.Directory.GetFiles(ImageDirectory)
                    System.IO.File.Delete(sFileName)
                Next

                System.IO.Directory.Delete(ImageDirectory)
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Points at an images subfolder inside RTFDocumentParser.ImageDirectory, not at that directory
    ''' itself.
    ''' </summary>
    Public ReadOnly Property ImageDirectory() As String
        Get
            Return RTFDocumentParser.ImageDirectory & "images\"
        End Get
    End Property

    Public ReadOnly Property WorkingDirectory() As String
        Get
            Return RTFDocumentParser.OutputDirectory & "\"
        End Get
    End Property

    Public ReadOnly Property QuestionCount() As Integer
        Get
            Return QuestionInfo.oQuestions.Count
        End Get
    End Property

    ''' <summary>
    ''' Default property. Like the other indexed properties here, it returns a neutral value instead
    ''' of throwing when Index is outside 0 to QuestionCount - 1.
    ''' </summary>
    Default Public ReadOnly Property QuestionText(ByVal Index As Integer) As String
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return Nothing
            Return QuestionInfo.oQuestions(Index).QuestionText
        End Get
    End Property

    Public ReadOnly Property QuestionHTML(ByVal Index As Integer) As String
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return Nothing
            Return QuestionInfo.oQuestions(Index).QuestionHTML
        End Get
    End Property

    Public ReadOnly Property QuestionType(ByVal Index As Integer) As String
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return Nothing
            Return QuestionInfo.oQuestions(Index).QuestionType
        End Get
    End Property

    ''' <summary>
    ''' An out-of-range index gives 0 and a question without PTS is worth 1. A PTS value goes
    ''' through CDbl, which throws for text that is not a number.
    ''' </summary>
    Public ReadOnly Property QuestionPoints(ByVal Index As Integer) As Double
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return 0
            If QuestionInfo.oQuestions(Index).Properties.ContainsKey("PTS") Then
                Return CDbl(QuestionInfo.oQuestions(Index).Properties("PTS"))
            End If
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' NAT takes precedence over STA, and OBJ is appended with no separator: NAT "X" with OBJ "Y"
    ''' gives "XY". When none of the keys is present, or all are empty, the result is Nothing.
    ''' </summary>
    Public ReadOnly Property QuestionStandard(ByVal Index As Integer) As String
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return Nothing
            Dim sReturn As String = ""

            If QuestionInfo.oQuestions(Index).Properties.ContainsKey("NAT") Then
                sReturn = QuestionInfo.oQuestions(Index).Properties("NAT")
            ElseIf QuestionInfo.oQuestions(Index).Properties.ContainsKey("STA") Then
                sReturn = QuestionInfo.oQuestions(Index).Properties("STA")
            End If

            If QuestionInfo.oQuestions(Index).Properties.ContainsKey("OBJ") Then sReturn &= QuestionInfo.oQuestions(Index).Properties("OBJ")

            If sReturn = "" Then Return Nothing
            Return sReturn

        End Get
    End Property

    ''' <summary>
    ''' ProcessImages builds the image list on the first request and leaves it on the question, so
    ''' later calls reuse it. Nothing is returned if the list is still missing afterwards.
    ''' </summary>
    Public ReadOnly Property QuestionImages(ByVal Index As Integer) As String()
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return Nothing
            If QuestionInfo.oQuestions(Index).ImageList Is Nothing Then
                QuestionInfo.oQuestions(Index).ProcessImages()
            End If
            If QuestionInfo.oQuestions(Index).ImageList Is Nothing Then Return Nothing
            Return QuestionInfo.oQuestions(Index).ImageList.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Separates an invalid index, which returns Nothing, from a valid question without an ANS key,
    ''' which returns an empty string.
    ''' </summary>
    Public ReadOnly Property QuestionCorrectAnswer(ByVal Index As Integer) As String
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return Nothing

            If QuestionInfo.oQuestions(Index).Properties.ContainsKey("ANS") Then
                Return QuestionInfo.oQuestions(Index).Properties("ANS")
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property AnswerCount(ByVal Index As Integer) As Integer
        Get
            If Index < 0 Or Index >= QuestionInfo.oQuestions.Count Then Return 0
            Return QuestionInfo.oQuestions(Index).Answers.Count
        End Get
    End Property

    ''' <summary>
    ''' AnswerIndex is a position in the collection's Values, not the answer's key letter. Any
    ''' exception while reading it, such as a position out of range, gives Nothing.
    ''' </summary>
    Public ReadOnly Property AnswerText(ByVal QuestionIndex As Integer, ByVal AnswerIndex As Integer) As String
        Get
            If QuestionIndex < 0 Or QuestionIndex >= QuestionInfo.oQuestions.Count Then Return Nothing
            Try
                Return QuestionInfo.oQuestions(QuestionIndex).Answers.Values(AnswerIndex).AnswerText
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as AnswerText, but returns the answer's HTML.
    ''' </summary>
    Public ReadOnly Property AnswerHTML(ByVal QuestionIndex As Integer, ByVal AnswerIndex As Integer) As String
        Get
            If QuestionIndex < 0 Or QuestionIndex >= QuestionInfo.oQuestions.Count Then Return Nothing
            Try
                Return QuestionInfo.oQuestions(QuestionIndex).Answers.Values(AnswerIndex).AnswerHTML
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
End Class
