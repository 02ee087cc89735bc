' Implements a floating window that paints the connection message as large centered text and sizes
' itself to that text. It can be dragged, snapped to an edge or corner by clicking a grip, and
' resized with the mouse wheel or the + and - keys. eVert and eHorz remember the snap slot so
' later size changes can re-snap it, and dragging clears that slot. SetPosition also stacks this
' window against a visible ControlModule.m_ofrmAnonymousQuestion on the same slot. The position is
' saved and loaded through g_oSettings, and the message is announced by ScreenReader whenever the
' window is toggled on.
Imports System.Windows.Forms
Imports System.Drawing
Imports TTSessionLibrary

Partial Public Class frmConnectionInfo

    ''' <summary>
    ''' Text that is painted and announced; Paint hides the form whenever this is Nothing or blank.
    ''' </summary>
    Private _Message As String = ""
    ''' <summary>
    ''' Cursor offset inside the form at the left-button press; the drag subtracts it so the grabbed
    ''' point stays under the pointer.
    ''' </summary>
    Private MDX As Integer
    Private MDY As Integer
    Private STARTPOS As Point
    ''' <summary>
    ''' Form location at the last mouse press; MouseClick compares against it to tell a drag from a
    ''' grip click.
    ''' </summary>
    Private DOWNLOC As Point
    ''' <summary>
    ''' Set by SetPosition and cleared by dragging; ChangeSize re-snaps only while it is set.
    ''' </summary>
    Private bLocked As Boolean = False
    ''' <summary>
    ''' Ignore on both axes means the form floats freely and is not re-snapped after resizing.
    ''' </summary>
    Public eVert As eTopOrBottom = eTopOrBottom.Ignore
    Public eHorz As eLeftOrRight = eLeftOrRight.Ignore
    ''' <summary>
    ''' Font size in points, clamped to 24..96 by ChangeSize.
    ''' </summary>
    Private iSize As Integer = 36
    ''' <summary>
    ''' True hides the grips; MouseEnter and MouseLeave switch it through the BackgroundMode
    ''' property, which repaints.
    ''' </summary>
    Private _BackgroundMode As Boolean = True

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

    Public Sub New()
        InitializeComponent()
        Common.RTLAlignForm(Me)
    End Sub

    Private Sub frmConnectionInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Snaps to bottom-center without saving; LoadWindowInformation then applies any stored
        ' location, and if that moves the form the snap slot is cleared.
        SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center, False, False)
        Me.LoadWindowInformation()
    End Sub

    Private Property BackgroundMode() As Boolean
        Get
            Return _BackgroundMode
        End Get
        Set(ByVal Value As Boolean)
            _BackgroundMode = Value
            Me.Refresh()
        End Set
    End Property

    Public Sub UpdateConnectionInfo()
        ' Refresh repaints, and the paint resizes the form to the new text, so a visible form is
        ' re-snapped afterwards to stay flush with its edge.
        _Message = ConnectionInfo
        Me.AccessibleDescription = _Message
        Me.Refresh()
        If Me.Visible Then
            Me.SetPosition(eVert, eHorz, False, False)
        End If
    End Sub

    Public Sub ToggleVisibilty()
        If Me.Visible Then
            Me.Hide()
        Else
            UpdateConnectionInfo()
            Me.Show()
            ' BeginInvoke queues the announcement until the current message handling finishes, so
            ' it follows the Show.
            Me.BeginInvoke(
                Sub()
                    SayMessage(_Message)
                End Sub)
        End If
    End Sub

    Private Sub SayMessage(ByVal message As String)
        ScreenReader.Say(message)
    End Sub


    Private Sub frmConnectionInfo_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveWindowInformation()

    End Sub

    Private Sub frmLoginInfo_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' If the form moved since the press, the gesture was a drag and must not also snap.
        If Me.Location <> DOWNLOC Then Exit Sub
        ' Hit regions match the grips drawn in Paint: the top row is Y < 10 and the bottom row is
        ' Y > Height - 12. X < 10 is left, X > Width - 12 is right, and the open band Width/2 ± 5
        ' is center. With Width 200, a center click must land strictly between X 95 and 105.
        ' Clicks elsewhere do nothing.
        If e.Location.Y < 10 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Left, True, False)
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Right, True, False)
            ElseIf e.Location.X < (Me.Width / 2.0# + 5.0#) Then
                If e.Location.X > (Me.Width / 2.0# - 5.0#) Then
                    SetPosition(eTopOrBottom.Top, eLeftOrRight.Center, True, False)
                End If
            End If
        ElseIf e.Location.Y > Me.Height - 12 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Left, True, False)
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Right, True, False)
            ElseIf e.Location.X < (Me.Width / 2.0# + 5.0#) Then
                If e.Location.X > (Me.Width / 2.0# - 5.0#) Then
                    SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center, True, False)
                End If
            End If
        End If

    End Sub


    Private Sub frmLoginInfo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Focus lets the + and - keys reach KeyPress while the pointer is over the form.
        Me.Focus()
        BackgroundMode = False
    End Sub

    Private Sub frmLoginInfo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        BackgroundMode = True
    End Sub

    Private Sub frmLoginInfo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Move
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' MousePosition is in screen coordinates. For a press at (30,12) and the cursor at
            ' (500,400), the form moves to (470,388). The snap state is cleared so resizing no
            ' longer pulls the form back.
            Dim oPoint As Point = Windows.Forms.Control.MousePosition
            oPoint.Offset(MDX * -1, MDY * -1)
            Me.Location = oPoint
            bLocked = False
            eVert = eTopOrBottom.Ignore
            eHorz = eLeftOrRight.Ignore
        End If

    End Sub

    Private Sub frmLoginInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Recorded for any button, while the drag offset is taken only for the left button.
        DOWNLOC = Me.Location
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MDX = e.X
            MDY = e.Y
        End If
    End Sub

    Private Sub frmLoginInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None Then
                ValidatePosition()
            End If
        End If

    End Sub

    Private Sub frmLoginInfo_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
    End Sub

    Private Sub frmLoginInfo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' One 120-unit wheel notch changes the size by one point; fractional results are rounded
        ' when stored back into the Integer.
        iSize = iSize + (e.Delta / 120)
        ChangeSize()
    End Sub

    Private Sub frmLoginInfo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = "-" Then
            iSize -= 1
        ElseIf e.KeyChar = "+" Then
            iSize += 1
        Else
            ' Any other key leaves the size alone and skips the repaint.
            Exit Sub
        End If

        ChangeSize()
    End Sub

    Public Sub SetPosition(ByVal Vertical As eTopOrBottom, ByVal Horizontal As eLeftOrRight, Optional ByVal bSavePosition As Boolean = True, Optional ByVal bIgnoreForms As Boolean = False)
        ' Snapping uses the full screen Bounds of the screen holding the form, while
        ' ValidatePosition clamps to a WorkingArea.
        Dim oScreen As Screen = Screen.FromControl(Me)

        ' Stored first so Paint and ChangeSize can later re-snap to the same slot.
        eVert = Vertical
        eHorz = Horizontal

        Select Case Vertical
            Case eTopOrBottom.Top
                Me.Top = oScreen.Bounds.Top
                ' When the other form is visible and docked at the top in the same horizontal
                ' slot, this form sits directly below it. When that form is not top-docked, it is
                ' told to re-place itself at its own stored slot instead. bIgnoreForms skips all
                ' of this.
                If (Not bIgnoreForms) AndAlso Not ControlModule.m_ofrmAnonymousQuestion Is Nothing Then
                    If ControlModule.m_ofrmAnonymousQuestion.Visible Then
                        If ControlModule.m_ofrmAnonymousQuestion.eVert = frmAnonymousQuestion.eTopOrBottom.Top Then
                            If Horizontal = ControlModule.m_ofrmAnonymousQuestion.eHorz Then
                                Me.Top += ControlModule.m_ofrmAnonymousQuestion.Height
                            End If
                        Else
                            'the "loose" form is not in a special location
                            ControlModule.m_ofrmAnonymousQuestion.SetPosition(ControlModule.m_ofrmAnonymousQuestion.eVert, ControlModule.m_ofrmAnonymousQuestion.eHorz, True)
                        End If
                    End If
                End If
            Case eTopOrBottom.Bottom
                ' Mirror of the top case: the form sits above a bottom-docked form in the same
                ' slot.
                Me.Top = oScreen.Bounds.Bottom - Me.Height
                If (Not bIgnoreForms) AndAlso Not ControlModule.m_ofrmAnonymousQuestion Is Nothing Then
                    If ControlModule.m_ofrmAnonymousQuestion.Visible Then
                        If ControlModule.m_ofrmAnonymousQuestion.eVert = frmAnonymousQuestion.eTopOrBottom.Bottom Then
                            If Horizontal = ControlModule.m_ofrmAnonymousQuestion.eHorz Then
                                Me.Top -= ControlModule.m_ofrmAnonymousQuestion.Height
                            End If
                        Else
                            'the "loose" form is not in a special location
                            ControlModule.m_ofrmAnonymousQuestion.SetPosition(ControlModule.m_ofrmAnonymousQuestion.eVert, ControlModule.m_ofrmAnonymousQuestion.eHorz, True)
                        End If
                    End If
                End If
        End Select
        Select Case Horizontal
            Case eLeftOrRight.Left
                Me.Left = oScreen.Bounds.Left
            Case eLeftOrRight.Right
                Me.Left = oScreen.Bounds.Right - Me.Width
            Case eLeftOrRight.Center
                ' Midpoint of the screen minus half the width; for Bounds 0..1920 and Width 400,
                ' Left = (0 + 1920 - 400) / 2 = 760.
                Me.Left = (oScreen.Bounds.Left + oScreen.Bounds.Right - (Me.Width)) / 2.0#
        End Select

        ' Set even when both axes are Ignore, in which case the location itself is left unchanged.
        bLocked = True

        If bSavePosition Then
            SaveWindowInformation()
        End If

    End Sub

    Private Sub ValidatePosition()

        ' Keeps at least 20 px reachable. Top is clamped to at most 20 px above the working-area
        ' bottom and not above its top. For a working area starting at 0 and Width 300, a Left of
        ' -290 leaves only 10 px showing, so Left becomes -280.
        Dim oScreen As Screen = Common.GetScreen()

        If Me.Top > oScreen.WorkingArea.Bottom - 20 Then
            Me.Top = oScreen.WorkingArea.Bottom - 20
        End If

        If Me.Top < oScreen.WorkingArea.Top Then
            Me.Top = oScreen.WorkingArea.Top
        End If

        If (Me.Left + Me.Width) < oScreen.WorkingArea.Left + 20 Then
            Me.Left = oScreen.WorkingArea.Left - Me.Width + 20
        End If

        If Me.Left > oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - 20 Then
            Me.Left = oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - 20
        End If
    End Sub

    Private Sub MoveTop(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.Y > STARTPOS.Y Then
            Me.Height -= (e.Y - STARTPOS.Y)
            Me.Top += (e.Y - STARTPOS.Y)
        Else
            Me.Height += (STARTPOS.Y - e.Y)
            Me.Top -= (STARTPOS.Y - e.Y)
        End If
    End Sub

    Private Sub MoveBottom(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Height -= (STARTPOS.Y - e.Y)
    End Sub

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

    Private Sub ChangeSize()
        ' Clamping here covers both the wheel and key paths before repainting.
        If iSize < 24 Then
            iSize = 24
        ElseIf iSize > 96 Then
            iSize = 96
        End If

        ' The repaint resizes the form to the new font, so a snapped form must then be re-placed.
        Me.Refresh()
        If bLocked Then
            SetPosition(eVert, eHorz, True, False)
        End If


    End Sub
    Private Sub frmLoginInfo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim oFont As New Drawing.Font("Segoe UI", iSize, FontStyle.Regular, GraphicsUnit.Point)
        Dim oSize As SizeF
        Dim oSF As New StringFormat
        Dim oCurSize As SizeF

        ' Visibility follows the message on every paint, so clearing the text hides the form.
        If _Message Is Nothing OrElse Trim(_Message) = "" Then
            Me.Visible = False
        Else
            Me.Visible = True
        End If

        oSF.Alignment = StringAlignment.Center
        ' The form becomes the measured text plus 20 px, giving 10 px of padding per side.
        oSize = e.Graphics.MeasureString(_Message, oFont, New PointF(10, 10), oSF)
        oCurSize = Me.Size
        Me.Height = oSize.Height + 20
        Me.Width = oSize.Width + 20

        e.Graphics.Clear(Color.White)

        ' Grips appear only while the pointer is over the form and use the same squares MouseClick
        ' tests.
        If Not _BackgroundMode Then

            ' Draw Moving Grips
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CSng(Me.Width / 2.0# - 5.0#), 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CSng(Me.Width / 2.0# - 5.0#), Me.Height - 12, 10, 10)

        End If

        ' With center alignment, the text is centered horizontally on the given X.
        e.Graphics.DrawString(_Message, oFont, Brushes.Black, CInt(Me.Width / 2.0# - 5.0#), 10, oSF)
        oSF.Dispose()
        oFont.Dispose()

        ' If the size changed and an axis is snapped, the form is re-placed so it stays flush. On
        ' a 1080-pixel bottom snap, a height change from 60 to 80 moves Top from 1020 to 1000.
        If Not (CType(Me.Size, SizeF) = oCurSize) Then
            If eVert <> eTopOrBottom.Ignore OrElse eHorz <> eLeftOrRight.Ignore Then
                SetPosition(eVert, eHorz, True, False)
            End If
        End If

    End Sub

    'show without focus
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim oParams As CreateParams = MyBase.CreateParams
            ' WS_EX_NOACTIVATE keeps the window from becoming the active window when it is shown
            ' or clicked.
            oParams.ExStyle = oParams.ExStyle Or WS_EX_NOACTIVATE
            Return oParams
        End Get
    End Property


    Private Sub LoadWindowInformation()
        'remember the starting position so that you can tell if a move happened or not
        Dim ptStart As System.Drawing.Point = Me.Location
        Dim szStart As System.Drawing.Size = Me.Size

        ' If the stored location changes either the position or the size, the stored values win
        ' and the snap slot set during Load is dropped.
        g_oSettings.LoadFormLocation(Me)

        If Not (ptStart = Me.Location) OrElse Not (szStart = Me.Size) Then
            eVert = eTopOrBottom.Ignore
            eHorz = eLeftOrRight.Ignore
        End If
    End Sub
    Private Sub SaveWindowInformation()
        g_oSettings.SaveFormLocation(Me)
    End Sub
End Class
