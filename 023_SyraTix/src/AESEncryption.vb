' Wraps an AES provider to encrypt and decrypt raw bytes, or UTF-8 text carried as Base64. The key
' and IV are either generated at construction or supplied by the caller. Every Encrypt and Decrypt
' call builds a fresh transform from the stored key and IV and runs the data through Transform.
' Between calls, the only state that changes is the provider's Mode: CBC by default, or ECB after
' UseECBChipher.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

<System.Runtime.InteropServices.ComVisible(False)>
Friend Class AESEncryption
    Private m_AES As AesCryptoServiceProvider
    Private m_utf8 As UTF8Encoding
    Private m_key As Byte()
    Private m_iv As Byte()

    Public ReadOnly Property IV() As Byte()
        Get
            Return m_iv
        End Get
    End Property

    Public ReadOnly Property Key() As Byte()
        Get
            Return m_key
        End Get
    End Property

    Public Sub New()
        Me.m_AES = New AesCryptoServiceProvider()
        Me.m_utf8 = New UTF8Encoding()

        Me.m_AES.GenerateKey()
        Me.m_AES.GenerateIV()

        Me.m_key = Me.m_AES.Key
        Me.m_iv = Me.m_AES.IV
    End Sub

    ''' <summary>
    ''' The provider's own Key and IV are left as generated, because every transform is created with
    ''' the stored key and IV passed explicitly.
    ''' </summary>
    Public Sub New(key As Byte(), iv As Byte())
        Me.m_AES = New AesCryptoServiceProvider()
        Me.m_utf8 = New UTF8Encoding()

        Me.m_key = key
        Me.m_iv = iv
    End Sub

    Public Sub UseECBChipher()
        Me.m_AES.Mode = CipherMode.ECB
    End Sub

    Public Sub UseDefaultCipher()
        Me.m_AES.Mode = CipherMode.CBC
    End Sub

    Public Function Encrypt(input As Byte()) As Byte()
        Return Me.Transform(input, Me.m_AES.CreateEncryptor(Me.m_key, Me.m_iv))
    End Function

    Public Function Decrypt(input As Byte()) As Byte()
        Return Me.Transform(input, Me.m_AES.CreateDecryptor(Me.m_key, Me.m_iv))
    End Function

    Public Function Encrypt(text As String) As String
        Dim buffer As Byte() = Me.m_utf8.GetBytes(text)

        Return Convert.ToBase64String(Me.Transform(buffer, Me.m_AES.CreateEncryptor(Me.m_key, Me.m_iv)))
    End Function

    Public Function Decrypt(text As String) As String
        Dim buffer As Byte() = Convert.FromBase64String(text)
        Dim val As Byte() = Me.Transform(buffer, Me.m_AES.CreateDecryptor(Me.m_key, Me.m_iv))
        Return Me.m_utf8.GetString(val, 0, val.Length)
    End Function

    ''' <summary>
    ''' FlushFinalBlock writes the last padded block, so encrypting an empty array still yields one
    ''' 16-byte block. The result array's upper bound of Length - 1 gives exactly Length bytes.
    ''' </summary>
    Private Function Transform(input As Byte(), CryptoTransform As ICryptoTransform) As Byte()
        Dim memStream As New MemoryStream()
        Dim cryptStream As New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)

        cryptStream.Write(input, 0, input.Length)
        cryptStream.FlushFinalBlock()

        memStream.Position = 0
        Dim result As Byte() = New [Byte](CInt(memStream.Length - 1)) {}

        memStream.Read(result, 0, result.Length)

        memStream.Close()
        cryptStream.Close()
        Return result
    End Function
End Class
