Imports System.Xml

Namespace TTEvents
''' <summary>
''' Records a participant's test being recovered. The time stamp is taken at construction.
''' </summary>
Public Class RecoveredTestEvent
    Inherits TTParticipantEvent

    Public Sub New(deviceID As String)
        Me.DeviceID = deviceID
        Me.EventType = TTParticipantEvent.ParticipantEventType.RECOVERED_TEST
        Me.TimeStamp = Now
    End Sub

    ''' <summary>
    ''' Fills the localized recovered-test text with the participant's display name.
    ''' </summary>
    Public Overrides Function GetDescription() As String
        Return Common.DisplayString(My.Resources.Localization.ParticipantRecoveredTest, Me.GetDisplayName)
    End Function

    ''' <summary>
    ''' Writes the joined event's layout without a parameters element: eventtype, deviceid, then
    ''' time, inside one event element.
    ''' </summary>
    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        ' The time stamp was set at construction, so this is the recovery time rather than the
        ' save time.
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
