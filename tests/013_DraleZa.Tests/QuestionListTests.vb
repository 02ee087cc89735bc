' Tests of the Content tab's question-list jobs of the main program (013): wizard, favourites, editor, import, export, delete.
Imports System.Reflection

Public Class QuestionListTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "draleza013ql_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Repository.SetRelativePaths()
        Repository.Initialize()
        Common.g_oSettings = New TCSettings()
        Common.g_oSettings.SetPath(Path.Combine(_dir, ".settings"))
        If ResponseDevices.m_oResponseSource Is Nothing Then ResponseDevices.Initialize()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf CloseDialogs
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>Closes whatever modal dialog the code under test opens (a person would click it away).</summary>
    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal Then f.Close()
        Next
    End Sub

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
        Assert.True(File.Exists(sFile))
        Dim oList As TTSession = Repository.LoadQuestionListFile(sFile, Repository.WorkingQuestionListPath, True)
        Assert.Equal(3, oList.QuestionCount)
    End Sub

End Class
