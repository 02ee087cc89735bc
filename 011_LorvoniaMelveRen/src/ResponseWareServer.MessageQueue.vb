' Drains the session's outgoing message queues on a background worker for as long as the
' connection holds, and offers shared helpers that inspect the machine's network interfaces. Each
' pass of the worker loop empties the critical queue completely. It then handles one non-critical
' message, or else batches pending participant alerts into a single message, or sleeps briefly
' when idle. A heartbeat goes out once more than fifteen seconds have passed since the last one.
' When the connection drops, the loop exits and every message still in the two queues is given a
' failure result. The network helpers share one interface filter for picking a usable adapter and
' return a yes/no answer, an IPv4 address or a readable report.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Threading
Imports System.Text
Imports System.ComponentModel

Imports WebSocket4Net

Imports Newtonsoft.Json
Imports Turning.TurningDirect40

Partial Public Class ResponseWareServer
    Implements ResponseWareSelfPaced

#Region "Message Queue Handling"

    ' a message worker
    Private Sub MessageWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _messageWorker.DoWork
        ' One request object is built per worker run and reused for every HandleMessage call,
        ' including batched alert messages.
        Dim message As TurningCommMessage
        Dim request = New RWRequestObject(Me)

        While Me.IsConnected

            ' These counts are read at the top of each pass, so they show queue sizes before this
            ' pass does any work.
            Me._status.CriticalPendingMessages = _criticalMessageQueue.Count
            Me._status.NonCriticalPendingMessages = _nonCriticalMessageQueue.Count
            Me._status.AlertsPending = Me._participantAlerts.Count

            ' The heartbeat is checked on every pass, so it keeps going out even while the queues
            ' are idle.
            If (Now - Me._lastHeartBeat).TotalSeconds > 15 Then
                ' make ads heart beat to make it work!!
                Me._atmosphere.SendMessage("{""type"":""HEARTBEAT""}")
                Me._lastHeartBeat = Now
            End If

            ' Critical messages are drained completely before any other work, so a steady stream
            ' of them delays non-critical messages and alerts.
            While Me._criticalMessageQueue.Count > 0
                message = Me._criticalMessageQueue.Dequeue()
                Me.HandleMessage(request, message)
            End While

            ' Only one non-critical message is handled per pass, which lets newly queued critical
            ' messages be drained before the next one. Alerts are sent only when the non-critical
            ' queue is empty.
            If Me._nonCriticalMessageQueue.Count > 0 Then
                message = Me._nonCriticalMessageQueue.Dequeue()
                Me.HandleMessage(request, message)
            ElseIf Me._participantAlerts.Count > 0 Then
                ' limit the number of messages to get everyone..
                Dim participantAlertMessage = New ParticipantAlertMessage(Me._sessionId)
                ' The batch is capped by the throttle: with a throttle of 8 and 20 alerts pending,
                ' 8 go out now and 12 wait for later passes.
                While Me._participantAlerts.Count > 0 AndAlso participantAlertMessage.alerts.Count < Me.participantAlertThrottle
                    participantAlertMessage.alerts.Add(Me._participantAlerts.Dequeue())
                End While
                ' call the message handler directly - it is synchronous...
                Me.HandleMessage(request, participantAlertMessage)
                ' if we had a problem sending the particpantAlertMessage, the websocket might be saturated so reduce the number of messages sent
                If participantAlertMessage.Result.Success = False Then
                    ' CInt rounds half to even, so 8 becomes 4, 3 (1.5) becomes 2, and 1 (0.5)
                    ' becomes 0, which the next line clamps back to 1. This loop only ever lowers
                    ' the throttle.
                    Me.participantAlertThrottle = CInt(Me.participantAlertThrottle / 2)
                    If Me.participantAlertThrottle < 1 Then Me.participantAlertThrottle = 1
                End If
            Else
                ' Sleeping for a millisecond when there is nothing to do keeps the loop from
                ' spinning a core at full load.
                Thread.Sleep(1)
            End If
        End While

        ' if we are here, we are disconnected from the server, and need to empty our queues...
        Me.ClearQueueOnDisconnect()
    End Sub

    ''' <summary>
    ''' Each message left behind is marked failed with BAD_REQUEST, so its Result never stays unset
    ''' after a disconnect. Participant alerts are not touched here.
    ''' </summary>
    Private Sub ClearQueueOnDisconnect()
        ' empty the queue
        While (Me._criticalMessageQueue.Count > 0)
            Dim message = Me._criticalMessageQueue.Dequeue()
            message.Result = ResponseWareResult.CreateFailure(ErrorCodes.BAD_REQUEST, Nothing)
        End While
        While (Me._nonCriticalMessageQueue.Count > 0)
            Dim message = Me._nonCriticalMessageQueue.Dequeue()
            message.Result = ResponseWareResult.CreateFailure(ErrorCodes.BAD_REQUEST, Nothing)
        End While
    End Sub

#End Region

    ''' <summary>
    ''' Returns True as soon as one interface passes the filter. Speed is in bits per second, so the
    ''' default requires at least 10 Mbit/s.
    ''' </summary>
    Public Shared Function IsNetworkAvailable(Optional ByVal minimumSpeed As Long = 10000000) As Boolean
        If Not NetworkInterface.GetIsNetworkAvailable() Then
            Return False
        End If

        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            ' An interface qualifies only if it is up, is not a loopback or tunnel type, meets the
            ' speed floor, has "virtual" in neither its description nor its name (any case), and
            ' is not the Microsoft Loopback Adapter.
            If _
                ni.OperationalStatus = OperationalStatus.Up AndAlso (ni.NetworkInterfaceType <> NetworkInterfaceType.Loopback) _
                AndAlso (ni.NetworkInterfaceType <> NetworkInterfaceType.Tunnel) AndAlso (ni.Speed >= minimumSpeed) _
                AndAlso ni.Description.IndexOf("virtual", StringComparison.OrdinalIgnoreCase) < 0 _
                AndAlso ni.Name.IndexOf("virtual", StringComparison.OrdinalIgnoreCase) < 0 _
                AndAlso (Not ni.Description.Equals("Microsoft Loopback Adapter", StringComparison.OrdinalIgnoreCase)) Then

                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Uses the same filter as IsNetworkAvailable, but returns the first IPv4 address found. It
    ''' returns an empty string when networking is off or no qualifying interface has an IPv4
    ''' address.
    ''' </summary>
    Public Shared Function GetNetworkAddress(Optional ByVal minimumSpeed As Long = 10000000) As String
        If Not NetworkInterface.GetIsNetworkAvailable() Then
            Return String.Empty
        End If

        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If _
                ni.OperationalStatus = OperationalStatus.Up AndAlso (ni.NetworkInterfaceType <> NetworkInterfaceType.Loopback) _
                AndAlso (ni.NetworkInterfaceType <> NetworkInterfaceType.Tunnel) AndAlso (ni.Speed >= minimumSpeed) _
                AndAlso ni.Description.IndexOf("virtual", StringComparison.OrdinalIgnoreCase) < 0 _
                AndAlso ni.Name.IndexOf("virtual", StringComparison.OrdinalIgnoreCase) < 0 _
                AndAlso (Not ni.Description.Equals("Microsoft Loopback Adapter", StringComparison.OrdinalIgnoreCase)) Then

                ' An interface that passes the filter but has only IPv6 addresses yields nothing
                ' here, and the search moves on to the next interface.
                If ni.GetIPProperties() IsNot Nothing AndAlso ni.GetIPProperties().UnicastAddresses.Count <> 0 Then
                    For Each info As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                        If info.Address.AddressFamily = AddressFamily.InterNetwork Then
                            Return info.Address.ToString()
                        End If
                    Next
                End If
            End If
        Next

        Return String.Empty
    End Function

    ' perhaps a better way to determine if the range of IP addresses found is valid...
    Public Shared Function BuildValidNetworkAddressInfo(Optional ByVal minimumSpeed As Long = 10000000) As String
        ' Unlike the address lookup, this applies no speed or "virtual" check. It excludes Teredo
        ' adapters by name or description and lists every unicast address of each remaining
        ' interface, IPv6 included.
        If Not NetworkInterface.GetIsNetworkAvailable() Then
            Return "No Network"
        End If

        Dim builder = New StringBuilder()

        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If _
                ni.OperationalStatus = OperationalStatus.Up AndAlso (ni.NetworkInterfaceType <> NetworkInterfaceType.Loopback) _
                AndAlso (ni.NetworkInterfaceType <> NetworkInterfaceType.Tunnel) _
                AndAlso (ni.Description.IndexOf("Teredo", StringComparison.OrdinalIgnoreCase) < 0) _
                AndAlso (ni.Name.IndexOf("Teredo", StringComparison.OrdinalIgnoreCase) < 0) _
                AndAlso ni.GetIPProperties() IsNot Nothing AndAlso ni.GetIPProperties().UnicastAddresses.Count <> 0 Then
                builder.AppendLine(ni.Description)
                For Each info As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                    builder.AppendLine("    " + info.Address.ToString())
                Next
            End If
        Next

        Return builder.ToString()
    End Function

    Public Shared Function BuildNetworkAddressInfo(Optional ByVal minimumSpeed As Long = 10000000) As String
        ' Lists every interface with no filtering, marking those that are not up or have no
        ' unicast addresses. This makes it a full diagnostic dump.
        If Not NetworkInterface.GetIsNetworkAvailable() Then
            Return "No Network"
        End If

        Dim builder = New StringBuilder()

        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            builder.AppendLine(ni.Description)
            If ni.OperationalStatus <> OperationalStatus.Up Then
                builder.AppendLine("    NOT UP")
            End If
            If ni.GetIPProperties() Is Nothing OrElse ni.GetIPProperties().UnicastAddresses.Count = 0 Then
                builder.AppendLine("    NO ADDRESSES")
            Else
                For Each info As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                    builder.AppendLine("    " + info.Address.ToString())
                Next
            End If
        Next

        Return builder.ToString()
    End Function

#Region "Secondary Background Worker"

    ' a secondary message handler
    Private WithEvents _parameterWorker As BackgroundWorker
    ''' <summary>
    ''' Declared WithEvents so that methods elsewhere in the class can attach to these workers with
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents _testUploadWorker As BackgroundWorker

#End Region

#Region "Events"

    ''' <summary>
    ''' These events are Private but implement the interface's events, so outside code can subscribe
    ''' only through a ResponseWareSelfPaced reference.
    ''' </summary>
    Private Event TestSubmitted As ResponseWareSelfPaced.TestSubmittedEventHandler Implements ResponseWareSelfPaced.TestSubmitted
    Private Event VerifyState As ResponseWareSelfPaced.VerifyStateEventHandler Implements ResponseWareSelfPaced.VerifyState
    Private Event VerifyQuestions As ResponseWareSelfPaced.VerifyQuestionsEventHandler Implements ResponseWareSelfPaced.VerifyQuestions
    Private Event StartingRecovery As ResponseWareSelfPaced.StartingRecoveryEventHandler Implements ResponseWareSelfPaced.StartingRecovery
    Private Event EndingRecovery As ResponseWareSelfPaced.EndingRecoveryEventHandler Implements ResponseWareSelfPaced.EndingRecovery
    Private Event BuildState As ResponseWareSelfPaced.BuildStateEventHandler Implements ResponseWareSelfPaced.BuildState
    Private Event BuildTests As ResponseWareSelfPaced.BuildTestsEventHandler Implements ResponseWareSelfPaced.BuildTests
    Private Event GetQuestionGuid As ResponseWareSelfPaced.GetQuestionGuidEventHandler Implements ResponseWareSelfPaced.GetQuestionGuid
    Private Event RecoverClients As ResponseWareSelfPaced.RecoverClientsEventHandler Implements ResponseWareSelfPaced.RecoverClients
    Private Event RecoverVersionAssignments As ResponseWareSelfPaced.RecoverVersionAssignmentsEventHandler Implements ResponseWareSelfPaced.RecoverVersionAssignments

#End Region

End Class
