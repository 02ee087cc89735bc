' Records that polling opened on a question, identified by the index passed in and stamped with
' the local time at construction. The index drives both the description text and the one saved
' parameter.
Imports System.Xml

Namespace TTEvents

    Public Class QuestionPollingOpenedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' No range check is made here. Whatever integer arrives, including 0, is shown and
            ' saved unchanged.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.QUESTION_POLLING_OPENED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.QuestionPollingOpened, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' Written as text, so New(7) yields a single parameter containing 7.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
