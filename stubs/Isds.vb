' Stand-in for the Czech data-box service ISDS (ws1.mojedatovaschranka.cz and its test twin
' ws1.czebox.cz): SOAP 1.1, document/literal, in the namespace of the generated clients, with Basic
' authentication against the logins the stand-in is started with. It keeps the messages sent to the
' boxes it knows, and answers a form sent to a CSSZ box as the CSSZ would: with a message back to the
' sender whose annotation ends with "[<dmID of the form>]" and whose file is the GovTalk answer.
Imports System.Security.Cryptography.Pkcs

''' <summary>
''' Handle authenticates each call against the logins added by AddLogin at start-up, then dispatches
''' on the SOAP body's first element. CreateMessage stores each message in g_Messages under the next
''' number from g_LastId. For a CSSZ box, AnswerAsCssz adds the reply at once under a further
''' number. The list and the counter are therefore touched only inside the SyncLock on g_Messages.
''' </summary>
Public Module Isds
    Private Const V20 As String = "http://isds.czechpoint.cz/v20"
    Private Const GOV As String = "http://www.govtalk.gov.uk/CM/envelope"

    Private Class Login
        Public Password As String
        Public BoxId As String
        Public UserName As String
    End Class

    Private Class DmFile
        Public Descr, MimeType, MetaType As String
        Public Content As Byte()
    End Class

    Private Class Message
        Public Id, Sender, Recipient, Annotation As String
        Public Delivered As Date
        Public Files As New List(Of DmFile)
    End Class

    Private ReadOnly g_Logins As New Dictionary(Of String, Login)
    ' The public boxes the program sends to: the insurers and the CSSZ (with its test box).
    Private ReadOnly g_Boxes As New Dictionary(Of String, String) From {
        {"i48ae3q", "Všeobecná zdravotní pojišťovna"}, {"p3aaext", "Vojenská zdravotní pojišťovna"},
        {"mk5ab8i", "Česká průmyslová zdravotní pojišťovna"}, {"q9iadw9", "Oborová zdravotní pojišťovna"},
        {"5kpadkp", "Zaměstnanecká pojišťovna Škoda"}, {"9swaix3", "Zdravotní pojišťovna ministerstva vnitra"},
        {"edyadmh", "Revírní bratrská pokladna"}, {"5ffu6xk", "Česká správa sociálního zabezpečení"},
        {"9tsaf6s", "Česká správa sociálního zabezpečení - test"}}
    Private ReadOnly g_CsszBoxes() As String = {"5ffu6xk", "9tsaf6s"}
    Private ReadOnly g_Messages As New List(Of Message)
    Private g_LastId As Integer = 1000

    ''' <summary>p_Spec is "login:password:box id:user name".</summary>
    Public Sub AddLogin(p_Spec As String)
        Dim aSpec() As String = p_Spec.Split(":"c)
        g_Logins(aSpec(0)) = New Login With {.Password = aSpec(1), .BoxId = aSpec(2), .UserName = aSpec(3)}
        g_Boxes(aSpec(2)) = aSpec(3)
    End Sub

    Public Function Handle(p_Req As Request) As Response
        Dim oLogin As Login = Authenticate(p_Req.Header("Authorization"))
        If oLogin Is Nothing Then
            Dim oDenied As New Response(401, "text/plain", "Unauthorized")
            oDenied.Headers("WWW-Authenticate") = "Basic realm=""ISDS"""
            Return oDenied
        End If
        Dim oDoc As New XmlDocument
        oDoc.LoadXml(p_Req.Text)
        Dim oOp As XmlElement = oDoc.SelectSingleNode("//*[local-name()='Body']/*")
        Dim cAnswer As String
        SyncLock g_Messages
            Select Case oOp.LocalName
                Case "GetUserInfoFromLogin"
                    Dim aName() As String = oLogin.UserName.Split(New Char() {" "c}, 2)
                    cAnswer = "<dbUserInfo><pnFirstName>" & Esc(aName(0)) & "</pnFirstName>" &
                              If(aName.Length > 1, "<pnLastName>" & Esc(aName(1)) & "</pnLastName>", "") & "</dbUserInfo>" &
                              "<dbStatus><dbStatusCode>0000</dbStatusCode><dbStatusMessage>Provedeno úspěšně.</dbStatusMessage></dbStatus>"
                Case "CreateMessage"
                    cAnswer = CreateMessage(oLogin, oOp)
                ' The request's filter and paging elements are ignored, so every message ever sent
                ' to this box is listed, each with only dmID, sender id and annotation. The real
                ' service limits the list by its time range and dmLimit and returns fuller
                ' records.
                Case "GetListOfReceivedMessages"
                    cAnswer = "<dmRecords>"
                    For Each oMsg In g_Messages.FindAll(Function(m) m.Recipient = oLogin.BoxId)
                        cAnswer &= "<dmRecord><dmID>" & oMsg.Id & "</dmID><dbIDSender>" & oMsg.Sender & "</dbIDSender><dmAnnotation>" & Esc(oMsg.Annotation) & "</dmAnnotation></dmRecord>"
                    Next
                    cAnswer &= "</dmRecords>" & Status("0000", "Provedeno úspěšně.")
                Case "MessageDownload", "SignedMessageDownload", "SignedSentMessageDownload"
                    Dim cId As String = Child(oOp, "dmID")
                    Dim oMsg As Message = g_Messages.Find(Function(m) m.Id = cId AndAlso
                        If(oOp.LocalName = "SignedSentMessageDownload", m.Sender, m.Recipient) = oLogin.BoxId)
                    If oMsg Is Nothing Then
                        cAnswer = Status("1219", "Zpráva neexistuje nebo není v této schránce.")
                    ElseIf oOp.LocalName = "MessageDownload" Then
                        cAnswer = "<dmReturnedMessage>" & MessageXml(oMsg, "") & "</dmReturnedMessage>" & Status("0000", "Provedeno úspěšně.")
                    Else
                        cAnswer = "<dmSignature>" & Convert.ToBase64String(Sign(oMsg)) & "</dmSignature>" & Status("0000", "Provedeno úspěšně.")
                    End If
                Case Else
                    Return New Response(500, "text/xml", "unknown operation " & oOp.LocalName)
            End Select
        End SyncLock
        Return New Response(200, "text/xml; charset=utf-8",
            "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            "<" & oOp.LocalName & "Response xmlns=""" & V20 & """>" & cAnswer & "</" & oOp.LocalName & "Response></soap:Body></soap:Envelope>")
    End Function

    Private Function Authenticate(p_Header As String) As Login
        If Not p_Header.StartsWith("Basic ") Then Return Nothing
        Dim aUser() As String = Encoding.UTF8.GetString(Convert.FromBase64String(p_Header.Substring(6))).Split(New Char() {":"c}, 2)
        If aUser.Length = 2 AndAlso g_Logins.ContainsKey(aUser(0)) AndAlso g_Logins(aUser(0)).Password = aUser(1) Then Return g_Logins(aUser(0))
        Return Nothing
    End Function

    Private Function CreateMessage(p_Login As Login, p_Op As XmlElement) As String
        Dim cRecipient As String = Child(p_Op, "dbIDRecipient")
        If Not g_Boxes.ContainsKey(cRecipient) Then Return Status("1214", "Schránka příjemce " & cRecipient & " neexistuje.")
        g_LastId += 1
        Dim oMsg As New Message With {.Id = g_LastId.ToString(), .Sender = p_Login.BoxId, .Recipient = cRecipient,
                                      .Annotation = Child(p_Op, "dmAnnotation"), .Delivered = Now}
        For Each oFile As XmlElement In p_Op.SelectNodes(".//*[local-name()='dmFile']")
            oMsg.Files.Add(New DmFile With {.Descr = oFile.GetAttribute("dmFileDescr"), .MimeType = oFile.GetAttribute("dmMimeType"),
                                            .MetaType = oFile.GetAttribute("dmFileMetaType"), .Content = Convert.FromBase64String(Child(oFile, "dmEncodedContent"))})
        Next
        g_Messages.Add(oMsg)
        Console.WriteLine("  message " & oMsg.Id & " from " & oMsg.Sender & " to " & cRecipient & ": " & oMsg.Annotation.Replace(vbCrLf, " / ") & " [" &
                          String.Join(", ", oMsg.Files.ConvertAll(Function(f) f.Descr & " " & f.MimeType & " " & f.Content.Length & " B").ToArray()) & "]")
        If Array.IndexOf(g_CsszBoxes, cRecipient) >= 0 Then AnswerAsCssz(oMsg)
        Return "<dmID>" & oMsg.Id & "</dmID>" & Status("0000", "Zpráva byla úspěšně odeslána.")
    End Function

    ''' <summary>The CSSZ's answer to a form: a GovTalk message, with GovTalkErrors when the file is
    ''' no CSSZ form.</summary>
    Private Sub AnswerAsCssz(p_Form As Message)
        Dim cErrorText As String = Cssz.Check(p_Form.Files(0).Content)
        Dim cClass As String = "CSSZ"
        Try
            Dim oForm As New XmlDocument
            oForm.LoadXml(Encoding.UTF8.GetString(p_Form.Files(0).Content))
            cClass = Cssz.FormClass(oForm.DocumentElement.LocalName)
        Catch ex As XmlException
        End Try
        Dim cResult As String = "<ProcessingResult><Status>OK</Status></ProcessingResult>"
        Dim cErrors As String = ""
        If cErrorText <> "" Then
            cErrors = "<GovTalkErrors><Error><RaisedBy>Application</RaisedBy><Number>3001</Number><Type>business</Type><Text>" & Esc(cErrorText) & "</Text></Error></GovTalkErrors>"
            cResult = "<ProcessingResult><Status>ERROR</Status><Error><Text>" & Esc(cErrorText) & "</Text></Error></ProcessingResult>"
        End If
        Dim cAnswer As String = "<?xml version=""1.0"" encoding=""utf-8""?><GovTalkMessage xmlns=""" & GOV & """><EnvelopeVersion>2.0</EnvelopeVersion><Header><MessageDetails>" &
            "<Class>" & cClass & "</Class><Qualifier>response</Qualifier><Function>submit</Function><CorrelationID>" & p_Form.Id & "</CorrelationID>" &
            "<GatewayTimestamp>" & Now.ToString("s") & "</GatewayTimestamp></MessageDetails></Header><GovTalkDetails><Keys><Key /></Keys>" & cErrors & "</GovTalkDetails>" &
            "<Body><Message xmlns=""http://www.cssz.cz/XMLSchema/envelope""><Body>" & cResult & "</Body></Message></Body></GovTalkMessage>"
        g_LastId += 1
        Dim oAnswer As New Message With {.Id = g_LastId.ToString(), .Sender = p_Form.Recipient, .Recipient = p_Form.Sender,
                                         .Annotation = "Výsledek zpracování podání [" & p_Form.Id & "]", .Delivered = Now}
        oAnswer.Files.Add(New DmFile With {.Descr = "odpoved.xml", .MimeType = "application/xml", .MetaType = "main", .Content = Encoding.UTF8.GetBytes(cAnswer)})
        g_Messages.Add(oAnswer)
    End Sub

    Private Function MessageXml(p_Msg As Message, p As String) As String
        Dim cXml As String = "<" & p & "dmDm><" & p & "dmID>" & p_Msg.Id & "</" & p & "dmID>" &
            "<" & p & "dbIDSender>" & p_Msg.Sender & "</" & p & "dbIDSender><" & p & "dmSender>" & Esc(g_Boxes(p_Msg.Sender)) & "</" & p & "dmSender>" &
            "<" & p & "dbIDRecipient>" & p_Msg.Recipient & "</" & p & "dbIDRecipient><" & p & "dmRecipient>" & Esc(g_Boxes(p_Msg.Recipient)) & "</" & p & "dmRecipient>" &
            "<" & p & "dmAnnotation>" & Esc(p_Msg.Annotation) & "</" & p & "dmAnnotation><" & p & "dmFiles>"
        For Each oFile In p_Msg.Files
            cXml &= "<" & p & "dmFile dmMimeType=""" & Esc(oFile.MimeType) & """ dmFileMetaType=""" & Esc(oFile.MetaType) & """ dmFileDescr=""" & Esc(oFile.Descr) & """>" &
                    "<" & p & "dmEncodedContent>" & Convert.ToBase64String(oFile.Content) & "</" & p & "dmEncodedContent></" & p & "dmFile>"
        Next
        Return cXml & "</" & p & "dmFiles></" & p & "dmDm><" & p & "dmDeliveryTime>" & p_Msg.Delivered.ToString("s") & "</" & p & "dmDeliveryTime>" &
            "<" & p & "dmAcceptanceTime>" & p_Msg.Delivered.ToString("s") & "</" & p & "dmAcceptanceTime><" & p & "dmMessageStatus>4</" & p & "dmMessageStatus>"
    End Function

    ''' <summary>The message as the service signs it: a CMS SignedData whose content is the message
    ''' as XML with its root declaring xmlns:q.</summary>
    Private Function Sign(p_Msg As Message) As Byte()
        Dim cXml As String = "<?xml version=""1.0"" encoding=""utf-8""?><q:MessageDownloadResponse xmlns:q=""" & V20 & """><q:dmReturnedMessage>" &
                             MessageXml(p_Msg, "q:") & "</q:dmReturnedMessage></q:MessageDownloadResponse>"
        Dim oCms As New SignedCms(New ContentInfo(Encoding.UTF8.GetBytes(cXml)), False)
        oCms.ComputeSignature(New CmsSigner(LoadPfx("isds.pfx")), True)
        Return oCms.Encode()
    End Function

    Private Function Status(p_Code As String, p_Text As String) As String
        Return "<dmStatus><dmStatusCode>" & p_Code & "</dmStatusCode><dmStatusMessage>" & Esc(p_Text) & "</dmStatusMessage></dmStatus>"
    End Function

    Private Function Child(p_Node As XmlNode, p_Name As String) As String
        Dim oNode As XmlNode = p_Node.SelectSingleNode(".//*[local-name()='" & p_Name & "']")
        Return If(oNode Is Nothing, "", oNode.InnerText)
    End Function

    Private Function Esc(p_Text As String) As String
        Return Security.SecurityElement.Escape(If(p_Text, ""))
    End Function

End Module
