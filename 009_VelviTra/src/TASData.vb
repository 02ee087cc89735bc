' Data the account server sends and reads (JSON member names as on the wire).

Public Class EncryptionKeySet
    Public id As Guid
    Public key As Guid
    Public vector As Guid
End Class

Public Class License
    Public product As String
    Public type As String
    Public id As String
    Public seats As Long
    Public expirationDate As Date

    ''' <summary>
    ''' Checked against the local clock on every read, so the same license can turn expired while
    ''' the program runs. An expiration equal to now still counts as not expired.
    ''' </summary>
    Public ReadOnly Property isExpired() As Boolean
        Get
            Return expirationDate < Date.Now
        End Get
    End Property
End Class

Public Class LmsInfo
    Public id As String
    Public integrationVersion As Long
End Class

Public Class ParticipantListInfo
    Public id As String
    Public name As String
    Public customId As String
    Public participantCount As Integer
End Class

''' <summary>
''' Adds the participant entries to the list summary. participantCount is a separate field and is
''' not computed from this list.
''' </summary>
Public Class ParticipantListData
    Inherits ParticipantListInfo
    Public participants As List(Of ParticipantInfo)
End Class

Public Class ParticipantInfo
    Public id As String
    Public firstName As String
    Public lastName As String
    Public email As String
    Public customId As String
    Public lmsId As String
    ''' <summary>
    ''' One participant can hold several response card entries.
    ''' </summary>
    Public responseCards As List(Of String)
    Public responseWareId As String
    Public isLicensed As Boolean
    ''' <summary>
    ''' Nullable, unlike License.expirationDate, so a participant without an expiration date keeps
    ''' Nothing instead of a default date.
    ''' </summary>
    Public expirationDate As Date?
End Class

Public Class GetUserResponse
    Public id As String
    Public email As String
    Public firstName As String
    Public lastName As String
    Public state As String
    Public country As String
    Public marketType As String
    Public role As String
    Public lmses As List(Of LmsInfo)
    Public licenses As List(Of License)
    Public organization As OrganizationInfo

    ''' <summary>
    ''' Nested, so code outside names it GetUserResponse.OrganizationInfo.
    ''' </summary>
    Public Class OrganizationInfo
        Public id As String
        Public name As String
        Public hasSSO As Boolean
    End Class
End Class

Public Class GetLMSesResponse
    Public lmses As List(Of LmsInfo)
End Class

Public Class GetParticipantsListsResponse
    Public participantLists As List(Of ParticipantListInfo)
End Class

Public Class GetLMSParticipantsRequest
    Public url As String
    Public ids As List(Of String)
End Class

Public Class GetLMSParticipantsResponse
    Public participants As List(Of ParticipantInfo)
End Class

Public Class GetListParticipantsRequest
    Public participantListId As String
End Class

Public Class GetListParticipantsResponse
    Public participants As List(Of ParticipantInfo)
End Class
