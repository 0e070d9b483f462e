Imports System.IO
Imports System.IO.Packaging
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports DevComponents.DotNetBar

Public Module Code_FileOperations_ZIPSplitMerge

	Private Const AesIV As String = "!QAZ2WSX#EDC4RFV"

	Private Sub CloseQuietly(ByVal item As IDisposable)
		If item Is Nothing Then Return
		Try
			item.Dispose()
		Catch
		End Try
	End Sub


	''' <summary>
	''' Writes one third of the source file as the only part of a new zip package at
	''' TargetFilePathName, compressed at maximum level. A three-way split takes three calls with
	''' ThisPart 1, 2 and 3 and three different targets, and each call reads the whole source into
	''' memory. Returns False on bad arguments, or on any exception after adding an audit trail
	''' event.
	''' </summary>
	Public Function FileSplitAndCompress(ByVal SourceFilePathName As String, ByVal TargetFilePathName As String, ByVal TotalNumberOfParts As Integer, ByVal ThisPart As Integer) As Boolean

		' Only a three-way split is accepted: ThisPart must be 1 to 3 and TotalNumberOfParts
		' exactly 3, otherwise nothing is created.
		If (ThisPart > 3 Or ThisPart <= 0 Or ThisPart > TotalNumberOfParts) Then
			Return False
		End If
		If TotalNumberOfParts <> 3 Then
			Return False
		End If

		Dim target As ZipPackage = Nothing
		Try
			' FileMode.Create replaces any existing package at the target path.
			target = CType(Package.Open(TargetFilePathName, FileMode.Create), ZipPackage)
			Dim bytes As Byte() = System.IO.File.ReadAllBytes(SourceFilePathName)
			Dim numBytesToRead As Long
			Dim numBytes As Long
			''--- parts
			Select Case ThisPart
				Case 1 ''--- first part
					numBytes = 0
					' Int floors the Double quotient, so for a 10-byte file part 1 is offset 0
					' length 3 and part 2 is offset 3 length 3.
					numBytesToRead = Int(bytes.Length / 3)
				Case 2 ''--- second part
					numBytes = Int(bytes.Length / 3)
					numBytesToRead = Int(bytes.Length / 3)
				Case Else ''--- third part
					numBytes = Int(bytes.Length / 3) + Int(bytes.Length / 3)
					' The third part takes everything after the first two thirds, so any remainder
					' lands here: 10 bytes gives offset 6 length 4, and the three lengths always
					' add up to bytes.Length.
					numBytesToRead = bytes.Length - numBytes
			End Select  ''--- part end
			' The part is named after the source file, so each of the three packages holds a part
			' with that same name; FileDeCompress ignores the name and writes to its own target.
			Dim partUri As Uri = PackUriHelper.CreatePartUri(New Uri(Path.GetFileName(SourceFilePathName), UriKind.Relative))
			Dim part As PackagePart = target.CreatePart(partUri, "application/zip", CompressionOption.Maximum)
			With part.GetStream()
				.Write(bytes, CInt(numBytes), CInt(numBytesToRead))
			End With
			target.Close()
		Catch ex As Exception
			' On failure the package is disposed, but the target file already created by
			' Package.Open stays on disk.
			CloseQuietly(target)
			AuditTrailAddEvent("Compressing File", "Compress Failed", SourceFilePathName)
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' Copies the content of each part of a zip package into TargetFilePathName in 1 KB chunks, so
	''' a part is never held whole in memory. Each part reopens the target with FileMode.Create, so
	''' only the last enumerated part's bytes remain; a package from FileSplitAndCompress yields its
	''' one slice. Any exception adds an audit entry and returns False.
	''' </summary>
	Public Function FileDeCompress(ByVal SourceFilePathName As String, ByVal TargetFilePathName As String) As Boolean

		Dim ReturnValue As Boolean = False

		Dim mypackage As ZipPackage = Nothing
		Dim targetStream As Stream = Nothing
		Dim targetFile As FileStream = Nothing
		Try
			' FileMode.Open requires an existing package; a missing file goes to the Catch.
			mypackage = CType(Package.Open(SourceFilePathName, FileMode.Open), ZipPackage)

			''--- enumerate all parts ''
			Dim part As PackagePart
			For Each part In mypackage.GetParts
				Dim filename As String
				Dim buffer() As Byte
				Dim count As Integer
				filename = TargetFilePathName

				targetStream = part.GetStream(FileMode.Open)
				targetFile = New FileStream(filename, FileMode.Create)
				'' -- may be too big for memory
				ReDim buffer(1023)
				Do
					count = targetStream.Read(buffer, 0, buffer.Length)
					' Read returns 0 only at the end of the part stream; shorter reads write
					' exactly count bytes.
					If count = 0 Then Exit Do
					targetFile.Write(buffer, 0, count)
				Loop

				''--- close stream and file
				targetStream.Close()
				' Both are closed on each pass so the next part can open the same target path
				' again without a sharing conflict.
				targetFile.Close()
			Next

			mypackage.Close()
		Catch ex As Exception
			' Cleanup runs innermost first: part stream, output file, then package.
			CloseQuietly(targetStream)
			CloseQuietly(targetFile)
			CloseQuietly(mypackage)
			AuditTrailAddEvent("DeCompressing File", "DeCompress Failed", TargetFilePathName)
			Return False
		End Try
		Return True

	End Function

	''' <summary>
	''' Encrypts or decrypts a file with Rijndael, taking key and IV from the password hash. The
	''' ASCII codes of the Base64 hash text are summed, reduced modulo KeyIVSet_Seed + 3, and the
	''' result picks where a 32-byte key and a 16-byte IV are copied from the decoded hash bytes.
	''' Both directions need the same password and seed. Returns False for an empty password, an
	''' unopenable file or a crypto error.
	''' </summary>
	Public Function EncryptOrDecryptFile(
		  ByVal strInputFile As String,
		  ByVal strOutputFile As String,
		  ByVal Direction As CryptoAction,
		  ByVal _Password As String,
		  ByVal KeyIVSet_Seed As Integer,
		  ByVal showMessages As Boolean) As Boolean

		If _Password Is Nothing Then Return False
		If _Password = String.Empty Then Return False

		Dim strPasswordHash As String = Password_CalculateHash(_Password)
		Dim bytesPasswordHash As Byte() = Encoding.ASCII.GetBytes(strPasswordHash)
		Dim mystart As Integer
		Dim myLength As Integer

		Dim KeySet As Double = 0
		' The modulus is seed + 3. A seed of 0 allows only KeySet 0, 1 or 2, and cases 4 and 5 are
		' reachable only with seeds of 1 and 3 or more. Example: a character sum of 3000 with seed
		' 2 gives 3000 Mod 5 = 0, so Case Else.
		KeyIVSet_Seed = KeyIVSet_Seed + 3

		For Each B As Byte In bytesPasswordHash
			KeySet += B
		Next

		KeySet = KeySet Mod KeyIVSet_Seed

		' myLength is used below as the start offset of the IV, not as a length. Case Else reads
		' up to byte 47, so the decoded hash must hold at least 48 bytes.
		Select Case KeySet
			Case 1
				mystart = 7
				myLength = 9
			Case 2
				mystart = 10
				myLength = 22
			Case 3
				mystart = 9
				myLength = 29
			Case 4
				mystart = 11
				myLength = 31
			Case 5
				mystart = 3
				myLength = 9
			Case Else
				mystart = 0
				myLength = 32
		End Select

		' The 32-byte array becomes the Rijndael key, and the 16-byte IV matches RijndaelManaged's
		' default 128-bit block.
		Dim bytesSalt As Byte() = New Byte(31) {}
		Dim bytesScrambleIV As Byte() = New Byte(15) {}
		Dim bytesPasswordByte As Byte()
		bytesPasswordByte = Convert.FromBase64String(strPasswordHash)

		' The key and IV ranges may overlap: in case 2 the key is bytes 10 to 41 and the IV bytes
		' 22 to 37.
		For i As Integer = mystart To mystart + 31
			bytesSalt(i - mystart) = bytesPasswordByte(i)
		Next

		For i As Integer = myLength To myLength + 15
			bytesScrambleIV(i - myLength) = bytesPasswordByte(i)
		Next

		Dim fsInput As FileStream = Nothing
		Dim fsOutput As FileStream

		Try
			fsInput = New FileStream(strInputFile, FileMode.Open, FileAccess.Read)
			' OpenOrCreate followed by SetLength(0) empties an existing output file, so no
			' trailing bytes from a longer earlier file survive.
			fsOutput = New FileStream(strOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
			fsOutput.SetLength(0)

		Catch
			If fsInput IsNot Nothing Then fsInput.Close()
			Return False

		End Try

		' New Byte(4096) has 4097 elements, but each read asks for at most 4096.
		Dim bin As Byte() = New Byte(4096) {}
		Dim rInt As Integer
		Dim lngTotalRead As Long = 0
		Dim lngTotal As Long = fsInput.Length

		Dim RMCrypto As New RijndaelManaged()
		Dim csCryptoStream As CryptoStream

		Try

			Select Case Direction

				Case CryptoAction.ActionEncrypt

					csCryptoStream = New CryptoStream(fsOutput, RMCrypto.CreateEncryptor(bytesSalt, bytesScrambleIV), CryptoStreamMode.Write)
				Case Else

					csCryptoStream = New CryptoStream(fsOutput, RMCrypto.CreateDecryptor(bytesSalt, bytesScrambleIV), CryptoStreamMode.Write)
			End Select

			' The loop counts bytes read against the length taken when the file was opened, rather
			' than waiting for Read to return 0.
			While lngTotalRead < lngTotal

				rInt = fsInput.Read(bin, 0, 4096)

				csCryptoStream.Write(bin, 0, rInt)

				lngTotalRead += rInt

			End While

			' Closing the CryptoStream writes the final padded block, or on decryption checks and
			' strips the padding. A wrong password usually fails here with a padding error, and
			' closing it also closes fsOutput.
			csCryptoStream.Close()
			fsInput.Close()
			fsOutput.Close()
		Catch
			' With showMessages False a failure is silent apart from the False result, and the
			' output file may hold partial data.
			If Direction = CryptoAction.ActionDecrypt Then
				If showMessages Then
					AuditTrailAddEvent("File decrypt", "Decryption failure", strInputFile)
					SystemLog("File decryption failure", True)
					MsgBox(Path.GetFileName(strInputFile) + vbNewLine + vbNewLine + "File decryption failed. Check the Audit Trail. " + vbNewLine + vbNewLine + "Potential Solutions: Analyze the file system and verify your Password.")
				End If
			Else
				If showMessages Then
					AuditTrailAddEvent("File encrypt", "Encryption failure", strInputFile)
					SystemLog("File encryption failure", True)
					MsgBox(Path.GetFileName(strInputFile) + vbNewLine + vbNewLine + "File encryption failed. Check the Audit Trail and analyze the file system.")
				End If
			End If
			fsInput.Close()
			fsOutput.Close()
			fsInput = Nothing
			fsOutput = Nothing
			strPasswordHash = Nothing
			Return False

		End Try
		fsInput = Nothing
		fsOutput = Nothing
		strPasswordHash = Nothing
		_Password = Nothing

		Return True

	End Function
	''' <summary>
	''' AES-128 CBC with the module IV and a key built from AesKey: keys shorter than 16 characters
	''' get a fixed suffix, then all are cut to 16, so "abc" becomes "abc0123456789abc". AesKey must
	''' not be Nothing and should be ASCII, so that 16 characters give 16 UTF-8 bytes. Text is
	''' encoded as UTF-16 and the result returned as Base64.
	''' </summary>
	Public Function EncryptAES(ByVal text As String, ByVal AesKey As String) As String

		Dim aes = New AesCryptoServiceProvider()
		aes.BlockSize = 128
		aes.KeySize = 128
		aes.IV = Encoding.UTF8.GetBytes(AesIV)

		If (AesKey.Length < 16) Then
			AesKey = AesKey + "0123456789abcdef"
		End If

		AesKey = Left(AesKey, 16)

		'-- wenn ein Text gelöscht wird, wird NULL übergeben. Encrypt ergibt dann NULL
		If text Is Nothing Then
			Return Nothing
		End If

		aes.Key = Encoding.UTF8.GetBytes(AesKey)
		aes.Mode = CipherMode.CBC
		aes.Padding = PaddingMode.PKCS7

		Dim retBase64 As String

		' UTF-16 gives two bytes per basic character: "Hi" is 4 bytes, PKCS7 pads it to one
		' 16-byte block, and the Base64 result is 24 characters.
		Dim encryptData As Byte() = Encoding.Unicode.GetBytes(text)

		Using enc = aes.CreateEncryptor()
			Dim cipherText = enc.TransformFinalBlock(encryptData, 0, encryptData.Length)
			retBase64 = Convert.ToBase64String(cipherText)
		End Using

		Return retBase64

	End Function
	''' <summary>
	''' Reverses EncryptAES with the same key rule, IV, mode and encodings. Bad Base64, a wrong key
	''' causing a padding error, or a null argument is logged and returns Nothing, so a null text
	''' gives Nothing as in EncryptAES.
	''' </summary>
	Public Function DecryptAES(ByVal text As String, ByVal AesKey As String) As String

		Dim aes = New AesCryptoServiceProvider()


		Try
			aes.BlockSize = 128
			aes.KeySize = 128
			aes.IV = Encoding.UTF8.GetBytes(AesIV)
			If (AesKey.Length < 16) Then
				AesKey = AesKey + "0123456789abcdef"
			End If
			AesKey = Left(AesKey, 16)
			aes.Key = Encoding.UTF8.GetBytes(AesKey)
			aes.Mode = CipherMode.CBC
			aes.Padding = PaddingMode.PKCS7

			Dim decryptData As Byte() = Convert.FromBase64String(text)

			Using dec = aes.CreateDecryptor()
				Dim cipherText = dec.TransformFinalBlock(decryptData, 0, decryptData.Length)
				Return Encoding.Unicode.GetString(cipherText)
			End Using

		Catch ex As Exception
			SystemLog("DecryptAES failed", False)

			Return Nothing
		End Try
	End Function

    ''' <summary>
    ''' String encryption with DES under a key fixed in the constructor; the public
    ''' encryptString/decryptString pair calls the private Encrypt/Decrypt.
    ''' </summary>
    Public Class Security

        Private key As String

        ''' <summary>
        ''' Every instance gets the same key, so text encrypted by one instance decrypts with any
        ''' other.
        ''' </summary>
        Sub New()
            Me.key = "ENCRYPTION_KEY_PLACEHOLDER"

        End Sub

        ''' <summary>
        ''' strText must not be Nothing, because its Length is read outside any Try; a failure
        ''' inside Encrypt returns an empty string.
        ''' </summary>
        Public Function encryptString(ByVal strtext As String) As String

            Dim i As Integer
            i = strtext.Length

            Dim result As String = Encrypt(strtext, key)
            i = result.Length

            Return result

        End Function

        ''' <summary>
        ''' Applies no key, only Hex: 255 gives "FF", and non-whole values are rounded first.
        ''' </summary>
        Public Function encryptStringViaHex(ByVal Number As Double) As String
            Dim result As String = Hex(Number)
            Return result
        End Function

        Public Function decryptString(ByVal strtext As String) As String

            Return Decrypt(strtext, key)

        End Function

        ''' <summary>
        ''' Only the first 8 characters of the key are used, as DES needs an 8-byte key. The UTF-8
        ''' text is encrypted in memory with the provider's default CBC mode and PKCS7 padding.
        ''' Errors are logged and return an empty string.
        ''' </summary>
        Private Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String

            Dim byKey() As Byte = New [Byte](-1) {}
            ' This IV must match Decrypt's byte for byte, and it differs from the one in
            ' Encrypt_2/Decrypt_2, so the two pairs cannot read each other's output.
            Dim IV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
            Try
                byKey = System.Text.Encoding.UTF8.GetBytes(Microsoft.VisualBasic.Left(strEncrKey, 8))

                Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
                Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
                Dim ms As New System.IO.MemoryStream
                Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                ' FlushFinalBlock emits the last padded block; ms.ToArray would lack it otherwise.
                cs.FlushFinalBlock()
                Dim myReturn As String
                myReturn = Convert.ToBase64String(ms.ToArray)

                ' Base64 '/' becomes '-' and Decrypt turns it back; '+' and '=' are left
                ' unchanged.
                myReturn = Replace(myReturn, "/", "-")
                myReturn = Replace(myReturn, "\", "_")

                Return myReturn
            Catch ex As Exception
                SystemLog(ex.Message + " 138", True)
                Return String.Empty
            End Try

        End Function

        Private Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
            Dim byKey() As Byte = New [Byte](-1) {}
            Dim IV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
            ' strText must not be Nothing, since its Length is read before the Try; the array is
            ' replaced by the decoded bytes anyway.
            Dim inputByteArray(strText.Length) As Byte
            Try
                strText = Replace(strText, "-", "/")
                strText = Replace(strText, "_", "\")
                byKey = System.Text.Encoding.UTF8.GetBytes(Microsoft.VisualBasic.Left(sDecrKey, 8))
                Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
                inputByteArray = Convert.FromBase64String(strText)
                Dim ms As New System.IO.MemoryStream
                Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
                Dim myReturn As String
                myReturn = encoding.GetString(ms.ToArray)
                Return myReturn
            Catch ex As Exception
                SystemLog(ex.Message + " 139", True)
                Return String.Empty
            End Try
        End Function

        ''--- no seperate key
        Private Shared Function Encrypt_2(ByVal strText As String, ByVal strEncrKey As String) As String
            ' Same DES scheme as Encrypt but with a different fixed IV and no character
            ' substitution, so plain Base64 is returned.
            Dim byKey() As Byte
            Dim IV As Byte() = {&H12, &H34, &H46, &H78, &H90, &HAB, &HCD, &HEF}
            Try
                byKey = System.Text.Encoding.UTF8.GetBytes(Microsoft.VisualBasic.Left(strEncrKey, 8))
                Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(strText)
                Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
                Dim ms As New System.IO.MemoryStream
                Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                Return Convert.ToBase64String(ms.ToArray)
            Catch ex As Exception
                SystemLog("String encryption: " + ex.Message, True)
                Return String.Empty
            End Try
        End Function

        ''--- no seperate key
        Private Shared Function Decrypt_2(ByVal strText As String, ByVal sDecrKey As String) As String
            ' Reverses Encrypt_2 only; a wrong key or altered text is logged and returns an empty
            ' string.
            Dim byKey() As Byte
            Dim IV As Byte() = {&H12, &H34, &H46, &H78, &H90, &HAB, &HCD, &HEF}
            Dim inputByteArray(strText.Length) As Byte
            Try
                byKey = System.Text.Encoding.UTF8.GetBytes(Microsoft.VisualBasic.Left(sDecrKey, 8))
                Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
                inputByteArray = Convert.FromBase64String(strText)
                Dim ms As New System.IO.MemoryStream
                Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
                Return encoding.GetString(ms.ToArray)
            Catch ex As Exception
                SystemLog("String encryption: " + ex.Message, True)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Gets the Windows short form of longpath through GetShortPathNameW into a 256-character
        ''' buffer. The API result is not checked, so a failed call, for example on a path that does
        ''' not exist, writes nothing and an empty string is returned.
        ''' </summary>
        Public Shared Function ShortPath(ByVal longpath As String) As String

            Dim longpath2 As String
            Dim shortPathBuilder As System.Text.StringBuilder
            Dim returnShortPath As String
            longpath2 = longpath
            shortPathBuilder = New System.Text.StringBuilder(256)
            GetShortPathName(longpath2, shortPathBuilder, 255)
            returnShortPath = shortPathBuilder.ToString

            Return returnShortPath

        End Function

        ''' <summary>
        ''' Only Base64 of the text's bytes in Encoding.Default, with no key: "AB" gives "QUI=", and
        ''' decoding with the same encoding restores it.
        ''' </summary>
        Public Shared Function Encrypt_3(ByVal cText As String) As String

            Dim objB() As Byte = System.Text.Encoding.Default.GetBytes(cText)
            Encrypt_3 = Convert.ToBase64String(objB)

        End Function

        ''' <summary>
        ''' Declared Unicode with the W entry point, so strings pass as UTF-16 and bufferSize is
        ''' counted in characters.
        ''' </summary>
        Public Declare Unicode Function GetShortPathName Lib "kernel32.dll" Alias "GetShortPathNameW" (ByVal longPath As String, ByVal ShortPath As System.Text.StringBuilder, ByVal bufferSize As Integer) As Integer

    End Class

End Module
