''' <summary>
''' A focusable swatch control whose colour is its ForeColor: painting fills a rectangle inset by
''' 15% of the height on each side (height 40 gives inset 6). Setting Color or ColorIndex, or
''' choosing in a dialog, repaints and raises ColorChanged. A click opens a ColorDialog, applied
''' only on OK, or, with UseLimitedColors, a new frmColors whose SelectedColor and ColorIndex are
''' copied back. ColorIndex and GetColorValue resolve indexes through one frmColors shared by all
''' pickers. Enter or Space is caught by the KeyDown handler, which sets Handled so OnKeyDown skips
''' its OnClick; focus swaps BackColor between DarkGray and Transparent.
''' </summary>
Public Class TTColorPicker

    Public Event ColorChanged()
    Public Property Color As Color
        Set(ByVal value As Color)
            Me.ForeColor = value
            Me.Invalidate()
            RaiseEvent ColorChanged()
        End Set
        Get
            Return Me.ForeColor
        End Get
    End Property
    Private m_UseLimitedColors As Boolean = False
    <System.ComponentModel.Category("Appearance"), _
   System.ComponentModel.Description("Use Limited Color Pallette")> _
    Public Property UseLimitedColors() As Boolean
        Get
            Return Me.m_UseLimitedColors
        End Get
        Set(ByVal NewValue As Boolean)
            Me.m_UseLimitedColors = NewValue
        End Set
    End Property
    Private Shared m_PaletteForm As New frmColors
    Private m_ColorIndex As Integer = -1
    Public Property ColorIndex() As Integer
        Get
            Return Me.m_ColorIndex
        End Get
        Set(ByVal NewValue As Integer)
            Me.m_ColorIndex = NewValue
            Me.Color = m_PaletteForm.GetColorFromIndex(m_ColorIndex)
        End Set
    End Property
    Public Shared ReadOnly Property GetColorValue(ByVal index As Integer) As Integer
        Get
            Return m_PaletteForm.GetColorFromIndex(index).ToArgb
        End Get
    End Property
    Private Sub TTColorPicker_Click(sender As Object, e As EventArgs) Handles Me.Click
        Me.Focus()
        If Not m_UseLimitedColors Then
            Dim ColorDialog As New ColorDialog
            ColorDialog.Color = Me.ForeColor
            If ColorDialog.ShowDialog() = DialogResult.OK Then
                Me.ForeColor = ColorDialog.Color
                Me.Invalidate()
                RaiseEvent ColorChanged()
            End If
        Else
            Dim oColorsForm As New frmColors
            oColorsForm.ColorIndex = m_ColorIndex
            oColorsForm.ShowColorDialog()

            Me.ForeColor = oColorsForm.SelectedColor
            m_ColorIndex = oColorsForm.ColorIndex
            Me.Invalidate()
            RaiseEvent ColorChanged()
        End If
    End Sub


    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Double buffer your UserControl
        DoubleBuffered = True
        SetStyle(ControlStyles.Selectable, True)
        TabStop = True
    End Sub
    Protected Overrides Sub OnEnter(e As EventArgs)
        Me.Focus()
        Invalidate()
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        Invalidate()
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Focused Then
            Dim rect As Rectangle = ClientRectangle
            rect.Inflate(-2, -2)
            Dim back_color As Color = BackColor
            If BackColor = Color.Transparent Then back_color = Parent.BackColor
            If back_color.GetBrightness() < 0.5 Then
                ControlPaint.DrawFocusRectangle(e.Graphics, rect, Color.White, Color.Transparent)
            Else
                ControlPaint.DrawFocusRectangle(e.Graphics, rect)
            End If
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If Not e.Handled AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space) Then OnClick(New EventArgs())
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        Focus()
    End Sub

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub TTColorPicker_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        Me.BackColor = Color.DarkGray
    End Sub

    Private Sub TTColorPicker_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub TTColorPicker_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space OrElse e.KeyCode = Keys.Return Then
            TTColorPicker_Click(sender, Nothing)
            e.Handled = True
        End If
    End Sub

    Private Sub TTColorPicker_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim nBoxSize As Integer = CInt(Me.ClientRectangle.Height * 0.15)

        Using oBrush As New SolidBrush(Me.Color)
            e.Graphics.FillRectangle(oBrush, New Rectangle(nBoxSize, nBoxSize, Me.ClientRectangle.Width - (2 * nBoxSize), Me.ClientRectangle.Height - (2 * nBoxSize)))
        End Using
    End Sub


End Class
