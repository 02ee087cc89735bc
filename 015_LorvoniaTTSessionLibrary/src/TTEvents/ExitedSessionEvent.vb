' Records that a participant left the session, stamped with the construction time, and can turn
' itself into a leave message.
Imports System.Xml

Namespace TTEvents
Public Class ExitedSessionEvent
    Inherits TTParticipantEvent

    Public Sub New(deviceID As String)
        MyBase.New()
        Me.DeviceID = deviceID
        Me.EventType = TTParticipantEvent.ParticipantEventType.EXITED_SESSION
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function CreateEventMessage() As TTMessage
        ' Builds a LEAVE_EVENT message with the localized exited-session text for this device,
        ' leaving the last argument empty.
        Return New TTMessage(TTMessage.MessageType.LEAVE_EVENT, My.Resources.Localization.ExitedSession, Me.DeviceID, "")
    End Function

    Public Overrides Function GetDescription() As String
        ' The display name fills {1} of the leave template.
        Return Common.DisplayString(My.Resources.Localization.ParticipantLeaveSession, Me.GetDisplayName)
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
