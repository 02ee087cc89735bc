Imports System.Text
Imports System.Security.Cryptography

Namespace LMS.Common

    Class DESEncryption

        Private m_des As New DESCryptoServiceProvider()
        Private m_utf8 As New UTF8Encoding()

        '
        ' Note, DES has two shared instance variables--initialization 
        ' vectors and keys. Initialization vectors provide security and prevent 
        ' the esistence of patterns in the repeated use of DES. They are not 
        ' private, but they are not necessary to maintain secrecy. Therefore, 
        ' keeping a static copy of the initialization vectors is not necessary 
        ' for successful encryption or decryption.
        '

        Private m_key() As Byte
        Private m_iv() As Byte

        '
        ' Instance Constructor that Sets Private Key and IV Values
        '

        Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
            m_key = key
            m_iv = iv
        End Sub

        '
        ' Encryption functions
        '

        Public Function Encrypt(ByVal input() As Byte) As Byte()
            Return Transform(input, m_des.CreateEncryptor(m_key, m_iv))
        End Function

        '
        ' Decryption Functions
        '

        Public Function Decrypt(ByVal input() As Byte) As Byte()
            Return Transform(input, m_des.CreateDecryptor(m_key, m_iv))
        End Function


        '
        ' Encryption Functions
        '

        Public Function Encrypt(ByVal text As String) As String
            Dim input() As Byte = m_utf8.GetBytes(text)
            Return System.Convert.ToBase64String(Transform(input, m_des.CreateEncryptor(m_key, m_iv)))
        End Function

        '
        ' Decryption Functions
        '

        Public Function Decrypt(ByVal text As String) As String
            Dim input() As Byte = System.Convert.FromBase64String(text)
            Dim output() As Byte = Transform(input, m_des.CreateDecryptor(m_key, m_iv))
            Return m_utf8.GetString(output)
        End Function

        '
        ' Transform Helper Function
        '

        Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As ICryptoTransform) As Byte()
            ' create the necessary streams
            Dim memStream As New System.IO.MemoryStream()
            Dim cryptStream As New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
            ' transform the bytes as requested
            cryptStream.Write(input, 0, input.Length)
            cryptStream.FlushFinalBlock()
            ' Read the memory stream and convert it back into byte array
            memStream.Position = 0
            Dim result(CInt(memStream.Length() - 1)) As Byte
            memStream.Read(result, 0, result.Length)
            ' close and release the streams
            memStream.Close()
            cryptStream.Close()
            ' hand back the encrypted buffer
            Return result
        End Function

    End Class
End Namespace
