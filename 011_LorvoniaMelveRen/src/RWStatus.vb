''' <summary>
''' Collects connection diagnostics: HTTP call timing with a running average, maximum and
''' eight-bucket histogram; Atmosphere message and bundle counters; pending counts; and a short
''' history of message attempts. RWRequestObject calls SendingMessage to start each record, then
''' AddHTTPResponse with the elapsed time, and Log502 when the server returns a 502. The two Clear
''' methods reset their group of counters independently.
''' </summary>
Public Class RWStatus
    Public MaxResponseTime_HTTP As Double = 0.0#
    Public AvgResponseTime_HTTP As Double = 0.0#
    Public TotalCalls_HTTP As Long = 0
    ''' <summary>
    ''' Eight buckets whose upper bounds double from 100 ms: below 100, 200, 400, 800, 1600, 3200
    ''' and 6400 ms, and the last bucket takes everything beyond.
    ''' </summary>
    Public CallBucket(7) As Long
    Public CountOf502s As Long = 0

    Public AtmosphereMessageCount As Long = 0
    Public AtmosphereBundleCount As Long = 0
    Public AtmosphereBundleResends As Long = 0
    Public AtmosphereBundleFaults As Long = 0
    Public BundleOffsetAverage As Long = 0
    Public BundleOffsetBuckets(7) As Long

    Public CriticalPendingMessages As Integer = 0
    Public NonCriticalPendingMessages As Integer = 0
    Private Const MAX_MESSAGE_QUEUE_SIZE As Integer = 20

    Public TestAssignmentsPending As Integer = 0
    Public AlertsPending As Integer = 0

    Public LatestMessage As MessageStatus


    ''' <summary>
    ''' Only SendingMessage trims this queue to MAX_MESSAGE_QUEUE_SIZE, so Log502 entries can push
    ''' it past the limit until the next send.
    ''' </summary>
    Public MessageQueue As New Queue(Of MessageStatus)

    Public Sub ClearAtmosphere()
        AtmosphereMessageCount = 0L
        AtmosphereBundleCount = 0L
        AtmosphereBundleFaults = 0L
        AtmosphereBundleResends = 0L
        BundleOffsetBuckets(0) = 0L
        BundleOffsetBuckets(1) = 0L
        BundleOffsetBuckets(2) = 0L
        BundleOffsetBuckets(3) = 0L
        BundleOffsetBuckets(4) = 0L
        BundleOffsetBuckets(5) = 0L
        BundleOffsetBuckets(6) = 0L
        BundleOffsetBuckets(7) = 0L
    End Sub

    Public Sub ClearHTTP()
        MaxResponseTime_HTTP = 0
        AvgResponseTime_HTTP = 0
        TotalCalls_HTTP = 0
        CallBucket(0) = 0
        CallBucket(1) = 0
        CallBucket(2) = 0
        CallBucket(3) = 0
        CallBucket(4) = 0
        CallBucket(5) = 0
        CallBucket(6) = 0
        CallBucket(7) = 0
        CountOf502s = 0
    End Sub

    ''' <summary>
    ''' Starts a record with EndTime equal to StartTime, makes it LatestMessage and enqueues it,
    ''' dropping the oldest entries beyond 20. The caller fills in RetryCount, Success and EndTime
    ''' on the returned object.
    ''' </summary>
    Friend Function SendingMessage(Message As String) As MessageStatus
        Dim status As New MessageStatus()
        status.Message = Message
        status.RetryCount = 0
        status.StartTime = Now()
        status.EndTime = status.StartTime
        LatestMessage = status
        MessageQueue.Enqueue(status)
        Do While MessageQueue.Count > MAX_MESSAGE_QUEUE_SIZE
            MessageQueue.Dequeue()
        Loop
        Return status
    End Function

    Friend Sub AddHTTPResponse(time As Double)
        Dim timeFactor As Double
        TotalCalls_HTTP += 1

        ' Incremental mean. For example, with an average of 100 after one call, a 300 ms call
        ' makes TotalCalls 2 and the average 100 + 200/2 = 200.
        AvgResponseTime_HTTP += (time - AvgResponseTime_HTTP) / TotalCalls_HTTP
        If (time > MaxResponseTime_HTTP) Then
            MaxResponseTime_HTTP = time
        End If
        ' time is in milliseconds, so dividing by 100 compares it against the doubling bounds. For
        ' example, 450 ms gives 4.5 and lands in bucket 3.
        timeFactor = time / 100
        If (timeFactor < 1) Then
            CallBucket(0) += 1
        ElseIf (timeFactor < 2) Then
            CallBucket(1) += 1
        ElseIf (timeFactor < 4) Then
            CallBucket(2) += 1
        ElseIf (timeFactor < 8) Then
            CallBucket(3) += 1
        ElseIf (timeFactor < 16) Then
            CallBucket(4) += 1
        ElseIf (timeFactor < 32) Then
            CallBucket(5) += 1
        ElseIf (timeFactor < 64) Then
            CallBucket(6) += 1
        Else
            CallBucket(7) += 1
        End If
    End Sub

    ''' <summary>
    ''' Uses the same doubling 100 ms buckets as AddHTTPResponse but changes no other counter.
    ''' </summary>
    Friend Sub AddBundleResponse(time As Long)
        Dim timeFactor As Double
        timeFactor = time / 100
        If (timeFactor < 1) Then
            BundleOffsetBuckets(0) += 1
        ElseIf (timeFactor < 2) Then
            BundleOffsetBuckets(1) += 1
        ElseIf (timeFactor < 4) Then
            BundleOffsetBuckets(2) += 1
        ElseIf (timeFactor < 8) Then
            BundleOffsetBuckets(3) += 1
        ElseIf (timeFactor < 16) Then
            BundleOffsetBuckets(4) += 1
        ElseIf (timeFactor < 32) Then
            BundleOffsetBuckets(5) += 1
        ElseIf (timeFactor < 64) Then
            BundleOffsetBuckets(6) += 1
        Else
            BundleOffsetBuckets(7) += 1
        End If
    End Sub

    ''' <summary>
    ''' Counts the 502 and enqueues a copy of the attempt's record with Success False, keeping the
    ''' original timing and retry count.
    ''' </summary>
    Friend Sub Log502(Message As MessageStatus)
        Dim errorStatus As MessageStatus
        CountOf502s += 1
        errorStatus = New MessageStatus()
        errorStatus.Message = "502 error on " & Message.Message
        errorStatus.RetryCount = Message.RetryCount
        errorStatus.Success = False
        errorStatus.StartTime = Message.StartTime
        errorStatus.EndTime = Message.EndTime
        MessageQueue.Enqueue(errorStatus)
    End Sub

    Public Class MessageStatus
        Public Message As String
        Public StartTime As DateTime
        Public RetryCount As Integer
        Public EndTime As DateTime
        Public Success As Boolean = False
    End Class
End Class
