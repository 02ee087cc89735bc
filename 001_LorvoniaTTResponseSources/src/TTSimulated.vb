' Simulated responses: each participant's device (or SimulateCount made-up devices) answers the open poll once, from the
' valid keys and in the form the receive mode asks for, through the same events a receiver raises.
Imports Lorvonia.TTSessionLibrary

''' <summary>
''' Start fills a queue of device IDs and starts a 50 ms timer. Each tick answers for one dequeued
''' device by raising Response or MultiDigitResponse, and EndPolling stops the timer and empties the
''' queue.
''' </summary>
Friend Class TTSimulated
    Public Const SOURCE As String = "Simulated"
    Public Event Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    Public Event MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)

    Public Property QuestionType As TTQuestionType
    Public Property ReceiveMode As Integer
    Public Property AdvancedReceiveMode As Integer
    Public Property ZeroBased As Boolean
    Public Property AllowDuplicates As Boolean
    Public Property ParticipantList As TTParticipantList

    ''' <summary>
    ''' The keys a simulated device may press; while this is empty or Nothing, each tick returns
    ''' without answering.
    ''' </summary>
    Private _valid As String
    Private _devices As New Queue(Of String)
    Private _timer As Threading.Timer
    Private _random As New Random()

    Public Sub Start(ByVal valid As String)
        ' Ending first disposes any earlier timer, so a previous poll's ticks stop before the new
        ' queue is built.
        EndPolling()
        _valid = valid
        Dim devices As New List(Of String)
        If ParticipantList IsNot Nothing Then
            devices.AddRange(From p In ParticipantList.Participants Where Not String.IsNullOrEmpty(p.AssignedDeviceID) Select p.AssignedDeviceID)
        End If
        ' Made-up devices are used only when no participant has an assigned device. Hex(&H100000 +
        ' 1) gives "100001", so the IDs are hexadecimal, like the ones VerifyPacket accepts.
        If devices.Count = 0 AndAlso m_oResponseSource IsNot Nothing Then
            For i As Integer = 1 To m_oResponseSource.SimulateCount
                devices.Add(Hex(&H100000 + i))
            Next
        End If
        SyncLock _devices
            _devices = New Queue(Of String)(devices)
        End SyncLock
        ' One device answers per tick, so 20 devices finish in about a second; the timer keeps
        ' ticking on an empty queue until EndPolling.
        _timer = New Threading.Timer(AddressOf AnswerNext, Nothing, 50, 50)
    End Sub

    Public Sub EndPolling()
        Dim timer As Threading.Timer = _timer
        _timer = Nothing
        If timer IsNot Nothing Then timer.Dispose()
        SyncLock _devices
            _devices.Clear()
        End SyncLock
    End Sub

    Private Sub AnswerNext(ByVal state As Object)
        Dim deviceId As String
        SyncLock _devices
            If _devices.Count = 0 OrElse String.IsNullOrEmpty(_valid) Then Return
            deviceId = _devices.Dequeue()
        End SyncLock
        Dim keys As String = _valid
        If (ReceiveMode And RIDevices.ReceiverModes.AllowMultiResponse) <> 0 Then
            ' One to all of the keys, in keypad order; a key repeats only where duplicates are allowed.
            Dim picked As New List(Of Char)
            ' The loop runs 1 to keys.Length times, since Next's upper bound is exclusive. With
            ' keys "ABCD" and picks C, A, C, the answer is "AC" without duplicates and "ACC" with
            ' them, after sorting into key order.
            For i As Integer = 1 To _random.Next(1, keys.Length + 1)
                Dim key As Char = keys(_random.Next(keys.Length))
                If AllowDuplicates OrElse Not picked.Contains(key) Then picked.Add(key)
            Next
            RaiseEvent MultiDigitResponse(SOURCE, deviceId, New String(picked.OrderBy(Function(c) keys.IndexOf(c)).ToArray()))
        ElseIf (ReceiveMode And RIDevices.ReceiverModes.AllowEssay) <> 0 Then
            Dim text As String = ""
            ' Next(1, 5) gives one to four random keys.
            For i As Integer = 1 To _random.Next(1, 5)
                text &= keys(_random.Next(keys.Length))
            Next
            RaiseEvent Response(SOURCE, deviceId, text)
        Else
            RaiseEvent Response(SOURCE, deviceId, keys(_random.Next(keys.Length)))
        End If
    End Sub
End Class
