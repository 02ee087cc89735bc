Imports Turning.Repository
Imports System.Reflection
Imports System.Net.Sockets
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms

Namespace Helper

    Public Class LMSHelper


        ''' <summary>
        ''' variable for storing working Path(LMS Directory)
        ''' </summary>
        ''' <remarks></remarks>
        Public WorkingPath As String

        ''' <summary>
        ''' variable for storing Root documents Path
        ''' </summary>
        ''' <remarks></remarks>
        Public RootDocumentsPath As String

        Private mConfig As Xml.XmlDocument
        Private PhoenixFilesPath As String
        Friend Shared AllowHTTPCalls As Boolean = False 'for unit testing

        ''' <summary>
        ''' The constructor for LMSHelper.
        ''' </summary>
        Public Sub New()
            ' File paths are built by appending the file name directly to this path, so it must
            ' end with a separator.
            PhoenixFilesPath = Repository.RepositoryDataDirectory
        End Sub


        ''' <summary>
        ''' This only tests whether a TCP connection to the host and port opens within the timeout;
        ''' no HTTP request is sent. Without an explicit port the scheme default applies (443 for
        ''' https, 80 for http). A string that is not an absolute URI returns False.
        ''' </summary>
        Public Shared Function IsURLAlive(ByVal myDomain As String, ByVal timeoutMS As Integer) As Boolean
            Try
                Dim Uri As Uri = New Uri(myDomain)
                Using tcpClient = New TcpClient
                    Dim result = tcpClient.BeginConnect((Uri.Host), Uri.Port, Nothing, Nothing)
                    Dim success = (result.AsyncWaitHandle.WaitOne(TimeSpan.FromMilliseconds(timeoutMS)))
                    If Not success Then
                        Return (False)
                    End If
                    ' This throws if the connection was refused; the Catch then leads to False.
                    tcpClient.EndConnect(result)
                    Return (True)
                End Using
            Catch ex As Exception
            End Try
            Return (False)
        End Function

        ''' <summary>
        ''' Used to save User Information.
        ''' </summary>
        ''' <param name="LmsName">Name of LMS.</param>
        ''' <param name="Username">UserName</param>
        ''' <param name="ServerName">served name.</param>
        ''' <param name="InstitutionName">instution name.</param>
        ''' <param name="ChkRemInfo">Remember information.</param>
        Public Sub SaveLoginInfo(ByVal LmsName As String, ByVal Username As String, ByVal ServerName As String, ByVal InstitutionName As String, _
                                  ByVal ChkRemInfo As Boolean)

            Repository.Settings.LMSName = LmsName
            Repository.Settings.LMSUsername = Username
            Repository.Settings.LMSServer = ServerName
            Repository.Settings.LMSInstitution = InstitutionName
            Repository.Settings.LMSRemember = ChkRemInfo

            Repository.Settings.Save()
        End Sub

        ''' <summary>
        ''' Save Coursename and lastsessionname in xml.
        ''' </summary>
        ''' <param name="CourseName">The course name.</param>
        ''' <param name="SessionName">The Session name.</param>
        Public Sub SaveExportSessionInfo(ByVal CourseName As String, ByVal SessionName As String)
            ' Each call overwrites TTPSessions.xml. A Nothing encoding writes UTF-8.
            Dim xmlWriter As New Xml.XmlTextWriter(GetXMlPathforUserInfo("TTPSessions.xml"), Nothing)
            xmlWriter.WriteStartDocument()
            xmlWriter.WriteComment("Xml file for Saving the Information while exporting session to the LMS")
            xmlWriter.WriteStartElement("TP_LMS")
            xmlWriter.WriteStartElement("", "Session_Info", "")
            xmlWriter.WriteStartElement("Session_Settings", "")
            xmlWriter.WriteStartElement("CourseName", "")
            xmlWriter.WriteString(CourseName)
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("SessionName", "")
            xmlWriter.WriteString(SessionName)
            xmlWriter.WriteEndElement()
            ' This closes the three elements still open (Session_Settings, Session_Info and
            ' TP_LMS). getsessionsvalue reads back exactly this layout.
            xmlWriter.WriteEndDocument()
            xmlWriter.Close()
        End Sub

        ''' <summary>
        ''' Gets the User Information
        ''' </summary>
        ''' <returns>The user Information</returns>
        Public Function GetUserInfo() As LMSDescriptor.LMSDescriptor
            Dim ObjUserInfo As New LMSDescriptor.LMSDescriptor
            ObjUserInfo.LmsName = Repository.Settings.LMSName
            ObjUserInfo.LMSUrl = AdjustServerName(Repository.Settings.LMSServer)
            ObjUserInfo.InstitutionName = Repository.Settings.LMSInstitution
            ObjUserInfo.UserName = Repository.Settings.LMSUsername
            ObjUserInfo.ChkRemInfo = Repository.Settings.LMSRemember

            Return ObjUserInfo
        End Function

        ''' <summary>
        ''' Get values from XML
        ''' </summary>
        ''' <returns>
        ''' Returns Session values from the XML.
        ''' </returns>
        Public Function getsessionsvalue() As LMSDescriptor.LMSDescriptor
            ' This returns Nothing when no session file has been saved, so callers must check for
            ' Nothing.
            If (IO.File.Exists(GetXMlPathforUserInfo("TTPSessions.xml"))) Then
                Dim XmlReader As Xml.XmlTextReader
                XmlReader = New Xml.XmlTextReader(GetXMlPathforUserInfo("TTPSessions.xml"))
                Try
                    Dim session As New LMSDescriptor.LMSDescriptor
                    XmlReader.XmlResolver = Nothing
                    XmlReader.WhitespaceHandling = Xml.WhitespaceHandling.None
                    ' These two reads step over the XML declaration and the comment that
                    ' SaveExportSessionInfo writes. A file with a different prologue would be read out
                    ' of step.
                    XmlReader.Read()
                    XmlReader.Read()

                    While XmlReader.EOF = False
                        XmlReader.Read()
                        If XmlReader.IsStartElement = False Then
                            Exit While
                        End If
                        XmlReader.Read()
                        While XmlReader.NodeType = Xml.XmlNodeType.Element AndAlso XmlReader.NodeType <> Xml.XmlNodeType.EndElement
                            Select Case (XmlReader.Name)
                                Case "CourseName"
                                    session.CourseName = XmlReader.ReadElementString("CourseName")
                                    Continue While

                                Case "SessionName"
                                    session.SessionNames = XmlReader.ReadElementString("SessionName")
                                    Continue While

                                ' The Session_Info wrapper lands here and ends the inner loop; the
                                ' outer loop then reads on to Session_Settings and its children.
                                Case Else
                                    Exit While
                            End Select
                        End While
                    End While
                    Return session
                Finally
                    XmlReader.Close()
                End Try
            Else
                Return Nothing
            End If
        End Function


        ''' <summary>
        ''' Gets the LMS Path.
        ''' </summary>
        ''' <returns>The LMS Path</returns>
        Public Function GetXMlPathforUserInfo(ByVal FileName As String) As String
            Try
                If Not IO.Directory.Exists(PhoenixFilesPath) Then
                    IO.Directory.CreateDirectory(PhoenixFilesPath)
                End If
                Return Convert.ToString(PhoenixFilesPath) & FileName
            Catch ex As Exception
                ' If the directory cannot be created, callers receive Nothing instead of a path.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Get the xml path for Lms settings(lms_properties.xml).
        ''' </summary>
        ''' <returns>The xml path for Lms </returns>
        Public Function GetXMlPathforLMSSetting() As String
            Dim DirectoryPath As String
            DirectoryPath = AppDomain.CurrentDomain.BaseDirectory
            Dim di As New IO.DriveInfo(IO.Path.GetPathRoot(Application.ExecutablePath))
            Try
                If Not System.IO.File.Exists(IO.Path.Combine(DirectoryPath, "lms_properties.xml")) Then
                    Throw (New Exception)
                End If
                Return IO.Path.Combine(DirectoryPath, "lms_properties.xml")

            Catch ex As Exception
                ' Any failure, including a missing file, reaches the caller as LMSException of
                ' type LMSLoginError.
                Throw (New LMSException("LMS Information file not found.", LMSException.Type.LMSLoginError))
            End Try

        End Function

        ''' <summary>
        ''' Adjust the serverName.
        ''' </summary>
        ''' <param name="url">The url.</param>
        ''' <returns>The Adjusted ServerName</returns>
        Public Function AdjustServerName(ByVal url As String) As String
            If (url IsNot Nothing) Then
                url = url.Trim().ToLower()

                If url.StartsWith("http://") Then
                    If Not AllowHTTPCalls Then 'make all blackboard urls secure.
                        url = url.Replace("http://", "https://")
                    End If
                ElseIf Not url.StartsWith("https://") Then
                    url = "https://" & url
                End If

                If url.EndsWith("/") Then
                    url = url.Substring(0, url.Length - 1)
                End If
            End If
            Return url
        End Function

        ''' <summary>
        ''' Adjust the url.
        ''' </summary>
        ''' <param name="url">The url.</param>
        ''' <returns>The adjusted url </returns>
        Public Function Adjusturl(ByVal url As String) As String
            ' Unlike AdjustServerName, this only ensures a trailing slash and leaves the case and
            ' scheme as they are.
            If (url IsNot Nothing) Then

                If Not url.EndsWith("/") Then
                    url = url & "/"
                End If
            End If
            Return url
        End Function


        ''' <summary>
        ''' The type is looked up by its full name in the entry assembly only. It must be a Form
        ''' with a public method of this name that takes no arguments. Only exceptions thrown inside
        ''' the invoked method are caught and shown; an unknown type, a non-Form type or a missing
        ''' method throws to the caller.
        ''' </summary>
        Public Function CreateAssemblyObject(ByVal ObjectName As String, ByVal MethodName As String) As Object

            Dim CurrentAssembly As [Assembly] = [Assembly].GetEntryAssembly
            Dim TypeToLoad As Type = CurrentAssembly.GetType(ObjectName.Trim())
            Dim ObjectReference As Object = Nothing
            Dim rForm As Form

            Try
                ObjectReference = Activator.CreateInstance(TypeToLoad)
                rForm = DirectCast(ObjectReference, Form)
                rForm.GetType().GetMethod(MethodName).Invoke(rForm, Nothing)

            Catch ex As Reflection.TargetInvocationException
                MessageBox.Show(ex.ToString())
            End Try
            Return ObjectReference

        End Function

        '' <summary>
        '' Creates the parameterised assembled object
        '' </summary>
        '' <param name="ObjectName">Name of the object.</param>
        '' <param name="MethodName">Name of the method.</param>
        '' <returns></returns>
        Public Function CreatePrarameterisedAssemblyObject(ByVal ObjectName As String, ByVal MethodName As String, ByVal Parameters As Object) As Object

            ' The type is looked up in every loaded assembly (a host such as the slide-show add-in is not the entry assembly), and
            ' an open form of that type is used, so the window the user sees shows the result.
            Dim TypeToLoad As Type = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(ObjectName.Trim())).FirstOrDefault(Function(t) t IsNot Nothing)
            Dim ObjectReference As Object = Nothing
            Dim rForm As Form

            Try
                ObjectReference = If(Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeToLoad.IsInstanceOfType(f)), Activator.CreateInstance(TypeToLoad))
                rForm = DirectCast(ObjectReference, Form)
                ' Parameters must be an Object array whose items match the method's parameters in
                ' order.
                rForm.GetType().GetMethod(MethodName).Invoke(rForm, Parameters)
            Catch ex As Reflection.TargetInvocationException
                MessageBox.Show(ex.ToString())
            End Try
            Return ObjectReference

        End Function

        ''' <summary>
        ''' Saves the Participants List into Phoenix Repository.
        ''' </summary>
        ''' <param name="objPartList">The Participants List.</param>
        Public Function SaveIntoRepository(ByVal objPartList As Global.Lorvonia.TTSessionLibrary.TTParticipantList) As Guid

            Try
                Dim objCourse As New TTCourse
                objCourse = Repository.CreateCourse(objPartList, False)
                objCourse.UpdateLMSInfo(objPartList.LMSSource, objPartList.LMSSource, objPartList.LmsUrl)

                objCourse.LastLmsUpdate = DateTime.Now

                objCourse.LastReminder = DateTime.Today

                objCourse.ReminderWindow = TTReminderWindow.TwoWeeks

                objCourse.SaveFile()
                Return objCourse.CourseID
            Catch ex As Exception
                ' Any failure gives Guid.Empty, so callers test for that value rather than
                ' catching exceptions.
                Return Guid.Empty
            End Try


        End Function


        ''' <summary>
        ''' Accepts the username and password prefixes with salt and returns a hash to compare against what the server generated.
        ''' </summary>
        ''' <param name="input">The input.</param>
        ''' <returns>The generated Hash Value.</returns>
        Public Shared Function GenerateHash(input As String)
            ' The prefix and the UTF-8 encoding must match the server's construction byte for
            ' byte, or the hashes never agree. A SHA-256 digest in Base64 is always 44 characters.
            Dim encoder As SHA256Managed = New SHA256Managed()
            Return Convert.ToBase64String(encoder.ComputeHash(Encoding.UTF8.GetBytes("<HASH_SALT>" & input)))
        End Function
    End Class
End Namespace
