' Lets the user drag the selected rows of a DataGridView to a new position, but only when
' AllowRowDragging is on and SelectionMode is FullRowSelect; otherwise each override just calls
' the base grid. A mouse-down records the pressed row and a drag-threshold rectangle. A
' left-button move outside that rectangle starts DoDragDrop. Each drag-over records the hovered
' row and which half of it the cursor is in, and row post-paint draws an insertion line there. The
' drop reorders the rows through the BindingSource or the Rows collection, and hovering near the
' top or bottom edge makes AutoScrollTimer scroll one row per tick.
Imports System.Windows.Forms

Partial Public Class TTDataGridView
    Inherits DataGridView

    'Define Object for scrolling direction constants
    Private Enum AutoScroll
        OFF
        UP
        DOWN
    End Enum

    Private _allowRowDragging As Boolean = False
    ''' <summary>
    ''' Row under the pointer at mouse-down, or -1 when the press was outside any row;
    ''' DisplayDropLocation draws nothing while it is negative.
    ''' </summary>
    Private _sourceDragRowIndex As Integer = -1
    ''' <summary>
    ''' Row under the drag cursor, or -1 outside any row; with _hoveringTop it decides where the
    ''' insertion line is painted and where DropRow inserts.
    ''' </summary>
    Private _currentHoverRowIndex As Integer = -1
    ''' <summary>
    ''' True when the cursor is in the upper half of the hovered row, so the drop goes before that
    ''' row instead of after it.
    ''' </summary>
    Private _hoveringTop As Boolean = False
    Private _autoScrolling As AutoScroll = AutoScroll.OFF
    ''' <summary>
    ''' Drag threshold centred on the mouse-down point; Empty means the press was not on a row, and
    ''' then InitiateDragging never starts a drag.
    ''' </summary>
    Private _dragRect As Rectangle = Rectangle.Empty
    ''' <summary>
    ''' Set when a plain press lands on one of several selected rows; the base mouse-down is skipped
    ''' so the multi-row selection survives into a drag, and OnMouseUp collapses it to the pressed
    ''' row if no drag cleared the flag.
    ''' </summary>
    Private _mouseDownOnMultiple As Boolean = False
    Public SuppressHasDuplicateIDsColumnCheck As Boolean = False

    Public Sub New()
        ' Double buffering with all painting in WM_PAINT keeps the frequent Invalidate calls
        ' during a drag from flickering.
        Me.SetStyle(ControlStyles.Selectable _
        Or ControlStyles.UserPaint _
        Or ControlStyles.ResizeRedraw _
        Or ControlStyles.StandardClick _
        Or ControlStyles.AllPaintingInWmPaint _
        Or ControlStyles.OptimizedDoubleBuffer, True)

        InitializeComponent()
    End Sub

    Public Property AllowRowDragging() As Boolean
        Get
            Return _allowRowDragging
        End Get
        Set(ByVal value As Boolean)
            _allowRowDragging = value
        End Set
    End Property

    ''' <summary>
    ''' Sorting can move the selected row out of view, so the grid scrolls back to it after the base
    ''' sort handling.
    ''' </summary>
    Protected Overrides Sub OnSorted(ByVal e As System.EventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnSorted(e)
        Else
            MyBase.OnSorted(e)
            ScrollToSelectedRow()
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnMouseDown(e)
        Else
            PrepareForDragging(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnMouseUp(e)
        Else
            ' A press on a multi-row selection deferred the base handling; if no drag followed, a
            ' non-right release now selects only the pressed row, as a plain click would, while a
            ' right release leaves the selection as it was.
            If _mouseDownOnMultiple Then
                _mouseDownOnMultiple = False
                If e.Button <> MouseButtons.Right Then
                    SelectCurrentRow()
                End If
            End If
            MyBase.OnMouseUp(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnMouseMove(e)
        Else
            ' Bit test, so the left button counts even with other buttons held; the base
            ' mouse-move handling is skipped while it is down.
            If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                InitiateDragging(e)
            Else
                MyBase.OnMouseMove(e)
            End If
        End If
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnDragOver(e)
        Else
            HandleDragHover(e)
            MyBase.OnDragOver(e)
        End If
    End Sub

    Protected Overrides Sub OnRowPostPaint(ByVal e As DataGridViewRowPostPaintEventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnRowPostPaint(e)
        Else
            DisplayDropLocation(e)
            MyBase.OnRowPostPaint(e)
        End If
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnDragLeave(e)
        Else
            ResetDragging()
            MyBase.OnDragLeave(e)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        If Not _allowRowDragging OrElse Not Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnDragDrop(e)
        Else
            DropRow(e)
            MyBase.OnDragDrop(e)
        End If
    End Sub

    Private Sub PrepareForDragging(ByVal e As MouseEventArgs)
        ' HitTest returns -1 for headers and empty space below the last row.
        _sourceDragRowIndex = Me.HitTest(e.X, e.Y).RowIndex
        If _sourceDragRowIndex >= 0 Then
            Dim dragSize As Size = SystemInformation.DragSize

            ' Example: if SystemInformation.DragSize were 4 by 4 and the press were at (100, 50),
            ' the rectangle would cover (98, 48) to (102, 52), and a drag starts once the pointer
            ' leaves it.
            _dragRect = New Rectangle(New Point(CInt(e.X - (dragSize.Width / 2)),
                                                CInt(e.Y - (dragSize.Height / 2))),
                                        dragSize)
            ' With no modifier keys, pressing an already selected row skips the base handling when
            ' two or more rows are selected, so they stay selected for a drag; an unselected row
            ' or a held modifier goes to the base grid's normal selection logic.
            If Me.Rows(_sourceDragRowIndex).Selected AndAlso ModifierKeys = Keys.None Then
                If Me.SelectedRows.Count > 1 Then
                    _mouseDownOnMultiple = True
                End If
                If Me.SelectedRows.Count < 2 Then
                    MyBase.OnMouseDown(e)
                End If
            Else
                MyBase.OnMouseDown(e)
            End If
        Else
            ' Clearing the rectangle stops a stale threshold from an earlier press from starting a
            ' drag.
            _dragRect = Rectangle.Empty
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Private Sub InitiateDragging(ByVal e As MouseEventArgs)
        ' DoDragDrop does not return until the drop or cancel; only the pressed row is carried as
        ' data, but DropRow moves every selected row.
        If _dragRect <> Rectangle.Empty AndAlso Not _dragRect.Contains(e.X, e.Y) Then
            Me.DoDragDrop(Me.Rows(_sourceDragRowIndex),
                        DragDropEffects.Move)
        End If
    End Sub

    Private Sub HandleDragHover(ByVal e As DragEventArgs)
        ' DragEventArgs gives screen coordinates, so they are converted to client coordinates
        ' before the hit test.
        Dim dropLocation As Point = Me.PointToClient(New Point(e.X, e.Y))
        Dim hitInfo As DataGridView.HitTestInfo = Me.HitTest(dropLocation.X, dropLocation.Y)
        Dim currentRowIndex As Integer = hitInfo.RowIndex
        Dim dropRow As DataGridViewRow = Nothing
        Dim previousHoveringTop As Boolean = _hoveringTop

        e.Effect = DragDropEffects.Move
        ' The drag is under way, so a later mouse-up must not collapse the selection to the
        ' pressed row.
        _mouseDownOnMultiple = False

        ' Outside any row, _hoveringTop keeps its previous value and the -1 index hides the line.
        ' Example: RowY 100 and height 22 give a midpoint of 111, so Y 110 is the top half and Y
        ' 111 the bottom half.
        If currentRowIndex >= 0 Then
            dropRow = Me.Rows(currentRowIndex)
            If dropLocation.Y < hitInfo.RowY + (dropRow.Height / 2) Then
                _hoveringTop = True
            Else
                _hoveringTop = False
            End If
        End If

        ' The whole grid is repainted only when the hovered row or half changes, not on every
        ' drag-over event.
        If Not previousHoveringTop = _hoveringTop OrElse Not _currentHoverRowIndex = currentRowIndex Then
            _currentHoverRowIndex = currentRowIndex
            Me.Invalidate()
        End If
        HandleAutoScroll(dropLocation)
    End Sub

    Private Sub DisplayDropLocation(ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
        If _sourceDragRowIndex >= 0 AndAlso
            _currentHoverRowIndex >= 0 AndAlso
            e.RowIndex = _currentHoverRowIndex Then
            ' With a 2-pixel pen, the top line sits at Top - 1 on the boundary with the row above,
            ' and the bottom line at Bottom - 2 + 1; for Bottom 122 that is y 121.
            Using rowSeparatorPen As New Pen(DefaultCellStyle.SelectionBackColor, 2)
                If _hoveringTop Then
                    e.Graphics.DrawLine(rowSeparatorPen,
                                        e.RowBounds.Left,
                                        e.RowBounds.Top - 1,
                                        e.RowBounds.Right,
                                        e.RowBounds.Top - 1)
                Else
                    e.Graphics.DrawLine(rowSeparatorPen,
                                        e.RowBounds.Left,
                                        e.RowBounds.Bottom - rowSeparatorPen.Width + 1,
                                        e.RowBounds.Right,
                                        e.RowBounds.Bottom - rowSeparatorPen.Width + 1)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Moves every selected row to the insertion point, keeps them in their grid order, reselects
    ''' them and scrolls them into view; the hover and source indices are cleared even when nothing
    ''' moved.
    ''' </summary>
    Private Sub DropRow(ByVal e As DragEventArgs)
        'halt timer if drop is successful
        AutoScrollTimer.Enabled = False
        _autoScrolling = AutoScroll.OFF

        'If drop is successful then set selected rows to new position
        If e.Effect = DragDropEffects.Move AndAlso _currentHoverRowIndex >= 0 Then

            Dim dropIndex = -1

            ' Rows are gathered in grid order, top to bottom, so the moved block keeps its
            ' relative order.
            Dim selectedRows As New List(Of DataGridViewRow)

            For Each row As DataGridViewRow In Me.Rows
                If row.Selected Then
                    selectedRows.Add(row)
                End If
            Next

            If _hoveringTop Then
                dropIndex = _currentHoverRowIndex
            Else
                dropIndex = _currentHoverRowIndex + 1
            End If

            For Each dragRow In selectedRows
                ' Removing a row that lies above the target shifts the target up by one. Example:
                ' rows 0 to 5, rows 1 and 2 selected, drop on the bottom half of row 4 gives
                ' dropIndex 5; row 1 goes to 4, then row 2 (now at index 1) goes to 4, giving
                ' order 0,3,4,1,2,5.
                If dragRow.Index < dropIndex Then
                    dropIndex -= 1
                End If

                SetRowPosition(dragRow, dropIndex)
                dropIndex += 1
            Next

            'Select dropped row
            DeselectAllRows()

            ' After the loop dropIndex is one past the last inserted row, so the block fills
            ' dropIndex - count through dropIndex - 1; in the example that reselects indices 4 and
            ' 3.
            For dIdx As Integer = 1 To selectedRows.Count
                Me.Rows(dropIndex - dIdx).Selected = True
            Next

            ScrollToSelectedRow()
        End If

        _currentHoverRowIndex = -1
        _sourceDragRowIndex = -1
    End Sub

    ''' <summary>
    ''' The Rows collection of a data-bound grid cannot be edited directly, so the bound item is
    ''' moved inside the BindingSource and the caller's row reference is refreshed to the
    ''' regenerated row; unbound rows are moved in Rows. The sort glyph is then cleared because the
    ''' order no longer matches the sort.
    ''' </summary>
    Private Sub SetRowPosition(ByRef row As DataGridViewRow, ByVal newIndex As Integer)
        If TypeOf Me.DataSource Is BindingSource Then
            Dim bSource As BindingSource = CType(Me.DataSource, BindingSource)
            Dim data = row.DataBoundItem
            bSource.Remove(data)
            bSource.Insert(newIndex, data)
            row = Me.Rows(newIndex)
        Else
            Me.Rows.Remove(row)
            Me.Rows.Insert(newIndex, row)
        End If

        RemoveSortIndicator()
    End Sub

    ''' <summary>
    ''' Runs when the drag leaves the grid: it hides the indicator and stops auto-scroll but keeps
    ''' the source row, since the drag can come back.
    ''' </summary>
    Private Sub ResetDragging()
        _currentHoverRowIndex = -1
        AutoScrollTimer.Enabled = False
        _autoScrolling = AutoScroll.OFF
        Me.Invalidate()
    End Sub

    Private Sub SelectCurrentRow()
        If _sourceDragRowIndex >= 0 Then
            DeselectAllRows()
            Me.Rows(_sourceDragRowIndex).Selected = True
        End If
    End Sub

    Private Sub DeselectAllRows()
        For Each row As DataGridViewRow In Me.Rows
            row.Selected = False
        Next
    End Sub

    Private Sub RemoveSortIndicator()
        If Not IsNothing(Me.SortedColumn) Then
            Me.SortedColumn.HeaderCell.SortGlyphDirection = Windows.Forms.SortOrder.None
        End If
    End Sub

    ''' <summary>
    ''' Only the first entry of SelectedRows is checked, and the grid scrolls only when that row is
    ''' hidden, placing it at the top.
    ''' </summary>
    Private Sub ScrollToSelectedRow()
        If Me.SelectedRows.Count > 0 Then
            Dim row As DataGridViewRow = Me.SelectedRows.Item(0)
            If Not row.Displayed Then
                Me.FirstDisplayedScrollingRowIndex = row.Index
            End If
        End If
    End Sub

    ''' <summary>
    ''' The top band is measured below the column headers. Example: ColumnHeadersHeight 23 and
    ''' Height 300 mean Y below 39 scrolls up, Y above 284 scrolls down, and anything between stops
    ''' a running timer.
    ''' </summary>
    Private Sub HandleAutoScroll(ByVal hoverLocation As Point)
        If hoverLocation.Y < 16 + Me.ColumnHeadersHeight Then
            'Autoscroll up
            _autoScrolling = AutoScroll.UP
            AutoScrollTimer.Enabled = True
        ElseIf hoverLocation.Y > Me.Height - 16 Then
            _autoScrolling = AutoScroll.DOWN
            AutoScrollTimer.Enabled = True
        ElseIf AutoScrollTimer.Enabled Then
            _autoScrolling = AutoScroll.OFF
            AutoScrollTimer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each tick moves the first displayed row by one, kept between 0 and RowCount - 1.
    ''' </summary>
    Private Sub AutoScrollTimer_Tick(sender As Object, e As EventArgs) Handles AutoScrollTimer.Tick
        Select Case _autoScrolling
            Case AutoScroll.UP
                If Me.FirstDisplayedScrollingRowIndex > 0 Then
                    Me.FirstDisplayedScrollingRowIndex -= 1
                End If
            Case AutoScroll.DOWN
                If Me.FirstDisplayedScrollingRowIndex < Me.RowCount - 1 Then
                    Me.FirstDisplayedScrollingRowIndex += 1
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Displacement is relative to the row's current index, so -1 moves it up one place; a target
    ''' outside 0 to RowCount - 1 returns False with nothing changed. Example: index 3, displacement
    ''' +2 and RowCount 5 give 5, which returns False.
    ''' </summary>
    Public Function MoveRow(ByVal row As DataGridViewRow, ByVal displacement As Integer) As Boolean

        Dim newIndex As Integer = row.Index + displacement
        If newIndex < 0 OrElse newIndex >= Me.RowCount Then
            MoveRow = False
        Else
            SetRowPosition(row, newIndex)
            DeselectAllRows()
            row.Selected = True
            ScrollToSelectedRow()
            MoveRow = True
        End If

    End Function

End Class
