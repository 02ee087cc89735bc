' Keeps a session event whose type has no dedicated class. It carries the raw parameters and the
' original timestamp so the event can be written back out with its content intact.
Imports System.Xml

Namespace TTEvents

    Public Class UnknownSessionEvent
        Inherits TTSessionEvent

        Private _parameterList As List(Of String)

        Public Sub New(eventType As SessionEventType,
                       parametersList As List(Of String),
                       timeStamp As Date)

            Me.EventType = eventType
            ' The caller's list is held by reference rather than copied, so later changes to that
            ' list show up when Save runs.
            Me._parameterList = parametersList
            ' Unlike the other session events, the timestamp comes from the caller rather than
            ' Now, which keeps the originally recorded time.
            Me.TimeStamp = timeStamp

        End Sub


        Public Overrides Function GetDescription() As String

            ' There is no template for an unrecognized type, so callers receive Nothing here and
            ' must handle it.
            Return Nothing

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            ' When the list is Nothing or empty, the parameters element is left out entirely. The
            ' fixed event classes, by contrast, always write one.
            If _parameterList IsNot Nothing AndAlso _parameterList.Count > 0 Then

                xWriter.WriteStartElement("parameters")

                For Each param As String In _parameterList

                    SimpleNode(xWriter, "parameter", param)

                Next

                xWriter.WriteEndElement()

            End If

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
