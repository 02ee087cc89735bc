' Records that a participant left the app on their device, stamped at construction, and can also
' produce a TTMessage announcing it.
Imports System.Xml

Namespace TTEvents
Public Class ExitedApplicationEvent
    Inherits TTParticipantEvent

    Public Sub New(deviceID)
        Me.DeviceID = deviceID
        Me.EventType = TTParticipantEvent.ParticipantEventType.EXITED_APPLICATION
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function CreateEventMessage() As TTMessage
        ' The message carries the localized left-app text and the device ID, with an empty final
        ' argument.
        Return New TTMessage(TTMessage.MessageType.APPLICATION_EXIT_EVENT, My.Resources.Localization.LeftApp, Me.DeviceID, "")
    End Function

    Public Overrides Function GetDescription() As String
        ' Only {1} is filled, with the participant's display name.
        Return Common.DisplayString(My.Resources.Localization.ParticipantExitedApplication, Me.GetDisplayName)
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
