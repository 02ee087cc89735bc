' Hosts a web browser control that loads a TinyMCE-based HTML page for editing a question's text,
' answer choices and matches. Data is pushed into the page through InvokeScript after each load
' completes. The page queues commands that a timer polls through getCommand and dispatches to
' handlers that change the model. Saving reads back only the parts the page flags as changed. Each
' changed part has its equation frames turned into PNG files and its image paths made relative, is
' stored as HTML and plain text, and has its unreferenced files pruned. The control also acts as
' OLE client site and service provider, supplying a security manager that lets the editor's own
' local pages run under an allowing policy.
Imports System.Runtime.InteropServices ' DllImport
Imports System.Web

Imports TTReports
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Lorvonia.TTSessionLibrary

<ComVisible(True)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class TTHTMLEditor
    Implements IServiceProvider, _
               iOLEClientSite, _
               IInternetSecurityManager


    ''' <summary>
    ''' Raised after every add, delete or move of an answer or match issued from the page, even when
    ''' a delete or move finds no matching item.
    ''' </summary>
    Public Event AnswersChanged()
    ''' <summary>
    ''' Raised by SaveQuestionChanges only when at least one part's HTML was stored back.
    ''' </summary>
    Public Event QuestionTextChanged()
    ''' <summary>
    ''' Fires at the end of each load pass, including a pass where filling the page threw.
    ''' </summary>
    Public Event QuestionLoaded()
    ''' <summary>
    ''' Fires for the key presses trapped in oBrowser_PreviewKeyDown.
    ''' </summary>
    Public Event CloseMe()


    Private _question As ITTQuestion

    ''' <summary>
    ''' Load guard holding a Boolean: set True when the editor page is filled, and reset by
    ''' SetQuestion and tmrRefreshCatch_Tick, so each navigation fills the page once.
    ''' </summary>
    Private _questionIsLoaded As Object = False
    Private _isSessionEditor As Boolean = False

    Private Const IMAGES_DIRECTORY_NAME As String = "images"
    ''' <summary>
    ''' Returned from the security manager members to tell the browser to apply its own default
    ''' handling.
    ''' </summary>
    Private Const INET_E_DEFAULT_ACTION As Long = &H800C0011
    Private Const S_OK As Long = &H0
    Private Const E_NOTIMPL As Integer = &H80004001

    ''' <summary>
    ''' When True, drag and drop is off, matches are locked, and no add-match row is offered. Answer
    ''' rows stay editable and the add-answer row is hidden only when the session also has versions.
    ''' Must be set before the page finishes loading, because filling reads it.
    ''' </summary>
    Property IsSessionEditor() As Boolean
        Get
            Return _isSessionEditor
        End Get
        Set(ByVal value As Boolean)
            _isSessionEditor = value
        End Set
    End Property


    Public Sub New()

        InitializeComponent()
        ' Must follow InitializeComponent, since it needs oBrowser to exist.
        UpdateInterfaces()
    End Sub

    Public Sub SetQuestion(ByVal question As ITTQuestion)
        ' Polling stays off until the new page completes, so getCommand is never called on a page
        ' that is still loading or belongs to the previous question.
        timerEventChecker.Enabled = False
        _questionIsLoaded = False
        _question = question
        ' Filling continues asynchronously in oBrowser_DocumentCompleted.
        oBrowser.Navigate(Application.StartupPath + "/TinyMCE/turning/htmlEditor.html")
    End Sub

    Private Sub UpdateInterfaces()

        ' Registering this control as the browser's OLE client site is what lets the browser call
        ' QueryService and obtain the security manager below. ObjectForScripting exposes this
        ' COM-visible control to the page's script.
        If TypeOf Me.oBrowser.ActiveXInstance Is iOLEObject Then
            Dim oOLEObject As iOLEObject = DirectCast(Me.oBrowser.ActiveXInstance, iOLEObject)
            If TypeOf Me Is iOLEClientSite Then
                oOLEObject.SetClientSite(Me)
                Me.oBrowser.ObjectForScripting = Me
            End If
        End If
    End Sub

    Private Sub TTHTMLEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A dropped file cannot replace the editor page, and the page shows no built-in browser
        ' context menu.
        oBrowser.AllowWebBrowserDrop = False
        oBrowser.IsWebBrowserContextMenuEnabled = False
        oBrowser.ObjectForScripting = Me

    End Sub

    Private Sub oBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles oBrowser.DocumentCompleted

        If Not oBrowser.Document.Encoding = "UTF-8" Then oBrowser.Document.Encoding = "UTF-8"

        ' A completed load makes the refresh fallback unnecessary, so its pending timer is
        ' cancelled.
        tmrRefreshCatch.Stop()

        ' Continue only on the first completion of htmlEditor.html. Completions for about:blank
        ' from Close, for other pages, and repeats after loading all exit here.
        If Not (Not _questionIsLoaded AndAlso System.IO.Path.GetFileName(e.Url.ToString()) = "htmlEditor.html") Then
            Exit Sub
        End If

        Try
            _questionIsLoaded = True
            Dim sLanguage As String = System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
            ' Only en, fr, de and es pass through unchanged; any other UI language, such as "it",
            ' falls back to "en" for initTinyMCE.
            Select Case sLanguage
                Case "en"
                Case "fr"
                Case "de"
                Case "es"
                Case Else
                    sLanguage = "en"
            End Select
            ' initTinyMCE must run first, because the later calls fill the editor it creates:
            ' labels, then fonts, then content.
            oBrowser.Document.InvokeScript("initTinyMCE", New Object() {sLanguage})
            SetDefaultText()
            SetFonts()
            WriteQuestion()
        Catch ex As Exception
        End Try

        ' Polling and QuestionLoaded still happen if filling threw, because the exception is
        ' swallowed above.
        timerEventChecker.Enabled = True
        RaiseEvent QuestionLoaded()

    End Sub

    Private Sub SetDefaultText()
        oBrowser.Document.InvokeScript("setDefaultAnswerText", New Object() {My.Resources.Localization.DefaultAnswerText})
        oBrowser.Document.InvokeScript("setDefaultMatchText", New Object() {My.Resources.Localization.DefaultMatchText})
        oBrowser.Document.InvokeScript("setAddNewAnswerText", New Object() {My.Resources.Localization.AddNewAnswerText})
        oBrowser.Document.InvokeScript("setAddNewMatchText", New Object() {My.Resources.Localization.AddNewMatchText})
    End Sub

    Private Sub SetFonts()
        ' Font names are lowercased and sizes are sent as CSS pixels; for example, a
        ' QuestionFontSize of 24 becomes "24px".
        oBrowser.Document.InvokeScript("setDefaultQuestionFontFamily", New Object() {_question.Base.Parent.Template.QuestionFont.ToLower()})
        oBrowser.Document.InvokeScript("setDefaultQuestionFontSize", New Object() {_question.Base.Parent.Template.QuestionFontSize.ToString() + "px"})
        oBrowser.Document.InvokeScript("setDefaultAnswerFontFamily", New Object() {_question.Base.Parent.Template.AnswerFont.ToLower()})
        oBrowser.Document.InvokeScript("setDefaultAnswerFontSize", New Object() {_question.Base.Parent.Template.AnswerFontSize.ToString() + "px"})
    End Sub

    Private Sub timerEventChecker_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerEventChecker.Tick
        ' The timer is off while a command runs because InsertImage and DisplayMessage open modal
        ' dialogs. Their message loop would otherwise deliver further ticks and re-enter
        ' HandleCommand.
        timerEventChecker.Enabled = False
        HandleCommand()
        timerEventChecker.Enabled = True
    End Sub

    ''' <summary>
    ''' The page queues one command string, made of a name and arguments joined by ';'. An empty or
    ''' null result means nothing is pending. For example, "MoveAnswer;&lt;id&gt;;2" moves answer
    ''' &lt;id&gt; to index 2.
    ''' </summary>
    Private Sub HandleCommand()

        'check if we have a command
        Dim command As String = CStr(oBrowser.Document.InvokeScript("getCommand"))
        If String.IsNullOrEmpty(command) Then
            Return
        End If

        'we have a command.  let's handle it.
        Dim commandArgs As String() = command.Split(";"c)
        Dim sCommandName As String = commandArgs(0)

        If Not String.IsNullOrEmpty(sCommandName) Then
            ' Unknown names are ignored. Because the string is split on every ';', an argument
            ' cannot contain one: "DisplayMessage;a;b" shows only "a".
            Select Case sCommandName
                Case "InsertImage"
                    InsertImage(CType(commandArgs(1), Integer), commandArgs(2))
                Case "AddAnswer"
                    Me.AddAnswer()
                Case "DeleteAnswer"
                    Me.DeleteAnswer(commandArgs(1))
                Case "MoveAnswer"
                    Me.MoveAnswer(commandArgs(1), CType(commandArgs(2), Integer))
                Case "AddMatch"
                    Me.AddMatch()
                Case "DeleteMatch"
                    Me.DeleteMatch(CType(commandArgs(1), Integer))
                Case "SaveQuestion"
                    Me.SaveQuestionChanges()
                Case "DisplayMessage"
                    DisplayMessage(commandArgs(1))
            End Select
        End If
    End Sub

    Private Sub WriteQuestion()
        AddQuestion()
        ' Matching questions count as multiple choice here, so they get answer choices first and
        ' then matches.
        If _question.TPQuestionType = TTQuestionType.MultiResponse _
        OrElse _question.TPQuestionType = TTQuestionType.SingleResponse _
        OrElse _question.TPQuestionType = TTQuestionType.Matching Then AddAnswerChoices(CType(_question, ITTMultiChoiceQuestion))
        If _question.TPQuestionType = TTQuestionType.Matching Then AddMatches(CType(_question, ITTMultiChoiceQuestion))
        oBrowser.Invalidate()
    End Sub

    Private Sub AddQuestion()
        ' The second argument is True when the first is plain Text and False when it is stored
        ' HTML with full image paths. HTML is used whenever it is non-empty.
        Dim newQuestionArgs(1) As Object
        If _question.HTML <> "" Then
            newQuestionArgs(0) = _question.HTMLWithFullImagePaths
            newQuestionArgs(1) = False
        Else
            newQuestionArgs(0) = _question.Text
            newQuestionArgs(1) = True
        End If
        oBrowser.Document.InvokeScript("myLoadQuestion", newQuestionArgs)
    End Sub

    Private Sub AddAnswerChoices(ByVal question As Object)
        Dim multipleChoice As MultiChoiceQuestion = CType(question.Base, MultiChoiceQuestion)

        ' True/false questions get no answer rows in the page.
        If multipleChoice.TrueFalse Then
            Return
        End If

        oBrowser.Document.InvokeScript("setBulletStyle", New Object() {multipleChoice.BulletStyle})
        oBrowser.Document.InvokeScript("toggleDragDrop", New Object() {Not Me._isSessionEditor})

        Dim answer As TTAnswer
        Dim answerArgs As Object() = New Object(3) {}

        ' For the two alphabetic bullet styles the limit is one lower. For example,
        ' HighestResponse 4 keeps indexes 0 to 4 editable with NUMERIC, but only 0 to 3 with
        ' ALPHA_UPPER.
        Dim highestResponse As Integer = multipleChoice.HighestResponse
        If multipleChoice.BulletStyle = TTBulletStyle.ALPHA_UPPER OrElse multipleChoice.BulletStyle = TTBulletStyle.ALPHA_LOWER Then
            highestResponse -= 1
        End If

        Dim disableEditing As Boolean = False
        For i As Integer = 0 To question.AnswerCount - 1
            answer = question.Answers(i)
            ' Answers are identified to the page by ID string, which commands such as
            ' DeleteAnswer, MoveAnswer and InsertImage send back.
            answerArgs(0) = answer.ID.ToString()
            If answer.HTML <> "" Then
                answerArgs(1) = answer.HTMLWithFullImagePaths
                answerArgs(2) = False
            Else
                answerArgs(1) = answer.Text
                answerArgs(2) = True
            End If

            'unless this answer is part of the original question, or part of the original min-max values
            ' , don't let the user edit it
            If Me._isSessionEditor AndAlso DirectCast(question.Parent, ITTQuestionList).BaseSession.HasVersions OrElse i <= highestResponse Then
                disableEditing = False
            Else
                disableEditing = True
            End If

            answerArgs(3) = disableEditing

            oBrowser.Document.InvokeScript("myLoadAnswer", answerArgs)
        Next

        ' The add-answer row appears unless this is a session editor of a versioned session, which
        ' is the same case where every row stays editable.
        If Not Me._isSessionEditor OrElse Not DirectCast(question.Parent, ITTQuestionList).BaseSession.HasVersions Then
            oBrowser.Document.InvokeScript("myAddAnswerTemplate")
        End If

    End Sub

    Private Sub AddMatches(ByVal question As Object)

        Dim matching As MatchingQuestion = CType(question.Base, MatchingQuestion)

        oBrowser.Document.InvokeScript("showMatches")
        oBrowser.Document.InvokeScript("setMatchBulletStyle", New Object() {GetMatchBulletStyle()})

        Dim match As MatchingQuestion.MatchAnswer = Nothing
        Dim matchArgs As Object() = New Object(3) {}
        Dim i As Integer
        For i = 0 To matching.MatchCount - 1
            match = matching.Match(i)
            ' Matches are keyed by index rather than ID, which is what DeleteMatch and InsertImage
            ' expect back.
            matchArgs(0) = i
            If match.HTML <> "" Then
                matchArgs(1) = match.HTMLWithFullImagePaths
                matchArgs(2) = False
            Else
                matchArgs(1) = match.Text
                matchArgs(2) = True
            End If
            ' Matches are editable only outside the session editor.
            matchArgs(3) = Not _isSessionEditor
            oBrowser.Document.InvokeScript("myLoadMatch", matchArgs)
        Next

        If Not _isSessionEditor Then
            oBrowser.Document.InvokeScript("myAddMatchTemplate")
        End If

    End Sub

    ''' <summary>
    ''' Picks a contrasting match style from the answer style: NUMERIC_ZERO or ROMAN_UPPER gives
    ''' NUMERIC, NUMERIC or ALPHA_UPPER gives ROMAN_UPPER, and any other style keeps the NUMERIC
    ''' default.
    ''' </summary>
    Private Function GetMatchBulletStyle() As TTBulletStyle
        Dim matchBulletStyle As TTBulletStyle = TTBulletStyle.NUMERIC

        Dim matching As MatchingQuestion = CType(_question.Base, MatchingQuestion)
        If matching.BulletStyle = TTBulletStyle.NUMERIC_ZERO OrElse matching.BulletStyle = TTBulletStyle.ROMAN_UPPER Then
            matchBulletStyle = TTBulletStyle.NUMERIC
        ElseIf matching.BulletStyle = TTBulletStyle.NUMERIC OrElse matching.BulletStyle = TTBulletStyle.ALPHA_UPPER Then
            matchBulletStyle = TTBulletStyle.ROMAN_UPPER
        End If
        Return matchBulletStyle
    End Function

    ''' <summary>
    ''' Pushes bullet styles to the already-loaded page without reloading it, using the same rules
    ''' as the load pass.
    ''' </summary>
    Public Sub UpdateBulletStyle()

        If _question.TPQuestionType = TTQuestionType.MultiResponse _
        OrElse _question.TPQuestionType = TTQuestionType.SingleResponse _
        OrElse _question.TPQuestionType = TTQuestionType.Matching Then
            oBrowser.Document.InvokeScript("setBulletStyle", New Object() {CType(_question.Base, MultiChoiceQuestion).BulletStyle})
        End If

        If _question.TPQuestionType = TTQuestionType.Matching Then
            oBrowser.Document.InvokeScript("setMatchBulletStyle", New Object() {GetMatchBulletStyle()})
        End If

    End Sub

    Private Sub AddAnswer()

        Dim multipleChoice As MultiChoiceQuestion = CType(_question.Base, MultiChoiceQuestion)

        Dim answerValueType As TTValueType = TTValueType.Correct
        ' A new answer is marked Correct only when the question has no correct answer yet;
        ' otherwise it gets NoValue.
        If multipleChoice.HasCorrectAnswer(-1) Then
            answerValueType = TTValueType.NoValue
        End If

        Dim newAnswer As TTAnswer = multipleChoice.AddAnswer(My.Resources.Localization.DefaultAnswerText, answerValueType)

        ' The page's newly added row learns the model ID here, so later commands for that row can
        ' find the answer.
        oBrowser.Document.InvokeScript("mySetNewAnswerId", New Object() {newAnswer.ID.ToString()})

        RaiseEvent AnswersChanged()

    End Sub

    Private Sub DeleteAnswer(ByVal answerId As String)
        Dim multipleChoice As MultiChoiceQuestion = CType(_question.Base, MultiChoiceQuestion)
        For Each answer As TTAnswer In multipleChoice.Answers
            If (answer.ID.ToString() = answerId) Then
                ' Leaving the loop right after RemoveAnswer avoids enumerating the collection it
                ' just changed. An ID that matches nothing leaves the answers unchanged.
                multipleChoice.RemoveAnswer(answer)
                Exit For
            End If
        Next
        RaiseEvent AnswersChanged()
    End Sub

    Private Sub MoveAnswer(ByVal answerId As String, ByVal newIndex As Integer)
        ' AnswerCount, Answers and MoveAnswer are late-bound through Object. The answer is found
        ' by ID, and an unknown ID moves nothing.
        Dim question As Object = CType(_question, ITTMultiChoiceQuestion)
        For i As Integer = 0 To question.AnswerCount - 1
            If (question.Answers(i).ID.ToString() = answerId) Then
                question.MoveAnswer(i, newIndex)
                Exit For
            End If
        Next
        RaiseEvent AnswersChanged()
    End Sub

    Private Sub AddMatch()
        Dim matchingQuestion As MatchingQuestion = CType(_question.Base, MatchingQuestion)
        ' The new match is written at index MatchCount - 1 after ResponseLimit is raised. It gets
        ' the default text, empty HTML and the first answer as its pairing.
        matchingQuestion.ResponseLimit += 1
        matchingQuestion.SetMatch(matchingQuestion.MatchCount - 1, My.Resources.Localization.DefaultMatchText, "", matchingQuestion.Answers(0))
        RaiseEvent AnswersChanged()
    End Sub

    Private Sub DeleteMatch(ByVal matchIndex As Integer)
        Dim matchingQuestion As MatchingQuestion = CType(_question.Base, MatchingQuestion)
        ' Indexes past the last match are ignored without raising AnswersChanged.
        If matchIndex > matchingQuestion.MatchCount - 1 Then
            Exit Sub
        End If
        matchingQuestion.DeleteMatch(matchIndex)
        RaiseEvent AnswersChanged()
    End Sub

    Private Sub InsertImage(ByVal divType As Integer, ByVal id As String)
        ' Any exception ends the insert silently, with no message to the user.
        Try
            Dim openFileDialog As New OpenFileDialog
            openFileDialog.Filter = "(*.jpg;*bmp;*png;*.gif;*tif;*ico;*.svg)|*.jpg;*bmp;*png;*.gif;*tif;*ico;*.svg"
            openFileDialog.Multiselect = False
            openFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            openFileDialog.FilterIndex = 0
            openFileDialog.RestoreDirectory = True
            openFileDialog.CheckFileExists = True

            If openFileDialog.ShowDialog = DialogResult.OK Then
                Dim sUserSelectedImagePath As String = openFileDialog.FileName
                Dim sDirectoryPath As String = System.IO.Path.Combine( _
                                                    DirectCast(CObj(_question).Parent, ITTQuestionList).BaseSession.WorkingDirectory, _
                                                    IMAGES_DIRECTORY_NAME)
                If Not System.IO.Directory.Exists(sDirectoryPath) Then
                    System.IO.Directory.CreateDirectory(sDirectoryPath)
                End If

                ' A fresh GUID name with the source extension keeps copies from colliding; for
                ' example, photo.png becomes <guid>.png in the images folder.
                Dim sFileName As String = Guid.NewGuid().ToString() + System.IO.Path.GetExtension(sUserSelectedImagePath)

                Dim sFullPath As String = System.IO.Path.Combine(sDirectoryPath, sFileName)

                Dim sRelativePath As String = System.IO.Path.Combine(IMAGES_DIRECTORY_NAME, sFileName)
                System.IO.File.Copy(sUserSelectedImagePath, sFullPath)

                ' The page shows the image by its full path, while the model records the path
                ' relative to the working directory.
                oBrowser.Document.InvokeScript("insertImage", New Object() {sFullPath})

                ' divType picks the owner: 1 is an answer found by ID, 2 is the match at index
                ' CInt(id), and anything else is the question itself.
                If divType = 1 Then
                    Dim mChoice As MultiChoiceQuestion = CType(_question.Base, MultiChoiceQuestion)
                    For Each oMCAnswer As TTAnswer In mChoice.Answers
                        If oMCAnswer.ID.ToString = id Then
                            oMCAnswer.AddFile(sRelativePath)
                            Exit For
                        End If
                    Next
                ElseIf divType = 2 Then
                    Dim mMatching As MatchingQuestion = CType(_question.Base, MatchingQuestion)
                    mMatching.Match(CInt(id)).AddFile(sRelativePath)
                Else
                    _question.Base.AddFile(sRelativePath)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Function ConvertImagePathsToRelative(ByVal html As String) As String
        Dim imagesFolderUri As New Uri(System.IO.Path.Combine(DirectCast(CObj(_question).Parent, ITTQuestionList).BaseSession.WorkingDirectory, "images\"))

        ' Order matters: the first form contains the local path, so replacing the local path first
        ' would leave a stray backslash before "images/". This first form is also how
        ' ConvertEquationsToImages writes its src.
        html = html.Replace(imagesFolderUri.AbsolutePath.Replace("/", "\"), "images/")
        html = html.Replace(imagesFolderUri.LocalPath, "images/")
        html = html.Replace("file:///" + imagesFolderUri.LocalPath.Replace("\", "/"), "images/")
        html = html.Replace(imagesFolderUri.AbsoluteUri, "images/")

        Return html
    End Function
    
    ''' <summary>
    ''' Replaces each &lt;IFRAME&gt;...&lt;/IFRAME&gt; block that holds MathML with a PNG rendered
    ''' through BELRABEX and saved in the session's images folder. The file is registered through
    ''' attachmentOwner.AddFile, so attachmentOwner must be a question base, an answer or a match. Blocks without MathML,
    ''' and blocks whose rendering or write fails, are removed. The tags are matched
    ''' case-sensitively in upper case. This must run before ConvertImagePathsToRelative, which
    ''' rewrites the src written here.
    ''' </summary>
    Private Function ConvertEquationsToImages(ByVal html As String, ByVal attachmentOwner As Object) As String
        ' The search always restarts at the beginning because each found block is replaced or
        ' removed. A block with no closing tag ends the loop and stays in the HTML.
        Dim start As Integer = html.IndexOf("<IFRAME")
        Dim locOfEndOfEquationString As Integer = -1
        Dim bOneSetFails As Boolean = False

        While start >= 0

            'Find the end of the current equation string
            locOfEndOfEquationString = html.IndexOf("</IFRAME>", start + 1)

            If locOfEndOfEquationString < 0 Then
                Exit While
            End If

            'Find the beginning of the mathml inside the iframe
            Dim begMath As Integer = html.IndexOf("<math", start, locOfEndOfEquationString - start)

            'Find the end of the mathml inside the iframe
            Dim endMath As Integer = html.IndexOf("</math>", start, locOfEndOfEquationString - start)
            If begMath > 0 AndAlso endMath > 0 Then

                'Found a mathml string in the html
                Dim equationString As String = html.Substring(begMath, endMath - begMath + 7)

                'Convert the Amp hash entity codes to the byte equivalent.
                equationString = equationString.Replace("amp;", "")

                'Generate filename to use for form resource file
                Dim directoryPath As String = System.IO.Path.Combine( _
                                                        DirectCast(CObj(_question).Parent, ITTQuestionList).BaseSession.WorkingDirectory, _
                                                        IMAGES_DIRECTORY_NAME)
                If Not System.IO.Directory.Exists(directoryPath) Then
                    System.IO.Directory.CreateDirectory(directoryPath)
                End If

                Dim imageName As String = PublicMethods.ShowGUID(Guid.NewGuid()) + ".png"

                ' A Uri is used so that AbsolutePath yields the slash form that
                ' ConvertImagePathsToRelative later recognises.
                Dim fullPath As New Uri(System.IO.Path.Combine(directoryPath, imageName))

                Dim relativePath As String = System.IO.Path.Combine(IMAGES_DIRECTORY_NAME, imageName)

                Try

                    'Create png image using the equation string
                    Dim equationServices As com.belrabex.editor.services.PublicServices = New com.belrabex.editor.services.PublicServices()
                    Dim img As Byte() = equationServices.renderPng(equationString, Nothing, New Dictionary(Of String, String), Nothing)


                    'Write the file.
                    IO.File.WriteAllBytes(fullPath.LocalPath, img)

                Catch ex As Exception
                    'something went wrong creating equation onto hard disk.
                    bOneSetFails = True
                End Try

                ' The flag is reset after a failed block, so the next block is tried afresh.
                If Not bOneSetFails Then

                    'Replace equation string text in question html with the newly created image
                    html = html.Replace(html.Substring(start, locOfEndOfEquationString - start + 9), "<img alt='equation' src=" + Chr(34) + fullPath.AbsolutePath.Replace("/", "\") + Chr(34) + ">")

                    'The insert equation command creates question or answer attachment(s).  Tell them about the image file here
                    attachmentOwner.AddFile(relativePath)
                Else
                    html = html.Replace(html.Substring(start, locOfEndOfEquationString - start + 9), "")

                    bOneSetFails = False
                End If
            Else

                'the equation was corrupted, remove it from question html
                html = html.Replace(html.Substring(start, locOfEndOfEquationString - start + 9), "")
            End If

            'loop to see if have more equations in html
            start = html.IndexOf("<IFRAME")
        End While
        Return html

    End Function

    ''' <summary>
    ''' For example, "&lt;p&gt;A&amp;nbsp;&amp;amp;&lt;br/&gt;B&lt;img src=x&gt;&lt;/p&gt;" becomes
    ''' "A &amp;", a line break, then "B[IMAGE]".
    ''' </summary>
    Private Function StripHTML(ByVal data As String) As String

        ' Image and break tags are first turned into a marker followed by a dummy "<a" tag, so the
        ' tag stripper removes the leftover attributes while the marker survives. Equation images
        ' go first, so they get [EQUATION] rather than [IMAGE]. CompareMethod.Text makes these
        ' matches case-insensitive.
        data = Replace(data, "<img alt='equation'", "[EQUATION]<a", 1, -1, CompareMethod.Text)
        data = Replace(data, "<img alt=equation", "[EQUATION]<a", 1, -1, CompareMethod.Text)
        data = Replace(data, "<img ", "[IMAGE]<a", 1, -1, CompareMethod.Text)
        data = Replace(data, "<br", vbCrLf & "<a", 1, -1, CompareMethod.Text)

        If data Is Nothing Then Return ""
        ' Replace tags in the data with an empty string
        data = Regex.Replace(data, "<[^<>]+>", "")
        ' Replace &lt; and &gt;
        data = Replace(data, "&lt;", "<")
        ' Entities are decoded only after tags are stripped, so a decoded < or > is not removed as
        ' a tag. &amp; is decoded after &lt; and &gt;, so "&amp;lt;" ends as the text "&lt;".
        data = Replace(data, "&gt;", ">")
        ' Both &apos; and &quot; end as a single quote.
        data = Replace(data, "&apos;", "'")
        ' Replace &amp;
        data = Replace(data, "&amp;", "&")
        ' Replace &quot;
        data = Replace(data, "&quot;", "'")
        ' Replace &nbsp;
        data = Replace(data, "&nbsp;", " ")

        ' Trim leading and trailing white space
        Return Trim(data)

    End Function

    ''' <summary>
    ''' Saving is driven by the page's per-part change flags, so unchanged parts are not read back.
    ''' Nothing happens without a question.
    ''' </summary>
    Public Sub SaveQuestionChanges()
        If IsNothing(_question) Then Return

        Dim modified As Boolean = False

        If UpdateQuestion() Then
            modified = True
        End If

        If _question.TPQuestionType = TTQuestionType.SingleResponse _
        OrElse _question.TPQuestionType = TTQuestionType.MultiResponse _
        OrElse _question.TPQuestionType = TTQuestionType.Matching Then
            ' True/false questions keep their answers untouched, matching AddAnswerChoices, which
            ' never shows them.
            If CType(_question.Base, MultiChoiceQuestion).TrueFalse = False Then
                If UpdateAnswers() Then
                    modified = True
                End If
            End If

            If _question.TPQuestionType = TTQuestionType.Matching Then
                If UpdateMatches() Then
                    modified = True
                End If
            End If
        End If

        If modified Then
            ' The page is told to apply the changes, and listeners are notified, only when some
            ' part was stored.
            oBrowser.Document.InvokeScript("applyHTMLChanges")
            RaiseEvent QuestionTextChanged()
        End If
    End Sub

    Private Function UpdateQuestion() As Boolean
        Dim updated As Boolean = False

        If QuestionHTMLChanged() Then
            Dim sQuestionHtml As String = CStr(oBrowser.Document.InvokeScript("myGetQuestion"))
            ' Equations are converted before paths are made relative, because the relative rewrite
            ' must see the image src written there. CleanUpQuestionImages runs after HTML is
            ' stored, since it searches that HTML.
            sQuestionHtml = ConvertEquationsToImages(sQuestionHtml, _question.Base)
            sQuestionHtml = ConvertImagePathsToRelative(sQuestionHtml)
            _question.HTML = sQuestionHtml
            ' Text keeps a plain-text copy made by StripHTML alongside the HTML.
            _question.Text = StripHTML(sQuestionHtml)

            CleanUpQuestionImages()

            updated = True
        End If
        Return updated
    End Function

    Private Function UpdateAnswers() As Boolean
        Dim updated As Boolean = False
        Dim sAnswerHtml As String
        Dim question As Object = CType(_question, ITTMultiChoiceQuestion)
        Dim answer As TTAnswer = Nothing
        For i As Integer = 0 To question.AnswerCount - 1
            ' The script's untyped result is converted to Boolean by the If.
            If AnswerHTMLChanged(i) Then
                answer = question.Answers(i)
                ' The page returns answers by position, so its order must match the model's
                ' Answers order; MoveAnswer keeps the model in step.
                sAnswerHtml = CStr(oBrowser.Document.InvokeScript("myGetAnswerByIndex", New Object() {i}))
                sAnswerHtml = ConvertEquationsToImages(sAnswerHtml, answer)
                sAnswerHtml = ConvertImagePathsToRelative(sAnswerHtml)
                answer.HTML = sAnswerHtml
                answer.Text = StripHTML(sAnswerHtml)

                CleanUpAnswerImages(question.Answers(i))
                updated = True
            End If
        Next
        Return updated
    End Function

    Private Function UpdateMatches() As Boolean
        Dim updated As Boolean = False
        Dim sMatchHtml As String
        Dim matching As MatchingQuestion = CType(_question.Base, MatchingQuestion)
        Dim match As MatchingQuestion.MatchAnswer = Nothing
        For i As Integer = 0 To matching.MatchCount - 1
            If MatchHTMLChanged(i) Then
                match = matching.Match(i)
                ' Matches are read back by position, just as they were loaded by index.
                sMatchHtml = CStr(oBrowser.Document.InvokeScript("myGetMatchByIndex", New Object() {i}))
                sMatchHtml = ConvertEquationsToImages(sMatchHtml, match)
                sMatchHtml = ConvertImagePathsToRelative(sMatchHtml)
                match.HTML = sMatchHtml
                match.Text = StripHTML(sMatchHtml)

                CleanUpMatchImages(matching.Match(i))
                updated = True
            End If
        Next
        Return updated
    End Function

    Private Function QuestionHTMLChanged() As Boolean
        Return CBool(oBrowser.Document.InvokeScript("questionHTMLChanged"))
    End Function

    Private Function AnswerHTMLChanged(ByVal answerIndex As Integer) As Object
        Return oBrowser.Document.InvokeScript("answerHTMLChanged", New Object() {answerIndex})
    End Function

    Private Function MatchHTMLChanged(ByVal matchIndex As Integer) As Object
        Return oBrowser.Document.InvokeScript("matchHTMLChanged", New Object() {matchIndex})
    End Function

    ''' <summary>
    ''' Files is copied first because DeleteFile changes it during the loop. Any file whose path
    ''' string does not occur in the stored HTML is deleted, for example after an image is removed
    ''' in the editor.
    ''' </summary>
    Private Sub CleanUpQuestionImages()
        Dim existingImages As New List(Of String)
        existingImages.AddRange(_question.Base.Files)
        For Each imagePath As String In existingImages
            If Not _question.HTML.Contains(imagePath) Then
                _question.Base.DeleteFile(imagePath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pruning as CleanUpQuestionImages, for one answer's files.
    ''' </summary>
    Private Sub CleanUpAnswerImages(ByVal answer As TTAnswer)
        Dim existingImages As New List(Of String)
        existingImages.AddRange(answer.Files)
        For Each imagePath As String In existingImages
            If Not answer.HTML.Contains(imagePath) Then
                answer.DeleteFile(imagePath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pruning, for one match's files.
    ''' </summary>
    Private Sub CleanUpMatchImages(ByVal match As MatchingQuestion.MatchAnswer)
        Dim existingImages As New List(Of String)
        existingImages.AddRange(match.Files)
        For Each imagePath As String In existingImages
            If Not match.HTML.Contains(imagePath) Then
                match.DeleteFile(imagePath)
            End If
        Next
    End Sub

    Public Sub Close()
        ' Unloads the editor; the resulting completion is ignored by oBrowser_DocumentCompleted
        ' because the file name differs.
        oBrowser.Navigate("about:blank")
    End Sub

    Private Sub oBrowser_FileDownload(ByVal sender As Object, ByVal e As System.EventArgs) Handles oBrowser.FileDownload
        ' A download reported for the editor page itself starts tmrRefreshCatch. A following
        ' DocumentCompleted stops it; otherwise its tick reruns loading.
        If oBrowser.StatusText.Contains("htmlEditor.html") Then
            tmrRefreshCatch.Start()
        End If
    End Sub

    Private Sub oBrowser_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles oBrowser.PreviewKeyDown
        ' F5, Backspace outside the editor, and Ctrl+L or Ctrl+O raise CloseMe. Modifiers =
        ' Keys.Control matches only Ctrl with no Shift or Alt.
        If e.KeyCode = Keys.F5 Then
            RaiseEvent CloseMe()
        ElseIf e.KeyCode = Keys.Back Then
            If Not oBrowser.Document.InvokeScript("editorHasFocus") Then
                RaiseEvent CloseMe()
            End If
        ElseIf e.Modifiers = Keys.Control Then
            If e.KeyCode = Keys.L OrElse e.KeyCode = Keys.O Then
                RaiseEvent CloseMe()
            End If
        End If
    End Sub

    Private Sub DisplayMessage(ByVal message As String)
        ' Shows text supplied by the page in an OK-only box.
        CYVIRO.TTMsgBox.ShowForm(message, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")

    End Sub

    Private MAX_SIZE_SECURITY_ID As Integer = 512 ' arbitrary
    Private m_SecurityID() As Byte
    Private iSecurityIDSize As Integer = 0

    ''' <summary>
    ''' Every security manager member except MapUrlToZone and ProcessUrlAction returns
    ''' INET_E_DEFAULT_ACTION, leaving those decisions to the browser.
    ''' </summary>
    Public Function GetSecurityID(ByVal pwszUrl As String, _
                                ByVal pbSecurityId As IntPtr, _
                                ByRef pcbSecurityID As UInteger, _
                                ByRef dwReserved As UInteger) _
                                As Integer Implements IInternetSecurityManager.GetSecurityId

        Return INET_E_DEFAULT_ACTION

    End Function

    Public Function GetSiteSecurity(ByVal pSite As IntPtr) As Integer Implements IInternetSecurityManager.GetSiteSecurity

        pSite = IntPtr.Zero

        Return INET_E_DEFAULT_ACTION

    End Function

    Public Function GetZoneMapping(ByVal dwZone As UInteger, _
                                   ByVal ppenumString As System.Runtime.InteropServices.ComTypes. _
                                       IEnumString, _
                                   ByVal dwFlags As UInteger) As Integer Implements _
                                       IInternetSecurityManager.GetZoneMapping

        ppenumString = Nothing
        Return INET_E_DEFAULT_ACTION
    End Function

    Public Function MapUrlToZone(ByVal pwszUrl As String, _
                                 ByVal pdwZone As UInteger, _
                                 ByVal dwFlags As UInteger) As Integer Implements _
                                 IInternetSecurityManager.MapUrlToZone

        ' Only the editor's own pages get custom handling; every other URL gets the browser
        ' default.
        If Not IsEditorUrl(pwszUrl) Then
            Return INET_E_DEFAULT_ACTION
        End If

        pdwZone = 0 ' Allow everything, assign to Local zone

        Return S_OK

    End Function

    Public Function ProcessUrlAction( _
        ByVal pwszUrl As String, _
        ByVal dwAction As UInteger, _
        ByVal pPolicy As IntPtr, _
        ByVal cbPolicy As UInteger, _
        ByVal pContext As IntPtr, _
        ByVal cbContext As UInteger, _
        ByVal dwFlags As UInteger, _
        ByVal dwReserved As UInteger) As Integer Implements IInternetSecurityManager.ProcessUrlAction

        ' Same guard as MapUrlToZone, so policy is overridden only for pages under the editor
        ' folder.
        If Not IsEditorUrl(pwszUrl) Then
            Return INET_E_DEFAULT_ACTION
        End If

        Try
            Dim dwPolicy As URLPOLICY

            Dim fCustomPolicy As Boolean
            ' The incoming policy and context GUID are read only when their buffer sizes are large
            ' enough to hold them.
            fCustomPolicy = (cbPolicy >= Marshal.SizeOf(Size.GetType))

            dwPolicy = CType(IIf(fCustomPolicy, _
                                Marshal.ReadInt32(pPolicy), _
                                URLPOLICY.ALLOW), _
                             URLPOLICY)

            Dim pContextGuid As Object
            Dim fContextGuid As Boolean
            fContextGuid = (cbContext >= Marshal.SizeOf(GetType(Guid)))
            pContextGuid = IIf(fContextGuid, _
                                Marshal.PtrToStructure(pContext, _
                                GetType(Guid)), _
                                     Guid.Empty)

            Dim guidContext As Guid
            guidContext = CType(pContextGuid, Guid)

            ' Whatever was read, ALLOW is written back for editor pages. Any marshalling exception
            ' falls through to the default action.
            dwPolicy = URLPOLICY.ALLOW 'Allow everything for the editor's own pages

            Marshal.WriteInt32(pPolicy, CInt(dwPolicy))

            Return S_OK
        Catch ex As Exception 'fall through to return INET_E_DEFAULT_ACTION
        End Try

        Return INET_E_DEFAULT_ACTION

    End Function

    ''' <summary>
    ''' Accepts only absolute file URIs whose normalized path lies under StartupPath\TinyMCE,
    ''' compared case-insensitively. GetFullPath resolves ".." segments, and the trailing separator
    ''' stops a sibling folder matching: C:\App\TinyMCE\turning\htmlEditor.html passes, while
    ''' C:\App\TinyMCEX\a.html fails.
    ''' </summary>
    Private Function IsEditorUrl(ByVal url As String) As Boolean
        Try
            If String.IsNullOrEmpty(url) Then Return False
            Dim parsed As Uri = Nothing
            If Not Uri.TryCreate(url, UriKind.Absolute, parsed) OrElse Not parsed.IsFile Then Return False
            Dim editorDir As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(Application.StartupPath, "TinyMCE"))
            If Not editorDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                editorDir += System.IO.Path.DirectorySeparatorChar
            End If
            Return System.IO.Path.GetFullPath(parsed.LocalPath).StartsWith(editorDir, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' No custom policies are supplied; the outputs are cleared and the browser default applies.
    ''' </summary>
    Public Function QueryCustomPolicy( _
        ByVal pwszUrl As String, _
        ByRef guidKey As Guid, _
        ByVal ppPolicy As IntPtr, _
        ByVal pcbPolicy As UInteger, _
        ByVal pContext As IntPtr, _
        ByVal cbContext As UInteger, _
        ByVal dwReserved As UInteger) _
        As Integer Implements IInternetSecurityManager.QueryCustomPolicy

        ppPolicy = IntPtr.Zero ' Per MSDN
        pcbPolicy = 0 ' Per MSDN
        Return INET_E_DEFAULT_ACTION
    End Function

    Public Function SetSiteSecurity(ByVal pSite As IntPtr) As Integer Implements IInternetSecurityManager.SetSiteSecurity
        Return INET_E_DEFAULT_ACTION
    End Function

    Public Function SetZoneMapping(ByVal dwZone As UInteger, _
                                    ByVal lpszPattern As String, _
                                    ByVal dwFlags As UInteger) As Integer _
                                    Implements IInternetSecurityManager.SetZoneMapping
        Return INET_E_DEFAULT_ACTION
    End Function

    Public Function QueryService(ByRef guidService As Guid, _
                              ByRef riid As Guid, _
                              ByRef ppvObject As IntPtr) _
                              As <MarshalAs(UnmanagedType.I4)> Integer Implements IServiceProvider.QueryService
        Dim Result As Integer
        Result = -2147467262
        ppvObject = IntPtr.Zero

        ' Only a request for the security manager service gets an interface, which is this
        ' control's. Every other request gets a failure code and a null pointer, so the browser
        ' falls back to its own services.
        If guidService = GetType(IInternetSecurityManager).GUID Then
            ppvObject = Marshal.GetComInterfaceForObject(Me, GetType(IInternetSecurityManager))
            Result = 0
        End If

        Return Result
    End Function

    Public Function GetMoniker(ByVal dwAssign As UInteger, _
                                ByVal dwWhichMoniker As UInteger, _
                                ByVal ppmk As System.Runtime.InteropServices.ComTypes.IMoniker) _
                                As Integer Implements iOLEClientSite.GetMoniker
        ' The client site members return E_NOTIMPL and clear their outputs, except ShowObject,
        ' which reports success.
        ppmk = Nothing
        Return E_NOTIMPL
    End Function

    Public Function OnShowWindow(ByVal fShow As Integer) As Integer Implements iOLEClientSite.OnShowWindow
        Return E_NOTIMPL
    End Function

    Public Function RequestNewObjectLayout() As Integer _
      Implements iOLEClientSite.RequestNewObjectLayout
        Return E_NOTIMPL
    End Function

    Public Function SaveObject() As Integer Implements iOLEClientSite.SaveObject
        Return E_NOTIMPL
    End Function

    Public Function ShowObject() As Integer Implements iOLEClientSite.ShowObject
        Return S_OK
    End Function

    Public Function GetContainer(ByVal ppContainer As iOLEContainer) As Integer Implements iOLEClientSite.GetContainer
        ppContainer = Nothing
        Return E_NOTIMPL
    End Function

    Private Sub tmrRefreshCatch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefreshCatch.Tick
        tmrRefreshCatch.Stop()
        ' Simulates a completion for the current URL: clearing the load guard lets the
        ' DocumentCompleted handler refill the page as if it had just loaded.
        Dim oEventArgs As New WebBrowserDocumentCompletedEventArgs(oBrowser.Url)
        _questionIsLoaded = False
        oBrowser_DocumentCompleted(oBrowser, oEventArgs)
    End Sub

End Class
