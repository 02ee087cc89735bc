' Records that polling closed on a question, identified by the index passed in and stamped with
' the local time at construction. The same index feeds both the localized description and the
' single saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class QuestionPollingClosedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' The index is stored without a range check, so zero or negative values pass straight
            ' through to the description and the saved XML.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.QUESTION_POLLING_CLOSED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.QuestionPollingClosed, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' The index is converted with ToString before writing, so New(4) produces a parameter
            ' element containing 4.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
