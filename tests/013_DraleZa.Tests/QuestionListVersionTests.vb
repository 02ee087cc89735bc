' Tests of the Content tab's question-list versions in the main program (013): adding, editing and renaming them.
Imports System.Reflection

Public Class QuestionListVersionTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013qv_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _messages As New List(Of String)
    Private ReadOnly _oldHandler As Func(Of TTMessageBoxDetails, IWin32Window, MsgBoxResult)

    Public Sub New()
        UseProgramFolder(_dir)
        If ResponseDevices.m_oResponseSource Is Nothing Then ResponseDevices.Initialize()
        ' Message boxes are recorded (and answered OK) instead of shown.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(CYVIRO.TTMsgBox).TypeHandle)
        _oldHandler = TTMessageBox.DisplayHandler
        TTMessageBox.DisplayHandler = Function(d, o)
                                          _messages.Add(d.Message)
                                          Return MsgBoxResult.Ok
                                      End Function
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TTMessageBox.DisplayHandler = _oldHandler
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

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
                                             oDialog.lstvVersionList.Items.Add("Two").Tag = oList.Question(1).GUID
                                             oDialog.btnSaveEdits.PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            Assert.Equal(DialogResult.OK, frmVersionEdit.Display(oList, "3"))
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try
        Assert.Equal(1, oList.VersionCount)
        Assert.Equal(1, oList.Version("3").QuestionCount)
        Assert.Equal("Two", oList.Version("3").Questions(0).Text)
    End Sub

    <Fact>
    Public Sub Versions_RenameEditedThenCancelled_ListStaysUnchanged()
        Dim oList As TTSession = TwoQuestions()
        oList.AddVersion("1")
        oList.AddVersion("2")
        oList.Clean()
        ' The dialog is modal: give the first version code 5 in its edit box, then cancel.
        Dim onIdle As EventHandler = Sub(sender, e)
                                         For Each oDialog In Application.OpenForms.OfType(Of frmVersionRename).Where(Function(f) f.Modal).ToList()
                                             oDialog.lstVersions.SelectedIndex = 0
                                             GetType(frmVersionRename).GetMethod("CreateEditBox", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oDialog, {oDialog.lstVersions})
                                             oDialog.lstVersions.Controls.OfType(Of CYVIRO.TTNumericBox).Single().Text = "5"
                                             GetType(frmVersionRename).GetMethod("AfterEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oDialog, Nothing)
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
