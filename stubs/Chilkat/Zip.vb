' Stands in for the Chilkat zip component (commercial, not served): the members the RTF converter calls, handed on to DotNetZip.
Namespace Chilkat
    Public Class Zip
        Private m_Zip As Ionic.Zip.ZipFile
        Private m_FileName As String

        ''' <summary>Grants nothing: this stand-in knows no unlock code and refuses every one. Writing a zip does not depend on it.</summary>
        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return False
        End Function

        ''' <summary>Starts an empty zip that WriteZipAndClose writes to the file, replacing any file of that name.</summary>
        Public Function NewZip(ByVal zipPath As String) As Boolean
            CloseZip()
            m_FileName = zipPath
            m_Zip = New Ionic.Zip.ZipFile()
            Return True
        End Function

        ''' <summary>Adds the files of the folder under names relative to it, and with recurse those of its subfolders.</summary>
        Public Function AppendFiles(ByVal folder As String, ByVal recurse As Boolean) As Boolean
            If recurse Then
                m_Zip.AddDirectory(folder, "")
            Else
                m_Zip.AddFiles(Directory.GetFiles(folder), "")
            End If
            Return True
        End Function

        Public Function WriteZipAndClose() As Boolean
            m_Zip.Save(m_FileName)
            Return CloseZip()
        End Function

        Public Function CloseZip() As Boolean
            If m_Zip IsNot Nothing Then m_Zip.Dispose()
            m_Zip = Nothing
            Return True
        End Function
    End Class
End Namespace
