Imports System.Collections.Generic
Imports System.Linq
Imports System.IO
Imports Newtonsoft.Json
Imports System.Security.Cryptography

''' <summary>
''' Keeps account records in memory, indexed by lowercased name, and rewrites the whole list as JSON
''' to a file after each change. LoadUserStore must run first: it sets the file path and the
''' serializer options, and until then saves write nothing.
''' </summary>
Module UserStore

	Dim _filename As String
	Private ReadOnly _jsonDateConverter As New Newtonsoft.Json.Converters.IsoDateTimeConverter()
	Private ReadOnly _jsonSettings As New Newtonsoft.Json.JsonSerializerSettings()

	''' <summary>
	''' Both collections hold the same AccountData objects, so every add or remove has to update
	''' both.
	''' </summary>
	Dim _lookup As SortedList(Of String, AccountData) = New SortedList(Of String, AccountData)
	Dim _accounts As List(Of AccountData) = New List(Of AccountData)

	''' <summary>
	''' Lowercases the name so lookups ignore case. An unknown name changes nothing and triggers no
	''' save.
	''' </summary>
	Friend Sub PurgeUserStoreInfo(ByVal accountName As String)
		accountName = LCase(accountName)
		If _lookup.ContainsKey(accountName) Then
			_accounts.Remove(_lookup(accountName))
			_lookup.Remove(accountName)
			SaveUserStore()
		End If
	End Sub

	''' <summary>
	''' Stores two things: the password encrypted with the key and IV from info, and info as JSON
	''' encrypted with a key derived from the password. Always returns True.
	''' </summary>
	Friend Function SetUserStoreInfo(ByVal accountName As String, ByVal password As String, ByVal info As AccountInfo) As Boolean
		Dim encryption As AESEncryption = Common.GenerateEncryptionFromPassword(password)
		Dim data As AccountData

		accountName = LCase(accountName)

		If _lookup.ContainsKey(accountName) = False Then
			_lookup.Add(accountName, New AccountData)
			data = _lookup(accountName)
			data.accountName = accountName
			_accounts.Add(data)
		Else
			data = _lookup(accountName)
		End If

		' Uses the key material inside info, so the password can later be decrypted by whoever
		' holds that key and IV, as GetOfflinePassword does.
		data.offlinePassword = Common.GenerateTurningEncryption(info.encryptionKey, info.initializationVector).Encrypt(password)

		Dim jsonString As String = JsonConvert.SerializeObject(info, Formatting.None, _jsonSettings)

		data.encryptedData = encryption.Encrypt(jsonString)

		SaveUserStore()

		Return True
	End Function

	Friend Function GetOfflinePassword() As String
		Dim password As String = Nothing
		' Returns Nothing when LorviLor.Email has no record.
		If _lookup.ContainsKey(LCase(LorviLor.Email)) Then
			password = Common.GenerateTurningEncryption(LorviLor.OriginalKey, LorviLor.OriginalIV).Decrypt(_lookup(LCase(LorviLor.Email)).offlinePassword)
		End If

		Return password
	End Function

	''' <summary>
	''' The encryption should come from GenerateEncryptionFromPassword with the same password. A
	''' failed decrypt or parse returns an empty AccountInfo rather than throwing, while an unknown
	''' name returns Nothing.
	''' </summary>
	Friend Function GetUserStoreInfo(ByVal accountName As String, ByVal encryption As AESEncryption) As AccountInfo

		accountName = LCase(accountName)

		If _lookup.ContainsKey(accountName) Then
			Dim data As AccountData = _lookup(accountName)
			Dim info As AccountInfo = Nothing

			Try
				info = JsonConvert.DeserializeObject(Of AccountInfo)(encryption.Decrypt(data.encryptedData), _jsonSettings)
			Catch ex As Exception
				info = New AccountInfo
			End Try

			Return info
		Else
			Return Nothing
		End If

	End Function

	Public Function SaveUserStore() As Boolean

		' The folder is everything before the last backslash, so a path without one makes
		' Substring throw.
		If Not (_filename Is Nothing) Then
			Dim jsonString As String = JsonConvert.SerializeObject(_accounts.ToArray(), Formatting.None, _jsonSettings)

			If Not (System.IO.Directory.Exists(_filename.Substring(0, _filename.LastIndexOf("\")))) Then
				System.IO.Directory.CreateDirectory(_filename.Substring(0, _filename.LastIndexOf("\")))
			End If

			System.IO.File.WriteAllText(_filename, jsonString)
		End If

		Return True

	End Function

	''' <summary>
	''' Lowercases loaded names and indexes them. When two records share a name, the later one wins
	''' in _lookup while both stay in _accounts.
	''' </summary>
	Public Sub LoadUserStore(ByVal filename As String)

		_jsonSettings.NullValueHandling = NullValueHandling.Ignore
		' Omitting nulls and defaults keeps the file short, and missing fields read back as
		' Nothing.
		_jsonSettings.DefaultValueHandling = DefaultValueHandling.Ignore
		_jsonSettings.Converters.Add(_jsonDateConverter)

		_filename = filename

		If System.IO.File.Exists(filename) = True Then
			_accounts = JsonConvert.DeserializeObject(System.IO.File.ReadAllText(filename), GetType(List(Of AccountData)), _jsonSettings)

			For Each d As AccountData In _accounts
				d.accountName = LCase(d.accountName)
				If _lookup.ContainsKey(d.accountName) Then
					_lookup.Remove(d.accountName)
				End If
				_lookup.Add(d.accountName, d)
			Next
		End If

	End Sub

	''' <summary>
	''' One persisted record. The account details are only in encryptedData, as Base64.
	''' </summary>
	Private Class AccountData
		Public Property accountName As String
		Public Property offlinePassword As String
		Public Property encryptedData As String
	End Class

	Friend Class AccountInfo
		Public turningId As String
		Public firstName As String
		Public lastName As String
		Public adress As String
		Public city As String
		Public state As String
		Public country As String
		Public userId As String
		Public lastSignInDate As String
		Public encryptionKey As String
		Public initializationVector As String
		Public licenses As List(Of License)
		Public lmsInfo As List(Of LmsInfo)
		Public marketType As String
		Public organizationId As String
		Public organizationName As String
		Public role As String
		Public defaultEncryption As EncryptionKeySet

	End Class

End Module
