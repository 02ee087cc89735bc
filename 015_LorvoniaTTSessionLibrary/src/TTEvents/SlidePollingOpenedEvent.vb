' Records that polling opened on a slide, using the given index and the local time at
' construction. That index is both the value shown in the description and the single saved
' parameter.
Imports System.Xml

Namespace TTEvents

    Public Class SlidePollingOpenedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' Accepted without checking the range, so any integer passes through to the output
            ' unchanged.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.SLIDE_POLLING_OPENED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SlidePollingOpened, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' For example, New(9) writes one parameter element containing 9.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
