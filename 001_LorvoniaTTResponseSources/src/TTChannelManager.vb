Imports System.Collections.Generic
Imports System.Text
Imports DraleZaCloud
Imports System.Management

''' <summary>
''' Manages the response receivers attached to the machine. It finds them, checks each receiver's
''' license, sorts them into RF, IR and rejected lists, and keeps a ten-slot table of preferred
''' radio channels in step with the receivers and with m_oSettings. UpdateDevices runs a full
''' rescan: it clears the nested TTLicense registry, walks oRS.oRIDevice and then oRS.oHIDDevices,
''' parses each license, and reports rejected receivers through the response source's error
''' callback. HaveDevicesChanged is a lighter WMI scan that reports whether the set of matching Plug
''' and Play devices has changed since its previous call. Channel edits swap values within
''' iaPreferredChannels rather than duplicating them, and device changes are announced on the
''' response source's sync object thread.
''' </summary>
Public Class TTChannelManager
	''' <summary>
	''' Ten preferred channel slots, indexed 0 to 9; slot i is the target channel for the i-th RF
	''' receiver. The constructor overwrites these initial values with the ones stored in
	''' m_oSettings.
	''' </summary>
	Private iaPreferredChannels() As Integer = {21, 26, 31, 36, 41, 46, 51, 56, 61, 66}
	''' <summary>
	''' Mirrors m_oSettings.ForceChannelChange; when set, UpdateDevices retunes every RF receiver to
	''' its slot's preferred channel instead of keeping its current channel.
	''' </summary>
	Friend bForceChannelChange As Boolean = False
       Private oRS As TTResponseSource
       Private HaveWarned As New SortedList(Of String, Date)
	''' <summary>
	''' Device ID to "seen in the latest scan" flag, kept between HaveDevicesChanged calls so that
	''' additions and removals can be detected.
	''' </summary>
	Private oDevices As New SortedList(Of String, Boolean)
       ''' <summary>
       ''' Shared by all instances; when set, discovery skips the RI device and RF receivers, and
       ''' HaveDevicesChanged matches only one HID prefix.
       ''' </summary>
       Private Shared _IROnly As Boolean = False

	''' <summary>
	''' Parses receiver license data into capacity, type and expiration. Each successful parse is
	''' also appended to the shared oLicenses registry, which the shared properties aggregate;
	''' UpdateDevices clears it at the start of every scan.
	''' </summary>
	Private Class TTLicense
		Public Enum eEncoding
			Unknown = 0
			Pre2012Encoding = 1
			AESEncrypted = 5
			PlainText = 6
               Scramble = 7
		End Enum

		Public Enum eLicenseType
			Unknown = 0
			Pre2012License = 1
			Standard = 5
			HighStakesOnly = 6
			StudentStick = 7
               DraleZaCloud = 8
               OfflineLicense = 9
               ExpiredOfflineLicense = 10
		End Enum

           ''' <summary>
           ''' AES-128 key and IV used by DecryptData for the 48-byte offline license blocks.
           ''' </summary>
           Private Shared tpAesKey() As Byte = New Byte(15) {}
           Private Shared tpAesIV() As Byte = New Byte(15) {}

           Private Shared oLicenses As New List(Of TTLicense)

           ''' <summary>
           ''' Called at the start of UpdateDevices so that IsUnlimited reflects only the licenses
           ''' read in the current scan.
           ''' </summary>
           Public Shared Sub Clear()
               oLicenses.Clear()
           End Sub

           ''' <summary>
           ''' True as soon as any registered license has capacity 65535; an empty registry gives
           ''' False.
           ''' </summary>
           Public Shared ReadOnly Property IsUnlimited() As Boolean
               Get
                   Dim iTotalCapacity As Integer = 0
                   For Each oLicense As TTLicense In oLicenses
                       iTotalCapacity += oLicense.Capacity
                       If oLicense.Capacity = 65535 Then
                           Return True
                       End If
                   Next
                   Return False
               End Get
           End Property

           ''' <summary>
           ''' Sums the capacities of all registered licenses, but any license with capacity 0 makes
           ''' the whole result 0. For example 50 and 100 give 150, while 50, 0 and 100 give 0. An
           ''' empty registry also gives 0.
           ''' </summary>
           Public Shared ReadOnly Property TotalCapacity() As Integer
               Get
                   Dim iTotalCapacity As Integer = 0
                   For Each oLicense As TTLicense In oLicenses
                       iTotalCapacity += oLicense.Capacity
                       If oLicense.Capacity = 0 Then
                           Return 0
                       End If
                   Next
                   Return iTotalCapacity
               End Get
           End Property

           Private _Capacity As Integer
           Public Property Capacity() As Integer
               Get
                   Return _Capacity
               End Get
               Set(ByVal value As Integer)
                   _Capacity = value
               End Set
           End Property

		Private _LicenseType As eLicenseType
           Public Property LicenseType() As eLicenseType
               Get
				Return _LicenseType
			End Get
               Set(ByVal value As eLicenseType)
				_LicenseType = value
			End Set
		End Property

		Private _Encoding As eEncoding
           Public Property Encoding() As eEncoding
               Get
				Return _Encoding
			End Get
               Set(ByVal value As eEncoding)
				_Encoding = value
			End Set
		End Property

           Private _Generation As Integer
           Public Property Generation() As Integer
               Get
                   Return _Generation
               End Get
               Set(value As Integer)
                   _Generation = value
               End Set
           End Property

           Private _Expiration As Date
           Public Property Expiration() As Date
               Get
                   Return _Expiration
               End Get
               Set(value As Date)
                   _Expiration = value
               End Set
           End Property

           Private _OfflineLicense As Byte()
           Public Property OfflineLicense() As Byte()
               Get
                   Return _OfflineLicense
               End Get
               Set(ByVal value As Byte())
                   _OfflineLicense = value
               End Set
           End Property

           Private _LicenseData As Byte()
           Public Property LicenseData() As Byte()
               Get
                   Return _LicenseData
               End Get
               Set(value As Byte())
                   _LicenseData = value
               End Set
           End Property

           ''' <summary>
           ''' UpdateDevices uses this to decide whether Expiration is checked against the current
           ''' time; Read2012License only parses a real date for the DraleZaCloud type and sets
           ''' Date.MaxValue for the others.
           ''' </summary>
           Public ReadOnly Property IsCloudSupported() As Boolean
               Get
                   Dim bCloudSupported As Boolean = False
                   Select Case LicenseType
                       Case eLicenseType.ExpiredOfflineLicense
                           bCloudSupported = True
                       Case eLicenseType.OfflineLicense
                           bCloudSupported = True
                       Case eLicenseType.DraleZaCloud
                           bCloudSupported = True
                   End Select
                   Return bCloudSupported
               End Get
           End Property

           ''' <summary>
           ''' UpdateDevices records the first receiver whose license passes this test as the
           ''' licensed receiver and keeps its decrypted block.
           ''' </summary>
           Public ReadOnly Property IsLicenseReceiver() As Boolean
               Get
                   Dim bLicenseReceiver As Boolean = False
                   Select Case LicenseType
                       Case eLicenseType.OfflineLicense
                           bLicenseReceiver = True
                       Case eLicenseType.ExpiredOfflineLicense
                           bLicenseReceiver = True
                   End Select
                   Return bLicenseReceiver
               End Get
           End Property

           ''' <summary>
           ''' Registers a license with capacity 65535, so IsUnlimited becomes True until the next
           ''' Clear.
           ''' </summary>
           Public Shared Function MakeUnlimitedLicense() As TTLicense
               Dim oLicense As New TTLicense()
               oLicense.Generation = 0
               oLicense.LicenseType = eLicenseType.Pre2012License
               oLicense.Encoding = eEncoding.Pre2012Encoding
               oLicense.Capacity = 65535
               oLicenses.Add(oLicense)
               Return oLicense
           End Function

           ''' <summary>
           ''' CBC mode with no padding, so the input must be a whole number of 16-byte blocks; the
           ''' 48-byte blocks passed here decrypt to 48 bytes.
           ''' </summary>
           Private Shared Function DecryptData(ByVal encryptedData() As Byte) As Byte()
               Dim aes128 As Security.Cryptography.Aes = New Security.Cryptography.AesCryptoServiceProvider

               aes128.Key = tpAesKey
               aes128.IV = tpAesIV
               aes128.Mode = Security.Cryptography.CipherMode.CBC
               aes128.Padding = Security.Cryptography.PaddingMode.None

               Return Transform(encryptedData, aes128.CreateDecryptor)
           End Function

           ''' <summary>
           ''' Writes the input through the CryptoStream into a memory stream. It flushes the final
           ''' block before rewinding and reading, because without FlushFinalBlock the last block
           ''' would not have been written.
           ''' </summary>
           Private Shared Function Transform(ByVal input() As Byte,
                                   ByVal CryptoTransform As Security.Cryptography.ICryptoTransform) _
                                   As Byte()
               Dim memStream As New IO.MemoryStream()
               Dim cryptStream As New Security.Cryptography.CryptoStream(memStream, CryptoTransform, Security.Cryptography.CryptoStreamMode.Write)

               cryptStream.Write(input, 0, input.Length)
               cryptStream.FlushFinalBlock()
               memStream.Position = 0

               ' VB array bounds are inclusive, so an upper bound of Length - 1 gives exactly
               ' Length bytes.
               Dim result(CInt(memStream.Length - 1)) As Byte
               memStream.Read(result, 0, result.Length)
               memStream.Close()
               cryptStream.Close()

               Return result
           End Function

           ''' <summary>
           ''' Reads a capacity from an older user-area string. Only when the string is longer than
           ''' 17 characters and has "/" at index 17 is a capacity parsed from the five characters
           ''' at index 6; every other case, including a parsed value of 0, gives 65535. The result
           ''' is always registered.
           ''' </summary>
           Public Shared Function ReadPre2012License(ByVal sLicense As String) As TTLicense
               Dim oLicense As New TTLicense
               oLicense.Generation = 0
               oLicense.LicenseType = eLicenseType.Pre2012License
               oLicense.Encoding = eEncoding.Pre2012Encoding
               If sLicense.Length > 17 Then
                   If sLicense.Substring(17, 1) <> "/" Then
                       oLicense.Capacity = 65535
                   Else
                       oLicense.Capacity = CInt(Val(Common.GetValue(sLicense.Substring(6, 5))))
                       If oLicense.Capacity = 0 Then
                           oLicense.Capacity = 65535
                       End If
                   End If
               Else
                   oLicense.Capacity = 65535
               End If
               oLicenses.Add(oLicense)
               Return oLicense
           End Function

		''' <summary>
		''' Chooses a format by the second byte. 0x09 is an offline block, 0x0A is the same block
		''' marked as expired, and any other value is treated as 44 Base64 characters at offset 2.
		''' Each format is accepted only when marker bytes of 0xAA and a type or header byte check
		''' out. Any exception, such as short data, invalid Base64 or a decryption failure, yields
		''' False with no exception raised.
		''' </summary>
		Private Shared Function Read2012License(ByVal oLicense As TTLicense, ByVal baLicenseData() As Byte) As Boolean
               Dim baInitKey() As Byte = New Byte(15) {}
               Dim baInitVector() As Byte = New Byte(15) {}
			Dim baDecryptionResult() As Byte
			Dim oAES As New AESEncryption(baInitKey, baInitVector)
			Dim bSuccess As Boolean = False
			' Set before parsing, so even a license that fails to parse is left marked as
			' AES-encrypted.
			oLicense.Encoding = eEncoding.AESEncrypted

			Try
                   ' The 48 bytes after the two header bytes are decrypted; bytes 5 to 7 must be
                   ' 0xAA and decrypted byte 0 must repeat the header's 0x09.
                   If baLicenseData(1) = &H9 Then
                       Dim baLicense(47) As Byte
                       Array.Copy(baLicenseData, 2, baLicense, 0, 48)
                       baLicense = DecryptData(baLicense)

                       If baLicense(5) = &HAA AndAlso baLicense(6) = &HAA AndAlso baLicense(7) = &HAA AndAlso baLicense(0) = baLicenseData(1) Then
                           oLicense.Capacity = 65535
                           oLicense.Expiration = Date.MaxValue
                           oLicense.OfflineLicense = baLicense
                           bSuccess = True
                       End If
                   ElseIf baLicenseData(1) = &HA Then
                       Dim baLicense(47) As Byte
                       Array.Copy(baLicenseData, 2, baLicense, 0, 48)
                       baLicense = DecryptData(baLicense)

                       If baLicense(5) = &HAA AndAlso baLicense(6) = &HAA AndAlso baLicense(7) = &HAA AndAlso baLicense(0) = CByte(9) Then
                           baLicense(0) = 10
                           oLicense.Capacity = 65535
                           oLicense.Expiration = Date.MaxValue
                           oLicense.OfflineLicense = baLicense
                           bSuccess = True
                       End If
                   Else
                       ' The decrypted result must have 0xAA at bytes 28 to 30, and its byte 2
                       ' must equal the raw first byte, which carries the generation and type.
                       Dim baLicense() As Byte = Convert.FromBase64String(System.Text.Encoding.ASCII.GetString(baLicenseData, 2, 44))
                       baDecryptionResult = oAES.Decrypt(baLicense)

                       If baDecryptionResult(28) = &HAA AndAlso baDecryptionResult(29) = &HAA AndAlso baDecryptionResult(30) = &HAA AndAlso baDecryptionResult(2) = baLicenseData(0) Then
                           ' Big-endian capacity: bytes 0x01 and 0x2C give 1 * 256 + 44 = 300.
                           oLicense.Capacity = baDecryptionResult(0) * 256 + baDecryptionResult(1)

                           ' Bytes 3 to 6 are packed decimal digit pairs: 0x12 becomes 2 + 10 * 1
                           ' = 12. The year is 100 times pair 3 plus pair 4, and bytes 5 and 6
                           ' give month and day. A byte 3 of 0xFF means no expiry. An invalid date
                           ' throws, and the catch turns that into failure.
                           If oLicense.LicenseType = eLicenseType.DraleZaCloud AndAlso baDecryptionResult(3) < &HFF Then
                               Dim Year As Integer = 100 * ((baDecryptionResult(3) Mod 16) + 10 * (baDecryptionResult(3) \ 16)) + ((baDecryptionResult(4) Mod 16) + 10 * (baDecryptionResult(4) \ 16))
                               Dim Month As Integer = (baDecryptionResult(5) Mod 16) + 10 * (baDecryptionResult(5) \ 16)
                               Dim Day As Integer = (baDecryptionResult(6) Mod 16) + 10 * (baDecryptionResult(6) \ 16)
                               oLicense.Expiration = New Date(Year, Month, Day)
                           Else
                               oLicense.Expiration = Date.MaxValue
                           End If
                           bSuccess = True
                       End If
                   End If
               Catch ex As Exception
				bSuccess = False
			End Try
			Return bSuccess
		End Function

		''' <summary>
		''' The first byte carries the generation in bits 4 to 6 and the type in the low nibble. For
		''' example 0x89 gives (137 Mod 128) \ 16 = 0 and type 9, OfflineLicense. Returns Nothing,
		''' and registers nothing, when parsing fails.
		''' </summary>
		Public Shared Function ReadPost2012License(ByVal baLicenseData() As Byte) As TTLicense
			Dim oLicense As New TTLicense()

			oLicense.Generation = (baLicenseData(0) Mod 128) \ 16 ' First bit ignored and per spec Gen is integer division.
			' Values with no matching eLicenseType member are still stored, and UpdateDevices
			' rejects them as not cloud-supported and not Pre2012License.
			oLicense.LicenseType = baLicenseData(0) Mod 16
			If Read2012License(oLicense, baLicenseData) Then
                   oLicenses.Add(oLicense)
                   Return oLicense
               Else
                   Return Nothing
               End If
		End Function

           ''' <summary>
           ''' Fixed license blob that UpdateDevices writes to a receiver flagged for upgrade.
           ''' </summary>
           Friend Shared Function GetDefaultLicense() As Byte()
               Return New Byte() {&H88, &H8, &H34, &H52, &H31, &H6F, &H46, &H64, &H37, &H53, &H37, &H42, &H59, &H36, &H65, &H75, &H65, &H37, &H37, &H7A, &H6F, &H6D, &H36, &H62, &H7A, &H76, &H70, &H37, &H47, &H48, &H4A, &H67, &H39, &H32, &H68, &H66, &H72, &H43, &H43, &H33, &H72, &H77, &H71, &H74, &H51, &H3D, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}
           End Function

           ''' <summary>
           ''' Works on a copy, so the caller's array is unchanged. Only byte 1 becomes 0x0A, which
           ''' sends the next Read2012License through its expired-offline branch while the first
           ''' byte, and therefore the type, stays the same.
           ''' </summary>
           Friend Shared Function MakeExpiredOfflineLicense(ByVal licenseData() As Byte) As Byte()
               Dim offlineexpiredlicense(licenseData.Length - 1) As Byte
               Array.Copy(licenseData, offlineexpiredlicense, licenseData.Length)
               offlineexpiredlicense(1) = &HA
               Return offlineexpiredlicense
           End Function

           ''' <summary>
           ''' Private, so instances come only from the shared Read and Make functions, which also
           ''' handle registration.
           ''' </summary>
           Private Sub New()
               Capacity = 0
               LicenseType = eLicenseType.Unknown
               Encoding = eEncoding.Unknown
               Generation = 0
               Expiration = Date.MaxValue
               OfflineLicense = Nothing
               LicenseData = Nothing
           End Sub

	End Class

	Public Event DevicesChanged()

       ''' <summary>
       ''' Write-only and shared; it takes effect on the next UpdateDevices or HaveDevicesChanged
       ''' call.
       ''' </summary>
       Public Shared WriteOnly Property IROnly() As Boolean
		Set(ByVal value As Boolean)
               _IROnly = value
		End Set
	End Property

	''' <summary>
	''' The setter also persists the flag, so it survives into the next TTChannelManager built from
	''' the same settings.
	''' </summary>
	Public Property ForceChannelChange() As Boolean
		Get
			Return bForceChannelChange
		End Get
		Set(ByVal value As Boolean)
			bForceChannelChange = value
			m_oSettings.ForceChannelChange = bForceChannelChange
		End Set
	End Property


       ''' <summary>
       ''' Holds the decrypted offline block of the licensed receiver. UpdateDevices fills it only
       ''' while it is still Nothing, so the first licensed receiver found keeps it across later
       ''' scans.
       ''' </summary>
       Private _receiverLicense As Byte()
       Public ReadOnly Property HasReceiverLicense() As Boolean
           Get
               Return _receiverLicense IsNot Nothing
           End Get
       End Property

       Public ReadOnly Property ReceiverLicense() As Byte()
           Get
               Return _receiverLicense
           End Get
       End Property
       Private _licensedReceiver As String = String.Empty
       Public ReadOnly Property LicensedReceiver() As String
           Get
               Return _licensedReceiver
           End Get
       End Property

       ''' <summary>
       ''' Looks in the RF and removed lists only, so an unknown or IR-only serial does nothing. The
       ''' flag is acted on during the next UpdateDevices: a Standard license is overwritten with
       ''' the default license, and the receiver is moved back from the removed list into the RF
       ''' list.
       ''' </summary>
       Public Sub UpgradeLicense(ByVal serialnumber As String)
           Dim info As TPReceiverInfo = LookupInfo(serialnumber)
           If info IsNot Nothing Then
               info.Upgrade = True
               m_oResponseSource.bNeedsUpdated = True
           End If
       End Sub

       ''' <summary>
       ''' Acted on during the next UpdateDevices: an offline-licensed receiver has its license
       ''' rewritten as the expired variant and re-read.
       ''' </summary>
       Public Sub DowngradeLicense(ByVal serialnumber As String)
           Dim info As TPReceiverInfo = LookupInfo(serialnumber)
           If info IsNot Nothing Then
               info.Downgrade = True
               m_oResponseSource.bNeedsUpdated = True
           End If
       End Sub

       Public Sub RaiseEventReceiverError(ByVal ErrorCode As TTResponseSourceCodes, ByVal Data As String)
           oRS.CallErrorMessage(ErrorCode, Data, Nothing)
       End Sub

       Private Delegate Sub RaiseDevicesChangedDelegate()

       ''' <summary>
       ''' Runs on the sync object's thread: it notifies the polling object first, if there is one,
       ''' and then raises the public event.
       ''' </summary>
       Private Sub RaiseDevicesChanged()
           If oRS.oPollingObject IsNot Nothing Then
               oRS.oPollingObject.DevicesChanged(oRS)
           End If
           RaiseEvent DevicesChanged()
       End Sub

       ''' <summary>
       ''' Posts asynchronously through BeginInvoke, so handlers run later on the sync object's
       ''' thread. With no response source or sync object, or when BeginInvoke throws, nobody is
       ''' notified.
       ''' </summary>
       Public Sub RaiseEventDevicesChanged()
           Try
               If oRS IsNot Nothing AndAlso oRS.oSyncObject IsNot Nothing Then
                   oRS.oSyncObject.BeginInvoke(New RaiseDevicesChangedDelegate(AddressOf RaiseDevicesChanged), Nothing)
               End If
           Catch ex As Exception
               'The Handle may not be created yet.
           End Try
       End Sub
       ''' <summary>
       ''' One entry per RF receiver, in list order, which after UpdateDevices matches slot order.
       ''' </summary>
       Public ReadOnly Property ActiveChannels() As String()
           Get
               Dim ReturnString(RFReceivers.Count - 1) As String
               For z = 0 To RFReceivers.Count - 1
                   ReturnString(z) = RFReceivers(z).Channel
               Next

               Return ReturnString
           End Get
       End Property

       ''' <summary>
       ''' Returns the internal array itself, so changes made by the caller go straight into the
       ''' slot table without touching m_oSettings.
       ''' </summary>
       Public ReadOnly Property Channels() As Integer()
           Get
               Return iaPreferredChannels
           End Get
       End Property

       ''' <summary>
       ''' Slots outside 0 to 9 read as 0. Setting a slot first checks earlier slots: if Value is
       ''' already in one of them, nothing changes but a change notification is still sent.
       ''' Otherwise the receiver in that slot is retuned and any later slot holding Value takes
       ''' this slot's old channel. With {21, 26, 31, ...}, setting slot 0 to 31 makes slot 2 hold
       ''' 21 and slot 0 hold 31, and both receivers are retuned. Any exception abandons the change
       ''' without raising an error.
       ''' </summary>
       Default Public Property Channel(ByVal Index As Integer) As Integer
           Get
               If Index < 0 Or Index > 9 Then
                   Return 0
               End If
               Return iaPreferredChannels(Index)
           End Get
           Set(ByVal Value As Integer)
               Try
                   For z As Integer = 0 To Index - 1
                       If iaPreferredChannels(z) = Value Then
                           RaiseEventDevicesChanged()
                           Return
                       End If
                   Next

                   If Index < RFReceivers.Count Then
                       'Try to switch with another receiver

                       RFReceivers(Index).Receiver.Channel = Format(Value, "000")
                   End If

                   For z As Integer = Index + 1 To 9
                       If Value = iaPreferredChannels(z) Then
                           iaPreferredChannels(z) = iaPreferredChannels(Index)
                           m_oSettings(z) = iaPreferredChannels(Index)

                           If z < RFReceivers.Count Then
                               'Try to switch with another receiver
                               RFReceivers(z).Receiver.Channel = Format(iaPreferredChannels(z), "000")
                           End If
                           Exit For
                       End If
                   Next
                   iaPreferredChannels(Index) = Value
                   m_oSettings(Index) = Value

                   RaiseEventDevicesChanged()
               Catch

               End Try
           End Set
       End Property

       ''' <summary>
       ''' Loads all ten slots and the force flag from m_oSettings, so the settings store must
       ''' supply values for indexes 0 to 9.
       ''' </summary>
       Friend Sub New(ByVal ResponseSource As TTResponseSource)
           oRS = ResponseSource
           For z As Integer = 0 To 9
               iaPreferredChannels(z) = m_oSettings(z)
           Next
           bForceChannelChange = m_oSettings.ForceChannelChange
       End Sub

       ''' <summary>
       ''' Receivers accepted in the latest scan, in slot order.
       ''' </summary>
       Friend oRFInfo As New System.Collections.Generic.List(Of TPReceiverInfo)
       ''' <summary>
       ''' IR receivers; cleared and rebuilt on every UpdateDevices call.
       ''' </summary>
       Friend oIRInfo As New System.Collections.Generic.List(Of TPReceiverInfo)
       ''' <summary>
       ''' Receivers rejected for license reasons. They are kept so that UpgradeLicense and
       ''' DowngradeLicense can still find them and, after an upgrade, return them to oRFInfo.
       ''' </summary>
       Friend oRemovedInfo As New System.Collections.Generic.List(Of TPReceiverInfo)

       ''' <summary>
       ''' Searches the RF list first and then the removed list; IR entries are never found, which
       ''' is why UpdateDevices creates new IR entries on each scan.
       ''' </summary>
       Private Function LookupInfo(ByVal SerialNumber As String) As TPReceiverInfo
           For Each i As TPReceiverInfo In oRFInfo
               If i.SerialNumber = SerialNumber Then
                   Return i
               End If
           Next
           For Each i As TPReceiverInfo In oRemovedInfo
               If i.SerialNumber = SerialNumber Then
                   Return i
               End If
           Next
           Return Nothing
       End Function

       Public ReadOnly Property IRReceivers() As List(Of TPReceiverInfo)
           Get
               Return oIRInfo
           End Get
       End Property

       Public ReadOnly Property RFReceivers() As List(Of TPReceiverInfo)
           Get
               Return oRFInfo
           End Get
       End Property

       Public ReadOnly Property RCAWCount() As Integer
           Get
               If oRS.oRIDevice IsNot Nothing AndAlso oRS.oRIDevice.RCAWReceivers IsNot Nothing Then
                   Return oRS.oRIDevice.RCAWReceivers.Count
               Else
                   Return 0
               End If
           End Get
       End Property

       ''' <summary>
       ''' Assumes oRS.oRIDevice and its receiver list exist, unlike RCAWCount, which checks for
       ''' them.
       ''' </summary>
       Public Sub RCAWDisable()
           For Each oReceiver In oRS.oRIDevice.RCAWReceivers
               oReceiver.Disconnect()
           Next
       End Sub

       ''' <summary>
       ''' Retunes the receiver and then, if a later slot already holds its current channel, gives
       ''' that slot this slot's old value before storing the new channel in the receiver's own
       ''' slot. Only the receiver's own slot is written to m_oSettings.
       ''' </summary>
       Friend Function WriteRIChannel(ByVal oInfo As TPReceiverInfo, ByVal Channel As Integer) As String
           oInfo.Receiver.Channel = Format(Channel, "000")
           For z As Integer = oInfo.iSlot + 1 To 9
               If oInfo.Channel = iaPreferredChannels(z) Then
                   iaPreferredChannels(z) = iaPreferredChannels(oInfo.iSlot)
                   Exit For
               End If
           Next
           iaPreferredChannels(oInfo.iSlot) = Channel
           m_oSettings(oInfo.iSlot) = Channel

           RaiseEventDevicesChanged()

           Return True
       End Function

       ''' <summary>
       ''' OldSlot takes NewSlot's current value and NewSlot takes Channel; nothing is retuned or
       ''' persisted.
       ''' </summary>
       Friend Sub SwapChannels(ByVal NewSlot As Integer, ByVal OldSlot As Integer, ByVal Channel As Integer)
           iaPreferredChannels(OldSlot) = iaPreferredChannels(NewSlot)
           iaPreferredChannels(NewSlot) = Channel

       End Sub

       Public Function GetOfflineLicenseReceiverCount() As Integer
		Dim iCount As Integer = 0
		For Each receiverinfo As TPReceiverInfo In RFReceivers
			If receiverinfo.offlineReceiver Then
				iCount += 1
			End If
		Next
		Return iCount
	End Function

	''' <summary>
	''' Returns the serial number only when exactly one RF receiver is offline-licensed, and Nothing
	''' when there are none or several. A first match with an empty serial is not counted as found.
	''' </summary>
	Public Function OfflineReceiverSerial() As String
		Dim serial As String = Nothing
		For Each receiverinfo As TPReceiverInfo In RFReceivers
			If receiverinfo.offlineReceiver Then
				If Not String.IsNullOrEmpty(serial) Then
					Return Nothing
				End If
				serial = receiverinfo.SerialNumber
			End If
		Next
		Return serial
	End Function

	''' <summary>
	''' -1 means either no offline receiver or more than one.
	''' </summary>
	Public Function OfflineReceiverCapacity() As Integer
		Dim capacity As Integer = -1
		For Each receiverinfo As TPReceiverInfo In RFReceivers
			If receiverinfo.offlineReceiver Then
				If capacity > -1 Then
					Return -1
				End If
				capacity = receiverinfo.Capacity
			End If
		Next
		Return capacity
	End Function

	''' <summary>
	''' A Nothing Date equals Date.MinValue, so "none found" and "several found" both give
	''' Date.MinValue; a first match whose expiration is MinValue is also not counted as found.
	''' </summary>
	Public Function OfflineReceiverExpiration() As Date
		Dim expiration As Date = Nothing
		For Each receiverinfo As TPReceiverInfo In RFReceivers
			If receiverinfo.offlineReceiver Then
				If expiration <> Nothing Then
					Return Date.MinValue
				End If
				expiration = receiverinfo.expiration
			End If
		Next
		Return expiration
	End Function

       ''' <summary>
       ''' Builds the 60-byte layout that Read2012License's 0x09 branch expects: header 0x89
       ''' (generation 0, type OfflineLicense), then 0x09, then 48 license bytes at offset 2 and
       ''' 0xFF filler in bytes 50 to 59. The license must supply at least 48 bytes. When several
       ''' HID receivers share the serial, the last one is written. Returns False if no receiver
       ''' matches.
       ''' </summary>
       Public Function UpdateOfflineReceiverLicense(ByVal serialNumber As String, ByVal license() As Byte)
		Dim oHIDReceiver As HIDReceiver = Nothing
           For I As Integer = 0 To oRS.oHIDDevices.ReceiverCount - 1
               If oRS.oHIDDevices(I).SerialNumber = serialNumber Then
                   oHIDReceiver = oRS.oHIDDevices(I)
               End If
           Next
           If oHIDReceiver IsNot Nothing Then
			Dim paddedlicense(59) As Byte
			Array.Copy(license, 0, paddedlicense, 2, 48)
			paddedlicense(0) = &H89
			paddedlicense(1) = 9
               For X = 0 To 9
                   paddedlicense(50 + X) = &HFF
               Next
               oHIDReceiver.WriteLicense(paddedlicense)
			Return True
		Else
			Return False
		End If
	End Function

       ''' <summary>
       ''' Queries all WMI Win32_PnPEntity objects, keeps those whose device ID starts with one of
       ''' the listed prefixes or whose caption starts with the listed prefix, and compares them
       ''' with oDevices. It returns True if any ID is new or any known ID has disappeared. oDevices
       ''' is updated in place, so a second call with no hardware change returns False.
       ''' </summary>
       Public Function HaveDevicesChanged() As Boolean

           Dim sDeviceID As String
           Dim objSearcher As New ManagementObjectSearcher()
           Dim ManObj As ManagementObject

		Dim bDevicesChanged As Boolean = False
           Dim z As Integer
           ' Every known device starts as unseen; matches found below set it back to True.
           For z = 0 To oDevices.Keys.Count - 1
               oDevices(oDevices.Keys(z)) = False
           Next

           objSearcher.Query = New WqlObjectQuery("Select * FROM Win32_PnPEntity")

           objSearcher.Get().Dispose()

           Using oResults As ManagementObjectCollection = objSearcher.Get()
               For Each ManObj In oResults
			If _IROnly Then
                       If CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_0403&PID_DB10") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       End If
                   Else
                       If CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("USB\VID_0403&PID_DB12") Then
                           ' Original designs were Vid=0403, Pid=DB12, Interface=02
                           ' Address is USB\VID_0403&PID_DB12&MI_02\(serialnumber?)
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_0403&PID_DB10") Then
                           ' Revised design Vid=0403, Pid=DB10, Interface=00
                           ' Address is HID\VID_0403&PID_DB10&MI_00\(serialnumber?)
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_0403&PID_DB13") Then
                           ' New revised design Vid=0403, Pid=DB13, Interface=00
                           ' Address is  HID\VID_0403&PID_DB13&MI_00\(serialnumber?)
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_04D8&PID_FEAF") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_2047&PID_FFBF") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_2047&PID_FFBE") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_04D8&PID_FF2A") Then
                           ' Future expansion Vid=04D8, Pid=FF2A, Interface=00
                           ' Address is HID\VID_04D8&PID_FF2A&MI_00\(serialnumber?)
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_2798&PID_0002") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("HID\VID_2798&PID_0001") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       ElseIf CStr(ManObj.Properties.Item("DeviceID").Value).StartsWith("USB\VID_0403&PID_DB14") Then
                           sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                       Else
                           ' Reading Caption is guarded because a null caption makes CStr give
                           ' Nothing, and StartsWith then throws; that case counts as no match.
                           Try
                               If CStr(ManObj.Properties.Item("Caption").Value).StartsWith("SelreTec") Then
                                   sDeviceID = ManObj.Properties.Item("DeviceID").Value.ToString
                               Else
                                   sDeviceID = ""
                               End If
                           Catch
                               sDeviceID = ""
                           End Try
                       End If
                   End If
                   ' An empty ID means the entity is not a receiver and is ignored.
                   If sDeviceID <> "" Then
                       If oDevices.ContainsKey(sDeviceID) Then
                           oDevices(sDeviceID) = True
                       Else
                           oDevices.Add(sDeviceID, True)
                           bDevicesChanged = True
                       End If
                   End If
                   ManObj.Dispose()
               Next
           End Using
           objSearcher.Dispose()
           ' Deletes devices not seen in this scan; the index advances only when nothing is
           ' removed, because a removal shifts the later keys down.
           z = 0
           While z < oDevices.Count
               If oDevices(oDevices.Keys(z)) = False Then
                   bDevicesChanged = True
                   oDevices.Remove(oDevices.Keys(z))
               Else
                   z += 1
               End If
           End While
           Return bDevicesChanged

       End Function

       ''' <summary>
       ''' Rebuilds the receiver lists from scratch. It marks every known entry as gone, rescans the
       ''' RI device and then the HID devices, parses each license and rejects failing receivers. It
       ''' then drops entries that did not reappear, assigns slots and channels, looks for a pulse
       ''' receiver once, and finally publishes the unlimited flag and capacity to the response
       ''' source. Always returns True.
       ''' </summary>
       Public Function UpdateDevices() As Boolean
		Dim bReceiverwithoutPresenter As Boolean = False
		Dim Info As TPReceiverInfo
           Dim iReceiverCount As Integer = 0
           Dim sUserArea As String
		Dim iMinutesSinceIssued As Integer
           Dim RemoveNeedsUpdated As Boolean = False
           Dim RIMissingPreviousCount As Integer = 0

		TTChannelManager.TTLicense.Clear()

           RIMissingPreviousCount = oIRInfo.Count
           oIRInfo.Clear()
           ' bPrevious True marks entries already known before this scan. Errors are raised and
           ' entries moved to oRemovedInfo only for receivers first seen now, so the same
           ' rejection is not reported on every scan.
           For Each Info In oRFInfo
               Info.bExists = False
               Info.bPrevious = True
               Info.Receiver = Nothing
           Next
           For Each Info In oRemovedInfo
               Info.bExists = False
               Info.bPrevious = True
               Info.Receiver = Nothing
           Next

           oRS.bLuidiaEnabled = False
           oRS.bPresenterLicense = False
           oRS.bUnlimited = False

           oRS.RIDeviceRestart()
           Try
               ' In IR-only mode the RI device is skipped; any failure while refreshing it counts
               ' as zero receivers.
               If oRS.oRIDevice IsNot Nothing AndAlso _IROnly = False Then
                   oRS.oRIDevice.Refresh()
                   iReceiverCount = oRS.oRIDevice.ReceiverCount
               Else
                   iReceiverCount = 0
               End If
           Catch ex As Exception
               iReceiverCount = 0
           End Try
           oRS.iCapacity = 0
           If iReceiverCount > 0 Then
			For X = 0 To oRS.oRIDevice.ReceiverCount - 1
				Dim bDeviceErr As Boolean = False
                   ' Receivers with this description are skipped entirely, so they are neither
                   ' listed nor licensed.
                   If oRS.oRIDevice.Receiver(X).Description = "ResponseCard(R) RF" Then
					bDeviceErr = True
				End If
				If Not bDeviceErr Then
					Info = LookupInfo(oRS.oRIDevice.Receiver(X).SerialNumber)
					If Info Is Nothing Then
						Info = New TPReceiverInfo(Me)
						Info.bPrevious = False
                           ' A new RF entry is created but not listed in IR-only mode; it is still
                           ' updated below but is lost after this scan.
                           If oRS.oRIDevice.Receiver(X).Type = "IR" Then
                               oIRInfo.Add(Info)
						ElseIf _IROnly = False Then
							oRFInfo.Add(Info)
						End If
					End If
					If Not Info Is Nothing Then
                           Info.Receiver = oRS.oRIDevice.Receiver(X)
                           Info.SetSerialNumber(Info.Receiver.SerialNumber)
                           Info.Index = X
						Info.bExists = True
						Info.bOutOfDate = False
						sUserArea = oRS.oRIDevice.Receiver(X).UserArea
						' RI receivers carry only the older user-area license; its capacity goes
						' into the registry and affects IsUnlimited.
						TTChannelManager.TTLicense.ReadPre2012License(oRS.oRIDevice.Receiver(X).UserArea)
					End If
				End If
			Next
		End If

		Dim license As TTLicense
           Try
               iReceiverCount = 0
               oRS.oHIDDevices.Initialize(_IROnly)
               iReceiverCount = oRS.oHIDDevices.ReceiverCount
           Catch ex As Exception
               iReceiverCount = 0
           End Try
		If iReceiverCount > 0 Then
			Dim X As Integer = 0
			' A While loop is used because rejected receivers are disconnected and X is stepped
			' back. With ReceiverCount re-read on every pass, the device that moves into index X
			' after a disconnect is examined next.
			While X < oRS.oHIDDevices.ReceiverCount
				Dim bDeviceErr As Boolean = False
				If oRS.oHIDDevices(X).Description = "ResponseCard(R) RF" Then
					bDeviceErr = True
				End If

				If Not bDeviceErr Then
					Info = LookupInfo(oRS.oHIDDevices(X).SerialNumber)
					If Info Is Nothing Then
						Info = New TPReceiverInfo(Me)
						Info.bPrevious = False
                           If oRS.oHIDDevices(X).Type = "IR" Then
                               oIRInfo.Add(Info)
						ElseIf _IROnly = False Then
							oRFInfo.Add(Info)
						End If
					End If
					Info.Receiver = oRS.oHIDDevices(X)
                       Info.SetSerialNumber(Info.Receiver.SerialNumber)
                       Info.Index = X
					Info.bExists = True
					Info.bOutOfDate = False
					sUserArea = oRS.oHIDDevices(X).UserArea
                       If oRS.oHIDDevices(X).LicenseData IsNot Nothing Then
                           ' Order of checks: an unparsable license means not licensed, and a
                           ' cloud-type license past its expiration means expired. OfflineLicense
                           ' is accepted, with its capacity and expiration read from the block;
                           ' Standard is accepted only when being upgraded, and otherwise needs an
                           ' update. Any other type that is neither cloud-supported nor
                           ' Pre2012License is rejected, so only Pre2012License and the cloud
                           ' types pass unchanged.
                           license = TTLicense.ReadPost2012License(oRS.oHIDDevices(X).LicenseData)
						If license Is Nothing Then
							If Not Info.bPrevious Then
                                   RaiseEventReceiverError(TTResponseSourceCodes.ReceiverNotLicensed, oRS.oHIDDevices(X).SerialNumber)
                                   oRemovedInfo.Add(Info)
                                   oRFInfo.Remove(Info)
							End If
                               oRS.oHIDDevices(X).Disconnect()
							X -= 1
                           ElseIf license.IsCloudSupported AndAlso license.Expiration < Now Then
							If Not Info.bPrevious Then
                                   RaiseEventReceiverError(TTResponseSourceCodes.ReceiverLicenseExpired, oRS.oHIDDevices(X).SerialNumber)
                                   oRemovedInfo.Add(Info)
                                   oRFInfo.Remove(Info)
                               End If
                               oRS.oHIDDevices(X).Disconnect()
                               X -= 1
                           ElseIf license.LicenseType = TTLicense.eLicenseType.OfflineLicense Then
                               Info.offlineReceiver = True
                               ' Only an intact offline block with byte 0 equal to 9 carries data;
                               ' the expired variant, rewritten to 10, gives capacity 0 and
                               ' Date.MinValue.
                               If license.OfflineLicense(0) = 9 Then
                                   ' Capacity is big-endian from bytes 1 and 2, and the value in
                                   ' bytes 3 and 4 is added as days to the fixed base date; bytes
                                   ' 0x01 and 0x00 give 256 days after it.
                                   Info.iCapacity = license.OfflineLicense(1) * 256 + license.OfflineLicense(2)
                                   iMinutesSinceIssued = license.OfflineLicense(3) * 256 + license.OfflineLicense(4)
                                   Info.expiration = New Date(2016, 1, 1).AddDays(iMinutesSinceIssued)
							Else
								Info.iCapacity = 0
								Info.expiration = Date.MinValue
                               End If
                               ' Rewrites the receiver with the expired variant of its current
                               ' data and then parses LicenseData again, which adds another entry
                               ' to the registry.
                               If Info.Downgrade Then
                                   CType(oRS.oHIDDevices(X), HIDReceiver).WriteLicense(TTLicense.MakeExpiredOfflineLicense(oRS.oHIDDevices(X).LicenseData))
                                   Info.bPrevious = False
                                   license = TTLicense.ReadPost2012License(oRS.oHIDDevices(X).LicenseData)
                               End If

                           ElseIf license.LicenseType = TTLicense.eLicenseType.Standard Then
                               If Info.Upgrade Then
                                   ' The receiver stays in the RF list for this scan. If it was in
                                   ' oRemovedInfo, the pruning pass below moves it back to
                                   ' oRFInfo.
                                   CType(oRS.oHIDDevices(X), HIDReceiver).WriteLicense(TTLicense.GetDefaultLicense())
                                   Info.bPrevious = False
							Else
								If Not Info.bPrevious Then
                                       RaiseEventReceiverError(TTResponseSourceCodes.ReceiverNeedsUpdated, oRS.oHIDDevices(X).SerialNumber)
                                       oRemovedInfo.Add(Info)
                                       oRFInfo.Remove(Info)
								End If
                                   oRS.oHIDDevices(X).Disconnect()
								X -= 1
							End If

						ElseIf Not license.IsCloudSupported AndAlso license.LicenseType <> TTLicense.eLicenseType.Pre2012License Then
								If Not Info.bPrevious Then
                                       RaiseEventReceiverError(TTResponseSourceCodes.ReceiverNotLicensed, oRS.oHIDDevices(X).SerialNumber)
                                       oRemovedInfo.Add(Info)
                                       oRFInfo.Remove(Info)
								End If
                                   oRS.oHIDDevices(X).Disconnect()
								X -= 1
                           End If
						' The null-conditional leaves Nothing when parsing failed, and If treats
						' Nothing as False, so only a parsed offline or expired-offline license is
						' recorded.
						If Not HasReceiverLicense Then
							If license?.IsLicenseReceiver Then
								_licensedReceiver = Info.SerialNumber
								_receiverLicense = license.OfflineLicense
                                   If Not String.IsNullOrEmpty(_licensedReceiver) Then
                                       ' The licensed receiver is announced through the error
                                       ' callback under its own code.
                                       RaiseEventReceiverError(TTResponseSourceCodes.EventLicensedReceiver, Info.SerialNumber)
                                   End If
                               End If
                           End If
                       Else
                           ' HID receivers without license data fall back to the older user-area
                           ' parse.
                           TTLicense.ReadPre2012License(sUserArea)
                       End If
                   End If
                   X += 1
               End While
		End If

		Dim z As Integer

           ' Stop all threads on records
           If oIRInfo.Count > 0 Then
               z = 0
			While z < oIRInfo.Count
                   If Not oIRInfo(z).bExists Then
                       oIRInfo.RemoveAt(z)
                   Else
                       If RemoveNeedsUpdated = False AndAlso oIRInfo(z).bOutOfDate Then
                           RemoveNeedsUpdated = True
                           RaiseEventReceiverError(TTResponseSourceCodes.ReceiverNotLicensed, oIRInfo(z).SerialNumber)
                       End If
                       z += 1
                   End If
               End While
           End If


           ' Entries that vanished are dropped. Entries flagged for upgrade are appended to
           ' oRFInfo, so the upgraded receiver rejoins the RF slot order in this same scan.
           If oRemovedInfo.Count > 0 Then
               z = 0
               While (z < oRemovedInfo.Count)
                   If Not oRemovedInfo(z).bExists Then
                       oRemovedInfo.RemoveAt(z)
                   ElseIf oRemovedInfo(z).Upgrade Then
                       oRFInfo.Add(oRemovedInfo(z))
                       oRemovedInfo.RemoveAt(z)
                   Else
                       z += 1
                   End If
               End While
           End If

           ' Entries that did not reappear are removed first, so slot numbers below are dense from
           ' 0 in list order.
           If oRFInfo.Count > 0 Then
               z = 0
			While z < oRFInfo.Count
                   If Not oRFInfo(z).bExists Then
                       oRFInfo.RemoveAt(z)
                   Else
                       If RemoveNeedsUpdated = False AndAlso oRFInfo(z).bOutOfDate Then
                           RemoveNeedsUpdated = True
                           RaiseEventReceiverError(TTResponseSourceCodes.ReceiverNotLicensed, oRFInfo(z).SerialNumber)
                       End If
                       z += 1
                   End If
               End While

               ' Forced mode gives receiver i the channel in slot i, whatever it was tuned to
               ' before; both branches do the same.
               If bForceChannelChange Then
                   z = 0
                   For Each Info In oRFInfo
					If Info.bPrevious Then
                           Dim sChannel As String = Info.Channel
						Info.iSlot = z
                           Info.SetChannel(iaPreferredChannels(z))
					Else
						Info.iSlot = z
                           Info.SetChannel(iaPreferredChannels(z))
					End If
					z += 1
				Next
			Else
				' Each receiver keeps its own channel unless an earlier receiver already uses it,
				' in which case it is retuned to its slot's preferred channel. Any later slot
				' holding that channel then takes this slot's old value, and the slot records the
				' receiver's channel. With {21, 26, 31, ...} and a first receiver on 31, slot 2
				' becomes 21 and slot 0 becomes 31.
				Dim i As Integer = 0
                   For Each Info In oRFInfo
                       Info.iSlot = i
                       For z = 0 To Info.iSlot - 1
                           If Info.Channel = oRFInfo(z).Channel Then
                               Info.SetChannel(iaPreferredChannels(Info.iSlot))
                               Exit For
                           End If
                       Next
                       For z = Info.iSlot + 1 To 9
                           Try
                               If Info.Channel = iaPreferredChannels(z) Then
                                   iaPreferredChannels(z) = iaPreferredChannels(Info.iSlot)
                                   m_oSettings(z) = iaPreferredChannels(Info.iSlot)
                                   Exit For
                               End If
                           Catch ex As Exception
                           End Try
                       Next
                       i += 1
                       iaPreferredChannels(Info.iSlot) = Info.Channel
                       m_oSettings(Info.iSlot) = Info.Channel
                   Next
               End If

           End If


           ' Only one pulse receiver is kept, the first one found, and the search happens only
           ' while none is set. Any failure in this search is ignored so that the rest of the scan
           ' still completes.
           Try
               If oRS.pulseReceiver Is Nothing Then
                   oRS.PulseJoinCode = m_oSettings.PulseJoinCode
                   Dim receivers As List(Of EvdeVio.PulseReceiver) = EvdeVio.PriteRo.GetPulseReceivers()
                   If receivers.Count > 0 Then
                       oRS.pulseReceiver = New TTPulseReceiver(receivers(0))
                       If Not oRS.pulseReceiver.SupportsSelfPaced Then
                           RaiseEventReceiverError(TTResponseSourceCodes.PulseReceiverSelfPacedWarning, oRS.pulseReceiver.SerialNumber)
                       End If
                   End If
               End If
           Catch ex As Exception

           End Try

           RaiseEventDevicesChanged()
		' Reflects only the licenses read in this scan, because the registry was cleared at the
		' start.
		oRS.bUnlimited = TTChannelManager.TTLicense.IsUnlimited
           ' Capacity is set to a fixed 200000 after every scan, whatever the licenses read.
           oRS.iCapacity = 200000
           Return True
	End Function

	''' <summary>
	''' Same swap rule as WriteRIChannel, but without retuning a receiver or writing to m_oSettings.
	''' </summary>
	Friend Sub SwapPreferredChannel(ByVal iSlot As Integer, ByVal Channel As Integer)
		For z As Integer = iSlot + 1 To 9
			If Channel = iaPreferredChannels(z) Then
				iaPreferredChannels(z) = iaPreferredChannels(iSlot)
				Exit For
			End If
		Next
		iaPreferredChannels(iSlot) = Channel
	End Sub

End Class
