' The bar's session menu: save, save as new, reset and continue, and closing the bar with results not saved.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports SyraTix

''' <summary>
''' Runs in the "bar" collection, so no other bar test runs alongside it.
''' </summary>
<Collection("bar")>
Public Class SessionTests
    Inherits BarTestBase

    Public Sub New(fx As BarFixture)
        MyBase.New(fx)
    End Sub

    ''' <summary>A quick two-answer poll with one response from each device given.</summary>
    Private Sub PollOnce(ParamArray devices() As String)
        ' The presses follow the menu click with no wait, and the poll button click ends the
        ' question so it is counted in the session.
        Bar.mnu2Answer.PerformClick()
        For Each d In devices
            Press(d, "1")
        Next
        Bar.btnPoll.PerformClick()
    End Sub

    Private Shared Function QuestionsIn(file As String) As Integer
        ' Loads into a new folder named by a Guid (32 hex digits, no hyphens) with a trailing
        ' separator, so repeated checks never share a folder.
        Return TurningFileIO.LoadSessionFile(file, Path.Combine(Repository.MasterDirectory, "check" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar).QuestionCount
    End Function

    <Fact>
    Public Sub SaveAsksForANameOnceAndSaveAsNewWritesAnotherFile()
        Dim first = Path.Combine(Repository.SessionDirectory, "Monday.tpzx")
        Dim second = Path.Combine(Repository.SessionDirectory, "Monday copy.tpzx")
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub()
                     PollOnce("1A2B3C")
                     Bar.mnuSaveSession.PerformClick()
                 End Sub),
            Once(AddressOf FileDialogShown, Sub() ChooseFile(first)),
            Once(Function() Not FileDialogShown(),
                 Sub()
                     ' Expected "1 False": the file holds the one question, and saving cleared the
                     ' session's dirty flag.
                     seen.Add(QuestionsIn(first) & " " & AnywhereObject.CurrentSession.IsDirty)
                     PollOnce("1A2B3C")
                     ' The session has its file now, so saving asks nothing.
                     Bar.mnuSaveSession.PerformClick()
                     ' Saving again without a dialog rewrote the same file, which now holds two
                     ' questions.
                     seen.Add(QuestionsIn(first).ToString())
                     ' Save as new always asks for a name, opening the dialog the next step
                     ' answers.
                     Bar.mnuSaveAsNewSession.PerformClick()
                 End Sub),
            Once(AddressOf FileDialogShown, Sub() ChooseFile(second)),
            Once(Function() Not FileDialogShown(),
                 Sub() seen.Add(QuestionsIn(second) & " " & Path.GetFileName(AnywhereObject.CurrentSession.FileName))))
        ' The copy holds both questions, and the session now points at the copy.
        Assert.Equal({"1 False", "2", "2 Monday copy.tpzx"}, seen)
    End Sub

    <Fact>
    Public Sub ResetStartsAnEmptySessionAndContinueTakesUpASavedOne()
        Dim saved = Path.Combine(Repository.SessionDirectory, "Tuesday.tpzx")
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub()
                     ' Two devices give the saved question two responses, checked after
                     ' continuing.
                     PollOnce("1A2B3C", "4D5E6F")
                     Bar.mnuSaveSession.PerformClick()
                 End Sub),
            Once(AddressOf FileDialogShown, Sub() ChooseFile(saved)),
            Once(Function() Not FileDialogShown(),
                 Sub()
                     Bar.mnuResetSession.PerformClick()
                     ' Expected "0 0 False": reset leaves no question, a response label of 0 and
                     ' no continued session.
                     seen.Add(AnywhereObject.CurrentSession.QuestionCount & " " & Bar.lblResponses.Text & " " & AnywhereObject.WasContinued)
                     Bar.mnuContinueSession.PerformClick()
                 End Sub),
            Once(AddressOf FileDialogShown, Sub() ChooseFile(saved)),
            Once(Function() Not FileDialogShown(),
                 Sub()
                     ' Expected "1 2 True": the saved question comes back with both responses, and
                     ' the session is marked continued.
                     seen.Add(AnywhereObject.CurrentSession.QuestionCount & " " & AnywhereObject.CurrentSession.Question(0).ResponseCount & " " & AnywhereObject.WasContinued)
                     ' A new poll is added after the continued question, giving two.
                     PollOnce("1A2B3C")
                     seen.Add(AnywhereObject.CurrentSession.QuestionCount.ToString())
                 End Sub))
        Assert.Equal({"0 0 False", "1 2 True", "2"}, seen)
    End Sub

    <Fact>
    Public Sub ClosingSavesWithoutAskingWhenSessionsAreSavedAutomatically()
        ' With auto-save on, closing must write the session without asking first.
        Settings.AutoSaveSessions = True
        Dim before = Directory.GetFiles(Repository.SessionDirectory, "*.tpzx").Length
        Dim asked As Boolean = False
        RunBar("", Repository.Auto,
            [Do](Sub()
                     PollOnce("1A2B3C")
                     Bar.btnClose.PerformClick()
                 End Sub),
            Once(Function() Visible(Of TTUserControls.frmUnsavedSession)() IsNot Nothing, Sub() asked = True))
        ' The unsaved-session dialog never appeared, so the handler never ran.
        Assert.False(asked)
        ' Closing wrote exactly one new session file.
        Assert.Equal(before + 1, Directory.GetFiles(Repository.SessionDirectory, "*.tpzx").Length)
    End Sub

    <Fact>
    Public Sub ClosingWithUnsavedResultsAsksAndCancelKeepsTheBarOpen()
        ' Backups are turned on so that closing without saving can be checked for a backup below.
        Settings.BackupSessions = True
        Dim backups = Directory.GetFiles(Repository.RepositoryBackupDirectory).Length
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub()
                     PollOnce("1A2B3C")
                     Bar.btnClose.PerformClick()
                 End Sub),
            Once(Function() Visible(Of TTUserControls.frmUnsavedSession)() IsNot Nothing,
                 Sub() CType(Visible(Of TTUserControls.frmUnsavedSession)().Controls("btnCancel"), IButtonControl).PerformClick()),
            Once(Function() Visible(Of TTUserControls.frmUnsavedSession)() Is Nothing,
                 Sub()
                     ' Cancel left the bar open with its one question, giving "True 1".
                     seen.Add(Bar.Visible & " " & AnywhereObject.CurrentSession.QuestionCount)
                     ' Closing again brings the dialog back, this time answered with Don't Save.
                     Bar.btnClose.PerformClick()
                 End Sub),
            Once(Function() Visible(Of TTUserControls.frmUnsavedSession)() IsNot Nothing,
                 Sub() CType(Visible(Of TTUserControls.frmUnsavedSession)().Controls("btnDontSave"), IButtonControl).PerformClick()))
        Assert.Equal({"True 1"}, seen)
        ' After the bar closes without saving, the session object is gone.
        Assert.Null(AnywhereObject)
        ' Not saving still keeps a backup, since backups are on.
        Assert.Equal(backups + 1, Directory.GetFiles(Repository.RepositoryBackupDirectory).Length)
    End Sub

End Class
