Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports TorleVia.LMS.API
Imports System.Net

Namespace LMS.Services.Accuity

    ''' <summary>
    ''' This class really has two purposes - to pass along the methods of the accuity web service and
    ''' to handle the errors and success messages.
    ''' </summary>
    ''' <remarks></remarks>
    Class AccuityServiceAdapter
        Inherits LMSServiceAdapter

#Region " Accuity Service and Properties "

        Private WithEvents oAccuityService As AcuityService.ClickerService

        Public Sub New()

            oAccuityService = New AcuityService.ClickerService

            URL = ""
            Username = ""
            Password = ""

        End Sub


        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Acuity"
            End Get
        End Property

        Public ReadOnly Property WebService() As AcuityService.ClickerService
            Get
                Return Me.oAccuityService
            End Get
        End Property

        Private _UserID As Long = 0
        Public ReadOnly Property UserID() As Long
            Get
                Return _UserID
            End Get
        End Property
#End Region


        Public Overrides Sub addGrades()

        End Sub

        Public Overrides Sub emailGrades()

        End Sub

        Public Overrides Function SupportsTask(ByVal oTask As LMSTask) As Boolean
            Return (oTask Is LMSTask.ImportTests OrElse oTask Is LMSTask.ExportTests)
        End Function

        Public Overrides Sub StartTask(ByVal oTask As LMSTask)
            ' The InitiateTransaction call in the LMSFrame form shouldn't have changed the web server state.
            ' Now that the user has a TaskType set, hopefully we have all the information required
            ' to start the actual transaction.
            Select Case oTask.TaskType
                Case LMSTask.Type.ImportTests
                    RaiseDisplayStep(LMSStep.Acuity_SelectTest)
                Case LMSTask.Type.ExportTests
                    RaiseDisplayStep(LMSStep.ExportTest)
            End Select
        End Sub

#Region " Event Handlers for Accuity Service "

        Public Overrides Sub authenticate()

            ' Reset this object so we can start from scratch - our validity checks suggest that this is
            ' a prudent thing to try.
            oAccuityService = New AcuityService.ClickerService


            ' Trim last character from URL if it is "/"
            Dim sURL As String = URL
            If sURL.EndsWith("/") Then
                sURL = sURL.Remove(sURL.LastIndexOf("/"))
            End If
            oAccuityService.Url = sURL & "/WebServices/Clicker"
            oAccuityService.CookieContainer = New System.Net.CookieContainer()

            Try
                ' Call the authenticate function. If the user id > 0, we've logged in. Raise the
                ' authenticated event, which the LMSFrame parent listens for.
                _UserID = oAccuityService.authenticate(Username, Password)
                If _UserID < 0 Then
                    ' We didn't log in.
                    _UserID = -1
                    Success = False
                    ErrorMessage = My.Resources.Localization.InvalidLoginInfo
                    RaiseDisplayStep(LMSStep.Authenticate)
                Else
                    RaiseAuthenticated()
                    Success = True
                    ErrorMessage = ""

                    RaiseDisplayStep(LMSStep.SelectLMSTask)
                End If
            Catch ex As WebException

                ' Catch the obvious errors... the app isn't running, the URL is wrong, the machine
                ' is not running,.... etc. 
                _UserID = -1
                Success = False
                Select Case ex.Status
                    Case WebExceptionStatus.NameResolutionFailure
                        ErrorMessage = My.Resources.Localization.InvalidServerAddress
                    Case Else
                        ' General error?
                        ErrorMessage = My.Resources.Localization.UnableToConnect
                End Select
                RaiseDisplayStep(LMSStep.Authenticate)


            Catch ex As Exception

                ' Unlikely given the above catch, but possible.
                _UserID = -1
                Success = False
                ErrorMessage = My.Resources.Localization.UnableToConnect
                RaiseDisplayStep(LMSStep.Authenticate)

            End Try

        End Sub

        Public Overrides Sub getCourses()

        End Sub

        Public Overrides Sub getGradebookDescriptors()

        End Sub

        Public Overrides Sub getInstitutions()

        End Sub

        Public Overrides Sub getParticipantList()

        End Sub

        Public Overrides Sub addResponses()

            Dim oSRVOList As New List(Of AcuityService.studentResponseVO)
            For Each oVersion As TTVersion In _Session.Versions
                For Each oStudent As TTParticipant In oVersion.Participants

                    ' If this participant does not have an ACUITY ID or does not have a userinfo field,
                    ' we're not going to be able to link the two records, so don't include the student.
                    If oStudent.Header("Acuity ID") Is Nothing OrElse oStudent.Header("Acuity ID") = "" Then Continue For
                    If oStudent.Userinfo Is Nothing OrElse oStudent.Userinfo = "" Then Continue For

                    ' If we found a student that does have valid assignment ID then we have something
                    ' to submit.
                    Dim aAnswers(0 To oVersion.QuestionCount - 1) As String
                    Dim oSRVO As New AcuityService.studentResponseVO
                    oSRVO.testId = _Session.QuestionListSource("testid").ToString() & "_TT"
                    oSRVO.queueKey = CLng(oStudent.Header("Acuity ID"))
                    oSRVO.studentId = oStudent.Userinfo

                    ' 3/7/2014 - I'm skipping free responses because they can come in either in ABCD
                    ' format or the free response text. It would be pretty complicated to figure it
                    ' out the right way (because that would require testing them one at a time) since
                    ' the QuestionResponse.grade method doesn't support text. It also doesn't become
                    ' necessary until they are able to support free response transactions. Right now
                    ' they're not.
                    For i As Integer = 0 To aAnswers.Length - 1
                        Dim oQ As ITTQuestion = oVersion.Questions(i)
                        If oQ.TPQuestionType = TTQuestionType.SingleResponse _
                        Then
                            If oQ.Base.Responses(oStudent.AssignedDeviceID) IsNot Nothing AndAlso oQ.Base.Responses(oStudent.AssignedDeviceID).Response <> "" Then

                                If oQ.TPQuestionType = TTQuestionType.SingleResponse Then
                                    Dim aStudentAnswers As String() = oQ.Base.Responses(oStudent.AssignedDeviceID).Answers(False, False, True, True)
                                    If (aStudentAnswers.Length = 1) Then
                                        aAnswers(i) = aStudentAnswers(0)
                                    Else
                                        aAnswers(i) = "-"
                                    End If
                                Else
                                    aAnswers(i) = oQ.Base.Responses(oStudent.AssignedDeviceID).Response
                                End If
                            Else
                                aAnswers(i) = "-"
                            End If
                        Else
                            aAnswers(i) = "-"
                        End If

                    Next
                    oSRVO.answers = aAnswers

                    oSRVOList.Add(oSRVO)
                Next
            Next

            If oSRVOList.Count > 0 Then
                Dim aSRVOs(0 To oSRVOList.Count - 1) As AcuityService.studentResponseVO
                For i As Integer = 0 To oSRVOList.Count - 1
                    aSRVOs(i) = oSRVOList(i)
                Next

                Try
                    oAccuityService.submitStudentResponses(Now, True, aSRVOs)
                    Success = True
                    ErrorMessage = My.Resources.Localization.AcuitySessionSubmittedMsg
                    RaiseDisplayStep(LMSStep.TestExported)
                Catch ex As Exception
                    ErrorMessage = My.Resources.Localization.SessionTransmissionError
                    Success = False
                End Try

            Else
                ' NO SUBMITTED RESPONSES
                ErrorMessage = ControlModule.DisplayString(My.Resources.Localization.SessionExportFail_NoParticipants, "Acuity")
                Success = False
            End If

        End Sub

        Public Overrides Sub StartTestImport()
            RaiseDisplayStep(LMSStep.Acuity_SelectTest)
        End Sub

        Public Overrides Function StepBack() As Boolean
            Select Case CurrentStep

                Case LMSStep.SelectLMSTask
                    RaiseDisplayStep(LMSStep.SelectLMS)
                Case LMSStep.ExportTest
                    RaiseDisplayStep(LMSStep.SelectLMSTask)
                Case LMSStep.Acuity_SelectTest
                    RaiseDisplayStep(LMSStep.SelectLMSTask)

                Case Else
                    ' Can't back up from anything else!
                    Return False
            End Select
            Return True
        End Function

        Public Overrides Sub updateGrades()

        End Sub

        Public Overrides Function IsValidSession(ByVal oSession As TTSessionLibrary.TTSession) As Boolean
            If oSession Is Nothing Then Return False

            ' Is this even accuity? the LMSName session variable and name should match.
            If (oSession.QuestionListSource("lmsname") = Name = True) Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

    End Class

End Namespace
