' Wraps a participant event whose meaning is held only as free text, shown through the legacy
' display template and saved as a single parameter.
Imports System.Xml

Namespace TTEvents
Public Class LegacyParticipantEvent
    Inherits TTParticipantEvent

    Private _description As String

    Public Sub New(deviceID As String, description As String)
        MyBase.New()
        Me.DeviceID = deviceID
        Me._description = description
        Me.EventType = ParticipantEventType.LEGACY
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function GetDescription() As String
        ' The display name fills {1} and the stored text fills {2} unchanged.
        Return Common.DisplayString(My.Resources.Localization.ParticipantLegacyDisplay, Me.GetDisplayName, Me._description)
    End Function


    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        ' The parameters element is written even when the description is empty or Nothing.
        xWriter.WriteStartElement("parameters")
        XMLMethods.SimpleNode(xWriter, "parameter", Me._description)
        xWriter.WriteEndElement()
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub

End Class
End Namespace
