' Logs a response that arrived in an unusable form from a device. It keeps the device ID, the raw
' response text and the local time at construction.
Imports System.Xml

Namespace TTEvents

    Public Class BadResponseEvent
        Inherits TTSessionEvent

        Private _deviceID As String
        Private _response As String

        Public Sub New(deviceID As String,
                       response As String)

            _deviceID = deviceID
            _response = response

            EventType = SessionEventType.BAD_RESPONSE
            TimeStamp = Now

        End Sub

        Public Overrides Function GetDescription() As String

            ' The template receives the response before the device ID, but Save stores the device
            ' ID first. Each order must be kept separately.
            Return DisplayString(My.Resources.Localization.BadResponse, _response, _deviceID)

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _deviceID)
            SimpleNode(xWriter, "parameter", _response)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
