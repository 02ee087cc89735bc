' Holds a participant event of any type whose details are kept only as a raw parameter list, so it
' can be written back out unchanged. It has no display text.
Imports System.Xml

Namespace TTEvents
Public Class UnknownParticipantEvent
    Inherits TTParticipantEvent

    Private _parameterList As List(Of String)

    Public Sub New(eventType As ParticipantEventType, deviceID As String, parametersList As List(Of String), timeStamp As Date)
        MyBase.New()
        Me.EventType = eventType
        Me.DeviceID = deviceID
        Me._parameterList = parametersList
        ' The caller's timestamp is kept rather than Now, so the event keeps its original time;
        ' the list is stored by reference, so later changes to it show up in Save.
        Me.TimeStamp = timeStamp
    End Sub

    Public Overrides Function GetDescription() As String
        Return Nothing
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        ' A Nothing or empty list writes no parameters element at all; otherwise each entry
        ' becomes one parameter in list order.
        If Me._parameterList IsNot Nothing AndAlso Me._parameterList.Count > 0 Then
            xWriter.WriteStartElement("parameters")
            For Each param In Me._parameterList
                XMLMethods.SimpleNode(xWriter, "parameter", param)
            Next
            xWriter.WriteEndElement()
        End If
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
