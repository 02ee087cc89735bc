' Shows a countdown driven by a TPCountdownTimer in a small self-painted window, with buttons to
' add or subtract five units, pause or resume, and close. The constructor creates the timer from
' the passed time or the default setting, and Load starts it. The timer's TimeChanged and
' TimerStopped events update the label, resize its font when the digit count changes, and close
' the form when time reaches zero. Closing stops a running timer and deselects the parent's
' btnTimer, and dragging the top strip moves the window.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Public Class frmCountdown

#Region "Declarations"

    Private WithEvents m_oTimer As TPCountdownTimer
    Dim oParent As frmMainAnyWhere
    ''' <summary>
    ''' Digit count of the last shown time, so the font is recalculated only when the count changes.
    ''' </summary>
    Dim iTextLength As Integer
    ''' <summary>
    ''' Chooses the smaller font sizes in AdjustFontSize; set True on Load and never cleared here.
    ''' </summary>
    Dim bMenuVisible As Boolean
    Dim bIsAnimating As Boolean
    Dim oForeColor As Color
    ''' <summary>
    ''' Font created by AdjustFontSize, kept so it can be disposed when replaced.
    ''' </summary>
    Dim m_oLabelFont As Font

#End Region

#Region "Construction / Destruction"

    Public Sub New(ParentForm As frmMainAnyWhere, Optional QuestionCountdownTime As Double = 0)

        ' This call is required by the designer.
        oForeColor = CYVIRO.TTStyle.TextColor(ParentForm.BackColor)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oParent = ParentForm
        ' A zero, negative or omitted time falls back to the default setting.
        If QuestionCountdownTime > 0.0 Then
            m_oTimer = New TPCountdownTimer(QuestionCountdownTime)
        Else
            m_oTimer = New TPCountdownTimer(AnyWhereControllerModule.AnywhereObject.Settings.DefaultCountdownTime)
        End If
        lblTime.Text = FormatNumber(m_oTimer.TimeLeft, 0)
        lblTime.ForeColor = oForeColor
        btnAdd.Image = CYVIRO.TTStyle.DarkenImage(My.Resources.CountdownAdd)
        btnSubtract.Image = CYVIRO.TTStyle.DarkenImage(My.Resources.CountdownSubtract)
        btnStartStop.Image = CYVIRO.TTStyle.DarkenImage(My.Resources.CountdownPause)
        iTextLength = lblTime.Text.Length
        ' Pins the close button 3 pixels from the right edge of the client area.
        btnClose.Left = ClientRectangle.Width - btnClose.Width - 3
        SetFormText()
    End Sub
    ''' <summary>
    ''' Last scaling factor passed to ScaleControl; Paint multiplies the title strip height by it,
    ''' e.g. 1.5 gives 27 pixels instead of 18.
    ''' </summary>
    Dim scaleFactor As SizeF = New SizeF(1, 1)
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        MyBase.ScaleControl(factor, specified)
        scaleFactor = factor
    End Sub

    Private Sub frmCountdown_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If m_oTimer.IsRunning Then
            m_oTimer.StopTimer()
        End If
        oParent.btnTimer.Selected = False
    End Sub

    ''' <summary>
    ''' The countdown begins only once the form loads, and bMenuVisible is set before AdjustFontSize
    ''' so the smaller sizes apply.
    ''' </summary>
    Private Sub frmCountdown_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles Me.Load
        m_oTimer.StartTimer()
        bMenuVisible = True
        AdjustFontSize()
        AnywhereObject.Settings.LoadFormLocation(Me)
    End Sub

#End Region

#Region "Public Methods"
    Public Sub SetFormText()
        Me.FormTitle = My.Resources.Localization.CountdownTimer
    End Sub

#End Region

#Region "Countdown Timer Events"

    Private Sub m_oTimer_TimeChanged() Handles m_oTimer.TimeChanged
        ' At zero the label is left as is and only the parent button is deselected; closing
        ' happens in TimerStopped.
        If (Me.m_oTimer.TimeLeft > 0) Then
            lblTime.Text = Me.m_oTimer.TimeLeft
            ' Going from 100 to 99 shortens the text from 3 to 2 digits, which raises the font
            ' from 32 to 48 points.
            If lblTime.Text.Length <> iTextLength Then
                AdjustFontSize()
            End If
            iTextLength = lblTime.Text.Length
        Else
            oParent.btnTimer.Selected = False
        End If

    End Sub

    Private Sub m_oTimer_TimerStopped() Handles m_oTimer.TimerStopped

        ' Only a stop at zero closes the form; a stop with time left swaps the button to the play
        ' image.
        If m_oTimer.TimeLeft = 0 Then
            If AnywhereObject IsNot Nothing Then
                AnywhereObject.MainForm.EndPolling(False) ' stop polling as well
            End If
            Me.Close()
        Else
            btnStartStop.Image = My.Resources.CountdownPlay
        End If

    End Sub

#End Region

#Region "Control Events"

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnAdd.Click
        btnAdd.SuspendLayout()
        Me.m_oTimer.AddTime(5)
        btnAdd.ResumeLayout()
    End Sub

    Private Sub btnSubtract_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnSubtract.Click
        btnSubtract.SuspendLayout()
        Me.m_oTimer.SubtractTime(5)
        ' A subtraction that leaves zero closes the form at once.
        If Me.m_oTimer.TimeLeft = 0 Then
            Me.Close()
        End If
        btnSubtract.ResumeLayout()
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnStartStop.Click
        ToggleTimer()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Form Moving"
    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN with HT_CAPTION makes Windows treat the press as a caption press
    ''' and start its own window move.
    ''' </summary>
    Const WM_NCLBUTTONDOWN As Integer = &HA1
    Const HT_CAPTION As Integer = &H2
    Dim FormDrag As Boolean = False

    Private Sub MainForm_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' TitleBar builds a new Region on each call, so Using disposes it.
        Using oTitleBar As Region = TitleBar
            FormDrag = (e.Button = Windows.Forms.MouseButtons.Left _
                        AndAlso oTitleBar.IsVisible(e.X, e.Y))
        End Using
        If (FormDrag) Then
            ' Mouse capture is released so the system move loop can take the mouse.
            Capture = False
            WndProc(Message.Create(Handle, WM_NCLBUTTONDOWN, _
                 CType(HT_CAPTION, IntPtr), CType(0, IntPtr)))
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' The drag area is a fixed 26 pixels tall and is not scaled, unlike the painted 18 × scale
    ''' strip.
    ''' </summary>
    Private ReadOnly Property TitleBar As Region
        Get
            Return New Region(New Rectangle(0, 0, Me.Width, 26))
        End Get
    End Property

#End Region

#Region "Public Functions and Subs"
    Public Sub ToggleTimer()
        If m_oTimer.IsRunning Then
            m_oTimer.StopTimer()
            btnStartStop.Image = CYVIRO.TTStyle.DarkenImage(My.Resources.CountdownPlay)
        Else
            m_oTimer.StartTimer()
            btnStartStop.Image = CYVIRO.TTStyle.DarkenImage(My.Resources.CountdownPause)
        End If
    End Sub
    Public Function GetTimerIsRunning() As Boolean
        If m_oTimer.IsRunning = True Then
            GetTimerIsRunning = True
        Else
            GetTimerIsRunning = False
        End If
    End Function
#End Region

#Region "Private Functions and Subs"
    Private Sub AdjustFontSize()
        Dim oFont As Font = Nothing
        ' Lengths 1 and 2 share sizes, 3 gets smaller ones, and any other length leaves oFont
        ' Nothing so the font stays unchanged.
        Select Case lblTime.Text.Length
            Case 1
                If bMenuVisible Then
                    oFont = New Font(lblTime.Font.FontFamily, 48, lblTime.Font.Style)
                Else
                    oFont = New Font(lblTime.Font.FontFamily, 64, lblTime.Font.Style)
                End If
            Case 2
                If bMenuVisible Then
                    oFont = New Font(lblTime.Font.FontFamily, 48, lblTime.Font.Style)
                Else
                    oFont = New Font(lblTime.Font.FontFamily, 64, lblTime.Font.Style)
                End If
            Case 3
                If bMenuVisible Then
                    oFont = New Font(lblTime.Font.FontFamily, 32, lblTime.Font.Style)
                Else
                    oFont = New Font(lblTime.Font.FontFamily, 40, lblTime.Font.Style)
                End If
        End Select
        If oFont IsNot Nothing Then
            ' The old font is disposed only after the label holds the new one; on the first call
            ' it is Nothing, so the designer font is never disposed here.
            Dim oOldFont As Font = m_oLabelFont
            lblTime.Font = oFont
            m_oLabelFont = oFont
            If oOldFont IsNot Nothing Then oOldFont.Dispose()
        End If
    End Sub

    Private Sub frmCountdown_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' The title strip is scaled and the body fills the rest below it; the border is one pixel
        ' smaller so DrawRectangle stays inside the body.
        Dim rectTitleBar As Rectangle = New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, CInt(18 * scaleFactor.Height))
        Dim rectPaint As Rectangle = New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y + rectTitleBar.Height, Me.ClientRectangle.Width, Me.ClientRectangle.Height - rectTitleBar.Height)
        Dim rectBorder As Rectangle = New Rectangle(rectPaint.X, rectPaint.Y, rectPaint.Width - 1, rectPaint.Height - 1)

        Using oTitleBrush As New SolidBrush(Color.FromArgb(67, 67, 67))
            e.Graphics.FillRectangle(oTitleBrush, rectTitleBar)
        End Using

        ' The title is drawn in a bold copy of the form font, left aligned and vertically centred
        ' in the strip.
        Using sf As New StringFormat(), oTitleFont As New Font(Me.Font, FontStyle.Bold), oTextBrush As New SolidBrush(Color.FromArgb(190, 190, 190))
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            e.Graphics.DrawString(Me.FormTitle, oTitleFont, oTextBrush, rectTitleBar, sf)
        End Using

        ' The body gradient runs vertically from the lighter grey at the top to the darker grey at
        ' the bottom.
        Using lgbBackground As New LinearGradientBrush(New Point(rectPaint.X, rectPaint.Y), New Point(rectPaint.X, rectPaint.Y + rectPaint.Height), Color.FromArgb(215, 217, 215), Color.FromArgb(180, 180, 180)), oBorderPen As New Pen(Color.FromArgb(136, 136, 136))
            e.Graphics.FillRectangle(lgbBackground, rectPaint)
            e.Graphics.DrawRectangle(oBorderPen, rectBorder)
        End Using
    End Sub
#End Region


End Class
