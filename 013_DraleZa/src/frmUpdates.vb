' Runs an update check, download and install through an update controller component, showing
' progress in one panel and the offered update in another. The shared entry points
' ShowSilentUpdate and CheckForUpdates each build a fresh form, keep it in a shared field, create
' its handle and start an asynchronous check. The controller's events then drive the flow: a found
' update shows the offer panel, and a finished download is validated and then applied. Cancelling
' and closing share the instance flags, and a timer finishes any close that FormClosing held back
' while the controller cancels.
Imports System.Windows.Forms
Imports Kjs.AppLife.Update.Controller
Imports Turning.Repository

Public Class frmUpdates

    ''' <summary>
    ''' Shared rather than per form, so the mode set by the last entry point called applies to
    ''' whichever form the shared field holds.
    ''' </summary>
    Private Shared _silent As Boolean = False
    Private Shared _form As frmUpdates
    ''' <summary>
    ''' Set once nothing is pending, either because no update was found or because the close timer
    ''' fired. FormClosing lets the form close only then, and CheckForUpdates waits on it for an
    ''' earlier form.
    ''' </summary>
    Private _isCanceled As Boolean = False
    Private _isCanceling As Boolean = False
    Private _isClosing As Boolean = False
    Private _isExiting As Boolean = False

    Delegate Sub ShowMessageDelegate(ByVal message As String)
    ''' <summary>
    ''' Shows only the progress panel by moving it to the top-left corner and sizing the client area
    ''' to fit it.
    ''' </summary>
    Public Sub ShowMessage(ByVal message As String)
        If _isCanceling = False Then
            lblMessage.Text = message
        ElseIf _isClosing Then
            lblMessage.Text = My.Resources.Localization.Closing
        Else
            lblMessage.Text = My.Resources.Localization.Cancelling
        End If
        pnlCheckingUpdate.Visible = True
        pnlHasUpdate.Visible = False
        pnlCheckingUpdate.Top = 0
        pnlCheckingUpdate.Left = 0
        Me.ClientSize = pnlCheckingUpdate.Size
    End Sub

    ''' <summary>
    ''' Lets UpdateFound call itself again on the UI thread with the same sender and arguments.
    ''' </summary>
    Delegate Sub UpdateFoundDelegate(ByVal sender As Object, ByVal e As Kjs.AppLife.Update.Controller.UpdateFoundEventArgs)

    Delegate Sub ShowAvailableDelegate()
    ''' <summary>
    ''' Uses the same layout steps as ShowMessage, but for the offer panel. ShowDialog blocks until
    ''' the form closes.
    ''' </summary>
    Public Sub ShowAvailable()
        pnlCheckingUpdate.Visible = False
        pnlHasUpdate.Visible = True
        pnlHasUpdate.Top = 0
        pnlHasUpdate.Left = 0
        Me.ClientSize = pnlHasUpdate.Size
        Me.WindowState = FormWindowState.Normal
        Me.ShowDialog()
    End Sub


    ''' <summary>
    ''' Looks for the controller assembly in the executable's own folder and returns whether that
    ''' file exists.
    ''' </summary>
    Public Shared Function HasFile() As Boolean
        Dim fileloc As String = System.Windows.Forms.Application.ExecutablePath
        fileloc = System.IO.Path.GetDirectoryName(fileloc)
        fileloc += "\Kjs.AppLife.Update.Controller.dll"
        Return System.IO.File.Exists(fileloc)
    End Function

    ''' <summary>
    ''' Starts a silent check, where the form stays hidden unless the check fails or finds an update
    ''' that is not the skipped one. CreateHandle gives the unshown form a window handle, which
    ''' BeginInvoke in UpdateFound needs.
    ''' </summary>
    Public Shared Sub ShowSilentUpdate()
        _silent = True
        _form = New frmUpdates
        _form._isCanceled = False
        _form.CreateHandle()
        _form.UpdateController1.CheckForUpdateAsync()
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' Progress and completion come back through the DownloadUpdate event handlers.
        UpdateController1.DownloadUpdateAsync()
        ShowMessage(My.Resources.Localization.DownloadingUpdate)
    End Sub

    Public Shared Sub CheckForUpdates()
        Dim fileLoc As String = System.Windows.Forms.Application.ExecutablePath
        ' An earlier form gets up to one second, while messages keep being pumped, to reach
        ' _isCanceled. If it does not, its pending operation is cancelled before the form is
        ' disposed.
        If _form IsNot Nothing Then
            Dim lTimeTheTimeOut As Date = Now.AddMilliseconds(1000)
            While _form._isCanceled = False AndAlso Now < lTimeTheTimeOut
                Application.DoEvents()
            End While
            If _form._isCanceled = False Then
                _form.UpdateController1.CancelAsync()
            End If
            _form.Dispose()
        End If

        _form = New frmUpdates
        _silent = False
        _form.btnCancel.Text = My.Resources.Localization.Cancel
        _form._isCanceled = False
        _form.WindowState = FormWindowState.Normal
        ' When the folder check on the executable's directory returns anything but OK, the
        ' elevation type is changed before the check starts.
        If TTDirectory.CheckFolderReadOnly(System.IO.Path.GetDirectoryName(fileLoc)) <> TTDirectory.PathMsg.OK Then
            _form.UpdateController1.ElevationType = CType(2, UpdateElevationType)
        End If
        _form.CreateHandle()
        _form.UpdateController1.CheckForUpdateAsync()
        _form.ShowMessage(My.Resources.Localization.CheckingUpdates)
    End Sub

    Public Sub New()
        InitializeComponent()
        ShowMessage(My.Resources.Localization.CheckingUpdates)
    End Sub

    Private Sub btnSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkip.Click
        ' Saves the offered version, so later silent checks ignore that version in UpdateFound.
        g_oSettings.SkipVersion = UpdateController1.CurrentUpdate.Version.ToString
        _isClosing = True
        Me.Close()
    End Sub

    Private Sub btnLater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLater.Click
        ' Next check is midnight at the start of the following day, whatever the current time of
        ' day.
        g_oSettings.NextVersionCheck = Now.Date.AddDays(1)
        _isClosing = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The button reads Close only after a check error, a no-update result or a failed
        ' download.
        If btnCancel.Text = My.Resources.Localization.Close Then
            _isClosing = True
        End If
        UpdateController1.CancelAsync()
        ShowMessage(My.Resources.Localization.Cancelling)
        ' The close is not done right away; the timer closes the form after the cancel request has
        ' been made.
        tmrClose.Enabled = True
    End Sub

    Private Sub UpdateController1_UpdateFound(ByVal sender As Object, ByVal e As Kjs.AppLife.Update.Controller.UpdateFoundEventArgs) Handles UpdateController1.UpdateFound
        ' In silent mode, an update whose version equals the saved skipped version is ignored and
        ' the form stays hidden.
        If _silent AndAlso (e.SelectedUpdate.Version.ToString Is Nothing OrElse e.SelectedUpdate.Version.ToString = g_oSettings.SkipVersion) Then
            Return
        End If
        If e.SelectedUpdate.Version.ToString Is Nothing Then
            If lblMessage.InvokeRequired = True Then
                Me.BeginInvoke(New ShowMessageDelegate(AddressOf ShowMessage), My.Resources.Localization.Update_UpdateFail)
            Else
                ShowMessage(My.Resources.Localization.Update_UpdateFail)
            End If
        Else
            ' Marshals to the UI thread before any control is touched, then returns so that the
            ' body runs only once, on that thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New UpdateFoundDelegate(AddressOf UpdateController1_UpdateFound), sender, e)
                Return
            End If
            lblCurrentVersion.Text = DisplayString(My.Resources.Localization.CurrentVersionX, Application.ProductVersion)
            lblNewVersion.Text = DisplayString(My.Resources.Localization.NewVersionX, e.SelectedUpdate.Version.ToString)
            oDetails.DocumentText = e.SelectedUpdate.SimpleSummaryHtml
            If pnlCheckingUpdate.InvokeRequired OrElse pnlDetails.InvokeRequired Then
                Me.BeginInvoke(New ShowAvailableDelegate(AddressOf ShowAvailable))
            Else
                ShowAvailable()
            End If
        End If

    End Sub

    Private Sub UpdateController1_CheckForUpdateCompleted(ByVal sender As Object, ByVal e As Kjs.AppLife.Update.Controller.CheckForUpdateCompletedEventArgs) Handles UpdateController1.CheckForUpdateCompleted
        ' A cancelled check changes nothing; the timer or FormClosing finishes the close.
        If e.Cancelled Then
            Return
        End If

        ' A check error opens the dialog even in silent mode.
        If Not e.Error Is Nothing Then
            ShowMessage(My.Resources.Localization.Update_ServerFailure)
            btnCancel.Text = My.Resources.Localization.Close
            ShowDialog()
        ElseIf e.Result = False Then
            ShowMessage(My.Resources.Localization.NoUpdates)
            btnCancel.Text = My.Resources.Localization.Close
            _isCanceled = True
            g_oSettings.SkipVersion = ""
            g_oSettings.NextVersionCheck = Now.Date.AddDays(1)
            If _silent = False Then
                ShowDialog()
            End If
        Else
            btnUpdate.Enabled = True
        End If
    End Sub

    Private Sub UpdateController1_DownloadUpdateProgressChanged(ByVal sender As Object, ByVal e As Kjs.AppLife.Update.Controller.DownloadUpdateProgressChangedEventArgs) Handles UpdateController1.DownloadUpdateProgressChanged
        ' For example, a progress of 45 is passed to DisplayString as the text "45".
        lblMessage.Text = DisplayString(My.Resources.Localization.Update_Downloading, CStr(e.ProgressPercentage))
    End Sub

    Private Sub UpdateController1_DownloadUpdateCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles UpdateController1.DownloadUpdateCompleted
        ' Hides a silent-mode form when the download ends, before the outcome is checked.
        If _silent Then
            Me.Hide()
        End If
        If e.Cancelled Then
            Return
        End If
        ' The update is applied only if validation passes; otherwise the failure is shown and the
        ' button becomes Close.
        If UpdateController1.ValidateUpdate Then
            UpdateController1.ApplyUpdate(ApplyUpdateOptions.None)
        Else
            ShowMessage(My.Resources.Localization.Update_DownloadFail)
            btnCancel.Text = My.Resources.Localization.Close
        End If
    End Sub

    Private Sub frmUpdates_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each check box's handler copies its state to the other. The copying stops because
        ' setting Checked to the value it already has raises no CheckedChanged.
        chkAutomaticUpdates1.Checked = g_oSettings.AutoUpdate
        chkAutomaticUpdates2.Checked = g_oSettings.AutoUpdate

    End Sub

    Private Sub frmUpdates_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Until _isCanceled is set, any close is refused: the controller is asked to cancel, and
        ' the timer tries the close again.
        If _isExiting = False AndAlso UpdateController1 IsNot Nothing AndAlso _isCanceled = False Then
            UpdateController1.CancelAsync()
            ShowMessage(My.Resources.Localization.Closing)
            tmrClose.Enabled = True
            e.Cancel = True
        End If
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        tmrClose.Enabled = False
        ' Sets _isCanceled before Close, so FormClosing no longer blocks this close.
        _isCanceled = True
        Me.Close()
    End Sub

    Private Sub chkAutomaticUpdates1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticUpdates1.CheckedChanged
        chkAutomaticUpdates2.Checked = chkAutomaticUpdates1.Checked
        g_oSettings.AutoUpdate = chkAutomaticUpdates1.Checked

    End Sub

    Private Sub chkAutomaticUpdates2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticUpdates2.CheckedChanged
        chkAutomaticUpdates1.Checked = chkAutomaticUpdates2.Checked
        g_oSettings.AutoUpdate = chkAutomaticUpdates1.Checked

    End Sub

    Private Const LINK_TARGET_ATTRIBUTE As String = "target"
    Private Const LINK_TARGET_ATTRIBUTE_VALUE As String = "_blank"

    Private Sub oDetails_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles oDetails.DocumentCompleted
        'Open links in a new window.

        If Not IsNothing(oDetails.Document) Then
            ' With no link collection there is nothing to change.
            If IsNothing(oDetails.Document.Links) Then
                Exit Sub
            End If

            ' Each link gets the target attribute with the value from the two constants above.
            For Each link As HtmlElement In oDetails.Document.Links
                link.SetAttribute(LINK_TARGET_ATTRIBUTE, LINK_TARGET_ATTRIBUTE_VALUE)
            Next
        End If

    End Sub
End Class
