' Converts an RTF file into an HTML string in three stages run on a background worker. The file is
' parsed into a group tree, the tree is interpreted into a document while images are extracted to
' disk, and the document is rendered as HTML. Parse runs the stages in order and keeps their
' intermediate results in module-level fields. Each stage catches its own exceptions and returns
' Nothing. Progress goes out through the worker, with the step text left in Status and Detail, and
' callers stop a run by setting Cancel, which is checked between stages.
Imports System.IO
Imports Itenso.Rtf
Imports Itenso.Rtf.Parser
Imports Itenso.Rtf.Converter.Image
Imports Itenso.Rtf.Converter.Html
Imports Itenso.Rtf.Interpreter
Imports Itenso.Rtf.Support

Module RTFDocumentParser

    ''' <summary>
    ''' Intermediate results of the three stages, held at module level so they remain after Parse
    ''' returns.
    ''' </summary>
    Private oRTFData As IRtfGroup
    Private oImageAdapter As RtfVisualImageAdapter
    Private oDocument As IRtfDocument
    ''' <summary>
    ''' When True, ParseRtf and InterpretRtf attach file loggers to the parser and the interpreter.
    ''' </summary>
    Private bLog As Boolean = False
    Private sLogFile As String = Application.ExecutablePath & "rtflog.log"
    Private sLogInterpretFile As String = Application.ExecutablePath & "interpretlog.log"

    ''' <summary>
    ''' Both directories are set on each call to Parse and stay empty until the first call.
    ''' </summary>
    Public OutputDirectory As String = ""
    Public ImageDirectory As String = ""

    ''' <summary>
    ''' Shared by every stage: ParseRtf records the source file in it, InterpretRtf may change its
    ''' special-character setting, and ConvertHtml reads from it.
    ''' </summary>
    Private settings As New ProgramSettings()
    Private sHTML As String = ""
    Private bHasParsed As Boolean = False
    Private oWorker As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Status and Detail are written before each progress report so the progress handler can read
    ''' the step text. Cancel is only polled between stages, so a stage that is already running
    ''' always finishes first.
    ''' </summary>
    Public Status As String = ""
    Public Detail As String = ""
    Public Cancel As Boolean = False
    ''' <summary>
    ''' BackgroundWorker.ReportProgress throws InvalidOperationException unless the worker has
    ''' WorkerReportsProgress set, so Parse needs a worker configured that way.
    ''' </summary>
    Private Sub ReportStatus(ByVal Progress As Integer, ByVal sStatus As String, Optional ByVal sDetail As String = "")
        Status = sStatus
        Detail = sDetail
        oWorker.ReportProgress(Progress)
    End Sub

    ''' <summary>
    ''' Runs parse, interpret and convert in that order, with each stage feeding the next. Returns
    ''' Nothing when the RTF cannot be parsed and an empty string when cancelled. Otherwise it
    ''' returns the HTML, which is itself Nothing if conversion failed.
    ''' </summary>
    Public Function Parse(ByVal Worker As System.ComponentModel.BackgroundWorker, ByVal sSourceFile As String) As String
        oWorker = Worker
        ReportStatus(0, "Resetting")
        HTMLQuestionParser.Reset()


        ' Output goes under the user's application data folder. CreateDirectory does nothing when
        ' the folder already exists, so repeated runs reuse it.
        OutputDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TTRTFConverter"
        Directory.CreateDirectory(OutputDirectory)

        ' ImageDirectory is the output folder plus a trailing backslash, so extracted images land
        ' in the same folder as the output.
        ImageDirectory = OutputDirectory & "\"
        Directory.CreateDirectory(ImageDirectory)

        ReportStatus(0, "Parsing RTF Document")
        ' we first need to parse and read the rtf file
        oRTFData = ParseRtf(sSourceFile)
        ' A parse failure stops the run here, so the later stages never receive a Nothing tree.
        If oRTFData Is Nothing Then Return Nothing

        If Cancel = True Then Return ""

        ReportStatus(20, "Extracting Images Data")

        ' then we can convert the tree structure of the rtf to html
        oImageAdapter = New RtfVisualImageAdapter(settings.ImageFileNamePattern, System.Drawing.Imaging.ImageFormat.Gif)
        ' The adapter, built from the configured file name pattern with GIF format, is passed to
        ' both InterpretRtf and ConvertHtml, so the image converter and the HTML converter work
        ' from the same naming settings.
        oDocument = InterpretRtf(oRTFData, oImageAdapter)

        If Cancel = True Then Return ""


        ReportStatus(30, "Converting Data to HTML")

        ' Must run after InterpretRtf, because that stage can overwrite
        ' settings.SpecialCharsRepresentation, which ConvertHtml copies into its settings.
        sHTML = ConvertHtml(oDocument, oImageAdapter)

        If Cancel = True Then Return ""

        bHasParsed = False

        If Cancel = True Then Return ""

        Return sHTML

    End Function

#Region " RtfParser "

    ''' <summary>
    ''' Parses a rich text field file.
    ''' </summary>
    Private Function ParseRtf(ByVal sSourceFile As String) As IRtfGroup

        ' an optional parser listener logs the complete parse-process
        Dim loggerRtf As RtfParserListenerFileLogger = Nothing

        Try
            ' create the parser instance
            If bLog Then loggerRtf = New RtfParserListenerFileLogger(sLogFile)
            settings.SourceFile = sSourceFile
            ' FileShare.ReadWrite lets the file open even while another program holds it open for
            ' writing. The Using block closes the stream on success and on failure.
            Using streamRtf As New FileStream(sSourceFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim structureBuilder As New RtfParserListenerStructureBuilder
                Dim parser As New RtfParser(New IRtfParserListener() {structureBuilder})
                ' Anything after the closing brace of the outermost group is skipped rather than
                ' parsed.
                parser.IgnoreContentAfterRootGroup = True
                If Not (loggerRtf Is Nothing) Then parser.AddParserListener(loggerRtf)

                parser.Parse(New RtfSource(streamRtf))
                ' StructureRoot is the tree the structure builder assembled from the parser's
                ' events.
                Return structureBuilder.StructureRoot
            End Using
        Catch ex As Exception
            ' Any failure yields Nothing rather than an exception, and Parse stops there.
            If Not (loggerRtf Is Nothing) Then loggerRtf.Dispose()
            Console.WriteLine("error while parsing rtf: " & ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Interprets a rich text field document.
    ''' </summary>
    Private Function InterpretRtf(ByVal rtfStructure As IRtfGroup, ByVal imageAdapter As IRtfVisualImageAdapter) As IRtfDocument

        Dim loggerInterpret As RtfInterpreterListenerFileLogger = Nothing
        Try
            ' optionally log the interpret process
            If bLog Then
                Dim sDestFile As String
                sDestFile = settings.BuildDestinationFileName(sLogInterpretFile, "log")
                loggerInterpret = New RtfInterpreterListenerFileLogger(sDestFile)
            End If

            Dim imageConverter As RtfImageConverter = Nothing
            ' Images are extracted to ImageDirectory only when SaveImage is on. Otherwise the
            ' converter slot in the listener array stays Nothing.
            If settings.SaveImage Then
                Dim imageSettings As New RtfImageConvertSettings(imageAdapter)
                imageSettings.ImagesPath = ImageDirectory
                imageSettings.BackgroundColor = settings.ImageBackgroundColor
                ' This assignment happens only when SaveImage is on, and it changes the shared
                ' settings that ConvertHtml later copies into the HTML settings.
                settings.SpecialCharsRepresentation = "EnDash=-"

                If settings.ExtendedImageScale Then
                    imageSettings.ScaleExtension = 0
                End If

                ' create converter
                imageConverter = New RtfImageConverter(imageSettings)
            End If

            ' create interpreter instance
            Return RtfInterpreterTool.BuildDoc(rtfStructure, New IRtfInterpreterListener() {loggerInterpret, imageConverter})
        Catch ex As Exception
            If Not (loggerInterpret Is Nothing) Then loggerInterpret.Dispose()
            Console.WriteLine("error while interpreting rtf: " & ex.Message)
            Return Nothing
        End Try

    End Function

#End Region

#Region " HtmlConverter "

    ''' <summary>
    ''' Converts a rich text field document into html.
    ''' </summary>
    ''' <returns>The resulting html.</returns>
    Private Function ConvertHtml(ByVal rtfDocument As IRtfDocument, ByVal imageAdapter As IRtfVisualImageAdapter) As String

        Try
            ' create convert settings
            Dim convertSettings As New RtfHtmlConvertSettings(imageAdapter)
            ' overwrite settings for target encoding, if not found we stick to the default
            If Not (settings.CharacterSet Is Nothing) Then convertSettings.CharacterSet = settings.CharacterSet

            convertSettings.Title = settings.SourceFileNameWithoutExtension
            convertSettings.ImagesPath = settings.ImagesPath
            convertSettings.IsShowHiddenText = settings.ShowHiddenText
            convertSettings.UseNonBreakingSpaces = settings.UseNonBreakingSpaces
            ' None here means no scope was chosen, so the converter keeps its default scope.
            If settings.ConvertScope <> RtfHtmlConvertScope.None Then
                convertSettings.ConvertScope = settings.ConvertScope
            End If
            ' A comma-separated value such as "a.css,b.css" becomes two style sheet links. Spaces
            ' around the names are not trimmed.
            If Not String.IsNullOrEmpty(settings.StyleSheets) Then
                convertSettings.StyleSheetLinks.AddRange(settings.StyleSheets.Split(","c))
            End If
            convertSettings.ConvertVisualHyperlinks = settings.ConvertVisualHyperlinks
            If Not String.IsNullOrEmpty(settings.VisualHyperlinkPattern) Then
                convertSettings.VisualHyperlinkPattern = settings.VisualHyperlinkPattern
            End If
            convertSettings.SpecialCharsRepresentation = settings.SpecialCharsRepresentation

            ' perform the conversion
            Dim converter As RtfHtmlConverter = New RtfHtmlConverter(rtfDocument, convertSettings)
            ' Any exception during setup or conversion is written to the console and yields
            ' Nothing.
            Return converter.Convert()
        Catch ex As Exception
            Console.WriteLine("error while converting to html: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves the created html.
    ''' </summary>
    ''' <param name="text">The html text.</param>
    ''' <returns>The saved html file, or null if not saved.</returns>
    Private Function SaveHtml(ByVal text As String) As String

        ' Returns Nothing without writing when saving is turned off. Because the writer is opened
        ' with append set to False, an existing file at the destination is overwritten.
        If Not settings.SaveHtml Then Return Nothing

        Dim sDestFile As String
        sDestFile = settings.BuildDestinationFileName(OutputDirectory, ".html")

        Try
            Using writer As TextWriter = New StreamWriter(sDestFile, False, settings.Encoding)
                writer.Write(text)
            End Using
        Catch ex As Exception
            Console.WriteLine("error while saving html: " & ex.Message)
            Return Nothing
        End Try

        Return sDestFile

    End Function

#End Region


End Module
