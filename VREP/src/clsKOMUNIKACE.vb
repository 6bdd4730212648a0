Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Text

''' <summary>
''' Talks to insurance portals: the constructor prepares a session and each KOMUNIKACE call sends
''' one request and stores the answer, so the constructor must run first and its outcome be checked
''' before any send. For OSTATNI and VZP the constructor fetches the portal's signing certificate,
''' which VERIFYSIGN later uses to check each response; for ZPMV it logs in and keeps the session
''' answer in oSessionXML. Each network step goes through frmSend.MyRunner (xSet, then xPROVED), and
''' results are written under CESTY.CESTY.CommonData in VYSLEDKY or PROTOKOL. cIdPodani, set by
''' KOMUNIKACE, tells ZOBRAZ which saved file to open.
''' </summary>
Public Class clsKOMUNIKACE
    ''' <summary>
    ''' Starts True and is cleared only when a constructor download or login post fails; a ZPMV
    ''' login refused by the portal leaves it True and sets oSessionXML to Nothing instead.
    ''' </summary>
    Public gbInitialized As Boolean = True
    Public cResultFile As String
    Public cKodPojistovny As String
    Public oSessionXML As Xml.XmlDocument
    ''' <summary>
    ''' Holds the one certificate downloaded by the constructor; it stays empty for ZPMV, which
    ''' never calls VERIFYSIGN.
    ''' </summary>
    Private oPortalCertifikats As New X509Certificate2Collection
    Private cPortalUrl As String
    Private oRESULT As Xml.XmlDocument
    Private cIdPodani As String
    Private nPortalTyp As frmSend.PORTALY
    Public Sub New(ByVal cKod As String, ByVal nPORTAL As frmSend.PORTALY, ByVal cPORTAL As String, Optional ByVal cLOGIN As String = "")
        nPortalTyp = nPORTAL
        cKodPojistovny = cKod
        ' OSTATNI and VZP differ only in the certificate URL; the URL is appended directly, so for
        ' OSTATNI cPORTAL must already end with a slash.
        If nPORTAL = frmSend.PORTALY.OSTATNI Or nPORTAL = frmSend.PORTALY.VZP Then
            cPortalUrl = cPORTAL
            If nPORTAL = frmSend.PORTALY.OSTATNI Then
                frmSend.MyRunner.xSet(cPortalUrl & "portal_sign.pem", WebActions.DonwLoad, CESTY.CESTY.Temp & "__PORTAL.PEM", "", "")
                If frmSend.MyRunner.xPROVED(False) Then
                    gbInitialized = False
                    Exit Sub
                End If
                Dim cCERTIFIKAT As String
                ' The PEM text is read, its temporary file deleted, and its UTF-8 bytes handed to
                ' X509Certificate2, which accepts PEM-encoded input.
                cCERTIFIKAT = System.IO.File.ReadAllText(CESTY.CESTY.Temp & "__PORTAL.PEM")
                System.IO.File.Delete(CESTY.CESTY.Temp & "__PORTAL.PEM")
                Dim oUTF8Encoding As New UTF8Encoding()
                Dim oCert As New X509Certificate2(oUTF8Encoding.GetBytes(cCERTIFIKAT))
                oPortalCertifikats = New X509Certificate2Collection(oCert)
                'NACTENI CERTIFIKATU DO CERTIFIKATNIHO STORE
                Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                ' OpenExistingOnly makes Open fail instead of creating the store when it does not
                ' exist.
                store.Open(OpenFlags.ReadWrite Or OpenFlags.OpenExistingOnly)
                ' The lookup passes validOnly False, so an expired copy with the same serial
                ' number still counts as present and is not added again.
                If store.Certificates.Find(X509FindType.FindBySerialNumber, oCert.SerialNumber, False).Count = 0 Then
                    store.Add(oCert)
                End If
                store.Close()
            Else
                frmSend.MyRunner.xSet(cPortalUrl & "/signcertificate", WebActions.DonwLoad, CESTY.CESTY.Temp & "__PORTAL.PEM", "", "")
                If frmSend.MyRunner.xPROVED(False) Then
                    gbInitialized = False
                    Exit Sub
                End If
                Dim cCERTIFIKAT As String
                cCERTIFIKAT = System.IO.File.ReadAllText(CESTY.CESTY.Temp & "__PORTAL.PEM")
                System.IO.File.Delete(CESTY.CESTY.Temp & "__PORTAL.PEM")
                Dim oUTF8Encoding As New UTF8Encoding()
                Dim oCert As New X509Certificate2(oUTF8Encoding.GetBytes(cCERTIFIKAT))
                oPortalCertifikats = New X509Certificate2Collection(oCert)
                'NACTENI CERTIFIKATU DO CERTIFIKATNIHO STORE
                Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                store.Open(OpenFlags.ReadWrite Or OpenFlags.OpenExistingOnly)
                If store.Certificates.Find(X509FindType.FindBySerialNumber, oCert.SerialNumber, False).Count = 0 Then
                    store.Add(oCert)
                End If
                store.Close()
            End If

        ElseIf nPORTAL = frmSend.PORTALY.ZPMV Then
            cPortalUrl = cPORTAL
            ' The login request cLOGIN is posted as text/xml, and the reply becomes the session
            ' document.
            frmSend.MyRunner.xSet(cPortalUrl, WebActions.Send, cLOGIN, "text/xml", "")
            If frmSend.MyRunner.xPROVED(False) Then
                gbInitialized = False
                Exit Sub
            End If
            oSessionXML = New Xml.XmlDocument
            oSessionXML.LoadXml(frmSend.MyRunner._RESULT)
            ' An empty session id attribute means the login was refused; the status code is shown
            ' and the constructor ends without clearing gbInitialized.
            If oSessionXML.SelectSingleNode("ekomunikace/session").Attributes("id").Value = "" Then
                MessageBox.Show(oSessionXML.SelectSingleNode("ekomunikace/session/statuscode").InnerText & "-pravděpodobně chybné heslo nebo chyba portálu", My.Resources.Hlavicka & "- chyba přihlášení", MessageBoxButtons.OK, MessageBoxIcon.Error)
                oSessionXML = Nothing
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the answer passed every check and was stored. nSave 0 saves the
    ''' answer XML and its file in VYSLEDKY, 1 returns False at once on any portal error, and 2
    ''' writes a non-protocol file to PROTOKOL instead of VYSLEDKY.
    ''' </summary>
    Public Function KOMUNIKACE(ByRef cZADOST As String, Optional ByVal nSave As Integer = 0) As Boolean
        Dim oUTF8Encoding As New UTF8Encoding()
        If nPortalTyp = frmSend.PORTALY.OSTATNI Or nPortalTyp = frmSend.PORTALY.VZP Then
            If nPortalTyp = frmSend.PORTALY.OSTATNI Then
                ' The request XML travels URL-encoded as the form field request.
                frmSend.MyRunner.xSet(cPortalUrl & "kom_brana.phtml", WebActions.Send, "request=" & System.Web.HttpUtility.UrlEncode(cZADOST), "application/x-www-form-urlencoded", "")
            Else
                frmSend.MyRunner.xSet(cPortalUrl, WebActions.Send, "request=" & System.Web.HttpUtility.UrlEncode(cZADOST), "application/x-www-form-urlencoded", True)
            End If
            If frmSend.MyRunner.xPROVED(False) Then Return False
            Dim cRESULT As String = frmSend.MyRunner._RESULT
            oRESULT = New Xml.XmlDocument
            oRESULT.LoadXml(cRESULT)
            ' Any PZP_Chyba other than "0" is an error; each Soubor is shown as a message box
            ' (TEXT) or as a page (BASE64). If there is no Soubor, processing continues.
            If oRESULT.SelectSingleNode("Komunikace/Data").Attributes("PZP_Chyba").Value <> "0" Then
                Dim lCHYBA As Boolean = False
                For Each oSOUBOR In oRESULT.SelectNodes("Komunikace/Data/Soubor")
                    ' With nSave 1 the first Soubor ends the call before anything is shown.
                    If nSave = 1 Then
                        Return False
                    End If
                    If oSOUBOR.Attributes("Format").Value = "TEXT" Then
                        MessageBox.Show(oSOUBOR.InnerText, My.Resources.Hlavicka & "- chyba - " & oRESULT.SelectSingleNode("Komunikace/Data").Attributes("PZP_Chyba").Value, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        lCHYBA = True
                    ElseIf oSOUBOR.Attributes("Format").Value = "BASE64" Then
                        File.WriteAllBytes(CESTY.CESTY.Temp & "__RESUL.HTM", Convert.FromBase64String(oSOUBOR.InnerText))
                        frmResult.webRESULT.Navigate("file:\\\" & CESTY.CESTY.Temp & "__RESUL.HTM")
                        frmResult.Text = My.Resources.Hlavicka & "- chyba zpracování"
                        frmResult.ShowDialog()
                        ' The view is cleared before the temporary page file is deleted.
                        frmResult.webRESULT.Navigate("")
                        File.Delete(CESTY.CESTY.Temp & "__RESUL.HTM")
                        lCHYBA = True
                    End If
                Next
                If lCHYBA Then
                    Return False
                End If
            End If
            Dim cSIGN As String
            ' The signed text is cut from the raw response string, from "<Data" to just past
            ' "</Data>" (7 characters), and 23 leading and 21 trailing characters are removed from
            ' the Podpis text before the rest is decoded as Base64.
            cSIGN = VERIFYSIGN(cRESULT.Substring(cRESULT.IndexOf("<Data"), cRESULT.IndexOf("</Data") - cRESULT.IndexOf("<Data") + 7), oRESULT.SelectSingleNode("Komunikace/Podpis").InnerText.Substring(23, oRESULT.SelectSingleNode("Komunikace/Podpis").InnerText.Length - 44))
            If cSIGN <> "" Then
                MessageBox.Show(cSIGN, My.Resources.Hlavicka & " - chyba podpisu", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' Without PZP_IdPodani the id is taken from the decoded message text between "id: "
            ' and the next comma, so "... id: X12, ..." gives "X12", and it is added as an
            ' attribute for the steps below and for SAVERESULT.
            If oRESULT.SelectSingleNode("Komunikace/Data").Attributes("PZP_IdPodani") Is Nothing Then
                Dim cZPRAVA As String
                Dim oENCODING As System.Text.Encoding
                oENCODING = System.Text.Encoding.GetEncoding("iso-8859-2")
                cZPRAVA = oENCODING.GetString(System.Convert.FromBase64String(oRESULT.SelectSingleNode("Komunikace/Data/Soubor").InnerText))
                Dim cPODANI As String = cZPRAVA.Substring(cZPRAVA.IndexOf("id: ") + 4)
                cPODANI = cPODANI.Substring(0, cPODANI.IndexOf(","))
                Dim oATTRIBUTE As Xml.XmlAttribute
                oATTRIBUTE = oRESULT.CreateAttribute("PZP_IdPodani")
                oRESULT.SelectSingleNode("Komunikace/Data").Attributes.Append(oATTRIBUTE).Value = cPODANI
            End If
            ' A missing Ucel is copied from the request's Komunikace/Data, so cZADOST must be XML
            ' with that attribute.
            If oRESULT.SelectSingleNode("Komunikace/Data").Attributes("Ucel") Is Nothing Then
                Dim oATTRIBUTE As Xml.XmlAttribute
                oATTRIBUTE = oRESULT.CreateAttribute("Ucel")
                Dim oREQ As New Xml.XmlDocument
                oREQ.LoadXml(cZADOST)
                oRESULT.SelectSingleNode("Komunikace/Data").Attributes.Append(oATTRIBUTE).Value = oREQ.SelectSingleNode("Komunikace/Data").Attributes("Ucel").Value
            End If
            cIdPodani = oRESULT.SelectSingleNode("Komunikace/Data").Attributes("PZP_IdPodani").Value
            ' The id becomes part of file names below, so it must contain no invalid file-name
            ' character.
            If Not JEPLATNYNAZEV(cIdPodani) Then
                MessageBox.Show(cIdPodani, My.Resources.Hlavicka & " - chybné číslo podání", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            If nSave = 0 Then
                SAVERESULT(cIdPodani, False)
            End If
            ' A protocol page (PROTOKOL.HTM, PROTOKOL.HTML or PROTOCOL.LOG, in any case) is saved
            ' as HTML; any other file goes to cResultFile.
            If oRESULT.SelectSingleNode("Komunikace/Data/Soubor").Attributes("Jmeno").Value.ToUpper = "PROTOKOL.HTM" Or oRESULT.SelectSingleNode("Komunikace/Data/Soubor").Attributes("Jmeno").Value.ToUpper = "PROTOKOL.HTML" Or oRESULT.SelectSingleNode("Komunikace/Data/Soubor").Attributes("Jmeno").Value.ToUpper = "PROTOCOL.LOG" Then
                ' For codes other than 205 and 111 a barcode image for the id is downloaded next
                ' to the page as id.PNG.
                If cKodPojistovny <> "205" And cKodPojistovny <> "111" Then
                    'GENERUJE KOD 128a
                    frmSend.MyRunner.xSet(cPortalUrl & "barcode.phtml?txt=" & cIdPodani, WebActions.DonwLoad, CESTY.CESTY.CommonData & "\VYSLEDKY\" & cIdPodani & ".PNG", "", "")
                    If frmSend.MyRunner.xPROVED(False) Then Return False
                End If
                File.WriteAllBytes(CESTY.CESTY.Temp & "__RESUL.HTM", Convert.FromBase64String(oRESULT.SelectSingleNode("Komunikace/Data/Soubor").InnerText))
                ' The page's barcode.phtml link is replaced with the local id.PNG name, so the
                ' saved page shows the image from its own folder; ISO-8859-2 is used both for
                ' reading and for writing.
                Dim cZPRAVA As String = System.IO.File.ReadAllText(CESTY.CESTY.Temp & "__RESUL.HTM", System.Text.Encoding.GetEncoding("iso-8859-2")).Replace("barcode.phtml?txt=" & cIdPodani, cIdPodani & ".PNG")
                System.IO.File.WriteAllText(CESTY.CESTY.CommonData & "\VYSLEDKY\" & cIdPodani & ".HTM", cZPRAVA, System.Text.Encoding.GetEncoding("iso-8859-2"))
                File.Delete(CESTY.CESTY.Temp & "__RESUL.HTM")
            Else
                cResultFile = oUTF8Encoding.GetString(System.Convert.FromBase64String(oRESULT.SelectSingleNode("Komunikace/Data/Soubor").InnerText))
                If nSave = 0 Then
                    System.IO.File.WriteAllText(CESTY.CESTY.CommonData & "\VYSLEDKY\" & cIdPodani & ".DAT", cResultFile)
                ElseIf nSave = 2 Then
                    ' The same Base64 content is decoded again as ISO-8859-2 for the saved file,
                    ' while the UTF-8 cResultFile is parsed to read zprava/@id for the file name.
                    Dim cZPRAVA As String
                    Dim oENCODING As System.Text.Encoding
                    oENCODING = System.Text.Encoding.GetEncoding("iso-8859-2")
                    cZPRAVA = oENCODING.GetString(System.Convert.FromBase64String(oRESULT.SelectSingleNode("Komunikace/Data/Soubor").InnerText))
                    Dim xOdpovedXML As New Xml.XmlDocument
                    xOdpovedXML.LoadXml(cResultFile)
                    If Not JEPLATNYNAZEV(xOdpovedXML.SelectSingleNode("zprava").Attributes("id").Value) Then
                        MessageBox.Show(xOdpovedXML.SelectSingleNode("zprava").Attributes("id").Value, My.Resources.Hlavicka & " - chybné číslo zprávy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                    If Not IO.Directory.Exists(CESTY.CESTY.CommonData & "\PROTOKOL") Then
                        IO.Directory.CreateDirectory(CESTY.CESTY.CommonData & "\PROTOKOL")
                    End If
                    System.IO.File.WriteAllText(CESTY.CESTY.CommonData & "\PROTOKOL\" & cKodPojistovny & "-" & xOdpovedXML.SelectSingleNode("zprava").Attributes("id").Value & ".XML", cZPRAVA)
                End If
            End If
            Return True
        ElseIf nPortalTyp = frmSend.PORTALY.ZPMV Then
            ' For ZPMV the request goes as text/xml unchanged, and statuscode 100 is the only
            ' success.
            frmSend.MyRunner.xSet(cPortalUrl, WebActions.Send, cZADOST, "text/xml", "")
            If frmSend.MyRunner.xPROVED(False) Then Return False
            oRESULT = New Xml.XmlDocument
            oRESULT.LoadXml(frmSend.MyRunner._RESULT)
            If oRESULT.SelectSingleNode("ekomunikace/session/statuscode").InnerText <> "100" Then
                MessageBox.Show(oRESULT.SelectSingleNode("ekomunikace/session/statuscode").InnerText & " - " & oRESULT.SelectSingleNode("ekomunikace/session/statusline").InnerText, My.Resources.Hlavicka & "- chyba přihlášení", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                If Not JEPLATNYNAZEV(oRESULT.SelectSingleNode("ekomunikace/session/idpodani").InnerText) Then
                    MessageBox.Show(oRESULT.SelectSingleNode("ekomunikace/session/idpodani").InnerText, My.Resources.Hlavicka & " - chybné číslo podání", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' The answer is saved under idpodani before cIdPodani is set, so ZOBRAZ finds it
                ' afterwards.
                SAVERESULT(oRESULT.SelectSingleNode("ekomunikace/session/idpodani").InnerText, False)
                cIdPodani = oRESULT.SelectSingleNode("ekomunikace/session/idpodani").InnerText
                Return True
            End If
        Else
            ' Any other portal type sends nothing.
            Return False
        End If
    End Function
    ''' <summary>
    ''' Looks for the files of the last cIdPodani: the HTML page first, then the saved answer XML;
    ''' if neither exists nothing is shown.
    ''' </summary>
    Public Sub ZOBRAZ()
        If IO.File.Exists(CESTY.CESTY.CommonData & "\VYSLEDKY\" & cIdPodani & ".HTM") Then
            frmResult.webRESULT.Navigate("file:\\\" & CESTY.CESTY.CommonData & "\VYSLEDKY\" & cIdPodani & ".HTM")
            frmResult.Text = My.Resources.Hlavicka & " - výsledek"
            frmResult.BringToFront()
            frmResult.ShowDialog()
        ElseIf IO.File.Exists(CESTY.CESTY.CommonData & "\VYSLEDKY\" & cKodPojistovny & "-" & cIdPodani & ".XML") Then
            frmResult.webRESULT.Navigate("file:\\\" & CESTY.CESTY.CommonData & "\VYSLEDKY\" & cKodPojistovny & "-" & cIdPodani & ".XML")
            frmResult.Text = My.Resources.Hlavicka & " - výsledek"
            frmResult.BringToFront()
            frmResult.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Returns "" when the signature checks out, or else the error text. The signature is detached,
    ''' so the content is rebuilt from the UTF-8 bytes of cSignedData.
    ''' </summary>
    Private Function VERIFYSIGN(ByRef cSignedData As String, ByVal cSigner As String) As String
        Dim ctinfo As System.Security.Cryptography.Pkcs.ContentInfo
        Dim b() As Byte
        Dim u As New UTF8Encoding()
        Dim oid As New System.Security.Cryptography.Oid("1.2.840.113549.1.7.2")
        b = u.GetBytes(cSignedData)
        ctinfo = New System.Security.Cryptography.Pkcs.ContentInfo(oid, b)
        Dim signedcms As New System.Security.Cryptography.Pkcs.SignedCms(ctinfo, True)
        signedcms.Decode(System.Convert.FromBase64String(cSigner))
        Dim cCHYBA As String = ""
        Try
            ' The portal certificate is given as an extra store, and verifySignatureOnly True
            ' checks the signature without validating the certificate chain.
            signedcms.CheckSignature(oPortalCertifikats, True)
        Catch exp As System.Security.Cryptography.CryptographicException
            cCHYBA = exp.Message
        End Try
        ' The signer must be the portal's own certificate, not one that the signature carries.
        For Each oSigner As System.Security.Cryptography.Pkcs.SignerInfo In signedcms.SignerInfos
            ' A signer without an embedded certificate is not compared, and this message
            ' overwrites any earlier exception text.
            If oSigner.Certificate IsNot Nothing AndAlso oPortalCertifikats.Find(X509FindType.FindByThumbprint, oSigner.Certificate.Thumbprint, False).Count = 0 Then
                cCHYBA = "Odpověď není podepsána certifikátem portálu."
            End If
        Next
        Return cCHYBA
    End Function
    ''' <summary>
    ''' Nothing or a name with any character from GetInvalidFileNameChars gives False; for example
    ''' "12\34" is rejected.
    ''' </summary>
    Private Shared Function JEPLATNYNAZEV(ByVal cNAZEV As String) As Boolean
        Return cNAZEV IsNot Nothing AndAlso cNAZEV.IndexOfAny(Path.GetInvalidFileNameChars()) < 0
    End Function
    ''' <summary>
    ''' Saves the latest answer in oRESULT as code-name.XML, creating the folder first; lProtocol
    ''' picks PROTOKOL over VYSLEDKY.
    ''' </summary>
    Private Sub SAVERESULT(ByVal cFILENAME As String, Optional ByVal lProtocol As Boolean = False)
        Dim cTYP As String = "\VYSLEDKY"
        If lProtocol Then cTYP = "\PROTOKOL"
        If ((Not System.IO.Directory.Exists(CESTY.CESTY.CommonData & cTYP))) Then
            System.IO.Directory.CreateDirectory(CESTY.CESTY.CommonData & cTYP)
        End If
        oRESULT.Save(CESTY.CESTY.CommonData & cTYP & "\" & cKodPojistovny & "-" & cFILENAME & ".XML")
    End Sub

End Class
