' Records the session-wide moment when test logins begin to be accepted, stamped with the current
' time at construction. Save writes it as an event element carrying the numeric event type, the
' test name as its only parameter, and the time.
Imports System.Xml

Namespace TTEvents
Public Class AcceptingTestLoginsEvent
    Inherits TTSessionEvent


    Private _testName As String

    Public Sub New(testName As String)
        MyBase.New()
        Me._testName = testName
        Me.TimeStamp = Now
        Me.EventType = SessionEventType.ACCEPTING_TEST_LOGINS
    End Sub

    Public Overrides Function GetDescription() As String
        Return My.Resources.Localization.SPLoginsAccepted
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        xWriter.WriteStartElement("parameters")
        XMLMethods.SimpleNode(xWriter, "parameter", Me._testName)
        xWriter.WriteEndElement()
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()     'End Event Node
    End Sub
End Class
End Namespace
