' Records an attendance period opening. It holds the index it was given and the local time at
' construction.
Imports System.Xml

Namespace TTEvents

    Public Class AttendanceOpenEvent
        Inherits TTSessionEvent

        Private _index As Integer

        Public Sub New(index As Integer)

            _index = index

            TimeStamp = Now
            EventType = SessionEventType.ATTENDANCE_OPEN

        End Sub


        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.AttendanceOpened, _index)

        End Function


        ''' <summary>
        ''' Writes the common event shape: eventtype, then a parameters element with the index as
        ''' its only parameter, then the time. The parameters carry no names, so their order is the
        ''' only thing that tells them apart.
        ''' </summary>
        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _index)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
