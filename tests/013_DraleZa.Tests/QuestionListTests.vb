' Tests of the Content tab's question-list jobs of the main program (013): wizard, favourites, editor, import, export, delete, versions.
Imports System.Reflection

''' <summary>
''' Each test gets its own temporary program folder, and every message box shown during it is
''' recorded in _messages and answered OK instead of being displayed. Dispose restores the earlier
''' display handler, unhooks CloseDialogs from Idle and deletes the folder.
''' </summary>
Public Class QuestionListTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets a folder name of its own. The
    ''' "N" format gives 32 hex digits with no dashes.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013ql_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        UseProgramFolder(_dir)
        ' Initialize is called only when no response source exists yet, so a source left by an
        ' earlier test in the same process is reused rather than made twice.
        If ResponseDevices.m_oResponseSource Is Nothing Then ResponseDevices.Initialize()
        ' Message boxes are recorded (and answered OK) instead of shown.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(CYVIRO.TTMsgBox).TypeHandle)
        ' The TTMsgBox type initializer has just been forced to run, and it runs at most once. It
        ' therefore cannot run in the middle of a test, after the test's handler is in place. The
        ' handler it leaves is saved here so Dispose can put it back.
        _oldHandler = TTMessageBox.DisplayHandler
        ' OK is returned whatever buttons the box offers. Field initializers run before this
        ' constructor body, so _messages already exists when the lambda first runs.
        TTMessageBox.DisplayHandler = Function(d, o)
                                          _messages.Add(d.Message)
                                          Return MsgBoxResult.Ok
                                      End Function
    End Sub

    ''' <summary>
    ''' Tests compare exact counts, so an unexpected extra box makes them fail.
    ''' </summary>
    Private ReadOnly _messages As New List(Of String)
    Private ReadOnly _oldHandler As Func(Of TTMessageBoxDetails, IWin32Window, MsgBoxResult)

    ''' <summary>
    ''' RemoveHandler does nothing for a handler that was never added, so this is harmless in tests
    ''' that never hooked CloseDialogs. Deletion errors are ignored, for example when a file in the
    ''' folder is still open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf CloseDialogs
        TTMessageBox.DisplayHandler = _oldHandler
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>Fills the wizard, clicks Create and returns the file it was to write (the editor it opens afterwards needs the main window).</summary>
    Private Function RunWizard(ByVal sName As String, ByVal nQuestions As Integer, Optional ByVal setUp As Action(Of TTQuestionListWizard) = Nothing) As String
        Using oForm As New frmQuestionListWizard
            Dim oWizard As TTQuestionListWizard = oForm.Controls.OfType(Of TTQuestionListWizard).Single()
            oForm.QuestionListDirectory = Repository.QuestionListDirectory
            oForm.Show()
            ' setUp runs after Show and before the name and count are typed, so a choice it makes
            ' (question type or favourite) is in place when Create is clicked.
            If setUp IsNot Nothing Then setUp(oWizard)
            oWizard.tbName.Text = sName
            oWizard.tbNumQuestions.Text = CStr(nQuestions)
            ' Record.Exception swallows whatever the click throws, such as the failure of opening
            ' the editor without a main window. Callers check the file instead.
            Record.Exception(Sub() oWizard.btnCreateList.PerformClick())
        End Using
        ' The path is built from the name, not read back from the wizard, so it is returned even
        ' when nothing was written. Callers assert on the file when that matters.
        Return Path.Combine(Repository.QuestionListDirectory, sName & ".tpqx")
    End Function

    ''' <summary>
    ''' Gives the prefix, a space and the first six hex digits of a new GUID, e.g. "Fav 3f9a1c", so
    ''' names in the list folder differ between tests and runs.
    ''' </summary>
    Private Function NewName(ByVal sPrefix As String) As String
        Return sPrefix & " " & Guid.NewGuid().ToString("N").Substring(0, 6)
    End Function

    <Fact>
    Public Sub Wizard_NewQuestionList_WritesListWithItsQuestions()
        Dim sName As String = "Wizard " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Using oForm As New frmQuestionListWizard
            Dim oWizard As TTQuestionListWizard = oForm.Controls.OfType(Of TTQuestionListWizard).Single()
            oForm.QuestionListDirectory = Repository.QuestionListDirectory
            oForm.Show()
            oWizard.tbName.Text = sName
            oWizard.tbNumQuestions.Text = "3"
            ' After saving, the wizard opens the editor of the main window (not made in this test).
            Record.Exception(Sub() oWizard.btnCreateList.PerformClick())
        End Using
        Dim sFile As String = Path.Combine(Repository.QuestionListDirectory, sName & ".tpqx")
        ' The loaded list must hold exactly the count typed into tbNumQuestions.
        Assert.True(File.Exists(sFile))
        Dim oList As TTSession = Repository.LoadQuestionListFile(sFile, Repository.WorkingQuestionListPath, True)
        Assert.Equal(3, oList.QuestionCount)
    End Sub

    <Fact>
    Public Sub Wizard_FromFavourite_UsesTheSavedTemplate()
        Dim sFavourite As String = NewName("Fav")
        ' The favourites dialog is modal: name the template, add it and save.
        Dim onIdle As EventHandler = Sub(sender, e)
                                         ' Idle fires inside the modal dialog's own message loop,
                                         ' so this handler drives a dialog that would otherwise
                                         ' block the test. ToList copies OpenForms first because
                                         ' clicking Save can close the dialog during the loop.
                                         For Each oDialog In Application.OpenForms.OfType(Of frmQuestionListFavorites).Where(Function(f) f.Modal).ToList()
                                             oDialog.txtTemplateName.Text = sFavourite
                                             oDialog.btnAdd.PerformClick()
                                             oDialog.btnSave.PerformClick()
                                         Next
                                     End Sub
        ' The handler is added before the click that opens the dialog. It is removed in Finally so
        ' a failed test cannot leave it driving dialogs in later tests.
        AddHandler Application.Idle, onIdle
        Try
            Using oForm As New frmQuestionListWizard
                Dim oWizard As TTQuestionListWizard = oForm.Controls.OfType(Of TTQuestionListWizard).Single()
                oForm.Show()
                oWizard.cboQuestionType.SelectedIndex = 1 ' true/false
                oWizard.btnSaveAsFavorite.PerformClick()
            End Using
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try

        ' The favourite is located by comparing each combo item's ToString with its name. If it is
        ' missing, FindIndex gives -1, which leaves the combo with no selection.
        Dim sFile As String = RunWizard(NewName("FromFav"), 2, Sub(w) w.cboFavorites.SelectedIndex = w.cboFavorites.Items.Cast(Of Object).ToList().FindIndex(Function(o) o.ToString() = sFavourite))
        ' The template is removed and the templates saved before the assertions, so a failing
        ' assertion cannot leave it behind.
        Repository.QuestionListTemplates.RemoveAll(Function(t) t.Name = sFavourite)
        Repository.SaveQuestionListTemplates()
        Dim oList As TTSession = Repository.LoadQuestionListFile(sFile, Repository.WorkingQuestionListPath, True)
        Assert.Equal(2, oList.QuestionCount)
        ' DirectCast throws unless every question is a MultiChoiceQuestion. TrueFalse shows that
        ' the favourite's true/false type carried over.
        Assert.All(oList.Questions, Sub(q) Assert.True(DirectCast(q, MultiChoiceQuestion).TrueFalse))
    End Sub

    <Fact>
    Public Sub Wizard_MoreThan50TrueFalse_WarnsAfterSaving()
        ' 51 is the smallest count above 50. The file must be written and the size warning shown.
        Dim sFile As String = RunWizard(NewName("TF"), 51, Sub(w) w.cboQuestionType.SelectedIndex = 1)
        Assert.True(File.Exists(sFile))
        Assert.Contains(DraleZa.My.Resources.Localization.QuestionListSizeMessage, _messages)
    End Sub

    <Fact>
    Public Sub Wizard_NameTakenOrInvalid_WritesNothing()
        Dim sName As String = NewName("Taken")
        ' The first run writes a one-question list and must show no box, because exactly two
        ' messages are expected at the end.
        Dim sFile As String = RunWizard(sName, 1)
        Dim dWritten As Date = File.GetLastWriteTimeUtc(sFile)
        ' The same name again, with 3 questions, must leave the file at 1 question and show the
        ' name-exists box.
        RunWizard(sName, 3)
        Assert.Equal(1, Repository.LoadQuestionListFile(sFile, Repository.WorkingQuestionListPath, True).QuestionCount)
        Assert.Contains(DraleZa.My.Resources.Localization.QuestionList_NameExists, _messages)
        ' If "a/b" were taken as a file name it would point into a subfolder "a". This run must
        ' add the second message and create no such folder.
        RunWizard("a/b", 1)
        Assert.Equal(2, _messages.Count)
        Assert.False(Directory.Exists(Path.Combine(Repository.QuestionListDirectory, "a")))
    End Sub

    <Fact>
    Public Sub EditQuestionList_NewNameRenamesTheFile()
        Dim sOld As String = RunWizard(NewName("Edit"), 1)
        ' The Content tab loads the list from its listing's path, which is written with backslashes.
        Dim oList As TTSession = Repository.LoadQuestionListFile(sOld.Replace("/", "\"), Repository.WorkingQuestionListPath, True)
        Dim sName As String = NewName("Renamed")
        Using oForm As New frmEditQuestionList(oList)
            oForm.Show()
            ' The text boxes are taken in order from the form's single TableLayoutPanel. The
            ' assertions show the first is the name and the second the description.
            Dim oBoxes = oForm.Controls.OfType(Of TableLayoutPanel).Single().Controls.OfType(Of TextBox).ToList()
            oBoxes(0).Text = sName
            oBoxes(1).Text = "Week 2"
            ' A DialogResult of OK means the edit was accepted.
            oForm.AcceptButton.PerformClick()
            Assert.Equal(DialogResult.OK, oForm.DialogResult)
        End Using
        ' The rename must move the file, not copy it: the old path is gone and the new one carries
        ' the description.
        Assert.False(File.Exists(sOld))
        Dim oRead As TTSession = Repository.LoadQuestionListFile(Path.Combine(Repository.QuestionListDirectory, sName & ".tpqx"), Repository.WorkingQuestionListPath, True)
        Assert.Equal("Week 2", oRead.Description)
    End Sub

    <Fact>
    Public Sub EditQuestionList_NameOfAnotherList_Refused()
        Dim sOther As String = NewName("Other")
        RunWizard(sOther, 1)
        Dim sOld As String = RunWizard(NewName("Mine"), 1)
        ' The Content tab loads the list from its listing's path, which is written with backslashes.
        Dim oList As TTSession = Repository.LoadQuestionListFile(sOld.Replace("/", "\"), Repository.WorkingQuestionListPath, True)
        Using oForm As New frmEditQuestionList(oList)
            oForm.Show()
            ' The first box is given the name of the other, existing list.
            oForm.Controls.OfType(Of TableLayoutPanel).Single().Controls.OfType(Of TextBox).First().Text = sOther
            oForm.AcceptButton.PerformClick()
            ' The refusal keeps the dialog from returning OK. The original file stays, and the
            ' refusal is the single message shown.
            Assert.NotEqual(DialogResult.OK, oForm.DialogResult)
        End Using
        Assert.True(File.Exists(sOld))
        Assert.Equal(1, _messages.Count)
    End Sub

    <Fact>
    Public Sub ImportContent_EachFormatOfTheDialog_LandsInTheFolder()
        ' The source folder path has backslashes and a trailing one, so each file's path is built
        ' by plain concatenation.
        Dim sSource As String = _dir.Replace("/", "\") & "\"
        Dim oList As New TTSession(TTSessionType.QuestionList)
        oList.AddQuestion(TTQuestionType.SingleResponse).Text = "From tpqx"
        Repository.SaveQuestionListFile(oList, sSource & "A.tpqx")
        ' Expected counts below: A 1, B 1 (one slide), C 2 (two question elements in its one
        ' version), D 1.
        File.WriteAllText(sSource & "B.tpq", "<slides><slide type='Q' cvalue='1'><question>Capital?</question><answers><answer value='Incorrect'>Rome</answer><answer value='3'>Paris</answer></answers></slide></slides>")
        File.WriteAllText(sSource & "C.tky", "<answerkey description='Unit 2' correctvalue='2' incorrectvalue='0'><versions><version code='B'><questions>" &
            "<question type='Q' maxresponse='3'><answers><answer>B</answer></answers></question><question type='Q' maxresponse='2'><answers><answer>A</answer></answers></question></questions></version></versions></answerkey>")
        File.WriteAllText(sSource & "D.xml", "<examview><question-bank-names><question-bank bank-id='42'/></question-bank-names>" &
            "<question type='mc'><text>Largest planet?</text><choices><choice>Mars</choice><choice>Jupiter</choice></choices><answer>B</answer></question></examview>")
        ' Only the arrival of E.pptx in the target folder is checked, not its content.
        File.WriteAllBytes(sSource & "E.pptx", {80, 75, 5, 6})
        Dim sFolder As String = NewName("Imported")
        ' The target ends with a backslash and is passed as is. The checks read it back through
        ' Path.Combine.
        Dim sTarget As String = Repository.QuestionListDirectory & sFolder & "\"
        ' CloseDialogs stays hooked to Idle for the rest of the test; Dispose removes it.
        AddHandler Application.Idle, AddressOf CloseDialogs

        Dim oFiles As New List(Of Common.ImportFileInfo)
        For Each sFile In {"A.tpqx", "B.tpq", "C.tky", "D.xml", "E.pptx"}
            ' With DestinationFolder empty, the assertions expect each file directly in sFolder,
            ' not in a subfolder of it.
            oFiles.Add(New Common.ImportFileInfo With {.SourcePath = sSource & sFile, .DestinationFolder = ""})
        Next
        Common.ImportContent(oFiles, sTarget)

        Dim sDir As String = Path.Combine(Repository.QuestionListDirectory, sFolder)
        ' Each of A to D must be converted to a .tpqx of the same base name. The counts are
        ' compared in order A, B, C, D.
        Dim oCounts = {"A", "B", "C", "D"}.Select(Function(n) Repository.LoadQuestionListFile(Path.Combine(sDir, n & ".tpqx"), Repository.WorkingQuestionListPath, True).QuestionCount)
        Assert.Equal({1, 1, 2, 1}, oCounts.ToArray())
        Assert.True(File.Exists(Path.Combine(sDir, "E.pptx")))
        ' The whole import must run without a single message box.
        Assert.Empty(_messages)
    End Sub

    <Fact>
    Public Sub ExportQuestionList_ReadOnlyCopiesKeepTheirSubfolder()
        Dim sSub As String = NewName("Share")
        Dim sWeek As String = NewName("Week")
        Dim sOut As String = Path.Combine(_dir, "out")
        Directory.CreateDirectory(sOut)
        Using oForm As New frmExportQuestionList
            oForm.Show()
            ' One list sits in a subfolder of the list directory and one at its top. Both items
            ' have the text "Quiz", and Tag holds the full path, so the copies' names must come
            ' from the paths.
            For Each sFile In {Repository.QuestionListDirectory & sSub & "\Quiz.tpqx", Repository.QuestionListDirectory & sWeek & ".tpqx"}
                Dim oList As New TTSession(TTSessionType.QuestionList)
                oList.AddQuestion(TTQuestionType.SingleResponse).Text = "Shared"
                Repository.SaveQuestionListFile(oList, sFile)
                oForm.lvwQuestionLists.Items.Add(New ListViewItem("Quiz") With {.Tag = sFile, .Checked = True})
            Next
            oForm.txtOutputDirectory.Text = sOut
            ' With read-only on, the copy must load with IsReadOnly set and its question text
            ' intact.
            oForm.chkReadOnly.Checked = True
            oForm.btnExport.PerformClick()
            Assert.Equal(DialogResult.OK, oForm.DialogResult)
        End Using
        ' The subfolder is rebuilt under the output folder: "Share xxxxxx\Quiz.tpqx" becomes
        ' out\"Share xxxxxx"\Quiz.tpqx.
        Dim oCopy As TTSession = Repository.LoadQuestionListFile(Path.Combine(sOut, sSub, "Quiz.tpqx"), Repository.WorkingQuestionListPath, True)
        Assert.True(oCopy.IsReadOnly)
        Assert.Equal("Shared", oCopy.Question(0).Text)
        Assert.True(File.Exists(Path.Combine(sOut, sWeek & ".tpqx")))
    End Sub

    <Fact>
    Public Sub Versions_AddFromTheListsQuestions_SameCodeRefused()
        Dim oList As TTSession = TwoQuestions()
        ' The dialog is modal: enter code 2 from the list's questions and click OK; if it stays open, cancel it.
        Dim onIdle As EventHandler = Sub(sender, e)
                                         For Each oDialog In Application.OpenForms.OfType(Of frmVersionAdd).Where(Function(f) f.Modal).ToList()
                                             oDialog.txtCode.Text = "2"
                                             oDialog.optExistingQuestions.Checked = True
                                             oDialog.btnOK.PerformClick()
                                             ' A refused OK leaves the dialog visible, so Cancel
                                             ' closes it and Display returns instead of blocking
                                             ' the test.
                                             If oDialog.Visible Then oDialog.btnCancel.PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            ' The first call adds code 2 and returns OK. The second tries the same code, must be
            ' refused and is then cancelled.
            Assert.Equal(DialogResult.OK, frmVersionAdd.Display(oList))
            Assert.Equal(DialogResult.Cancel, frmVersionAdd.Display(oList))
        Finally
            RemoveHandler Application.Idle, onIdle
            ' Called even when an assertion fails.
            frmVersionAdd.CloseForm()
        End Try
        ' Exactly one version, holding both of the list's questions. StartsWith is used because
        ' the shown text may continue after the warning.
        Assert.Equal(1, oList.VersionCount)
        Assert.Equal(2, oList.Version(0).QuestionCount)
        Assert.Contains(_messages, Function(m) m.StartsWith(DraleZa.My.Resources.Localization.VersionExistsWarning))
    End Sub

    ''' <summary>
    ''' A fresh question list with two single-response questions, "One" and "Two", for the version
    ''' tests. Being Shared, it holds no per-test state.
    ''' </summary>
    Private Shared Function TwoQuestions() As TTSession
        Dim oList As New TTSession(TTSessionType.QuestionList)
        oList.AddQuestion(TTQuestionType.SingleResponse).Text = "One"
        oList.AddQuestion(TTQuestionType.SingleResponse).Text = "Two"
        Return oList
    End Function

    <Fact>
    Public Sub Versions_AddCodeThatIsNoNumber_RefusedWithAMessage()
        Dim oList As TTSession = TwoQuestions()
        Dim oClick As Exception = Nothing
        ' The dialog is modal: a pasted code of letters, then OK; if it stays open, cancel it.
        Dim onIdle As EventHandler = Sub(sender, e)
                                         For Each oDialog In Application.OpenForms.OfType(Of frmVersionAdd).Where(Function(f) f.Modal).ToList()
                                             oDialog.txtCode.Text = "abc"
                                             oDialog.optExistingQuestions.Checked = True
                                             ' The outcome is stored outside the handler, so an
                                             ' exception thrown during the click is checked by
                                             ' Assert.Null instead of escaping into the message
                                             ' loop.
                                             oClick = Record.Exception(Sub() oDialog.btnOK.PerformClick())
                                             If oDialog.Visible Then oDialog.btnCancel.PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            Assert.Equal(DialogResult.Cancel, frmVersionAdd.Display(oList))
        Finally
            RemoveHandler Application.Idle, onIdle
            frmVersionAdd.CloseForm()
        End Try
        ' The refusal must come as exactly one message box, with no exception and no version
        ' added.
        Assert.Null(oClick)
        Assert.Equal(0, oList.VersionCount)
        Assert.Single(_messages)
    End Sub

    <Fact>
    Public Sub Versions_EditCodeNotYetInTheList_KeepsTheChosenQuestionUnderThatCode()
        Dim oList As TTSession = TwoQuestions()
        ' The dialog is modal: put the second question into the version and save.
        Dim onIdle As EventHandler = Sub(sender, e)
                                         For Each oDialog In Application.OpenForms.OfType(Of frmVersionEdit).Where(Function(f) f.Modal).ToList()
                                             ' The row's Tag carries the second question's GUID.
                                             oDialog.lstvVersionList.Items.Add("Two").Tag = oList.Question(1).GUID
                                             oDialog.btnSaveEdits.PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            ' Code "3" is not yet in the list, so saving must create that version, holding only
            ' "Two".
            Assert.Equal(DialogResult.OK, frmVersionEdit.Display(oList, "3"))
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try
        Assert.Equal(1, oList.VersionCount)
        Assert.Equal(1, oList.Version("3").QuestionCount)
        Assert.Equal("Two", oList.Version("3").Questions(0).Text)
    End Sub

    <Fact>
    Public Sub Versions_ShortAnswerRowOfAVersion_CorrectTextSetsTheKeywords()
        Dim oList As New TTSession(TTSessionType.QuestionList)
        Dim oQuestion As ShortAnswerQuestion = CType(oList.AddQuestion(TTQuestionType.ShortAnswer), ShortAnswerQuestion)
        ' The blade wraps what the version returns for the question, not the question itself. The
        ' assertion checks that the keywords still reach the list's ShortAnswerQuestion.
        Dim oBlade As New QuestionBlade(oList.AddVersion("1").AddQuestion(oQuestion))
        ' A semicolon separates keywords: "cat;dog" gives two keywords in the order typed.
        oBlade.CorrectText = "cat;dog"
        Assert.Equal({"cat", "dog"}, oQuestion.Keywords.ToArray())
    End Sub

    ''' <summary>Types correct answers into a question's box and returns the bullets of the answers marked correct.</summary>
    Private Shared Function TypeCorrectAnswers(ByVal style As TTBulletStyle, ByVal sTyped As String) As String()
        Dim oQuestion As MultiChoiceQuestion = CType(New TTSession(TTSessionType.QuestionList).AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        ' Answers are added until there are 10, whatever the starting count, so two-digit bullets
        ' such as "10" exist.
        While oQuestion.AnswerCount < 10 : oQuestion.AddAnswer("x") : End While
        oQuestion.BulletStyle = style
        ' The bullet style is set before CorrectText, so the typed text is read against that
        ' style.
        Dim oBlade As New QuestionBlade(oQuestion) With {.CorrectText = sTyped}
        ' Bullets are read back in answer order through GetBullet.
        Return Enumerable.Range(0, 10).Where(Function(i) oQuestion.Answers(i).IsCorrect).Select(Function(i) oQuestion.GetBullet(i)).ToArray()
    End Function

    <Fact>
    Public Sub Editor_CorrectAnswersTypedAsLetters_AreMarkedCorrect()
        ' Upper-case letter bullets, separated by "; ": B and D are marked.
        Assert.Equal({"B", "D"}, TypeCorrectAnswers(TTBulletStyle.ALPHA_UPPER, "B; D"))
    End Sub

    <Fact>
    Public Sub Editor_TenthAnswerTypedAfterAnother_IsMarkedCorrect()
        ' "10" must be taken as one answer, not as 1 and 0, so answers 2 and 10 are marked.
        Assert.Equal({"2", "10"}, TypeCorrectAnswers(TTBulletStyle.NUMERIC, "2, 10"))
    End Sub

    <Fact>
    Public Sub Editor_LetterTypedWithNumericBullets_IsSkipped()
        ' The letter B matches no numeric bullet and is dropped, leaving 2. With NUMERIC_ZERO and
        ' a space separator, "3 x" marks only bullet "3".
        Assert.Equal({"2"}, TypeCorrectAnswers(TTBulletStyle.NUMERIC, "B, 2"))
        Assert.Equal({"3"}, TypeCorrectAnswers(TTBulletStyle.NUMERIC_ZERO, "3 x"))
    End Sub

    <Fact>
    Public Sub Versions_RenameEditedThenCancelled_ListStaysUnchanged()
        Dim oList As TTSession = TwoQuestions()
        oList.AddVersion("1")
        oList.AddVersion("2")
        ' Clean makes IsDirty start False, so the final check shows the cancelled rename did not
        ' set it.
        oList.Clean()
        ' The dialog is modal: give the first version code 5 in its edit box, then cancel.
        Dim onIdle As EventHandler = Sub(sender, e)
                                         For Each oDialog In Application.OpenForms.OfType(Of frmVersionRename).Where(Function(f) f.Modal).ToList()
                                             oDialog.lstVersions.SelectedIndex = 0
                                             ' CreateEditBox and AfterEdit are private, so they
                                             ' are called by reflection. The edit box is then the
                                             ' single TTNumericBox among the list's controls.
                                             GetType(frmVersionRename).GetMethod("CreateEditBox", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oDialog, {oDialog.lstVersions})
                                             oDialog.lstVersions.Controls.OfType(Of CYVIRO.TTNumericBox).Single().Text = "5"
                                             GetType(frmVersionRename).GetMethod("AfterEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oDialog, Nothing)
                                             ' Cancel must discard the edit: codes stay "1" and
                                             ' "2" in order, and the list is not dirty.
                                             oDialog.btnCancel.PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            frmVersionRename.Display(oList)
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try
        Assert.Equal({"1", "2"}, oList.Versions.Select(Function(v) CStr(v.Code)).ToArray())
        Assert.False(oList.IsDirty)
    End Sub

End Class
