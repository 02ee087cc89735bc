' Records that polling was opened again on a slide, using the given index and the local time at
' construction. The description and the saved XML both carry only that index.
Imports System.Xml

Namespace TTEvents

    Public Class SlideRepollingOpenedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' Stored as given. Nothing here confirms an earlier polling round on the same slide.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.SLIDE_REPOLLING_OPENED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SlideRepolled, _index.ToString())

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' The index goes out as text, so New(6) saves a single parameter containing 6.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
