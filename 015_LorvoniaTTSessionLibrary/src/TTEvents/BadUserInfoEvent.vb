' Logs user information that arrived in an unusable form from a device. It keeps the device ID,
' the raw information text and the local time at construction.
Imports System.Xml

Namespace TTEvents

    Public Class BadUserInfoEvent
        Inherits TTSessionEvent

        Private _deviceID As String
        Private _userInformation As String

        Public Sub New(deviceID As String,
                       userInfo As String)

            _deviceID = deviceID
            _userInformation = userInfo

            EventType = SessionEventType.BAD_USER_INFO
            TimeStamp = Now

        End Sub

        Public Overrides Function GetDescription() As String

            ' The description passes the information text before the device ID. Save reverses
            ' that, writing the device ID first and the text second, and the two orders are
            ' independent.
            Return DisplayString(My.Resources.Localization.BadUserInformation, _userInformation, _deviceID)

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _deviceID)
            SimpleNode(xWriter, "parameter", _userInformation)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
