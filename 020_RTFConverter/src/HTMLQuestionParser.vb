' Splits the top-level children of a rendered HTML body into Question objects in
' QuestionInfo.oQuestions. For each question it collects the question's HTML and plain text, its
' lettered answers, its labelled properties such as ANS or PTS, the loose HTML before it, and the
' rubric HTML that follows its answer key. ParseHTML walks the body one element at a time, trying
' ProcessProperties, then IsQuestion, then ProcessAnswers. Partial state is kept in module fields,
' so a label found in one element can take its value from the next. Properties are attached
' through a separate index that advances in document order, not to the question being built. Call
' Reset before parsing another document, because ParseHTML clears neither that index nor a pending
' property label.
Option Explicit On

Module HTMLQuestionParser

#Region "Progress"

    ''' <summary>
    ''' Set by ParseHTML; ReportStatus dereferences it, so ReportStatus cannot run before a parse
    ''' has started.
    ''' </summary>
    Private oWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' The question being assembled; ProcessAnswers adds answers to it and IsPostAnswer reads its
    ''' properties, so both expect it to be set.
    ''' </summary>
    Private oQuestion As Question = Nothing
    ''' <summary>
    ''' Top-level elements that make up the open question's body; they are joined into QuestionHTML
    ''' when the next question starts or the walk ends.
    ''' </summary>
    Private oQuestionElements As New List(Of HtmlElement)
    ''' <summary>
    ''' Loose elements gathered outside any question body; they become the PreQuestionHTML of the
    ''' next question created, or of the last question if none follows.
    ''' </summary>
    Private oPreQuestionElements As New List(Of HtmlElement)
    ''' <summary>
    ''' Elements found after a question's ANS value while ANS is that question's only property; they
    ''' are flushed into that question's RubricHTML.
    ''' </summary>
    Private oPostAnswerElements As New List(Of HtmlElement)
    Public Status As String = ""
    Public Detail As String = ""

    ''' <summary>
    ''' Status and Detail are set before ReportProgress, so the ProgressChanged handler reads the
    ''' text for this step.
    ''' </summary>
    Private Sub ReportStatus(ByVal Progress As Integer, ByVal sStatus As String, Optional ByVal sDetail As String = "")
        Status = sStatus
        Detail = sDetail
        oWorker.ReportProgress(Progress)
    End Sub
#End Region

#Region "Lowercase HTML Tags"
    ''' <summary>
    ''' Lowercases only tag names; attributes and text keep their case. For each "&lt;" it takes the
    ''' text up to the nearer of the next space or "&gt;", then replaces every occurrence of that
    ''' text in the whole string. Example: "&lt;P CLASS=x&gt;Hi&lt;/P&gt;" first turns "&lt;P" into
    ''' "&lt;p", then "&lt;/P" into "&lt;/p", giving "&lt;p CLASS=x&gt;Hi&lt;/p&gt;".
    ''' </summary>
    Function LowerCaseHTMLTags(ByVal sHTML As String) As String
        Dim iStart As Integer = -1
        Dim iFirstSpace As Integer = -1
        Dim iFirstEnd As Integer = 0

        iStart = sHTML.IndexOf("<")
        Do While iStart > -1
            iFirstSpace = sHTML.IndexOf(" ", iStart)
            iFirstEnd = sHTML.IndexOf(">", iStart)

            If iFirstSpace = -1 Then
                iFirstSpace = iFirstEnd
            Else
                If iFirstEnd = -1 Then
                    iFirstSpace = iFirstSpace
                Else
                    If iFirstEnd < iFirstSpace Then
                        iFirstSpace = iFirstEnd
                    End If
                End If
            End If

            sHTML = Replace(sHTML, sHTML.Substring(iStart, iFirstSpace - iStart), LCase(sHTML.Substring(iStart, iFirstSpace - iStart)))

            ' Lowercasing ASCII letters keeps the length, so iFirstSpace still points just past
            ' the tag name in the rewritten string.
            iStart = sHTML.IndexOf("<", iFirstSpace)
        Loop
        Return sHTML
    End Function
#End Region

#Region "Remove End Text"
    ''' <summary>
    ''' Removes from QuestionText the last case-insensitive occurrence of sText that follows a CRLF,
    ''' together with that CRLF, and removes the last occurrence of sText from QuestionHTML. Texts
    ''' shorter than 40 characters are left alone. Only the matched characters go; any text after
    ''' them stays.
    ''' </summary>
    Private Function RemoveEndText(ByVal oQuestion As Question, ByVal sText As String) As Boolean
        If oQuestion.QuestionText.Length < 40 Then Return False

        Dim iPos As Integer = oQuestion.QuestionText.LastIndexOf(vbCrLf & sText, StringComparison.CurrentCultureIgnoreCase)

        If iPos > 0 Then
            oQuestion.QuestionText = oQuestion.QuestionText.Remove(iPos, sText.Length + 2)
            iPos = oQuestion.QuestionHTML.LastIndexOf(sText, StringComparison.CurrentCultureIgnoreCase)
            If iPos > -1 Then oQuestion.QuestionHTML = oQuestion.QuestionHTML.Remove(iPos, sText.Length)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Runs passes until one removes nothing. Each pass trims the text and tries the entries of
    ''' Common.saTrimText in order, stopping at the first that removes something, because removing
    ''' one phrase can expose another for the next pass.
    ''' </summary>
    Public Sub RemoveUnwantedEndText(ByVal oQuestion As Question)
        Dim bTrimmed As Boolean = True

        While bTrimmed
            bTrimmed = False
            oQuestion.QuestionText = oQuestion.QuestionText.Trim
            For i As Integer = 0 To Common.saTrimText.Length - 1
                bTrimmed = RemoveEndText(oQuestion, Common.saTrimText(i))
                If bTrimmed Then Exit For
            Next

        End While
    End Sub

#End Region

#Region "Get PreHTML Between Answer and Parent"
    ''' <summary>
    ''' Returns the part of Parent's HTML that comes before the branch holding Child, plus closing
    ''' tags for every element left open, so question text sharing a container with the answers
    ''' stays with the question. The walk up from Child keeps, as PreChild, the highest ancestor
    ''' below Parent that is not its parent's first child. The result is empty if there is no such
    ''' ancestor, or if the walk reaches BODY without meeting Parent.
    ''' </summary>
    Private Function GetPreHTML(ByVal Parent As HtmlElement, ByVal Child As HtmlElement) As String
        Dim sPre As String = ""
        Dim PreChild As HtmlElement = Nothing
        Dim Node As HtmlElement = Child

        Do While Node.Parent <> Parent AndAlso UCase(Node.Parent.TagName) <> "BODY"
            Node = Node.Parent
            If Node.Parent.FirstChild <> Node Then PreChild = Node
        Loop

        If PreChild Is Nothing OrElse UCase(Node.Parent.TagName) = "BODY" Then Return ""


        ' A fresh GUID id marks PreChild's position in Parent's OuterHtml; this also changes the
        ' id in the live document.
        PreChild.Id = Guid.NewGuid.ToString

        sPre = Parent.OuterHtml
        sPre = sPre.Substring(0, sPre.IndexOf(PreChild.Id))
        ' The id lies inside PreChild's opening tag, so cutting back to the last "<" drops that
        ' tag and everything after it.
        sPre = sPre.Substring(0, sPre.LastIndexOf("<"))

        Node = PreChild.Parent

        ' Closes each ancestor from PreChild's parent up to Parent, then Parent itself, so the
        ' fragment is balanced.
        Do While Node <> Parent
            sPre &= "</" & Node.TagName & ">"
            Node = Node.Parent
        Loop
        sPre &= "</" & Parent.TagName & ">"

        Return sPre
    End Function

#End Region

    ''' <summary>
    ''' Each element is tested first for a property label, then for a question number, then, while a
    ''' question is open, for answer labels. Any other element goes to the question body, the rubric
    ''' list or the pre-question list, depending on bFromQuestionHTML, bFirstQuestion and
    ''' IsPostAnswer. A question is finished (its HTML joined, its text stripped and trimmed) when
    ''' the next question starts; the last one is finished after the loop.
    ''' </summary>
    Public Sub ParseHTML(ByVal Worker As System.ComponentModel.BackgroundWorker, ByVal oBody As HtmlElement)
        Dim oAnswerParent As HtmlElement = Nothing
        Dim bFromQuestionHTML As Boolean
        Dim bFirstQuestion As Boolean
        Dim iIndex As Integer = 0
        Dim iTotal As Integer = 0

        oWorker = Worker 'set local var so we can report status

        ' The count is reported before oQuestions is cleared, so it still reflects the earlier
        ' contents.
        ReportStatus(50, "Extracting Questions", QuestionInfo.oQuestions.Count & " questions found")
        bFirstQuestion = True
        QuestionInfo.oQuestions.Clear()
        iIndex = 0
        iTotal = oBody.Children.Count

        For Each oElement As HtmlElement In oBody.Children
            ' This is raised outside the Try below, so the catch-all does not swallow it and the
            ' cancel reaches the caller.
            If RTFDocumentParser.Cancel Then Throw New Exception("CANCELED")
            iIndex += 1
            ' Maps the loop onto the range 50 to 100. For element 1 of 4, the Double 62.5 is
            ' converted to the Integer parameter, and rounding to even gives 62; the last element
            ' gives 100. With no children the loop never runs, so iTotal is never 0 here.
            ReportStatus(50 + (iIndex / iTotal * 50), "Extracting Questions", QuestionInfo.oQuestions.Count & " questions found")

            Application.DoEvents()

            ' Any exception while handling one element is discarded, and the walk moves on to the
            ' next element with that one only partly handled.
            Try
#Region "Test Properties"
                ' Property labels are tested before question numbers. An element holding one also
                ' ends the question body, so later plain elements no longer join the question
                ' text.
                If ProcessProperties(oElement) Then
                    bFromQuestionHTML = False
                    Continue For
                End If
#End Region
#Region "IsQuestionID"
                ' IsQuestion also strips the number from the element in place, so the OuterHtml
                ' stored below no longer has it.
                If IsQuestion(oElement) Then
                    ' Clears any pending answer label so that it cannot take one of this
                    ' question's elements as its answer.
                    CurrentAnswerKey = ""
                    bFirstQuestion = False

                    ' Finishes the previous question: its body elements, then the part of the
                    ' answer container before the first answer, then lowercased tags, then plain
                    ' text and end trimming.
                    If oQuestion IsNot Nothing Then
                        For Each oQuestionElement As HtmlElement In oQuestionElements
                            oQuestion.QuestionHTML &= oQuestionElement.OuterHtml
                        Next

                        If oAnswerParent IsNot Nothing AndAlso oFirstAnswer IsNot Nothing Then
                            oQuestion.QuestionHTML &= GetPreHTML(oAnswerParent, oFirstAnswer)
                        End If
                        oQuestion.QuestionHTML = LowerCaseHTMLTags(oQuestion.QuestionHTML)
                        oQuestion.QuestionText = Common.StripHTML(oQuestion.QuestionHTML)

                        RemoveUnwantedEndText(oQuestion)

                        oQuestionElements.Clear()
                        oQuestion = Nothing
                    End If

                    ' The question is added to the list as soon as it starts, so AddProperty can
                    ' reach it by index while its content is still being collected.
                    oQuestion = New Question

                    'add prequestion
                    For Each oPreQuestionElement As HtmlElement In oPreQuestionElements
                        oQuestion.PreQuestionHTML &= oPreQuestionElement.OuterHtml
                    Next
                    oPreQuestionElements.Clear()

                    QuestionInfo.oQuestions.Add(oQuestion)
                    oQuestionElements.Add(oElement)

                    bFromQuestionHTML = True

                    ' Cleared so that GetPreHTML for this question only uses an answer container
                    ' found after this point.
                    oAnswerParent = Nothing
                    oFirstAnswer = Nothing
                    Continue For
                End If

#End Region
#Region "Current Question Not Empty"
                If oQuestion IsNot Nothing Then
                    If oFirstAnswer Is Nothing Then
                        ' Until an answer is found, each element is kept as the possible container
                        ' of the first answer. Once ProcessAnswers sets oFirstAnswer, the element
                        ' holding it stays here.
                        oAnswerParent = oElement
                    End If

                    ' The first element with answers ends the question body; later plain elements
                    ' go to the rubric or pre-question lists.
                    If ProcessAnswers(oElement) Then
                        bFromQuestionHTML = False
                        Continue For
                    End If
                    If ProcessProperties(oElement) Then
                        Continue For
                    End If


                    If bFromQuestionHTML Then
                        oQuestionElements.Add(oElement)
                        Continue For
                    Else 'not from Question HTML
                        ' After the body, elements go to the rubric while IsPostAnswer holds. The
                        ' first element that does not qualify writes the rubric into the
                        ' property-target question and switches to collecting pre-question HTML.
                        If Not bFirstQuestion Then
                            If IsPostAnswer Then
                                oPostAnswerElements.Add(oElement)
                            Else
                                bFirstQuestion = True

                                Dim PostAnswerHTML As String = ""
                                For Each PostAnswerElement As HtmlElement In oPostAnswerElements
                                    PostAnswerHTML &= PostAnswerElement.OuterHtml
                                Next

                                If iPropertyQuestionIndex < QuestionInfo.oQuestions.Count Then
                                    QuestionInfo.oQuestions(iPropertyQuestionIndex).RubricHTML = PostAnswerHTML
                                End If

                                oPostAnswerElements.Clear()
                            End If

                        End If
                    End If

                    If bFirstQuestion Then oPreQuestionElements.Add(oElement)
                    Continue For


                End If
#End Region
#Region "Current Question Empty"
                ' Before the first question bFirstQuestion is still True, so elements skip this
                ' block and go to the pre-question list.
                If Not bFirstQuestion Then
                    If IsPostAnswer Then
                        oPostAnswerElements.Add(oElement)
                    Else
                        bFirstQuestion = True

                        Dim PostAnswerHTML As String = ""
                        For Each PostAnswerElement As HtmlElement In oPostAnswerElements
                            PostAnswerHTML &= PostAnswerElement.OuterHtml
                        Next

                        If iPropertyQuestionIndex < QuestionInfo.oQuestions.Count Then
                            QuestionInfo.oQuestions(iPropertyQuestionIndex).RubricHTML = PostAnswerHTML
                        End If
                        oPostAnswerElements.Clear()
                    End If
                End If
                If bFirstQuestion Then oPreQuestionElements.Add(oElement)
#End Region
            Catch ex As Exception
            End Try
        Next

        ' Flushes rubric elements still pending when the body ends, into the question the property
        ' index points at.
        If oPostAnswerElements.Count > 0 AndAlso iPropertyQuestionIndex < QuestionInfo.oQuestions.Count Then
            Dim PostAnswerHTML As String = ""
            For Each PostAnswerElement As HtmlElement In oPostAnswerElements
                PostAnswerHTML &= PostAnswerElement.OuterHtml
            Next
            QuestionInfo.oQuestions(iPropertyQuestionIndex).RubricHTML = PostAnswerHTML
            oPostAnswerElements.Clear()
        End If

#Region "Setup Last Question"
        ' Finishes the last question much as a question boundary does, but without lowercasing
        ' tags. Loose elements collected after it become its PreQuestionHTML.
        If oQuestion IsNot Nothing Then
            For Each oQuestionElement As HtmlElement In oQuestionElements
                oQuestion.QuestionHTML &= oQuestionElement.OuterHtml
            Next

            If oAnswerParent IsNot Nothing AndAlso oFirstAnswer IsNot Nothing Then
                oQuestion.QuestionHTML &= GetPreHTML(oAnswerParent, oFirstAnswer)

            End If
            oQuestionElements.Clear()
            oQuestion.QuestionText = Common.StripHTML(oQuestion.QuestionHTML)
            oQuestionElements.Clear()

            'add prequestion
            For Each oPreQuestionElement As HtmlElement In oPreQuestionElements
                oQuestion.PreQuestionHTML &= oPreQuestionElement.OuterHtml
            Next
            oPreQuestionElements.Clear()

            RemoveUnwantedEndText(oQuestion)
            oQuestion = Nothing
        End If
#End Region

    End Sub

    ''' <summary>
    ''' Clears all module state, including the property index and pending labels that ParseHTML
    ''' leaves in place.
    ''' </summary>
    Public Sub Reset()
        oQuestion = Nothing
        QuestionInfo.oQuestions.Clear()
        iPropertyQuestionIndex = 0
        oQuestionElements.Clear()
        oPostAnswerElements.Clear()
        oPreQuestionElements.Clear()

        CurrentAnswerKey = ""
        CurrentPropertyKey = ""

    End Sub

#Region "Proccess Answers"

    ''' <summary>
    ''' iPropertyQuestionIndex picks the question, moving through the list in document order apart
    ''' from the question being built. A name already present there means a new property block has
    ''' begun, so the index moves on: with ANS and PTS on question 0, the next ANS goes to question
    ''' 1. With no question at the index, a message box is shown and the property is dropped. The
    ''' value "NO ALIGNMENT FOUND" is also dropped, after any advance.
    ''' </summary>
    Private Sub AddProperty(ByVal Name As String, ByVal Data As String)
        If iPropertyQuestionIndex >= QuestionInfo.oQuestions.Count Then
            MsgBox("Got Question Properties but no question!")
            Return
        End If

        If QuestionInfo.oQuestions(iPropertyQuestionIndex).Properties.ContainsKey(Name) Then
            iPropertyQuestionIndex += 1
            If iPropertyQuestionIndex >= QuestionInfo.oQuestions.Count Then
                MsgBox("Got Question Properties but no question!")
                Return
            End If
        End If

        If UCase(Trim(Data)) = "NO ALIGNMENT FOUND" Then
            Return
        End If

        QuestionInfo.oQuestions(iPropertyQuestionIndex).Properties.Add(Name, Data)

    End Sub

#Region "Proccess Properties"
    ''' <summary>
    ''' Property label waiting for its value; set by IsProperty and consumed by the InnerText of the
    ''' next non-P element.
    ''' </summary>
    Private CurrentPropertyKey As String = ""
    ''' <summary>
    ''' Index of the question that receives the next property; only AddProperty advances it, and
    ''' Reset returns it to 0.
    ''' </summary>
    Private iPropertyQuestionIndex As Integer = 0
    ''' <summary>
    ''' A label element sets CurrentPropertyKey. The value is the InnerText of the next element that
    ''' is not a P: this element when a key is pending, or else a later child. P elements are passed
    ''' over, so a value written as &lt;p&gt;&lt;span&gt;2&lt;/span&gt;&lt;/p&gt; is taken from the
    ''' span. Returns True only when a label is found here or below; an element that only supplies a
    ''' value returns False.
    ''' </summary>
    Private Function ProcessProperties(ByVal oParent As HtmlElement) As Boolean
        Dim oChild As HtmlElement
        Dim bReturn As Boolean = False

        If CurrentPropertyKey <> "" Then
            If UCase(oParent.TagName) <> "P" Then
                AddProperty(CurrentPropertyKey, oParent.InnerText)
                CurrentPropertyKey = ""
            End If
        End If

        If Not IsProperty(oParent.InnerText) Then

            For Each oChild In oParent.Children
                If CurrentPropertyKey <> "" AndAlso UCase(oChild.TagName) <> "P" Then
                    AddProperty(CurrentPropertyKey, oChild.InnerText)
                    CurrentPropertyKey = ""
                Else
                    If ProcessProperties(oChild) Then bReturn = True
                End If

            Next
        Else 'is property
            Return True
        End If

        Return bReturn
    End Function
#End Region

    ''' <summary>
    ''' Removes only bare paragraph tags, in upper or lower case; a tag with attributes such as
    ''' &lt;p class=x&gt; remains.
    ''' </summary>
    Private Function CleanAnswer(ByVal sHTML As String) As String
        Dim sClean As String

        sClean = Replace(sHTML, "<p>", "")
        sClean = Replace(sClean, "<P>", "")
        sClean = Replace(sClean, "</p>", "")
        sClean = Replace(sClean, "</P>", "")
        Return sClean

    End Function

    ''' <summary>
    ''' Answer letter waiting for its text; set by IsAnswer and cleared at each new question.
    ''' </summary>
    Private CurrentAnswerKey As String = ""
    ''' <summary>
    ''' First element recognised as an answer label or as answer text for the open question;
    ''' GetPreHTML uses it to cut the question text out of the answer container.
    ''' </summary>
    Private oFirstAnswer As HtmlElement = Nothing
    ''' <summary>
    ''' A label such as "B." sets CurrentAnswerKey, and the InnerHtml of a following element,
    ''' stripped of p tags, becomes that answer. At this level a pending label is only satisfied by
    ''' a non-P element; inside the child loop, the next child of any tag satisfies it. Returns True
    ''' when this element or a descendant is an answer label or the answer text.
    ''' </summary>
    Private Function ProcessAnswers(ByVal oParent As HtmlElement) As Boolean
        Dim oChild As HtmlElement
        Dim bReturn As Boolean = False

        If CurrentAnswerKey <> "" Then
            If UCase(oParent.TagName) <> "P" Then
                'if an answer from previous element is stored, and 
                'this is not a paragraph, save it
                oQuestion.Answers.Add(CurrentAnswerKey, New Answer(CurrentAnswerKey, CleanAnswer(oParent.InnerHtml)))
                CurrentAnswerKey = ""
                If oFirstAnswer Is Nothing Then oFirstAnswer = oParent
                Return True
            End If

        End If

        ' Because of OrElse, IsAnswer is never tested on a P or on an element containing an image,
        ' so their labels are found only in child elements.
        If UCase(oParent.TagName) = "P" OrElse oParent.GetElementsByTagName("img").Count > 0 OrElse Not IsAnswer(oParent.InnerText) Then
            'test all children of non-answer paragraph
            For Each oChild In oParent.Children
                If CurrentAnswerKey <> "" Then
                    oQuestion.Answers.Add(CurrentAnswerKey, New Answer(CurrentAnswerKey, CleanAnswer(oChild.InnerHtml)))
                    CurrentAnswerKey = ""
                Else
                    If ProcessAnswers(oChild) Then bReturn = True
                End If
            Next
        Else 'Answer, get outer html and break
            If oFirstAnswer Is Nothing Then oFirstAnswer = oParent
            Return True
        End If

        Return bReturn
    End Function
#End Region

#Region "IsPostAnswer"
    ''' <summary>
    ''' True while the question at the property index has exactly one property and the open question
    ''' has ANS. That is the state right after an ANS value and before the next property.
    ''' </summary>
    Private ReadOnly Property IsPostAnswer() As Boolean
        Get
            If iPropertyQuestionIndex < QuestionInfo.oQuestions.Count Then
                If QuestionInfo.oQuestions(iPropertyQuestionIndex).Properties.Count = 1 AndAlso oQuestion.Properties.ContainsKey("ANS") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get

    End Property
#End Region

#Region "Regular Expression Matches"
#Region "IsProperty"
    ''' <summary>
    ''' Uppercases the text and removes every colon, then requires an exact match with a key. "Ans:"
    ''' sets CurrentPropertyKey to "ANS", but "ANS: B" does not match.
    ''' </summary>
    Private Function IsProperty(ByVal sText As String) As Boolean
        sText = UCase(sText)

        If sText IsNot Nothing Then sText = sText.Replace(":", "")
        'do quick test
        Select Case sText
            Case "ANS", "PTS", "DIF", "OBJ", "REF", "TOP", "KEY", "NAT", "STA", "MSC", "ID"
            Case Else
                sText = ""
        End Select

        If sText = "" Then Return False

        CurrentPropertyKey = sText
        Return True
    End Function
#End Region

#Region "IsAnswer"
    Private Function IsAnswer(ByVal sText As String) As Boolean
        sText = UCase(sText)
        'do quick test
        Select Case sText
            Case "A.", "B.", "C.", "D.", "E.", "F.", "G.", "H.", "I."
            Case Else
                sText = ""
        End Select

        If sText = "" Then Return False

        CurrentAnswerKey = sText
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Accepts text whose part before the first ".", ")" or "-" is numeric, skipping a leading
    ''' "____". After a ".", a digit in the next position rejects it. So "3. Which" and "____3)
    ''' Which" pass, but "1.5 kg" does not. Any exception, for example from Nothing text or a
    ''' separator before index 4, gives False.
    ''' </summary>
    Private Function IsQuestionID(ByVal sText As String) As Boolean
        Dim iIndex As Integer = 0
        Try

            If sText.StartsWith("____") Then
                iIndex = 4
            End If

            If sText.Contains(".") AndAlso IsNumeric(sText.Substring(iIndex, sText.IndexOf(".") - iIndex)) Then
                If sText.Length > sText.IndexOf(".") + 1 Then
                    If Char.IsNumber(sText.Substring(sText.IndexOf(".") + 1, 1)(0)) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            ElseIf sText.Contains(")") AndAlso IsNumeric(sText.Substring(iIndex, sText.IndexOf(")") - iIndex)) Then
                Return True
            ElseIf sText.Contains("-") AndAlso IsNumeric(sText.Substring(iIndex, sText.IndexOf("-") - iIndex)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Removes the question number from the element in place. It recurses through the children in
    ''' order and stops at the first descendant that stripped a number, deleting that child if only
    ''' whitespace remains, so "&lt;b&gt;12.&lt;/b&gt; Why" loses the whole b element. A node whose
    ''' InnerHtml is exactly "____" is emptied but returns False, so the search goes on to its next
    ''' sibling. Otherwise the node's own InnerHtml is cut up to and including the first ".", ")" or
    ''' "-" when the part before it is numeric.
    ''' </summary>
    Public Function CleanNode(ByVal oNode As HtmlElement) As Boolean
        Dim iChild As Integer = 0
        Dim oChild As HtmlElement

        Do While iChild < oNode.Children.Count
            oChild = oNode.Children(iChild)
            If CleanNode(oChild) Then
                If String.IsNullOrEmpty(Trim(oChild.InnerText)) Then oChild.OuterHtml = ""
                Return True
            End If
            iChild += 1
        Loop

        'check for no text
        If oNode.InnerHtml = "____" Then
            oNode.InnerHtml = ""
            Return False
        End If

        Dim iPos As Integer = 0
        Dim sInner As String = oNode.InnerHtml
        If sInner Is Nothing Then Return False

        Try
            If sInner.Contains(".") AndAlso IsNumeric(sInner.Substring(iPos, sInner.IndexOf(".") - iPos)) Then
                oNode.InnerHtml = sInner.Substring(sInner.IndexOf(".") + 1)
                Return True
            ElseIf sInner.Contains(")") AndAlso IsNumeric(sInner.Substring(iPos, sInner.IndexOf(")") - iPos)) Then
                oNode.InnerHtml = sInner.Substring(sInner.IndexOf(")") + 1)
                Return True
            ElseIf sInner.Contains("-") AndAlso IsNumeric(sInner.Substring(iPos, sInner.IndexOf("-") - iPos)) Then
                oNode.InnerHtml = sInner.Substring(sInner.IndexOf("-") + 1)
                Return True
            End If
        Catch ex As Exception
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Tests the element's text, then follows only the first-child chain downward. At the first
    ''' level whose text passes IsQuestionID, CleanNode strips that element's number and True is
    ''' returned back up the chain.
    ''' </summary>
    Public Function IsQuestion(ByVal oParent As HtmlElement) As Boolean

        If IsQuestionID(oParent.InnerText) Then
            CleanNode(oParent)
            Return True
        End If

        If oParent.Children IsNot Nothing AndAlso oParent.Children.Count > 0 Then

            Dim oChild As HtmlElement = oParent.Children(0)

            If IsQuestion(oChild) Then
                Return True
            End If
        End If

        Return False

    End Function
#End Region


End Module
