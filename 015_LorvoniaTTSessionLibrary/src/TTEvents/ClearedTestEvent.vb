' Records that a participant's test was cleared, keyed by device ID and stamped with the
' construction time.
Imports System.Xml

Namespace TTEvents
Public Class ClearedTestEvent
    Inherits TTParticipantEvent

    Public Sub New(deviceID As String)
        MyBase.New()
        Me.DeviceID = deviceID
        Me.EventType = TTParticipantEvent.ParticipantEventType.CLEARED_TEST
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function GetDescription() As String
        ' The participant's display name fills the {1} placeholder of the localized template.
        Return Common.DisplayString(My.Resources.Localization.ParticipantTestCleared, Me.GetDisplayName)
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        ' Unlike events with parameters, this record holds only type, device ID and time.
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
