' The SSO members of D2LServiceAdapter: Brightspace signs in by password or through the SDK's browser login, never by an SSO token page.
Imports ELLEREN.LMSServiceAdapter

Namespace LMS.Services.D2L
Partial Public Class D2LServiceAdapter

    Public ReadOnly Property SSOLoginPage As String Implements ILMSServiceAdapter.SSOLoginPage
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SSOAuthenticatedPage As String Implements ILMSServiceAdapter.SSOAuthenticatedPage
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function SetUserToken(token As String) As Boolean Implements ILMSServiceAdapter.SetUserToken
        Throw New NotImplementedException()
    End Function

End Class
End Namespace
