' Records that a slide show started, keeping the show's name and the local time at construction.
' The same name feeds the localized description and the single saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class SlideShowStartedEvent
        Inherits TTSessionEvent

        Private _slideShow As String

        Public Sub New(slideShowName As String)

            ' Kept exactly as received, with no check for Nothing or empty text, so an unnamed
            ' show is recorded as such.
            _slideShow = slideShowName

            TimeStamp = Now
            EventType = SessionEventType.SLIDESHOW_STARTED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SlideShowStarted, _slideShow)

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _slideShow)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
