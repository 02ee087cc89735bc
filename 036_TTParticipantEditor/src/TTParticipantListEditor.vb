''' <summary>The participant list editor: one grid row per participant, one column per header of the list (the device IDs first).</summary>
Public Class TTParticipantListEditor
    Inherits UserControl

    Friend txtName As New TextBox
    Friend WithEvents dgvParticipants As New DataGridView
    Friend WithEvents btnAddParticipant As New Button
    Friend WithEvents btnDeleteParticipant As New Button
    Friend WithEvents btnAddHeader As New Button
    Friend WithEvents btnRenameHeader As New Button

    ''' <summary>
    ''' The list being edited. It is Nothing until LoadList runs, so the date property and the
    ''' buttons need LoadList first.
    ''' </summary>
    Private _list As TTParticipantList
    Private _course As TTCourse
    ''' <summary>
    ''' When set, the saved list goes to this delegate instead of the repository.
    ''' </summary>
    Private _handler As frmParticipantEditor.HandleParticipantList
    ''' <summary>
    ''' Passed to the handler on save, and cleared after the first successful save.
    ''' </summary>
    Private _newList As Boolean
    ''' <summary>
    ''' Set while code fills controls, so that neither the name box nor CellValueChanged treats the
    ''' change as a user edit.
    ''' </summary>
    Private _loading As Boolean

    ''' <summary>True once the list was changed and not yet saved.</summary>
    Public Property IsDirty As Boolean

    Public Sub New()
        Dim lblName As New Label With {.Text = My.Resources.Localization.ListName, .Location = New Point(8, 11), .AutoSize = True}
        txtName.SetBounds(110, 8, 300, 21)
        ' Typing marks the list dirty, but setting ParticipantListName does not.
        AddHandler txtName.TextChanged, Sub() If Not _loading Then IsDirty = True
        dgvParticipants.SetBounds(8, 38, 584, 300)
        dgvParticipants.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Rows come only from AddRow, so every row carries its participant in Tag.
        dgvParticipants.AllowUserToAddRows = False
        dgvParticipants.AllowUserToDeleteRows = False
        dgvParticipants.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Dim x As Integer = 8
        ' The buttons are laid out left to right, 148 apart: x = 8, 156, 304, 452.
        For Each btn In {btnAddParticipant, btnDeleteParticipant, btnAddHeader, btnRenameHeader}
            btn.SetBounds(x, 346, 140, 25)
            btn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            x += 148
        Next
        btnAddParticipant.Text = My.Resources.Localization.AddParticipant
        btnDeleteParticipant.Text = My.Resources.Localization.DeleteParticipant
        btnAddHeader.Text = My.Resources.Localization.AddHeader
        btnRenameHeader.Text = My.Resources.Localization.RenameHeader
        Size = New Size(600, 380)
        Controls.AddRange(New Control() {lblName, txtName, dgvParticipants, btnAddParticipant, btnDeleteParticipant, btnAddHeader, btnRenameHeader})
    End Sub

    Public Property ParticipantListName As String
        Get
            Return txtName.Text
        End Get
        Set(value As String)
            ' _loading is raised around the assignment so a name set by code does not mark the
            ' list dirty.
            _loading = True
            txtName.Text = value
            _loading = False
        End Set
    End Property

    Public Property ParticipantListCreationDate As Date
        Get
            Return _list.CreationDate
        End Get
        Set(value As Date)
            _list.CreationDate = value
        End Set
    End Property

    ''' <summary>Shows the list for editing; newList says whether saving makes a new course.</summary>
    Friend Sub LoadList(ByVal list As TTParticipantList, ByVal course As TTCourse, ByVal handler As frmParticipantEditor.HandleParticipantList, ByVal newList As Boolean)
        _list = list
        _course = course
        _handler = handler
        _newList = newList
        ' This must come before _loading is set, because the setter clears _loading itself and
        ' would end the load guard early.
        ParticipantListName = list.Name
        _loading = True
        dgvParticipants.Rows.Clear()
        ' Columns are rebuilt from the list's headers. Each column's Name is the header name used
        ' to read and write participant values.
        dgvParticipants.Columns.Clear()
        For Each oHeader As TTParticipantHeader In list.Headers
            dgvParticipants.Columns.Add(oHeader.Name, oHeader.DisplayName)
        Next
        For Each oPart As TTParticipant In list.Participants
            AddRow(oPart)
        Next
        _loading = False
        ' A freshly loaded list counts as unchanged.
        IsDirty = False
    End Sub

    Private Function AddRow(ByVal oPart As TTParticipant) As DataGridViewRow
        Dim row As DataGridViewRow = dgvParticipants.Rows(dgvParticipants.Rows.Add())
        ' Tag ties the row to its participant for edits and deletes.
        row.Tag = oPart
        For Each col As DataGridViewColumn In dgvParticipants.Columns
            ' Filling cells raises CellValueChanged, so callers hold _loading while this runs.
            row.Cells(col.Index).Value = oPart.Header(col.Name)
        Next
        Return row
    End Function

    ''' <summary>An edited cell goes into the participant's header value; device IDs are registered to the participant.</summary>
    Private Sub dgvParticipants_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvParticipants.CellValueChanged
        ' Changes made while loading, and the header row (index -1), are ignored.
        If _loading OrElse e.RowIndex < 0 Then Return
        Dim row As DataGridViewRow = dgvParticipants.Rows(e.RowIndex)
        Dim oPart As TTParticipant = CType(row.Tag, TTParticipant)
        Dim sHeader As String = dgvParticipants.Columns(e.ColumnIndex).Name
        ' An empty cell (Nothing) is stored as "".
        oPart.Header(sHeader) = CStr(If(row.Cells(e.ColumnIndex).Value, ""))
        _loading = True
        ' The cell is reset to what the participant now holds, so the grid shows the stored value.
        ' _loading keeps this write from re-entering the handler.
        row.Cells(e.ColumnIndex).Value = oPart.Header(sHeader)
        _loading = False
        IsDirty = True
    End Sub

    Private Sub btnAddParticipant_Click(sender As Object, e As EventArgs) Handles btnAddParticipant.Click
        Dim oPart As TTParticipant = _list.AddParticipant()
        ' A new participant gets a fresh GUID as its ID, in the form ShowGUID gives.
        oPart.ID = ShowGUID(Guid.NewGuid)
        _loading = True
        Dim row As DataGridViewRow = AddRow(oPart)
        _loading = False
        dgvParticipants.ClearSelection()
        row.Selected = True
        IsDirty = True
    End Sub

    Private Sub btnDeleteParticipant_Click(sender As Object, e As EventArgs) Handles btnDeleteParticipant.Click
        ' The selection is copied with ToList first, because removing rows changes SelectedRows
        ' while the loop runs.
        For Each row As DataGridViewRow In dgvParticipants.SelectedRows.Cast(Of DataGridViewRow).ToList
            ' The participant is removed from the list as well as from the grid.
            CType(row.Tag, TTParticipant).Remove()
            dgvParticipants.Rows.Remove(row)
            IsDirty = True
        Next
    End Sub

    Private Sub btnAddHeader_Click(sender As Object, e As EventArgs) Handles btnAddHeader.Click
        Dim sName As String = TTInputBox.ShowForm(My.Resources.Localization.AddHeader, My.Resources.Localization.HeaderName)
        If sName = "" Then Return
        Dim oHeader As TTParticipantHeader = _list.AddHeader(sName)
        ' When AddHeader returns Nothing, no column is added.
        If oHeader Is Nothing Then Return
        dgvParticipants.Columns.Add(oHeader.Name, oHeader.DisplayName)
        IsDirty = True
    End Sub

    ''' <summary>Renames the header of the current cell's column; the device ID column keeps its name.</summary>
    Private Sub btnRenameHeader_Click(sender As Object, e As EventArgs) Handles btnRenameHeader.Click
        If dgvParticipants.CurrentCell Is Nothing Then Return
        Dim col As DataGridViewColumn = dgvParticipants.Columns(dgvParticipants.CurrentCell.ColumnIndex)
        ' The device ID column cannot be renamed.
        If col.Name = TTParticipantList.DEVICE_ID Then Return
        Dim sName As String = TTInputBox.ShowForm(My.Resources.Localization.RenameHeader, My.Resources.Localization.HeaderName, col.Name)
        ' An empty name, or one the list already has, changes nothing.
        If sName = "" OrElse _list.HeaderExists(sName) Then Return
        ' The list is renamed before the column, so later cell edits and AddRow lookups find the
        ' header under its new name.
        _list.RenameHeader(col.Name, sName)
        col.Name = sName
        col.HeaderText = _list.Header(sName).DisplayName
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Saves the list under sName (or the name shown) to the handler when one was given, else to the repository:
    ''' a new course, or the course's master list. A list without a name, or with a device ID held by two
    ''' participants, is not saved; bPrompt tells the user why.
    ''' </summary>
    Public Function SaveParticipantList(ByVal sName As String, ByVal bPrompt As Boolean) As Boolean
        ' EndEdit commits a cell still being edited, so its value reaches the participant before
        ' the checks run.
        dgvParticipants.EndEdit()
        ' An empty sName keeps the name shown.
        If sName <> "" Then ParticipantListName = sName
        Dim sProblem As String = ""
        ' The name is checked first, so only one problem is reported at a time.
        If ParticipantListName.Trim = "" Then
            sProblem = My.Resources.Localization.NameRequired
        ElseIf Not _list.IsValid Then
            sProblem = My.Resources.Localization.DuplicateDevices
        End If
        If sProblem <> "" Then
            If bPrompt Then TTMsgBox.ShowForm(sProblem, MsgBoxStyle.OkOnly, My.Resources.Localization.ParticipantList)
            Return False
        End If

        _list.Name = ParticipantListName.Trim
        _list.ModifiedDate = Now
        If _handler IsNot Nothing Then
            _handler(_newList, _list)
        ElseIf _course Is Nothing Then
            ' The new course is kept, so the next save updates it instead of making another one.
            _course = Repository.CreateCourse(_list)
        Else
            ' Headers are merged into the master list before the participants are updated.
            _course.MasterList.MergeHeaders(_list)
            _course.UpdateParticipantList(_list, True, True)
            Repository.MakeDirty()
            Repository.Update()
        End If
        ' After a save the list is no longer new, so the handler gets False from now on.
        _newList = False
        IsDirty = False
        Return True
    End Function
End Class
