''' <summary>Keeps the replies to the requests one end of the pipe sent, matched by message ID.</summary>
Friend Class PipeReplies
    ' The server numbers its requests from &H40000000 up and the client from 1, so neither takes
    ' the other's request for a reply.
    Private ReadOnly _base As Integer
    Private _last As Integer
    Private ReadOnly _pending As New HashSet(Of Integer)
    Private ReadOnly _results As New Dictionary(Of Integer, TTMessage)

    Friend Sub New(ByVal iBase As Integer)
        _base = iBase
    End Sub

    Friend Function NewID() As Integer
        SyncLock _pending
            _last += 1
            _pending.Add(_base + _last)
            Return _base + _last
        End SyncLock
    End Function

    ''' <summary>True when the message answers one of this end's IDs. The first answer is kept;
    ''' a later one, or one after the wait gave up, is dropped.</summary>
    Friend Function Accept(ByVal oMsg As TTMessage) As Boolean
        If oMsg.ID = 0 OrElse (oMsg.ID And &H40000000) <> _base Then Return False
        SyncLock _pending
            If _pending.Remove(oMsg.ID) Then _results(oMsg.ID) = oMsg
            Monitor.PulseAll(_pending)
        End SyncLock
        Return True
    End Function

    Friend Function Has(ByVal iID As Integer) As Boolean
        SyncLock _pending
            Return _results.ContainsKey(iID)
        End SyncLock
    End Function

    Friend Function Take(ByVal iID As Integer) As TTMessage
        SyncLock _pending
            Dim oMsg As TTMessage = Nothing
            If _results.TryGetValue(iID, oMsg) Then _results.Remove(iID)
            Return oMsg
        End SyncLock
    End Function

    ''' <summary>The reply, or Nothing when none came within the time.</summary>
    Friend Function Wait(ByVal iID As Integer, ByVal iTimeout As Integer) As TTMessage
        Dim oClock As Stopwatch = Stopwatch.StartNew()
        SyncLock _pending
            While Not _results.ContainsKey(iID) AndAlso oClock.ElapsedMilliseconds < iTimeout
                Monitor.Wait(_pending, CInt(Math.Max(1, iTimeout - oClock.ElapsedMilliseconds)))
            End While
            _pending.Remove(iID)
            Return Take(iID)
        End SyncLock
    End Function
End Class
