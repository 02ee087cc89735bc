''' <summary>
''' Holds an id and a message count, with type fixed to the ACK constant at construction.
''' </summary>
Class BundleAckMessage
    Public id As String
    Public type As String
    Public numberOfMessages As Integer

    Public Sub New(ackId As String, count As Integer)
        type = TurningCommEvent.ACK
        id = ackId
        numberOfMessages = count
    End Sub
End Class
