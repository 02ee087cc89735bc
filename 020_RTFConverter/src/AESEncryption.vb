Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

''' <summary>
''' Provides functions to encrypt and decrypt strings using the
''' Rijndael algorithm.
''' </summary>
Public Class AESEncryption

    ''' <summary>
    ''' An instance of the Rijndael SymetricAlgorithm to use for
    ''' for encryption and decryption.
    ''' </summary>
    Private m_AES As New RijndaelManaged
    ''' <summary>
    ''' UTF-8 is used both ways, so any string, including non-ASCII text, survives a round trip.
    ''' </summary>
    Private m_utf8 As New UTF8Encoding
    Private m_key() As Byte
    Private m_iv() As Byte

    Public ReadOnly Property IV() As Byte()
        Get
            Return m_iv
        End Get
    End Property

    ''' <summary>
    ''' Callers must keep Key and IV together; Decrypt only succeeds with the same pair that Encrypt
    ''' used.
    ''' </summary>
    Public ReadOnly Property Key() As Byte()
        Get
            Return m_key
        End Get
    End Property
    ''' <summary>
    ''' Generates a new random encryption key.
    ''' </summary>
    Public Sub New()
        'Generate a Key
        m_AES.GenerateKey()

        'Generate an Initialization Vector
        m_AES.GenerateIV()

        'Store the key and the vector byte arrays for practical purposes
        m_key = m_AES.Key
        m_iv = m_AES.IV
    End Sub
    ''' <summary>
    ''' Initializes for decryption, using an existing key and vector.
    ''' </summary>
    ''' <param name="key">Existing key</param>
    ''' <param name="iv">Existing vector</param>
    Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
        ' The supplied pair overrides m_AES's own defaults, because every transform passes m_key
        ' and m_iv explicitly.
        m_key = key
        m_iv = iv
    End Sub

    ''' <summary>
    ''' Encrypts a byte array and returns the encrypted byte array.
    ''' </summary>
    ''' <param name="input">The plain text.</param>
    ''' <returns>The encrypted text.</returns>
    Function Encrypt(ByVal input() As Byte) As Byte()
        Return Transform(input, m_AES.CreateEncryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Decrypts a byte array and returns the decrypted byte array. 
    ''' </summary>
    ''' <param name="input">The encrypted text.</param>
    ''' <returns>The plain text.</returns>
    Function Decrypt(ByVal input() As Byte) As Byte()
        Return Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Encrypts a string and returns a BASE-64 encoded string of the
    ''' encrypted input text.
    ''' </summary>
    ''' <param name="text">A string containing the text to encrypt.</param>
    Public Function Encrypt(ByVal text As String) As String
        Dim input() As Byte = m_utf8.GetBytes(text)
        Dim output() As Byte = Transform(input, m_AES.CreateEncryptor(m_key, m_iv))
        ' Base64 keeps the ciphertext storable as plain text; Decrypt expects exactly this form.
        Return Convert.ToBase64String(output)
    End Function

    ''' <summary>
    ''' Decrypts a BASE-64 encoded string and returns a string
    ''' containing the decrypted information.
    ''' </summary>
    ''' <param name="text">A string containing the text to decrypt.</param>
    Public Function Decrypt(ByVal text As String) As String
        ' Throws FormatException if the text is not valid Base64.
        Dim input() As Byte = Convert.FromBase64String(text)
        Dim output() As Byte = Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
        
        ' A wrong key or IV usually fails with a CryptographicException during padding removal,
        ' not here.
        Return m_utf8.GetString(output, 0, output.Length)
    End Function

    ''' <summary>
    ''' Uses a transform to encrypt or decrypt an array of bytes, and
    ''' returns the tranformed array.
    ''' </summary>
    ''' <param name="input">A byte array to be transformed.</param>
    ''' <param name="CryptoTransform">The tranform to use.</param>
    ''' <returns>The tranformed byte array.</returns>
    Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As ICryptoTransform) As Byte()
        'Create the necessary streams
        Dim memStream As MemoryStream = New MemoryStream
        ' In Write mode the transformed bytes are pushed into memStream as they are produced.
        Dim cryptStream As CryptoStream = New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
        
        'Transform the bytes as requesed
        cryptStream.Write(input, 0, input.Length)
        ' Without this, the final padded block is never written. With the default 16-byte blocks
        ' and PKCS7 padding, 20 input bytes encrypt to 32, and 16 bytes also give 32.
        cryptStream.FlushFinalBlock()
        
        'Read the memory stream and convert it back into byte array
        memStream.Position = 0
        ' An empty result gives an upper bound of -1, which is a zero-length array.
        Dim result(CInt(memStream.Length - 1)) As Byte
        memStream.Read(result, 0, result.Length)

        'Close both streams
        memStream.Close()
        cryptStream.Close()
        
        'Return result
        Return result

    End Function

End Class
