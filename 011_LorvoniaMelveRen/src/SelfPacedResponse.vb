''' <summary>
''' Pairs an id with its list of response strings; it does not derive from TurningCommEvent.
''' </summary>
Class SelfPacedResponse
    Public id As String
    Public responses As List(Of String)
End Class
