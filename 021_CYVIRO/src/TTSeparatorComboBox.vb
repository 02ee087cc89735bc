' Draws a combo box's items itself so that chosen item indices can be marked with a line across
' the top of the item. SetSeparator records indices in a list, with negative ones counting back
' from the end. OnDrawItem checks each drawn index against that list at paint time. The line uses
' the style, color, width and margin properties, and disabled items use a separate text color.
' ClearSeparators empties the list, and neither call repaints the control.
Imports System
Imports System.Drawing.Drawing2D


Public Class TTSeparatorComboBox
    Inherits ComboBox

#Region " Fields "
    ''' <summary>
    ''' Holds boxed Integer positions, possibly negative; duplicates only set the same flag again.
    ''' </summary>
    Private _Separators As ArrayList
#End Region

#Region " Properties "
    Public Property SeparatorStyle() As DashStyle
        Get
            Return _SeparatorStyle
        End Get
        Set(ByVal Value As DashStyle)
            _SeparatorStyle = Value
        End Set
    End Property

    Public Property SeparatorColor() As Color
        Get
            Return _SeparatorColor
        End Get
        Set(ByVal Value As Color)
            _SeparatorColor = Value
        End Set
    End Property

    Public Property SeparatorWidth() As Integer
        Get
            Return _SeparatorWidth
        End Get
        Set(ByVal Value As Integer)
            _SeparatorWidth = Value
        End Set
    End Property

    Public Property SeparatorMargin() As Integer
        Get
            Return _SeparatorMargin
        End Get
        Set(ByVal Value As Integer)
            _SeparatorMargin = Value
        End Set
    End Property

    Public Property DisabledTextColor() As Color
        Get
            Return _DisabledTextColor
        End Get
        Set(ByVal Value As Color)
            _DisabledTextColor = Value
        End Set
    End Property

    Private _SeparatorStyle As DashStyle
    Private _SeparatorColor As Color
    Private _SeparatorWidth As Integer
    Private _SeparatorMargin As Integer
    Private _DisabledTextColor As Color
#End Region

#Region " Constructor "
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Owner drawing routes every item through OnDrawItem.
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
        Me._Separators = New ArrayList
        _SeparatorStyle = DashStyle.Solid
        _SeparatorColor = Color.Black
        Me._SeparatorMargin = 1
        Me._SeparatorWidth = 1
        _DisabledTextColor = Color.DarkGray
    End Sub
#End Region

#Region " Event Handlers "
    Public Sub SetSeparator(ByVal position As Integer)
        Me._Separators.Add(position)
    End Sub

    Public Sub ClearSeparators()
        Me._Separators.Clear()
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim theindex, separatorPosition As Integer
        Dim FoundSeparator As Boolean : FoundSeparator = False

        ' Index -1 means no item is being drawn, and Items(-1) would throw.
        If (e.Index = -1) Then Return
        For theindex = 0 To Me._Separators.Count - 1
            separatorPosition = CType(Me._Separators(theindex), Integer)
            ' Resolved on every draw, so -1 keeps following the last item as items are added; with
            ' 5 items, -2 becomes index 3.
            If (separatorPosition < 0) Then separatorPosition += Me.Items.Count

            If (e.Index = separatorPosition) Then FoundSeparator = True
        Next

        e.DrawBackground()

        Dim g As Graphics = e.Graphics
        ' The line sits at the item's top, offset by the pen width minus 1; a 1-pixel pen lands on
        ' the top row.
        Dim TopY As Integer = e.Bounds.Location.Y + Me._SeparatorWidth - 1

        If (FoundSeparator) Then
            Dim Pen As Pen = New Pen(Me._SeparatorColor, Me._SeparatorWidth)
            Pen.DashStyle = Me._SeparatorStyle
            g.DrawLine(Pen, e.Bounds.Location.X + Me._SeparatorMargin, TopY, e.Bounds.Location.X + e.Bounds.Width - Me._SeparatorMargin, TopY)
            Pen.Dispose()
            ' Pushes the text one more pixel down to clear the line.
            TopY += 1
        End If

        Dim b As System.Drawing.Brush

        If (e.State And System.Windows.Forms.DrawItemState.Disabled) = System.Windows.Forms.DrawItemState.Disabled Then
            b = New SolidBrush(_DisabledTextColor)
        ElseIf (e.State And System.Windows.Forms.DrawItemState.Selected) = System.Windows.Forms.DrawItemState.Selected Then
            ' The system brush is shared and must not be disposed, hence the identity check below.
            b = SystemBrushes.HighlightText
        Else
            b = New SolidBrush(e.ForeColor)
        End If

        g.DrawString(Me.Items(e.Index).ToString(), e.Font, b, e.Bounds.Left, TopY + 1)
        If b IsNot SystemBrushes.HighlightText Then b.Dispose()

        ' The base call raises the DrawItem event for outside handlers after the custom drawing.
        MyBase.OnDrawItem(e)
    End Sub
#End Region

End Class
