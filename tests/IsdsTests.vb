Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography.Pkcs
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' The data-box jobs against the stand-in that tests/run.sh starts, with the logins it gives it.
''' </summary>
Public Class IsdsTests
    Private Const SENDER As String = "firma01", SENDER_PWD As String = "Heslo123a"
    Private Const TEST_ICO As String = "9999910749"

    ''' <summary>
    ''' Reads a private instance field by name; a misspelt name throws NullReferenceException.
    ''' </summary>
    Private Shared Function Field(p_Object As Object, p_Name As String) As Object
        Return p_Object.GetType().GetField(p_Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p_Object)
    End Function

    ''' <summary>A watched folder's VREP subfolder holding an attachment.</summary>
    Private Shared Function FolderWithAttachment() As String
        Dim cDir As String = Folders.NewFolder("VREP")
        File.WriteAllText(Path.Combine(cDir, "zprava.pdf"), "%PDF-1.4 test")
        Return cDir
    End Function

    Private Shared Function RequestFile(ParamArray p_Lines() As String) As String
        Dim cFile As String = Path.Combine(FolderWithAttachment(), "#zprava.EKO")
        File.WriteAllLines(cFile, p_Lines)
        Return cFile
    End Function

    ''' <summary>The message inside a signed download: XML whose root declares xmlns:q.</summary>
    Private Shared Function SignedContent(p_Signature As Byte(), ByRef p_Names As XmlNamespaceManager) As XmlDocument
        Dim oCms As New SignedCms()
        oCms.Decode(p_Signature)
        ' Checks only the signature, not the signer's certificate chain.
        oCms.CheckSignature(True)
        Dim oDoc As New XmlDocument
        oDoc.LoadXml(Text.Encoding.UTF8.GetString(oCms.ContentInfo.Content))
        p_Names = New XmlNamespaceManager(oDoc.NameTable)
        ' The q prefix is bound to whatever URI the root declares, so the XPaths below do not
        ' depend on the namespace's value.
        p_Names.AddNamespace("q", oDoc.DocumentElement.GetAttribute("xmlns:q"))
        Return oDoc
    End Function

    <Fact>
    Public Sub Request_file_message_reaches_the_recipient_box_with_its_attachment()
        Dim oForm As New VREP.frmISDS
        Assert.True(oForm.GetParam(RequestFile("111", "zprava.pdf", "Výplatní pásky", "za listopad")))

        ' As frmISDS.btnOk_Click sends it, and then keeps the signed copy of the sent message.
        Dim oISDS As New ISDS.ISDS(SENDER, SENDER_PWD, False)
        Dim cAttachment As String = Field(oForm, "g_Attachement")
        Dim cId As String = Nothing
        ' "0000" means accepted; the new message's ID comes back through cId.
        Assert.Equal("0000", oISDS.ISDS_Send_Message(Field(oForm, "g_ISDS_ID"), Field(oForm, "g_Anotation"), cAttachment, Field(oForm, "g_IdAttachement"), Path.GetFileName(cAttachment), cId))
        Assert.Equal("Jan Novák", oISDS.ISDS_Get_User())
        Dim oNames As XmlNamespaceManager = Nothing
        ' The sender's signed copy of the sent message carries the same dmID.
        Dim oSent As XmlDocument = SignedContent(oISDS.ISDS_Get_SentMessage(cId).dmSignature, oNames)
        Assert.Equal(cId, oSent.SelectSingleNode("//q:dmDm/q:dmID", oNames).InnerText)

        ' Only the recipient's login can read the message; the download returns the attachment's
        ' content.
        Dim oVZP As New ISDS.ISDS("vzp01", "Vzp12345", False)
        Assert.Equal("%PDF-1.4 test", oVZP.ISDS_GET_Message(cId))
        Dim oReceived As XmlDocument = SignedContent(oVZP.ISDS_Get_SignedMessage(cId).dmSignature, oNames)
        ' Each annotation line of the request file ends with a new line.
        Assert.Equal("Výplatní pásky" & Environment.NewLine & "za listopad" & Environment.NewLine, oReceived.SelectSingleNode("//q:dmAnnotation", oNames).InnerText)
        Assert.Equal("application/pdf", oReceived.SelectSingleNode("//q:dmFile/@dmMimeType", oNames).Value)
        Assert.EndsWith("zprava.pdf", oReceived.SelectSingleNode("//q:dmFile/@dmFileDescr", oNames).Value)
        oForm.Dispose()
    End Sub

    <Fact>
    Public Sub Request_file_names_a_known_box_and_an_existing_attachment()
        Dim oDialogs As New Dialogs
        Using oDialogs
            ' Box 999 is unknown and chybi.pdf does not exist; each is refused with one message.
            Assert.False(New VREP.frmISDS().GetParam(RequestFile("999", "zprava.pdf")))
            Assert.False(New VREP.frmISDS().GetParam(RequestFile("111", "chybi.pdf")))
            Dim oPipe As New VREP.frmISDS
            ' In the pipe form the second field is the box ID, and no message is shown.
            Assert.True(oPipe.GetParam(RequestFile("XYZ|f2rm5cd|Eva Malá", "zprava.pdf")))
            Assert.Equal("f2rm5cd", Field(oPipe, "g_ISDS_ID"))
        End Using
        Assert.Equal({"Neznámá datová schránka", "Neexistující příloha pro odeslání"}, oDialogs.Texts)
    End Sub

    <Fact>
    Public Sub Wrong_password_and_unknown_box_are_refused()
        Dim cFile As String = Path.Combine(FolderWithAttachment(), "zprava.pdf")
        Dim cId As String = Nothing
        Dim oDialogs As New Dialogs
        Using oDialogs
            ' A wrong password returns "9999" and shows exactly one message.
            Assert.Equal("9999", New ISDS.ISDS(SENDER, "Spatne123", False).ISDS_Send_Message("i48ae3q", "x", cFile, "zprava.pdf", cId))
        End Using
        Assert.Single(oDialogs.Texts)
        Assert.Equal("**** Error *****", New ISDS.ISDS(SENDER, "Spatne123", True).ISDS_Get_CSSZ_Result("1001"))
        ' Outside Dialogs, so an unknown box must give "1214" without any modal window.
        Assert.Equal("1214", New ISDS.ISDS(SENDER, SENDER_PWD, False).ISDS_Send_Message("abc1234", "x", cFile, "zprava.pdf", cId))
    End Sub

    ''' <summary>Sends a form to the CSSZ test box and records it, as frmSend.SEND_CSSZ does.</summary>
    Private Shared Function SendToCssz(p_Main As VREP.frmMain, p_Form As String) As String
        Dim cFile As String = Path.Combine(FolderWithAttachment(), "RELDP.EKO")
        File.WriteAllText(cFile, p_Form)
        Dim cId As String = Nothing
        Assert.Equal("0000", New ISDS.ISDS(SENDER, SENDER_PWD, True).ISDS_Send_Message("9tsaf6s", "Podani RELDP", cFile, "Podani-RELDP.xml", cId))
        Directory.CreateDirectory(VREP.CESTY.CommonData & "CSSZ_RELDP\ISDS-" & cId)
        p_Main._XMLApp.AddAttributes("App/Portal", "ISDS_ID", {{"User", p_Main._Crypt.Encrypt(SENDER & "|" & SENDER_PWD)}, {"Id", cId},
                                     {"Time", Now.AddMinutes(-1).ToString}, {"Class", "CSSZ_RELDP"}, {"ICO", TEST_ICO}})
        Return cId
    End Function

    Private Shared Function Entry(p_Main As VREP.frmMain, p_Id As String) As XmlNode
        ' XmlNodeList returns Nothing for a missing index, so a removed entry gives Nothing
        ' instead of throwing.
        Return p_Main._XMLApp.Nodes("App/Portal/ISDS_ID[@Id='" & p_Id & "']")(0)
    End Function

    <Fact>
    Public Sub Form_sent_to_the_CSSZ_box_gets_its_answer_on_the_main_timer()
        Dim oMain As VREP.frmMain = VREP.My.MyProject.Forms.frmMain
        oMain._XMLApp = New VREP.XMLSetings("cXMLApp", {"MoonDirs", "Portal", "Certifikat"})
        oMain._XMLApp.DeleteSubNodes("App/Portal")
        oMain._Crypt = New ISDS.Crypt("0f8fad5b-d9cb-469f-a165-70867728950e", "CRYPT_KEY_PLACEHOLDER")
        Dim cOk As String = SendToCssz(oMain, "<RELDP xmlns=""http://schemas.cssz.cz/RELDP""><eldp09><comp vs=""" & TEST_ICO & """ /></eldp09></RELDP>")
        Dim cError As String = SendToCssz(oMain, "<RELDP xmlns=""urn:jiny""><eldp09 /></RELDP>")
        ' The third form's ID is replaced by "1", so its answer is not there yet.
        Dim cWaiting As String = SendToCssz(oMain, "<RELDP />")
        Entry(oMain, cWaiting).Attributes("Id").Value = "1"

        Dim oDialogs As New Dialogs(DialogResult.No)
        Using oDialogs
            ' One tick handles all three entries. The error message is answered No.
            oMain.GetType().GetMethod("Timer_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oMain, {Nothing, EventArgs.Empty})
        End Using
        oMain.Timer.Enabled = False

        Assert.True(File.Exists(VREP.CESTY.CommonData & "CSSZ_RELDP/ISDS-" & cOk & "/Ok.xml"))
        Assert.True(File.Exists(VREP.CESTY.CommonData & "CSSZ_RELDP/ISDS-" & cError & "/Error.xml"))
        Assert.Contains("3001", oDialogs.All)
        Assert.Null(Entry(oMain, cOk))
        Assert.Null(Entry(oMain, cError))
        ' An entry with no answer stays, its next check pushed more than three hours ahead.
        Assert.True(CDate(Entry(oMain, "1").Attributes("Time").Value) > Now.AddHours(3))
    End Sub

    <Fact>
    Public Sub Library_reads_the_CSSZ_answer_and_signed_messages()
        Dim oISDS As New ISDS.ISDS(SENDER, SENDER_PWD, True)
        Dim cFile As String = Path.Combine(FolderWithAttachment(), "zprava.pdf")
        Dim cId As String = Nothing
        Assert.Equal("0000", oISDS.ISDS_Send_Message("f2rm5cd", "Pro Evu", cFile, "application/pdf", "zprava.pdf", cId))
        ' A message to a box other than the CSSZ one has no CSSZ answer, so the result is Nothing.
        Assert.Null(oISDS.ISDS_Get_CSSZ_Result(cId))
        ' No answer at all, here from a proxy that is not there, is no answer yet either.
        Dim oProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' Port 1 refuses connections, so every request fails, and the proxy is restored even if
        ' the assertion fails.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:1")
        Try
            Assert.Null(oISDS.ISDS_Get_CSSZ_Result(cId))
        Finally
            Net.WebRequest.DefaultWebProxy = oProxy
        End Try

        Dim oNames As XmlNamespaceManager = Nothing
        Dim oReceived As XmlDocument = SignedContent(New ISDS.ISDS("firma02", "Heslo456b", True).ISDS_Get_SignedMessage(cId).dmSignature, oNames)
        Assert.Equal("Pro Evu", oReceived.SelectSingleNode("//q:dmAnnotation", oNames).InnerText)

        File.WriteAllText(cFile, "<pvpoj xmlns=""http://schemas.cssz.cz/pvpoj"" />")
        ' The CSSZ box answers this form; the answer carries the message ID as its CorrelationID
        ' and a class taken from the form's root, here CSSZ_PVPOJ.
        Assert.Equal("0000", oISDS.ISDS_Send_Message("9tsaf6s", "Podani PVPOJ", cFile, "Podani-PVPOJ.xml", cId))
        Dim oAnswer As New XmlDocument
        oAnswer.LoadXml(oISDS.ISDS_Get_CSSZ_Result(cId))
        Assert.Equal(cId, oAnswer.SelectSingleNode("//*[local-name()='CorrelationID']").InnerText)
        Assert.Equal("CSSZ_PVPOJ", oAnswer.SelectSingleNode("//*[local-name()='Class']").InnerText)
    End Sub

End Class
