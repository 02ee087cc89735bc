' Records that a question was removed, identified by the index passed in and stamped with the
' local time at construction. The index appears in both the localized description and the saved
' XML.
Imports System.Xml

Namespace TTEvents

    Public Class QuestionRemovedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' The index is accepted without any range check, so out-of-range values are recorded
            ' exactly as given.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.QUESTION_REMOVED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.QuestionRemoved, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' The single parameter is the index as text. For example, New(2) saves 2.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
