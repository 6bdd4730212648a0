' Stand-in for the health insurers' portals at the addresses in frmSend.ZP. VZP and the others
' (PORTALY.VZP, PORTALY.OSTATNI): the portal's signing certificate (portal_sign.pem,
' /signcertificate), the Komunikace request (kom_brana.phtml, the VZP address) whose PKCS#7 signature
' is checked against the registered user's certificate (user.pfx) and which is answered by a
' Komunikace document signed with the portal's key (portal.pfx): the protocol PROTOKOL.HTM, or an
' error; barcode.phtml?txt= draws the submission's id as a PNG. ZPMV (PORTALY.ZPMV): the ekomunikace
' session login (pin and MD5 password, accounts given with --zpmv pin:password:icz:ico) and the upload
' of a batch, answered with statuscode 100 and an idpodani, or another statuscode and its statusline.
Imports System.Drawing
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions

''' <summary>
''' Handle routes by host and path. The ZPMV host goes to Zpmv, and POSTs to the other portals go to
''' Komunikace. Komunikace verifies the request's detached signature and then builds the protocol or
''' error, which Answer signs with the portal key. g_LastId numbers the submissions of both kinds.
''' </summary>
Public Module Portals
    Private ReadOnly g_Latin2 As Encoding = Encoding.GetEncoding("iso-8859-2")
    Private ReadOnly g_Zpmv As New Dictionary(Of String, String())
    Private ReadOnly g_Sessions As New Dictionary(Of String, String)
    Private g_LastId As Integer = 5000

    ''' <summary>p_Spec is "pin:password:icz:ico".</summary>
    Public Sub AddZpmv(p_Spec As String)
        Dim aSpec() As String = p_Spec.Split(":"c)
        g_Zpmv(aSpec(0)) = aSpec
    End Sub

    Public Function Handle(p_Req As Request) As Response
        Dim cPath As String = p_Req.Path.ToLowerInvariant()
        If p_Req.Host = "eforms.zpmvcr.cz" Then Return Zpmv(p_Req.Text)
        If cPath.EndsWith("portal_sign.pem") OrElse cPath.EndsWith("/signcertificate") Then
            Return New Response(200, "application/x-pem-file", "-----BEGIN CERTIFICATE-----" & vbLf &
                Convert.ToBase64String(LoadPfx("portal.pfx").Export(X509ContentType.Cert), Base64FormattingOptions.InsertLineBreaks) & vbLf & "-----END CERTIFICATE-----" & vbLf)
        End If
        If cPath.EndsWith("barcode.phtml") Then Return New Response(200, "image/png", Barcode(Web.HttpUtility.ParseQueryString(p_Req.Query).Get("txt")))
        If p_Req.Method = "POST" Then Return Komunikace(Web.HttpUtility.ParseQueryString(p_Req.Text, Encoding.UTF8).Get("request"), p_Req.Host)
        Return New Response(404, "text/plain", "not found")
    End Function

    Private Function Komunikace(p_Request As String, p_Host As String) As Response
        Dim nStart As Integer = p_Request.IndexOf("<Data")
        Dim cData As String = p_Request.Substring(nStart, p_Request.IndexOf("</Data>") + 7 - nStart)
        Dim cUcel As String = Regex.Match(cData, "Ucel=""([^""]*)""").Groups(1).Value
        Dim cPodpis As String = Regex.Match(p_Request, "-----BEGIN PKCS7-----(.*)-----END PKCS7-----", RegexOptions.Singleline).Groups(1).Value
        Try
            Dim oSigned As New SignedCms(New ContentInfo(New Oid("1.2.840.113549.1.7.2"), Encoding.UTF8.GetBytes(cData)), True)
            oSigned.Decode(Convert.FromBase64String(cPodpis))
            oSigned.CheckSignature(New X509Certificate2Collection(LoadPfx("user.pfx")), True)
        Catch ex As Exception
            Return Answer(cUcel, "", "1", "CHYBA.TXT", "TEXT", Security.SecurityElement.Escape("Podpis požadavku není platný: " & ex.Message))
        End Try
        Dim oFile As Match = Regex.Match(cData, "<Soubor Jmeno=""([^""]*)"" Format=""([^""]*)"">(.*?)</Soubor>", RegexOptions.Singleline)
        Dim cContent As String = If(oFile.Groups(2).Value = "BASE64", g_Latin2.GetString(Convert.FromBase64String(oFile.Groups(3).Value)), oFile.Groups(3).Value)
        Dim aLines() As String = cContent.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        If aLines.Length = 0 Then Return Answer(cUcel, "", "2", "CHYBA.TXT", "TEXT", "Soubor " & oFile.Groups(1).Value & " neobsahuje žádné věty.")
        g_LastId += 1
        Dim cId As String = p_Host.Split("."c)(1).ToUpperInvariant() & g_LastId
        Dim cProtocol As String = "<HTML><BODY><H2>Protokol o přijetí podání</H2><TABLE><TR><TD>Číslo podání</TD><TD>" & cId & "</TD></TR>" &
            "<TR><TD>Účel</TD><TD>" & cUcel & "</TD></TR><TR><TD>Soubor</TD><TD>" & oFile.Groups(1).Value & "</TD></TR>" &
            "<TR><TD>Počet vět</TD><TD>" & aLines.Length & "</TD></TR><TR><TD>Přijato</TD><TD>" & Now.ToString("dd.MM.yyyy HH:mm:ss") & "</TD></TR></TABLE>" &
            "<IMG src=""barcode.phtml?txt=" & cId & """></BODY></HTML>"
        Console.WriteLine("  portal " & p_Host & " " & cUcel & " " & oFile.Groups(1).Value & ": " & aLines.Length & " lines, id " & cId)
        Return Answer(cUcel, cId, "0", "PROTOKOL.HTM", "BASE64", Convert.ToBase64String(g_Latin2.GetBytes(cProtocol)))
    End Function

    ''' <summary>A Komunikace answer whose Data the portal signs.</summary>
    Private Function Answer(p_Ucel As String, p_Id As String, p_Chyba As String, p_Jmeno As String, p_Format As String, p_Content As String) As Response
        Dim cData As String = "<Data Typ=""ODPOVED"" Ucel=""" & p_Ucel & """" & If(p_Id = "", "", " PZP_IdPodani=""" & p_Id & """") & " PZP_Chyba=""" & p_Chyba & """>" &
                              "<Soubor Jmeno=""" & p_Jmeno & """ Format=""" & p_Format & """>" & p_Content & "</Soubor></Data>"
        Dim oSigned As New SignedCms(New ContentInfo(New Oid("1.2.840.113549.1.7.2"), Encoding.UTF8.GetBytes(cData)), True)
        Dim oSigner As New CmsSigner(SubjectIdentifierType.IssuerAndSerialNumber, LoadPfx("portal.pfx")) With {.IncludeOption = X509IncludeOption.None}
        oSigned.ComputeSignature(oSigner, True)
        Return New Response(200, "text/xml; charset=utf-8", "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<Komunikace>" & cData & "<Podpis>-----BEGIN PKCS7-----&#13;&#10;" &
                            Convert.ToBase64String(oSigned.Encode()) & "&#13;&#10;-----END PKCS7-----</Podpis></Komunikace>")
    End Function

    ''' <summary>The text drawn as bars, eight a character, under a quiet zone.</summary>
    Private Function Barcode(p_Text As String) As Byte()
        Dim aBytes() As Byte = Encoding.ASCII.GetBytes(If(p_Text, ""))
        Using oImage As New Bitmap(20 + aBytes.Length * 16, 50), oGraphics As Graphics = Graphics.FromImage(oImage)
            oGraphics.Clear(Color.White)
            For I As Integer = 0 To aBytes.Length * 8 - 1
                ' The bars are the raw bits of each ASCII byte, most significant first, two pixels
                ' wide each. For example, "A" (0x41) gives bars at bits 1 and 7. The image is not
                ' a barcode symbology a scanner would read.
                If (aBytes(I \ 8) >> (7 - I Mod 8) And 1) = 1 Then oGraphics.FillRectangle(Brushes.Black, 10 + I * 2, 5, 2, 40)
            Next
            Dim oPng As New MemoryStream
            oImage.Save(oPng, Imaging.ImageFormat.Png)
            Return oPng.ToArray()
        End Using
    End Function

    Private Function Zpmv(p_Text As String) As Response
        Dim cStatus As String = "100", cLine As String = "OK", cInner As String = ""
        Dim cSession As String = Regex.Match(p_Text, "<session id=""([^""]+)""").Groups(1).Value
        Dim oData As Match = Regex.Match(p_Text, "<data>([^<]*)</data>\s*<md5>([^<]*)</md5>")
        ' A login (pin and the MD5 of the password) opens a session; a batch comes with the session's
        ' id or with the login itself.
        Dim cPin As String = Regex.Match(p_Text, "<pin>([^<]*)</pin>").Groups(1).Value
        Dim lLogin As Boolean = g_Zpmv.ContainsKey(cPin) AndAlso Md5(Encoding.UTF8.GetBytes(g_Zpmv(cPin)(1))) = Regex.Match(p_Text, "<password>([^<]*)</password>").Groups(1).Value
        If Not oData.Success Then
            If Not lLogin Then
                Return New Response(200, "text/xml", "<ekomunikace><session id=""""><statuscode>401</statuscode><statusline>Neplatné přihlášení</statusline></session></ekomunikace>")
            End If
            cSession = "0x" & Guid.NewGuid().ToString("N").ToUpperInvariant()
            SyncLock g_Sessions
                g_Sessions(cSession) = cPin
            End SyncLock
            Dim aAccount() As String = g_Zpmv(cPin)
            cInner = "<faktura><orgjednotka><icz>" & aAccount(2) & "</icz><ico>" & aAccount(3) & "</ico></orgjednotka>" &
                     "<poskytovatel><icz>" & aAccount(2) & "</icz><ico>" & aAccount(3) & "</ico></poskytovatel><platce><kod>211</kod></platce></faktura>"
        ElseIf Not lLogin AndAlso Not g_Sessions.ContainsKey(cSession) Then
            cStatus = "403" : cLine = "Neplatná session"
        ElseIf Md5(Convert.FromBase64String(oData.Groups(1).Value)) <> oData.Groups(2).Value Then
            cStatus = "210" : cLine = "Kontrolní součet souboru nesouhlasí"
        Else
            g_LastId += 1
            cInner = "<idpodani>" & g_LastId & "</idpodani>"
            Console.WriteLine("  portal ZPMV batch, id " & g_LastId)
        End If
        Return New Response(200, "text/xml", "<ekomunikace><session id=""" & cSession & """><statuscode>" & cStatus & "</statuscode><statusline>" & cLine & "</statusline>" & cInner & "</session></ekomunikace>")
    End Function

    Private Function Md5(p_Bytes As Byte()) As String
        Return BitConverter.ToString(Global.System.Security.Cryptography.MD5.Create().ComputeHash(p_Bytes)).Replace("-", "").ToLowerInvariant()
    End Function

End Module
