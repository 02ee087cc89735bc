' Records that a participant submitted a test, optionally with a version code. The code decides
' both the displayed text and whether Save writes a parameters element.
Imports System.Xml

Namespace TTEvents
Public Class SubmittedTestEvent
    Inherits TTParticipantEvent

    Private _versionCode As String

    Public Sub New(deviceID As String, Optional versionCode As String = "")
        MyBase.New()
        Me.DeviceID = deviceID
        Me.EventType = TTParticipantEvent.ParticipantEventType.SUBMITTED_TEST
        ' An empty code leaves the field Nothing, which the later checks treat the same as having
        ' no version.
        If Not String.IsNullOrEmpty(versionCode) Then
            Me._versionCode = versionCode
        End If
        Me.TimeStamp = Now
    End Sub

    Public Overrides Function GetDescription() As String
        If String.IsNullOrEmpty(Me._versionCode) Then
            ' Passing String.Empty for {2} erases that placeholder when no version is known.
            Return Common.DisplayString(My.Resources.Localization.ParticipantSubmittedTest, Me.GetDisplayName, String.Empty)
        Else
            ' The version text is built first, e.g. code "A" fills {1} of the VersionNumber
            ' template, and that result then fills {2}.
            Return Common.DisplayString(My.Resources.Localization.ParticipantSubmittedTest, Me.GetDisplayName, Common.DisplayString(My.Resources.Localization.VersionNumber, Me._versionCode))
        End If
    End Function

    Public Overrides Sub Save(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("event")
        XMLMethods.SimpleNode(xWriter, "eventtype", CInt(Me.EventType))
        XMLMethods.SimpleNode(xWriter, "deviceid", Me.DeviceID)
        If Not String.IsNullOrEmpty(Me._versionCode) Then
            xWriter.WriteStartElement("parameters")
            XMLMethods.SimpleNode(xWriter, "parameter", Me._versionCode)
            xWriter.WriteEndElement()
        End If
        XMLMethods.SimpleNode(xWriter, "time", XMLMethods.WriteXMLDate(Me.TimeStamp))
        xWriter.WriteEndElement()
    End Sub
End Class
End Namespace
