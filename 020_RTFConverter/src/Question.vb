' Holds one parsed question: its HTML and text, a property table keyed by short codes such as ANS,
' NAT, STA, OBJ and PTS, and its answers sorted by key. Save turns the question into a question
' element. First it works out the type from the answers and ANS. That step also sets
' TTQuestionType, which later picks which answer block is written. The shared GetImages scanner
' pulls image filenames out of HTML. ProcessImages and SaveImages both replace the oImages list,
' so the contents of ImageList depend on which of them ran last.
Imports System
Imports System.Collections.Generic
Imports System.Xml

Class Question
    Public Enum eQuestionType
        Unknown = 0
        MultiChoice = 1
        ShortAnswer = 2
        Essay = 3
        Matching = 4
        Numeric = 5
    End Enum
    Public QuestionHTML As String
    Public QuestionText As String
    Public QuestionType As String = "Unknown"
    ''' <summary>
    ''' Only GetQuestionTypeString assigns this. Save reads it afterwards, so it is only valid after
    ''' the type attribute has been written.
    ''' </summary>
    Public TTQuestionType As eQuestionType = eQuestionType.Unknown
    Public Identifier As String
    ''' <summary>
    ''' The keys are answer labels; Save looks up the correct one as the upper-cased ANS value plus
    ''' ".", such as "B.". Because the list is sorted, answers are saved in key order.
    ''' </summary>
    Public Answers As New SortedList(Of String, Answer)
    Public Properties As New SortedList(Of String, String)
    Public PreQuestionHTML As String

    Public RubricHTML As String
    Private oImages As List(Of String)
    Public ReadOnly Property ImageList() As List(Of String)
        Get
            Return oImages
        End Get
    End Property
    ''' <summary>
    ''' Collects the images for the question and all its answers, with the "images\" folder prefix.
    ''' Duplicates are kept.
    ''' </summary>
    Public Sub ProcessImages()
        Dim sHTML As String

        Dim oAnswer As Answer
        oImages = New List(Of String)

        For Each sHTML In GetImages(QuestionHTML)
            oImages.Add("images\" & sHTML)
        Next
        For Each oAnswer In Answers.Values

            For Each sHTML In GetImages(oAnswer.AnswerHTML)
                oImages.Add("images\" & sHTML)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Finds single-quoted sources first, then double-quoted ones, so the result is not in document
    ''' order. The match is case-insensitive, and repeated files appear once per occurrence.
    ''' </summary>
    Public Shared Function GetImages(ByVal sHTML As String) As List(Of String)
        Dim oList As New List(Of String)
        Dim iLast As Integer = 1
        Dim iEnd As Integer = -1
        Dim sFilePath As String = ""


        iEnd = InStr(iLast, sHTML, "src='images", CompareMethod.Text)
        While iEnd > 0
            ' InStr is 1-based and Substring is 0-based. Adding 11 (the match length) as a 0-based
            ' start skips the separator after "images". Example: in "src='images/a.png'" the match
            ' is at 1, so iLast=12 and Substring starts at "a". The closing quote is at 18, so the
            ' length is 18-12-1=5, which gives "a.png".
            iLast = iEnd + 11
            iEnd = InStr(iLast, sHTML, "'")
            sFilePath = sHTML.Substring(iLast, iEnd - iLast - 1)
            oList.Add(sFilePath)
            iLast = iEnd
            iEnd = InStr(iLast, sHTML, "src='images", CompareMethod.Text)
        End While


        ' Restarts from the beginning to scan for double-quoted sources.
        iLast = 1
        iEnd = InStr(iLast, sHTML, "src=""images", CompareMethod.Text)
        While iEnd > 0
            iLast = iEnd + 11
            iEnd = InStr(iLast, sHTML, """")
            sFilePath = sHTML.Substring(iLast, iEnd - iLast - 1)
            oList.Add(sFilePath)
            iLast = iEnd
            iEnd = InStr(iLast, sHTML, "src=""images", CompareMethod.Text)
        End While
        Return oList

    End Function

    ''' <summary>
    ''' Non-empty Answers wins outright, regardless of ANS. Otherwise ANS must exist, because the
    ''' SortedList indexer throws KeyNotFoundException for a missing key.
    ''' </summary>
    Private Function GetQuestionTypeString() As String
        Dim strType As String = ""
        If Me.Answers.Count > 0 Then
            TTQuestionType = eQuestionType.MultiChoice
            Return "MultiChoice"
        End If

        strType = Properties("ANS")
        ' Example: "3.5" gives Numeric.
        If IsNumeric(strType) Then
            TTQuestionType = eQuestionType.Numeric
            Return "Numeric"
        End If

        ' From 1 to 16 characters is a short answer; empty text, or text of 17 characters or more,
        ' is an essay. Example: "photosynthesis" has 14 characters, so it is ShortAnswer.
        If strType.Length > 0 AndAlso strType.Length < 17 Then
            TTQuestionType = eQuestionType.ShortAnswer
            Return "ShortAnswer"
        Else
            TTQuestionType = eQuestionType.Essay
            Return "Essay"
        End If

    End Function

    Public Function Save(ByVal oDoc As XmlDocument) As XmlElement

        ' Used to build entire xml structure
        Dim oTopElement As XmlElement = oDoc.CreateElement("question")

        ' Create any other desired XML nodes 
        Dim oElement As XmlElement
        oTopElement.SetAttribute("id", Guid.NewGuid().ToString())
        ' This must come before the type branch below, because the call sets TTQuestionType as a
        ' side effect.
        oTopElement.SetAttribute("type", Me.GetQuestionTypeString())
        oTopElement.SetAttribute("bullettype", "a")
        oTopElement.SetAttribute("groupid", "")
        oTopElement.SetAttribute("correctvalue", "1")
        oTopElement.SetAttribute("incorrectvalue", "0")
        oTopElement.SetAttribute("isimage", "false")
        oTopElement.SetAttribute("multiresponse", "1")
        oTopElement.SetAttribute("complexanswers", "true")
        oElement = oDoc.CreateElement("classification")

        ' NAT takes precedence over STA. OBJ is appended with no separator, so NAT "N1" plus OBJ
        ' "O2" gives "N1O2".
        Dim strStandard As String = ""
        'set standard (i.e. course standard)
        If Me.Properties.ContainsKey("NAT") Then
            strStandard = Me.Properties("NAT")
        ElseIf Me.Properties.ContainsKey("STA") Then
            strStandard = Me.Properties("STA")
        End If
        'set objective
        If Me.Properties.ContainsKey("OBJ") Then
            strStandard += Me.Properties("OBJ")
        End If
        If strStandard <> "" Then
            Dim oSubElement As XmlElement
            oElement = oDoc.CreateElement("standards")
            oSubElement = oDoc.CreateElement("standard")
            oSubElement.SetAttribute("id", Guid.Empty.ToString())
            oSubElement.InnerText = strStandard
            oElement.AppendChild(oSubElement)
            oTopElement.AppendChild(oElement)
        End If

        'set correctvalue (custom)
        If Me.Properties.ContainsKey("PTS") Then
            ' A PTS property replaces the default correctvalue of "1" set above.
            oTopElement.SetAttribute("correctvalue", Me.Properties("PTS"))
        End If

        ' This appends whatever oElement holds at this point: the classification element when no
        ' standard was found, otherwise the standards element.
        oTopElement.AppendChild(oElement)
        oElement = oDoc.CreateElement("questiontext")
        oElement.InnerText = QuestionText
        oTopElement.AppendChild(oElement)
        oElement = oDoc.CreateElement("questionhtml")
        oElement.InnerText = QuestionHTML
        oTopElement.AppendChild(oElement)
        oElement = SaveImages(oDoc)
        oTopElement.AppendChild(oElement)

        If (TTQuestionType = eQuestionType.Essay) Then

        ElseIf (TTQuestionType = eQuestionType.MultiChoice) Then
            Dim sCorrectIndex As String
            If (Properties.ContainsKey("ANS")) Then
                sCorrectIndex = Properties("ANS")
                ' Marking an answer correct changes the Answer object itself, so the flag stays
                ' set after Save. When ANS is missing, no answers element is written. ShortAnswer
                ' and Essay get no answer block.
                If (Answers.ContainsKey(UCase(sCorrectIndex) & ".")) Then
                    Answers(UCase(sCorrectIndex) & ".").IsCorrect = True
                End If
                oElement = SaveAnswers(oDoc)
                oTopElement.AppendChild(oElement)
            End If
        ElseIf (TTQuestionType = eQuestionType.Numeric) Then
            oElement = oDoc.CreateElement("numericanswer")
            ' All four values are the same ANS text, so only that exact value is accepted.
            oElement.SetAttribute("acceptedvalue", Properties("ANS"))
            oElement.SetAttribute("minimumvalue", Properties("ANS"))
            oElement.SetAttribute("maximumvalue", Properties("ANS"))
            oElement.SetAttribute("value", Properties("ANS"))
            oTopElement.AppendChild(oElement)
        End If
        Return oTopElement
    End Function
    Private Function SaveAnswers(ByVal oDoc As XmlDocument) As XmlElement
        Dim oAnswerElement As XmlElement
        Dim oAnswersElement As XmlElement
        Dim oAnswer As Answer

        oAnswersElement = oDoc.CreateElement("answers")
        oAnswersElement.SetAttribute("count", Answers.Count.ToString())
        oAnswersElement.SetAttribute("allimages", "false")
        For Each oAnswer In Answers.Values
            oAnswerElement = oAnswer.Save(oDoc)
            oAnswersElement.AppendChild(oAnswerElement)

        Next
        Return oAnswersElement
    End Function
    Private Function SaveImages(ByVal oDoc As XmlDocument) As XmlElement
        Dim oImagesElement As XmlElement
        Dim oImageElement As XmlElement
        oImagesElement = oDoc.CreateElement("images")
        ' This overwrites oImages with the question's own images only, without the "images\"
        ' prefix, which replaces any list built by ProcessImages.
        oImages = GetImages(QuestionHTML)
        oImagesElement.SetAttribute("count", oImages.Count.ToString())
        For Each sIndex As String In oImages
            oImageElement = oDoc.CreateElement("image")
            oImageElement.SetAttribute("filename", sIndex)
            oImagesElement.AppendChild(oImageElement)
        Next
        Return oImagesElement
    End Function

End Class
