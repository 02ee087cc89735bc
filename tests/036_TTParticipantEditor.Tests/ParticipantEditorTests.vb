''' <summary>The participant editor as the main program opens it: a new list, and a course's list, saved to the repository.</summary>
Public Class ParticipantEditorTests

    ''' <summary>
    ''' Clears the repository's master directory and initialises the repository again, so each fact
    ''' starts with no courses.
    ''' </summary>
    Private Shared Sub FreshRepository()
        Repository.SetRelativePaths()
        TTDirectory.DeleteIfExists(Repository.MasterDirectory)
        Repository.Initialize()
    End Sub

    Private Shared Sub EditCell(ByVal oEditor As TTParticipantListEditor, ByVal iRow As Integer, ByVal sHeader As String, ByVal sValue As String)
        oEditor.dgvParticipants.Rows(iRow).Cells(sHeader).Value = sValue
    End Sub

    <Fact>
    Public Sub NewListWithAnAddedParticipantIsSavedAsACourse()
        FreshRepository()
        Using frm As New frmParticipantEditor
            Assert.True(frm.CreateParticipantList(Nothing))
            frm.Show()
            Dim oEditor As TTParticipantListEditor = frm.oTTParticipantEditor
            oEditor.btnAddParticipant.PerformClick()
            EditCell(oEditor, 0, TTParticipantList.FIRST_NAME, "Ada")
            EditCell(oEditor, 0, TTParticipantList.DEVICE_ID, "0012AB34")
            ' The editor normalises the typed device ID, dropping its leading zeros.
            Assert.Equal("12AB34", oEditor.dgvParticipants.Rows(0).Cells(TTParticipantList.DEVICE_ID).Value)
            Assert.True(oEditor.IsDirty)

            ' Saving under a name creates the course and clears the dirty flag.
            Assert.True(oEditor.SaveParticipantList("Period 1", False))
            Assert.False(oEditor.IsDirty)
        End Using

        ' Reloads from disk, so the lookup below reads what was saved rather than the editor's
        ' in-memory list.
        Repository.Initialize()
        Dim oList As TTParticipantList = Repository.Courses.Single(Function(c) c.Name = "Period 1").OpenCourse.MasterList
        Dim oPart As TTParticipant = oList.Participants("12AB34")
        Assert.Equal("Ada", oPart.FirstName)
    End Sub

    <Fact>
    Public Sub CourseListIsUpdatedAndADeviceHeldTwiceIsNotSaved()
        FreshRepository()
        Dim oList As New TTParticipantList With {.Name = "Biology"}
        oList.AddHeader(TTParticipantList.LAST_NAME)
        Dim oFirst As TTParticipant = oList.AddParticipant()
        oFirst.ID = "s1"
        oFirst.Register("111111")
        Dim oCourse As TTCourse = Repository.CreateCourse(oList)

        Using frm As New frmParticipantEditor
            Assert.True(frm.ShowParticipantList(oCourse.MasterList, oCourse, Nothing))
            frm.Show()
            Dim oEditor As TTParticipantListEditor = frm.oTTParticipantEditor
            EditCell(oEditor, 0, TTParticipantList.LAST_NAME, "Lovelace")
            ' Grid edits stay in the editor until saved, so the course's list still holds the old
            ' last name.
            Assert.NotEqual("Lovelace", oCourse.MasterList.Participants(0).LastName)
            Assert.True(oEditor.SaveParticipantList("", False))
            Assert.Equal("Lovelace", oCourse.MasterList.FindParticipantByID("s1").LastName)

            oEditor.btnAddParticipant.PerformClick()
            ' The new row gets the device ID already registered to s1. Saving is therefore
            ' refused, the editor stays dirty, and the course list keeps its one participant.
            EditCell(oEditor, 1, TTParticipantList.DEVICE_ID, "111111")
            Assert.False(oEditor.SaveParticipantList("", False))
            Assert.True(oEditor.IsDirty)
            Assert.Equal(1, oCourse.MasterList.Count)
        End Using
    End Sub

End Class
