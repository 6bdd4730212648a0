Imports System.Windows.Forms
Imports ISDS.ISDS_Info
Imports ISDS.ISDS_Service
Imports System.Net
Imports System
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

''' <summary>
''' Each public method builds its own web service proxy inside Using, gives it the same user agent,
''' redirect, pre-authentication, default proxy and Credentials, and passes the proxy's own Url
''' through SetURL, so the test flag from the constructor reaches every call.
''' </summary>
Public Class ISDS
    Public Property Credentials As NetworkCredential = Nothing
    Public Property ISDS_ID As String
    ''' <summary>
    ''' Sent as the User-Agent of each request; a change takes effect for methods called after it.
    ''' </summary>
    Public Property ISDS_UserAgent As String = "PelvoVex-ISDS"
    Private _Test As Boolean = False

#Region "Nastavení URL"

    ''' <summary>
    ''' When _Test is set, every occurrence of "mojedatovaschranka" in the address becomes "czebox"
    ''' and the rest of the address is kept; otherwise the address comes back unchanged.
    ''' </summary>
    Private Function SetURL(p_URL As String) As String
        If _Test Then
            Return p_URL.Replace("mojedatovaschranka", "czebox")
        Else
            Return p_URL
        End If
    End Function

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Only stores the login and the test flag; nothing reaches the service until a method runs, so
    ''' wrong credentials first show up on that call.
    ''' </summary>
    Public Sub New(ByVal p_Login As String, ByVal p_Password As String, Optional p_Test As Boolean = False)
        Credentials = New System.Net.NetworkCredential(p_Login, p_Password)
        _Test = p_Test
    End Sub

#End Region

    ''' <summary>
    ''' Joins first, middle and last name with single spaces and skips parts that are Nothing: first
    ''' "A", no middle, last "C" gives "A C"; all three Nothing gives "".
    ''' </summary>
    Public Function ISDS_Get_User() As String
        Dim v_Answer As String
        Using v_DataBoxAccess As New ISDS_Access.DataBoxAccess
            With v_DataBoxAccess
                .UserAgent = ISDS_UserAgent
                .AllowAutoRedirect = True
                .PreAuthenticate = True
                .Proxy = WebRequest.DefaultWebProxy
                .Credentials = Credentials
                .Url = SetURL(.Url)
                Dim v_UserInfo = .GetUserInfoFromLogin(New ISDS_Access.tDummyInput)
                If Not IsNothing(v_UserInfo.dbUserInfo.pnFirstName) Then
                    v_Answer = v_UserInfo.dbUserInfo.pnFirstName
                Else
                    v_Answer = ""
                End If
                If Not IsNothing(v_UserInfo.dbUserInfo.pnMiddleName) Then
                    ' IIf adds the separator only when something is already collected, so a
                    ' missing first name leaves no leading space.
                    v_Answer += IIf(v_Answer = "", "", " ") + v_UserInfo.dbUserInfo.pnMiddleName
                End If
                If Not IsNothing(v_UserInfo.dbUserInfo.pnLastName) Then
                    v_Answer += IIf(v_Answer = "", "", " ") + v_UserInfo.dbUserInfo.pnLastName
                End If
            End With
        End Using
        Return v_Answer
    End Function

    ''' <summary>
    ''' Sends one file as the main attachment and returns the service status code. "0000" is the
    ''' only code for which p_ResultID is written. Any exception from CreateMessage is shown in a
    ''' message box and turned into "9999".
    ''' </summary>
    Public Function ISDS_Send_Message(p_DataBoxId As String, p_Annotation As String, p_FileData As String, p_FileType As String, p_FileDescr As String, ByRef p_ResultID As String) As String
        Using v_ISDS As New dmOperationsWebService
            With v_ISDS
                .UserAgent = ISDS_UserAgent
                .AllowAutoRedirect = True
                .PreAuthenticate = True
                .Proxy = WebRequest.DefaultWebProxy
                .Credentials = Credentials
                .Url = SetURL(.Url)
                ' 200000 ms is 200 seconds, twice the proxy's 100-second default.
                .Timeout = 200000
            End With

            Dim v_Envelope As New tMessageCreateInputDmEnvelope
            With v_Envelope
                .dbIDRecipient = p_DataBoxId
                .dmAnnotation = p_Annotation
                .dmLegalTitleLaw = ""
                .dmLegalTitlePar = ""
                .dmLegalTitlePoint = ""
                .dmLegalTitleSect = ""
                .dmLegalTitleYear = ""
                .dmRecipientIdent = ""
                .dmRecipientOrgUnit = ""
                .dmRecipientOrgUnitNum = ""
                .dmRecipientRefNumber = ""
                .dmSenderOrgUnit = ""
                .dmSenderOrgUnitNum = ""
                .dmSenderRefNumber = ""
                .dmSenderIdent = ""
                .dmToHands = ""
            End With

            Dim v_File As New tFilesArrayDmFile
            With v_File
                .dmFileMetaType = tFilesArrayDmFileDmFileMetaType.main
                .dmMimeType = p_FileType
                .dmFileDescr = p_FileDescr
                ' The whole file is read into memory here, outside the Try, so a missing or locked
                ' file raises its exception to the caller instead of giving "9999".
                .Item = File.ReadAllBytes(p_FileData)
            End With

            Dim v_MessageCreateInput As New tMessageCreateInput
            v_MessageCreateInput.dmEnvelope = v_Envelope
            v_MessageCreateInput.dmFiles = New tFilesArrayDmFile() {v_File}

            Dim v_MessageCreateOutput As tMessageCreateOutput = Nothing
            Try
                v_MessageCreateOutput = v_ISDS.CreateMessage(v_MessageCreateInput)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Odeslání přes datovou schránku", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return "9999"
            End Try

            Dim v_tStatus = v_MessageCreateOutput.dmStatus
            ' On any other code p_ResultID keeps whatever the caller passed in, so the returned
            ' code must be tested before the ID is used, as Program does.
            If v_tStatus.dmStatusCode = "0000" Then
                p_ResultID = v_MessageCreateOutput.dmID
            End If
            Return v_tStatus.dmStatusCode
        End Using
    End Function


    ''' <summary>
    ''' Calls the full overload with the MIME type fixed to "application/xml"; Program uses this one
    ''' and passes the file name as description.
    ''' </summary>
    Public Function ISDS_Send_Message(p_DataBoxId As String, p_Annotation As String, p_FileData As String, p_FileDescr As String, ByRef p_ResultID As String) As String
        Return ISDS_Send_Message(p_DataBoxId, p_Annotation, p_FileData, "application/xml", p_FileDescr, p_ResultID)
    End Function


#Region "Načtení příchozí zprávy ze schránky"

    ''' <summary>
    ''' Lists the received messages of the logged-in box and returns the dmID of the first whose
    ''' annotation ends with p_OriginID followed by "]"; an annotation ending in "[123]" matches
    ''' "123" and also "23". A 401 reply gives the marker "**** Error *****", while any other
    ''' WebException, or no match, gives Nothing.
    ''' </summary>
    Private Function Get_ID(p_OriginID As String) As String
        Using v_IService As New dmInfoWebService
            With v_IService
                .UserAgent = ISDS_UserAgent
                .AllowAutoRedirect = True
                .PreAuthenticate = True
                .Proxy = WebRequest.DefaultWebProxy
                .Credentials = Credentials
                .Url = SetURL(.Url)
            End With

            Dim v_ListInput As New tListOfFReceivedInput

            Try
                Dim v_ListOutput = v_IService.GetListOfReceivedMessages(v_ListInput)
                ' Each level is checked for Nothing before the loop, so a reply without records
                ' ends in Nothing rather than an exception.
                If Not IsNothing(v_ListOutput) AndAlso
                    Not IsNothing(v_ListOutput.dmRecords) AndAlso
                    Not IsNothing(v_ListOutput.dmRecords.dmRecord) Then
                    For Each v_Rec As tRecord In v_ListOutput.dmRecords.dmRecord
                        If v_Rec.dmAnnotation.EndsWith(p_OriginID + "]") Then
                            Return v_Rec.dmID
                        End If
                    Next
                End If
            Catch ex As System.Net.WebException
                ' Response is Nothing when no HTTP reply arrived, for example on a timeout; that
                ' case falls through to Nothing.
                If ex.Response IsNot Nothing AndAlso DirectCast(ex.Response, System.Net.HttpWebResponse).StatusCode = HttpStatusCode.Unauthorized Then
                    Return "**** Error *****"
                End If
            End Try

            Return Nothing
        End Using
    End Function

    ''' <summary>
    ''' Downloads message p_Id and decodes its first file as UTF-8 text; the reply must hold at
    ''' least one file, and later files are ignored.
    ''' </summary>
    Public Function ISDS_GET_Message(p_Id As String) As String
        Using v_ISDS As New dmOperationsWebService
            With v_ISDS
                .UserAgent = ISDS_UserAgent
                .AllowAutoRedirect = True
                .PreAuthenticate = True
                .Proxy = WebRequest.DefaultWebProxy
                .Credentials = Credentials
                .Url = SetURL(.Url)
            End With

            Dim v_GetInput As New tIDMessInput
            v_GetInput.dmID = p_Id
            Dim v_GetOutput = v_ISDS.MessageDownload(v_GetInput)
            Return System.Text.Encoding.UTF8.GetString(DirectCast(v_GetOutput.dmReturnedMessage.dmDm.dmFiles(0).Item, Byte()))
        End Using
    End Function


    ''' <summary>
    ''' Three outcomes: Nothing when no received message matches, the marker string when the login
    ''' was refused, otherwise the first file's text. Callers tell the marker apart only by
    ''' comparing the string.
    ''' </summary>
    Public Function ISDS_Get_CSSZ_Result(p_OriginID As String) As String
        Dim v_ID = Get_ID(p_OriginID)
        If IsNothing(v_ID) Then Return Nothing
        If v_ID = "**** Error *****" Then Return v_ID
        Return ISDS_GET_Message(v_ID)
    End Function


    ''' <summary>
    ''' Returns the service reply as is, with no status check; this one fetches a received message,
    ''' and ISDS_Get_SentMessage fetches a sent one.
    ''' </summary>
    Public Function ISDS_Get_SignedMessage(p_Id As String) As tSignedMessDownOutput
        Using v_ISDS As New dmOperationsWebService
            With v_ISDS
                .UserAgent = ISDS_UserAgent
                .AllowAutoRedirect = True
                .PreAuthenticate = True
                .Proxy = WebRequest.DefaultWebProxy
                .Credentials = Credentials
                .Url = SetURL(.Url)
            End With

            Dim v_GetInput As New tIDMessInput
            v_GetInput.dmID = p_Id
            Return v_ISDS.SignedMessageDownload(v_GetInput)
        End Using
    End Function

    ''' <summary>
    ''' Program calls it with the dmID from ISDS_Send_Message and reads dmSignature and dmStatus
    ''' from the reply.
    ''' </summary>
    Public Function ISDS_Get_SentMessage(p_Id As String) As tSignedMessDownOutput
        Using v_ISDS As New dmOperationsWebService
            With v_ISDS
                .UserAgent = ISDS_UserAgent
                .AllowAutoRedirect = True
                .PreAuthenticate = True
                .Proxy = WebRequest.DefaultWebProxy
                .Credentials = Credentials
                .Url = SetURL(.Url)
            End With

            Dim v_GetInput As New tIDMessInput
            v_GetInput.dmID = p_Id
            Return v_ISDS.SignedSentMessageDownload(v_GetInput)
        End Using
    End Function

#End Region

End Class
''' <summary>
''' Encrypts text with Rijndael in CBC mode and returns Base64. The key comes from
''' Rfc2898DeriveBytes over a fixed passphrase with p_SKey as salt, and p_VKey is the initial
''' vector. Only an instance built from the same two strings decrypts the result.
''' </summary>
Public Class Crypt
    Dim g_VKey As String
    Dim g_SKey As String
    Dim g_Hash As String

    Public Sub New(p_SKey As String, p_VKey As String)
        g_SKey = p_SKey
        ' The suffix makes the vector at least 16 characters, and Substring cuts it to exactly 16:
        ' "abc" keeps its 3 characters plus the first 13 of the suffix. ASCII gives one byte per
        ' character, writing "?" for non-ASCII ones, so the vector is always the 16 bytes a
        ' 128-bit block needs.
        g_VKey = (p_VKey & "1234567890+ěščřž").Substring(0, 16)
        ' Password of the key derivation, the same in Encrypt and Decrypt.
        g_Hash = "CHANGE_ME_PASSPHRASE"
    End Sub

    Public Function Encrypt(ByVal p_Text As String) As String

        ' Get the bytes of the string
        Dim Bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(p_Text)
        ' Rfc2898DeriveBytes rejects a salt shorter than 8 bytes, so p_SKey needs at least 8
        ' characters.
        Dim SBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(g_SKey)
        Dim InitialVector() As Byte = System.Text.Encoding.ASCII.GetBytes(g_VKey)
        Dim pdb As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(g_Hash, SBytes)

        Dim v_RijndaelManaged As RijndaelManaged = New System.Security.Cryptography.RijndaelManaged()
        v_RijndaelManaged.Mode = System.Security.Cryptography.CipherMode.CBC
        ' Zero padding fills the last block with zero bytes: 5 bytes of UTF-8 become one 16-byte
        ' block, which is 24 characters of Base64.
        v_RijndaelManaged.Padding = PaddingMode.Zeros
        ' 32 bytes select a 256-bit key; Decrypt takes the same first 32 bytes from an identically
        ' built generator.
        Dim EncryptionKey = pdb.GetBytes(32)

        Dim Encryptor As ICryptoTransform = v_RijndaelManaged.CreateEncryptor(EncryptionKey, InitialVector)
        Dim encBytes() As Byte
        Using encStream As New MemoryStream
            Using cs As New CryptoStream(encStream, Encryptor, CryptoStreamMode.Write)
                cs.Write(Bytes, 0, Bytes.Length)
                ' FlushFinalBlock writes the padded last block, so ToArray right after it holds
                ' the whole cipher text.
                cs.FlushFinalBlock()
                encBytes = encStream.ToArray()
                cs.Close()
            End Using
        End Using

        Return Convert.ToBase64String(encBytes)
    End Function

    Public Function Decrypt(ByVal p_Text As String) As String
        ' Get the bytes of the string
        Dim Bytes() As Byte = Convert.FromBase64String(p_Text)
        Dim SBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(g_SKey)
        Dim InitialVector() As Byte = System.Text.Encoding.ASCII.GetBytes(g_VKey)
        Dim pdb As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(g_Hash, SBytes)

        Dim EncryptionKey = pdb.GetBytes(32)

        Dim v_RijndaelManaged As RijndaelManaged = New System.Security.Cryptography.RijndaelManaged()
        v_RijndaelManaged.Mode = System.Security.Cryptography.CipherMode.CBC
        v_RijndaelManaged.Padding = PaddingMode.Zeros
        Dim Decryptor As ICryptoTransform = v_RijndaelManaged.CreateDecryptor(EncryptionKey, InitialVector)
        Dim memstr As MemoryStream = New MemoryStream(Bytes)
        Dim crystr As New CryptoStream(memstr, Decryptor, CryptoStreamMode.Read)
        ' VB sizes the array by its upper bound, giving Bytes.Length + 1 slots; with zero padding
        ' the plain text is never longer than the cipher text.
        Dim plaintext(Bytes.Length) As Byte

        Dim readBytes As Integer
        readBytes = crystr.Read(plaintext, 0, plaintext.Length)
        memstr.Close()
        crystr.Close()

        ' Only the bytes read are text; the zero padding of the last block is trimmed.
        Return Text.Encoding.UTF8.GetString(plaintext, 0, readBytes).TrimEnd(ChrW(0))


    End Function
End Class
