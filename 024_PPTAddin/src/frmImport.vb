' Imports a question list file into the open presentation and turns each question into a polling
' slide, while a modal progress form lets the user cancel. ImportQuestionList shows the form, and
' its timer starts Import. Import uses CreateQuestionList to load the file by extension, then
' builds one slide per question and renders the question and answer HTML into the slide's text
' shapes. Rendering goes GenerateXHTML → ParseHtml → ParseXmlNode, which appends text and records
' bold/italic/etc. spans as TextEffect objects that are applied only after all text is in place.
' List bullets are tracked in form-level state that nested lists save and restore.
Imports System.Collections.Generic
Imports System.IO
Imports System.Xml
Imports Ionic.Zip
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports PPTAddin.Common
Imports Sgml
Imports Lorvonia.TTCore
Imports Lorvonia.TTCore.TTImport
Imports Lorvonia.TTSessionLibrary
Imports CYVIRO

Public Class frmImport
    ''' <summary>
    ''' Path of the file to import; it is set by ImportQuestionList before the dialog is shown, and
    ''' Import reads it when the timer fires.
    ''' </summary>
    Private _questionListFile As String
    ''' <summary>
    ''' Set by the Cancel button; Import checks it after each question, so cancelling stops between
    ''' slides rather than partway through one.
    ''' </summary>
    Private _cancel As Boolean = False
    ''' <summary>
    ''' True once Import has finished, so a later click on the button, which now reads Done, closes
    ''' the form.
    ''' </summary>
    Private _done As Boolean = False
    ''' <summary>
    ''' Slide that InsertQuestionImage and InsertAnswerImage add pictures to; Import sets it before
    ''' rendering each question.
    ''' </summary>
    Private _currentSlide As PowerPoint.Slide
    ''' <summary>
    ''' Pending formatting spans for the TextRange being rendered; ParseHtml clears this queue
    ''' before each render and drains it afterwards.
    ''' </summary>
    Private _queue As New Queue(Of TextEffect)()
    ''' <summary>
    ''' False while rendering question text and True while rendering answers, which changes list
    ''' separators from line feeds to spaces so that each answer stays a single paragraph.
    ''' </summary>
    Private _answerHtml As Boolean = False
    Private _currentBullets As String()
    Private _currentBulletIndex As Integer = 0
    ''' <summary>
    ''' Together with _bulletIndex, this forms a parallel pair of saved bullet sets and their next
    ''' positions for enclosing lists; UnsetBullets reads them back in last-in, first-out order.
    ''' </summary>
    Private _bulletQueue As New Queue(Of String())()
    Private _bulletIndex As New Queue(Of Integer)()
    ''' <summary>
    ''' Working folder under the roaming application data folder; the trailing backslash lets file
    ''' names be appended with plain concatenation.
    ''' </summary>
    Private ReadOnly _repositoryWorkingQuestionListPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Repositories\WorkingQuestionList\"

    ''' <summary>
    ''' Formatting span recorded during the HTML walk, with a 1-based Start and a Length relative to
    ''' the TextRange that is later passed to Process.
    ''' </summary>
    Private Class TextEffect
        Private ReadOnly Start As Integer
        Private ReadOnly Length As Integer
        Private ReadOnly Effect As EffectType

        Sub New(startPosition As Integer, charCount As Integer, effectKind As EffectType)
            Start = startPosition
            Length = charCount
            Effect = effectKind
        End Sub

        ''' <summary>
        ''' Selects the span and formats the selection; because it works through the active window's
        ''' selection, the target shape must be on the slide shown in the active window.
        ''' </summary>
        Public Sub Process(range As PowerPoint.TextRange)
            range.Characters(Start, Length).Select()
            Select Case Effect
                Case EffectType.BOLD
                    PPApp.ActiveWindow.Selection.TextRange.Font.Bold = MsoTriState.msoTrue
                Case EffectType.ITALIC
                    PPApp.ActiveWindow.Selection.TextRange.Font.Italic = MsoTriState.msoTrue
                Case EffectType.UNDERLINE
                    PPApp.ActiveWindow.Selection.TextRange.Font.Underline = MsoTriState.msoTrue
                Case EffectType.STRIKETHROUGH
                    ' Strikethrough uses TextFrame2, which indexes the whole shape text, so the
                    ' span is shifted by the range's own start; for example, a range starting at
                    ' character 10 with Start 3 gives position 12. It is skipped on versions up to
                    ' 2003.
                    If PowerPointVersion > POWERPOINT2003 Then
                        PPApp.ActiveWindow.Selection.ShapeRange(1).TextFrame2.TextRange(range.Start + Start - 1, Length).Font.StrikeThrough = MsoTriState.msoTrue
                    End If
                Case EffectType.SUPERSCRIPT
                    PPApp.ActiveWindow.Selection.TextRange.Font.Superscript = MsoTriState.msoTrue
                Case EffectType.SUBSCRIPT
                    PPApp.ActiveWindow.Selection.TextRange.Font.Subscript = MsoTriState.msoTrue
            End Select
        End Sub

        Public Enum EffectType As Integer
            BOLD = 1
            ITALIC = 2
            UNDERLINE = 3
            STRIKETHROUGH = 4
            SUPERSCRIPT = 5
            SUBSCRIPT = 6
        End Enum
    End Class

    ''' <summary>
    ''' Entry point for an import: it returns silently for a missing file, otherwise it shows the
    ''' progress form modally and returns once the import has closed it.
    ''' </summary>
    Public Shared Sub ImportQuestionList(questionListFile As String)
        If Not File.Exists(questionListFile) Then
            Return
        End If

        Dim frm As New frmImport With {.TopMost = True, ._questionListFile = questionListFile}
        frm.ShowDialog()
        frm.Close()
    End Sub

    ''' <summary>
    ''' Loads a question list and picks a loader by the upper-cased text after the last dot. Any
    ''' path that yields Nothing shows an incompatible-file message and returns Nothing; on success
    ''' the name and working folder are normalised.
    ''' </summary>
    Private Function CreateQuestionList(qlistfile As String) As TTSession
        Dim oQList As TTSession = Nothing
        Dim xmlText As String = Nothing
        Dim doc As System.Xml.XmlDocument = Nothing
        Dim workingPath As String = _repositoryWorkingQuestionListPath
        Dim bIsInSessionFile As Boolean = False
        Dim zip As ZipFile = Nothing
        Dim e As ZipEntry = Nothing
        Dim entryStream As MemoryStream = Nothing

        If Not File.Exists(qlistfile) Then
            'The file could not be located.
            TTMsgBox.ShowForm(My.Resources.Localization.FileDNE, MsgBoxStyle.OkOnly, My.Resources.Localization.FileDNETitle, Nothing, "OK")
            Return Nothing
        End If
        Select Case UCase(qlistfile.Substring(qlistfile.LastIndexOf(".")))
            Case ".TPQX"
                'Load the question list using common QuestionList code
                oQList = FileControl.LoadQuestionListFile(qlistfile, workingPath)
            Case ".TQZ"
                ' A damaged archive leaves oQList Nothing, which is reported as an incompatible file.
                Try
                    oQList = LoadQuestionPointFile(qlistfile, workingPath)
                Catch ex As Exception
                End Try
            Case ".TPQ"
                xmlText = File.ReadAllText(qlistfile)
                doc = New XmlDocument()
                Dim tpqIm As TTImportTPQ
                ' A .tpq file is first tried as plain XML. If that parse fails, the file is read
                ' as a zip archive and its TPSession.xml entry is loaded instead, and that choice
                ' later selects the session-aware loader.
                Try
                    doc.LoadXml(xmlText)
                Catch ex As Exception
                    zip = New ZipFile
                    Try
                        zip = ZipFile.Read(qlistfile)
                        For Each e In zip
                            If e.FileName = "TPSession.xml" Then
                                entryStream = New MemoryStream()
                                e.Extract(entryStream)
                                entryStream.Seek(0, SeekOrigin.Begin)
                                Exit For
                            End If
                        Next
                        If Not entryStream Is Nothing Then
                            doc = New System.Xml.XmlDocument
                            doc.Load(entryStream)
                            bIsInSessionFile = True
                            DeleteIfExists(workingPath & "TPSession.xml")
                        End If
                    Catch zipEx As Exception
                        ' Any archive failure leaves the Select with oQList still Nothing, which
                        ' leads to the incompatible-file message below.
                        Exit Select
                    Finally
                        zip.Dispose()
                    End Try
                End Try
                tpqIm = New TTImportTPQ()
                If bIsInSessionFile = True Then
                    oQList = tpqIm.LoadQuestionListXMLFromSession(doc)
                Else
                    oQList = tpqIm.LoadQuestionListXML(doc)
                End If
                oQList.WorkingDirectory = workingPath
            Case ".TKY"
                xmlText = File.ReadAllText(qlistfile)
                doc = New XmlDocument()
                Try
                    doc.LoadXml(xmlText)
                Catch ex As Exception
                End Try

                If Not doc Is Nothing Then
                    Dim tkyIm As New TTImportTKY
                    oQList = tkyIm.LoadAnswerKeyXML(doc, Nothing)
                End If
        End Select

        ' This is the single place where every failed format is reported to the user.
        If oQList Is Nothing Then
            TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.IncompatibleFile, My.Application.Info.ProductName), MsgBoxStyle.OkOnly, "", Nothing, "OK")
            Return Nothing
        End If

        oQList.FileName = qlistfile
        ' The extension is forced to .tpqx whatever the source format, and Name is taken from
        ' PlainFileName.
        oQList.Extension = ".tpqx"
        oQList.Name = oQList.PlainFileName
        oQList.WorkingDirectory = workingPath
        Return oQList
    End Function

    ''' <summary>
    ''' Opens a .tqz zip archive and finds its QuestionData.xml entry. If the root securefile
    ''' element carries the expected type attribute, its inner text is decrypted, parsed as a new
    ''' document and loaded; in every other case the function returns Nothing.
    ''' </summary>
    Private Function LoadQuestionPointFile(qpFile As String, workingPath As String) As TTSession
        Dim tqzIm As New TTImportTQZ
        If Not qpFile.EndsWith(".tqz", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim zip As New ZipFile
        zip = ZipFile.Read(qpFile)
        Dim e As ZipEntry
        Dim entryStream As MemoryStream = Nothing
        Dim oQList As TTSession = Nothing
        ' Only the first entry whose name matches exactly is extracted; the stream is rewound so
        ' that doc.Load reads it from the beginning.
        For Each e In zip
            If e.FileName = "QuestionData.xml" Then
                entryStream = New MemoryStream()
                e.Extract(entryStream)
                entryStream.Seek(0, SeekOrigin.Begin)
                Exit For
            End If
        Next
        Try
            If Not entryStream Is Nothing Then
                Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
                doc.Load(entryStream)
                Dim secureFile As XmlElement = CType(doc.SelectSingleNode("securefile"), XmlElement)
                If Not secureFile Is Nothing Then
                    Dim fileType As String = secureFile.Attributes("type").Value
                    If fileType = "DraleZa Question File" Then
                        doc.LoadXml(tqzIm.DecryptSecureFile(secureFile.InnerText))
                        oQList = tqzIm.LoadQuestionListXML(doc)
                    End If
                End If
                DeleteIfExists(workingPath & "QuestionData.xml")
            End If
        Finally
            ' The archive is disposed whether or not parsing succeeds; CreateQuestionList catches
            ' any exception raised here.
            zip.Dispose()
        End Try
        If Not oQList Is Nothing Then
            oQList.WorkingDirectory = workingPath
        End If
        Return oQList
    End Function

    ''' <summary>
    ''' Runs on the UI thread after the first timer tick. It loads the list, then for each question
    ''' inserts a slide of the matching type and fills in text, images, answers, grid, timer and
    ''' indicator, stopping if the user cancels. The per-question Try skips a question that throws
    ''' and moves on to the next one.
    ''' </summary>
    Private Sub Import()
        Dim ignoredCount As Integer = 0
        Dim questionsImported As Integer = 0
        Dim questionName As String = ""
        Dim tpSlide As TPPollingSlide
        Dim doc As XmlDocument
        Dim shapeNew As PowerPoint.Shape
        Dim fileName As String
        Dim oQList As TTSession = Nothing
        Dim ItemCount As Integer
        Dim SelectShapeName As String = ""

        'Perform error checking on the question list file.
        If Not File.Exists(_questionListFile) Then
            lblImportMessage.Text = My.Resources.Localization.LoadQuestionListDNE
            Application.DoEvents()
            btnCancel.Text = My.Resources.Localization.Done
            _done = True
            Me.Close()
            Exit Sub
        End If
        'Checks inside lo the CreateQuestionList.
        oQList = CreateQuestionList(_questionListFile)
        If oQList Is Nothing Then
            lblImportMessage.Text = My.Resources.Localization.LoadQuestionListFailed
            Application.DoEvents()
            btnCancel.Text = My.Resources.Localization.Done
            _done = True
            Me.Close()
            Exit Sub
        End If
        lblImportMessage.Text = DisplayString(My.Resources.Localization.ImportingQuestionXMsg, oQList.PlainFileName, questionsImported, oQList.QuestionCount)
        Application.DoEvents()

        ' questionsImported is increased before a question is processed, so the label shows the
        ' question currently in progress, for example 3 of 10.
        For Each q As TTQuestion In oQList.Questions
            Try
                questionsImported += 1
                lblImportMessage.Text = DisplayString(My.Resources.Localization.ImportingQuestionXMsg, oQList.PlainFileName, questionsImported, oQList.QuestionCount)
                Application.DoEvents()
                _answerHtml = False
                tpSlide = Nothing

                ' Matching questions get no slide and are only counted, so the closing warning can
                ' report them.
                Select Case q.TPQuestionType
                    Case TTQuestionType.SingleResponse, TTQuestionType.Essay
                        Dim multiChoice = DirectCast(q, MultiChoiceQuestion)
                        If multiChoice.TrueFalse Then
                            tpSlide = TPSlides.InsertTrueFalse(True)
                        ElseIf multiChoice.GroupAssignment Then
                            If multiChoice.Team Then
                                tpSlide = TPSlides.InsertDemographicAssignment(multiChoice.AnswerCount, True, True)
                            Else
                                tpSlide = TPSlides.InsertDemographicAssignment(multiChoice.AnswerCount, False, True)
                            End If
                        Else
                            ' The answer count is passed to InsertMultipleChoice, and the answer
                            ' texts are written into the slide later, in the SingleResponse block.
                            Dim answers(multiChoice.Answers.Count()) As String
                            Dim i As Integer = 0
                            For Each answer In multiChoice.Answers
                                answers(i) = answer.Text
                                i += 1
                            Next
                            tpSlide = TPSlides.InsertMultipleChoice(multiChoice.AnswerCount, "", Nothing, False)
                        End If
                    Case TTQuestionType.ShortAnswer
                        tpSlide = TPSlides.InsertShortAnswer(True)
                    Case TTQuestionType.Numeric
                        tpSlide = TPSlides.InsertNumericResponse(True)
                    Case TTQuestionType.PriorityRanking
                        tpSlide = TPSlides.InsertPriorityRanking(True)
                    Case TTQuestionType.Matching
                        tpSlide = Nothing
                        ignoredCount += 1
                    Case TTQuestionType.Essay
                        tpSlide = TPSlides.InsertEssay(True)
                    Case TTQuestionType.M2M
                        tpSlide = TPSlides.InsertM2M(True)
                    Case TTQuestionType.HotSpot
                        Dim hotSpotQuestion As HotSpotQuestion = CType(q, HotSpotQuestion)
                        ' The hotspot image is resolved against the list's working folder. Only
                        ' rectangles in the first area are drawn as indicators.
                        tpSlide = TPSlides.InsertHotSpot(True, System.IO.Path.Combine(oQList.WorkingDirectory, hotSpotQuestion.Image))
                        If hotSpotQuestion.Areas IsNot Nothing AndAlso hotSpotQuestion.Areas.Count > 0 AndAlso hotSpotQuestion.Areas(0).Shapes.Count > 0 Then
                            For Each areaShape As HotSpotShape In hotSpotQuestion.Areas(0).Shapes
                                If TypeOf areaShape Is HotSpotRectangle Then
                                    Dim indicator As New HotSpotIndicator
                                    indicator.AddHotSpotRectangle(tpSlide, DirectCast(areaShape, HotSpotRectangle))
                                End If
                            Next
                        End If
                End Select
                Me.Focus()
                ' The global edit slide is cleared before rendering; the check further down uses
                ' it to tell whether slide insertion replaced it with its own object.
                TPSlides.g_oCurrentEditTPSlide = Nothing
                If Not tpSlide Is Nothing Then
                    _currentSlide = tpSlide.PowerPointSlide
                    shapeNew = Common.GetShape(tpSlide.PowerPointSlide, "TPQuestion")
                    ' HTML is preferred when present; if the HTML walk throws, the plain text
                    ' replaces whatever was partly written.
                    doc = GenerateXHTML(IIf(q.HTML = "", q.Text, q.HTML))
                    shapeNew.TextFrame.TextRange.Text = ""
                    shapeNew.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
                    Try
                        ParseHtml(doc.GetElementsByTagName("html")(0), shapeNew.TextFrame.TextRange)
                    Catch ex As Exception
                        shapeNew.TextFrame.TextRange.Text = q.Text
                    End Try
                    ' The font shrinks as rendered text grows taller: above 300 gives 24pt, above
                    ' 200 gives 30pt and above 150 gives 36pt. For example, a height of 250 gives
                    ' 30pt, and 150 or less keeps the template size.
                    If shapeNew.TextFrame.TextRange.BoundHeight > 300 Then
                        shapeNew.TextFrame.TextRange.Font.Size = 24
                    ElseIf shapeNew.TextFrame.TextRange.BoundHeight > 200 Then
                        shapeNew.TextFrame.TextRange.Font.Size = 30
                    ElseIf shapeNew.TextFrame.TextRange.BoundHeight > 150 Then
                        shapeNew.TextFrame.TextRange.Font.Size = 36
                    End If

                    Try
                        For Each fileName In q.Files
                            InsertQuestionImage(oQList.WorkingDirectory & fileName)
                        Next
                    Catch ex As Exception
                    End Try
                    ' HTML and file references are cleared only after they have been rendered onto
                    ' the slide, so the question stored by SetQuestion no longer carries them.
                    q.HTML = ""
                    q.ClearFiles()
                    If q.BaseQuestionType = TTQuestionType.SingleResponse Then
                        Dim mc As MultiChoiceQuestion = CType(q, MultiChoiceQuestion)
                        shapeNew = Common.GetShape(tpSlide.PowerPointSlide, "TPAnswers")
                        shapeNew.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
                        shapeNew.TextFrame.TextRange.Text = ""
                        _answerHtml = True
                        For Each a As TTAnswer In mc.Answers
                            If a.HTML = "" Then
                                If a.Text = "" Then
                                    a.Text = My.Resources.Localization.EnterAnswerText
                                End If
                                ' Paragraphs(-1,-1) spans all paragraphs, so Count+1 addresses the
                                ' empty point after the last CRLF; setting its text appends the
                                ' answer as a new paragraph.
                                shapeNew.TextFrame.TextRange.Paragraphs(shapeNew.TextFrame.TextRange.Paragraphs(-1, -1).Count + 1, -1).Text = a.Text
                                shapeNew.TextFrame.TextRange.InsertAfter(Chr(13) & Chr(10))
                            Else
                                doc = GenerateXHTML(a.HTML)
                                Try
                                    ' HTML answers render into the current last paragraph, and
                                    ' appendCrlf ends them with a paragraph break like the
                                    ' plain-text answers.
                                    ParseHtml(doc.ChildNodes.Item(0),
                                              shapeNew.TextFrame.TextRange.Paragraphs(shapeNew.TextFrame.TextRange.Paragraphs(-1, -1).Count, -1), True)
                                Catch ex As Exception
                                End Try
                            End If
                            For Each fileName In a.Files
                                InsertAnswerImage(oQList.WorkingDirectory & fileName)
                            Next
                            a.HTML = ""
                            a.ClearFiles()
                        Next
                        tpSlide.SetBulletStyle(mc.BulletStyle)

                        ' When the chart's Type tag is 2, sizes drop from 30pt at 5 answers down
                        ' to 15pt at 9 or 10. Otherwise only 8 to 10 answers shrink, with line
                        ' spacing also reduced; for example, 9 answers give 30pt at 0.8 of the
                        ' spacing.
                        If tpSlide.PowerPointSlide.Shapes.Item("TPChart").Tags.Item("Type") = 2 Then
                            Select Case mc.AnswerCount
                                Case 5
                                    shapeNew.TextFrame.TextRange.Font.Size = 30
                                Case 6
                                    shapeNew.TextFrame.TextRange.Font.Size = 26
                                Case 7
                                    shapeNew.TextFrame.TextRange.Font.Size = 22
                                Case 8
                                    shapeNew.TextFrame.TextRange.Font.Size = 18
                                Case 9
                                    shapeNew.TextFrame.TextRange.Font.Size = 15
                                Case 10
                                    shapeNew.TextFrame.TextRange.Font.Size = 15
                            End Select
                        Else
                            Select Case mc.AnswerCount
                                Case 8
                                    shapeNew.TextFrame.TextRange.Font.Size = 32
                                    shapeNew.TextFrame.TextRange.ParagraphFormat.SpaceWithin *= 0.9
                                Case 9
                                    shapeNew.TextFrame.TextRange.Font.Size = 30
                                    shapeNew.TextFrame.TextRange.ParagraphFormat.SpaceWithin *= 0.8
                                Case 10
                                    shapeNew.TextFrame.TextRange.Font.Size = 27
                                    shapeNew.TextFrame.TextRange.ParagraphFormat.SpaceWithin *= 0.8
                            End Select
                        End If
                    End If
                    ' If inserting the slide set a global edit-slide object for this same
                    ' PowerPoint slide, that object is used instead, so later updates go through
                    ' the instance the add-in is tracking.
                    If Not TPSlides.g_oCurrentEditTPSlide Is Nothing AndAlso tpSlide.PowerPointSlide Is TPSlides.g_oCurrentEditTPSlide.PowerPointSlide Then tpSlide = TPSlides.g_oCurrentEditTPSlide
                    tpSlide.SetQuestion(q)
                    Select Case q.ResponseGrid
                        Case TTQuestion.TTResponseGrid.NONRESPONSE
                            tpSlide.AddGrid(tpSlide.SlideType, TPPollingSlide.TpGridType.NON_RESPONSE_GRID)
                        Case TTQuestion.TTResponseGrid.RESPONSE
                            tpSlide.AddGrid(tpSlide.SlideType, TPPollingSlide.TpGridType.RESPONSE_GRID)
                        Case TTQuestion.TTResponseGrid.TABLE
                            tpSlide.AddGrid(tpSlide.SlideType, TPPollingSlide.TpGridType.RESPONSE_TABLE)
                    End Select
                    If q.CountdownTimer Then
                        ' A zero countdown time is raised to 1 before the timer is added. When the
                        ' user setting is NONE, a square timer is used.
                        If q.CountdownTime = 0 Then
                            q.CountdownTime = 1
                        End If
                        Dim ctimer As TPCountdownTimer
                        If g_oSettings.CountdownTimer = TPCountdownTimer.TpCountdownType.NONE Then
                            ctimer = tpSlide.AddCountdownTimer(tpSlide.SlideType, TPCountdownTimer.TpCountdownType.SQUARE)
                        Else
                            ctimer = tpSlide.AddCountdownTimer(tpSlide.SlideType, g_oSettings.CountdownTimer)
                        End If
                        ctimer.SetTime(tpSlide.PowerPointSlide, q.CountdownTime)
                        TPCountdownTimer.ClearCountdownSound(tpSlide.PowerPointSlide)
                    End If
                    If q.UseCorrectAnswerIndicator Then
                        tpSlide.AddCorrectAnswerIndicator(tpSlide.SlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.CHECKMARK)
                    End If
                    ' For a read-only list, the slide is tagged with its shape count and the names
                    ' of all its shapes joined by line feeds, for example three shapes give "A" LF
                    ' "B" LF "C".
                    If oQList.IsReadOnly Then
                        'Setting This Question as IsReadonly
                        q.IsReadOnly = True
                        tpSlide.PowerPointSlide.Tags.Add("IsReadOnly", "True")
                        tpSlide.PowerPointSlide.Tags.Add("ReadOnlyShapeCount", tpSlide.PowerPointSlide.Shapes.Count)
                        For ItemCount = 1 To tpSlide.PowerPointSlide.Shapes.Count
                            If (ItemCount = 1) Then
                                SelectShapeName = tpSlide.PowerPointSlide.Shapes(ItemCount).Name
                            Else
                                SelectShapeName = SelectShapeName & vbLf & tpSlide.PowerPointSlide.Shapes(ItemCount).Name
                            End If
                        Next
                        tpSlide.PowerPointSlide.Tags.Add("ReadOnlyShapes", SelectShapeName)
                    End If
                    ' SetQuestion runs again after the grid, timer and read-only changes, then the
                    ' question object is forced to update; the global edit slide is cleared around
                    ' that call so it does not point to this slide.
                    tpSlide.SetQuestion(q)
                    TPSlides.g_oCurrentEditTPSlide = Nothing
                    tpSlide.ForceUpdateQuestionObject()
                    TPSlides.g_oCurrentEditTPSlide = Nothing
                End If
                ' Cancel takes effect here, after the current slide is complete.
                If _cancel Then
                    Me.Close()
                    Exit Sub
                Else
                    Me.Focus()
                End If
            Catch ex As Exception
            End Try
        Next
        lblImportMessage.Text = DisplayString(My.Resources.Localization.BuildingSlideXMsg, My.Application.Info.ProductName, questionsImported, oQList.QuestionCount)
        Application.DoEvents()
        ' Names longer than 20 characters are cut to 17 plus "...", exactly 20. When matching
        ' questions were skipped, the form stays open with the warning until the user presses
        ' Done.
        If ignoredCount > 0 Then
            questionName = oQList.PlainFileName
            If questionName.Length > 20 Then questionName = questionName.Substring(0, 17) & "..."
            lblImportMessage.Text = DisplayString(My.Resources.Localization.ImportingMatchingQuestionWarning, questionName)
            Application.DoEvents()
            btnCancel.Text = My.Resources.Localization.Done
            _done = True
        Else
            _done = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Turns the escaped markup of a text node into plain text, for example "a &amp;amp; b" becomes
    ''' "a &amp; b". Fragment conformance allows input with no root element, and empty input returns
    ''' an empty string without creating a reader.
    ''' </summary>
    Public Function DecodeXml(s As String) As String

        Dim buf As String = ""

        Dim readerSettings As New System.Xml.XmlReaderSettings()

        If Len(s) = 0 Then
            Return ""
        End If

        readerSettings.ConformanceLevel = System.Xml.ConformanceLevel.Fragment

        Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(s), readerSettings)
            reader.MoveToContent() 'The XmlReader moves forward to the ReadString method, and then the ReadString method moves forward to the next child content. It returns the string and the XmlReader stops prior to the new child content. Therefore, call MoveToContent method without calling Read method.
            buf = reader.ReadString()
        End Using

        Return buf
    End Function

    ''' <summary>
    ''' The filter lists .tpqx, .tpq and .tqz files; .tky is handled by CreateQuestionList but is
    ''' not offered here.
    ''' </summary>
    Public Shared Sub BrowseForQuestionList()
        Dim open As New OpenFileDialog()
        open.Filter = My.Resources.Localization.QuestionListFilter & "|*.tpqx;*.tpq;*.tqz"
        If open.ShowDialog() = DialogResult.OK Then
            ImportQuestionList(open.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Repairs loose HTML into an XmlDocument through SgmlReader. The wrapping div gives the
    ''' fragment a single root, lower-case folding makes the tag names match the Select Case labels
    ''' in ParseXmlNode, and preserved whitespace keeps the spaces between inline elements. Setting
    ''' XmlResolver to Nothing stops the load from resolving external resources.
    ''' </summary>
    Private Function GenerateXHTML(htmlText As String) As XmlDocument
        Dim reader As SgmlReader = New SgmlReader()
        reader.DocType = "HTML"
        reader.WhitespaceHandling = WhitespaceHandling.All
        reader.CaseFolding = CaseFolding.ToLower
        reader.InputStream = New StringReader("<div>" & htmlText & "</div>")

        Dim doc As XmlDocument = New XmlDocument()
        doc.PreserveWhitespace = True
        doc.XmlResolver = Nothing
        ' Use SgmlReader as an Xml Parser
        doc.Load(reader)
        Return (doc)
    End Function

    Private Sub ParseChildNodes(xmlNode As Xml.XmlNode, range As PowerPoint.TextRange)
        For Each node As Xml.XmlNode In xmlNode.ChildNodes
            ParseXmlNode(node, range)
        Next
    End Sub

    ''' <summary>
    ''' Turns inline CSS into walk state: text-decoration wraps the node's children in u or
    ''' strikethrough elements, and list-style-type swaps the current bullet set. For example,
    ''' "text-decoration: underline" produces a u wrapper. Nodes without children or without a style
    ''' attribute are left unchanged.
    ''' </summary>
    Private Sub ParseStyleAttribute(xmlNode As XmlNode)
        If xmlNode.ChildNodes.Count <= 0 Then
            Return
        End If

        If xmlNode.Attributes("style") Is Nothing Then
            Return
        End If

        Dim styles = Split(xmlNode.Attributes("style").InnerText, ";")
        For Each style In styles
            Dim params = Split(style, ":")
            Dim param As String = Trim(params(0))
            If params.Length > 1 Then
                params = Split(params(1), ",")
                For Each value In params
                    Select Case LCase(param)
                        Case "text-decoration"
                            Select Case LCase(Trim(value))
                                Case "underline"
                                    CreateSubNode(xmlNode, "u")
                                Case "line-through"
                                    CreateSubNode(xmlNode, "strikethrough")
                            End Select
                        Case "list-style-type"
                            Select Case LCase(Trim(value))
                                Case "lower-alpha"
                                    ' For lower-alpha, the bullet set that the list already pushed
                                    ' is dropped first, so the letters replace it instead of being
                                    ' stacked on it.
                                    UnsetBullets()
                                    SetBullets(New String(9) {"a.", "b.", "c.", "d.", "e.", "f.", "g.", "h.", "i.", "j."})
                                Case "upper-alpha"
                                    SetBullets(New String(9) {"A.", "B.", "C.", "D.", "E.", "F.", "G.", "H.", "I.", "J."})
                                Case "lower-roman"
                                    SetBullets(New String(9) {"i.", "ii.", "iii.", "iv.", "v.", "vi.", "vii.", "viii.", "ix.", "x."})
                                Case "upper-roman"
                                    SetBullets(New String(9) {"I.", "II.", "III.", "IV.", "V.", "VI.", "VII.", "VIII.", "IX.", "X."})
                            End Select
                    End Select
                Next value
            End If
        Next style
    End Sub

    ''' <summary>
    ''' Inserts the new element as the first child, then moves each following sibling into it until
    ''' only that element remains; for example, children [text, b] become [u[text, b]].
    ''' </summary>
    Private Sub CreateSubNode(xmlNode As XmlNode, subNode As String)
        Dim ele As XmlElement = xmlNode.OwnerDocument.CreateElement(subNode)
        xmlNode.InsertBefore(ele, xmlNode.FirstChild)
        While xmlNode.ChildNodes.Count > 1
            ele.AppendChild(xmlNode.ChildNodes.Item(1))
        End While
    End Sub

    ''' <summary>
    ''' Renders one HTML node into the range. Text is appended first and the queued effects are
    ''' applied afterwards, because they select characters by the offsets recorded during the walk.
    ''' An empty result gets the "[ANSWER]" placeholder.
    ''' </summary>
    Private Sub ParseHtml(xmlNode As XmlNode, range As PowerPoint.TextRange, Optional appendCrlf As Boolean = False)
        _queue.Clear()
        ParseXmlNode(xmlNode, range)
        If appendCrlf Then
            range.InsertAfter(Chr(13) & Chr(10))
        End If
        While _queue.Count > 0
            _queue.Dequeue().Process(range)
        End While
        If range.Text = "" Then
            range.Text = "[ANSWER]"
        End If
    End Sub

    ''' <summary>
    ''' Saves any active bullet set and its position before switching, so a nested list can restore
    ''' its parent's numbering when it ends.
    ''' </summary>
    Public Sub SetBullets(bullets As String())
        If _currentBullets IsNot Nothing Then
            _bulletQueue.Enqueue(_currentBullets)
            _bulletIndex.Enqueue(_currentBulletIndex)
        End If
        _currentBullets = bullets
        _currentBulletIndex = 0
    End Sub

    ''' <summary>
    ''' Rotates all but the last saved entry to the back of both queues and then dequeues, which
    ''' returns the most recently saved set; for example, [A,B,C] becomes [C,A,B] and C is restored.
    ''' With nothing saved, bullets are cleared.
    ''' </summary>
    Public Sub UnsetBullets()
        If _bulletQueue.Count > 0 Then
            For n As Integer = 1 To _bulletQueue.Count - 1
                _bulletQueue.Enqueue(_bulletQueue.Dequeue())
                _bulletIndex.Enqueue(_bulletIndex.Dequeue())
            Next
            _currentBullets = _bulletQueue.Dequeue()
            _currentBulletIndex = _bulletIndex.Dequeue()
        Else
            _currentBullets = Nothing
            _currentBulletIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Wraps around the set, so an eleventh item in a numbered list gets "1." again. It expects
    ''' SetBullets to have been called first, because _currentBullets is used without a null check.
    ''' </summary>
    Public Function GetBullet() As String
        Dim index As Integer = _currentBulletIndex Mod _currentBullets.Length
        _currentBulletIndex += 1
        Return _currentBullets(index)
    End Function

    ''' <summary>
    ''' Appends the node's text to the end of the range. Each formatting element records the range
    ''' length before and after its children; for example, with "Hello " (6 characters) followed by
    ''' &lt;b&gt;World&lt;/b&gt;, the span becomes Start 7 and Length 5.
    ''' </summary>
    Private Sub ParseXmlNode(xmlNode As Xml.XmlNode, range As PowerPoint.TextRange)
        Dim start As Integer = Nothing
        Select Case xmlNode.NodeType
            Case XmlNodeType.Element
                Select Case xmlNode.Name
                    Case "br"
                        ' Chr(11) is a line break inside the same paragraph, so a br does not
                        ' start a new bullet or answer paragraph.
                        range.InsertAfter(Chr(11))
                    Case "b", "strong"
                        start = range.Length
                        ParseChildNodes(xmlNode, range)
                        _queue.Enqueue(New TextEffect(start + 1, range.Length - start, TextEffect.EffectType.BOLD))
                    Case "i", "em"
                        start = range.Length
                        ParseChildNodes(xmlNode, range)
                        _queue.Enqueue(New TextEffect(start + 1, range.Length - start, TextEffect.EffectType.ITALIC))
                    Case "u"
                        start = range.Length
                        ParseChildNodes(xmlNode, range)
                        _queue.Enqueue(New TextEffect(start + 1, range.Length - start, TextEffect.EffectType.UNDERLINE))
                    Case "strikethrough"
                        start = range.Length
                        ParseChildNodes(xmlNode, range)
                        _queue.Enqueue(New TextEffect(start + 1, range.Length - start, TextEffect.EffectType.STRIKETHROUGH))
                    Case "superscript", "sup"
                        start = range.Length
                        ParseChildNodes(xmlNode, range)
                        _queue.Enqueue(New TextEffect(start + 1, range.Length - start, TextEffect.EffectType.SUPERSCRIPT))
                    Case "subscript", "sub"
                        start = range.Length
                        ParseChildNodes(xmlNode, range)
                        _queue.Enqueue(New TextEffect(start + 1, range.Length - start, TextEffect.EffectType.SUBSCRIPT))
                    Case "ol"
                        SetBullets(New String(9) {"1.", "2.", "3.", "4.", "5.", "6.", "7.", "8.", "9.", "10."})
                        ' Question lists break lines with Chr(10), while answer lists use four
                        ' spaces so that each answer remains one paragraph.
                        If _answerHtml = False Then
                            range.InsertAfter(Chr(10))
                        Else
                            range.InsertAfter("    ")
                        End If
                        ParseStyleAttribute(xmlNode)
                        ParseChildNodes(xmlNode, range)
                        UnsetBullets()
                    Case "ul"
                        SetBullets(New String(0) {"•"})
                        If _answerHtml = False Then
                            range.InsertAfter(Chr(10))
                        Else
                            range.InsertAfter("    ")
                        End If
                        ParseChildNodes(xmlNode, range)
                        UnsetBullets()
                    Case "li"
                        range.InsertAfter(GetBullet() & " ")
                        ParseChildNodes(xmlNode, range)
                        If _answerHtml = False Then
                            range.InsertAfter(Chr(10))
                        Else
                            range.InsertAfter("    ")
                        End If
                    Case "img"
                        ' Only a placeholder goes into the text; the real pictures are added from
                        ' the Files lists in Import.
                        range.InsertAfter("[IMAGE]")
                    Case Else
                        ParseStyleAttribute(xmlNode)
                        ParseChildNodes(xmlNode, range)
                End Select
            Case XmlNodeType.Text
                If xmlNode.InnerText.Contains("160") Then
                    Application.DoEvents()
                End If
                ' OuterXml keeps the escaped form of the text, and DecodeXml turns it back into
                ' literal characters.
                range.InsertAfter(DecodeXml(xmlNode.OuterXml))
            Case XmlNodeType.Whitespace, XmlNodeType.SignificantWhitespace
                range.InsertAfter(xmlNode.Value)
        End Select
    End Sub

    ''' <summary>
    ''' Answer images are placed 100 points in from the right edge of the master, at the top of the
    ''' slide; question images go to the top-left corner. Files that do not exist are skipped, and
    ''' -1 sizes keep the picture's own dimensions.
    ''' </summary>
    Private Sub InsertAnswerImage(fileName As String)
        If Not File.Exists(fileName) Then Return
        _currentSlide.Shapes.AddPicture(fileName, MsoTriState.msoFalse, MsoTriState.msoTrue, _currentSlide.Master.Width - 100, 0, -1, -1)
    End Sub

    Private Sub InsertQuestionImage(fileName As String)
        If Not File.Exists(fileName) Then Return
        _currentSlide.Shapes.AddPicture(fileName, MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
    End Sub

    ''' <summary>
    ''' Import is not started here, so the form can paint first; the timer's first tick starts it.
    ''' </summary>
    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        tmrProcess.Enabled = True
    End Sub

    ''' <summary>
    ''' While the import is running, the click only flags cancellation; once _done is set, it closes
    ''' the form.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        _cancel = True
        If _done Then
            Me.Close()
        End If
    End Sub

    Private Sub tmrProcess_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrProcess.Tick
        ' The timer is disabled before Import runs, so the DoEvents calls inside Import cannot let
        ' another tick start a second import.
        tmrProcess.Enabled = False
        Import()
    End Sub
End Class
