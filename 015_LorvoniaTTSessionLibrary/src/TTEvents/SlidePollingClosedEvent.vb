' Records that polling closed on a slide, using the given index and the local time at
' construction. The index is the only data, shared by the description and the saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class SlidePollingClosedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' No range check is made, so 0 or negative indexes are kept and written out unchanged.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.SLIDE_POLLING_CLOSED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SlidePollingClosed, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' Written through ToString, so New(3) produces a single parameter containing 3.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
