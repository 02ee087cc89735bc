' Logs feedback that arrived in an unusable form from a device. It keeps the device ID, the raw
' feedback text and the local time at construction.
Imports System.Xml

Namespace TTEvents

    Public Class BadFeedbackEvent
        Inherits TTSessionEvent

        Private _deviceID As String
        Private _feedback As String

        Public Sub New(deviceId As String,
                       feedback As String)

            _deviceID = deviceId
            _feedback = feedback

            EventType = SessionEventType.BAD_FEEDBACK
            TimeStamp = Now

        End Sub

        Public Overrides Function GetDescription() As String

            ' The localized template receives the feedback first and the device ID second, whereas
            ' Save writes the device ID first. The two orders are independent, so changing one
            ' leaves the other as it is.
            Return DisplayString(My.Resources.Localization.BadFeedback, _feedback, _deviceID)

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _deviceID)
            SimpleNode(xWriter, "parameter", _feedback)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
