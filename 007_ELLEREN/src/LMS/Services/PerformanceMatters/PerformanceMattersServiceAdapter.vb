' Connects the program to a Performance Matters web service through the LMS adapter interface. It
' logs in with the descriptor's credentials, lists buildings as institutions and a teacher's
' classes as courses, imports a class roster as a participant list, and posts session results
' back. Every remote call goes through one of three service proxies, each created on first use,
' whose URL is rebuilt from the shared host field on every call. Every reply is a StructMap whose
' "pmdoc" entry carries an XML document, and the code reads that document with XPath. login must
' run first, because it stores the session token and user id that every later call sends, and
' getInstitutions must run before GetCourse, which searches the institutions it cached.
Namespace LMS.Services.PerformanceMatters
    Public Class PerformanceMattersServiceAdapter
        Implements LMSServiceAdapter.ILMSServiceAdapter

        Private help As Helper.LMSHelper = New Helper.LMSHelper()
        ''' <summary>
        ''' Base URL shared by the three proxy getters. The public calls copy it from the descriptor
        ''' before they reach a proxy, and login then replaces it with the serviceURL the server
        ''' returns.
        ''' </summary>
        Private host As String = ""
        ''' <summary>
        ''' Each proxy is built on first use and then reused, with only its Url updated on later
        ''' calls.
        ''' </summary>
        Private pmLoginService As loginService
        Private pmCourseService As courseService
        Private pmGradeService As gradeService

        ''' <summary>
        ''' Filled by login and sent with every later request; these stay Nothing until a login has
        ''' parsed a reply.
        ''' </summary>
        Private m_SessionToken As String
        Private m_UserId As String
        Private m_DistrictId As String
        ''' <summary>
        ''' Rebuilt on every getInstitutions call; GetCourse searches it by name.
        ''' </summary>
        Private m_Institutions As List(Of LMS.API.ILMSInstitution)
        Private m_CourseId As String = Nothing
        Private m_SessionName As String = Nothing
        ''' <summary>
        ''' Filled by GetTests with test names as keys and test ids as values.
        ''' </summary>
        Private m_TestIds As SortedList(Of String, String) = Nothing
        Private Const PMNAME As String = "Performance Matters"

        Public ReadOnly Property SessionToken As String
            Get
                Return m_SessionToken
            End Get
        End Property

        Public ReadOnly Property UserId As String
            Get
                Return m_UserId
            End Get
        End Property

        Public ReadOnly Property DistrictId As String
            Get
                Return m_DistrictId
            End Get
        End Property

        Public Property CourseId As String
            Get
                Return m_CourseId
            End Get
            Set(ByVal value As String)
                m_CourseId = value
            End Set
        End Property

        Public Property SessionName As String
            Get
                Return m_SessionName
            End Get
            Set(ByVal value As String)
                m_SessionName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns False, which matches the SSO members below that throw NotImplementedException.
        ''' </summary>
        Public ReadOnly Property UseSSOLogin As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseSSOLogin
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property UseJsonData As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseJsonData
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SSOLoginPage As String Implements LMSServiceAdapter.ILMSServiceAdapter.SSOLoginPage
            Get
                Throw New System.NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property SSOAuthenticatedPage As String Implements LMSServiceAdapter.ILMSServiceAdapter.SSOAuthenticatedPage
            Get
                Throw New System.NotImplementedException()
            End Get
        End Property

        Public Function SetUserToken(token As String) As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.SetUserToken
            Throw New System.NotImplementedException()
        End Function

        Public Sub AddCookie(cookie As System.Net.Cookie) Implements LMSServiceAdapter.ILMSServiceAdapter.AddCookie

        End Sub

        Public ReadOnly Property UseLorviLorRegistration As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.UseLorviLorRegistration
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Returns False when the service sends no reply or validLogin is not "true". Every other
        ''' failure is thrown as an LMSException of type LMSLoginError.
        ''' </summary>
        Public Function login(lmsType As LMSDescriptor.LMSDescriptor) As Boolean Implements LMSServiceAdapter.ILMSServiceAdapter.login

            'get actual Service URLs from LMSDescriptor
            Me.host = lmsType.LMSUrl
            Dim PMUserName = lmsType.UserName
            Dim PMPassword = lmsType.Password

            Dim resultMap As StructMap = Nothing
            Try

                ' The specific message thrown when there is no network lets the catch below choose
                ' the unable-to-connect text instead of the generic login failure.
                If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() Then
                    resultMap = getPMLoginService.GetAuthentication(PMUserName, PMPassword, "Turning", False)

                Else
                    'No network available
                    Throw New System.Exception("Internet not available")
                End If

                ' A missing reply counts as a refused login, so the caller gets False and no
                ' exception.
                If resultMap Is Nothing Then
                    Return False
                End If

                ' If the reply has no pmdoc entry, or any of these nodes is missing,
                ' SelectSingleNode returns Nothing and InnerText throws; the catch reports that as
                ' LOGIN_FAILED.
                Dim xmlDoc As System.Xml.XmlDocument = getPMDoc(resultMap)
                m_SessionToken = xmlDoc.SelectSingleNode("/pmDoc/sessionCode").InnerText
                m_UserId = xmlDoc.SelectSingleNode("/pmDoc/PMUserId").InnerText
                m_DistrictId = xmlDoc.SelectSingleNode("/pmDoc/PMDistrictId").InnerText

                ' The host returned by the service replaces the descriptor URL for later proxy
                ' calls. ExportSessionData does not reset host, so it posts to this address.
                host = xmlDoc.SelectSingleNode("pmDoc/serviceURL").InnerText
                If host IsNot Nothing Then
                    host = host.Trim()
                End If

                ' The comparison is exact and case-sensitive, so "True" fails. The token and ids
                ' above are already stored even when this returns False.
                Dim validLogin As String = xmlDoc.SelectSingleNode("pmDoc/validLogin").InnerText
                If String.IsNullOrEmpty(validLogin) OrElse validLogin <> "true" Then
                    Return False
                End If

            Catch ex As Exception
                ' Maps substrings of the exception message to localized texts, checked in order.
                ' Any message that matches none of them falls back to LOGIN_FAILED, and the
                ' original exception is kept as the inner exception.
                Dim msg As String
                If ex.Message.Contains("Internet not available") Then
                    msg = My.Resources.Localization.LMSServices_UnableConnect
                ElseIf ex.Message.Contains("Invalid URI") Then
                    msg = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("HTTP status 404") Then
                    msg = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("remote name could not be resolved") Then
                    msg = My.Resources.Localization.LOGIN_FAILED
                ElseIf ex.Message.Contains("Property file could not be loaded") Then
                    msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, PMNAME, My.Application.Info.ProductName)
                ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                    msg = My.Resources.Localization.LMSServices_BBLoaderConstraints
                Else
                    msg = My.Resources.Localization.LOGIN_FAILED
                End If
                Throw New LMSException(msg, ex, LMSException.Type.LMSLoginError)

            End Try

            Return True

        End Function

        ''' <summary>
        ''' Starts a fresh list on each call, so a failure part-way leaves the cache empty or
        ''' holding only the buildings read before the error.
        ''' </summary>
        Public Function getInstitutions(lmsType As LMSDescriptor.LMSDescriptor) As List(Of LMS.API.ILMSInstitution) Implements LMSServiceAdapter.ILMSServiceAdapter.getInstitutions

            m_Institutions = New List(Of LMS.API.ILMSInstitution)()
            host = lmsType.LMSUrl

            Try

                Dim buildingMap As StructMap = Nothing
                ' Depends on the session token and user id stored by login.
                buildingMap = getPMCourseService.GetBuildings(m_SessionToken, m_UserId, False)

                Dim buildings As Xml.XmlNodeList = getPMDoc(buildingMap).SelectNodes("/pmDoc/buildings/building")


                Dim id As String
                Dim name As String
                Dim type As String

                Dim institution As LMS.API.LMSInstitution = Nothing

                ' Every building node needs buildingId, buildingName and buildingType children. A
                ' missing child throws and is reported as UnableGetInst.
                For Each building As Xml.XmlNode In buildings
                    id = building.SelectSingleNode("buildingId").InnerText
                    name = building.SelectSingleNode("buildingName").InnerText
                    type = building.SelectSingleNode("buildingType").InnerText
                    institution = New LMS.API.LMSInstitution(id, name)
                    institution.Type = type
                    m_Institutions.Add(institution)
                Next

            Catch web As System.Net.WebException
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, web, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Dim msg As String = My.Resources.Localization.LMSServices_UnableGetInst
                If ex.Message.Contains("Property file could not be loaded") Then
                    msg = Language.DisplayString(My.Resources.Localization.LMSServices_BBPropertiesNotSet, PMNAME, My.Application.Info.ProductName)
                ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                    msg = My.Resources.Localization.LMSServices_BBLoaderConstraints
                End If
                Throw New LMSException(msg, ex, LMSException.Type.LMSGeneral)
            End Try

            Return m_Institutions

        End Function

        ''' <summary>
        ''' institutionid is matched against each institution's Name, not its Id.
        ''' </summary>
        Public Function GetCourse(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String) As List(Of ILMSCourse) Implements LMSServiceAdapter.ILMSServiceAdapter.GetCourse

            host = lmsType.LMSUrl
            Dim courses As New List(Of ILMSCourse)()

            Dim courseMap As StructMap = Nothing

            Try
                Dim Building As LMS.API.ILMSInstitution = Nothing
                ' If getInstitutions has not run, m_Institutions is Nothing and this loop throws.
                ' If no name matches, Building stays Nothing and Building.Id throws. Both cases
                ' end in the UnableGetCourses handler.
                For Each v As LMS.API.ILMSInstitution In m_Institutions
                    If v.Name = institutionid Then
                        Building = v
                        Exit For
                    End If
                Next
                ' The logged-in user id goes in twice, once as the caller and once as the teacher
                ' argument.
                courseMap = getPMCourseService.GetBuildingTeacherClasses(m_SessionToken, m_UserId, Building.Id, m_UserId, False)

                Dim classes As Xml.XmlNodeList = getPMDoc(courseMap).SelectNodes("/pmDoc/classes/class")

                Dim id As String
                Dim bid As String
                Dim name As String
                Dim studentCount As String
                Dim course As LMS.API.LMSCourse = Nothing

                ' Every class node needs classId, buildingId, className and studentCount children.
                ' studentCount is stored exactly as the text the service sends.
                For Each c As System.Xml.XmlNode In classes
                    id = c.SelectSingleNode("classId").InnerText
                    bid = c.SelectSingleNode("buildingId").InnerText
                    name = c.SelectSingleNode("className").InnerText
                    studentCount = c.SelectSingleNode("studentCount").InnerText
                    course = New LMS.API.LMSCourse(id, name)
                    course.BuildingId = bid
                    course.StudentCount = studentCount
                    courses.Add(course)

                Next

            Catch web As System.Net.WebException
                ' Both handlers show a message box and then throw, so the user sees the dialog
                ' before the caller gets the exception.
                MsgBox(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, web, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                MsgBox(My.Resources.Localization.LMSServices_UnableGetCourses, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableGetCourses, ex, LMSException.Type.LMSGeneral)
            End Try

            Return courses

        End Function

        ''' <summary>
        ''' Builds the participant list with headers in the order lastname, firstname, userid,
        ''' lmsid, and records the course id as its LMS source.
        ''' </summary>
        Public Function getParticipantList(lmsType As LMSDescriptor.LMSDescriptor, institutionid As String, courseid As String, coursename As String) As Lorvonia.TTSessionLibrary.TTParticipantList Implements LMSServiceAdapter.ILMSServiceAdapter.getParticipantList

            Me.host = lmsType.LMSUrl

            Dim classList As StructMap = Nothing
            Dim participantList As New Lorvonia.TTSessionLibrary.TTParticipantList()
            participantList.Name = coursename
            participantList.LMSSource = courseid
            participantList.CreationDate = Now
            participantList.ModifiedDate = Now
            participantList.AddHeader("lastname")
            participantList.AddHeader("firstname")
            participantList.AddHeader("userid")
            participantList.AddHeader("lmsid")
            Try
                classList = getPMCourseService().GetClassStudents(m_SessionToken, m_UserId, courseid, False)
                Dim students As Xml.XmlNodeList = getPMDoc(classList).SelectNodes("/pmDoc/students/student")


                Dim pmStudentId As String
                Dim SISStudentId As String
                Dim Username As String
                Dim Lastname As String
                Dim Firstname As String
                Dim register_id As String = ""
                Dim deviceFound As Boolean = False

                Dim participant As Lorvonia.TTSessionLibrary.TTParticipant = Nothing


                For Each studentNode As System.Xml.XmlNode In students
                    pmStudentId = studentNode.SelectSingleNode("PMStudentId").InnerText
                    SISStudentId = studentNode.SelectSingleNode("SISStudentId").InnerText
                    Lastname = studentNode.SelectSingleNode("lastName").InnerText
                    Firstname = studentNode.SelectSingleNode("firstName").InnerText
                    ' register_id is set for every student, and becomes Nothing when the device_id
                    ' node is absent, so one student's device never carries over to the next.
                    If Not IsNothing(studentNode.SelectSingleNode("device_id")) Then
                        register_id = studentNode.SelectSingleNode("device_id").InnerText
                    Else
                        register_id = Nothing
                    End If

                    participant = participantList.AddParticipant

                    ' The lmsid header holds the Performance Matters student id, while Userinfo
                    ' holds the SIS id.
                    participant.Header("lmsid") = pmStudentId
                    participant.Userinfo = SISStudentId
                    participant.LastName = Lastname
                    participant.FirstName = Firstname
                    ' deviceFound becomes True as soon as any one student has a non-empty device
                    ' id, and it is never reset.
                    If Not String.IsNullOrEmpty(register_id) Then
                        ' Existing student
                        deviceFound = True
                        participant.Register(register_id)
                    End If


                Next
                'AutoRegisters clickers when none were assigned
                If Not deviceFound Then
                    For i As Integer = 0 To participantList.Count - 1
                        participantList.Participants(i).Register(i + 1)
                    Next
                End If

            Catch web As System.Net.WebException
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableConnect, web, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToImport, ex, LMSException.Type.LMSGeneral)
            End Try

            Return participantList

        End Function

        ''' <summary>
        ''' Returns "0" on success. It returns "1" when the service sends no reply, or when
        ''' returnValue is missing or equals "0". Pauses one second before it posts.
        ''' </summary>
        Public Function ExportSessionData(lmsType As LMSDescriptor.LMSDescriptor, strxmlsessiondata As String) As String Implements LMSServiceAdapter.ILMSServiceAdapter.ExportSessionData

            Try
                Threading.Thread.Sleep(1000)

                Dim resultMap As StructMap = Nothing
                ' Uses host as it currently stands, because unlike the other calls this method
                ' does not reset host from lmsType.
                resultMap = getPMGradeService.AddStudentTestResults(m_SessionToken, m_UserId, strxmlsessiondata, False)
                If IsNothing(resultMap) Then
                    Return CStr(1)
                End If
                Dim returnValue As String = getValue(resultMap, "returnValue")

                ' A returnValue of "0" is read as failure. Any other value, such as "1", falls
                ' through and gives "0", the success result.
                If IsNothing(returnValue) OrElse returnValue = "0" Then
                    Return CStr(1)
                End If

            Catch web As System.Net.WebException
                Throw New LMSException(Language.DisplayString(My.Resources.Localization.LMSServices_UnableConnectExport, My.Application.Info.ProductName, PMNAME), web, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Throw New LMSException(My.Resources.Localization.LMSServices_UnableToExport, ex, LMSException.Type.LMSGeneral)
            End Try

            Return CStr(0)
        End Function

        ''' <summary>
        ''' Loads the tests of the class in m_CourseId into m_TestIds. It returns False when the
        ''' service sends no reply or when any step throws, and leaves the list empty or partly
        ''' filled in those cases.
        ''' </summary>
        Private Function GetTests() As Boolean
            m_TestIds = New SortedList(Of String, String)()
            Try

                Dim resultMap As StructMap = Nothing
                resultMap = getPMCourseService.GetClassTests(m_SessionToken, m_UserId, m_CourseId, False)

                If IsNothing(resultMap) Then
                    Return False
                End If

                ' If the reply has no tests node, testnodes is Nothing, the loop below throws, and
                ' the method returns False.
                Dim testnodes As System.Xml.XmlNode = getPMDoc(resultMap).SelectSingleNode("/pmDoc/tests")

                Dim testId As String = Nothing
                Dim testName As String = Nothing
                For Each child As System.Xml.XmlNode In testnodes.ChildNodes
                    testId = child.SelectSingleNode("testId").InnerText
                    testName = child.SelectSingleNode("testName").InnerText
                    ' When two tests share a name, the first id is kept and the later ones are
                    ' skipped.
                    If Not m_TestIds.ContainsKey(testName) Then
                        m_TestIds.Add(testName, testId)
                    End If
                Next

            Catch ex As Exception
                Return False

            End Try
            Return True
        End Function

        Public Function GetLDAPData(lmsType As LMSDescriptor.LMSDescriptor) As System.Collections.Hashtable Implements LMSServiceAdapter.ILMSServiceAdapter.GetLDAPData
            Return Nothing
        End Function

        ''' <summary>
        ''' Without a pmdoc entry, the result is an empty document. SelectNodes on it returns an
        ''' empty list, and SelectSingleNode returns Nothing, which makes the callers' InnerText
        ''' reads throw.
        ''' </summary>
        Private Function getPMDoc(stuctMap As StructMap) As System.Xml.XmlDocument
            Dim xmlDoc As New System.Xml.XmlDocument()

            Dim xmlString As String = getValue(stuctMap, "pmdoc")
            If xmlString IsNot Nothing Then
                xmlDoc.LoadXml(xmlString)
            End If

            Return xmlDoc
        End Function

        ''' <summary>
        ''' Scans the map's items in order using late-bound key and val members, and returns the
        ''' first value whose key matches exactly and case-sensitively. It returns Nothing when no
        ''' key matches.
        ''' </summary>
        Private Function getValue(stuctMap As StructMap, dataType As String) As String
            For Each itm As Object In stuctMap.item
                If itm.key = dataType Then
                    Return itm.val
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Adds the service path unless host already ends with it. For example, host "H" becomes
        ''' "H/ws/turning/login.cfc", while a host that already ends in that path is used as it is.
        ''' A Nothing host concatenates as empty, giving just the path.
        ''' </summary>
        Friend Function getPMLoginService() As loginService
            Dim url As String = "/ws/turning/login.cfc"
            If (host IsNot Nothing) AndAlso host.EndsWith("ws/turning/login.cfc") Then
                url = ""
            End If

            If pmLoginService Is Nothing Then
                pmLoginService = New loginService(host & url)
            Else
                pmLoginService.Url = host & url
            End If

            Return pmLoginService
        End Function

        ''' <summary>
        ''' Builds the course service URL the same way, with the menuSelections path.
        ''' </summary>
        Friend Function getPMCourseService() As courseService
            Dim url As String = "/ws/turning/menuSelections.cfc"
            If (host IsNot Nothing) AndAlso host.EndsWith("ws/turning/menuSelections.cfc") Then
                url = ""
            End If

            If pmCourseService Is Nothing Then
                pmCourseService = New courseService(host & url)
            Else
                pmCourseService.Url = host & url
            End If

            Return pmCourseService
        End Function

        ''' <summary>
        ''' Builds the grade service URL the same way, with the tests path.
        ''' </summary>
        Friend Function getPMGradeService() As gradeService
            Dim url As String = "/ws/turning/tests.cfc"
            If (host IsNot Nothing) AndAlso host.EndsWith("ws/turning/tests.cfc") Then
                url = ""
            End If

            If pmGradeService Is Nothing Then
                pmGradeService = New gradeService(host + url)
            Else
                pmGradeService.Url = host & url
            End If
            Return pmGradeService
        End Function
    End Class
End Namespace
