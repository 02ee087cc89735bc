' Part of the LMS servers stand-in: Moodle's plugin services (document/literal SOAP under /mod/garbeno/soap/: functional
' capabilities, courses, grades). Credentials arrive AES-encrypted under the plugin's shared key, or, after the single
' sign-on page (/mod/garbeno/valdturning.php), as the session token with its salted hash.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq

Partial Public Class LMSServer

    ''' <summary>The key the plugin and the program share for the credentials (AES, ECB).</summary>
    Private Shared ReadOnly MoodleKey As Byte() = Convert.FromBase64String("UExBQ0VIT0xERVJLRVkxMg==")

    Private Shared Function MoodleDecrypt(text As String) As String
        Try
            Using aes As New AesCryptoServiceProvider With {.Mode = CipherMode.ECB, .Key = MoodleKey, .IV = New Byte(15) {}}
                Dim data As Byte() = Convert.FromBase64String(text)
                Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The salted SHA-256 the program sends beside a single-sign-on token.</summary>
    Private Shared Function TokenHash(token As String) As String
        Using sha As New SHA256Managed()
            Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes("<HASH_SALT>" & token)))
        End Using
    End Function

    ''' <summary>The user the call's credentials name: a session token with its hash, or an encrypted user name and password.</summary>
    Private Function MoodleUser(c As SoapCall) As User
        Dim id As String = c.Text("encryptedUserId"), secret As String = c.Text("encryptedPassword")
        Dim user As User = SessionUser(id)
        If user IsNot Nothing Then Return If(secret = TokenHash(id), user, Nothing)
        Return SessionUser(SignIn(MoodleDecrypt(id), MoodleDecrypt(secret)))
    End Function

    Private Function Moodle(c As SoapCall, path As String) As XElement
        Dim user As User = MoodleUser(c)
        If user Is Nothing Then Throw New UnauthorizedAccessException("Invalid user")
        Dim ns As XNamespace
        Dim result As New List(Of XElement)
        Select Case c.Operation
            Case "getFunctionalCapabilities"
                ns = "http://ws.pridaria.garbeno.com/functions"
                result.Add(New XElement("return", New XElement("name", "gradebook"), New XElement("permitted", "true")))
            Case "getTaughtCoursesExt"
                ns = "http://ws.turningtool.garbeno.com/courses"
                For Each course In Institutions.SelectMany(Function(i) i.Courses).Where(Function(k) k.Instructs(user))
                    result.Add(New XElement("return", New XElement("id", course.Id), New XElement("title", course.Name), New XElement("type", "course")))
                Next
            Case "getClassRosterExt"
                ns = "http://ws.turningtool.garbeno.com/courses"
                Dim course As Course = FindCourse(c.Text("siteId"))
                If course Is Nothing OrElse Not course.Instructs(user) Then Throw New UnauthorizedAccessException("Not the course's teacher")
                For Each m In course.Members.Where(Function(x) x.Role = "STUDENT")
                    result.Add(New XElement("return", New XElement("deviceId", String.Join(",", m.User.Devices)), New XElement("email", m.User.Email),
                        New XElement("firstName", m.User.FirstName), New XElement("lastName", m.User.LastName), New XElement("loginId", m.User.UserName), New XElement("userId", m.User.Id)))
                Next
            Case "exportSessionData"
                ns = "http://ws.pridaria.garbeno.com/grades"
                Dim data As XElement = XElement.Parse(c.Text("exportData"))
                Dim token As String = Guid.NewGuid().ToString("N")
                _sessions(token) = user
                result.Add(New XElement("return", New XElement("ExportedData", New XElement("courseId", CStr(data.Element("courseId"))),
                    New XElement("error", New XElement("code", ImportExportData(token, data)), New XElement("desc", "")))))
            Case Else
                Return Nothing
        End Select
        Return New XElement(ns + (c.Operation & "Response"), result)
    End Function

End Class
