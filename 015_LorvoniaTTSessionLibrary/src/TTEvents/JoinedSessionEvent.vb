' Records a participant joining the session along with the device type, app version and OS version
' they reported. The device type picks a localized label for the description, and all three values
' are saved as parameters in a fixed order. The timestamp is taken when the object is built.
Imports System.Xml

Namespace TTEvents
Public Class JoinedSessionEvent
    Inherits TTParticipantEvent

    Private _deviceType As String, _appVersion As String, _osVersion As String

    Public Sub New(deviceID As String, deviceType As String, appVersion As String, osVersion As String)
        MyBase.New()
        Me.DeviceID = deviceID
        Me._deviceType = deviceType
        Me._appVersion = appVersion
        Me._osVersion = osVersion
        Me.EventType = TTParticipantEvent.ParticipantEventType.JOINED_SESSION
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function GetDescription() As String
        ' The match is exact and case-sensitive, so "android" or any unlisted value gets the
        ' unknown-device label; e.g. "IOS" puts the iOS label into {2}.
        Select Case Me._deviceType
            Case "ANDROID"
                Return Common.DisplayString(My.Resources.Localization.ParticipantJoinedSession, Me.GetDisplayName, My.Resources.Localization.DeviceTypeAndroid)
            Case "IOS"
                Return Common.DisplayString(My.Resources.Localization.ParticipantJoinedSession, Me.GetDisplayName, My.Resources.Localization.DeviceTypeiOS)
            Case "WEB"
                Return Common.DisplayString(My.Resources.Localization.ParticipantJoinedSession, Me.GetDisplayName, My.Resources.Localization.DeviceTypeWeb)
            Case Else
                Return Common.DisplayString(My.Resources.Localization.ParticipantJoinedSession, Me.GetDisplayName, My.Resources.Localization.DeviceTypeUnknown)
        End Select
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        ' The parameter elements carry no names, so only their order tells device type, app
        ' version and OS version apart; the raw device type is saved, not its label.
        xWriter.WriteStartElement("parameters")
        XMLMethods.SimpleNode(xWriter, "parameter", Me._deviceType)
        XMLMethods.SimpleNode(xWriter, "parameter", Me._appVersion)
        XMLMethods.ConditionalNode(xWriter, "parameter", Me._osVersion)
        xWriter.WriteEndElement()
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
