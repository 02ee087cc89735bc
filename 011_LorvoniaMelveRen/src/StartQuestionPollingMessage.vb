' Posts a question for presentation polling to /sessionApi/presentationPolling with type
' PRESENTATION_POLLING. That is the same type as ShowSlideMessage, but on the legacy POST path. It
' overrides the multipart settings so that no file data is attached, and it sets
' DisconnectOnFailure.
Imports System.Collections.Generic
Imports Newtonsoft.Json

Public Class StartQuestionPollingMessage
    Inherits TurningCommMessage
    Public question As RWBaseQuestion

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.PRESENTATION_POLLING
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/presentationPolling"
        End Get
    End Property

    Public Overrides ReadOnly Property IsMultiPartFileRequest As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Each read returns a new empty dictionary rather than the base Nothing. JsonIgnore keeps it
    ''' out of the body.
    ''' </summary>
    <JsonIgnore()>
    Public Overrides ReadOnly Property GetMultiPartFileData As Dictionary(Of String, Byte())
        Get
            Return New Dictionary(Of String, Byte())
        End Get
    End Property

    Public Overrides ReadOnly Property DisconnectOnFailure As Boolean
        Get
            Return True
        End Get
    End Property


    Public Sub New(sessionId As String, question As RWBaseQuestion)
        MyBase.New(sessionId)
        ' A Nothing question leaves the field at Nothing.
        If question IsNot Nothing Then
            Me.question = question
        End If
    End Sub
End Class
