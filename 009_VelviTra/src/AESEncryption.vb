Imports System
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Holds one AES provider plus a key and IV pair, and offers byte and Base64 string encryption
''' through one shared stream transform.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Class AESEncryption
    ''' <summary>
    ''' Public so callers can change settings such as Mode. Each transform passes m_key and m_iv
    ''' explicitly, so the provider's own Key and IV are not what get used.
    ''' </summary>
    Public m_AES As AesCryptoServiceProvider
    Private m_utf8 As New UTF8Encoding()

    Private m_key As Byte()
    Private m_iv As Byte()

    Public ReadOnly Property IV As Byte()
        Get
            Return m_iv
        End Get
    End Property

    Public ReadOnly Property Key As Byte()
        Get
            Return m_key
        End Get
    End Property

    ''' <summary>
    ''' Generates a random key and IV, then keeps copies so that later transforms and the Key and IV
    ''' properties agree.
    ''' </summary>
    Public Sub New()
        m_AES = New AesCryptoServiceProvider()
        m_AES.GenerateKey()
        m_AES.GenerateIV()

        m_key = m_AES.Key
        m_iv = m_AES.IV
    End Sub

    ''' <summary>
    ''' Keeps the caller's arrays as given. Later changes to those arrays change what every
    ''' transform uses.
    ''' </summary>
    Public Sub New(ByVal key As Byte(), ByVal iv As Byte())
        m_AES = New AesCryptoServiceProvider()

        m_key = key
        m_iv = iv
    End Sub

    ''' <summary>
    ''' The mode applies to every later Encrypt and Decrypt call. In ECB the IV is still passed but
    ''' has no effect.
    ''' </summary>
    Public Sub UseECBChipher()
        m_AES.Mode = CipherMode.ECB
    End Sub

    Public Sub UseDefaultCipher()
        m_AES.Mode = CipherMode.CBC
    End Sub

    Public Function Encrypt(ByVal input As Byte()) As Byte()
        Return Transform(input, m_AES.CreateEncryptor(m_key, m_iv))
    End Function

    Public Function Decrypt(ByVal input As Byte()) As Byte()
        Return Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
    End Function


    ''' <summary>
    ''' UTF-8 encodes the text, then returns the ciphertext as Base64. Decrypt(String) reverses
    ''' exactly this pairing.
    ''' </summary>
    Public Function Encrypt(ByVal text As String) As String
        Dim input As Byte() = m_utf8.GetBytes(text)
        Return Convert.ToBase64String(Me.Transform(input, m_AES.CreateEncryptor(m_key, m_iv)))
    End Function

    Public Function Decrypt(ByVal text As String) As String
        ' Input that is not valid Base64 throws FormatException here.
        Dim input As Byte() = Convert.FromBase64String(text)
        Dim output As Byte() = Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
        Return m_utf8.GetString(output, 0, output.Length)
    End Function

    Private Function Transform(ByVal input As Byte(), ByVal CryptoTransform As ICryptoTransform) As Byte()
        ' create the necessary streams 
        Dim memStream As MemoryStream = New MemoryStream()
        Dim cryptStream As CryptoStream = New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)

        ' transform the bytes as requested
        cryptStream.Write(input, 0, input.Length)
        ' Emits the padded last block. Without it up to 16 bytes are lost; with default padding,
        ' 20 input bytes encrypt to 32.
        cryptStream.FlushFinalBlock()

        ' Read the memory stream and convert it back into byte array 
        memStream.Position = 0
        ' Sized from the stream after flushing, so the array holds the whole output.
        Dim result As Byte() = New Byte(memStream.Length() - 1) {}
        memStream.Read(result, 0, result.Length)

        ' close and release the streams
        memStream.Close()
        cryptStream.Close()

        ' hand back the encrypted buffer
        Return result
    End Function
End Class
