' Records an attendance period closing or being canceled as a session event, stamped with the
' local time at construction. GetDescription and Save both branch on whether a name was given, so
' the displayed wording and the number of saved parameters stay in step.
Imports System.Xml

Namespace TTEvents

    Public Class AttendanceCloseEvent
        Inherits TTSessionEvent

        Private _index As Integer
        Private _attendanceName As String


        Public Sub New(index As Integer,
                       Optional name As String = Nothing)

            _index = index
            ' Nothing here marks a canceled attendance. An empty string still counts as a name and
            ' takes the closed branch.
            _attendanceName = name

            TimeStamp = Now
            EventType = SessionEventType.ATTENDANCE_CLOSED

        End Sub


        Public Overrides Function GetDescription() As String

            If _attendanceName Is Nothing Then

                Return DisplayString(My.Resources.Localization.AttendanceCanceled, _index)

            End If

            Return DisplayString(My.Resources.Localization.AttendanceClosed, _index, _attendanceName)

        End Function


        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _index)

            ' Without a name only the index is written. For example, New(3) saves just 3, while
            ' New(3, "X") saves 3 and then X.
            If _attendanceName IsNot Nothing Then

                SimpleNode(xWriter, "parameter", _attendanceName)

            End If

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
