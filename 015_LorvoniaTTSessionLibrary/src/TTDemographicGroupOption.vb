''' <summary>
''' Holds one named group of participants and a selection flag, optionally tied to the demographic
''' that built it; TTDemographic.RefreshData creates one per group, passing its own name list entry,
''' participant list and itself.
''' </summary>
Public Class TTDemographicGroupOption

#Region "Constructor"
    Public Sub New(name As String, participants As List(Of TTParticipant), Optional demographic As TTDemographic = Nothing)
        _name = name
        ' The list reference is stored, not copied, so it is the same list the demographic holds
        ' and changes show in both.
        _participants = participants
        _demographic = demographic
    End Sub
#End Region

#Region "Properties"
    Private _name As String
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' With a demographic, the group name is combined with the demographic's Name through a
    ''' localized format; otherwise the bare name is returned.
    ''' </summary>
    Public ReadOnly Property DisplayName
        Get
            If Not IsNothing(_demographic) Then
                Return DisplayString(My.Resources.Localization.DemographicGroupSpecifier, _name, _demographic.Name)
            Else
                Return _name
            End If
        End Get
    End Property

    Private _participants As List(Of TTParticipant)
    Public Property Participants As List(Of TTParticipant)
        Get
            Return _participants
        End Get
        Set(value As List(Of TTParticipant))
            _participants = value
        End Set
    End Property

    Private _demographic As TTDemographic
    Public ReadOnly Property Demographic As TTDemographic
        Get
            Return _demographic
        End Get
    End Property

    Private _isSelected As Boolean = False
    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            _isSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the bare Name, not DisplayName.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

#End Region

End Class
