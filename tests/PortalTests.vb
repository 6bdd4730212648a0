Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' HOZ and PPPZ batches for the health insurers' portals, against the portal stand-ins that
''' tests/run.sh starts, and the answers they rest on from a server of the test's own.
''' </summary>
Public Class PortalTests

    ''' <summary>
    ''' VYSLEDKY is created first so that GetFiles does not throw on a fresh CommonData; only file
    ''' names are returned.
    ''' </summary>
    Private Shared Function Results() As String()
        Directory.CreateDirectory(VREP.CESTY.CommonData & "VYSLEDKY")
        Return Directory.GetFiles(VREP.CESTY.CommonData & "VYSLEDKY").Select(Function(f) Path.GetFileName(f)).ToArray()
    End Function

    ''' <summary>A request file and its batch; gives the request file, the batch in p_Batch.</summary>
    Private Shared Function Request(p_Kind As String, p_Lines() As String, ByRef p_Batch As String, ParamArray p_Batch_Lines() As String) As String
        Dim cDir As String = Folders.NewFolder("VREP")
        p_Batch = Path.Combine(cDir, p_Lines(1))
        File.WriteAllLines(p_Batch, p_Batch_Lines)
        ' The request is named p_Kind & "1.EKO", e.g. "@HOZ1.EKO".
        Dim cRequest As String = Path.Combine(cDir, p_Kind & "1.EKO")
        File.WriteAllLines(cRequest, p_Lines)
        Return cRequest
    End Function

    Private Shared Function Sent(p_Request As String) As String()
        ' VYSLEDKY is removed before each send, so aBefore is empty and Except returns every
        ' result this send writes.
        If Directory.Exists(VREP.CESTY.CommonData & "VYSLEDKY") Then Directory.Delete(VREP.CESTY.CommonData & "VYSLEDKY", True)
        Dim aBefore() As String = Results()
        ' The user certificate is set again before each send, so that each call starts with the
        ' same certificate.
        CsszTests.Main._Certifikat = CsszTests.UserCertificate()
        Using New Dialogs
            CsszTests.Run("ShowWind", p_Request)
        End Using
        Return Results().Except(aBefore).ToArray()
    End Function

    <Fact>
    Public Sub Batches_reach_the_portals_signed_and_their_protocols_are_kept()
        Dim cBatch As String = Nothing
        ' A HOZ batch for 207 is expected to give its XML, an HTM protocol and a PNG; the batch
        ' file is removed once sent.
        Dim aNew() As String = Sent(Request("@HOZ", {"207", "HOZ.txt"}, cBatch, "H0001 HOZ", "Z123456789 Novak Jan"))
        Assert.Contains(aNew, Function(f) f.StartsWith("207-") AndAlso f.EndsWith(".XML"))
        Assert.Contains(aNew, Function(f) f.EndsWith(".HTM"))
        Assert.Contains(aNew, Function(f) f.EndsWith(".PNG"))
        Assert.False(File.Exists(cBatch))

        ' A PPPZ batch gives XML and HTM but no PNG.
        aNew = Sent(Request("@PPPZ", {"111", "PPPZ.txt"}, cBatch, "P0001 PPPZ 11/2026"))
        Assert.Contains(aNew, Function(f) f.StartsWith("111-") AndAlso f.EndsWith(".XML"))
        Assert.Contains(aNew, Function(f) f.EndsWith(".HTM"))
        Assert.DoesNotContain(aNew, Function(f) f.EndsWith(".PNG"))
        Assert.False(File.Exists(cBatch))

        ' A text batch goes as XML text, read in code page 852.
        Dim cRequest As String = Request("@HOZ", {"207", "FDAVKA.211"}, cBatch)
        ' The batch left empty by Request is overwritten in code page 852; its & and <…> must
        ' appear escaped in the request that is sent.
        File.WriteAllText(cBatch, "H0001 Novák & syn <s.r.o.>", Text.Encoding.GetEncoding(852))
        Sent(cRequest)
        Assert.Contains(">H0001 Novák &amp; syn &lt;s.r.o.&gt;", LastRequest())
    End Sub

    Private Shared Function LastRequest() As String
        ' The newest file in POZADAVKY by LastWriteTime is taken; Last throws if the folder holds
        ' no files.
        Return File.ReadAllText(New DirectoryInfo(VREP.CESTY.CommonData & "POZADAVKY").GetFiles().OrderBy(Function(f) f.LastWriteTime).Last().FullName)
    End Function

    ''' <summary>
    ''' An F record padded to 69 characters and a V record padded to 168, the sums of the F widths
    ''' and the aV widths in RulesTests.
    ''' </summary>
    Private Shared ReadOnly g_FDavka() As String = {
        "F0001234570012011040115".PadRight(69),
        "V0000000001310320111504201103201112345678".PadRight(168)}

    <Fact>
    Public Sub Batch_reaches_ZPMV_with_its_login_and_a_wrong_password_is_refused()
        Dim cBatch As String = Nothing
        Dim aNew() As String = Sent(Request("@HOZ", {"211", "HOZ.txt", "12345678", "Heslo789c"}, cBatch, g_FDavka))
        Assert.Contains(aNew, Function(f) f.StartsWith("211-") AndAlso f.EndsWith(".XML"))
        Assert.False(File.Exists(cBatch))

        ' A price is written with a dot whatever the regional settings.
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' cs-CZ uses a comma as its decimal separator, so a price written through the current
        ' culture would not match; the culture is restored in Finally.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
        Try
            ' The D record is "D000001032011 " (14 characters) plus 16 spaces plus "12.50"
            ' right-aligned in 18, 48 characters in all, the sum of the D widths in RulesTests.
            Sent(Request("@HOZ", {"211", "FDAVKA.211", "12345678", "Heslo789c"}, cBatch, g_FDavka.Concat({"D000001032011 " & Space(16) & "12.50".PadLeft(18)}).ToArray()))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
        ' Worked value: "12.50" is expected as 12.5, with a dot and no trailing zero.
        Assert.Contains("<cena>12.5</cena>", LastRequest())

        ' Set here because this send goes straight to ShowWind instead of through Sent.
        CsszTests.Main._Certifikat = CsszTests.UserCertificate()
        Dim oDialogs As New Dialogs
        Using oDialogs
            CsszTests.Run("ShowWind", Request("@HOZ", {"211", "HOZ.txt", "12345678", "Spatne123"}, cBatch, g_FDavka))
        End Using
        Assert.Contains("chybné heslo", oDialogs.All)
        ' A refused login leaves the batch in place.
        Assert.True(File.Exists(cBatch))
    End Sub

    ''' <summary>A portal's answer, its Data signed by the certificate that the test serves as the portal's, or by p_Signer.</summary>
    Private Shared Function Answer(p_Data As String, p_Signed As String, Optional p_Signer As X509Certificate2 = Nothing) As String
        ' A detached signature (True) over the UTF-8 bytes of p_Signed, under the PKCS#7
        ' signedData content type; p_Signed may differ from p_Data, and that is how a mismatch is
        ' made.
        Dim oSigned As New SignedCms(New ContentInfo(New Oid("1.2.840.113549.1.7.2"), Text.Encoding.UTF8.GetBytes(p_Signed)), True)
        ' EndCertOnly puts only the signer's certificate in the signature; by default that is the
        ' user certificate, which the test also serves as the portal's.
        oSigned.ComputeSignature(New CmsSigner(SubjectIdentifierType.IssuerAndSerialNumber, If(p_Signer, CsszTests.UserCertificate())) With {.IncludeOption = X509IncludeOption.EndCertOnly}, True)
        ' The PKCS#7 block goes into Podpis with &#13;&#10; character references as its line
        ' breaks.
        Return "<Komunikace>" & p_Data & "<Podpis>-----BEGIN PKCS7-----&#13;&#10;" & Convert.ToBase64String(oSigned.Encode()) & "&#13;&#10;-----END PKCS7-----</Podpis></Komunikace>"
    End Function

    ''' <summary>Sends a batch through frmSend with the portal of row p_Row at p_Url; gives the messages and windows.</summary>
    Private Shared Function Answered(p_Kept As Boolean, p_Row As Integer, p_Url As String, ParamArray p_Lines() As String) As Dialogs
        Dim cBatch As String = Nothing
        Dim oSend As New VREP.frmSend
        Assert.True(oSend.GetParam(Request("@HOZ", p_Lines, cBatch, g_FDavka), CsszTests.UserCertificate()))
        oSend.ZP(p_Row, 3) = p_Url
        Dim oDialogs As New Dialogs
        Using oDialogs
            oSend.SendData()
        End Using
        ' p_Kept tells whether the batch file must still exist after the answer.
        Assert.Equal(p_Kept, File.Exists(cBatch))
        Return oDialogs
    End Function

    <Fact>
    Public Sub Portal_answers_that_keep_the_batch_or_are_shown()
        ' The user certificate as PEM, which Gateway.Serve offers as the portal's certificate.
        Dim cPem As String = "-----BEGIN CERTIFICATE-----" & vbLf & Convert.ToBase64String(CsszTests.UserCertificate().Export(X509ContentType.Cert)) & vbLf & "-----END CERTIFICATE-----"
        Dim cGood As String = "<Data Typ=""ODPOVED"" Ucel=""HOZ"" PZP_IdPodani=""A1"" PZP_Chyba=""0""><Soubor Jmeno=""PROTOKOL.HTM"" Format=""BASE64"">PEhUTUw+PC9IVE1MPg==</Soubor></Data>"

        ' The data carries A1 but the signature covers A2, so the signature check is expected to
        ' fail and the batch is kept.
        Assert.Contains("chyba podpisu", Answered(True, 1, Gateway.Serve(cPem, Answer(cGood, cGood.Replace("A1", "A2"))), "201", "HOZ.txt").Captions(0))

        ' Error code 3 with a TEXT file: the window is expected to show the text and carry "chyba
        ' - 3" in its caption.
        Dim oError As Dialogs = Answered(True, 1, Gateway.Serve(cPem, Answer(cGood.Replace("PZP_Chyba=""0""", "PZP_Chyba=""3""").Replace("Format=""BASE64"">PEhUTUw+PC9IVE1MPg==", "Format=""TEXT"">Chybná dávka"), "x")), "201", "HOZ.txt")
        Assert.Equal("Chybná dávka", oError.Texts(0))
        Assert.Contains("chyba - 3", oError.Captions(0))

        ' Signed by another key, whose certificate the signature carries: not the portal's.
        Dim oOther As New X509Certificate2(Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".local/share/vrep-stubs/portal.pfx"), "stub")
        ' The signature verifies against the certificate it carries, but that certificate is not
        ' the served one, so it is still refused.
        Assert.Contains("chyba podpisu", Answered(True, 1, Gateway.Serve(cPem, Answer(cGood, cGood, oOther)), "201", "HOZ.txt").Captions(0))

        ' A result that is no protocol is kept under the insurer's code and shown.
        Dim cResult As String = cGood.Replace("PROTOKOL.HTM", "VYSLEDEK.TXT")
        ' Not kept (False): the batch is removed and a text beginning with the Hlavicka resource
        ' and " - výsledek#" is shown.
        Assert.Contains(Answered(False, 1, Gateway.Serve(cPem, Answer(cResult, cResult)), "201", "HOZ.txt").Texts, Function(t) t.StartsWith(VREP.My.Resources.Resources.Hlavicka & " - výsledek#"))

        Dim cBadId As String = cGood.Replace("A1", "A/1")
        ' An id containing "/" is refused as a wrong submission number.
        Assert.Contains("chybné číslo podání", Answered(True, 1, Gateway.Serve(cPem, Answer(cBadId, cBadId)), "201", "HOZ.txt").Captions(0))

        Dim oZpmv As Dialogs = Answered(True, 5, Gateway.Serve(
            "<ekomunikace><session id=""0x1""><statuscode>100</statuscode><faktura><orgjednotka><icz>23457001</icz><ico>1</ico></orgjednotka><poskytovatel><ico>1</ico></poskytovatel><platce /></faktura></session></ekomunikace>",
            "<ekomunikace><session id=""0x1""><statuscode>210</statuscode><statusline>Chybná dávka</statusline></session></ekomunikace>"), "211", "HOZ.txt", "12345678", "Heslo789c")
        ' Worked text: statuscode 210 and its statusline are joined by " - ".
        Assert.Equal("210 - Chybná dávka", oZpmv.Texts(0))
        Assert.Contains("chyba přihlášení", oZpmv.Captions(0))
    End Sub

End Class
