''' <summary>
''' Dialog that lists a course's sessions in a grid and lets the user reorder them, either by header
''' sorting or by moving the single selected row up or down. LoadCourse fills the grid and tags each
''' row with its session, so the rows carry their sessions through every move. Button states are
''' recomputed after selection changes and sorts. Save reads the rows' tags in their current order
''' and passes the session GUIDs to the course's ReorderSessions.
''' </summary>
Public Class frmReorderGradeColumns

    Private _course As Turning.Repository.TTCourse = Nothing

    Public Sub New()
        MyBase.new()

        InitializeComponent()
        ' Columns come from the designer, and Rows.Add fills them by position: name first, then
        ' creation date.
        dgvGradeColumns.AutoGenerateColumns = False
    End Sub

    Private Sub frmReorderGradeColumns_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UpdateReorderButtonsState()
    End Sub

    Public Sub LoadCourse(ByVal course As Turning.Repository.TTCourse)
        _course = course
        PopulateGradeColumnsGrid()
    End Sub

    Private Sub PopulateGradeColumnsGrid()
        dgvGradeColumns.Rows.Clear()
        Dim row As DataGridViewRow = Nothing
        For Each entry As Lorvonia.TTSessionLibrary.TTSessionMetaData In _course.Sessions
            dgvGradeColumns.Rows.Add(entry.Name, entry.DateCreated)
            ' The new row is always the last one. Its Tag holds the session so that Save can read
            ' the GUID no matter where the row ends up.
            row = dgvGradeColumns.Rows(dgvGradeColumns.RowCount - 1)
            row.Tag = entry
        Next

    End Sub

#Region "Reorder buttons"

    ''' <summary>
    ''' Up is enabled only for a single selected row that is not first, and Down only for one that
    ''' is not last. For example, with three rows and index 2 selected, Up is on and Down is off.
    ''' </summary>
    Private Sub UpdateReorderButtonsState()
        If dgvGradeColumns.SelectedRows.Count = 1 Then
            If dgvGradeColumns.SelectedRows(0).Index > 0 Then
                btnUp.Enabled = True
            Else
                btnUp.Enabled = False
            End If

            If dgvGradeColumns.SelectedRows(0).Index < dgvGradeColumns.RowCount - 1 Then
                btnDown.Enabled = True
            Else
                btnDown.Enabled = False
            End If
        Else
            btnUp.Enabled = False
            btnDown.Enabled = False
        End If
    End Sub

    Private Sub dgvGradeColumns_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGradeColumns.SelectionChanged
        UpdateReorderButtonsState()
    End Sub

    Private Sub dgvGradeColumns_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGradeColumns.Sorted
        UpdateReorderButtonsState()
        ScrollToSelectedRow()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveGradeEntryRow(dgvGradeColumns.SelectedRows(0), -1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveGradeEntryRow(dgvGradeColumns.SelectedRows(0), 1)
    End Sub

    Private Sub DeselectAllGradeColumns()
        For Each row As DataGridViewRow In dgvGradeColumns.Rows
            row.Selected = False
        Next
    End Sub

    Private Sub MoveGradeEntryRow(ByVal row As DataGridViewRow, ByVal displacement As Integer)

        ' Example: index 0 with displacement -1 gives -1, so nothing moves. With four sessions,
        ' index 3 plus 1 gives 4, which fails the SessionCount check.
        Dim newIndex As Integer = row.Index + displacement

        If newIndex >= 0 Then
            If newIndex >= _course.SessionCount Then
                Exit Sub
            End If

            ' Removing the row and reinserting it at newIndex puts it at the target position,
            ' because the remaining rows shift up around it.
            dgvGradeColumns.Rows.Remove(row)
            dgvGradeColumns.Rows.Insert(newIndex, row)

            DeselectAllGradeColumns()
            row.Selected = True

            ' A manual move breaks the sorted order, so the sort glyph is cleared to avoid
            ' implying a sort still holds.
            RemoveSortIndicator()
            ScrollToSelectedRow()
        End If

    End Sub

    Private Sub ScrollToSelectedRow()
        If dgvGradeColumns.SelectedRows.Count > 0 Then
            Dim firstSelectedRow As DataGridViewRow = dgvGradeColumns.SelectedRows(0)
            ' The grid scrolls only when the row is hidden, so the view does not jump needlessly.
            If Not firstSelectedRow.Displayed Then
                dgvGradeColumns.FirstDisplayedScrollingRowIndex = firstSelectedRow.Index
            End If
        End If
    End Sub

    Private Sub RemoveSortIndicator()
        If Not IsNothing(dgvGradeColumns.SortedColumn) Then
            dgvGradeColumns.SortedColumn.HeaderCell.SortGlyphDirection = SortOrder.None
        End If
    End Sub

#End Region

#Region "OK and Cancel buttons"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        ' With no course loaded, Save simply closes the dialog with OK.
        If IsNothing(_course) Then
            DialogResult = DialogResult.OK
            Exit Sub
        End If
        Dim newOrder As New List(Of Guid)
        Dim entry As Lorvonia.TTSessionLibrary.TTSessionMetaData = Nothing
        ' The current row order, including any header sort, becomes the course's new session
        ' order.
        For Each row As DataGridViewRow In dgvGradeColumns.Rows
            entry = CType(row.Tag, Lorvonia.TTSessionLibrary.TTSessionMetaData)
            newOrder.Add(entry.RepositoryGUID)
        Next
        _course.ReorderSessions(newOrder)
        DialogResult = DialogResult.OK
    End Sub

#End Region

End Class
