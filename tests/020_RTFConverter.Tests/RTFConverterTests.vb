Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml
Imports RTFConverter

''' <summary>The RTF converter's jobs: start, Load RTF (RTF to HTML to questions) and Save TQZ. Run with MONO_IOMAP=all.</summary>
Public Class RTFConverterTests

    ' A test bank as the converter gets it: a question with answers and a picture, a short answer question and the answer section.
    Private Const kBank As String = "{\rtf1\ansi\deff0{\fonttbl{\f0 Times New Roman;}}" & vbCrLf &
        "\pard Multiple Choice\par" & vbCrLf &
        "\trowd\cellx720\cellx1440\cellx9000\pard\intbl ____\cell 1.\cell What is 2 + 2?\cell\row" & vbCrLf &
        "\pard {\pict\pngblip\picw2\pich2 89504e470d0a1a0a0000000d4948445200000002000000020802000000fdd49a730000001049444154789c63f8cfc000440c100a001fee03fd8b5f14d40000000049454e44ae426082}\par" & vbCrLf &
        "\trowd\cellx720\cellx1440\cellx9000\pard\intbl\cell a.\cell 3\cell\row" & vbCrLf &
        "\trowd\cellx720\cellx1440\cellx9000\pard\intbl\cell b.\cell 4\cell\row" & vbCrLf &
        "\pard Short Answer\par" & vbCrLf &
        "\trowd\cellx720\cellx9000\pard\intbl 2.\cell Name the largest planet.\cell\row" & vbCrLf &
        "\pard ANSWER SECTION\par" & vbCrLf &
        "\trowd\cellx720\cellx1440\cellx2000\pard\intbl 1.\cell ANS:\cell B\cell\row" & vbCrLf &
        "\trowd\cellx720\cellx1440\cellx2000\pard\intbl 2.\cell ANS:\cell Jupiter\cell\row}"

    ''' <summary>
    ''' ConvertBank writes kBank to the same bank.rtf in the temp folder on every call and returns
    ''' whatever Parse returns. Later tests read that HTML, and the picture files Parse leaves
    ''' behind.
    ''' </summary>
    Private Shared Function ConvertBank() As String
        ' The base name "bank" is what the HTML title must show. The HTML title drops the ".rtf"
        ' extension.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "bank.rtf")
        File.WriteAllText(sFile, kBank)
        ' The BackgroundWorker is never started. It is only handed to Parse with progress
        ' reporting switched on, so Parse can report progress through it.
        Return RTFDocumentParser.Parse(New BackgroundWorker With {.WorkerReportsProgress = True}, sFile)
    End Function

    <Fact>
    Public Sub ProgramStartsAndKeepsRunning()
        ' The executable is looked up next to the test assembly, so the build must place
        ' RTFConverter.exe in the test output folder.
        Dim sExe As String = Path.Combine(Path.GetDirectoryName(GetType(RTFConverterTests).Assembly.Location), "RTFConverter.exe")
        ' The path is wrapped in quotes so a folder with spaces stays one argument.
        ' UseShellExecute False lets mono be started directly as a process.
        Using p = Process.Start(New ProcessStartInfo("mono", """" & sExe & """") With {.UseShellExecute = False})
            ' WaitForExit returns False when the program is still running after 8000 ms, and that
            ' is the pass condition. An exit or crash within 8 seconds fails the test.
            Assert.False(p.WaitForExit(8000))
            ' The program is killed so it does not outlive the test.
            p.Kill()
        End Using
    End Sub

    ''' <summary>Load RTF up to the browser: the HTML carries the bank's text for the question parser and links the picture written to the images folder.</summary>
    <Fact>
    Public Sub LoadRtfConvertsTestBankToHtml()
        Dim sHTML As String = ConvertBank()

        Assert.Contains("<title>bank</title>", sHTML)
        ' Tags are lowercased and then stripped, so the checks below match only the bank's plain
        ' text.
        Dim sText As String = Common.StripHTML(HTMLQuestionParser.LowerCaseHTMLTags(sHTML))
        Assert.Contains("What is 2 + 2?", sText)
        ' The single \pict group must turn into an [IMAGE] marker in the stripped text.
        Assert.Contains("[IMAGE]", sText)
        Assert.Contains("ANS:", sText)
        ' Exactly one image is expected. The one picture in the bank becomes img1.gif, and
        ' GetImages returns the bare file name without the images folder.
        Assert.Equal({"img1.gif"}, Question.GetImages(sHTML).ToArray())
        ' ImageDirectory is joined to the file name with plain concatenation, so it must already
        ' end in a path separator.
        Assert.True(File.Exists(New TTRTFConverter().ImageDirectory & "img1.gif"))
    End Sub

    <Fact>
    Public Sub ImagesAreFoundInSingleQuotedSources()
        ' The source uses single quotes and an images\ prefix. Only the file name comes back.
        Assert.Equal({"img2.gif"}, Question.GetImages("<p>Look <img src='images\img2.gif'></p>").ToArray())
    End Sub

    <Fact>
    Public Sub LoadRtfOfNonRtfFileFails()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "notrtf.rtf")
        File.WriteAllText(sFile, "plain text")
        ' The file has an .rtf extension but no RTF header. Parse must return Nothing rather than
        ' throw.
        Assert.Null(RTFDocumentParser.Parse(New BackgroundWorker With {.WorkerReportsProgress = True}, sFile))
    End Sub

    ''' <summary>
    ''' NewQuestion builds a Question without running the parser. It sets the ANS property and adds
    ''' answers keyed by letter.
    ''' </summary>
    Private Shared Function NewQuestion(sHTML As String, sAns As String, ParamArray saAnswers() As String) As Question
        Dim oQ As New Question With {.QuestionHTML = sHTML, .QuestionText = Common.StripHTML(sHTML)}
        oQ.Properties.Add("ANS", sAns)
        For i As Integer = 0 To saAnswers.Length - 1
            ' The key is the letter offset from A plus a dot. For example, i = 0 gives "A." and i
            ' = 2 gives "C.".
            Dim sKey As String = ChrW(AscW("A"c) + i) & "."
            oQ.Answers.Add(sKey, New Answer(sKey, saAnswers(i)))
        Next
        Return oQ
    End Function

    ''' <summary>The counts per type that the parser dialog shows after Load RTF.</summary>
    <Fact>
    Public Sub PostProcessCountsQuestionsPerType()
        ' oQuestions is shared state, so it is cleared first to keep questions from other tests
        ' out of the counts.
        QuestionInfo.oQuestions.Clear()
        ' Each ANS value picks a type: "B" with two answers is single response, "A,C" is multi
        ' response, "42" is numeric, "Jupiter" is short answer. The long phrase and the empty
        ' string are both counted as essay.
        QuestionInfo.oQuestions.AddRange({NewQuestion("q", "B", "3", "4"), NewQuestion("q", "A,C", "x", "y", "z"), NewQuestion("q", "42"),
                                          NewQuestion("q", "Jupiter"), NewQuestion("q", "a rather long answer"), NewQuestion("q", "")})
        ' PostProcess assigns QuestionType to each question and fills the Cnt counters read below.
        QuestionInfo.PostProcess()

        ' The counts are in the order single, multi, numeric, short answer, essay. Essay is 2
        ' because it covers both the long answer and the empty ANS.
        Assert.Equal({1, 1, 1, 1, 2}, {QuestionInfo.CntSingleResponse, QuestionInfo.CntMultiResponse, QuestionInfo.CntNumeric,
                                       QuestionInfo.CntShortAnswer, QuestionInfo.CntEssay})
        ' Index 1 is the "A,C" question.
        Assert.Equal("Multi", QuestionInfo.oQuestions(1).QuestionType)
    End Sub

    ''' <summary>Save TQZ: the save dialog is answered with a file name, then the zip must hold the images and QuestionData.xml
    ''' whose securefile envelope decrypts with the .tqz key into the question list.</summary>
    <Fact>
    Public Sub SaveTqzWritesZipWithEncryptedQuestionList()
        ' ConvertBank runs here only so img1.gif exists in the images folder for the zip. The HTML
        ' it returns is not used.
        Dim sHTML As String = ConvertBank()
        QuestionInfo.oQuestions.Clear()
        QuestionInfo.oQuestions.AddRange({NewQuestion("<p>What is 2 + 2? <img src=""images\img1.gif""></p>", "B", "3", "4"),
                                          NewQuestion("<p>Name the largest planet.</p>", "Jupiter")})
        QuestionInfo.PostProcess()
        ' A Guid file name keeps runs from colliding in the shared temp folder.
        Dim sTqz As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".tqz")

        ' GenerateTQZ blocks in a modal save dialog. A WinForms timer on this thread still ticks
        ' while that dialog pumps messages, so it can fill the dialog in.
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                                    ' Until a form other than frmMain is on top, the tick does
                                    ' nothing and waits for the next one.
                                    If oDialog Is Nothing OrElse TypeOf oDialog Is frmMain Then Return
                                    ' The timer is stopped before acting so the dialog is filled
                                    ' and confirmed only once.
                                    oTimer.Stop()
                                    ' The file name box is the first ComboBox anywhere in the
                                    ' dialog whose style is an editable DropDown.
                                    Dim oName As ComboBox = FindControls(Of ComboBox)(oDialog).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                    oName.Text = sTqz
                                    ' The "&" characters are removed because button text can carry
                                    ' a mnemonic ampersand, as in "&Save".
                                    FindControls(Of Button)(oDialog).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                                End Sub
        oTimer.Start()
        Using oForm As New frmMain()
            Assert.True(oForm.GenerateTQZ())
        End Using

        Using oZip = Ionic.Zip.ZipFile.Read(sTqz)
            ' Names inside the zip use forward slashes, so the image sits under images/.
            Assert.True(oZip.ContainsEntry("images/img1.gif"))
            Dim oStream As New MemoryStream()
            ' QuestionData.xml is extracted into memory and decoded as UTF-8 before being parsed.
            oZip("QuestionData.xml").Extract(oStream)
            Dim oEnvelope As New XmlDocument()
            oEnvelope.LoadXml(Text.Encoding.UTF8.GetString(oStream.ToArray()))
            ' The securefile root carries the file kind in its type attribute and the encrypted
            ' question list as its inner text.
            Dim oSecure As XmlElement = oEnvelope.SelectSingleNode("securefile")
            Assert.Equal("DraleZa Question File", oSecure.GetAttribute("type"))

            Dim oList As New XmlDocument()
            ' Decrypting the inner text must give questionlist XML.
            oList.LoadXml(New AESEncryption(New Byte(15) {}, New Byte(15) {}).Decrypt(oSecure.InnerText))
            Assert.Equal("2", oList.SelectSingleNode("/questionlist/questions/@count").Value)
            ' ANS "B" makes answer "B." the one marked iscorrect. The question is stored with type
            ' MultiChoice.
            Assert.Equal("MultiChoice", oList.SelectSingleNode("//question[1]/@type").Value)
            Assert.Equal("True", oList.SelectSingleNode("//question[1]/answers/answer[@index='B.']/@iscorrect").Value)
            Assert.Equal("img1.gif", oList.SelectSingleNode("//question[1]/images/image/@filename").Value)
            ' The "Jupiter" question is stored as ShortAnswer.
            Assert.Equal("ShortAnswer", oList.SelectSingleNode("//question[2]/@type").Value)
        End Using
        File.Delete(sTqz)
    End Sub

    ''' <summary>
    ''' FindControls walks depth first and yields each match before searching that control's
    ''' children, so First returns the earliest match in that order.
    ''' </summary>
    Private Shared Iterator Function FindControls(Of T As Control)(oParent As Control) As IEnumerable(Of T)
        For Each oChild As Control In oParent.Controls
            If TypeOf oChild Is T Then Yield DirectCast(oChild, T)
            For Each oFound As T In FindControls(Of T)(oChild)
                Yield oFound
            Next
        Next
    End Function
End Class
