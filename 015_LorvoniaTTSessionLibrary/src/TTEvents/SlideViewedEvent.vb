' Records that a slide was viewed, identified by the index passed in and stamped with the local
' time at construction. The index is both the value shown in the description and the one saved
' parameter.
Imports System.Xml

Namespace TTEvents

    Public Class SlideViewedEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(oneBasedIndex As Integer)

            ' No range check is made. Each construction records one view, so viewing the same
            ' slide twice produces two separate events.
            _index = oneBasedIndex

            TimeStamp = Now
            EventType = SessionEventType.SLIDE_VIEWED

        End Sub


        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SlideXViewed, _index.ToString())

        End Function


        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            ' The index is saved as text, so New(12) writes a parameter containing 12.
            SimpleNode(xWriter, "parameter", _index.ToString())

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
