''' <summary>
''' Holds boolean switches for active-participant updates, HTTP calls and TLS 1.1/1.2.
''' </summary>
Public Interface iELLERENSettings
    Property UpdateActiveParticipantsOnly As Boolean
    Property AllowHTTPCalls As Boolean
    Property LMSServicesUseTLS11 As Boolean
    Property LMSServicesUseTLS12 As Boolean

End Interface
