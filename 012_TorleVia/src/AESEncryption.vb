Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' Wraps AES with one key and IV per instance. Data must be decrypted by an instance with the same
''' key, IV and cipher mode that encrypted it.
''' </summary>
<Runtime.InteropServices.ComVisible(False)>
Friend Class AESEncryption
    Private m_AES As New AesCryptoServiceProvider()
    Private m_utf8 As New UTF8Encoding

    Private m_key, m_iv As Byte()

    ''' <summary>
    ''' Gets the <see cref="System.Byte"/>.
    ''' </summary>
    ''' <value>The IV.</value>
    ReadOnly Property IV As Byte()
        Get
            Return m_iv
        End Get
    End Property

    ''' <summary>
    ''' Gets the <see cref="System.Byte"/>.
    ''' </summary>
    ''' <value>The key.</value>
    ReadOnly Property Key As Byte()
        Get
            Return m_key
        End Get
    End Property

    ''' <summary>
    ''' Initializes a new instance of the <see cref="AESEncryption" /> class.
    ''' </summary>
    Public Sub New()
        ' A fresh random key and IV are made here. Read Key and IV and keep them, or the output
        ' cannot be decrypted later.
        m_AES.GenerateKey()
        m_AES.GenerateIV()
        m_key = m_AES.Key
        m_iv = m_AES.IV
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="AESEncryption" /> class.
    ''' </summary>
    ''' <param name="key">The key.</param>
    ''' <param name="iv">The iv.</param>
    Public Sub New(ByVal key As Byte(), ByVal iv As Byte())
        ' The arrays are kept by reference. Their lengths (key 16, 24 or 32 bytes, IV 16) are
        ' checked only when Encrypt or Decrypt creates a transform.
        m_key = key
        m_iv = iv
    End Sub

    ''' <summary>
    ''' Uses the ECB chipher.
    ''' </summary>
    Public Sub UseECBChipher()
        ' The mode change applies to every later call on this instance. The provider starts in
        ' CBC.
        m_AES.Mode = CipherMode.ECB
    End Sub

    ''' <summary>
    ''' Uses the default cipher.
    ''' </summary>
    Public Sub UseDefaultCipher()
        m_AES.Mode = CipherMode.CBC
    End Sub

    ''' <summary>
    ''' Encrypts the specified input.
    ''' </summary>
    ''' <param name="input">The input.</param>
    ''' <returns>Byte() of encrypted input.</returns>
    ''' <remarks>Requires the IV and the Key</remarks>
    Public Function Encrypt(ByVal input As Byte()) As Byte()
        Return Transform(input, m_AES.CreateEncryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Decrypts the specified input.
    ''' </summary>
    ''' <param name="input">The bytes to decrypt.</param>
    ''' <returns>Byte() of decrypted input.</returns>
    Public Function Decrypt(ByVal input As Byte()) As Byte()
        Return Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Encrypts the specified string.
    ''' </summary>
    ''' <param name="text">The string to encrypt.</param>
    ''' <returns>String of encrypted <paramref name="text"/>.</returns>
    Public Function Encrypt(ByVal text As String) As String
        Dim input As Byte() = m_utf8.GetBytes(text)
        ' Output is Base64 of the encrypted UTF-8 bytes, which is the form the string Decrypt
        ' expects.
        Return Convert.ToBase64String(Transform(input, m_AES.CreateEncryptor(m_key, m_iv)))
    End Function

    ''' <summary>
    ''' Decrypts a string.
    ''' </summary>
    ''' <returns>A decrytped string.</returns>
    ''' <remarks>Requires the IV and Key.</remarks>
    Function Decrypt(ByVal text As String) As String
        Dim input As Byte() = Convert.FromBase64String(text)
        Dim output As Byte() = Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
        Return m_utf8.GetString(output, 0, output.Length)
    End Function

    ''' <summary>
    ''' Transforms the specified bytes using a crypto provider.
    ''' </summary>
    ''' <param name="input">The bytes to transform.</param>
    ''' <param name="CryptoTransform">The crypto provider.</param>
    ''' <returns>Byte() of transformed bytes.</returns>
    Private Function Transform(ByVal input As Byte(), ByVal CryptoTransform As ICryptoTransform) As Byte()
        ' create the necessary streams
        Dim memStream As MemoryStream = New MemoryStream()
        Dim cryptStream As CryptoStream = New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
        ' transform the bytes as requested
        cryptStream.Write(input, 0, input.Length)
        ' Writes the final padded block. With the default PKCS7 padding, 5 bytes encrypt to 16 and
        ' 16 bytes to 32.
        cryptStream.FlushFinalBlock()
        ' Read the memory stream and convert it back into byte array
        memStream.Position = 0
        ' VB array bounds are upper indices, so Length - 1 gives exactly Length elements.
        Dim result(CInt(memStream.Length - 1)) As Byte
        memStream.Read(result, 0, result.Length)
        ' close and release the streams
        memStream.Close()
        cryptStream.Close()
        ' hand back the transformed buffer
        Return result
    End Function

End Class
