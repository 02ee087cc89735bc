' Logs a device ID that was flagged as bad. It keeps the raw ID text and the local time at
' construction.
Imports System.Xml

Namespace TTEvents

    Public Class BadDeviceIdEvent
        Inherits TTSessionEvent

        Private _deviceID As String

        Public Sub New(deviceID As String)

            ' The ID is kept exactly as received, including Nothing or empty text. No validation
            ' happens here, and the same value is both shown and saved.
            _deviceID = deviceID

            EventType = SessionEventType.BAD_DEVICEID
            TimeStamp = Now

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.BadDeviceId, _deviceID)

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _deviceID)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
