' One attendancerule of an export scheme's attendance column: a status text given when the share of
' the session's attendance polls that the participant attended lies in the rule's percent range.
Imports System.Xml
Imports Lorvonia.TTSessionLibrary

Public Class TTAttendanceRule
    Private m_MinPercent As Double = 0
    Private m_MaxPercent As Double = 100

    Public Property StatusText As String = String.Empty

    ''' <summary>Reads the attributes status, minpercent and maxpercent (defaults 0 and 100).</summary>
    Public Sub Load(node As XmlNode)
        StatusText = If(GetAttrValue(node.Attributes("status")), String.Empty)
        If node.Attributes("minpercent") IsNot Nothing Then m_MinPercent = Val(node.Attributes("minpercent").Value)
        If node.Attributes("maxpercent") IsNot Nothing Then m_MaxPercent = Val(node.Attributes("maxpercent").Value)
    End Sub

    Public Function CheckRule(session As TTSession, participant As TTParticipant) As Boolean
        If session Is Nothing OrElse participant Is Nothing Then Return False
        Dim attended As Integer = 0
        For Each poll As TTAttendance In session.AttendanceList()
            If participant(poll) Then attended += 1
        Next
        Dim percent As Double = 0
        If session.AttendanceCount > 0 Then percent = attended * 100.0 / session.AttendanceCount
        Return percent >= m_MinPercent AndAlso percent <= m_MaxPercent
    End Function
End Class
