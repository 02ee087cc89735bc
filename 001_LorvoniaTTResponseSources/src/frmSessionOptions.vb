Option Strict On
Option Explicit On
Option Infer Off
Imports Lorvonia.MelveRen
Public Class frmSessionOptions

#Region "Private member variables"

    ''' <summary>
    ''' responseWareServer communications with repsonseWare transactions
    ''' </summary>
    ''' <remarks></remarks>
    Private _responseWareServer As ResponseWareServer

#End Region

#Region "ENUMs"
    ''' <summary>
    ''' These values match the combo box indexes 0, 1 and 2 used for HIDDEN, OPTIONAL and REQUIRED
    ''' in SetOptions and BuildOptions.
    ''' </summary>
    Public Enum LoginInfoOption
        DONT_SHOW = 0
        OPTIONAL_ITEM = 1
        REQUIRE = 2

    End Enum
#End Region


#Region "Contructors"

    ''' <summary>
    ''' initalizes form using response ware server instance
    ''' </summary>
    ''' <param name="responseWareServer"></param>
    ''' <remarks></remarks>
    Public Sub New(ByRef responseWareServer As ResponseWareServer)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.Text = Application.ProductName

        ' If Nothing is passed, the shared server instance is used, so _responseWareServer is
        ' never Nothing after construction.
        _responseWareServer = responseWareServer

        If _responseWareServer Is Nothing Then
            _responseWareServer = ResponseWareServer.GetInstance()
        End If

    End Sub

#End Region

#Region "Subs"

    ''' <summary>
    ''' Run when the form opens. Gets the session options from the server and shows them on the form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSessionOptions_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim rwResult As ResponseWareResult
        'get session options from tt server
        rwResult = _responseWareServer.GetSessionOptions()
        ' SessionOptions is read only after a successful fetch.
        If rwResult.Success Then
            'set forms with server options
            SetOptions(_responseWareServer.SessionOptions)
            ' Licensed sessions also show the require-login option; the first name, last name and
            ' email panels are shown in both cases.
            If _responseWareServer.IsLicensed Then
                ShowConcurrent()
            Else
                ShowNonConcurrent()
            End If
        Else
            Select Case rwResult.Failure
                ' A timeout closes with Abort and every other failure closes with Cancel, so the
                ' caller can tell a timeout from other errors.
                Case (ErrorCodes.TIME_OUT)
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly, Application.ProductName, Me, "OK")
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                    Me.Close()
                ' This error code gets the same message and Cancel result as any other failure.
                Case ErrorCodes.INVALID_RESPONSE
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Saves the changes in options on the form to the server
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        'send changes to server
        Dim rwResult As ResponseWareResult
        rwResult = _responseWareServer.UpdateSessionOptions(BuildOptions())
        If rwResult.Success Then
            ' The local text-only choice is stored only after the server accepts the update, so a
            ' failed save leaves it unchanged.
            Repository.Repository.Settings.ResponseWareTextOnly = rdoTextOnly.Checked
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Else
            Select Case rwResult.Failure
                ' A missing JSON reply or an unknown error keeps the form open, so the user can
                ' retry the save without losing their edits.
                Case ErrorCodes.INVALID_RESPONSE
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                ' Only a timeout closes the dialog, using Abort to match the load path.
                Case (ErrorCodes.TIME_OUT)
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly, Application.ProductName, Me, "OK")
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                    Me.Close()
                Case (ErrorCodes.UNKNOWN_ERROR)
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                    Exit Sub
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Exits the form with cancel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Restores the session options to default values
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRestoreDefaults_Click(sender As Object, e As EventArgs) Handles btnRestoreDefaults.Click

        'send changes to server
        Dim rwResult As ResponseWareResult
        rwResult = _responseWareServer.DefaultSessionOptions()
        ' A Nothing result ends the click without any message, and the form keeps its current
        ' values.
        If rwResult Is Nothing Then
            Exit Sub
        Else
            If rwResult.Success Then
                ' This must be set before SetOptions below, because SetOptions reads it first and
                ' would otherwise show the server's question display choice.
                Repository.Repository.Settings.ResponseWareTextOnly = True 'default for text only
                'set forms with server options
                SetOptions(_responseWareServer.SessionOptions)
                'refresh form
                Me.Refresh()

            Else
                Select Case rwResult.Failure
                    Case ErrorCodes.INVALID_RESPONSE
                        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                    ' A timeout while restoring defaults closes the dialog with Abort, the same as
                    ' in load and save.
                    Case (ErrorCodes.TIME_OUT)
                        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly, Application.ProductName, Me, "OK")
                        Me.DialogResult = Windows.Forms.DialogResult.Abort
                        Me.Close()
                    Case (ErrorCodes.UNKNOWN_ERROR)
                        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                    Case Else
                        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                        Exit Sub
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows Concurrent elements (participant fields) of form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowConcurrent()
        'show concurrent fields
        pnlTopOptions.Visible = True
        pnlFirstName.Visible = True
        pnlLastName.Visible = True
        pnlEmail.Visible = True
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Shows non concurrent elements (participant fields) of form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowNonConcurrent()

        'show non concurrent fields
        pnlTopOptions.Visible = False
        ' Only the require-login panel is hidden here; the participant field panels stay visible.
        pnlFirstName.Visible = True
        pnlLastName.Visible = True
        pnlEmail.Visible = True
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' sets the value of the from based on what comes back from the server
    ''' </summary>
    ''' <param name="options"></param>
    ''' <remarks></remarks>
    Private Sub SetOptions(options As SessionOptions)

        'set check box
        chkRequireParticipants.Checked = options.requireLogin

        'set questions display
        If Repository.Repository.Settings.ResponseWareTextOnly() Then
            ' Text only is a local setting, not a server option, and it overrides the server's
            ' displayQuestion value when both apply.
            rdoTextOnly.Checked = True
        Else
            If options.displayQuestion Then
                rdoFullQuestion.Checked = True
            Else
                rdoButtonsOnly.Checked = True
            End If
        End If

        'set messaging
        If options.messagingMode = "ENABLED" Then
            ' A mode other than these three leaves the radio button already checked, which is
            ' presenter-only feedback when the form opens.
            rdoMessageAll.Checked = True

        ElseIf options.messagingMode = "FEEDBACK_ONLY" Then
            rdoMessagePresenter.Checked = True
        ElseIf options.messagingMode = "DISABLED" Then
            rdoMessageDisabled.Checked = True

        End If

        'email
        If options.email = "HIDDEN" Then
            ' Indexes 0 to 2 follow the order of the designer's combo items. A value other than
            ' these three strings leaves the current selection as it was.
            cboEmail.SelectedIndex = 0
        ElseIf options.email = "OPTIONAL" Then
            cboEmail.SelectedIndex = 1
        ElseIf options.email = "REQUIRED" Then
            cboEmail.SelectedIndex = 2
        End If

        'first name
        If options.firstName = "HIDDEN" Then
            cboFirstName.SelectedIndex = 0
        ElseIf options.firstName = "OPTIONAL" Then
            cboFirstName.SelectedIndex = 1
        ElseIf options.firstName = "REQUIRED" Then
            cboFirstName.SelectedIndex = 2
        End If

        'last name
        If options.lastName = "HIDDEN" Then
            cboLastName.SelectedIndex = 0
        ElseIf options.lastName = "OPTIONAL" Then
            cboLastName.SelectedIndex = 1
        ElseIf options.lastName = "REQUIRED" Then
            cboLastName.SelectedIndex = 2
        End If

        'user Id
        If options.userId = "HIDDEN" Then
            cboUserId.SelectedIndex = 0
        ElseIf options.userId = "OPTIONAL" Then
            cboUserId.SelectedIndex = 1
        ElseIf options.userId = "REQUIRED" Then
            cboUserId.SelectedIndex = 2
        End If

    End Sub

    ''' <summary>
    ''' Builds a sessions options object that represents the state of the form
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildOptions() As SessionOptions


        ' Only the fields that match a checked control or a valid combo index are assigned below.
        Dim options As New SessionOptions()

        'set require particiapants to log in
        options.requireLogin = chkRequireParticipants.Checked

        'set if questions displayed to participants
        If rdoFullQuestion.Checked Then
            options.displayQuestion = True
        ElseIf rdoButtonsOnly.Checked Then
            options.displayQuestion = False
        End If

        'get messaging type
        If rdoMessageAll.Checked = True Then
            options.messagingMode = "ENABLED"
        ElseIf rdoMessagePresenter.Checked = True Then
            options.messagingMode = "FEEDBACK_ONLY"
        ElseIf rdoMessageDisabled.Checked = True Then
            options.messagingMode = "DISABLED"
        End If

        'first name
        If cboFirstName.SelectedIndex = 0 Then
            options.firstName = "HIDDEN"
        ElseIf cboFirstName.SelectedIndex = 1 Then
            options.firstName = "OPTIONAL"
        ElseIf cboFirstName.SelectedIndex = 2 Then
            options.firstName = "REQUIRED"
        End If

        'last name
        If cboLastName.SelectedIndex = 0 Then
            options.lastName = "HIDDEN"
        ElseIf cboLastName.SelectedIndex = 1 Then
            options.lastName = "OPTIONAL"
        ElseIf cboLastName.SelectedIndex = 2 Then
            options.lastName = "REQUIRED"
        End If

        'user id
        If cboUserId.SelectedIndex = 0 Then
            options.userId = "HIDDEN"
        ElseIf cboUserId.SelectedIndex = 1 Then
            options.userId = "OPTIONAL"
        ElseIf cboUserId.SelectedIndex = 2 Then
            options.userId = "REQUIRED"
        End If

        'user email
        If cboEmail.SelectedIndex = 0 Then
            options.email = "HIDDEN"
        ElseIf cboEmail.SelectedIndex = 1 Then
            options.email = "OPTIONAL"
        ElseIf cboEmail.SelectedIndex = 2 Then
            options.email = "REQUIRED"
        End If

        Return options

    End Function

#End Region

End Class
