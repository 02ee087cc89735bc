Imports System.Windows.Forms
Imports Lorvonia.TTSessionLibrary
Imports TTResponseGrids

''' <summary>The response grid and the response display as the showbar (003) and the Anywhere bar (023) drive them.</summary>
Public Class ResponseGridTests

    ''' <summary>
    ''' Stub settings in which only TPFontSize has a non-default value. The grid type and cell text
    ''' are set on the grid directly in the facts.
    ''' </summary>
    Private Class GridSettings
        Implements iTTGridSettings
        Public Property TPResponseGridType As TTQuestion.TTResponseGrid Implements iTTGridSettings.TPResponseGridType
        Public Property TPCellText As iTTGridSettings.eCellText Implements iTTGridSettings.TPCellText
        Public Property TPFontSize As Integer = 10 Implements iTTGridSettings.TPFontSize
        Public Property AWResponseGrid As Boolean Implements iTTGridSettings.AWResponseGrid
        Public Property TPAWResponseGridType As TTQuestion.TTResponseGrid Implements iTTGridSettings.TPAWResponseGridType
        Public Property TPAWCellText As iTTGridSettings.eCellText Implements iTTGridSettings.TPAWCellText
        Public Property TPAWFontSize As Integer Implements iTTGridSettings.TPAWFontSize
    End Class

    Private Shared Function Session() As TTSession
        Dim pl As New TTParticipantList With {.Name = "Class"}
        pl.AddHeader(TTParticipantList.FIRST_NAME)
        pl.AddHeader(TTParticipantList.LAST_NAME)
        ' Each entry is first name, last name and device ID separated by colons. Responses are
        ' later matched to participants by these device IDs.
        For Each p In {"Ann:Lee:1A2B3C", "Bob:Ray:4D5E6F"}
            Dim f = p.Split(":"c)
            Dim part = pl.AddParticipant()
            part.FirstName = f(0) : part.LastName = f(1)
            part.AssignDeviceID(f(2))
        Next
        Dim s As New TTSession(TTSessionType.DraleZa)
        s.ApplyParticipantList(pl)
        Return s
    End Function

    Private Shared Function Cell(form As Form, name As String) As Label
        ' Single throws unless exactly one panel and exactly one label match. The participant
        ' names used must therefore not be substrings of each other.
        Return form.Controls.OfType(Of FlowLayoutPanel).Single().Controls.OfType(Of Label).Single(Function(l) l.Text.Contains(name))
    End Function

    <Fact>
    Public Sub GridMarksWhoResponded()
        Dim s = Session()
        ' Display names take the form last name, comma, first name.
        Dim ann = s.ParticipantList.FindParticipantByDisplayName("Lee, Ann")
        Using grid As New frmResponseGrid(New GridSettings, frmResponseGrid.TTSettingsType.ShowBar)
            grid.LoadParticipants(s.ParticipantList)
            grid.SetDisplayType(iTTGridSettings.eCellText.NameAndDeviceId)
            grid.ResponseGridType = TTQuestion.TTResponseGrid.TABLE
            ' The form is shown so that Visible reports each cell's own state, because a control
            ' on a hidden form always reads as not visible.
            grid.Show()
            Dim waiting = Cell(grid, "Ann").BackColor

            ' Marks this participant as having responded. Only their cell's colour should change,
            ' and the title should then count one response out of two.
            grid.Toggle(ann.Key, "B")

            Assert.NotEqual(waiting, Cell(grid, "Ann").BackColor)
            Assert.Equal(waiting, Cell(grid, "Bob").BackColor)
            Assert.Contains("4D5E6F", Cell(grid, "Bob").Text)
            Assert.Contains("1 of 2", grid.Text)
            ' The non-responder grid shows only those still to answer.
            grid.ResponseGridType = TTQuestion.TTResponseGrid.NONRESPONSE
            Assert.False(Cell(grid, "Ann").Visible)
            Assert.True(Cell(grid, "Bob").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayShowsEachResponseInItsParticipantsRow()
        Dim s = Session()
        Dim q = DirectCast(s.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.AddAnswer("Yes", TTValueType.Correct) : q.AddAnswer("No", TTValueType.Incorrect)
        ' The value is shared across instances, so it is set before construction rather than left
        ' as another fact set it.
        frmResponseDisplay.SessionContinued = False
        Using display As New frmResponseDisplay(s.ParticipantList, New GridSettings, q)
            Dim rows = display.Controls.OfType(Of ListView).Single().Items
            Dim bobRow = rows.Cast(Of ListViewItem).Single(Function(r) r.Text = "Ray, Bob")

            ' As the polling controller hands it a response when one arrives.
            Dim response = q.AddResponse("4D5E6F", "2", Date.Now)
            ' Device 4D5E6F belongs to the second participant, so the answer "2" must land in the
            ' third column of that row while the other row stays empty.
            display.OnResponseReceived(response)
            Assert.Equal("2", bobRow.SubItems(2).Text)
            Assert.Equal("", rows.Cast(Of ListViewItem).Single(Function(r) r.Text = "Lee, Ann").SubItems(2).Text)

            display.OnResponseCleared(response)
            Assert.Equal("", bobRow.SubItems(2).Text)
        End Using
    End Sub

End Class
