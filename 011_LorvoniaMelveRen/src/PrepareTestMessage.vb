' Sends a PREP_TEST request to /sessionApi/selfPacedPrep with the test name and two display texts.
' Both texts start from the same localized prepare-test string, and each is replaced on its own
' when the caller passes a non-Nothing value. PrepareTestResponse defines a reply shape that holds
' only a uuid.
Imports Newtonsoft.Json

Public Class PrepareTestMessage
    Inherits TurningCommMessage

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SP_PREP_TEST
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/selfPacedPrep"
        End Get
    End Property


    Public Sub New(sessionId As String, testName As String, text As String, waitingMessage As String)
        MyBase.New(sessionId)
        Me.message = My.Resources.Localization.ResponseWare_PrepareTestMessage
        ' The waiting text uses the same localized default as message, so the two differ only when
        ' the caller supplies one of them.
        Me.versionAssignmentMessage = My.Resources.Localization.ResponseWare_PrepareTestMessage
        Me.name = testName
        If (text IsNot Nothing) Then
            Me.message = text
        End If
        ' waitingMessage overrides only versionAssignmentMessage. Passing text alone leaves the
        ' waiting text at the localized default.
        If waitingMessage IsNot Nothing Then
            Me.versionAssignmentMessage = waitingMessage
        End If
    End Sub

    Public message As String
    Public versionAssignmentMessage As String
    Public name As String
End Class


''' <summary>
''' Defines a reply that carries a single uuid string.
''' </summary>
Public Class PrepareTestResponse
    Public Sub New()
    End Sub
    Public uuid As String
End Class
