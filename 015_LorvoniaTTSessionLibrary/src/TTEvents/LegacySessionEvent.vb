' Wraps a session description that arrives as finished text. It is shown and saved verbatim rather
' than built from a localized template.
Imports System.Xml

Namespace TTEvents

    Public Class LegacySessionEvent
        Inherits TTSessionEvent

        ''' <summary>
        ''' The String.Empty default is always overwritten by the constructor argument, so passing
        ''' Nothing leaves Nothing here.
        ''' </summary>
        Private _description As String = String.Empty

        Public Sub New(description As String)

            _description = description
            TimeStamp = Now
            EventType = SessionEventType.LEGACY

        End Sub

        Public Overrides Function GetDescription() As String

            Return _description

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' Because Save calls GetDescription, the stored text itself becomes the single
            ' parameter.
            SimpleNode(xWriter, "parameter", GetDescription())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()
        End Sub

    End Class

End Namespace
