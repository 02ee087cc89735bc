''' <summary>
''' Describes one participant data column: its field name, flags for standard, group and team, and a
''' list of distinct choice strings. The constructor marks the header standard when
''' Common.LookupFieldName for its name converts to a nonzero integer. DisplayName maps known field
''' names to localized resource strings and returns any other name unchanged. The flags are Friend
''' fields, so code in the same assembly can change them while other code reads them through
''' read-only properties.
''' </summary>
Public Class TTParticipantHeader
    Public Name As String
    Friend _group As Boolean = False
    Friend _team As Boolean = False
    Friend _standard As Boolean = False
    Friend _choices As New List(Of String)()

    Property IsReadOnly As Boolean = False
    Property IsHidden As Boolean = False

    Public Sub AddChoice(sText As String)
        ' Duplicates are ignored using the list's default string equality, so "Yes" and "yes" are
        ' both kept.
        If Not _choices.Contains(sText) Then
            _choices.Add(sText)
        End If
    End Sub

    Public ReadOnly Property ChoiceCount() As Integer
        Get
            Return _choices.Count
        End Get
    End Property

    ''' <summary>
    ''' The index must be from 0 to ChoiceCount - 1; any other value makes the list throw.
    ''' </summary>
    Default Public ReadOnly Property Choice(index As Integer) As String
        Get
            Return _choices(index)
        End Get
    End Property

    Public ReadOnly Property Standard() As Boolean
        Get
            Return _standard
        End Get
    End Property
    Public ReadOnly Property Group() As Boolean
        Get
            Return _group
        End Get
    End Property
    Public ReadOnly Property Team() As Boolean
        Get
            Return _team
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String
        Get
            Return LookupDisplayHeader(Name)
        End Get
    End Property

    ''' <summary>
    ''' Names with no case here are returned unchanged, so a custom field "shirtsize" displays as
    ''' "shirtsize".
    ''' </summary>
    Public Shared Function LookupDisplayHeader(ByVal headerName As String) As String
        Select Case headerName
            Case "deviceid"
                headerName = My.Resources.Localization.DeviceIdHeader
            Case "lastname"
                headerName = My.Resources.Localization.LastNameHeader
            Case "firstname"
                headerName = My.Resources.Localization.FirstNameHeader
            Case "userid"
                headerName = My.Resources.Localization.UserIdHeader
            Case "initialpoints"
                headerName = My.Resources.Localization.InitialPointsHeader
            Case "email"
                headerName = My.Resources.Localization.EmailHeader
            Case "votingweight"
                headerName = My.Resources.Localization.VotingWeightHeader
            Case "activelicense"
                headerName = My.Resources.Localization.LicenseStatus
            Case "licenseexpiration"
                headerName = My.Resources.Localization.Expiration
            Case "lmsid"
                headerName = My.Resources.Localization.LMS_ID
            Case "lmsusername"
                headerName = My.Resources.Localization.LMS_Username
        End Select

        Return headerName
    End Function

    Public Sub New(ByVal newName As String, Optional ByVal group As Boolean = False, Optional ByVal checked As Boolean = False)
        If CInt(Common.LookupFieldName(newName)) <> 0 Then
            _standard = True
        End If

        Name = newName
        _group = group
        ' The checked argument is stored as the team flag.
        _team = checked
    End Sub
End Class
