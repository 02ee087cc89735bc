' Shows one message overlay that the rest of the program drives through shared methods.
' ShowOverlay creates it on first use and anchors it bottom-centre, later calls only swap the
' text, and HideOverlay hides it. The form sizes itself to its text on every paint. While it is
' anchored (bLocked), any size change re-runs the anchor so the box stays pinned to its screen
' edge. Users can drag it, which drops the anchor; click one of six grab squares to re-anchor;
' resize the text with the wheel or the plus and minus keys; and double-click to hide it.
Partial Public Class OverlayForm


    Public Enum eTopOrBottom
        Top
        Bottom
        Ignore
    End Enum
    Public Enum eLeftOrRight
        Left
        Right
        Center
        Ignore
    End Enum

    Private Shared oForm As OverlayForm
    ''' <summary>
    ''' Reports False before any overlay exists instead of creating one.
    ''' </summary>
    Public Shared ReadOnly Property IsVisible() As Boolean
        Get
            If oForm Is Nothing Then
                Return False
            Else
                Return oForm.Visible
            End If
        End Get
    End Property
    Public Shared Sub ShowOverlay(Message As String)
        If oForm Is Nothing Then
            oForm = New OverlayForm(Message)
            ' Only the first call positions the form; afterwards whatever position is current is
            ' kept.
            oForm.InternalSetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center)
        Else
            ' The Message setter refreshes, and the paint handler then resizes the form and shows
            ' or hides it according to the text.
            oForm.Message = Message
        End If
        Application.DoEvents()
        oForm.Show()
    End Sub
    Public Shared Sub HideOverlay()
        If Not oForm Is Nothing Then
            oForm.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Anchors the shared overlay, creating it hidden with empty text if needed; the instance
    ''' handlers below also call this, so they act on the shared instance rather than on Me
    ''' directly.
    ''' </summary>
    Public Shared Sub SetPosition(Vertical As eTopOrBottom, Horizontal As eLeftOrRight)
        If oForm Is Nothing Then
            oForm = New OverlayForm("")
            oForm.Visible = False
        End If
        oForm.InternalSetPosition(Vertical, Horizontal)
    End Sub

    ''' <summary>
    ''' Cursor offset inside the form at the left-button press, so a drag keeps the grabbed point
    ''' under the pointer.
    ''' </summary>
    Private MDX As Integer
    Private MDY As Integer
    Private STARTPOS As Point
    ''' <summary>
    ''' Form location at mouse-down; a click counts as a handle click only if the form has not moved
    ''' since.
    ''' </summary>
    Private DOWNLOC As Point
    ''' <summary>
    ''' True while the form is anchored by InternalSetPosition; dragging clears it, and while it is
    ''' set, size changes re-anchor using eVert and eHorz.
    ''' </summary>
    Private bLocked As Boolean = False
    Private eVert As eTopOrBottom = eTopOrBottom.Ignore
    Private eHorz As eLeftOrRight = eLeftOrRight.Ignore

    Private Sub OverlayForm_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim pt As Point = Windows.Forms.Form.MousePosition
            ' Example: offset (30, 15) and cursor at (500, 400) put the form at (470, 385).
            pt.Offset(MDX * (-1), MDY * (-1))
            Me.Location = pt
            ' Once dragged, the form no longer follows its anchor when it is resized.
            bLocked = False
        End If
    End Sub
    Private Sub OverlayForm_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        DOWNLOC = Me.Location
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MDX = e.X
            MDY = e.Y
        End If
    End Sub
    Private Sub OverlayForm_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Clamping after a drag applies only when the form has no border.
            If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None Then
                ValidatePosition()
            End If
        End If
    End Sub
    Private Sub InternalSetPosition(Vertical As eTopOrBottom, Horizontal As eLeftOrRight)
        ' Uses the full bounds, not the working area, of the screen the form is on.
        Dim RectPrim As Screen = Screen.FromControl(Me)

        ' Ignore on either axis leaves that coordinate unchanged.
        Select Case Vertical
            Case eTopOrBottom.Top
                Me.Top = RectPrim.Bounds.Top
            Case eTopOrBottom.Bottom
                Me.Top = RectPrim.Bounds.Bottom - Me.Height
        End Select
        Select Case Horizontal
            Case eLeftOrRight.Left
                Me.Left = RectPrim.Bounds.Left
            Case eLeftOrRight.Right
                Me.Left = RectPrim.Bounds.Right - Me.Width
            Case eLeftOrRight.Center
                ' Example: bounds from 0 to 1920 and a width of 400 give Left = 760.
                Me.Left = (RectPrim.Bounds.Left + RectPrim.Bounds.Right - Me.Width) / 2
        End Select

        ' Remembers the anchor so Paint and ChangeSize can reapply it after a resize.
        bLocked = True
        eVert = Vertical
        eHorz = Horizontal
    End Sub
    ''' <summary>
    ''' Don't let the screen go off the visible screen.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ValidatePosition()
        ' Clamps against the primary screen's working area so that at least 20 pixels of the form
        ' stay inside it.
        Dim RectPrim As Screen = Screen.PrimaryScreen
        If Me.Top > RectPrim.WorkingArea.Bottom - 20 Then Me.Top = RectPrim.WorkingArea.Bottom - 20
        If Me.Top < RectPrim.WorkingArea.Top Then Me.Top = RectPrim.WorkingArea.Top
        ' Example: working area starting at 0, width 300 and Left -290 give a right edge at 10, so
        ' Left becomes -280.
        If Me.Left + Me.Width < RectPrim.WorkingArea.Left + 20 Then Me.Left = RectPrim.WorkingArea.Left - Me.Width + 20
        If Me.Left > RectPrim.WorkingArea.Left + RectPrim.WorkingArea.Width - 20 Then Me.Left = RectPrim.WorkingArea.Left + RectPrim.WorkingArea.Width - 20
    End Sub
    Private Sub MoveTop(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.Y > STARTPOS.Y Then
            Me.Height = Me.Height - (e.Y - STARTPOS.Y)
            Me.Top = Me.Top + (e.Y - STARTPOS.Y)
        Else
            Me.Height = Me.Height + (STARTPOS.Y - e.Y)
            Me.Top = Me.Top - (STARTPOS.Y - e.Y)
        End If
    End Sub
    Private Sub MoveBottom(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Height = Me.Height - (STARTPOS.Y - e.Y)
    End Sub
    Private Sub MoveLeft(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.X > STARTPOS.X Then
            Me.Width = Me.Width - (e.X - STARTPOS.X)
            Me.Left = Me.Left + (e.X - STARTPOS.X)
        Else
            Me.Width = Me.Width + (STARTPOS.X - e.X)
            Me.Left = Me.Left - (STARTPOS.X - e.X)
        End If
    End Sub
    Private Sub MoveRight(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Width = Me.Width - (STARTPOS.X - e.X)
    End Sub

    ''' <summary>
    ''' Hides the form without clearing its text; the next ShowOverlay call shows it again.
    ''' </summary>
    Private Sub OverlayForm_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' When False, Paint draws the six anchor squares; setting the property repaints at once.
    ''' </summary>
    Private Property BackgroundMode As Boolean
        Get
            Return bBackgroundMode
        End Get
        Set(value As Boolean)
            bBackgroundMode = value
            Me.Refresh()
        End Set
    End Property

    Private Sub OverlayForm_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' A press that ended a drag has moved the form, so it is not taken as a handle click.
        If Me.Location <> DOWNLOC Then Exit Sub

        ' Hit zones match the squares drawn in Paint: a top band where y < 10 and a bottom band
        ' where y > Height - 12, then left where x < 10, right where x > Width - 12, or within 5
        ' pixels of the centre. Example: width 200 and a click at (102, 4) anchors top-centre.
        If e.Location.Y < 10 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Left)
                Exit Sub
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Right)
                Exit Sub
            ElseIf e.Location.X < Me.Width / 2 + 5 Then
                If e.Location.X > Me.Width / 2 - 5 Then
                    SetPosition(eTopOrBottom.Top, eLeftOrRight.Center)
                    Exit Sub
                End If
            End If
        ElseIf e.Location.Y > Me.Height - 12 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Left)
                Exit Sub
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Right)
                Exit Sub
            ElseIf e.Location.X < Me.Width / 2 + 5 Then
                If e.Location.X > Me.Width / 2 - 5 Then
                    SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center)
                    Exit Sub
                End If
            End If
        End If


    End Sub
    Private Sub OverlayForm_MouseEnter(sender As Object, e As System.EventArgs) Handles Me.MouseEnter
        ' Focus lets the plus and minus keys reach KeyPress, and showing the squares marks where
        ' to click.
        Me.Focus()
        Me.BackgroundMode = False
    End Sub
    Private Sub OverlayForm_MouseLeave(sender As Object, e As System.EventArgs) Handles Me.MouseLeave
        Me.BackgroundMode = True
    End Sub

    Private Property Message As String
        Get
            Return sMessage
        End Get
        Set(value As String)
            sMessage = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Each paint measures the text, fits the form around it, draws the grab squares when the mouse
    ''' is over the form, and re-anchors if an anchored form changed size.
    ''' </summary>
    Private Sub OverlayForm_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim usefont As New Font("Segoe UI", iSize, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim sz As SizeF
        Dim bReposition As Boolean = False
        Dim sf As StringFormat = New StringFormat


        ' Blank or Nothing text hides the form from within its own paint.
        If Not sMessage Is Nothing AndAlso Not Trim(sMessage) = "" Then
            Me.Visible = True
        Else
            Me.Visible = False
        End If
        sf.Alignment = StringAlignment.Center
        sz = e.Graphics.MeasureString(sMessage, usefont, New PointF(10, 10), sf)
        ' Re-anchoring is needed only when the form is anchored and the measured size differs, so
        ' a repaint at an unchanged size does not move the form.
        If bLocked AndAlso Not (Me.Height = sz.Height + 20 And Me.Width = sz.Width + 20) Then bReposition = True
        ' The form is the text size plus a 10-pixel margin on each side.
        Me.Height = sz.Height + 20
        Me.Width = sz.Width + 20

        e.Graphics.Clear(Color.White)
        ' Six 10 by 10 squares sit at the corners and at the middles of the top and bottom edges;
        ' MouseClick tests the same areas.
        If Not bBackgroundMode Then
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CInt(Me.Width / 2 - 5), 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CInt(Me.Width / 2 - 5), Me.Height - 12, 10, 10)
        End If
        ' Centre alignment makes the x value the middle of the drawn text.
        e.Graphics.DrawString(Me.Message, usefont, Brushes.Black, CInt(Me.Width / 2 - 5), 10, sf)
        usefont.Dispose()
        sf.Dispose()

        ' Re-anchoring happens after drawing and uses the new size set above.
        If bReposition Then
            SetPosition(eVert, eHorz)
        End If
    End Sub
    Private Sub OverlayForm_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Delta / 120 is a Double; one standard notch of 120 adds or removes one pixel of font
        ' size.
        iSize += (e.Delta / 120)
        ChangeSize()

    End Sub

    ''' <summary>
    ''' Font size in pixels used by Paint; ChangeSize holds it between 24 and 96.
    ''' </summary>
    Private iSize As Integer = 36
    Private Sub ChangeSize()

        If iSize < 24 Then
            iSize = 24
        ElseIf iSize > 96 Then
            iSize = 96
        End If
        ' Refresh runs Paint, which resizes the form to the new text size before the re-anchor
        ' below.
        Me.Refresh()
        If bLocked Then
            SetPosition(eVert, eHorz)
        End If
    End Sub
    Private Sub OverlayForm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = "-" Then
            iSize -= 1
            ChangeSize()
        ElseIf e.KeyChar = "+" Then
            iSize += 1
            ChangeSize()
        End If
    End Sub
    ''' <summary>
    ''' Starts as True, so no squares are drawn until the mouse enters.
    ''' </summary>
    Private bBackgroundMode As Boolean = True
    Private sMessage As String = "Test Message"
    ''' <summary>
    ''' Private, so only ShowOverlay and SetPosition create the form, and each stores it in oForm;
    ''' the text is stored before InitializeComponent runs.
    ''' </summary>
    Private Sub New(NewMessage As String)
        sMessage = NewMessage

        InitializeComponent()

    End Sub
End Class
