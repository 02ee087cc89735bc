' Records that a test started, keeping the test's name and the local time at construction. The
' same name feeds the localized description and the single saved parameter.
Imports System.Xml

Namespace TTEvents

    Public Class TestStartedEvent
        Inherits TTSessionEvent

        Private _testName As String

        Public Sub New(testName As String)

            ' Kept as received, with no check for Nothing or empty text. Two starts of the same
            ' test yield two separate events.
            _testName = testName

            TimeStamp = Now
            EventType = SessionEventType.TEST_STARTED

        End Sub

        Public Overrides Function GetDescription() As String

            Return DisplayString(My.Resources.Localization.SPTestStarted, _testName)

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
