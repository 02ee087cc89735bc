' Holds per-device login details (user id, names, test index, participant and version) and a
' registry of them keyed by device id. Callers create an entry with Add, look it up with Contains
' or GetInfo, and drop it with Remove or Clear. The registry is Shared, so every caller sees the
' same entries.
Imports System.Windows.Forms
Imports Lorvonia.TTSessionLibrary

Public Class TKLoginInfo
    ''' <summary>
    ''' Sorted by device id; SortedList rejects a Nothing key, so each shared method taking an id
    ''' throws ArgumentNullException when given Nothing.
    ''' </summary>
    Private Shared InfoList As New SortedList(Of String, TKLoginInfo)

    Private _DeviceId As String
    Private _UserId As String
    Private _FirstName As String
    Private _LastName As String
    Private _DeviceTestIndex As Integer = 0
    Private _Participant As TTParticipant
    Private _Version As TTVersion


    Public Property DeviceId As String
        Get
            Return _DeviceId
        End Get
        Set(value As String)
            _DeviceId = value
        End Set
    End Property

    Public Property UserId As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property

    Public Property FirstName As String
        Get
            Return _FirstName
        End Get
        Set(value As String)
            _FirstName = value
        End Set
    End Property

    Public Property LastName As String
        Get
            Return _LastName
        End Get
        Set(value As String)
            _LastName = value
        End Set
    End Property

    Public Property DeviceTestIndex As Integer
        Get
            Return _DeviceTestIndex
        End Get
        Set(value As Integer)
            _DeviceTestIndex = value
        End Set
    End Property

    Public Property Participant As TTParticipant
        Get
            Return _Participant
        End Get
        Set(value As TTParticipant)
            _Participant = value
        End Set
    End Property

    Public Property Version As TTVersion
        Get
            Return _Version
        End Get
        Set(value As TTVersion)
            _Version = value
        End Set
    End Property

#Region "TKLoginStep Enum"
    ''' <summary>
    ''' The step values have gaps but rise in order, so steps can be compared numerically.
    ''' </summary>
    Enum TKLoginStep As Integer
        Welcome = 1
        UserIdVerified = 3
        SentQuestionCount = 4
        SentTestDescription = 5
        SendingBlocks = 6
        TestAccepted = 10
        CompletedTest = 100
        SentFinalMessage = 101
    End Enum

#End Region

#Region "Static Methods"
    Public Shared Function Contains(ByVal DeviceId As String) As Boolean
        Return InfoList.ContainsKey(DeviceId)
    End Function

    ''' <summary>
    ''' Returns Nothing instead of throwing when the id is not registered, so callers must check the
    ''' result.
    ''' </summary>
    Public Shared Function GetInfo(ByVal DeviceId As String) As TKLoginInfo
        If InfoList.ContainsKey(DeviceId) Then
            return InfoList.Item(DeviceId)
        Else
            return nothing
        End If
    End Function

    ''' <summary>
    ''' A duplicate id leaves the existing entry untouched and returns Nothing, so a Nothing result
    ''' means the device was already registered.
    ''' </summary>
    Public Shared Function Add(ByVal NewDeviceID As String) As TKLoginInfo
        If InfoList.ContainsKey(NewDeviceID) Then
            return nothing
        Else
            Dim newTKInfo As New TKLoginInfo
            newTKInfo.DeviceId = NewDeviceID
            InfoList.Add(NewDeviceID, newTKInfo)
            return newTKInfo
        End If
    End Function

    ''' <summary>
    ''' An unknown id is ignored.
    ''' </summary>
    Public Shared Sub Remove(ByVal DeviceID As String)
        If InfoList.ContainsKey(DeviceID) Then
            InfoList.Remove(DeviceID)
        End If
    End Sub

    Public Shared Sub Clear()
        InfoList.Clear()
    End Sub
#End Region

End Class
