' Records that a slide show ended, keeping the show's name as given and the local time at
' construction. The name is the only value shown in the description and the only saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class SlideShowEndedEvent
        Inherits TTSessionEvent

        Private _slideShow As String

        Public Sub New(slideShowName As String)

            ' The name is not checked, so Nothing or an empty name is passed to the description
            ' and written as the parameter unchanged.
            _slideShow = slideShowName

            TimeStamp = Now
            EventType = SessionEventType.SLIDESHOW_ENDED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SlideShowEnded, _slideShow)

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
