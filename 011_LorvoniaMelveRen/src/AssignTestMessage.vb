' Builds the request that assigns test versions to devices and trims it using the server's reply.
' Callers fill it with AddAssignment, one device and version pair at a time, which groups device
' ids under a TestAssignments entry per version id. The request goes to
' /sessionApi/deviceAssignment. When a body comes back, HandleBody reads the error list. It
' removes from the same assignment list every version the server reports as not found, and every
' device it reports as not in the session, so the list then holds only what the server accepted.
Imports System.Collections.Generic
Imports Newtonsoft.Json
Class AssignTestMessage
    Inherits TurningCommMessage
    ''' <summary>
    ''' Holds one entry per distinct version id, and each entry collects the device ids assigned to
    ''' that version; HandleBody edits this list in place.
    ''' </summary>
    Public assignment As List(Of TestAssignments)


    Public Sub New(sessionId As String)
        MyBase.New(sessionId)
        assignment = New List(Of TestAssignments)

    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_ASSIGN_TEST
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/deviceAssignment"
        End Get
    End Property

    ''' <summary>
    ''' The pair's Key is the device id and its Value is the version id. The search is linear and
    ''' the match is ordinal and case-sensitive. For example, adding (d1,v1), (d2,v1) and then
    ''' (d3,v2) yields two entries: v1 with [d1,d2] and v2 with [d3]. Adding the same pair twice
    ''' lists that device twice under its version.
    ''' </summary>
    Public Sub AddAssignment(item As KeyValuePair(Of String, String))
        For i = 0 To assignment.Count - 1
            If String.Equals(item.Value, assignment(i).versionId) Then
                assignment(i).deviceIds.Add(item.Key)
                Return
            End If
        Next
        assignment.Add(New TestAssignments(item.Value, item.Key))
    End Sub

    Public Overrides ReadOnly Property CanHandleBody As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub HandleBody(body As String)
        If Not String.IsNullOrEmpty(body) Then
            Dim response = DirectCast(JsonConvert.DeserializeObject(body, GetType(AssignTestMessageResponse)), AssignTestMessageResponse)
            ' These SortedLists serve as lookup sets keyed by id. If one error type repeats the
            ' same testVersion or deviceId, Add throws ArgumentException.
            Dim invalidversionids As New SortedList(Of String, String)
            Dim invaliddeviceids As New SortedList(Of String, String)
            For Each anError In response.errors
                ' Error types other than these two are ignored, so they leave the assignments
                ' unchanged.
                Select Case anError.type
                    Case "TEST_VERSION_NOT_FOUND"
                        invalidversionids.Add(anError.testVersion, anError.testVersion)
                    Case "PARTICIPANT_NOT_IN_SESSION"
                        invaliddeviceids.Add(anError.deviceId, anError.deviceId)
                End Select
            Next
            Dim i As Integer
            Dim j As Integer
            i = 0
            j = 0
            ' i advances only when an entry is kept, because RemoveAt shifts the next entry into
            ' index i. With [v1,v2,v3] and v2 invalid, v1 is kept at i=0, v2 is removed at i=1,
            ' and v3 is then checked at i=1.
            While i < assignment.Count
                j = 0

                ' An unknown version drops its whole entry, devices included, so those devices are
                ' not checked.
                If invalidversionids.ContainsKey(assignment(i).versionId) Then
                    assignment.RemoveAt(i)
                Else
                    ' This uses the same remove-or-advance pattern for devices. An entry whose
                    ' devices are all removed stays in the list with an empty deviceIds.
                    While j < assignment(i).deviceIds.Count
                        If invaliddeviceids.ContainsKey(assignment(i).deviceIds(j)) Then
                            assignment(i).deviceIds.RemoveAt(j)
                        Else
                            j = j + 1
                        End If
                    End While
                    i = i + 1
                End If
            End While
        End If
    End Sub

    Private Class AssignTestMessageResponse
        Public type As String
        Public errors As List(Of AssignTestErrors)
    End Class
    Private Class AssignTestErrors
        Public type As String
        Public testVersion As String
        Public deviceId As String
    End Class
End Class
''' <summary>
''' The deviceIds initializer runs before this constructor body, so the list exists when the first
''' device id is added to it.
''' </summary>
Class TestAssignments
    Public Sub New(newVersion As String, newDdeviceId As String)
        versionId = newVersion
        deviceIds.Add(newDdeviceId)
    End Sub
    Public versionId As String
    Public deviceIds As New List(Of String)
End Class
