' Draws a scrollable grid of participant names, fitting as many columns as the width allows, and
' lets the user pick one by clicking. Add, Insert, RemoveAt and Clear either record the lowest
' changed index or ask for a full redraw, and a timer tick then repaints from that point through
' the last visible cell. Paint repaints the whole visible range. A font change remeasures a
' template name to size the cells, and RecalculateSizes then works out columns, rows, the scroll
' range and the visible range iStart..iEnd. The scrollbar value is the first visible row, so
' moving it by key, wheel or drag resets iStart and requests a full redraw.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports Lorvonia.TTSessionLibrary

Public Class MultiColumnListBox
    Friend WithEvents _list As New List(Of TTParticipant)

    ''' <summary>
    ''' Drawing compares each item to this by reference to decide which cell is highlighted.
    ''' </summary>
    Friend _selected As TTParticipant = Nothing
    ''' <summary>
    ''' Lowest list index whose cell needs repainting on the next tick; the tick resets it to
    ''' Integer.MaxValue, meaning nothing is pending.
    ''' </summary>
    Private _changePosition As Integer = -1
    Private _fullRedraw As Boolean = False

    ''' <summary>
    ''' Surface that RefreshCell draws on: a CreateGraphics surface for timer repaints, or the
    ''' PaintEventArgs surface while Paint runs.
    ''' </summary>
    Private oGraphics As system.Drawing.Graphics
    Private oFormat As system.Drawing.StringFormat

    ''' <summary>
    ''' Inclusive range of list indices drawn in the view; indices past the end of the list are
    ''' drawn as blank cells.
    ''' </summary>
    Private iStart As Integer = 0
    Private iEnd As Integer = 0

    Private iCellWidth As Integer = 100
    ''' <summary>
    ''' Width of the measured template name; the column count is based on this, while iCellWidth is
    ''' stretched to fill the row.
    ''' </summary>
    Private iMinCellWidth As Integer = 100

    Private iCellHeight As Integer = 50
    ''' <summary>
    ''' Gap in pixels between cells, also used as the border offset when a cell is drawn.
    ''' </summary>
    Private Const kMINSPACE As Integer = 6
    Private iColumnSpacer As Integer = 5
    Private iRowSpacer As Integer = 5

    Private iColumns As Integer = 1
    Private iRows As Integer = 1

    ' Set the template message to the longest possible name.
    Private sTemplateMessage As String = "Johnathon HasareallyLongname"

    Private bResizing As Boolean = False

    ''' <summary>
    ''' Font sizes passed to SetFontSize are clamped to this range, for example 50 becomes 48 and 10
    ''' becomes 12.
    ''' </summary>
    Private Const kMINFONTSIZE As Integer = 12
    Private Const kMAXFONTSIZE As Integer = 48

    ''' <summary>
    ''' Index of the cell SelectItem last drew highlighted, or -1 before any selection.
    ''' </summary>
    Private lastSelectedPosition As Integer = -1

    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
            ' Goes through SetFontSize so that a font assigned from outside is clamped, made
            ' regular style at a whole size, and the cells are remeasured.
            SetFontSize(Font.Size)
        End Set
    End Property

    Private Sub RecordChange(ByVal position As Integer)
        ' Keeps the smallest index, so several edits before one tick merge into one repaint. For
        ' example, Insert at 7 and then RemoveAt 3 leaves 3.
        If _changePosition > position Then
            _changePosition = position
        End If
    End Sub

    Public Sub Clear()
        _list.Clear()
        _selected = Nothing
        ' Every visible cell must be repainted blank, because no single change index covers a list
        ' that is now empty.
        _fullRedraw = True
        UpdateScrollBar()
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As TTParticipant
        Get
            Return _list(Index)
        End Get
    End Property

    Public Sub Insert(ByVal index As Integer, ByVal newItem As TTParticipant)
        RecordChange(index)
        _list.Insert(index, newItem)
        UpdateScrollBar()
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        RecordChange(index)
        _list.RemoveAt(index)
        UpdateScrollBar()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _list.Count
        End Get
    End Property

    Public Sub Add(ByVal newItem As TTParticipant)
        ' The new item goes at index Count, so only that cell onward needs repainting.
        RecordChange(_list.Count)
        _list.Add(newItem)
        UpdateScrollBar()
    End Sub

    Private Sub UpdateScrollBar()
        ' The scrollbar counts whole rows. With 23 items, 4 columns and 3 rows it needs 6 rows, so
        ' Maximum = 23\4 - 3 + 1 = 3, and at Value 3 the view starts at item 12.
        If (Me.iRows * Me.iColumns) < Me._list.Count Then
            verticalScrollbar.Enabled = True
            verticalScrollbar.Maximum = (_list.Count \ Me.iColumns - Me.iRows) + IIf((_list.Count Mod Me.iColumns) = 0, 0, 1)
            verticalScrollbar.Minimum = 0
            verticalScrollbar.SmallChange = 1
            verticalScrollbar.LargeChange = 1
        Else
            ' Everything fits on screen, so the view is pinned to the first row and scrolling is
            ' turned off.
            verticalScrollbar.Value = 0
            verticalScrollbar.Minimum = 0
            verticalScrollbar.Maximum = 0
            verticalScrollbar.Enabled = False
        End If
    End Sub

    Private Sub ChangeScrollBar(ByVal change As Integer)
        Dim newValue As Integer = verticalScrollbar.Value

        newValue = verticalScrollbar.Value + change
        ' Clamps to the scrollbar range. For example, Value 2 plus 3 with Maximum 3 gives 3.
        ' Setting Value raises ValueChanged, which moves the view.
        If (newValue < verticalScrollbar.Minimum) Then
            verticalScrollbar.Value = verticalScrollbar.Minimum
            Return
        End If

        If (newValue > verticalScrollbar.Maximum) Then
            verticalScrollbar.Value = verticalScrollbar.Maximum
            Return
        End If

        verticalScrollbar.Value = newValue
    End Sub

    Private Sub MultiColumnListBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Page Up, Page Down and Space move by one screen of rows, the arrow keys move by one row,
        ' and Ctrl+Home or Ctrl+End jump to the first or last row.
        If (e.KeyCode = Keys.Prior) Then
            ChangeScrollBar(-Me.iRows)
        ElseIf (e.KeyCode = Keys.Next) Then
            ChangeScrollBar(Me.iRows)
        ElseIf (e.KeyCode = Keys.Space) Then
            ChangeScrollBar(Me.iRows)
        ElseIf (e.KeyCode = Keys.Down) Then
            ChangeScrollBar(1)
        ElseIf (e.KeyCode = Keys.Up) Then
            ChangeScrollBar(-1)
        ElseIf (e.KeyCode = Keys.Home AndAlso e.Control) Then

            verticalScrollbar.Value = verticalScrollbar.Minimum

        ElseIf (e.KeyCode = Keys.End AndAlso e.Control) Then

            verticalScrollbar.Value = verticalScrollbar.Maximum

        End If

    End Sub

    Private Sub MultiColumnListBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFontSize(16)
    End Sub

    Private Sub MultiColumnListBox_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel

        If (e.Delta <> 0) Then
            ' Only the sign of the wheel delta counts: every notch scrolls by exactly one row,
            ' down for a negative delta.
            If (e.Delta < 0) Then
                ChangeScrollBar(1)
            Else
                ChangeScrollBar(-1)
            End If

        End If
    End Sub

    Private Sub MultiColumnListBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim oldGraphics As Graphics = oGraphics
        ' RefreshCell draws through oGraphics, so it is pointed at the paint surface for this pass
        ' and then restored.
        oGraphics = e.Graphics

        Try
            ' Clears the whole surface first so that no leftovers stay outside the cell grid.
            oGraphics.Clear(Color.White)
            For i As Integer = iStart To iEnd
                If (i < _list.Count) Then
                    RefreshCell(i, _list(i).DisplayName, _list(i) Is _selected)
                Else
                    RefreshCell(i, "", False)
                End If
            Next
        Catch ex As Exception

        End Try
        oGraphics = oldGraphics
    End Sub


    Public Sub IncreaseFontSize()
        SetFontSize(Font.Size + 1)
    End Sub

    Public Sub DecreaseFontSize()
        SetFontSize(Font.Size - 1)
    End Sub

    Private Sub SetFontSize(ByVal iSize As Integer)

        If iSize < kMINFONTSIZE Then
            iSize = kMINFONTSIZE
        ElseIf iSize > kMAXFONTSIZE Then
            iSize = kMAXFONTSIZE
        End If

        ' The whole clamped size replaces the font, and any style other than Regular is dropped.
        MyBase.Font = New Font(Font.FontFamily, iSize, FontStyle.Regular)

        ' CreateGraphics and measuring need a live control, so a disposed control keeps only the
        ' new font.
        If Not Me.IsDisposed Then
            If oGraphics IsNot Nothing Then oGraphics.Dispose()
            oGraphics = Me.CreateGraphics()

            ' Update the iMinCellWidth for FontResize
            Dim szText As SizeF = oGraphics.MeasureString(Me.sTemplateMessage, Me.Font, New System.Drawing.PointF(0.0F, 0.0F), oFormat)

            ' The extra pixel on each side keeps the template name from clipping. The Single
            ' measurement is converted to Integer.
            Me.iMinCellWidth = szText.Width + 1
            Me.iCellHeight = szText.Height + 1

            RecalculateSizes()
            Me.Refresh()
        End If

    End Sub


    Private Sub RefreshCell(ByVal index As Integer, ByVal name As String, ByVal selected As Boolean)
        If (index >= iStart AndAlso index <= iEnd) Then
            Dim upperY As Integer
            Dim upperX As Integer
            Dim modIndex As Integer = index - iStart

            ' Maps an index to its grid slot relative to iStart. For example, index 5 with iStart
            ' 0, 4 columns, a cell width of 100 and a height of 50 gives column 1 and row 1, so x
            ' = 106+3 = 109 and y = 56+3 = 59.
            upperX = (modIndex Mod iColumns) * (iCellWidth + kMINSPACE) + 3
            upperY = (modIndex \ iColumns) * (iCellHeight + kMINSPACE) + 3

            If (Not selected) Then
                ' The fill and border start kMINSPACE left of and above the text box, so each cell
                ' also paints the gap before it.
                oGraphics.FillRectangle(Brushes.White, upperX - kMINSPACE, upperY - kMINSPACE, Me.iCellWidth + kMINSPACE, (Me.iCellHeight + kMINSPACE))
                oGraphics.DrawString(name, Font, Brushes.Black, New RectangleF(upperX, upperY, iCellWidth, iCellHeight), oFormat)
                oGraphics.DrawRectangle(Pens.DarkGray, upperX - kMINSPACE, upperY - kMINSPACE, iCellWidth + kMINSPACE, iCellHeight + kMINSPACE)
            Else
                oGraphics.FillRectangle(SystemBrushes.Highlight, upperX - kMINSPACE, upperY - kMINSPACE, Me.iCellWidth + kMINSPACE, (Me.iCellHeight + kMINSPACE))
                oGraphics.DrawString(name, Font, SystemBrushes.HighlightText, New RectangleF(upperX, upperY, iCellWidth, iCellHeight), oFormat)
                oGraphics.DrawRectangle(Pens.DarkGray, upperX - kMINSPACE, upperY - kMINSPACE, iCellWidth + kMINSPACE, iCellHeight + kMINSPACE)
            End If
        End If

    End Sub

    Private Sub RecalculateSizes()
        Dim oldViewCount As Integer = iColumns * iRows
        Dim totalCellSize As Size

        totalCellSize.Width = (iMinCellWidth + kMINSPACE + Me.Width) - (Me.ClientSize.Width - verticalScrollbar.Width)

        totalCellSize.Height = (iCellHeight + kMINSPACE + Me.Height) - (Me.ClientSize.Height)

        ' For example, a client width of 437 with a 17-pixel scrollbar leaves 420, so 420 \ 106
        ' gives 3 columns and each cell width is (420-18)\3 = 134.
        iColumns = (Me.ClientSize.Width - verticalScrollbar.Width) \ (kMINSPACE + iMinCellWidth)

        If iColumns < 1 Then
            iColumns = 1
        End If

        iCellWidth = (Me.ClientSize.Width - verticalScrollbar.Width - (iColumns * kMINSPACE)) \ iColumns
        iRows = (Me.ClientSize.Height) \ (kMINSPACE + iCellHeight)

        If iRows < 1 Then
            iRows = 1
        End If

        ' A change in the number of visible cells moves every cell's position, so all of them must
        ' be repainted.
        If iColumns * iRows <> oldViewCount Then
            _fullRedraw = True
        End If

        iColumnSpacer = (Me.ClientSize.Width - verticalScrollbar.Width - (iColumns * iCellWidth)) / iColumns
        iRowSpacer = (Me.ClientSize.Height - (iRows * iCellHeight)) / iRows

        ' The scroll range depends on the new rows and columns, so it is updated before iStart is
        ' read from the scrollbar value.
        UpdateScrollBar()

        iStart = verticalScrollbar.Value * iColumns
        ' Goes one row past the rows that fit whole, so a partly visible bottom row is still
        ' drawn.
        iEnd = iStart + (iRows + 1) * iColumns
    End Sub

    Private Sub MultiColumnListBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        _fullRedraw = True

        ' Keeps the scrollbar docked along the right edge at full height, so its width can be
        ' subtracted from the usable width.
        verticalScrollbar.Top = Me.ClientRectangle.Top
        verticalScrollbar.Height = Me.ClientRectangle.Height
        verticalScrollbar.Left = Me.ClientRectangle.Width - verticalScrollbar.Width
        RecalculateSizes()
    End Sub

    Public Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True
        oGraphics = Me.CreateGraphics()
        ' NoWrap with vertical centering keeps each name on one line, clipped to its cell
        ' rectangle.
        oFormat = New StringFormat(StringFormatFlags.NoWrap)
        oFormat.Alignment = StringAlignment.Near
        oFormat.LineAlignment = StringAlignment.Center

        ' Makes the control able to take focus, so it gets the KeyDown and MouseWheel events.
        Me.SetStyle(System.Windows.Forms.ControlStyles.Selectable, True)
        Me.ResizeRedraw = True
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ' A new surface is made on each tick so that drawing uses the control's current state.
        If oGraphics IsNot Nothing Then oGraphics.Dispose()
        oGraphics = Me.CreateGraphics()
        If _fullRedraw Then
            For i As Integer = iStart To iEnd
                If (i < _list.Count) Then
                    RefreshCell(i, _list(i).DisplayName, _list(i) Is _selected)
                Else
                    RefreshCell(i, "", False)
                End If
            Next
            _changePosition = Integer.MaxValue
            _fullRedraw = False
        Else
            ' Repaints only from the earliest changed index to the end of the view, because an
            ' insert or removal shifts every later cell.
            If _changePosition < iEnd Then
                For i As Integer = _changePosition To iEnd
                    If (i < _list.Count) Then
                        RefreshCell(i, _list(i).DisplayName, _list(i) Is _selected)
                    Else
                        RefreshCell(i, "", False)
                    End If
                Next
                _changePosition = Integer.MaxValue
            End If

        End If
    End Sub

    Private Sub verticalScrollbar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles verticalScrollbar.ValueChanged
        ' Each scroll step moves the view by one full row of iColumns items.
        iStart = verticalScrollbar.Value * Me.iColumns
        iEnd = iStart + (iRows + 1) * iColumns
        _fullRedraw = True
    End Sub

    Private Sub MultiColumnListBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Dim iColumn As Integer
        Dim iRow As Integer
        ' Uses the same cell pitch as RefreshCell. For example, X = 250 with a cell width of 134
        ' gives 250/140 = 1.78, which is column 1.
        iColumn = Math.Floor(e.Location.X / (Me.iCellWidth + kMINSPACE))
        iRow = Math.Floor(e.Location.Y / (Me.iCellHeight + kMINSPACE))
        Dim position As Integer = iStart + iColumn + iRow * Me.iColumns

        SelectItem(position)
    End Sub

    Friend Sub SelectItem(ByVal position As Integer)
        ' Out-of-range positions, such as a click in the blank cells past the list end, are
        ' ignored.
        If position >= 0 AndAlso position < _list.Count AndAlso Item(position) IsNot Nothing Then
            _selected = Item(position)

            RefreshCell(position, _selected.DisplayName, True)
            ' The old highlight is only cleared when the selection moves, and only if its index is
            ' still inside the list.
            If lastSelectedPosition <> position Then
                If lastSelectedPosition >= 0 AndAlso lastSelectedPosition < _list.Count Then
                    RefreshCell(lastSelectedPosition, _list(lastSelectedPosition).DisplayName, False)
                End If

                lastSelectedPosition = position
            End If

        End If
    End Sub
End Class
