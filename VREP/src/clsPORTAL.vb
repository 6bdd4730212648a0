' Builds one outgoing portal request as text in cZADOST, in stages that must run in order: the
' constructor, then UVOD, then DATA, then PODPIS, then SAVEZADOST. For OSTATNI and VZP, UVOD opens
' a Data element holding login details from a resource template. DATA then appends the batch file,
' and PODPIS closes Data, signs it with a detached CMS signature and wraps it in a Komunikace
' document. For ZPMV, the constructor builds a session login request and UVOD only stores the
' session response. DATA then rebuilds cZADOST from that session, adding invoice data read through
' ZPMVCR and Base64 file contents with MD5 sums, and PODPIS closes the open elements.
Imports System.IO
Imports System.Text

Public Class clsPORTAL
    ''' <summary>
    ''' Request text under construction; each stage appends to it or replaces it, and SAVEZADOST
    ''' writes whatever it holds.
    ''' </summary>
    Public cZADOST As String
    ''' <summary>
    ''' Timestamp to the second, set only by UVOD; it is both the UnikatniInfo value and the saved
    ''' file name, so two requests started in the same second share a file name.
    ''' </summary>
    Private cFILEXML As String
    Private nPortalTyp As frmSend.PORTALY
    ''' <summary>
    ''' Session response for ZPMV. DATA reads the session id, org units, provider and payer from it,
    ''' and also writes the matched ICO back into it.
    ''' </summary>
    Private oSessionXML As Xml.XmlDocument

    'Konstruktor
    Public Sub New(ByVal nPORTAL As frmSend.PORTALY, Optional ByVal cID As String = "", Optional ByVal cPWD As String = "")
        nPortalTyp = nPORTAL

        ' For other portal types cZADOST stays unset here; UVOD builds their opening part.
        If nPortalTyp = frmSend.PORTALY.ZPMV Then
            'login do session
            cZADOST = "<?xml version=""1.0"" encoding=""windows-1250""?>" + Environment.NewLine + _
                      "<ekomunikace timestamp=""" + Now.ToString("yyyyMMdd HHmmss") + """>" + Environment.NewLine + _
                      "<session>" + Environment.NewLine + _
                      "<login>" + Environment.NewLine + _
                      "<pin>" + cID + "</pin>" + Environment.NewLine + _
                      "<pin2></pin2>" + Environment.NewLine + _
                      "<password>" + GetMD5(cPWD) + "</password>" + Environment.NewLine + _
                      "<email>kontakt@dodavatel.example</email>" + Environment.NewLine + _
                      "</login>" + Environment.NewLine + _
                      "</session>" + Environment.NewLine + _
                      "</ekomunikace>"
        End If
    End Sub

    Public Sub UVOD(ByVal cZPNAME As String, ByVal cAKCE As String, ByVal cPOZADAVEK As String, Optional ByVal oSESSION As Xml.XmlDocument = Nothing)
        ' Format yyyyMMdd_HHmmss, e.g. 20110810_100011, which is usable as a file name.
        cFILEXML = Now.ToString("yyyyMMdd_HHmmss")
        Dim cTIME As String = Now.ToString("yyyyMMdd HHmmss")

        If nPortalTyp = frmSend.PORTALY.OSTATNI Or nPortalTyp = frmSend.PORTALY.VZP Then
            ' The Data element is left open for DATA to append Soubor elements and for PODPIS to
            ' close. %0 is replaced before %1, so a "%1" inside cZPNAME would also be replaced by
            ' cPOZADAVEK.
            cZADOST = "<Data Typ=""POZADAVEK"" Ucel=""" + cAKCE + """>" + vbCrLf + _
                      "<Prihlaseni UnikatniInfo=""" + cFILEXML + """>" + vbCrLf + _
                      Replace(Replace(My.Resources.PORTALPRIHLASENI, "%0", cZPNAME), "%1", cPOZADAVEK) + vbCrLf + _
                      "</Prihlaseni>" + vbCrLf
        ElseIf nPortalTyp = frmSend.PORTALY.ZPMV Then
            ' For ZPMV the name, action and request arguments are not used; the session must be
            ' passed here before DATA runs.
            oSessionXML = oSESSION
        End If
    End Sub

    Public Sub DATA(ByVal cDATAFILE As String, Optional ByVal cPOMFILE As String = "")
        Dim dCas As String = Now.ToString("yyyyMMdd HHmmss")
        ' The upper-cased file name without extension decides the branch, e.g. C:\x\fdavka.211
        ' gives FDAVKA.
        Dim cTYP As String = System.IO.Path.GetFileNameWithoutExtension(cDATAFILE).ToUpper
        Dim lREGISTR As Boolean = False

        If cTYP = "RDAVKA" Then
            cTYP = "KDAVKA"
            lREGISTR = True
        End If

        If nPortalTyp = frmSend.PORTALY.ZPMV Then
            Dim oORG As Xml.XmlNodeList = oSessionXML.SelectNodes("ekomunikace/session/faktura/orgjednotka")
            Dim oDATAPOM As ZPMVCR = Nothing

            ' Only the main file is loaded in invoice mode (True); the optional auxiliary file is
            ' loaded with False and used only to look up batch types.
            Dim oDATA As New ZPMVCR(lREGISTR, cDATAFILE, True)
            If cPOMFILE <> "" Then
                oDATAPOM = New ZPMVCR(lREGISTR, cPOMFILE, False)
            End If


            ' If no org unit matches, these keep the last node's values, and they stay empty when
            ' the session lists none.
            Dim cICZ As String = ""
            Dim cICO As String = ""
            For Each oNODE As Xml.XmlNode In oORG
                cICZ = oNODE.SelectSingleNode("icz").InnerText
                cICO = oNODE.SelectSingleNode("ico").InnerText

                If lREGISTR Then
                    ' The match uses the first five characters of the ICZ against field 2 of
                    ' record 1 for registrations and of record 0 otherwise. On a match, the ICO is
                    ' written into the session so that the poskytovatel copy below carries it.
                    If cICZ.Substring(0, 5) = oDATA.oFDAVKA.VETY(1)(2).Substring(0, 5) Then
                        oSessionXML.SelectSingleNode("ekomunikace/session/faktura/poskytovatel/ico").InnerXml = cICO
                        Exit For
                    End If
                Else
                    If cICZ.Substring(0, 5) = oDATA.oFDAVKA.VETY(0)(2).Substring(0, 5) Then
                        oSessionXML.SelectSingleNode("ekomunikace/session/faktura/poskytovatel/ico").InnerXml = cICO
                        Exit For
                    End If
                End If
            Next

            '<?xml version="1.0" encoding="windows-1250"?>
            '<ekomunikace timestamp="20110810 100011">
            '<session id="0xF0C58FD31C1A11E1B03EF7C7AB309445">
            '<faktura obdobiod="20110701" obdobido="20110731">
            '<poskytovatel>
            '<icz>23457</icz>
            '<ico>12345678</ico>
            '</poskytovatel>
            '</faktura>

            If lREGISTR Then
                cZADOST = "<?xml version=""1.0"" encoding=""windows-1250""?>" + Environment.NewLine + _
                          "<ekomunikace timestamp=""" + dCas + """>" + Environment.NewLine + _
                          "<session id=""" + oSessionXML.SelectSingleNode("ekomunikace/session").Attributes("id").Value + """>" + Environment.NewLine + _
                          "<faktura obdobiod=""" + oDATA.cOBDOBIod + """ obdobido=""" + oDATA.cOBDOBIdo + """>" + Environment.NewLine + _
                          "<poskytovatel>" + Environment.NewLine + _
                          "<icz>" + cICZ + "</icz>" + Environment.NewLine + _
                          "<ico>" + cICO + "</ico>" + Environment.NewLine + _
                          "</poskytovatel>" + Environment.NewLine + _
                          "</faktura>" + Environment.NewLine

                cZADOST += "<soubor typ=""registrace"""
            Else
                ' Only an FDAVKA gets a faktura element; any other non-registration type goes
                ' straight to the soubor element.
                If cTYP = "FDAVKA" Then
                    cZADOST = "<?xml version=""1.0"" encoding=""windows-1250""?>" + Environment.NewLine + _
                              "<ekomunikace timestamp=""" + dCas + """>" + Environment.NewLine + _
                              "<session id=""" + oSessionXML.SelectSingleNode("ekomunikace/session").Attributes("id").Value + """>" + Environment.NewLine

                    Dim ovar As String()
                    For Each ovar In oDATA.oFDAVKA.VETY
                        If ovar(0) = "V" Then
                            ' Dates in the batch are DDMMYYYY and are reordered, e.g. 10082011
                            ' becomes 2011 + 08 + 10 = 20110810. The provider's inner XML and the
                            ' payer element are copied from the session.
                            cZADOST = cZADOST + "<faktura datumvystaveni=""" + Right(ovar(2), 4) + ovar(2).Substring(2, 2) + Left(ovar(2), 2) + _
                                    """ datumodeslani=""" + Now.ToString("yyyyMMdd") + """ obdobiod=""" + oDATA.oFDAVKA.cOBDOBIod + _
                                    """ obdobido=""" + oDATA.oFDAVKA.cOBDOBIdo + """ pocetkdavek=""" + oDATA.oFDAVKA.nPocD_VET.ToString + """>" + Environment.NewLine + _
                                    "<poskytovatel>" + Environment.NewLine + _
                                    "<icz>" + cICZ + "</icz>" + Environment.NewLine + _
                                    oSessionXML.SelectSingleNode("ekomunikace/session/faktura/poskytovatel").InnerXml + Environment.NewLine + _
                                    "</poskytovatel>" + Environment.NewLine + _
                                    oSessionXML.SelectSingleNode("ekomunikace/session/faktura/platce").OuterXml + Environment.NewLine + _
                                    "<splatnost>" + Right(ovar(3), 4) + ovar(3).Substring(2, 2) + Left(ovar(3), 2) + "</splatnost>" + Environment.NewLine + _
                                    "<suma>" + ovar(6).Trim + "</suma>" + Environment.NewLine + _
                                    "<typfaktury>V</typfaktury>" + Environment.NewLine + _
                                    "<cislofaktury>" + ovar(1).Trim + "</cislofaktury>" + Environment.NewLine

                        ElseIf ovar(0) = "D" Then
                            ' The batch type stays empty without an auxiliary file; otherwise it
                            ' is looked up by the batch number in field 1.
                            Dim cTYPD As String = ""
                            If Not oDATAPOM Is Nothing Then
                                cTYPD = oDATAPOM.oFDAVKA.GetDVetaTyp(ovar(1))
                            End If

                            ' Val reads the leading number with a period as the decimal separator,
                            ' and the invariant culture writes it back with one, e.g. " 1234.50"
                            ' gives 1234.5.
                            cZADOST = cZADOST + "<polozka>" + Environment.NewLine + _
                                      "<cislodavky>" + ovar(1).Trim + "</cislodavky>" + Environment.NewLine + _
                                      "<typ>" + cTYPD + "</typ>" + Environment.NewLine + _
                                      "<obdobi>" + ovar(3) + ovar(2) + "</obdobi>" + Environment.NewLine + _
                                      "<cena>" + Val(ovar(6)).ToString(Globalization.CultureInfo.InvariantCulture) + "</cena>" + Environment.NewLine + _
                                      "</polozka>" + Environment.NewLine

                        End If
                    Next
                    ' One closing tag is written after all records, so each polozka sits inside
                    ' the faktura opened by the V record before it.
                    cZADOST = cZADOST + "</faktura>" + Environment.NewLine
                End If

                ' The opening tag is left unfinished; the next statement adds the name, date and
                ' content.
                cZADOST = cZADOST + "<soubor typ=""" + cTYP.ToLower + """"
            End If

            ' The name always ends in .211 whatever the real extension. The MD5 is computed over
            ' the same raw bytes that are Base64-encoded. session and ekomunikace stay open until
            ' PODPIS.
            cZADOST = cZADOST + " nazev=""" + cTYP + ".211"" datum=""" + dCas + """>" + Environment.NewLine + _
                      "<data>" + Convert.ToBase64String(File.ReadAllBytes(cDATAFILE)) + "</data>" + Environment.NewLine + _
                      "<md5>" + GetMD5File(cDATAFILE) + "</md5>" + Environment.NewLine + _
                      "</soubor>" + Environment.NewLine

            If cPOMFILE <> "" Then
                ' The auxiliary file's type and name come from its own file name.
                cZADOST = cZADOST + "<soubor typ=""" + System.IO.Path.GetFileNameWithoutExtension(cPOMFILE).ToLower + """" + _
                          " nazev=""" + System.IO.Path.GetFileNameWithoutExtension(cPOMFILE).ToUpper + ".211"" datum=""" + dCas + """>" + Environment.NewLine + _
                          "<data>" + Convert.ToBase64String(File.ReadAllBytes(cPOMFILE)) + "</data>" + Environment.NewLine + _
                          "<md5>" + GetMD5File(cPOMFILE) + "</md5>" + Environment.NewLine + _
                          "</soubor>" + Environment.NewLine
            End If
        ElseIf nPortalTyp = frmSend.PORTALY.OSTATNI Or nPortalTyp = frmSend.PORTALY.VZP Then
            ' Unlike ZPMV, the real extension is kept, after the possibly renamed type.
            cZADOST = cZADOST + "<Soubor Jmeno=""" + cTYP + IO.Path.GetExtension(cDATAFILE) + """ "

            If cTYP = "FDAVKA" Or cTYP = "VDAVKA" Then
                ' Text batches, in code page 852 as _DAVKA reads them, are inserted as XML text; every
                ' other file goes as Base64.
                cZADOST = cZADOST + "Format=""TEXT"">" + Security.SecurityElement.Escape(IO.File.ReadAllText(cDATAFILE, System.Text.Encoding.GetEncoding(852))) + "</Soubor>" + vbCrLf
            Else
                cZADOST = cZADOST + "Format=""BASE64"">" + Convert.ToBase64String(File.ReadAllBytes(cDATAFILE)) + "</Soubor>" + vbCrLf
            End If
        End If
    End Sub


    Public Sub PODPIS(ByVal oCERTIFIKATY As System.Security.Cryptography.X509Certificates.X509Certificate2)
        ' OSTATNI and VZP requests are signed; ZPMV requests only get their closing tags.
        If nPortalTyp = frmSend.PORTALY.OSTATNI Or nPortalTyp = frmSend.PORTALY.VZP Then
            cZADOST = cZADOST + "</Data>"

            Dim encode As New System.Text.UTF8Encoding()
            ' The signature covers the UTF-8 bytes of the closed Data text exactly as built, so
            ' that text must not change apart from the wrapping added below.
            Dim pbMessage As Byte() = encode.GetBytes(cZADOST)

            ' This OID is PKCS#7 signedData.
            Dim oObjectId As New System.Security.Cryptography.Oid("1.2.840.113549.1.7.2")
            Dim ContentInfo As New System.Security.Cryptography.Pkcs.ContentInfo(oObjectId, pbMessage)
            ' Detached: the signature does not contain the content, so a verifier takes the Data
            ' text from the document itself.
            Dim SignedCms As New System.Security.Cryptography.Pkcs.SignedCms(ContentInfo, True)
            Dim oCmsSigner As New System.Security.Cryptography.Pkcs.CmsSigner(System.Security.Cryptography.Pkcs.SubjectIdentifierType.IssuerAndSerialNumber, oCERTIFIKATY)
            ' The certificate is not embedded; the signer is identified only by issuer and serial
            ' number.
            oCmsSigner.IncludeOption = System.Security.Cryptography.X509Certificates.X509IncludeOption.None
            ' With silent set to False, the provider may show a prompt, e.g. for a PIN, while
            ' signing.
            SignedCms.ComputeSignature(oCmsSigner, False)

            ' The Base64 signature is broken into lines and placed between PKCS7 markers after the
            ' signed Data text.
            cZADOST = "<?xml version=""1.0"" encoding=""ISO-8859-2""?>" + vbCrLf + _
                      "<!DOCTYPE Komunikace>" + vbCrLf + _
                      "<Komunikace>" + vbCrLf + vbCrLf + _
                      cZADOST + vbCrLf + _
                      "<Podpis>" + vbCrLf + _
                      "-----BEGIN PKCS7-----" + vbCrLf + _
                      Convert.ToBase64String(SignedCms.Encode(), System.Base64FormattingOptions.InsertLineBreaks) + vbCrLf + _
                      "-----END PKCS7-----" + vbCrLf + _
                      "</Podpis>" + vbCrLf + _
                      "</Komunikace>"
        ElseIf nPortalTyp = frmSend.PORTALY.ZPMV Then
            cZADOST = cZADOST + "</session>" + Environment.NewLine + _
                      "</ekomunikace>"
        End If
    End Sub

    Public Sub SAVEZADOST()
        ' The folder is created when missing. WriteAllText without an encoding writes UTF-8,
        ' whatever encoding the XML declaration names.
        If Not System.IO.Directory.Exists(CESTY.CommonData + "\POZADAVKY") Then System.IO.Directory.CreateDirectory(CESTY.CommonData + "\POZADAVKY")
        File.WriteAllText(CESTY.CommonData + "\POZADAVKY\" + cFILEXML + ".XML", cZADOST)
    End Sub

    ''' <summary>
    ''' Encoding.Default bytes are hashed and returned as 32 lowercase hex characters.
    ''' </summary>
    Private Function GetMD5(ByVal input As String) As String
        Dim oMD5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim oHASH() As Byte = oMD5.ComputeHash(System.Text.Encoding.Default.GetBytes(input))
        Dim oResult As New System.Text.StringBuilder

        For i = 0 To oHASH.Length - 1
            oResult.Append(oHASH(i).ToString("x2"))
        Next

        Return oResult.ToString
    End Function

    ''' <summary>
    ''' The file is read again here, separately from the read used for its Base64 copy.
    ''' </summary>
    Private Function GetMD5File(ByVal cInputFile As String) As String
        Dim oMD5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim oHASH() As Byte = oMD5.ComputeHash(File.ReadAllBytes(cInputFile))
        Dim oResult As New System.Text.StringBuilder

        For i = 0 To oHASH.Length - 1
            oResult.Append(oHASH(i).ToString("x2"))
        Next

        Return oResult.ToString
    End Function

End Class

''' <summary>
''' Interni trida pro nacteni hodnot davky
''' </summary>
Public Class ZPMVCR
    Public cOBDOBIod As String = "XXXXXXXX"
    Public cOBDOBIdo As String = "        "
    Public oFDAVKA As _DAVKA

    Public Sub New(ByVal lRegistr As Boolean, ByVal cDATA As String, ByVal lFDavka As Boolean)
        If lRegistr Then
            ' In registration mode the batch is also read line by line in code page 852 to find
            ' the period.
            oFDAVKA = New _DAVKA(cDATA, False)

            Dim cLINES As String() = File.ReadAllLines(cDATA, System.Text.Encoding.GetEncoding(852))
            For Each cLINE As String In cLINES
                If Left(cLINE, 1) = "I" Then
                    Dim cOBDOBI As String = cLINE.Substring(73, 4) + cLINE.Substring(71, 2) + cLINE.Substring(69, 2)
                    If cOBDOBI < cOBDOBIod Then cOBDOBIod = cOBDOBI
                    If cOBDOBI > cOBDOBIdo Then cOBDOBIdo = cOBDOBI
                End If
            Next
            Dim dDo As New Date(CInt(Val(Left(cOBDOBIdo, 4))), CInt(Val(cOBDOBIdo.Substring(4, 2))), 1)
            ' The upper bound is moved to the month's last day, e.g. 20110315 gives 1 April minus
            ' one day, 20110331, and February 2012 gives 20120229.
            cOBDOBIdo = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, dDo)).ToString("yyyyMMdd")
        Else
            ' Outside registration mode the caller's flag is passed on to _DAVKA unchanged.
            oFDAVKA = New _DAVKA(cDATA, lFDavka)
        End If
    End Sub
End Class
