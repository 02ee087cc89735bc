Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Namespace LMS.Common
    Class LMSUtil
        ''' <summary>
        ''' Takes a site url and Returns true if the web service is up and running, False otherwise.
        ''' </summary>
        ''' <param name="siteURL">The web service's url.</param>
        ''' <returns>True if the web service is reachable. False otherwise.</returns>
        ''' <remarks></remarks>
        Public Shared Function IsAlive(ByVal siteURL As String) As Boolean
            Dim util As LMSUtil = New LMSUtil()
            Return util.DoIsAlive(siteURL)
        End Function

        Public Shared Function HasValidSSLCert(ByVal siteURL As String) As Boolean
            If siteURL IsNot Nothing AndAlso siteURL.StartsWith("https") Then
                Dim util As LMSUtil = New LMSUtil()
                util.DoIsAlive(siteURL)
                Return util.validSSL
            End If
            ' If we dont have a valid url, it's hard to say what kind of SSL
            ' Certificate we have, or if it is even needed!.
            Return True
        End Function

        Private validSSL As Boolean = True

        Private Function DoIsAlive(ByVal siteURL As String) As Boolean
            ' Takes a site url and Returns true if the web service is up and running, False otherwise.
            Dim response As HttpWebResponse = Nothing
            ' Allows us to override how the security certificate is checked
            ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateAll
            b_IsAlive = False
            Try
                ' Create a request for the URL.        
                Dim request As HttpWebRequest = CType(WebRequest.Create(siteURL), HttpWebRequest)
                ' Perform the request          
                response = CType(request.GetResponse(), HttpWebResponse)
                ' Close the response object / request      
                request.Abort()
                If response.StatusCode = HttpStatusCode.OK Then
                    b_IsAlive = True
                End If
            Catch ex As WebException
                ' In most cases this captures fine. But sometimes the service throws an exception without
                ' providing the response object. Find that response object and save it. 
                If (response Is Nothing) Then response = CType(ex.Response, HttpWebResponse)
                If Not (response Is Nothing) AndAlso response.StatusCode = HttpStatusCode.BadRequest Then
                    ' Usually our servers throw a bad request if you try to access the WSDL. That is fine.
                    b_IsAlive = True
                Else
                    b_IsAlive = False
                End If
                If response IsNot Nothing Then response.Close()

            Catch ex As Exception
                ' If we cannot create the request (say the siteURL is invalid or something
                ' similar), catch the resulting exception and set IsAlive to false.
                b_IsAlive = False
            End Try
            Return b_IsAlive
        End Function

        Private b_IsAlive As Boolean

        Private Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            ' If a certificate gives any errors at all, reject it and remember that it is not valid.
            If sslPolicyErrors <> SslPolicyErrors.None Then
                validSSL = False
                Return False
            End If


            validSSL = True
            Return True
        End Function
    End Class
End Namespace
