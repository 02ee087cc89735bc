Imports Lorvonia.TTSessionLibrary
Imports MivoRia

' The control reads and writes the shared standards settings, as StandardsTests does.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The standards control as frmStandards hosts it.</summary>
Public Class MivoRiaControlTests

    <Fact>
    Public Sub SelectedQuestionShowsItsStandardsAndTakesAnAddedOne()
        ' The file is written before the control is created, so cboLists can offer its name
        ' without the .tps extension, "Test Set".
        Directory.CreateDirectory(Common.g_CustomStandardsPath)
        Dim sFile As String = Path.Combine(Common.g_CustomStandardsPath, "Test Set.tps")
        File.WriteAllText(sFile, "<standardslist><standard id=""A1"" category=""statestandard"">Adds fractions</standard></standardslist>")
        ' The question starts with one standard whose ID is empty, so only the standard added
        ' later can match ID A1.
        Dim q As New MultiChoiceQuestion(Nothing)
        q.Standards.Add(New TTStandard("", "Reads maps"))
        Try
            Using f As New System.Windows.Forms.Form, uc As New MivoRia.MivoRia()
                f.Controls.Add(uc)
                f.Show()
                Dim added As Integer = 0
                ' Counts how often StandardAdded is raised; one click of btnAdd must raise it
                ' exactly once.
                AddHandler uc.StandardAdded, Sub() added += 1
                uc.QuestionSelected(q)
                uc.ToggleStandardEditing(True)
                ' Before anything is added, only the question's own standard is listed.
                Assert.Equal({"Reads maps"}, uc.lstAssigned.Items.Cast(Of String)())

                uc.cboLists.SelectedIndex = uc.cboLists.Items.IndexOf("Test Set")
                uc.lstAvailable.SelectedIndex = uc.lstAvailable.Items.IndexOf("Adds fractions")
                ' After the click, the question holds A1 with Source equal to the file's category
                ' attribute, and lstAssigned grows from 1 to 2 entries.
                uc.btnAdd.PerformClick()

                Assert.Equal(1, added)
                Assert.Equal("statestandard", Assert.Single(q.Standards, Function(s) s.ID = "A1").Source)
                Assert.Equal(2, uc.lstAssigned.Items.Count)
            End Using
        Finally
            ' The file is removed in Finally, so it is gone even when an assertion fails.
            File.Delete(sFile)
        End Try
    End Sub

End Class
