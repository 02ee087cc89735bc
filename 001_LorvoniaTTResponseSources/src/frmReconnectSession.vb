' Lists the server's active sessions so the user can reconnect to one or dismiss the dialog. The
' constructor sorts the sessions and fills the list view, storing each session object in its
' item's Tag. The reconnect handler reads the id and web socket URL back from that Tag. The dialog
' starts with a Cancel result and is set to OK only when the server accepts a reconnect.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Lorvonia.MelveRen
Imports CYVIRO.TTMsgBox
Imports System.Linq

Public Class frmReconnectSession

    Public Sub New(activeSessions As List(Of ActiveSessionInfo))
        InitializeComponent()

        ' The sort runs before the items are added, so the list shows newest clean-up time first:
        ' a session cleaning up at 10:05 appears above one at 09:50.
        activeSessions.Sort(New ActiveSessionSorter())

        Dim lvi As ListViewItem
        For Each session As ActiveSessionInfo In activeSessions
            lvi = lstvSessions.Items.Add(session.id)
            ' The Tag keeps the whole session so the reconnect handler can read its id and web
            ' socket URL without a lookup.
            lvi.Tag = session
            Select Case session.currentState
                Case "POLLING_CLOSED", "PRESENTATION_POLLING"
                    Dim prevState As String = My.Resources.Localization.RWPresentationState
                Case Else
                    Dim prevState As String = My.Resources.Localization.RWSelfPacedState
            End Select
            lvi.SubItems.Add(session.cleanUpTime.ToString())
        Next
        If lstvSessions.Items.Count > 0 Then
            ' Preselecting the first row means the user can press Reconnect straight away.
            lstvSessions.Items(0).Selected = True
        End If
        ' Closing through Ignore or the window's close box leaves this Cancel result, so callers
        ' see OK only after a successful reconnect.
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub lstvSessions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstvSessions.SelectedIndexChanged
        ' Reconnect reads SelectedItems(0), so the button is enabled only while a row is selected.
        If (lstvSessions.SelectedItems.Count > 0) Then
            btnReconnect.Enabled = True
        Else
            btnReconnect.Enabled = False
        End If
    End Sub

    Private Sub btnReconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReconnect.Click
        ' The Tag is read late-bound, so the id and webSocketUrl members are resolved at run time.
        Dim result As ResponseWareResult = ResponseWareServer.GetInstance.ReconnectSession(lstvSessions.SelectedItems(0).Tag.id, lstvSessions.SelectedItems(0).Tag.webSocketUrl)
        If result.Success Then
            DialogResult = DialogResult.OK
            Me.Close()
        Else
            ' On failure the form stays open, so the user can pick another session or ignore.
            Select Case result.Failure
                Case ErrorCodes.EXISTING_SESSION_DATA
                    ShowForm(My.Resources.Localization.SelfPacedRecoveryWarning, MsgBoxStyle.OkOnly, My.Resources.Localization.RecoveryFailedTitle, Me, "OK")
                Case ErrorCodes.SELF_PACED_SESSION, ErrorCodes.NO_QUESTION_LIST, ErrorCodes.NOT_AUTO_LIST
                    ShowForm(My.Resources.Localization.SelfPacedRecoveryRequirements, MsgBoxStyle.OkOnly, My.Resources.Localization.RecoveryFailedTitle, Me, "OK")
                Case ErrorCodes.QUESTIONLIST_DOES_NOT_MATCH
                    ShowForm(My.Resources.Localization.SelfPacedRecoveryQListMismatch, MsgBoxStyle.OkOnly, My.Resources.Localization.RecoveryFailedTitle, Me, "OK")
                Case Else
                    ShowForm(My.Resources.Localization.ServerErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.ServerErrorTitle, Me, "OK")
            End Select
        End If
    End Sub

    Private Sub btnIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        Me.Close()
    End Sub

    ' Mimics the sort speced by the server APIs.
    Private Class ActiveSessionSorter
        Implements IComparer(Of ActiveSessionInfo)

        Public Function Compare(x As ActiveSessionInfo, y As ActiveSessionInfo) As Integer Implements IComparer(Of ActiveSessionInfo).Compare
            ' The arguments are reversed (y before x), which sorts clean-up times in descending
            ' order; equal times fall back to an ascending id order.
            Compare = DateTime.Compare(y.cleanUpTime, x.cleanUpTime)
            If Compare = 0 Then
                Compare = [String].Compare(x.id, y.id)
            End If
        End Function
    End Class
End Class
