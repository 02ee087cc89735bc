Imports System.Net

Public Class LorviLorException
    Inherits Exception
    ''' <summary>
    ''' Maps the status code to a subtype: 400 gives BadRequest, 401 gives AccessDenied, and any
    ''' other code gives the base type. Callers can then catch the specific cases separately.
    ''' </summary>
    Public Shared Function CreateException(ByVal code As HttpStatusCode, ByVal serverUrl As Uri) As LorviLorException
        Select Case code
            Case HttpStatusCode.BadRequest
                Return New BadRequest(code, serverUrl)
            Case HttpStatusCode.Unauthorized
                Return New AccessDenied(code, serverUrl)
            Case Else
                Return New LorviLorException(code, serverUrl)
        End Select
    End Function
    Public StatusCode As HttpStatusCode
    Public Url As Uri
    ''' <summary>
    ''' The Exception message is left at its default, so the useful details are in StatusCode and
    ''' Url.
    ''' </summary>
    Protected Sub New(ByVal code As HttpStatusCode, ByVal serverUrl As Uri)
        StatusCode = code
        Url = serverUrl
    End Sub
    ''' <summary>
    ''' Can be caught apart from the base type and carries the same StatusCode and Url.
    ''' </summary>
    Public Class AccessDenied
        Inherits LorviLorException
        Friend Sub New(ByVal code As HttpStatusCode, ByVal serverUrl As Uri)
            MyBase.New(code, serverUrl)
        End Sub
    End Class
    Public Class BadRequest
        Inherits LorviLorException
        Friend Sub New(ByVal code As HttpStatusCode, ByVal serverUrl As Uri)
            MyBase.New(code, serverUrl)
        End Sub

    End Class
End Class
