' Turns a string into custom Base64-style text and back. The input is first encrypted with Triple
' DES (ECB, PKCS7) under an MD5 hash of the key and returned as standard Base64. That Base64 text
' is then re-encoded three characters at a time into up to four symbols from Base64Chars.
' Decryption undoes these steps in reverse order, and the query-string pair wraps both with one
' fixed key, so the same key must be used both ways.
Imports System.Security
Imports System.Security.Cryptography

Public Class clsEncryption

#Region "SpecificMethodImplementation"
	Private Const Base64Chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789/"
	Private Const keyEncryptionQueryStringParam As String = "YOUR_QUERY_STRING_KEY"

	''' <summary>
	''' Text produced here decodes only through DecryptionQueryStringParam or another call using the
	''' same key.
	''' </summary>
	Public Shared Function EncryptionQueryStringParam(str As String) As String
		Return EncryptionBase64Chars(str, keyEncryptionQueryStringParam)
	End Function
	Public Shared Function DecryptionQueryStringParam(str As String) As String
		Return DecryptionBase64Chars(str, keyEncryptionQueryStringParam)
	End Function

#End Region

#Region "EncryptionBase64"
	''' <summary>
	''' If MD5Encrypt throws, the Catch swallows it and the empty output is returned.
	''' </summary>
	Public Shared Function EncryptionBase64Chars(str As String, key As String) As String
		Dim encryptionKey As String = key
		Dim i

		Dim temp1, temp2, temp3 As Object
		Dim thd1, thd2, thd3 As Object
		Dim thd4 As Object

		Dim output As Object = ""
		Dim strEncrypt As Object = ""

		Try
			strEncrypt = str
			' strEncrypt now holds the Base64 ciphertext, so the loop re-encodes those characters
			' rather than str itself.
			strEncrypt = MD5Encrypt(str, key, True)

			' Each pass turns three characters into four 6-bit indices; for example, 'Man' (77,
			' 97, 110) gives 19, 22, 5, 46.
			For i = 1 To Len(strEncrypt) Step 3
				temp1 = Asc(Mid$(strEncrypt, i, 1))
				' Appending vbNullChar keeps Asc from failing when Mid$ runs past the end, so a
				' missing character reads as zero.
				temp2 = Asc(Mid$(strEncrypt, i + 1, 1) & vbNullChar)
				temp3 = Asc(Mid$(strEncrypt, i + 2, 1) & vbNullChar)
				thd1 = Int(temp1 / 4)
				thd2 = (temp1 And 3) * 16 + Int(temp2 / 16)
				' In a last group of one or two characters, the unused slots get -1, which
				' mimeencode turns into nothing, so no padding symbol is written.
				If Len(strEncrypt) >= (i + 1) Then
					thd3 = (temp2 And 15) * 4 + Int(temp3 / 64)
				Else
					thd3 = -1
				End If
				If Len(strEncrypt) >= (i + 2) Then
					thd4 = temp3 And 63
				Else
					thd4 = -1
				End If

				output = output & mimeencode(thd1) & mimeencode(thd2) & mimeencode(thd3) & mimeencode(thd4)
			Next
		Catch ex As Exception

		End Try

		Return output
	End Function

	''' <summary>
	''' Four symbols rebuild up to three characters, and the rebuilt Base64 text is then decrypted;
	''' any exception makes the result an empty string.
	''' </summary>
	Public Shared Function DecryptionBase64Chars(strIn As String, key As String) As String
		Dim i
		Dim temp1, temp2, temp3 As Object
		Dim thd1, thd2, thd3, thd4 As Object
		Dim output As String
		output = ""

		Try
			' A slot past the end decodes to -1, so a short last group yields only the characters
			' it holds.
			For i = 1 To Len(strIn) Step 4
				thd1 = mimedecode(Mid$(strIn, i, 1))
				thd2 = mimedecode(Mid$(strIn, i + 1, 1))
				thd3 = mimedecode(Mid$(strIn, i + 2, 1))
				thd4 = mimedecode(Mid$(strIn, i + 3, 1))
				If thd2 >= 0 Then
					temp1 = (thd1 * 4 + Int(thd2 / 16)) And 255
					output = output & Chr(temp1)
				End If
				If thd3 >= 0 Then
					' And 255 drops bits carried over from the shift; for example, thd2 = 22 and
					' thd3 = 5 give 352 + 1 = 353, which masks to 97.
					temp2 = (thd2 * 16 + Int(thd3 / 4)) And 255
					output = output & Chr(temp2)
				End If
				If thd4 >= 0 Then
					temp3 = ((thd3 * 64) + thd4) And 255
					output = output & Chr(temp3)
				End If
			Next

			output = MD5Decrypt(output, key, True)
		Catch ex As Exception
			output = ""

		End Try

		Return output
	End Function

	''' <summary>
	''' A negative value marks an absent slot and yields an empty string.
	''' </summary>
	Private Shared Function mimeencode(intIn As Object) As Object
		If intIn >= 0 Then
			mimeencode = Mid$(Base64Chars, intIn + 1, 1)
		Else
			mimeencode = ""
		End If
	End Function

	''' <summary>
	''' Uses a case-sensitive search for the zero-based index; an empty input, or a character not in
	''' Base64Chars, gives -1.
	''' </summary>
	Private Shared Function mimedecode(strIn As Object) As Object
		If Len(strIn) = 0 Then
			mimedecode = -1
		Else
			mimedecode = InStr(Base64Chars, strIn, vbBinaryCompare) - 1
		End If
	End Function

	''' <summary>
	''' With useHashing, the 16-byte MD5 of the key becomes the Triple DES key, and the cipher runs
	''' over the UTF-8 bytes of the input.
	''' </summary>
	Private Shared Function MD5Encrypt(toEncrypt As String, key As String, useHashing As Boolean) As String
		Dim keyArray() As Byte
		Dim toEncryptArray() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(toEncrypt)

		If useHashing Then
			Dim hashmd5 As MD5CryptoServiceProvider
			hashmd5 = New MD5CryptoServiceProvider
			keyArray = hashmd5.ComputeHash(System.Text.UTF8Encoding.UTF8.GetBytes(key))
		Else
			keyArray = System.Text.UTF8Encoding.UTF8.GetBytes(key)
		End If

		Dim tdes As TripleDESCryptoServiceProvider
		tdes = New TripleDESCryptoServiceProvider
		tdes.Key = keyArray
		tdes.Mode = CipherMode.ECB
		tdes.Padding = PaddingMode.PKCS7
		Dim cTransform As ICryptoTransform = tdes.CreateEncryptor
		Dim resultArray() As Byte = cTransform.TransformFinalBlock(toEncryptArray, 0, toEncryptArray.Length)
		Return Convert.ToBase64String(resultArray, 0, resultArray.Length)
	End Function

	''' <summary>
	''' Needs the same key and useHashing choice as MD5Encrypt; bad Base64 or padding throws here,
	''' and DecryptionBase64Chars turns that into an empty string.
	''' </summary>
	Private Shared Function MD5Decrypt(toDecrypt As String, key As String, useHashing As Boolean) As String
		Dim keyArray() As Byte
		Dim toEncryptArray() As Byte = Convert.FromBase64String(toDecrypt)
		If useHashing Then
			Dim hashmd5 As New MD5CryptoServiceProvider
			keyArray = hashmd5.ComputeHash(System.Text.UTF8Encoding.UTF8.GetBytes(key))
		Else
			keyArray = System.Text.UTF8Encoding.UTF8.GetBytes(key)
		End If
		Dim tdes As New TripleDESCryptoServiceProvider
		tdes.Key = keyArray
		tdes.Mode = CipherMode.ECB
		tdes.Padding = PaddingMode.PKCS7
		Dim cTransform As ICryptoTransform = tdes.CreateDecryptor
		Dim resultArray() As Byte = cTransform.TransformFinalBlock(toEncryptArray, 0, toEncryptArray.Length)
		Return System.Text.UTF8Encoding.UTF8.GetString(resultArray)
	End Function
#End Region
End Class
