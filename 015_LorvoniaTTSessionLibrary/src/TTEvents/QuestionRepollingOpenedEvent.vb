' Records that polling was opened again on a question, using the given index and the local time at
' construction. The same index feeds the description and the lone saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class QuestionRepollingOpenedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' Stored as given. Nothing here confirms the question exists or had been polled
            ' before.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.QUESTION_REPOLLING_OPENED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.QuestionRepolled, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' The index is saved as text, so New(5) writes a parameter containing 5.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
