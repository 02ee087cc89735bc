' Records that a test ended, keeping the test's name and the local time at construction. The name
' is the only value shown in the description and the only saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class TestEndedEvent
        Inherits TTSessionEvent

        Private _testName As String

        Public Sub New(testName As String)

            ' The name is not checked, so Nothing or an empty name is recorded and written out
            ' unchanged.
            _testName = testName

            TimeStamp = Now
            EventType = SessionEventType.TEST_ENDED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SPTestEnded, _testName)

        End Function

        Public Overrides Sub Save(ByRef xWriter As XmlWriter)

            xWriter.WriteStartElement("event")

            SimpleNode(xWriter, "eventtype", EventType)

            xWriter.WriteStartElement("parameters")

            SimpleNode(xWriter, "parameter", _testName)

            xWriter.WriteEndElement()

            SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))

            xWriter.WriteEndElement()

        End Sub

    End Class

End Namespace
