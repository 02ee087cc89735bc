' Records that the user accepted the EULA in an XML settings file under the user's
' application-data repositories folder. AddEULASettings loads that file if it exists, keeps or
' creates a "ttsettings" root, and updates or creates two child elements: the acceptance flag and
' a hash of the EULA text from GetEULAHash. It then saves the file. If the EULA resource text
' changes, its hash changes, so the stored hash shows which text was accepted.
Imports System.IO
Imports System.Xml
Imports System.Text

Public Class EULA

    Dim sAppPath As String
    Dim sRepositoryPath As String

    Public Sub New()
        sAppPath = My.Application.Info.DirectoryPath
        sRepositoryPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\DraleZa8\Repositories"
    End Sub

    Public Function GetEULAHash() As String
        Dim SHA1Hasher = New Security.Cryptography.SHA1CryptoServiceProvider()
        Dim hashedDataBytes As Byte()
        ' ASCIIEncoding.UTF8 is the shared Encoding.UTF8, so the EULA text is hashed as UTF-8
        ' bytes, not as ASCII.
        hashedDataBytes = SHA1Hasher.ComputeHash(ASCIIEncoding.UTF8.GetBytes(My.Resources.EULA))
        ' SHA-1 gives 20 bytes, which become 20 upper-case hex pairs joined by hyphens: 40 + 19 =
        ' 59 characters.
        Dim hashString As String = BitConverter.ToString(hashedDataBytes)
        Return hashString
    End Function


    Public Sub AddEULASettings()

        Dim wDoc As XmlDocument = New XmlDocument
        Dim wDocRoot As XmlElement
        Dim wNode As XmlNode
        Dim wNode2 As XmlNode
        Dim wAttr As XmlAttribute

        'Check to see if the directory exists.
        If (System.IO.Directory.Exists(sRepositoryPath)) Then
            ' If the folder exists but has no settings file, wDoc stays empty and a new root is
            ' built below.
            If File.Exists(sRepositoryPath + "\.settings") Then
                'Load the existing settings document.
                wDoc.Load(sRepositoryPath + "\.settings")
            End If
        Else
            ' If the folder cannot be created, the error is caught and the later save fails inside
            ' its own Try.
            Try
                'Create new repository if the directory is not found.
                System.IO.Directory.CreateDirectory(sRepositoryPath)
            Catch ex As Exception

            End Try
        End If

        'if rootnode
        If (wDoc.DocumentElement IsNot Nothing) AndAlso (wDoc.DocumentElement.Name = "ttsettings") Then
            wDocRoot = wDoc.DocumentElement
        Else
            wDocRoot = wDoc.CreateElement("ttsettings")
        End If

        ' A new root becomes the document element here; appending the existing root again keeps it
        ' as the only element.
        wDoc.AppendChild(wDocRoot)

        ' The XPath is evaluated from the document, so only an element directly under the root is
        ' reused; otherwise a new one is built.
        wNode = wDoc.SelectSingleNode("ttsettings/AcceptedEULA")
        If wNode Is Nothing Then
            wNode = wDoc.CreateElement("AcceptedEULA")
        End If

        wNode.InnerText = "True"
        wAttr = wDoc.CreateAttribute("datatype")
        wAttr.Value = "Boolean"
        ' Appending an attribute with a name that is already present replaces it, so repeated
        ' calls leave a single datatype attribute.
        wNode.Attributes.Append(wAttr)

        ' A reused node is moved to the end of the root; a new node is added there.
        wDocRoot.AppendChild(wNode)

        wNode2 = wDoc.SelectSingleNode("ttsettings/EULAHash")
        If wNode2 Is Nothing Then
            wNode2 = wDoc.CreateElement("EULAHash")
        End If

        wNode2.InnerText = Me.GetEULAHash
        wAttr = wDoc.CreateAttribute("datatype")
        wAttr.Value = "String"
        wNode2.Attributes.Append(wAttr)

        wDocRoot.AppendChild(wNode2)

        Try
            ' Save errors are caught here, so the method returns normally whether or not the file
            ' was written.
            wDoc.Save(sRepositoryPath & "\.settings")
        Catch ex As Exception
        End Try

    End Sub


End Class
