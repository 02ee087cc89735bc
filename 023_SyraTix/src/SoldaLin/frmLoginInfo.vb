' Shows a message as large centred text in a form that can either float or dock under the main
' form (the wharf) at the same width. Resize and paint work together: Resize picks a starting font
' size from the width, and Paint steps that font until the text fills 80–90% of the width, fits
' the height to the text and chooses aspect_ratio. WndProc and WharfResized then use aspect_ratio
' to keep the height in proportion to the width. Docking saves the undocked size limits in oMin,
' oMax and oRevert, and Undock restores them. The mouse handlers drag the form and dock it
' whenever it comes near the main form's bottom edge.
Imports CYVIRO
Imports System.Runtime.InteropServices

Namespace SoldaLin
Public Class frmLoginInfo
    Inherits PillBoxForm

    ' Constructors

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        RTLAlignForm(Me) 'reverses sense of horizontal alignment if resources specify

        ' Keeps the designer size limits so that Undock has values to restore even if PerformDock
        ' never ran.
        oMax = MaximumSize
        oMin = MinimumSize

        fontBrush = Brushes.Black
        fontColor = Color.Black
    End Sub

    ''' <summary>
    ''' LoginInfo creates the form through this constructor. It does the same setup as the
    ''' parameterless one and also sets the first message.
    ''' </summary>
    Public Sub New(ByVal NewMessage As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        RTLAlignForm(Me) 'reverses sense of horizontal alignment if resources specify

        oMax = MaximumSize
        oMin = MinimumSize

        fontBrush = Brushes.Black
        fontColor = Color.Black
        sMessage = NewMessage
    End Sub


    ' Setup UI

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Adds extended style bit &H80 to whatever the base form requests before the window
            ' handle is created.
            Dim p As CreateParams = MyBase.CreateParams
            p.ExStyle = p.ExStyle Or &H80I
            Return p
        End Get
    End Property


    ''' <summary>
    ''' Derives a starting font from the width. For a 400-pixel form the local ratio is 400 * 0.3 /
    ''' 100 = 1.2, which gives a size of 22 * 1.2 * 1.2 = 31.68. That value is kept within 12 to 96
    ''' and stored as 32 in iSize. The local aspect_ratio hides the field of the same name, so the
    ''' field is not changed here.
    ''' </summary>
    Private Sub resizeme(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.SuspendLayout()

        Dim aspect_ratio As Double
        aspect_ratio = Me.Width * 0.3 / 100
        'Font resizing based off of window size
        Dim NewFontSize
        NewFontSize = ((22 * aspect_ratio) * 1.2)

        'Min Font Size
        If NewFontSize < 12 Then
            NewFontSize = 12
            'Max Font Size
        ElseIf NewFontSize > 96 Then
            NewFontSize = 96
        End If

        Dim plfont As Font = New Font("Segoe UI", NewFontSize, FontStyle.Regular, GraphicsUnit.Point)
        iSize = NewFontSize

        oFont = plfont

        Me.ResumeLayout()
        ' After a resize, a docked form hands focus back to the main form.
        If bDocked Then
            AnywhereObject.MainForm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Four integers laid out to match the rectangle that WndProc reads from, and writes back to,
    ''' the message's LParam pointer.
    ''' </summary>
    Public Structure Rect
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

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

    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HT_CAPTION As Integer = &H2
    ''' <summary>
    ''' iSize holds the last whole-point font size picked on resize. aspect_ratio is height divided
    ''' by width, and Paint switches it between 0.3 and 0.2.
    ''' </summary>
    Dim iSize As Integer = 30
    Dim aspect_ratio As Double = 0.3

    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Static shouldResize As Boolean = True
        ' For message &H214 aimed at this window, the rectangle in LParam is reshaped so that
        ' height equals width * aspect_ratio, and the base handler is skipped. Example with 0.2:
        ' 500 x 150 gives 0.3, which is above 0.2, so the width becomes 150 / 0.2 = 750. 500 x 80
        ' gives 0.16, so the height becomes 100.
        If m.Msg = &H214 And m.HWnd.Equals(Handle) Then
            Dim rc As Rect = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(Rect)), Rect)
            Dim NewWidth As Double = rc.right - rc.left
            Dim NewHeight As Double = rc.bottom - rc.top
            If NewHeight / NewWidth > aspect_ratio Then
                NewWidth = NewHeight / aspect_ratio
            Else
                NewHeight = NewWidth * aspect_ratio
            End If
            ' WParam 3, 4 or 5 keeps the bottom edge fixed and moves the top; any other value
            ' keeps the top and moves the bottom. The next test does the same for right versus
            ' left, using 1, 4 and 7.
            If m.WParam.ToInt32() = 3 Or m.WParam.ToInt32() = 4 Or m.WParam.ToInt32() = 5 Then
                rc.top = rc.bottom - CInt(NewHeight)
            Else
                rc.bottom = rc.top + CInt(NewHeight)
            End If
            If m.WParam.ToInt32() = 1 Or m.WParam.ToInt32() = 4 Or m.WParam.ToInt32() = 7 Then
                rc.left = rc.right - CInt(NewWidth)
            Else
                rc.right = rc.left + CInt(NewWidth)
            End If
            ' Writes the adjusted rectangle back into the memory LParam points to, so the reshaped
            ' values become the result of the message.
            Marshal.StructureToPtr(rc, m.LParam, True)
            Exit Sub
        End If
        MyBase.WndProc(m)
    End Sub

    Private ReadOnly Property ResizeRegion() As Region
        Get
            ' A 20-pixel square at the bottom-right corner, built fresh on each read.
            Return New Region(New Rectangle(Width - 20, Height - 20, 20, 20))
        End Get
    End Property

    ''' <summary>
    ''' Shared style instance; its events change drawing settings and repaint.
    ''' </summary>
    Private WithEvents TTStyle As TTStyle = TTStyle.GetInstance

    Private Sub handleBackColorChanged(ByVal newColor As Color) Handles TTStyle.BackColorChanged
        ' Any background colour change switches the text to white, whatever newColor is, and then
        ' repaints.
        fontBrush = Brushes.White
        Invalidate()
    End Sub

    Private Sub handleStyleChanged() Handles TTStyle.StyleChanged
        DrawDarkGradient = Not TTStyle.LoginInfoUseDarkGradient
        Invalidate()
    End Sub

    'boolean to check if location updated
    Private moved As Boolean = False

    ''' <summary>
    ''' Reverses PerformDock. It restores the saved limits, and restores the saved size only when
    ''' oRevert has a nonzero width, since a zero size means none was stored. It then drops TopMost,
    ''' allows resizing, tells the main form and saves the location.
    ''' </summary>
    Public Sub Undock()
        bDocked = False
        MaximumSize = oMax
        MinimumSize = oMin
        If oRevert.Width Then Size = oRevert
        TopMost = False
        Resizable = True
        AnywhereObject.MainForm.UndockCI()
        AnywhereObject.Settings.SaveFormLocation(Me)
    End Sub

    Private Sub frmLoginInfo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing the form is reported to the main form as switching the panel off.
        AnywhereObject.MainForm.ToggleLoginInfo(False)
    End Sub

    ''' <summary>
    ''' MDX and MDY are the cursor offset inside the form at mouse-down. They keep the grab point
    ''' under the cursor while dragging.
    ''' </summary>
    Private MDX As Integer
    Private MDY As Integer
    Private MDWidth As Integer
    Private STARTPOS As Point
    Private oMin As Size
    Private oMax As Size
    Private oRevert As Size
    ''' <summary>
    ''' iOriginalWidth is the width at mouse-down and is 0 when no drag is under way. oMin, oMax and
    ''' oRevert hold the undocked limits and size while the form is docked.
    ''' </summary>
    Private iOriginalWidth As Integer = 0
    Private bDocked As Boolean = False
    Public bPutBackFocus As Boolean = False
    ''' <summary>
    ''' Records that WharfMoved hid the form because the main form was minimized, so the form is
    ''' shown again only in that case.
    ''' </summary>
    Private bMinimizedParent As Boolean = False


    ' Property Procedures
    Private bBackgroundMode As Boolean = True
    Private Property BackgroundMode() As Boolean
        Set(ByVal value As Boolean)
            bBackgroundMode = value
            ' Setting the mode forces an immediate repaint.
            Me.Refresh()
            If bBackgroundMode Then

            End If
        End Set
        Get
            Return bBackgroundMode
        End Get
    End Property
    '==============================================================================
    ''' <summary>
    ''' Tell if the form is docked against the wharf.
    ''' </summary>
    Public ReadOnly Property IsDocked() As Boolean
        Get
            Return bDocked
        End Get
    End Property
    '==============================================================================
    ''' <summary>
    ''' Sets Messages That Show in LoginInfo    
    ''' </summary>
    Private sMessage As String = "Test Message"
    Public Property Message() As String
        Get
            Return sMessage
        End Get
        Set(ByVal Value As String)
            sMessage = Value
            Me.Refresh()
        End Set
    End Property
    '==============================================================================
    ''' <summary>
    ''' Sets the font size to use when drawing large text.
    ''' </summary>
    Private oFont As System.Drawing.Font
    '==============================================================================
    Private m_Simulated As Boolean
    Public Property UsingSimulated() As Boolean
        Get
            Return m_Simulated
        End Get
        Set(ByVal Value As Boolean)
            m_Simulated = Value
            Me.Refresh()
        End Set
    End Property
    '==============================================================================
    ''' <summary>
    ''' Paint procedure
    ''' Draws the background and message
    ''' </summary>
    Private fontBrush As Brush = Brushes.Black
    Private fontColor As Color = Color.Black
    ''' <summary>
    ''' Fits the form to the message on every paint. It hides the form for empty text, sets the
    ''' height from the measured text, chooses aspect_ratio, steps oFont toward 80–90% of the width,
    ''' and then draws the centred text and a grey border.
    ''' </summary>
    Private Sub frmLoginInfo_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim SF As New StringFormat
        'Ensure that there is not just a space or nothing there
        If sMessage Is Nothing OrElse Trim(sMessage) = "" Then
            ' Blank or whitespace-only text hides the form instead of drawing it.
            Me.Visible = False
            Exit Sub
        Else
            Me.Visible = True
        End If
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        Dim sz As SizeF
        sz = e.Graphics.MeasureString(sMessage, oFont, New System.Drawing.PointF(10, 10), SF)
        Dim xStart As Integer = CInt(Me.Width / 2 - 5)
        Dim yStart As Integer = 5 + CInt(Me.ClientRectangle.Height / 2) - iSize
        Dim msgText As String = Me.Message


        ' Two-line messages get a taller ratio (0.3) than single-line ones (0.2). The new value
        ' applies from the next WndProc sizing or WharfResized call.
        If msgText.Contains(vbCrLf) Then
            aspect_ratio = 0.3
        Else
            aspect_ratio = 0.2
        End If


        Dim finalSizeY As Integer = 0

        finalSizeY = CInt(sz.Height)

        If finalSizeY <> Me.Height Then
            ' While docked, the minimum and maximum sizes pin the height, so both are set to the
            ' new size; a floating form only sets Height.
            If bDocked Then
                Dim dockedSize As Size = Me.Size
                dockedSize.Height = finalSizeY
                Me.MaximumSize = dockedSize
                Me.MinimumSize = dockedSize
                Me.Size = dockedSize
            Else
                Me.Height = finalSizeY
            End If
        End If
        'Keep larger font sizes near 80%
        sz = e.Graphics.MeasureString(msgText, oFont, New System.Drawing.PointF(1000, 1000), SF)
        ' Grows the font one point at a time while the text covers less than 80% of the width.
        ' Growth stops once the size passes 28, so the largest size reached is 29. Example: text
        ' 350 pixels wide on a 500-pixel form is 0.7, so the font grows.
        Do While sz.Width / Me.Width < 0.8

            If oFont.Size <= 28 Then
                Dim oldFont As Font = oFont
                oFont = New Font(oFont.FontFamily, oFont.Size + 1, oFont.Style, GraphicsUnit.Point)
                oldFont.Dispose()
                sz = e.Graphics.MeasureString(msgText, oFont, New System.Drawing.SizeF(1000, 1000))
            Else
                Exit Do
            End If
        Loop
        'Prevent too large a message
        Do While sz.Width / Me.Width > 0.9
            Dim oldFont As Font = oFont
            oFont = New Font(oFont.FontFamily, oFont.Size - 1, oFont.Style, GraphicsUnit.Point)
            oldFont.Dispose()
            sz = e.Graphics.MeasureString(msgText, oFont, New System.Drawing.SizeF(1000, 1000))
        Loop

        ' Draw message to screen
        If Me.RightToLeft = Windows.Forms.RightToLeft.Yes Then
            Me.RightToLeft = Windows.Forms.RightToLeft.No
            e.Graphics.DrawString(msgText, oFont, fontBrush,
                                  (CInt(Me.Width / 2 - 5)),
                                  (CInt(Me.Height / 2)), SF)
        Else
            e.Graphics.DrawString(msgText, oFont, fontBrush,
                                  (CInt(Me.Width / 2 - 5)),
                                  (CInt(Me.Height / 2)), SF)
        End If

        Dim borderRect As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y,
                                   Me.ClientRectangle.Width - 1,
                                   Me.ClientRectangle.Height - 1)
        ' A docked form extends its border one pixel upward.
        If bDocked Then
            borderRect.Y -= 1
            borderRect.Height += 1
        End If
        Using borderPen As New Pen(Color.FromArgb(136, 136, 136))
            e.Graphics.DrawRectangle(borderPen, borderRect)
        End Using

    End Sub

    ''' <summary>
    ''' Drags the form with the left button. It docks when the form's top is within 7 pixels of the
    ''' main form's bottom and either its left edge lies in the left half, or its right edge (from
    ''' the mouse-down width) lies in the right half within 7 pixels of the main form's right.
    ''' Example: main bottom 600 and form top 604 is in range. Otherwise the form moves and undocks
    ''' if it was docked.
    ''' </summary>
    Private Sub frmLoginInfo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left _
          And Not IsResizing Then
            ' If no mouse-down was recorded, the grab offset is captured now.
            If iOriginalWidth = 0 Then frmLoginInfo_MouseDown(sender, e)
            Dim MP As Point = MousePosition
            ' Subtracting the grab offset turns the cursor position into the form's new top-left
            ' corner.
            MP.Offset(MDX * -1, MDY * -1)
            Dim bWantsDock As Boolean = False
            If MP.Y - AnywhereObject.MainForm.Bottom < 7 AndAlso
               MP.Y - AnywhereObject.MainForm.Bottom > -7 Then
                Dim iX As Integer = MP.X - AnywhereObject.MainForm.Left
                If iX > -7 And MP.X < AnywhereObject.MainForm.Left + (AnywhereObject.MainForm.Width / 2) Then
                    bWantsDock = True
                ElseIf MP.X + iOriginalWidth - AnywhereObject.MainForm.Right < 7 And MP.X + iOriginalWidth > AnywhereObject.MainForm.Left + (AnywhereObject.MainForm.Width / 2) Then
                    bWantsDock = True
                End If
            End If

            If bWantsDock Then
                PerformDock()
            Else
                Location = MP
                If bDocked Then Undock()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the form under the main form and saves the current limits and size for Undock. It
    ''' then registers with the main form and lets WharfResized set the size. Repeat calls return
    ''' early.
    ''' </summary>
    Sub PerformDock()
        If bDocked Then
            Exit Sub
        End If
        Left = AnywhereObject.MainForm.Left
        Top = AnywhereObject.MainForm.Top + AnywhereObject.MainForm.Height
        oMin = MinimumSize 'store for undocking
        oMax = MaximumSize 'store for undocking
        oRevert = Size
        AnywhereObject.MainForm.DockCI(Me)
        TopMost = True
        WharfResized(AnywhereObject.MainForm)
        bDocked = True
        Resizable = False
        AnywhereObject.Settings.SaveFormLocation(Me)
    End Sub

    Private Sub frmLoginInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left _
          AndAlso Not IsResizing Then
            MDX = e.X
            MDY = e.Y
            If RightToLeft = Windows.Forms.RightToLeft.Yes Then
                ' Mirrors the horizontal offset on right-to-left forms.
                MDX = Width - MDX
            End If
            iOriginalWidth = Width
        End If
    End Sub

    Private Sub frmLoginInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            iOriginalWidth = 0
        End If
    End Sub

    ''' <summary>
    ''' Keeps at least a 20-pixel strip of the form inside the primary screen's working area, and
    ''' keeps its top edge within it.
    ''' </summary>
    Private Sub ValidatePosition()
        Dim scrn As Screen = My.Computer.Screen
        If Top > scrn.WorkingArea.Bottom - 20 Then Top = scrn.WorkingArea.Bottom - 20
        If Top < scrn.WorkingArea.Top Then Top = scrn.WorkingArea.Top
        If Left + Width < scrn.WorkingArea.Left + 20 Then Left = scrn.WorkingArea.Left - Width + 20
        If Left > scrn.WorkingArea.Left + scrn.WorkingArea.Width - 20 Then Left = scrn.WorkingArea.Left + scrn.WorkingArea.Width - 20
    End Sub

    ''' <summary>
    ''' Called by the MainForm when it has Resized
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <remarks></remarks>
    Public Sub WharfResized(ByVal Parent As Form)
        ' Matches the main form's width and derives the height from aspect_ratio; for example,
        ' width 600 at 0.3 gives 180. Equal minimum and maximum sizes stop the user resizing the
        ' form.
        Top = Parent.Top + Parent.Height
        Left = Parent.Left

        Dim newSize As New Size
        newSize.Width = Parent.Width

        newSize.Height = CInt(newSize.Width * aspect_ratio)

        MinimumSize = newSize
        MaximumSize = newSize
        Me.Size = newSize
        bPutBackFocus = True
    End Sub

    ''' <summary>
    ''' Called by the MainForm when it has Moved, updates minimized status.
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <remarks></remarks>
    Public Sub WharfMoved(ByVal Parent As Form)
        ' Hides the form while the main form is minimized and brings it back afterwards. On every
        ' call it follows the main form's bottom-left corner.
        If Parent.WindowState = FormWindowState.Minimized Then
            If Me.Visible Then
                bMinimizedParent = True
                Me.Visible = False
            End If
        Else
            If Parent.Visible AndAlso bMinimizedParent Then
                bMinimizedParent = False
                Me.Visible = True
            End If
        End If
        Left = Parent.Left
        Top = Parent.Top + Parent.Height

    End Sub

    Private Sub frmLoginInfo_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        ' A double-click switches the panel off and records that in the settings and the main
        ' form's button.
        AnywhereObject.MainForm.btnConnInfo.Selected = False
        Visible = False
        AnywhereObject.Settings.DisplayConnectionInfo = False
    End Sub


    ''' <summary>
    ''' Until the form has been moved, each activation snaps it under the main form at full width
    ''' and docks it. The undocked limits are saved first, but only if the form is not already
    ''' docked.
    ''' </summary>
    Private Sub frmLoginInfo_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        InvertDrawGradientFill = TTStyle.LoginInfoUseDarkGradient
        If moved Then
            Return
        End If
        Me.Location = New System.Drawing.Point(AnywhereObject.MainForm.Location.X, AnywhereObject.MainForm.Location.Y + AnywhereObject.MainForm.Height)
        Me.Width = AnywhereObject.MainForm.Width
        Me.Height = CInt(AnywhereObject.MainForm.Width * aspect_ratio)
        Me.Left = AnywhereObject.MainForm.Left
        Me.Top = AnywhereObject.MainForm.Top + AnywhereObject.MainForm.Height

        If Not bDocked Then
            oMin = MinimumSize
            oMax = MaximumSize
            oRevert = Size
        End If

        bDocked = True
        MaximumSize = Size
        MinimumSize = Size
        TopMost = True
        AnywhereObject.MainForm.DockCI(Me)

        WharfResized(AnywhereObject.MainForm)
    End Sub

    Private bInitialized As Boolean = False
    Private Sub frmLoginInfo_LocationChanged(sender As System.Object, e As System.EventArgs) Handles Me.LocationChanged
        ' The first location change only marks initialization; later changes set moved.
        If bInitialized Then
            moved = True
        Else
            bInitialized = True
        End If
    End Sub

    Private Sub frmLoginInfo_ResizeEnd(sender As System.Object, e As System.EventArgs) Handles Me.ResizeEnd
        If bDocked Then AnywhereObject.MainForm.Focus()
    End Sub

    Private Sub frmLoginInfo_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles Me.VisibleChanged
        ' Each time the form is shown, its saved location is loaded.
        If Visible Then
            AnywhereObject.Settings.LoadFormLocation(Me)
        End If
    End Sub
End Class
End Namespace
