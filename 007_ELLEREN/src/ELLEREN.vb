Imports ELLEREN.Language

#Region "AES Encryption Class"

''' -----------------------------------------------------------------------------
''' Project	 : ELLEREN.vb
''' Class	 : AESEncryption
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''	  Provides ways to use the AES encryption algorithm. AES is a single key
'''	  block cipher. This class can use ECB Mode or Default Mode (CBC).
'''	  Key length and parameters are not customizable at this time.
''' </summary>
''' -----------------------------------------------------------------------------
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class AESEncryption

    ''' <summary>
    ''' The provider only supplies the cipher mode here; the key and IV are kept in their own
    ''' fields and passed in on every transform.
    ''' </summary>
    Private m_AES As System.Security.Cryptography.AesCryptoServiceProvider
    Private m_utf8 As System.Text.UTF8Encoding
    Private m_key As Byte()
    Private m_iv As Byte()

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Gets the IV (Initialization Vector)
    ''' </summary>
    ''' <remarks>
    ''' The IV is used to initialize the cipher sequence. The IV from the constructor
    ''' can be applied to another block to decrypt it.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public ReadOnly Property IV() As Byte()
        Get
            ' This returns the stored array itself, so changing its bytes changes what later
            ' Encrypt and Decrypt calls produce.
            Return m_iv
        End Get
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Gets the key
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public ReadOnly Property Key() As Byte()
        Get
            Return m_key
        End Get
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Initializes encryption/decryption. Generates a random key and a random
    '''	  initialization vector.
    ''' </summary>
    ''' <remarks>
    '''	  The created key and IV are required for later decryption operations.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        ' AES works on 16-byte blocks, so the generated IV is 16 bytes; the provider's default
        ' key size is 256 bits.
        m_AES = New System.Security.Cryptography.AesCryptoServiceProvider
        m_utf8 = New System.Text.UTF8Encoding
        'let them calculate it, required for CBC mode.
        m_AES.GenerateKey()
        m_AES.GenerateIV()

        'Create storage arrays
        m_key = m_AES.Key
        m_iv = m_AES.IV

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Creates a new instance of the AESEncrytion object with pre-defined
    '''	  key values.
    ''' </summary>
    ''' <param name="key">Key returned from an earlier encryption instance</param>
    ''' <param name="iv">Initialization vector from an earlier encryption instance.
    '''	</param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
        m_AES = New System.Security.Cryptography.AesCryptoServiceProvider
        m_utf8 = New System.Text.UTF8Encoding
        ' The lengths are not checked here; a key or IV that AES does not accept fails only
        ' when Encrypt or Decrypt first builds a transform.
        m_key = key
        m_iv = iv
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Switches this instance of the encryption object to ECB mode.
    '''	  You should pre-create any key and IV values you may need before calling
    '''	  this method.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub UseECBChipher()
        ' ECB ignores the IV, and identical 16-byte plaintext blocks give identical ciphertext
        ' blocks. The mode is not recorded in the output, so decryption must use the same mode
        ' as encryption.
        m_AES.Mode = System.Security.Cryptography.CipherMode.ECB
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  This method sets the class to the default CBC mode.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub UseDefaultCipher()
        ' CBC is also the provider's default, so this only matters after UseECBChipher was
        ' called.
        m_AES.Mode = System.Security.Cryptography.CipherMode.CBC
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Encrypts a block of data
    ''' </summary>
    ''' <param name="input">The block of data to encrypt</param>
    ''' <returns>Encrypted data block</returns>
    ''' <remarks>This method handles both CBC and ECB chipering modes.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Encrypt(ByVal input() As Byte) As Byte()
        ' Each call builds a new transform that starts again from the IV, so one instance can
        ' encrypt and decrypt in any order. The same input with the same key, IV and mode
        ' always gives the same output.
        Return Transform(input, m_AES.CreateEncryptor(m_key, m_iv))
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Decrypts a block of data
    ''' </summary>
    ''' <param name="input">The encrypted block of data to decrypt</param>
    ''' <returns>The decrypted block.</returns>
    ''' <remarks>This method handles both CBC and ECB chipering modes.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Decrypt(ByVal input() As Byte) As Byte()
        Return Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Encrypts a string using the AES algorithm and returns a Base64 encoded
    '''	  result.  The UnicodeString is converted to a UTF8 Byte array before encryption.
    ''' </summary>
    ''' <param name="text">String to encrypt</param>
    ''' <returns>Base64 encoded result</returns>
    ''' <remarks>This method handles both CBC and ECB chipering modes.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Encrypt(ByVal text As String) As String
        ' With the provider's default PKCS7 padding, the output is always rounded up to the
        ' next multiple of 16 bytes. For example, 5 bytes of text become 16 bytes (24 Base64
        ' characters), and 16 bytes become 32 bytes (44 characters).
        Dim PasswordByteArray() As Byte = m_utf8.GetBytes(text)
        Dim result As Byte() = Transform(PasswordByteArray, _
                    m_AES.CreateEncryptor(m_key, m_iv))
        Return Convert.ToBase64String(result)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  Decrypts an encrypted base64 string and returns UTF8 converted back to 
    '''	  unicode string.
    ''' </summary>
    ''' <param name="text">Base64 encoded string to decrypt</param>
    ''' <returns>Decrypted base64 string converted to a UTF string.</returns>
    ''' <remarks>This method handles both CBC and ECB chipering modes.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Decrypt(ByVal text As String) As String
        ' Text that is not valid Base64 throws FormatException here. A wrong key, IV or mode
        ' usually fails later, in the padding check during the final block.
        Dim PasswordByteArray() As Byte = Convert.FromBase64String(text)
        Dim result As Byte() = Transform(PasswordByteArray, _
                    m_AES.CreateDecryptor(m_key, m_iv))
        Return m_utf8.GetString(result, 0, result.Length)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''	  A private function that uses a xform object to either encrypt or descrypt
    '''	  data.
    ''' </summary>
    ''' <param name="input">Data block</param>
    ''' <param name="CryptoTransform">Provider object for the transform. Once
    '''	created it can be used to process multiple blocks.</param>
    ''' <returns>Encrypted or decrypted block.</returns>
    ''' <remarks>
    ''' CryptoSteam can be used for large files by setting up a little buffer,
    ''' then setting up a loop to fill the buffer, process it, and write it, and
    ''' loop again until you hit eof. 
    '''	</remarks>
    ''' -----------------------------------------------------------------------------
    Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As System.Security.Cryptography.ICryptoTransform) As Byte()
        ' Create the necessary streams
        Dim memStream As System.IO.MemoryStream = New System.IO.MemoryStream
        Dim cryptStream As System.Security.Cryptography.CryptoStream

        ' Setup the crypto stream, where output is the output byte array
        cryptStream = New System.Security.Cryptography.CryptoStream(memStream, CryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)

        ' Write to the crypto stream (which writes to the ouput byte array)
        cryptStream.Write(input, 0, input.Length)
        ' The last, padded block is written only here; without this call the output would lack
        ' its final block. On decryption, this is also where the padding is checked.
        cryptStream.FlushFinalBlock()

        ' Determine and setup the output length
        Dim output(CInt(memStream.Length - 1)) As Byte

        ' Read the stream from the beginning
        memStream.Position = 0
        ' And copy it into our return value
        memStream.Read(output, 0, output.Length)
        memStream.Close()
        cryptStream.Close()
        Return output

    End Function
End Class
#End Region

#Region " Language Entry Class "

''' -----------------------------------------------------------------------------
''' <summary>
'''	  Language Entry.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class TPLanguageEntry
    Public Text As String
    Public Comment As String
End Class

#End Region

#Region " Language OBJECT "

''' <summary>
''' Files that import ELLEREN.Language can use these members without qualifying them.
''' </summary>
Public Module Language

    ''' <summary>
    ''' GetLMSAdapter matches names against its own upper-case literals, not these constants.
    ''' Renaming one here needs the same change there.
    ''' </summary>
    Public Const BBNAME As String = "Blackboard"
    Public Const MOODLENAME As String = "Moodle"
    Public Const D2LNAME As String = "Brightspace"
    Public Const CANVASNAME As String = "Canvas"
    Public Const ANGELNAME As String = "Angel"
    Public Const TURNING As String = "Turning"
    Public Const PMNAME As String = "Performance Matters"
    Public Const PMSERVERURL As String = "https://api.performancematters.com"
    ''' <summary>
    ''' Each endpoint path starts with "/", so it follows directly after a base URL from
    ''' AdjustServerName, which drops one trailing slash.
    ''' </summary>
    Public Const _BB_Endpoint As String = "/webapps/bb32-Blackboard-DraleZa-bb_bb60/services/bbtp_v3_2"
    Public Const _WRT As String = "Web Registration Tool"
    Public Const _WRTURL As String = "http://registration.example/"
    Public Const _WRT_Endpoint As String = "/services/wrt.wrtHttpSoap11Endpoint/"
    Public Const _Moodle_Auth_Endpoint As String = "/mod/turningtech/soap/functionalCapabilityService.php"
    Public Const _Moodle_Course_Endpoint As String = "/mod/turningtech/soap/coursesService.php"
    Public Const _Moodle_Grades_Endpoint As String = "/mod/turningtech/soap/gradesService.php"
    Public Const _D2L_Endpoint As String = "/registrationsystem/services/d2LSync.d2LSyncHttpSoap11Endpoint/"
    Public Const _Canvas_Endpoint As String = "/CanvasRegistrationSystem/services/canvasSync.canvasSyncHttpSoap11Endpoint/"
    Public Const _D2L_Request_URL As String = "http://directory.example"
    Public Const _Angel_EndPoint As String = "/api/V8.0/Phoenix.asmx?wsdl"

    ''' <summary>
    ''' A Nothing parameter removes the marker, and markers with higher numbers than the
    ''' parameters given stay in the text as they are.
    ''' </summary>
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        'Parameter markers for substitution begin with {1}
        Return (Message.Replace("{1}", Param1))

    End Function

    ''' <summary>
    ''' Replacements run in order over the text already substituted, so a "{2}" inside Param1 is
    ''' also replaced. For example, ("{1}!", "a{2}", "b") gives "ab!".
    ''' </summary>
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String) As String
        'Parameter markers for substitution begin with {1}
        Return (Message.Replace("{1}", Param1).Replace("{2}", Param2))
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
        'Parameter markers for substitution begin with {1}
        Return (Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3))
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String, ByVal Param4 As String) As String
        'Parameter markers for substitution begin with {1}
        Return (Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3).Replace("{4}", Param4))
    End Function

    ''' <summary>
    ''' Keys are sorted with the default string comparer, so lookups are case-sensitive, and
    ''' adding an ID that already exists throws.
    ''' </summary>
    Friend LanguageDictionary As Generic.SortedList(Of String, TPLanguageEntry) = New Generic.SortedList(Of String, TPLanguageEntry) 'key = ID, value = txt in fname language

End Module
#End Region
