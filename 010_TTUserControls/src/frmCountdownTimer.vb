' A floating countdown window that shows and controls the TPCountdownTimer passed to its
' constructor. Load starts the timer, and closing the form stops it if it is still running. The
' timer's TimeChanged, TimerStarted and TimerStopped events drive the display: the seconds label,
' the font size, and the play/pause glyph and accessible name of the start/stop button. The form
' closes itself when the timer stops with no time left. While the seconds panel has focus and UI
' Automation clients are listening, each new value is spoken through the screen reader. Pressing
' the left button on the top 26 pixels lets the user drag the window.
Imports System.ComponentModel
Imports System.Windows.Automation.Provider

Friend Class frmCountdownTimer
    ''' <summary>
    ''' WithEvents wires the Handles clauses below to this timer's events. The caller supplies the
    ''' timer; this form starts it on Load and stops it on close.
    ''' </summary>
    Private WithEvents m_oTimer As TPCountdownTimer

    ''' <summary>
    ''' Holds the length of the last text shown. TimeChanged compares against it so the font is
    ''' recomputed only when the digit count changes, for example from 10 to 9, which is two
    ''' characters to one.
    ''' </summary>
    Private iTextLength As Integer
    ''' <summary>
    ''' Chooses the smaller font sizes in AdjustFontSize. Load sets it True before the first sizing.
    ''' </summary>
    Private bMenuVisible As Boolean
    Private bIsAnimating As Boolean

    Private myReader As New ScreenReaderAPIWrapper.ScreenReader()

    Const PLAY = "▶"  ' can copy from English resource
    Const PAUSE = "❚❚"

    '3 constants to enable dragging of the form.
    Private FormDrag As Boolean = False
    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN with HT_CAPTION makes the window act as if its caption was pressed,
    ''' so Windows runs its own move loop.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HT_CAPTION As Integer = &H2

    Public Sub New(ByVal timer As TPCountdownTimer)
        InitializeComponent()
        m_oTimer = timer
        ' Zero decimals give whole seconds, and the starting length is recorded for the first
        ' TimeChanged comparison.
        lblTime.Text = FormatNumber(m_oTimer.TimeLeft, 0)
        iTextLength = lblTime.Text.Length
    End Sub

    ''' <summary>
    ''' Resynchronises the button and label with the timer whenever the window is activated, because
    ''' the timer can be started or stopped from outside this form.
    ''' </summary>
    Private Sub frmCountdownTimer_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_oTimer.IsRunning Then
            btnStartStop.AccessibleName = My.Resources.Accessibility.StopTimer
            btnStartStop.Text = PAUSE
        Else
            btnStartStop.AccessibleName = My.Resources.Accessibility.StartTimer
            btnStartStop.Text = PLAY
        End If
        lblTime.Text = FormatNumber(m_oTimer.TimeLeft, 0)
        iTextLength = lblTime.Text.Length
    End Sub

    Private Sub frmCountdown_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stops only a running timer. This also covers the close started by TimerStopped, when the
        ' timer is no longer running.
        If m_oTimer.IsRunning Then m_oTimer.StopTimer()
    End Sub
    Private Sub frmCountdown_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oTimer.StartTimer()
        bMenuVisible = True
        AdjustFontSize()
    End Sub

    ''' <summary>
    ''' A strip 26 pixels high across the full form width. Each call builds a new Region, which the
    ''' caller must dispose; MouseDown does this with Using.
    ''' </summary>
    Private ReadOnly Property TitleBar As Region
        Get
            Return New Region(New Rectangle(0, 0, Me.Width, 26))
        End Get
    End Property
    ''' <summary>
    ''' Raised by the timer on each change. The label is updated, resized only if its length
    ''' changed, optionally announced, and then the length is stored for the next comparison.
    ''' </summary>
    Private Sub m_oTimer_TimeChanged() Handles m_oTimer.TimeChanged
        lblTime.Text = m_oTimer.TimeLeft
        'change font size
        If lblTime.Text.Length <> iTextLength Then
            AdjustFontSize()
        End If
        ' Speaking is limited to when the seconds panel has focus and an automation client is
        ' present, so other controls are not interrupted.
        If pnlSeconds.Focused AndAlso AutomationInteropProvider.ClientsAreListening Then
            myReader.SayString(lblTime.Text)
        End If
        iTextLength = lblTime.Text.Length
    End Sub

    Private Sub m_oTimer_TimerStopped() Handles m_oTimer.TimerStopped
        ' Zero remaining means the countdown finished, so the window closes. Any other stop is a
        ' pause, so the button returns to the play state.
        If m_oTimer.TimeLeft = 0 Then
            Me.Close()
        Else
            btnStartStop.AccessibleName = My.Resources.Accessibility.StartTimer
            btnStartStop.Text = PLAY
        End If
    End Sub

    Private Sub m_oTimer_TimerStarted() Handles m_oTimer.TimerStarted
        btnStartStop.AccessibleName = My.Resources.Accessibility.StopTimer
        btnStartStop.Text = PAUSE
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        btnAdd.SuspendLayout()
        ' Changes the timer by five. The label is not updated here.
        m_oTimer.AddTime(5)
        btnAdd.ResumeLayout()
    End Sub

    Private Sub btnSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtract.Click
        btnSubtract.SuspendLayout()
        m_oTimer.SubtractTime(5)
        btnSubtract.ResumeLayout()
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        ToggleTimer()
    End Sub

    Private Sub MainForm_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Reset on every press so a click outside the title strip or with another button never
        ' starts a drag.
        FormDrag = False
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Using rgnTitle As Region = TitleBar
                FormDrag = rgnTitle.IsVisible(e.X, e.Y)
            End Using
        End If
        If FormDrag Then
            ' Mouse capture must be released first, or the synthetic caption press cannot start
            ' the system move.
            Me.Capture = False
            WndProc(Message.Create(Me.Handle, WM_NCLBUTTONDOWN _
                        , CType(HT_CAPTION, IntPtr), IntPtr.Zero))
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Updates the button directly as well as through the timer events, so the button is correct
    ''' even without those events.
    ''' </summary>
    Public Sub ToggleTimer()
        If m_oTimer.IsRunning Then
            m_oTimer.StopTimer()
            btnStartStop.AccessibleName = My.Resources.Accessibility.StartTimer
            btnStartStop.Text = PLAY
        Else
            m_oTimer.StartTimer()
            btnStartStop.AccessibleName = My.Resources.Accessibility.StopTimer
            btnStartStop.Text = PAUSE
        End If
    End Sub

    Public Function GetTimerIsRunning() As Boolean
        If m_oTimer.IsRunning Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Maps the label's character count to a point size, with a smaller size while bMenuVisible is
    ''' set. Example: "9" with the menu visible gets 48 pt; "120" gets 32 pt, or 40 pt without the
    ''' menu. Lengths outside 1 to 3 match no case, and ftNew stays Nothing.
    ''' </summary>
    Private Sub AdjustFontSize()
        Dim ftNew As Font = Nothing
        Select Case lblTime.Text.Length

            Case 1
                ' this is for TP (376x200)
                If bMenuVisible Then
                    ftNew = New Font(lblTime.Font.FontFamily, 48, lblTime.Font.Style)
                Else
                    ftNew = New Font(lblTime.Font.FontFamily, 64, lblTime.Font.Style)
                End If
            Case 2
                'changed to 2 digits, similar to size for 1 digit
                ' this is for TP (376x200)
                If bMenuVisible Then
                    ftNew = New Font(lblTime.Font.FontFamily, 48, lblTime.Font.Style)
                Else
                    ftNew = New Font(lblTime.Font.FontFamily, 64, lblTime.Font.Style)
                End If
            Case 3
                If bMenuVisible Then
                    ftNew = New Font(lblTime.Font.FontFamily, 32, lblTime.Font.Style)
                Else
                    ftNew = New Font(lblTime.Font.FontFamily, 40, lblTime.Font.Style)
                End If
        End Select
        lblTime.Font = ftNew

    End Sub
    Private Sub lblTime_Click(sender As Object, e As EventArgs) Handles lblTime.Click

    End Sub

    Private Sub lblTime_GotFocus(sender As Object, e As EventArgs) Handles lblTime.GotFocus

    End Sub

    Private Sub lblTime_LostFocus(sender As Object, e As EventArgs) Handles lblTime.LostFocus

    End Sub

    ''' <summary>
    ''' Keeps the panel's accessible name in step with the label, so assistive tools read the
    ''' current seconds remaining.
    ''' </summary>
    Private Sub lblTime_TextChanged(sender As Object, e As EventArgs) Handles lblTime.TextChanged
        pnlSeconds.AccessibleName = TTUserControls.Common.DisplayString(My.Resources.Accessibility.SecondsRemaining, lblTime.Text)
    End Sub
End Class
