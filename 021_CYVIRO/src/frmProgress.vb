Option Explicit On

Public Class frmProgress

#Region "Private Members"

    ''' <summary>
    ''' This is the amount of time, in seconds, that the progress
    ''' dialog will be displayed.
    ''' </summary>
    Private Const DISPLAYTIME As Integer = 1


    ' The reference to our instance of the dialog
    Private Shared _ThisInstance As frmProgress

    ' An index that changes so that each user of the progress
    ' dialog can indicate with their StopProgress call whether
    ' they should be clearing the last instance of the
    ' progress dialog or not.
    Private Shared iLockIndex As Integer

    '''<summary>
    ''' A Windows timer that is used to time the length of
    ''' time before the dialog will be displayed.
    '''</summary>
    Private WithEvents _DelayTimer As New System.Windows.Forms.Timer()

    ' A windows timer that is used to kill a process.
    Private WithEvents _KillTimer As New System.Windows.Forms.Timer()

    ' A windows timer that will let the form totally visible before doing some work.
    Private WithEvents _LaunchTimer As New System.Windows.Forms.Timer()

    ''' <summary>
    ''' Keeps track of the time that the dialog was launched
    ''' so that we can ensure that the DISPLAYTIME time
    ''' has elapsed before hiding the dialog.
    ''' </summary>
    Private Shared _DisplayTime As DateTime


#End Region

#Region "MouseProgress"

    Private WithEvents _progressCallback As ProgressCallback
#End Region

#Region "Public Events"
    Public Event Cancel()
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Private Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region "Display Functions"

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If _progressCallback IsNot Nothing Then
            ' The running process is told to cancel before subscribers of the Cancel event are
            ' notified.
            _progressCallback.Cancel()
        End If
        RaiseEvent Cancel()
    End Sub

    Public WriteOnly Property ProgressProcess As ProgressCallback
        Set(value As ProgressCallback)
            _progressCallback = value
        End Set
    End Property

    Public Shared Function GetForm() As frmProgress
        ' A form closed after Show is disposed, so a new one is created in its place. Hide keeps
        ' the same instance for reuse.
        If _ThisInstance Is Nothing OrElse _ThisInstance.IsDisposed = True Then
            _ThisInstance = New frmProgress()
            _ThisInstance.Visible = False
        End If

        Return _ThisInstance
    End Function

    ''' <summary>
    ''' Allows changing the Progress Bar style between Marquee and
    ''' Continuous.
    ''' </summary>
    Public Sub SetPBarStyle(Style As ProgressBarStyle)
        ' do as little as possible here to keep from any exceptions
        If _ThisInstance IsNot Nothing AndAlso _ThisInstance.IsDisposed <> True Then
            ' These setters act on the shared instance rather than Me, so a call made through a
            ' stale form still updates the current dialog.
            _ThisInstance.PBar.Style = Style
        End If
    End Sub

    Public Sub SetPBarMinMax(iMin As Integer, iMax As Integer)
        ' do as little as possible here to keep from any exceptions
        If _ThisInstance IsNot Nothing AndAlso _ThisInstance.IsDisposed <> True Then
            _ThisInstance.PBar.Minimum = iMin
            _ThisInstance.PBar.Maximum = iMax
        End If
    End Sub

    Public Sub SetPBarValue(iValue As Integer)
        ' do as little as possible here to keep from any exceptions
        If _ThisInstance IsNot Nothing AndAlso _ThisInstance.IsDisposed <> True Then
            _ThisInstance.PBar.Value = iValue
            ' Each call blocks the UI thread for 200 ms, so 100 calls from UpdateCompletion add
            ' about 20 seconds to the work.
            Threading.Thread.Sleep(200)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Will display the progress dialog modally.
    ''' </summary>
    Public Sub StartProgressModal(progressText As String, showCancel As Boolean)
        lblProgressText.Text = progressText
        PBar.MarqueeAnimationSpeed = 100

        If showCancel Then
            btnCancel.Visible = True
        Else
            btnCancel.Visible = False
        End If

        If _progressCallback IsNot Nothing Then
            ' The 10 ms tick lets the dialog finish showing before Process runs on the UI thread.
            _LaunchTimer.Interval = 10
            _LaunchTimer.Start()
        End If

        Me.ShowDialog()

    End Sub

    Public Sub StopProgressModal()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Will display a 'New' progress dialog (delayed or not) if no other
    ''' progress dialogs are being displayed.
    ''' </summary>
    ''' <param name="bUseDelay">Use the 1 second delay before showing this dialog.</param>
    ''' <returns>Lock Index that should be used on call to StopProgress</returns>
    Public Function StartProgress( _
            progressText As String, _
            bUseDelay As Boolean, _
            Optional ByVal bUseKillTimer As Boolean = False,
            Optional ByVal showCancel As Boolean = False _
            ) As Integer

        ' Zero means no dialog is active. Only the first caller gets lock 1; later callers get 2,
        ' which never matches iLockIndex, so their StopProgress call does nothing.
        If iLockIndex = 0 Then
            lblProgressText.Text = progressText

            PBar.MarqueeAnimationSpeed = 100

            If showCancel Then
                btnCancel.Visible = True
            Else
                btnCancel.Visible = False
            End If

            If bUseDelay Then
                If _DelayTimer Is Nothing Then
                    _DelayTimer = New Windows.Forms.Timer()
                End If
                _DelayTimer.Interval = 1000
                _DelayTimer.Start()
            Else
                _DisplayTime = Now()

                If _progressCallback Is Nothing Then
                    ' The form that has focus becomes the owner so the dialog stays above it. If
                    ' no form has focus, the owner is Nothing.
                    Me.Owner = GetActiveForm()
                    Me.Show()
                    Application.DoEvents()
                Else
                    _LaunchTimer.Interval = 10
                    _LaunchTimer.Start()
                    ' ShowDialog returns only after the launch timer has run Process and closed
                    ' the form, so the kill timer and the lock are set after the work is done.
                    Me.ShowDialog()
                End If

            End If

            ' Check whether or not we want the dialog to go away after a period of time.
            If (bUseKillTimer) Then
                If (_KillTimer Is Nothing) Then
                    _KillTimer = New Windows.Forms.Timer()
                End If

                ' The dialog is hidden after 15 seconds even if the caller never calls
                ' StopProgress.
                _KillTimer.Interval = 15000
                _KillTimer.Start()
            End If

            iLockIndex = 1

            ' Set the LockIndex and return it to the caller.  That LockIndex should
            ' be used in a StopProgress call to hide the dialog.
            StartProgress = iLockIndex
        Else
            StartProgress = 2
        End If

    End Function

    ''' <summary>
    ''' Helper method to obtain the form that has focus
    ''' </summary>
    Private Shared Function GetActiveForm() As Form

        For Each frm As Form In Application.OpenForms
            If frm.ContainsFocus Then
                Return frm
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Will update the text in the dialog to the indicated progress.
    ''' </summary>
    Public Sub UpdateProgressText(ByVal sText As String)
        ' do as little as possible here to keep from any exceptions

        If _ThisInstance IsNot Nothing AndAlso Not _ThisInstance.IsDisposed Then
            _ThisInstance.lblProgressText.Text = sText
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Gives a way to update the progress dialog with the current percent complete
    ''' (for known and accurately determined processes).
    ''' </summary>
    ''' <param name="value">Value between 0 and 100.</param>
    Public Sub UpdateCompletion(ByVal value As Double)
        ' do as little as possible here to keep from any exceptions
        If _ThisInstance IsNot Nothing AndAlso Not _ThisInstance.IsDisposed Then
            ' set the PBar values
            _ThisInstance.SetPBarMinMax(0, 100)
            ' The bar is forced to 0..100 first. A value outside that range throws when assigned,
            ' and CInt rounds halves to even, so 2.5 becomes 2.
            _ThisInstance.SetPBarValue(CInt(value))
        End If
    End Sub

    ''' <summary>
    ''' Hides the dialog if the iLockIndex is the one that last
    ''' showed the dialog.
    ''' </summary>
    ''' <param name="LockIndex">Index that was returned on call to StartProgress</param>
    Public Sub StopProgress(ByVal LockIndex As Integer)
        ' if we are using a delay timer, stop it to keep it from
        ' firing after this call.
        If iLockIndex = LockIndex Then
            ' do as little as possible here to keep from any exceptions
            If _DelayTimer IsNot Nothing Then _DelayTimer.Stop()
            If _KillTimer IsNot Nothing Then _KillTimer.Stop()

            ' If StopProgress comes before the delay timer fires, the dialog never appears and
            ' there is no wait.
            If _ThisInstance.Visible Then
                ' make sure we have the dialog displayed for at least the
                ' minumum time.
                Dim oElapsed As TimeSpan = Now() - _DisplayTime

                ' If the dialog has been shown for 0.3 seconds, this waits about 0.7 seconds more
                ' in 100 ms steps, pumping messages so the form still repaints.
                While oElapsed.TotalSeconds < DISPLAYTIME
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                    oElapsed = Now() - _DisplayTime
                End While
            End If

            ' reset the lock index
            iLockIndex = 0

            ' The marquee animation stops while the dialog is hidden. StartProgress turns it back
            ' on.
            PBar.MarqueeAnimationSpeed = 0

            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Used to force hiding of the dialog even if the current
    ''' iLockIndex doesn't match the passed lock index.
    ''' </summary>
    Public Shared Sub HideProgress()
        ' do as little as possible here to keep from any exceptions
        If _ThisInstance IsNot Nothing AndAlso _ThisInstance.IsDisposed <> True Then
            ' iLockIndex is left unchanged, so RestoreProgress can show the dialog again while a
            ' lock is still held.
            _ThisInstance._DelayTimer.Stop()
            If _ThisInstance.Visible = True Then
                _ThisInstance.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used to restore the Delay form if it was hidden using HideProgress
    ''' </summary>
    Public Shared Sub RestoreProgress()
        If _ThisInstance IsNot Nothing AndAlso _ThisInstance.IsDisposed <> True _
                AndAlso _ThisInstance.Visible = False _
                AndAlso iLockIndex <> 0 Then

            _ThisInstance.Show()
            ' The minimum display time is counted again from the restore.
            _DisplayTime = Now()
        End If
    End Sub


    ''' <summary>
    ''' Handles the Tick event of the delay timer so it will cause the
    ''' dialog to show.
    ''' </summary>
    Private Sub _DelayTimer_Tick(sender As Object, e As EventArgs) _
            Handles _DelayTimer.Tick
        ' if the timer ticks before the Hide is called
        ' it will cause the Progress Dialog to be displayed
        _DelayTimer.Stop()

        _DisplayTime = Now()

        If Not Me Is Nothing AndAlso Not Me.IsDisposed Then
            If _progressCallback Is Nothing Then
                Me.Show()
                Application.DoEvents()
            Else
                ' The delay timer is stopped before this point so it cannot tick again while
                ' ShowDialog blocks here.
                _LaunchTimer.Interval = 10
                _LaunchTimer.Start()
                Me.ShowDialog()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This timer will kill the dialog if it is ever left up for a long time.
    ''' </summary>
    Private Sub _KillTimer_Tick(sender As Object, e As EventArgs) Handles _KillTimer.Tick
        Me._KillTimer.Stop()
        ' Lock 1 is the only index StartProgress hands out, so this hides the dialog no matter who
        ' opened it.
        Me.StopProgress(1)
    End Sub

#End Region

#Region "MouseProgress"

    Private Sub ProgressCallback_UpdateProgressText(UpdateText As String) Handles _progressCallback.UpdateProgressText
        lblProgressText.Text = UpdateText
        Application.DoEvents()
    End Sub

    Private Sub ProgressCallback_UpdateProgress(Progress As Integer) Handles _progressCallback.UpdateProgress
        PBar.Maximum = 100
        PBar.Style = ProgressBarStyle.Continuous
        ' Only Maximum is reset, so Progress must lie between the existing Minimum and 100.
        PBar.Value = Progress

        Application.DoEvents()
    End Sub

    Private Sub _LaunchTimer_Tick(sender As Object, e As EventArgs) Handles _LaunchTimer.Tick
        _LaunchTimer.Stop()

        If _progressCallback IsNot Nothing Then
            ' Process runs on the UI thread inside this tick. Setting the result when it returns
            ' ends the ShowDialog that started it (Close does not under Mono once the form was shown and hidden).
            _progressCallback.Process()
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Public Interface ProgressCallback
        Sub Process()
        Sub Cancel()

        Event UpdateProgressText(sText As String)
        Event UpdateProgress(value As Integer)
    End Interface

#End Region

End Class
