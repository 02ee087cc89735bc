''' <summary>
''' Requests the self-paced test question ids for a session. Its path comes from
''' MethodUris.GetSelfPacedQuestionIds, not from a literal.
''' </summary>
Public Class GetSelfPacedQuestionIds
    Inherits TurningCommMessage

    Public Sub New(sessionId As String)
        MyBase.New(sessionId)

    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_GET_TEST_QUESTIONS
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return MethodUris.GetSelfPacedQuestionIds
        End Get
    End Property
End Class
