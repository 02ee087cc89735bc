Imports System.Xml

Imports Lorvonia.TTSessionLibrary


Public Class TTSchemeColumn
#Region " Enumerations "
    ''' <summary>
    ''' Ignored and Join are negative, which keeps them outside the 100-and-up range used by the
    ''' other column types.
    ''' </summary>
    Public Enum eColumnType
        Ignored = -1
        Join = -2
        BuiltInParticipantField = 100
        CustomParticipantField = 101
        ConstantString = 200
        TotalPointsEarned = 300
        Percentage_Correct_Graded = 301
        Percentage_PointsEarned_MaxPoints = 302
        PerformanceScaleValue = 303
        TotalPointsPossible = 400
        SessionName = 500
        QuestionResponses = 600
        TimeStamp = 700
        AttendanceStatus = 800
        LMSsource = 900
    End Enum

    Public Enum eParticipantField
        ''' <summary>
        ''' Numbering starts at 1, so the following members run from 2 to 10 and the default
        ''' value 0 matches no field.
        ''' </summary>
        DeviceId = 1
        PaddedDeviceId
        FirstName
        LastName
        UserId
        VotingWeight
        InitialPoints
        CombinedName
        LMSId
        EMail
    End Enum

    Public Enum eTrimType
        None
        TrimSingleLeading
        TrimSingleTrailing
        TrimSingle
        TrimAllLeading
        TrimAllTrailing
        TrimAll
    End Enum

#End Region

#Region " Members "
    Private m_Type As eColumnType
    Private m_Value As String
    Private m_TrimString As String
    Private m_TrimLocation As eTrimType = eTrimType.None

    ''' <summary>
    ''' Stays Nothing until LoadAttendanceRules runs. Both Nothing and an empty list make
    ''' AttendanceStatus return an empty string.
    ''' </summary>
    Private _attendanceRules As List(Of TTAttendanceRule)
#End Region

#Region " Properties "
    ''' <summary>
    ''' Gets or sets the Column's Type.
    ''' </summary>
    ''' <value><see cref="eColumnType">eColumnType</see></value>
    Public Property Type() As eColumnType
        Get
            Return m_Type
        End Get
        Set(ByVal value As eColumnType)
            m_Type = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Column's value.
    ''' </summary>
    ''' <value>The meaning of the column's value depends on the <seealso cref="Type">Type</seealso></value>
    Public Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            m_Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Column's Trim string.
    ''' </summary>
    ''' <value>String</value>
    Public Property TrimString() As String
        Get
            Return m_TrimString
        End Get
        Set(ByVal value As String)
            m_TrimString = value
        End Set
    End Property

    Public Property TrimLocation() As eTrimType
        Get
            Return m_TrimLocation
        End Get
        Set(value As eTrimType)
            m_TrimLocation = value
        End Set
    End Property

    Public Property Format As String
#End Region

#Region " Read-Only Properties "
    ''' <summary>
    ''' Gets the Column's attendance value.
    ''' </summary>
    ''' <param name="session">TTSession to test attendance against</param>
    ''' <param name="participant">TTParticipant to test session against</param>
    ''' <value>The attendance string value</value>
    ''' <remarks>Returns an empty string if no attendance rules are loaded or none of them applies</remarks>
    Public ReadOnly Property AttendanceStatus(ByVal session As TTSession, ByVal participant As TTParticipant) As String
        Get
            If _attendanceRules Is Nothing Then Return String.Empty

            ' The first rule that matches wins, so the order of rules in the XML sets their
            ' priority.
            For i As Integer = 0 To _attendanceRules.Count - 1
                If _attendanceRules(i).CheckRule(session, participant) Then
                    Return _attendanceRules(i).StatusText
                End If
            Next

            Return String.Empty
        End Get
    End Property

#End Region

    Sub New()
        Format = Nothing
    End Sub

#Region " Methods "
    Public Sub LoadAttendanceRules(parent As XmlNode)
        ' Replaces any rules loaded earlier instead of adding to them.
        _attendanceRules = New List(Of TTAttendanceRule)()

        For Each child As XmlNode In parent.ChildNodes
            ' The name match is case-sensitive, unlike the scheme loaders, which lower-case
            ' names. Other child elements are ignored.
            If child.Name = "attendancerule" Then
                Dim rule As New TTAttendanceRule()
                ' If Load throws, this rule is not added, earlier rules stay in the list, and
                ' the exception reaches the caller.
                rule.Load(child)
                _attendanceRules.Add(rule)
            End If
        Next
    End Sub
#End Region
End Class
