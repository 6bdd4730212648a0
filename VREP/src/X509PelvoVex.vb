Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Public Class X509PelvoVex

	'''---------------------------------------------------------------------
	''' Function     :GetMD5
	''' Inputs       :above string
	''' Returns      :MD5 Hash String 32 Character
	''' Purpose      :This function  used to get MD5 hash Of given string key
	'''---------------------------------------------------------------------
	Public Function GetMD5(ByVal pcInString As String) As String

		' Create a new instance of the MD5 object.
		Dim md5Hasher = MD5.Create()

		' Convert the input string to a byte array and compute the hash.
		Dim data() As Byte = _
				md5Hasher.ComputeHash(System.Text.Encoding.[Default].GetBytes(pcInString))

		' Create a new Stringbuilder to collect the bytes
		' and create a string.
		Dim sBuilder As New StringBuilder()

		' Loop through each byte of the hashed data 
		' and format each one as a hexadecimal string.
		Dim index As Integer
		' The bytes come from Encoding.Default, the ANSI code page of the system, so the same text
		' can hash differently elsewhere. Lowercase hex, 2 chars per byte, 16 bytes give 32 chars.
		For index = 0 To data.Length - 1
			sBuilder.Append(data(index).ToString("x2"))
		Next index

		' Return the hexadecimal string.
		Return sBuilder.ToString()

	End Function 'GetMD5

	'''---------------------------------------------------------------------
	''' Function     :GetMD5File
	''' Inputs       :file path
	''' Returns      :MD5 Hash String 32 Character
	''' Purpose      :This function  used to get MD5 hash Of given file
	'''---------------------------------------------------------------------
	Private Function GetMD5File(ByVal pcInputFile As String) As String

		' Create an instance of Md5 provider to generate data hash
		Dim Md5Hash As MD5 = MD5.Create()

		' Calculate hash and get its value as array of bytes 
		Dim arrHash() As Byte = Md5Hash.ComputeHash(System.IO.File.ReadAllBytes(pcInputFile))

		' sBuilder will hold hash value in hex format, converting array of bytes
		' returned by md5 provider to string
		Dim sBuilder As New StringBuilder()

		Dim i As Integer
		' The whole file is read into memory before hashing.
		For i = 0 To arrHash.Length - 1
			'bytes to hex
			sBuilder.Append(arrHash(i).ToString("x2"))
		Next i

		' Return the hexadecimal string.
		Return sBuilder.ToString()

	End Function

	'''---------------------------------------------------------------------
	''' FIS Subroutine PODPIS_PORTAL (certifikat ,data k podepisani) return podepsany root string 
	'''---------------------------------------------------------------------
	''' Date & Time: 28/07/2014 16:20
	''' Parameters :
	'''    poCertifikaty -  Vstupni certifikat
	'''    pcPodepisovanaData - Data, ktera se maji podepisovat ( je nutno mit v promenne pred pouzitim funkce )
	''' Returns    : Base64 podepsanych dat
	''' ===============================================================================
	Public Function PODPIS_PORTAL_ZP(
										ByVal poCertifikaty As X509Certificate2,
										ByRef pcPodepisovanaData As String) As String

		'==== NASTAVENI BINARNI PROMENNE NA PREDANA DATA =========
		Dim vtext As New UTF8Encoding()
		' The UTF-8 bytes are what gets signed, so a verifier must encode the text the same way.
		Dim oByteData() As Byte = vtext.GetBytes(pcPodepisovanaData)
		'==== PODPIS=ENV
		Dim PodpisDat = New ContentInfo(New Oid("1.2.840.113549.1.7.2"),
										oByteData)

		' True makes the signature detached: the data is not embedded and must reach the verifier
		' on its own.
		Dim SignedDat = New SignedCms(PodpisDat, True)

		' The certificate needs an accessible private key.
		Dim Podepisovatel = New CmsSigner(SubjectIdentifierType.IssuerAndSerialNumber, poCertifikaty)

		' No certificate goes into the signature, so the verifier must already hold the signer's
		' certificate.
		Podepisovatel.IncludeOption = X509IncludeOption.None

		' False allows Windows to prompt the user, e.g. for a PIN, while signing.
		SignedDat.ComputeSignature(Podepisovatel, False)
		' Base64 with a line break every 76 characters.
		Return Convert.ToBase64String(SignedDat.Encode(), System.Base64FormattingOptions.InsertLineBreaks)

	End Function

End Class
