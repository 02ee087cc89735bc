' Asks the user for a session id and reserves it on the ResponseWare server passed to the
' constructor. The OK button is enabled only while the trimmed id is non-empty. On success the id
' is added once to the server's ReservedSessions list and the form closes with OK. A timeout
' closes it with Abort, cancel closes it with Cancel, and any other failure shows a message and
' keeps the form open for another try.
Imports System.Windows.Forms

Imports Lorvonia.MelveRen
Imports CYVIRO.TTMsgBox

Public Class frmReserveSession

    Private _responseWareServer As ResponseWareServer
    ''' <summary>
    ''' Trimmed like the value sent to the server, so callers read the same id that was reserved.
    ''' </summary>
    Public ReadOnly Property SessionID() As String
        Get
            Return txtSessionId.Text.Trim
        End Get
    End Property

    Private Sub btnReserveOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReserveOk.Click
        ' The wait cursor is reset before any message box appears, so the dialogs show the normal
        ' pointer.
        Me.Cursor = Cursors.WaitCursor
        Dim sID As String = txtSessionId.Text.Trim
        Dim rwResult As ResponseWareResult = _responseWareServer.CreateReservedSession(sID)
        Me.Cursor = Cursors.Default
        If rwResult.Success Then
            ' The check keeps the list free of duplicates when an id that is already listed is
            ' reserved again.
            If Not _responseWareServer.ReservedSessions.Contains(sID) Then
                _responseWareServer.ReservedSessions.Add(sID)
            End If
            DialogResult = DialogResult.OK
            Me.Close()
        Else
            Select Case rwResult.Failure
                Case ErrorCodes.INTERNAL_ERROR, ErrorCodes.BAD_GATEWAY
                    ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
                Case ErrorCodes.TIME_OUT
                    ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly, Me.ProductName, Me, "OK")
                    ' A timeout ends the dialog with Abort rather than Cancel, so the caller can
                    ' tell it apart from a user cancel.
                    DialogResult = DialogResult.Abort
                    Me.Close()
                ' These codes all describe reaching or authenticating with the server, so they
                ' share one connection message.
                Case ErrorCodes.UNAUTHORIZED, ErrorCodes.NOT_RESPONSE_WARE_SERVER, ErrorCodes.NAME_RESOLUTION_FAILED, ErrorCodes.PROXY_RESOLUTION_FAILED, ErrorCodes.PROXY_AUTHENTICATION_FAILED
                    ShowForm(My.Resources.Localization.ConnectionErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ConnectionErrorTitle, Me, "OK")
                Case ErrorCodes.SESSION_NOT_AVAILABLE
                    ShowForm(My.Resources.Localization.ReservedIdMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ReservedIdTitle, Me, "OK")
                Case ErrorCodes.SESSION_IN_USE
                    ShowForm(My.Resources.Localization.InUseIdMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.InUseIdTitle, Me, "OK")
                Case ErrorCodes.VALIDATION_ERROR
                    ShowForm(My.Resources.Localization.InvalidIdMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.InvalidIdTitle, Me, "OK")
                Case ErrorCodes.RESERVED_LIMIT_EXCEEDED
                    ShowForm(My.Resources.Localization.ReserveLimitMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ReserveLimitTitle, Me, "OK")
                Case Else
                    ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End Select
        End If
    End Sub

    Private Sub btnReserveCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReserveCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(ByRef responseWareServer As ResponseWareServer)
        InitializeComponent()
        _responseWareServer = responseWareServer
    End Sub

    ''' <summary>
    ''' Whitespace-only input such as "   " trims to empty and keeps OK disabled.
    ''' </summary>
    Private Sub CheckReserve()
        If String.IsNullOrEmpty(txtSessionId.Text.Trim) Then
            btnReserveOk.Enabled = False
        Else
            btnReserveOk.Enabled = True
        End If
    End Sub

    Private Sub txtSessionId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSessionId.TextChanged
        CheckReserve()
    End Sub

    Private Sub frmReserveSession_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Running the check at load covers an empty box that never raises TextChanged.
        CheckReserve()
    End Sub
End Class
