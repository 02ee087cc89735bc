' A window that runs its own poll through the response source (SetPollingObject) and takes its responses.
Public Interface iTTPollingObject
    Event StartPolling()
    Event EndPolling()
    ReadOnly Property Title() As String
    Property BulletStyle() As Lorvonia.TTSessionLibrary.TTBulletStyle
    ReadOnly Property AnswerCount() As Integer
    ReadOnly Property Answer(ByVal Index As Integer) As String
    Property IsPolling() As Boolean
    Sub Response(ByVal Source As String, ByVal DeviceID As String, ByVal Response As String)
    Sub Feedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String)
    Sub DevicesChanged(ByVal oResponseSource As TTResponseSource)
End Interface
