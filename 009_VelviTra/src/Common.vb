Imports System.Text
Imports System.Security.Cryptography

Module Common

	''' <summary>
	''' Derives a 16-byte key from the password with PBKDF2 using 1000 iterations and the constant
	''' salt. The IV is constant too, so the same password always yields the same cipher.
	''' </summary>
	Friend Function GenerateEncryptionFromPassword(ByVal password As String) As AESEncryption
		Const salt As String = "9951743E92384E65A767110D60B67A1E"
		Dim key As Byte() = HexToByteArray(salt)

		Dim rfcKey As Byte() = New Rfc2898DeriveBytes(password, key, 1000).GetBytes(16)
		Const vector As String = "0757BAAED5F047E395437DA717375B06"
		Dim iv As Byte() = HexToByteArray(vector)
		Return New AESEncryption(rfcKey, iv)

	End Function

	Friend Function GenerateEncryption(ByVal key As String, ByVal iv As String) As AESEncryption
		Dim k As Byte() = HexToByteArray(key)
		Dim i As Byte() = HexToByteArray(iv)
	   
		For ctr As Integer = 0 To k.Length - 1
			Dim temp As Byte = k(ctr)
			temp = temp
			k(ctr) = temp
		Next

		For ctr As Integer = 0 To i.Length - 1
			Dim temp As Byte = i(ctr)
			temp = temp
			i(ctr) = temp
		Next

		Return New AESEncryption(k, i)
	End Function

	Private Function HexToByteArray(ByVal data As String) As Byte()
		' Reads two hex digits per byte, so "0A1B" gives {10, 27}. An odd length throws, because
		' the last Substring needs two characters.
		Dim bytes As Byte() = New Byte(data.Length \ 2 - 1) {}
		For loop1 As Integer = 0 To data.Length - 1 Step 2
			bytes(loop1 \ 2) = Convert.ToByte(data.Substring(loop1, 2), 16)
		Next
		Return bytes
	End Function


	Friend Function GenerateTurningEncryption(ByVal key As String, ByVal vector As String) As AESEncryption
		' Strips dashes so that GUID-style text such as "AB-CD" becomes plain hex "ABCD" before
		' parsing.
		key = key.Replace("-", "")
		vector = vector.Replace("-", "")
		Return GenerateEncryption(key, vector)
	End Function

End Module
