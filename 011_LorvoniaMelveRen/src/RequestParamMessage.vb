' Sends parameter prompts to devices through /sessionApi/paramRequest. Callers queue one
' ParamRequest per prompt with AddRequest. When a body comes back, HandleBody builds a map from
' device id to error code out of the reply. It then walks the requests list and removes entries
' from it. ParamRequestResponse and ParamRequestError define the shape of that reply, and its two
' constants are the error codes compared against.
Imports Newtonsoft.Json

Class RequestParamMessage
    Inherits TurningCommMessage
    ''' <summary>
    ''' These are the prompts sent in the body; HandleBody removes entries from this list.
    ''' </summary>
    Public requests As List(Of ParamRequest)
    Public Sub New(sessionId As String)
        MyBase.New(sessionId)
        requests = New List(Of ParamRequest)
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_REQUEST_PARAM
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/paramRequest"
        End Get
    End Property

    Public Sub AddRequest(newRequest As ParamRequest)
        requests.Add(newRequest)
    End Sub

    Public Overrides ReadOnly Property CanHandleBody As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub HandleBody(body As String)
        If (Not String.IsNullOrEmpty(body)) Then
            ' The SortedList maps a device id to the error code the server reported for it.
            Dim errorMap As New SortedList(Of String, String)
            Dim response = DirectCast(JsonConvert.DeserializeObject(body, GetType(ParamRequestResponse)), ParamRequestResponse)
            For Each responseError In response.errors
                ' A device that appears more than once keeps its first error code. The ContainsKey
                ' check also stops Add from throwing on the repeat.
                If Not errorMap.ContainsKey(responseError.deviceId) Then
                    errorMap.Add(responseError.deviceId, responseError.errorCode)
                End If
            Next
            Dim i As Integer = 0
            ' Each pass removes the entry at index i and i is never incremented. Later entries
            ' shift down into index 0 until the list is empty.
            While (i < Me.requests.Count)
                If Not errorMap.ContainsKey(Me.requests(i).deviceId) Then
                    Me.requests.RemoveAt(i)
                Else
                    Dim responseError = errorMap(Me.requests(i).deviceId)
                    Select Case responseError
                        Case ParamRequestResponse.CONVERTER_ERROR, ParamRequestResponse.PARTICIPANT_NOT_IN_SESSION
                            Me.requests.RemoveAt(i)
                        Case Else
                            Me.requests.RemoveAt(i)
                    End Select
                End If
            End While
        End If
    End Sub
End Class

''' <summary>
''' Holds one prompt aimed at deviceId. Its other fields are carried in the body as they are set.
''' </summary>
Class ParamRequest
    Public deviceId As String
    Public fieldId As String
    Public text As String
    Public defaultValue As String
    Public errorText As String
    Public paramRequestType As String
    Public answers As List(Of RWAnswer)
End Class
''' <summary>
''' Gives the shape of the paramRequest reply. Its constants are the errorCode values that
''' HandleBody tests for.
''' </summary>
Public Class ParamRequestResponse
    Public type As String
    Public Const PARTICIPANT_NOT_IN_SESSION As String = "PARTICIPANT_NOT_IN_SESSION"
    Public Const CONVERTER_ERROR As String = "CONVERTER_ERROR"
    Public errors As List(Of ParamRequestError)
End Class
''' <summary>
''' Holds one error per failing device; HandleBody keys its map by deviceId.
''' </summary>
Public Class ParamRequestError
    Public deviceId As String
    Public errorCode As String
End Class
