Imports System.Xml

Namespace TTEvents
''' <summary>
''' Records a participant joining a test as one event element, optionally carrying a version code.
''' </summary>
Public Class JoinedTestEvent
    Inherits TTParticipantEvent

    ''' <summary>
    ''' The version code is only saved. The description does not show it.
    ''' </summary>
    Private _versionCode As String

    ''' <summary>
    ''' An omitted or empty versionCode leaves _versionCode unset, which is what makes Save skip the
    ''' parameters element.
    ''' </summary>
    Public Sub New(deviceID As String, Optional versionCode As String = "")
        MyBase.New()
        Me.DeviceID = deviceID
        Me.EventType = TTParticipantEvent.ParticipantEventType.JOINED_TEST
        If Not String.IsNullOrEmpty(versionCode) Then
            Me._versionCode = versionCode
        End If
        ' The time stamp is fixed here with local Now, so a later Save writes the joining time,
        ' not the save time.
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function GetDescription() As String
        Return Common.DisplayString(My.Resources.Localization.ParticipantLoginToTest, Me.GetDisplayName)
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        ' The event type is stored as its integer value, so renumbering the enum changes how saved
        ' events read.
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        ' The parameters element is written only when a version code was given.
        If Not String.IsNullOrEmpty(Me._versionCode) Then
            xWriter.WriteStartElement("parameters")
            XMLMethods.SimpleNode(xWriter, "parameter", Me._versionCode)
            xWriter.WriteEndElement()
        End If
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
