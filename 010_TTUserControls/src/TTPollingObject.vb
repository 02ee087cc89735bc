' Declares the contract for a poll object: it announces its start, passing itself, and its end
' through events, describes its title and indexed answers, and takes responses and feedback tagged
' by source and device.
Option Strict On
Option Explicit On
Option Compare Binary

Imports Lorvonia.TTSessionLibrary

Public Interface TTPollingObject
    Event EndPolling()
    Event StartPolling(ByVal oPollingObject As TTPollingObject)
    Property IsPolling As Boolean
    Property BulletStyle As TTBulletStyle
    ReadOnly Property OverrideHTML As String
    ReadOnly Property Title As String
    ReadOnly Property Answer(ByVal Index As Integer) As String
    ReadOnly Property AnswerCount As Int32
    Sub Response(ByVal Source As String, ByVal DeviceID As String, ByVal Response As String)
    Sub Feedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String)
    Sub OnEndPolling()
End Interface
