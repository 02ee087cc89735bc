' Shows one message string, drawn centred in Segoe UI on a white surface, in a window that resizes
' itself to fit the text and hides itself when the message is blank. SetPosition snaps the window
' to a corner or to the top or bottom centre of its screen, and stacks it against
' m_ofrmConnectionInfo when that form shares the same slot. The user can re-snap the window by
' clicking one of the six grey handles that Paint draws while the pointer is over it, or drag it
' freely, which clears bLocked. The +/- keys and the mouse wheel change iSize; ChangeSize clamps
' it, repaints, and re-snaps only while bLocked is set. Load applies the bottom-centre placement
' before LoadWindowInformation, and closing hands the form to g_oSettings.SaveFormLocation.
Imports CYVIRO

Public Class frmAnonymousQuestion
    ''' <summary>
    ''' Text to draw; Paint hides the form when this is Nothing or only whitespace.
    ''' </summary>
    Private _Message As String = ""
    ''' <summary>
    ''' Cursor offset inside the form at the left-button press, subtracted from the screen cursor
    ''' while dragging.
    ''' </summary>
    Dim MDX As Integer
    Dim MDY As Integer
    Dim STARTPOS As Point
    ''' <summary>
    ''' Form location at MouseDown; MouseClick compares against it to tell a plain click from the
    ''' end of a drag.
    ''' </summary>
    Dim DOWNLOC As Point
    ''' <summary>
    ''' Font size in points, kept within 24 to 96 by ChangeSize.
    ''' </summary>
    Dim iSize As Integer = 36
    ''' <summary>
    ''' True while the pointer is outside the form; the snap handles are drawn only when it is
    ''' False.
    ''' </summary>
    Dim bBackgroundMode As Boolean = True
    ''' <summary>
    ''' Set by SetPosition and cleared by dragging; while True, ChangeSize re-snaps so a resized
    ''' window stays against its chosen edge.
    ''' </summary>
    Dim bLocked As Boolean = False
    'Tell the Window how to position itself.
    Enum eLeftOrRight
        Left
        Right
        Center
        Ignore
    End Enum
    Enum eTopOrBottom
        Top
        Bottom
        Ignore
    End Enum

    ''' <summary>
    ''' Last snap requested, reused by ChangeSize; Ignore has no Case in SetPosition, so that axis
    ''' keeps its current coordinate.
    ''' </summary>
    Public eVert As eTopOrBottom = eTopOrBottom.Ignore
    Public eHorz As eLeftOrRight = eLeftOrRight.Ignore

    ''' <summary>
    ''' The setter repaints at once so the handles appear or vanish as the pointer enters or leaves.
    ''' </summary>
    Private Property BackgroundMode() As Boolean
        Get
            Return bBackgroundMode

        End Get
        Set(ByVal value As Boolean)
            bBackgroundMode = value
            Me.Refresh()

        End Set
    End Property

    Public Sub New(ByVal NewMessage As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _Message = NewMessage
    End Sub

    Private Sub frmAnonymousQuestion_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center)
        LoadWindowInformation()
    End Sub
    Private Sub frmAnonymousQuestion_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveWindowInformation()
    End Sub
    ''' <summary>
    ''' Uses the full bounds of the screen holding most of the form, not its working area. If the
    ''' connection-info form is visible on the same edge in the same horizontal slot, this form is
    ''' shifted by that form's height so the two stack; if it sits on the other edge, it is asked to
    ''' re-apply its own stored placement instead. Passing bIgnoreForms as True skips that check.
    ''' </summary>
    Public Sub SetPosition(ByVal Vertical As eTopOrBottom, ByVal Horizontal As eLeftOrRight, Optional ByVal bIgnoreForms As Boolean = False)
        Dim oScreen As Screen
        oScreen = Screen.FromControl(Me)
        Me.eVert = Vertical
        Me.eHorz = Horizontal
        Select Case Vertical
            Case eTopOrBottom.Top
                Me.Top = oScreen.Bounds.Top
                If bIgnoreForms = False AndAlso Not m_ofrmConnectionInfo Is Nothing AndAlso m_ofrmConnectionInfo.IsDisposed = False AndAlso m_ofrmConnectionInfo.Visible = True Then
                    If m_ofrmConnectionInfo.eVert = frmConnectionInfo.eTopOrBottom.Top Then
                        If Horizontal = m_ofrmConnectionInfo.eHorz Then
                            Me.Top += m_ofrmConnectionInfo.Height
                        End If
                    Else
                        m_ofrmConnectionInfo.SetPosition(m_ofrmConnectionInfo.eVert, m_ofrmConnectionInfo.eHorz, True, True)
                    End If
                End If
            Case eTopOrBottom.Bottom
                Me.Top = oScreen.Bounds.Bottom - Me.Height
                If bIgnoreForms = False AndAlso Not m_ofrmConnectionInfo Is Nothing AndAlso m_ofrmConnectionInfo.IsDisposed = False AndAlso m_ofrmConnectionInfo.Visible = True Then
                    If m_ofrmConnectionInfo.eVert = frmConnectionInfo.eTopOrBottom.Bottom Then
                        If Horizontal = m_ofrmConnectionInfo.eHorz Then
                            Me.Top -= m_ofrmConnectionInfo.Height
                        End If
                    Else
                        m_ofrmConnectionInfo.SetPosition(m_ofrmConnectionInfo.eVert, m_ofrmConnectionInfo.eHorz, True, True)
                    End If
                End If
        End Select
        Select Case Horizontal
            Case eLeftOrRight.Left
                Me.Left = oScreen.Bounds.Left
            Case eLeftOrRight.Right
                Me.Left = oScreen.Bounds.Right - Me.Width
            Case eLeftOrRight.Center
                ' Example: bounds 0 to 1920 and width 400 give (0 + 1920 - 400) / 2 = 760.
                Me.Left = (oScreen.Bounds.Left + oScreen.Bounds.Right - Me.Width) / 2
        End Select
        bLocked = True
    End Sub
    ''' <summary>
    ''' Keeps the bottom edge fixed: with STARTPOS.Y = 5 and e.Y = 15, height shrinks by 10 and top
    ''' moves down by 10.
    ''' </summary>
    Private Sub MoveTop(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.Y > STARTPOS.Y Then
            Me.Height -= (e.Y - STARTPOS.Y)
            Me.Top += e.Y - STARTPOS.Y
        Else
            Me.Height += (STARTPOS.Y - e.Y)
            Me.Top -= (STARTPOS.Y - e.Y)
        End If
    End Sub
    ''' <summary>
    ''' Only the height changes, so the top edge stays put and the bottom follows the cursor.
    ''' </summary>
    Private Sub MoveBottom(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Height -= (STARTPOS.Y - e.Y)
    End Sub
    ''' <summary>
    ''' Same scheme as MoveTop on the horizontal axis, keeping the right edge fixed.
    ''' </summary>
    Private Sub MoveLeft(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.X > STARTPOS.X Then
            Me.Width -= (e.X - STARTPOS.X)
            Me.Left += (e.X - STARTPOS.X)
        Else
            Me.Width += (STARTPOS.X - e.X)
            Me.Left -= (STARTPOS.X - e.X)
        End If
    End Sub
    Private Sub MoveRight(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Width -= (STARTPOS.X - e.X)
    End Sub
    
    ''' <summary>
    ''' Each key press moves the size by one point; ChangeSize enforces the limits.
    ''' </summary>
    Private Sub frmAnonymousQuestion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    
        If e.KeyChar = "-" Then
            iSize -= 1
            ChangeSize()
        ElseIf e.KeyChar = "+" Then
            iSize += 1
            ChangeSize()

        End If
    End Sub
    Private Sub frmAnonymousQuestion_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        ' Dragging changes Location between MouseDown and the click, so a different location means
        ' the release ended a drag and no snap should happen.
        If Me.Location <> DOWNLOC Then Exit Sub
        ' Hit zones match the handles drawn in Paint: top row y < 10, bottom row y > Height - 12,
        ' columns x < 10, x > Width - 12, or within 5 pixels of the centre; with width 200 the
        ' centre zone is 95 < x < 105.
        If e.Location.Y < 10 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Left)
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Right)
            ElseIf e.Location.X < (Me.Width / 2) + 5 Then
                If e.Location.X > (Me.Width / 2) - 5 Then
                    SetPosition(eTopOrBottom.Top, eLeftOrRight.Center)
                End If
            End If
        ElseIf e.Location.Y > Me.Height - 12 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Left)
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Right)
            ElseIf e.Location.X < (Me.Width / 2) + 5 Then
                If e.Location.X > (Me.Width / 2) - 5 Then
                    SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center)
                End If
            End If
        End If

    End Sub

    Private Sub frmAnonymousQuestion_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        DOWNLOC = Me.Location
        ' DOWNLOC is recorded for any button, but the grab offset only for the left button, which
        ' is the only one MouseMove drags with.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MDX = e.X
            MDY = e.Y
        End If
    End Sub
    Private Sub frmAnonymousQuestion_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Focus is taken so the KeyPress and MouseWheel handlers get input while the pointer is
        ' over the form.
        Me.Focus()
        BackgroundMode = False
    End Sub

    Private Sub frmAnonymousQuestion_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        BackgroundMode = True
    End Sub

    Private Sub frmAnonymousQuestion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Example: grabbed at (30, 8) with the cursor at screen (500, 400), the form moves to
            ' (470, 392), keeping the grabbed point under the cursor.
            Dim pos As Point = MousePosition ' convert to screen coordinates
            pos.Offset(MDX * -1, MDY * -1)
            Me.Location = pos
            bLocked = False
        End If

    End Sub

    Private Sub frmAnonymousQuestion_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

    End Sub

    
    Private Sub frmAnonymousQuestion_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        ' A standard wheel notch reports a Delta of 120, so each notch changes the size by one
        ' point.
        iSize += (e.Delta / 120)
        ChangeSize()
    End Sub
    ''' <summary>
    ''' Refresh paints synchronously and Paint resizes the form to the new text, so SetPosition
    ''' afterwards snaps using the updated size.
    ''' </summary>
    Private Sub ChangeSize()
        If iSize < 24 Then
            iSize = 24
        ElseIf iSize > 96 Then
            iSize = 96
        End If
        
        Me.Refresh()
        If bLocked = True Then SetPosition(eVert, eHorz)
    End Sub
    ''' <summary>
    ''' WS_EX_NOACTIVATE keeps the window from becoming the active window when clicked, so keyboard
    ''' focus stays in the application being used.
    ''' </summary>
    Const WS_EX_NOACTIVATE As Integer = &H8000000
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE
            Return cp
        End Get
    End Property

    Private Sub LoadWindowInformation()
        g_oSettings.LoadFormLocation(Me)
    End Sub
    Private Sub SaveWindowInformation()
        g_oSettings.SaveFormLocation(Me)
    End Sub

    ''' <summary>
    ''' The font is rebuilt from iSize on every paint and disposed at the end. The form is sized to
    ''' the measured text plus 20 pixels, a 10-pixel margin on each side.
    ''' </summary>
    Private Sub frmAnonymousQuestion_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim oFont As Font = New Font("Segoe UI", iSize, FontStyle.Regular, GraphicsUnit.Point)
        Dim oSize As SizeF
        Dim oFormat As StringFormat = New StringFormat()
        If _Message Is Nothing OrElse Trim(_Message) = "" Then
            Me.Visible = False
        Else
            Me.Visible = True
        End If
        oFormat.Alignment = StringAlignment.Center
        oSize = e.Graphics.MeasureString(_Message, oFont, New PointF(10, 10), oFormat)
        Me.Height = oSize.Height + 20
        Me.Width = oSize.Width + 20
        e.Graphics.Clear(Color.White)

        ' Handle rectangles line up with the click zones tested in MouseClick.
        If bBackgroundMode = False Then
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, (Me.Width / 2D) - 5, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, (Me.Width / 2D) - 5, Me.Height - 12, 10, 10)
        End If
        ' With centre alignment, the x value is the midpoint the text is centred on, and 10 is the
        ' top margin.
        e.Graphics.DrawString(_Message, oFont, Brushes.Black, CInt((Me.Width / 2D) - 5), 10, oFormat)
        oFormat.Dispose()
        oFont.Dispose()
    End Sub
End Class
