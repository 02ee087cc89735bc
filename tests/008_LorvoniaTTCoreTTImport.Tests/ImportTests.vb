Imports System.Xml
Imports System.Windows.Forms
Imports Ionic.Zip
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTCore.TTImport

''' <summary>008's jobs: older files read into sessions and question lists, and the export/import schemes. Run with MONO_IOMAP=all.</summary>
Public Class ImportTests

    ''' <summary>
    ''' The timestamps in the response XML are this Date's ToBinary Int64 written as a decimal
    ''' string. The same value fills starttime, endtime and each response time, so every time
    ''' attribute in the fixture has one form.
    ''' </summary>
    Private Shared ReadOnly T As String = New Date(2024, 3, 1, 9, 0, 0).ToBinary().ToString()

    ''' <summary>Writes a zip holding one entry, then reads that entry back into an XmlDocument the way 013's FileIO does.</summary>
    Private Shared Function ZipRoundTrip(sEntry As String, sXml As String, Optional sExt As String = ".tpz") As XmlDocument
        ' A fresh Guid file name under the temp folder keeps runs from sharing a file. sExt only
        ' changes the name, because the read below picks its entry by name and not by extension.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & sExt)
        Using oZip As New ZipFile()
            oZip.AddEntry(sEntry, sXml)
            ' A second entry under images/ means the archive holds more than the wanted entry, so
            ' the loop below has to choose by exact FileName.
            oZip.AddEntry("images/img1.gif", New Byte() {71, 73, 70})
            oZip.Save(sFile)
        End Using
        Dim oDoc As XmlDocument = Nothing
        ' The archive is saved and closed before it is reopened from disk, so the XML read back
        ' has gone through a real zip write and read.
        Using oZip As ZipFile = ZipFile.Read(sFile)
            For Each oEntry As ZipEntry In oZip
                ' Only an entry whose name matches sEntry exactly is parsed. If none matches, oDoc
                ' stays Nothing and the caller receives Nothing.
                If oEntry.FileName = sEntry Then
                    Dim oStream As New MemoryStream()
                    oEntry.Extract(oStream)
                    ' Extract leaves the stream positioned at its end. Without rewinding, Load
                    ' would find no root element and throw.
                    oStream.Seek(0, SeekOrigin.Begin)
                    ' With XmlResolver set to Nothing, no external DTD or entity is fetched while
                    ' the document loads.
                    oDoc = New XmlDocument With {.XmlResolver = Nothing}
                    oDoc.Load(oStream)
                End If
            Next
        End Using
        ' The file is deleted only after the Using block has closed the archive that held it open.
        File.Delete(sFile)
        Return oDoc
    End Function

    ''' <summary>
    ''' Parses literal XML for the loaders that take an XmlDocument directly. It uses the same
    ''' Nothing resolver as ZipRoundTrip, so both paths load alike.
    ''' </summary>
    Private Shared Function Doc(sXml As String) As XmlDocument
        Dim oDoc As New XmlDocument With {.XmlResolver = Nothing}
        oDoc.LoadXml(sXml)
        Return oDoc
    End Function

    <Fact>
    Public Sub LegacyTpzSessionLoadsQuestionsParticipantsAndScores()
        Dim oDoc = ZipRoundTrip("TPSession.xml",
            "<session id='6F9619FF-8B86-D011-B42D-00C04FC964FF' xmlversion='3' name='Week 1' application='TurningPoint' tpversion='4.2' simulated='false'>" &
            "<participantlist plistversion='2'><headeritems><item type='field'>Last Name</item></headeritems>" &
            "<participants><participant id='00011'><lastname>Lee</lastname></participant><participant id='22'><lastname>Ray</lastname></participant></participants></participantlist>" &
            "<questions><question type='Q' cvalue='2' ivalue='0' slideid='A1B2C3D4-0000-0000-0000-000000000001'><text>2 + 2?</text>" &
            "<answers><answer value='incorrect'><text>3</text></answer><answer value='correct'><text>4</text></answer></answers>" &
            $"<responses starttime='{T}' endtime='{T}'><response id='11' time='{T}'>2</response><response id='22' time='{T}'>1</response></responses></question>" &
            "<question type='E'><text>The sky is blue.</text><answers><answer value='correct'><text>True</text></answer><answer value='incorrect'><text>False</text></answer></answers></question>" &
            "<question type='Z'><text>skipped</text></question></questions></session>")
        ' LoadSessionXML takes a QuestionTypeCounts as its second argument. The test passes a
        ' fresh one and never inspects it.
        Dim oCounts As New QuestionTypeCounts()

        Dim oSession As TTSession = New TTImportTPZ().LoadSessionXML(oDoc, oCounts)

        Assert.Equal(TTSessionType.TPAW, oSession.SessionType)
        Assert.Equal("Week 1", oSession.Name)
        ' The root id attribute is expected to parse into SessionID as a Guid, and name becomes
        ' Name.
        Assert.Equal(New Guid("6F9619FF-8B86-D011-B42D-00C04FC964FF"), oSession.SessionID)
        Assert.False(oSession.Anonymous)
        ' There are three question elements but only two questions. The type 'Z' question is
        ' expected to be dropped.
        Assert.Equal(2, oSession.QuestionCount)
        Dim oQ = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        Assert.Equal("2 + 2?", oQ.Text)
        ' SourceID is the slideid with its hyphens removed, so
        ' A1B2C3D4-0000-0000-0000-000000000001 becomes a 32-character string.
        Assert.Equal("A1B2C3D4000000000000000000000001", oQ.SourceID)
        Assert.Equal(TTValueType.Correct, oQ.Answers(1).ValueType)
        ' Response 11 chose answer 2, the one marked correct, and earns cvalue 2.0. Response 22
        ' chose answer 1, marked incorrect, and earns ivalue 0.0.
        Assert.Equal(2.0, oQ.Responses("11").Points)
        Assert.Equal(0.0, oQ.Responses("22").Points)
        ' Participant id '00011' is looked up as '11'. Leading zeros are therefore expected to be
        ' trimmed, which makes it match response id '11'.
        Assert.Equal("Lee", oSession.Participants("11").LastName)
        Dim oTF = DirectCast(oSession.Questions(1), MultiChoiceQuestion)
        ' The 'E' question with True and False answers is expected to load as a
        ' MultiChoiceQuestion flagged TrueFalse.
        Assert.True(oTF.TrueFalse)
        Assert.True(oQ.ShowResults)
    End Sub

    ''' <summary>A participant list inside a .tpz: zeros trimmed from ids, TRUE groups read as Yes, and a device shared by two participants taken from both and reported.</summary>
    <Fact>
    Public Sub TpzParticipantListLoadsAndReportsSharedDevices()
        Dim oDoc = ZipRoundTrip("TPSession.xml",
            "<session><participantlist plistversion='1'><headeritems><item type='field'>First Name</item><item type='group' checked='true'>Lab 1</item></headeritems>" &
            "<participants><participant id='007'><firstname>Ann</firstname><group name='Lab 1'>TRUE</group></participant>" &
            "<participant id='5'><firstname>Bo</firstname></participant><participant id='5'><firstname>Cy</firstname></participant></participants></participantlist></session>")
        Dim oRemoved As SortedList(Of String, List(Of TTParticipant)) = Nothing
        ' The lambda captures the list that the shared RemovedDuplicates event passes. Because the
        ' event is Shared, the handler is removed right after the load so that later loads in
        ' other tests do not reach it.
        Dim oHandler As TTImportTPZ.RemovedDuplicatesEventHandler = Sub(l) oRemoved = l
        AddHandler TTImportTPZ.RemovedDuplicates, oHandler

        Dim oList As TTParticipantList = New TTImportTPZ().LoadParticipantList(oDoc)
        RemoveHandler TTImportTPZ.RemovedDuplicates, oHandler

        Assert.Equal(3, oList.Participants.Count())
        Dim oAnn As TTParticipant = oList.Participants.First(Function(p) p.FirstName = "Ann")
        Assert.Equal({"7"}, oAnn.Devices.ToArray())
        Assert.Equal("Yes", oAnn.Header("Lab 1"))
        ' The removed list is keyed by device id, and each key holds every participant that shared
        ' that device. Here there is one key, '5', with two entries.
        Assert.Equal({"5"}, oRemoved.Keys.ToArray())
        Assert.Equal(2, oRemoved("5").Count)
        ' Both participants that shared device '5' end with no devices, not only the second one
        ' read.
        Assert.True(oList.Participants.Where(Function(p) p.FirstName <> "Ann").All(Function(p) p.DeviceCount = 0))
    End Sub

    <Fact>
    Public Sub TkzSessionLoadsVersionsAnswerKeyAndDeviceIndexes()
        ' The version code A and the keypad ids 7 and 8 link the answer key, the responses and the
        ' deviceindexes entry. Keypad 8's second, empty response clears its first.
        Dim oDoc = Doc("<session xmlversion='1' application='TestMaker' tpversion='2'>" &
            "<participantlist plistversion='1'><headeritems><item type='field'>Last Name</item></headeritems>" &
            "<participants><participant id='7'><lastname>Kim</lastname></participant></participants></participantlist>" &
            "<answerkey description='Quiz 3' correctvalue='2' incorrectvalue='0'><versions><version code='A'><questions>" &
            "<question type='Q' maxresponse='4'><answers><answer>C</answer></answers><responses><response id='7'>C</response><response id='8'>A</response><response id='8'></response></responses></question>" &
            "<question type='T'><answers><answer>F</answer></answers></question>" &
            "<question type='N'><answers><value>3</value><value>5</value></answers></question>" &
            "</questions></version></versions></answerkey>" &
            "<deviceindexes><device id='7' version='A' provisional='false'>12</device></deviceindexes></session>")
        ' ModifiedDate is set on the importer before the load, because the XML carries no such
        ' value.
        Dim oImport As New TTImportTKZ With {.ModifiedDate = New Date(2024, 3, 1)}

        Dim oSession As TTSession = oImport.LoadSessionXML(oDoc)

        ' A tkz session is expected to load as TorleVia, while the tpz fixture above gives TPAW.
        Assert.Equal(TTSessionType.TorleVia, oSession.SessionType)
        Assert.Equal("Quiz 3", oSession.Description)
        Assert.Equal(3, oSession.QuestionCount)
        Dim oQ = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        ' Answer-key questions carry no text, so the text is built from the version code and the
        ' position. Version A, question 1 gives 'Version A Question 1'.
        Assert.Equal("Version A Question 1", oQ.Text)
        ' maxresponse='4' yields four placeholder answers. Key letter C marks index 2 as correct
        ' (A=0, B=1, C=2), and letter keys give upper-case bullets.
        Assert.Equal({"Answer 1", "Answer 2", "Answer 3", "Answer 4"}, oQ.Answers.Select(Function(a) a.Text).ToArray())
        Assert.Equal(TTValueType.Correct, oQ.Answers(2).ValueType)
        Assert.Equal(TTBulletStyle.ALPHA_UPPER, oQ.BulletStyle)
        ' Keypad 7 answered C, the key, and earns correctvalue 2.0.
        Assert.Equal(2.0, oQ.Responses("7").Points)
        Dim oTF = DirectCast(oSession.Questions(1), MultiChoiceQuestion)
        ' On the 'T' question, key F is expected to mark the second answer, index 1, as correct.
        Assert.Equal(TTValueType.Correct, oTF.Answers(1).ValueType)
        Dim oNum = DirectCast(oSession.Questions(2), NumericResponseQuestion)
        ' Two value elements give a range: 3 becomes MinimumValue and 5 becomes MaximumValue, with
        ' type RangeOnly.
        Assert.Equal(NumericResponseValueType.RangeOnly, oNum.NumericValueType)
        Assert.Equal({3.0, 5.0}, {oNum.MinimumValue, oNum.MaximumValue})
        ' Responder 7 takes version A and index 12 from its device element. provisional='false' is
        ' expected to give the Finalized state.
        Dim oResponder As TTResponder = oSession.Responder("7")
        Assert.Equal("A", oResponder.Version.Code)
        Assert.Equal(12, oResponder.DeviceTestIndex)
        Assert.Equal(TTResponder.TTTestState.Finalized, oResponder.TestState)
        ' Keypad 8 cleared its only response and has no device index: it loads without a version.
        Assert.Null(oSession.Responder("8").Version)
    End Sub

    <Fact>
    Public Sub TkyAnswerKeyBecomesQuestionList()
        Dim oDoc = Doc("<answerkey description='Unit 2' correctvalue='2' incorrectvalue='0'><versions><version code='B'><questions>" &
            "<question type='Q' maxresponse='3'><answers><answer>B</answer></answers></question>" &
            "<question type='F'><keywords value='correct'>paris;Paris</keywords></question>" &
            "<question type='U' maxresponse='2'><answers><answer>A</answer><answer>3</answer></answers></question>" &
            "<question type='X'/></questions></version></versions></answerkey>")
        Dim oCounts As New QuestionTypeCounts()

        ' An answer key with no session around it is read by LoadAnswerKeyXML rather than
        ' LoadSessionXML.
        Dim oSession As TTSession = New TTImportTKY().LoadAnswerKeyXML(oDoc, oCounts)

        Assert.Equal(TTSessionType.QuestionList, oSession.SessionType)
        Assert.Equal("Unit 2", oSession.Description)
        ' There are four question elements but three questions. Type 'X' is expected to be
        ' dropped.
        Assert.Equal(3, oSession.QuestionCount)
        Dim oQ = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        Assert.Equal("Version B Question 1", oQ.Text)
        Assert.Equal(3, oQ.AnswerCount)
        ' maxresponse 3 gives three answers, and key B marks only index 1 as correct. The others
        ' are set to Incorrect, not left without a value.
        Assert.Equal({TTValueType.Incorrect, TTValueType.Correct, TTValueType.Incorrect}, oQ.Answers.Select(Function(a) a.ValueType).ToArray())
        Assert.Equal(2.0, oQ.ScoringInfo.Correct)
        Dim oSA = DirectCast(oSession.Questions(1), ShortAnswerQuestion)
        ' The keyword text is split on ';' with the order kept, and value='correct' sets
        ' KeywordValueType to Correct.
        Assert.Equal({"paris", "Paris"}, oSA.Keywords.ToArray())
        Assert.Equal(TTValueType.Correct, oSA.ScoringInfo.KeywordValueType)
        Dim oMR = DirectCast(oSession.Questions(2), MultiChoiceQuestion)
        Assert.Equal(TTQuestionType.MultiResponse, oMR.TPQuestionType)
        ' The 'U' question becomes MultiResponse with ten answers, even though maxresponse is 2.
        ' Keys A and 3 are expected to mark indexes 0 and 2 as correct.
        Assert.Equal(10, oMR.AnswerCount)
        Assert.Equal({0, 2}, Enumerable.Range(0, 10).Where(Function(i) oMR.Answers(i).ValueType = TTValueType.Correct).ToArray())
    End Sub

    <Fact>
    Public Sub TpqQuestionListLoadsSlides()
        Dim oDoc = Doc("<slides><slide type='Q' cvalue='1' multiresponse='1'><question>Capital of France?</question>" &
            "<answers><answer value='Incorrect'>Rome</answer><answer value='3'>Paris</answer></answers></slide>" &
            "<slide type='N' cvalue='3'><question>5 + 5?</question><answers><acceptable value='Correct'>10</acceptable></answers></slide>" &
            "<slide type='E'><question>Press when ready</question></slide></slides>")

        ' A .tpq file uses a slides root with slide elements. LoadQuestionListXML reads them with
        ' no QuestionTypeCounts argument.
        Dim oSession As TTSession = New TTImportTPQ().LoadQuestionListXML(oDoc)

        Assert.Equal(3, oSession.QuestionCount)
        Dim oQ = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        Assert.Equal("Capital of France?", oQ.Text)
        Assert.Equal({"Rome", "Paris"}, oQ.Answers.Select(Function(a) a.Text).ToArray())
        Assert.Equal(TTValueType.Correct, oQ.Answers(1).ValueType)
        ' value='3' both marks Paris as correct and gives it 3.0 points, while value='Incorrect'
        ' leaves Rome incorrect.
        Assert.Equal(3.0, oQ.Answers(1).Points)
        Dim oNum = DirectCast(oSession.Questions(1), NumericResponseQuestion)
        ' A single acceptable value marked Correct gives CorrectOnly, with AcceptableValue 10.
        Assert.Equal(NumericResponseValueType.CorrectOnly, oNum.NumericValueType)
        Assert.Equal(10.0, oNum.AcceptableValue)
        ' Slide type 'E', which has no answers, loads as an Essay question.
        Assert.Equal(TTQuestionType.Essay, oSession.Questions(2).TPQuestionType)
    End Sub

    ''' <summary>A .tqz as 020's tool writes it: QuestionData.xml holds the AES-encrypted question list in a securefile envelope. Types other than MultiChoice and Essay are skipped.</summary>
    <Fact>
    Public Sub TqzSecureFileDecryptsAndLoads()
        ' One group id is written both into the question's groupid and into the questiongroup
        ' element. That is how the question is tied to the passage named 'Numbers'.
        Dim sGroup As String = Guid.NewGuid().ToString()
        Dim sList As String = "<questionlist version='2024.3' type=''><questions count='3'>" &
            $"<question id='{Guid.NewGuid()}' type='MultiChoice' bullettype='A' groupid='{sGroup}' correctvalue='2' incorrectvalue='0' multiresponse='1'>" &
            "<questiontext>What is 2 + 2?</questiontext><questionhtml>&lt;p&gt;What is 2 + 2?&lt;/p&gt;</questionhtml>" &
            "<standards><standard id='00000000-0000-0000-0000-000000000000'>Add &amp;#145;ints&amp;#146;</standard></standards><images count='1'><image filename='img1.gif'/></images>" &
            "<answers count='2'><answer index='A.' iscorrect='False'><answertext>3</answertext><answerhtml>3</answerhtml></answer>" &
            "<answer index='B.' iscorrect='True'><answertext>4</answertext><answerhtml>4</answerhtml></answer></answers></question>" &
            "<question id='00000000-0000-0000-0000-000000000002' type='ShortAnswer'><questiontext>Largest planet?</questiontext></question>" &
            "<question id='00000000-0000-0000-0000-000000000003' type='Essay'><questiontext>Discuss.</questiontext></question></questions>" &
            $"<questiongroups><questiongroup id='{sGroup}' passage='Numbers' filename='passage.html'/></questiongroups></questionlist>"
        ' In VB, New Byte(15) {} declares a 16-byte array, because the bound is the upper index.
        Dim sCipher As String = New RTFConverter.AESEncryption(New Byte(15) {}, New Byte(15) {}).Encrypt(sList)
        ' The ciphertext is wrapped in a securefile element whose type attribute names the file
        ' kind. It is then zipped as QuestionData.xml under a .tqz name.
        Dim oDoc = ZipRoundTrip("QuestionData.xml", $"<securefile type='DraleZa Question File'>{sCipher}</securefile>", ".tqz")
        Dim oSecure As XmlElement = oDoc.SelectSingleNode("securefile")
        Assert.Equal("DraleZa Question File", oSecure.Attributes("type").Value)
        Dim oImport As New TTImportTQZ()
        ' The same XmlDocument is reloaded with the decrypted question list, which replaces the
        ' envelope before LoadQuestionListXML reads it.
        oDoc.LoadXml(oImport.DecryptSecureFile(oSecure.InnerText))

        Dim oSession As TTSession = oImport.LoadQuestionListXML(oDoc)

        Assert.Equal(TTSessionType.QuestionList, oSession.SessionType)
        ' Three questions go in. Once ShortAnswer is skipped, the Essay question sits at index 1.
        Assert.Equal(2, oSession.QuestionCount)
        Dim oQ = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        Assert.Equal("What is 2 + 2?", oQ.Text)
        ' The questionhtml text is unescaped once, so &lt;p&gt; in the source becomes a literal
        ' <p> tag in HTML.
        Assert.Equal("<p>What is 2 + 2?</p>", oQ.HTML)
        Assert.Equal(TTBulletStyle.ALPHA_UPPER, oQ.BulletStyle)
        ' The iscorrect values 'False' and 'True' set each answer's ValueType, and correctvalue 2
        ' becomes the question's Correct score.
        Assert.Equal({TTValueType.Incorrect, TTValueType.Correct}, oQ.Answers.Select(Function(a) a.ValueType).ToArray())
        Assert.Equal(2.0, oQ.ScoringInfo.Correct)
        ' The image filename attributes fill Files, and the passage's name becomes the question's
        ' Group name.
        Assert.Equal({"img1.gif"}, oQ.Files.ToArray())
        Assert.Equal("Numbers", oQ.Group.Name)
        Assert.Equal(TTQuestionType.Essay, oSession.Questions(1).TPQuestionType)
    End Sub

    <Fact>
    Public Sub DatawiseXmlLoadsReadOnlyQuestionList()
        Dim oImport As New TTImportXML()
        Dim oSession As TTSession = oImport.LoadQuestionListXML(Doc(
            "<examview><question-bank-names><question-bank bank-id='42'/></question-bank-names>" &
            "<question type='mc'><text>Largest planet?</text><choices><choice>Mars</choice><choice>Jupiter</choice><choice> </choice></choices><answer>B</answer></question>" &
            "<question type='cr'><text>Explain.</text></question></examview>"))

        ' ErrorMessage stays Nothing on a successful load. It is set when the load is rejected, as
        ' the theory below checks.
        Assert.Null(oImport.ErrorMessage)
        Assert.True(oSession.IsReadOnly)
        Assert.Equal("DATAWISE", oSession.QuestionListSource("lmsname"))
        ' The source is recorded under the keys lmsname and testid. bank-id 42 is wrapped as
        ' '(ID_42)'.
        Assert.Equal("(ID_42)", oSession.QuestionListSource("testid"))
        ' Only the 'mc' question loads. The 'cr' question is dropped.
        Assert.Equal(1, oSession.QuestionCount)
        Dim oQ = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        ' A choice holding only a space becomes MultiChoiceQuestion.EmptyAnswerText. Answer B
        ' marks the second choice as correct and the others as Incorrect.
        Assert.Equal({"Mars", "Jupiter", MultiChoiceQuestion.EmptyAnswerText}, oQ.Answers.Select(Function(a) a.Text).ToArray())
        Assert.Equal({TTValueType.Incorrect, TTValueType.Correct, TTValueType.Incorrect}, oQ.Answers.Select(Function(a) a.ValueType).ToArray())
    End Sub

    ''' <summary>
    ''' Each rejection returns Nothing and sets a message: a wrong root element, a bank with no
    ''' questions, a bank whose only question is of a dropped type, and an mc question with no
    ''' choices.
    ''' </summary>
    <Theory>
    <InlineData("<other/>", "The file could not be read as a question list.")>
    <InlineData("<examview><question-bank-names><question-bank bank-id='1'/></question-bank-names></examview>", "The file holds no questions.")>
    <InlineData("<examview><question-bank-names><question-bank bank-id='1'/></question-bank-names><question type='cr'><text>Explain.</text></question></examview>", "The file holds no questions.")>
    <InlineData("<examview><question-bank-names><question-bank bank-id='1'/></question-bank-names><question type='mc'><text>x</text></question></examview>", "The file holds a question without choices, which cannot be imported.")>
    Public Sub DatawiseXmlRejectsWithMessage(sXml As String, sMessage As String)
        Dim oImport As New TTImportXML()
        Assert.Null(oImport.LoadQuestionListXML(Doc(sXml)))
        Assert.Equal(sMessage, oImport.ErrorMessage)
    End Sub

    ''' <summary>RTF test bank through 020. Under Mono the WebBrowser walk over the HTML (HTMLQuestionParser.ParseHTML) cannot run, so the test
    ''' puts in 020's question list what that walk finds, lets 020 turn the bank into HTML, closes its dialog and checks the session built.</summary>
    <Fact>
    Public Sub RtfTestBankConvertsThroughRtfConverter()
        ' A fixed file name in the temp folder, overwritten on each run.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "bank008.rtf")
        ' A minimal RTF holding a heading paragraph and one numbered question. The questions
        ' checked below come from SeedWalk, not from this text.
        File.WriteAllText(sFile, "{\rtf1\ansi\deff0{\fonttbl{\f0 Times New Roman;}}\pard Multiple Choice\par" & vbCrLf & "\pard 1. What is 2 + 2?\par}")
        Dim tRTF As Type = GetType(RTFConverter.TTRTFConverter)
        ' Stands in for the walk (HTMLQuestionParser.ParseHTML, then PostProcess) once 020 has made the HTML.
        Dim SeedWalk As Action = Sub()
                                   ' The shared oQuestions field is reached through reflection.
                                   ' The calls on Object here are late-bound, so this code needs
                                   ' Option Strict Off. Clearing the field replaces anything the
                                   ' converter put there earlier.
                                   Dim oQuestions As Object = tRTF.Assembly.GetType("RTFConverter.QuestionInfo").GetField("oQuestions").GetValue(Nothing)
                                   oQuestions.Clear()
                                   ' Each array holds question text, answer key, then answer
                                   ' texts. {"Pick primes", "A,C", "2", "4", "5"} has key A,C over
                                   ' three answers, and "Discuss." has an empty key and no
                                   ' answers.
                                   For Each saQ In {({"What is 2 + 2?", "B", "3", "4"}), ({"Pick primes", "A,C", "2", "4", "5"}), ({"Largest planet?", "Jupiter"}),
                                                    ({"Half of 5?", "2.5"}), ({"Sky is blue.", "T"}), ({"Discuss.", ""})}
                                       Dim oQ As Object = Activator.CreateInstance(tRTF.Assembly.GetType("RTFConverter.Question"))
                                       oQ.QuestionText = saQ(0)
                                       oQ.QuestionHTML = "<p>" & saQ(0) & "</p>"
                                       oQ.Properties.Add("ANS", saQ(1))
                                       For i As Integer = 2 To saQ.Length - 1
                                           ' Keys are letters from A: i=2 gives 'A.' and i=3 gives
                                           ' 'B.'.
                                           Dim sKey As String = ChrW(AscW("A"c) + i - 2) & "."
                                           oQ.Answers.Add(sKey, Activator.CreateInstance(tRTF.Assembly.GetType("RTFConverter.Answer"), sKey, saQ(i)))
                                       Next
                                       oQuestions.Add(oQ)
                                   Next
                                   ' PostProcess is a Shared method with no parameters, invoked
                                   ' with Nothing for both the target and the arguments once the
                                   ' list is seeded.
                                   tRTF.Assembly.GetType("RTFConverter.QuestionInfo").GetMethod("PostProcess").Invoke(Nothing, Nothing)
                                   End Sub
        ' A Windows Forms Timer ticks through the message loop of this thread. Its ticks arrive
        ' while the converter's dialog runs during LoadExamviewRTF.
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmParser")
                                    ' Each tick returns early until frmParser is open and its
                                    ' progress bar has reached 50.
                                    If oDialog Is Nothing OrElse Not oDialog.Controls.Find("prbarProgress", True).Cast(Of ProgressBar)().Any(Function(p) p.Value >= 50) Then Return
                                    ' The timer is stopped first so that a later tick cannot seed
                                    ' the list and click a second time.
                                    oTimer.Stop()
                                    SeedWalk()
                                    ' Clicking Cancel closes the dialog, which lets
                                    ' LoadExamviewRTF return with a session built from the seeded
                                    ' list.
                                    oDialog.Controls.Find("btnCancel", True).Cast(Of Button)().First().PerformClick()
                                End Sub
        oTimer.Start()

        Dim oSession As TTSession = New TTImportRTF().LoadExamviewRTF(sFile)

        Assert.Equal(6, oSession.QuestionCount)
        Dim oMC = DirectCast(oSession.Questions(0), MultiChoiceQuestion)
        Assert.Equal("What is 2 + 2?", oMC.Text)
        ' Each question converted from RTF carries kRTFFLAG set to 'True'.
        Assert.Equal("True", oMC.TTProperty(TTImportRTF.kRTFFLAG))
        ' Answers that are not the key get NoValue rather than Incorrect. Key B marks index 1 as
        ' correct.
        Assert.Equal({TTValueType.NoValue, TTValueType.Correct}, oMC.Answers.Select(Function(a) a.ValueType).ToArray())
        Dim oMR = DirectCast(oSession.Questions(1), MultiChoiceQuestion)
        ' Key 'A,C' gives two correct answers and a ResponseLimit of 2.
        Assert.Equal(2, oMR.ResponseLimit)
        Assert.Equal({TTValueType.Correct, TTValueType.NoValue, TTValueType.Correct}, oMR.Answers.Select(Function(a) a.ValueType).ToArray())
        ' A text key with no choices becomes a ShortAnswer question whose keyword is that text.
        Assert.Equal({"Jupiter"}, DirectCast(oSession.Questions(2), ShortAnswerQuestion).Keywords.ToArray())
        ' A numeric key with no choices is expected to give a question whose Correct score is 2.5.
        Assert.Equal(2.5, oSession.Questions(3).ScoringInfo.Correct)
        Dim oTF = DirectCast(oSession.Questions(4), MultiChoiceQuestion)
        ' Key T with no choices is expected to create True and False answers, with True correct.
        Assert.Equal({"True", "False"}, oTF.Answers.Select(Function(a) a.Text).ToArray())
        Assert.Equal(TTValueType.Correct, oTF.Answers(0).ValueType)
        ' The empty key gives an Essay question.
        Assert.Equal(TTQuestionType.Essay, oSession.Questions(5).TPQuestionType)
    End Sub
End Class
