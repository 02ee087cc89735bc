' Hands out one shared manager that maps an LMS display name to a newly created service adapter.
' Callers obtain the manager through Instance, then pass a name such as the Language module's
' BBNAME or D2LNAME to GetLMSAdapter.
Imports ELLEREN.LMSServiceAdapter

Public Class LMSMangerClass

    'Define an instance of singleton
    Private Shared _instance As LMSMangerClass

    'Define a protected constructor
    Protected Sub New()
    End Sub

    'Get Shared instance of singleton
    Public Shared Function Instance() As LMSMangerClass
        'Begin a new instance if none exists
        If _instance Is Nothing Then
            ' Created on the first call only; every later call returns this same object.
            _instance = New LMSMangerClass
        End If
        Return _instance
    End Function


    ''' <summary>
    ''' Gets the LMS adapter.
    ''' </summary>
    ''' <param name="LMSNAME">The LMSNAME.</param>
    ''' <returns>The LmsService </returns>
    Public Function GetLMSAdapter(ByVal LMSNAME As String) As ILMSServiceAdapter
        Dim LMSServiceAdapter As ILMSServiceAdapter = Nothing
        ' Upper-casing makes the match case-insensitive. For example, D2LNAME "Brightspace"
        ' becomes "BRIGHTSPACE" and gets the D2L adapter, and both spellings of Performance
        ' Matters reach the same adapter.
        Select Case UCase(LMSNAME)
            Case "BLACKBOARD"
                LMSServiceAdapter = New LMS.Services.Blackboard.BlackboardServiceAdapter
            Case "MOODLE"
                LMSServiceAdapter = New LMS.Services.Moodle.MoodleServiceAdapter
            Case "BRIGHTSPACE"
                LMSServiceAdapter = New LMS.Services.D2L.D2LServiceAdapter
            Case "SAKAI"
                LMSServiceAdapter = New LMS.Services.Sakai.SakaiServiceAdapter
            Case "PERFORMANCE MATTERS"
                LMSServiceAdapter = New LMS.Services.PerformanceMatters.PerformanceMattersServiceAdapter
            Case "ANGEL"
                LMSServiceAdapter = New LMS.Services.Angel.AngelServiceAdapter
            Case "CANVAS"
                LMSServiceAdapter = New LMS.Services.Canvas.CanvasServiceAdapter
            Case "PERFORMANCEMATTERS"
                LMSServiceAdapter = New LMS.Services.PerformanceMatters.PerformanceMattersServiceAdapter
            Case "BLACKBOARD SSO"
                LMSServiceAdapter = New LMS.Services.Blackboard.BlackboardSSOServiceAdapter
            Case "MOODLE SSO"
                LMSServiceAdapter = New LMS.Services.Moodle.MoodleSSOServiceAdapter
            Case "SAKAI SSO"
                LMSServiceAdapter = New LMS.Services.Sakai.SakaiSSOServiceAdapter
        End Select

        ' A new adapter is built on each call. Unlisted names, such as the TURNING constant,
        ' return Nothing, so callers must check the result.
        Return LMSServiceAdapter

    End Function

End Class
