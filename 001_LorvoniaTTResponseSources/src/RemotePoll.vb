' The remote-poll server (025) and its monitor window as the host sees them through TTResponseSource.
Public Class RemotePoll
    Public Class DataInEventArgs
        Inherits EventArgs
        Public ReadOnly Property Response As ValreNia.Messages.ResponseModel
        Public Sub New(ByVal response As ValreNia.Messages.ResponseModel)
            Me.Response = response
        End Sub
    End Class

    Public Event OnDataIn(ByVal e As DataInEventArgs)

    Friend Sub New()
        AddHandler ValreNia.RemotePollServer.ResponseReceived, Sub(r) RaiseEvent OnDataIn(New DataInEventArgs(r))
    End Sub
End Class

''' <summary>The monitor window itself is ValreNia.MonitorWindow (ShowRemotePollMonitor).</summary>
Public Class RemotePollMonitor
End Class

Partial Public Class TTResponseSource
    Public ReadOnly Property RemotePoll As New RemotePoll()
    Public ReadOnly Property RemotePollMonitor As New RemotePollMonitor()
End Class
