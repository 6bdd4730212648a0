Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Sending a CSSZ form over the internet, polling, and choosing the signing certificate, against the
''' gateway stand-in that tests/run.sh starts.
''' </summary>
Public Class CsszTests
    Private Const TEST_ICO As String = "9999910749"

    ''' <summary>
    ''' Every access returns the same My.Forms default instance, so the tests share one frmMain and
    ''' its fields. Prepare resets the parts that the tests read.
    ''' </summary>
    Friend Shared ReadOnly Property Main As VREP.frmMain
        Get
            Return VREP.My.MyProject.Forms.frmMain
        End Get
    End Property

    ''' <summary>frmMain as its Load leaves it: the settings, the encryption certificate, nothing pending.</summary>
    Private Shared Sub Prepare()
        Main._XMLApp = New VREP.XMLSetings("cXMLApp", {"MoonDirs", "Portal", "Certifikat"})
        ' Empties the pending submissions, so Pending().Count counts only what the current test
        ' adds; SendUnattended relies on it being exactly 1.
        Main._XMLApp.DeleteSubNodes("App/Portal")
        Main.oSIFRA = New X509Certificate2(New WebClient().DownloadData(VREP.My.Resources.Resources.URLSifra))
    End Sub

    ''' <summary>
    ''' Calls a private instance method of frmMain by name; the name must not be overloaded, or
    ''' GetMethod cannot choose one. Exceptions arrive wrapped in TargetInvocationException.
    ''' </summary>
    Friend Shared Sub Run(p_Method As String, ParamArray p_Args() As Object)
        Main.GetType().GetMethod(p_Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, p_Args)
        ' Keeps the main timer from ticking on its own, so pending entries move on only when a
        ' test calls Timer_Tick itself.
        Main.Timer.Enabled = False
    End Sub

    ''' <summary>
    ''' Takes the first "Jan Novák" certificate in the user's store My that has a private key,
    ''' expired or not. First throws if there is none, which fails the test at once.
    ''' </summary>
    Friend Shared Function UserCertificate() As X509Certificate2
        Dim oStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        oStore.Open(OpenFlags.ReadOnly)
        Return oStore.Certificates.Find(X509FindType.FindBySubjectName, "Jan Novák", False).Cast(Of X509Certificate2)().First(Function(c) c.HasPrivateKey)
    End Function

    ''' <summary>
    ''' Writes RELDP.EKO into a new VREP folder. p_Vs goes verbatim into the comp element, and
    ''' p_Before right after the root's start tag. For example, FormFile("vs=""ABC""") gives
    ''' &lt;comp vs="ABC" /&gt;, and p_Before "&lt;navic /&gt;" adds an element that the schema does
    ''' not expect.
    ''' </summary>
    Private Shared Function FormFile(p_Vs As String, Optional p_Before As String = "") As String
        Dim cFile As String = Path.Combine(Folders.NewFolder("VREP"), "RELDP.EKO")
        File.WriteAllText(cFile, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<RELDP xmlns=""http://schemas.cssz.cz/RELDP"">" & p_Before & vbCrLf &
                                 "  <eldp09>" & vbCrLf & "    <comp " & p_Vs & " />" & vbCrLf & "  </eldp09>" & vbCrLf & "</RELDP>" & vbCrLf)
        Return cFile
    End Function

    ''' <summary>
    ''' Each CorrelationId entry is one submission still waiting; its attributes are the ones Polled
    ''' sets: Id, URL, Time, Class, ICO and Action.
    ''' </summary>
    Private Shared Function Pending() As XmlNodeList
        Return Main._XMLApp.Nodes("App/Portal/CorrelationId")
    End Function

    Private Shared Function Folder(p_Id As String) As String
        ' Ends in a slash, so callers append a file name directly.
        Return VREP.CESTY.CommonData & "CSSZ_RELDP/" & p_Id & "/"
    End Function

    ''' <summary>Sends a form as frmMain does with a chosen certificate; gives its CorrelationID.</summary>
    Private Shared Function SendUnattended(p_File As String) As String
        ' With a certificate already chosen, ShowWind sends at once. The Dialogs block accepts its
        ' messages with OK.
        Main._Certifikat = UserCertificate()
        Using New Dialogs
            Run("ShowWind", p_File)
        End Using
        Assert.Equal(1, Pending().Count)
        Dim oEntry As XmlNode = Pending()(0)
        ' Puts the entry's time a minute in the past, as Polled does, so the next Timer_Tick finds
        ' it due instead of waiting.
        oEntry.Attributes("Time").Value = Now.AddMinutes(-1).ToString
        Return oEntry.Attributes("Id").Value
    End Function

    <Fact>
    Public Sub Tray_menu_chooses_and_drops_the_signing_certificate()
        Prepare()
        Main._Certifikat = Nothing
        ' The user's store holds the user's certificate (and not the portal's, which the portal jobs add).
        Dim oStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        oStore.Open(OpenFlags.ReadWrite)
        oStore.RemoveRange(oStore.Certificates.Find(X509FindType.FindBySubjectName, "Portal stand-in", False))
        ' The program's own list of valid certificates ("Platne") keeps the ones of earlier runs.
        Dim oValid As New X509Store("Platne")
        oValid.Open(OpenFlags.ReadWrite)
        ' Empties the list, so the choice starts from the user's store alone.
        oValid.RemoveRange(New X509Certificate2Collection(oValid.Certificates))
        Using New Dialogs
            Run("itmCertifikát_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.True(Main._Certifikat.HasPrivateKey)
        Assert.Equal(Main._Certifikat.SerialNumber, Main._XMLApp.Nodes("App/Certifikat")(0).InnerText)
        Assert.Equal("Jan Novák", Main.itmCertifikát.Text)
        Assert.True(Main.itmCertifikát.Checked)

        ' Not wrapped in Dialogs, so dropping must show no modal window, or the test would hang.
        Run("itmCertifikát_Click", Nothing, EventArgs.Empty)
        Assert.Null(Main._Certifikat)
        Assert.Equal("", Main._XMLApp.Nodes("App/Certifikat")(0).InnerText)
        Assert.False(Main.itmCertifikát.Checked)
    End Sub

    <Fact>
    Public Sub Form_with_a_chosen_certificate_is_sent_polled_and_deleted()
        Prepare()
        Dim cId As String = SendUnattended(FormFile("vs=""" & TEST_ICO & """"))
        Assert.Equal(32, cId.Length)
        For Each cFile In {"Data.xml", "Send.Xml", "Send_Response.xml"}
            Assert.True(File.Exists(Folder(cId) & cFile), cFile)
        Next

        ' The first tick polls: the answer is kept as Ok.xml and the entry stays, now to have its
        ' submission deleted.
        Run("Timer_Tick", Nothing, EventArgs.Empty)
        Assert.True(File.Exists(Folder(cId) & "Ok.xml"))
        Assert.Equal("Delete", Pending()(0).Attributes("Action").Value)

        ' The second tick sends the delete and removes the entry.
        Run("Timer_Tick", Nothing, EventArgs.Empty)
        Assert.True(File.Exists(Folder(cId) & "Delete_Response.Xml"))
        Assert.Equal(0, Pending().Count)
    End Sub

    <Fact>
    Public Sub Form_failing_the_gateway_check_gets_an_error_answer()
        Prepare()
        Dim cId As String = SendUnattended(FormFile("vs=""ABC"""))
        Dim oDialogs As New Dialogs(DialogResult.No)
        Using oDialogs
            Run("Timer_Tick", Nothing, EventArgs.Empty)
        End Using
        Assert.True(File.Exists(Folder(cId) & "Error.xml"))
        Assert.Contains("3001", oDialogs.All)
        Assert.Equal(0, Pending().Count)
    End Sub

    ''' <summary>
    ''' Builds a GovTalk error answer for p_Id: class CSSZ_RELDP, qualifier error, the TEST_ICO key
    ''' and one Error with the given number and text.
    ''' </summary>
    Private Shared Function ErrorAnswer(p_Id As String, p_Number As String, p_Text As String) As String
        Return "<GovTalkMessage xmlns=""http://www.govtalk.gov.uk/CM/envelope""><Header><MessageDetails><Class>CSSZ_RELDP</Class><Qualifier>error</Qualifier>" &
               "<CorrelationID>" & p_Id & "</CorrelationID><ResponseEndPoint PollInterval=""10"">https://vrep1-t.cssz.cz/VREP/poll</ResponseEndPoint></MessageDetails></Header>" &
               "<GovTalkDetails><Keys><Key>" & TEST_ICO & "</Key></Keys><GovTalkErrors><Error><Number>" & p_Number & "</Number><Text>" & p_Text & "</Text></Error></GovTalkErrors></GovTalkDetails><Body /></GovTalkMessage>"
    End Function

    ''' <summary>
    ''' Sets up one pending entry whose URL is a local server with a single answer, plus a Data.xml
    ''' for it. It then runs clsGov's poll directly and returns its result. The server answers only
    ''' one request.
    ''' </summary>
    Private Shared Function Polled(p_Answer As String, p_Id As String) As Boolean
        Directory.CreateDirectory(Folder(p_Id))
        File.WriteAllText(Folder(p_Id) & "Data.xml", "<RELDP />")
        Main._XMLApp.AddAttributes("App/Portal", "CorrelationId", {{"Id", p_Id}, {"URL", Gateway.Serve(p_Answer)}, {"Time", Now.AddMinutes(-1).ToString},
                                   {"Class", "CSSZ_RELDP"}, {"ICO", TEST_ICO}, {"Action", "Poll"}})
        Return New VREP.clsGov(VREP.My.Resources.Resources.Submission_poll).Response(p_Id)
    End Function

    <Fact>
    Public Sub Error_300_moves_the_submission_and_1701_gives_it_up()
        Prepare()
        Dim cOld As String = Guid.NewGuid().ToString("N"), cNew As String = Guid.NewGuid().ToString("N")
        ' Error 300 names the CorrelationID under which the submission continues. Here that is
        ' cNew, taken from the end of the text, so the response is False and the entry is renamed.
        Assert.False(Polled(ErrorAnswer(cOld, "300", "Podání se zpracovává pod CorrelationID " & cNew), cOld))
        Assert.True(File.Exists(Folder(cNew) & "Data.xml"))
        Assert.Equal(cNew, Pending()(0).Attributes("Id").Value)
        ' After the move the next poll is set in the future, not due at once.
        Assert.True(CDate(Pending()(0).Attributes("Time").Value) > Now)

        Dim cDown As String = Guid.NewGuid().ToString("N")
        Dim oDialogs As New Dialogs
        Using oDialogs
            ' Error 1701 ends the submission: Response is True and the error is shown to the user.
            Assert.True(Polled(ErrorAnswer(cDown, "1701", "Portál je nedostupný"), cDown))
        End Using
        Assert.Contains("1701", oDialogs.All)
    End Sub

    ''' <summary>Opens frmSend for a form, as frmMain does with no certificate chosen.</summary>
    Private Shared Function Opened(p_File As String) As VREP.frmSend
        ' Without a certificate, ShowWind opens frmSend. Dialogs(Cancel) clicks its Cancel button
        ' or closes it, and the tests then drive the default frmSend instance directly.
        Main._Certifikat = Nothing
        Using New Dialogs(DialogResult.Cancel)
            Run("ShowWind", p_File)
        End Using
        Return VREP.My.MyProject.Forms.frmSend
    End Function

    <Fact>
    Public Sub Form_failing_its_schema_shows_the_errors_and_asks()
        Prepare()
        ' The extra "<navic />" element makes the form fail its schema.
        Dim oSend As VREP.frmSend = Opened(FormFile("vs=""" & TEST_ICO & """", "<navic />"))
        Dim oDialogs As New Dialogs(DialogResult.No)
        Using oDialogs
            oSend.SendData()
        End Using
        ' The first message reports the validation errors and the second asks whether to send
        ' anyway; both are answered No.
        Assert.StartsWith("Chyba ověření XML", oDialogs.Texts(0))
        Assert.Equal("Vstupní soubor je chybný, opravdu odeslat ?", oDialogs.Texts(1))
        Assert.Equal("Chybný vstupní soubor, nelze odeslat !", oSend.RESULT)
    End Sub

    <Fact>
    Public Sub Form_for_a_disk_is_saved_as_a_signed_GovTalk_envelope()
        Prepare()
        Dim oSend As VREP.frmSend = Opened(FormFile("vs=""" & TEST_ICO & """"))
        ' Behind the licence check: the certificate file chosen and accepted.
        oSend.GetType().GetField("g_CERTIFIKAT", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oSend, UserCertificate())
        ' Saving to disk needs no gateway. The file goes into a new folder, and the name finally
        ' chosen is read back from SaveFileDialog.FileName.
        oSend.radDisk.Checked = True
        oSend.SaveFileDialog.InitialDirectory = Path.GetDirectoryName(FormFile(""))
        Using New Dialogs
            oSend.SendData()
        End Using
        Dim oSaved As New XmlDocument
        oSaved.Load(oSend.SaveFileDialog.FileName)
        Assert.Equal("CSSZ_RELDP", oSaved.SelectSingleNode("//*[local-name()='Class']").InnerText)
        ' The envelope's Key is the form's vs value.
        Assert.Equal(TEST_ICO, oSaved.SelectSingleNode("//*[local-name()='Key']").InnerText)
        Assert.NotEqual("", oSaved.SelectSingleNode("//*[local-name()='Signature']").InnerText)
    End Sub

End Class
