Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The tray menu's overview of submissions with their protocols, and the watched folders.
''' </summary>
Public Class OverviewTests

    ''' <summary>Runs p_Test with CommonData in a new folder of its own (CESTY.ExtraPath).</summary>
    Private Shared Sub InOwnCommonData(p_Test As Action)
        ' The "N" format gives 32 hex digits with no hyphens, so every call gets a folder name no
        ' other run has used, and submissions left by earlier tests never reach the overview.
        VREP.CESTY.ExtraPath = "test-" & Guid.NewGuid().ToString("N")
        Try
            p_Test()
        Finally
            ' Reset in Finally so that a failed assertion in p_Test does not leave later tests
            ' reading and writing this test's folder.
            VREP.CESTY.ExtraPath = ""
        End Try
    End Sub

    ''' <summary>
    ''' Creates CommonData/p_Class/p_Id/ and writes each named file with the same small form, then
    ''' returns the folder with its trailing slash so that callers can append a file name directly,
    ''' as the data-box line does; with no names only the empty folder is made.
    ''' </summary>
    Private Shared Function Submission(p_Class As String, p_Id As String, ParamArray p_Files() As String) As String
        Dim cDir As String = VREP.CESTY.CommonData & p_Class & "/" & p_Id & "/"
        Directory.CreateDirectory(cDir)
        For Each cFile In p_Files
            ' Every file gets identical content, so the states asserted below rest on which file
            ' names a folder holds, not on what they say.
            File.WriteAllText(cDir & cFile, "<RELDP xmlns=""http://schemas.cssz.cz/RELDP"">" & vbCrLf & "  <eldp09 />" & vbCrLf & "</RELDP>")
        Next
        Return cDir
    End Function

    <Fact>
    Public Sub Overview_shows_each_submission_with_its_state_newest_first_and_its_protocol()
        InOwnCommonData(
            Sub()
                Dim oDialogs As New Dialogs
                Using oDialogs
                    ' The default instance is shown inside Using so that the message it gives for
                    ' an empty CommonData is caught; exactly that one text is expected.
                    VREP.My.MyProject.Forms.frmPrehled.Show()
                End Using
                Assert.Equal({"Nebylo nalezeno žádné podání."}, oDialogs.Texts)

                ' The folders' times order the rows: each comes a second after the one before.
                Submission("CSSZ_RELDP", "A", "Data.xml", "Ok.xml")
                ' 1100 ms rather than 1000 leaves a margin, so no two folders can share the same
                ' whole second even where times are kept only to seconds.
                Thread.Sleep(1100)
                Submission("CSSZ_ONZ", "B", "Data.xml", "Error.xml", "Ok.xml")
                Thread.Sleep(1100)
                Submission("CSSZ_HPN", "C")
                Thread.Sleep(1100)
                ' A message sent to a data box, with its signed copy from the stand-in, as frmISDS keeps it.
                Dim oISDS As New ISDS.ISDS("firma01", "Heslo123a", False)
                Dim cXml As String = Path.Combine(Folders.NewFolder(), "podani.xml")
                File.WriteAllText(cXml, "<pvpoj xmlns=""http://schemas.cssz.cz/pvpoj"">" & vbLf & "  <zam jmeno=""Eva"" />" & vbLf & "</pvpoj>")
                Dim cId As String = Nothing
                ' The send must return "0000" before the test goes on; cId, passed ByRef from
                ' Nothing, comes back as the message id that names the folder below.
                Assert.Equal("0000", oISDS.ISDS_Send_Message("i48ae3q", "Prehled", cXml, "podani.xml", cId))
                ' The signed copy is stored as Ok.zfo in the folder "111/ISDS-<id>/", appended to
                ' the path that Submission returns.
                File.WriteAllBytes(Submission("111", "ISDS-" & cId) & "Ok.zfo", oISDS.ISDS_Get_SentMessage(cId).dmSignature)

                Dim oForm As New VREP.frmPrehled
                oForm.Show()
                Dim oRows = oForm.grdData.Rows.Cast(Of DataGridViewRow)().ToList()
                ' The data-box folder was made last, so it is the first row; the others follow in
                ' reverse order of creation.
                Assert.Equal({"ISDS-" & cId, "C", "B", "A"}, oRows.Select(Function(r) CStr(r.Cells("ID").Value)))
                Assert.Equal({"111", "CSSZ_HPN", "CSSZ_ONZ", "CSSZ_RELDP"}, oRows.Select(Function(r) CStr(r.Cells("DRUH").Value)))
                ' Worked states: A has Data.xml and Ok.xml and gives 2, B gives 1 because it has
                ' Error.xml although Ok.xml is also there, C has no files and gives 0, and the
                ' data-box folder with Ok.zfo gives 2.
                Assert.Equal({2, 0, 1, 2}, oRows.Select(Function(r) CInt(r.Cells("STATUS").Value)))

                ' 'Ukaž' on the data-box message writes its protocol from the signed message.
                Using New Dialogs
                    ' ZOBRAZ is not public, so it is called through reflection with the grid as
                    ' sender and a click in the "Ukaz" column of row 0, which is the data-box row
                    ' since rows run newest first.
                    oForm.GetType().GetMethod("ZOBRAZ", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {oForm.grdData, New DataGridViewCellEventArgs(oForm.grdData.Columns("Ukaz").Index, 0)})
                End Using
                Dim cIsds As String = File.ReadAllText(VREP.CESTY.CommonData & "111/ISDS-" & cId & "/Protokol.HTM")
                Assert.Contains("<TD width=400 >Id podání</TD><TD>" & cId & "</TD>", cIsds)
                ' The sent form is escaped into the page: each < becomes &lt;, each space &nbsp;
                ' and the vbLf line break written above becomes <BR>.
                Assert.Contains("<B>Prehled<BR>podani.xml<BR>&lt;pvpoj&nbsp;xmlns=""http://schemas.cssz.cz/pvpoj""&gt;<BR>&nbsp;&nbsp;&lt;zam", cIsds)
                Assert.EndsWith("</B></NOBR></SAMP></TD></TR></TABLE></BODY></HTML>", cIsds)
                ' Closed so that the form does not stay open into the other tests.
                oForm.Close()
            End Sub)
    End Sub

    ''' <summary>
    ''' Each call rewrites Error.xml in the same folder "E" under CSSZ_RELDP and regenerates the
    ''' protocol, so every string a test gets back reflects only the answer it passed in.
    ''' </summary>
    Private Shared Function ErrorProtocol(p_GovTalkDetails As String, p_Body As String) As String
        Dim cDir As String = Submission("CSSZ_RELDP", "E", "Data.xml")
        File.WriteAllText(cDir & "Error.xml", "<GovTalkMessage xmlns=""http://www.govtalk.gov.uk/CM/envelope""><Header><MessageDetails><GatewayTimestamp>2026-12-15T10:00:00</GatewayTimestamp>" &
                          "</MessageDetails></Header><GovTalkDetails>" & p_GovTalkDetails & "</GovTalkDetails><Body>" & p_Body & "</Body></GovTalkMessage>")
        ' The protocol is built for kind CSSZ_RELDP and id "E", with "Hlavička" as its third
        ' argument.
        VREP.My.MyProject.Forms.frmResult.GenerateHTML("CSSZ_RELDP", "E", "Hlavička")
        Return File.ReadAllText(cDir & "Protokol.HTM")
    End Function

    <Fact>
    Public Sub Protocol_lists_the_error_items_of_both_answer_formats()
        InOwnCommonData(
            Sub()
                ' Two items: an OK one, which must not be listed, and a WARNING one whose errMsg
                ' "E1;E2" is split at the semicolon into two red SAMP lines.
                Dim cItems As String = ErrorProtocol("<Keys><Key>1</Key></Keys>",
                    "<Message xmlns=""http://www.cssz.cz/XMLSchema/envelope""><Body><ProcessingResult><Details>" &
                    "<Item result=""OK"" errMsg="""" name=""dobre"" /><Item result=""WARNING"" errMsg=""E1;E2"" name=""spatne"" /></Details></ProcessingResult></Body></Message>")
                Assert.Contains("<TD>2026-12-15T10:00:00</TD>", cItems)
                Assert.Contains("Během zpracování vznikly chyby!", cItems)
                Assert.Contains("spatne", cItems)
                Assert.Contains("<SAMP style=""color:#800000"">E1</SAMP><BR><SAMP style=""color:#800000"">E2</SAMP>", cItems)
                Assert.DoesNotContain("dobre", cItems)
                ' Data.xml is shown escaped too; its indent of two spaces becomes two &nbsp;.
                Assert.Contains("&nbsp;&nbsp;&lt;eldp09&nbsp;/&gt;<BR>", cItems)

                Dim cOne As String = ErrorProtocol("<Keys><Key>1</Key></Keys>",
                    "<Message xmlns=""http://www.cssz.cz/XMLSchema/envelope""><Body><ProcessingResult><Details>" &
                    "<Item result=""ERROR"" errMsg=""E3"" name=""jedina"" /></Details></ProcessingResult></Body></Message>")
                Assert.Contains("<SAMP style=""color:#800000"">E3</SAMP>", cOne)

                ' With no Details, the text of Error is shown alone; the parsed value "Chybny
                ' <podpis>" is escaped again in the page rather than written as markup.
                Dim cSingle As String = ErrorProtocol("<Keys><Key>1</Key></Keys>",
                    "<Message xmlns=""http://www.cssz.cz/XMLSchema/envelope""><Body><ProcessingResult><Error><Text>Chybny &lt;podpis&gt;</Text></Error></ProcessingResult></Body></Message>")
                Assert.Contains("<B><TABLE>Chybny &lt;podpis&gt;</TABLE>", cSingle)

                ' The other answer format lists error elements under Protocol; unlike the first
                ' format, its WARNING entry is left out and only the ERROR one is expected.
                Dim cProtocol As String = ErrorProtocol("", "<ErrorResponse xmlns=""urn:chyba""><Application><Protocol>" &
                    "<error result=""ERROR"" errMsg=""Spatne ICO"" name=""ico"" /><error result=""WARNING"" errMsg=""Jen varování"" name=""x"" /></Protocol></Application></ErrorResponse>")
                Assert.Contains("<SAMP style=""color:#800000"">Spatne ICO</SAMP>", cProtocol)
                Assert.DoesNotContain("Jen varování", cProtocol)
            End Sub)
    End Sub

    ''' <summary>The watched folders in frmMain's settings; with p_Clear, none first.</summary>
    Private Shared Function MoonDirs(Optional p_Clear As Boolean = False) As IEnumerable(Of String)
        ' Every caller shares this one frmMain, so the settings it changes carry over to the later
        ' steps of a test.
        Dim oMain As VREP.frmMain = CsszTests.Main
        If p_Clear Then
            ' With p_Clear, _XMLApp is replaced by a fresh XMLSetings over the "cXMLApp" setting
            ' and every MoonDir node is removed, so callers start from an empty list.
            oMain._XMLApp = New VREP.XMLSetings("cXMLApp", {"MoonDirs", "Portal", "Certifikat"})
            oMain._XMLApp.DeleteSubNodes("App/MoonDirs")
        End If
        ' ToList fixes the list at this moment, so later changes to the settings do not alter what
        ' a caller already holds.
        Return oMain._XMLApp.Nodes("App/MoonDirs/MoonDir").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText).ToList()
    End Function

    <Fact>
    Public Sub Search_finds_each_payroll_folder_once_past_a_symbolic_link_loop()
        ' Cleared first so that the single expected entry can only come from this search.
        MoonDirs(True)
        Dim cRoot As String = Folders.NewFolder()
        Dim cFirma As String = Path.Combine(cRoot, "mzdy", "firma")
        Directory.CreateDirectory(cFirma)
        File.WriteAllText(Path.Combine(cFirma, "MZDYMAIN.EXE"), "")
        ' The link "zpet" inside firma points back at cRoot, so following links would lead from
        ' firma into mzdy and firma again without end; the test expects firma to be found exactly
        ' once.
        Process.Start("ln", "-s " & cRoot & " " & Path.Combine(cFirma, "zpet")).WaitForExit()
        CsszTests.Run("GetSubMoonDirs", New DirectoryInfo(Path.Combine(cRoot, "mzdy")))
        Assert.Equal({cFirma}, MoonDirs())
        ' Besides recording the folder, the search is expected to create a VREP folder in it.
        Assert.True(Directory.Exists(Path.Combine(cFirma, "VREP")))
    End Sub

    <Fact>
    Public Sub Folders_saved_on_close_get_VREP_and_watchers_and_a_removed_one_is_not_watched()
        Dim oMain As VREP.frmMain = CsszTests.Main
        Dim cOld As String = Folders.NewFolder(), cNew As String = Folders.NewFolder()
        File.WriteAllText(Path.Combine(cNew, "RELDP.EXE"), "")
        ' Only cOld is watched at first: it gets its VREP folder and SetWatcher runs before the
        ' dialog opens.
        MoonDirs(True)
        oMain._XMLApp.Add("App/MoonDirs", "MoonDir", cOld)
        Directory.CreateDirectory(Path.Combine(cOld, "VREP"))
        oMain.SetWatcher()
        ' Anything posted to this context runs on this thread only while the loop below pumps
        ' messages with DoEvents.
        oMain.uiContext = New WindowsFormsSynchronizationContext()

        Dim oDirs As VREP.frmDirs = VREP.My.MyProject.Forms.frmDirs
        oDirs.Show()
        ' Delete removes cOld, the only folder listed, so the later assertion sees cNew alone.
        oDirs.btnDelete.PerformClick()
        oDirs.FolderBrowserDialog.SelectedPath = cNew
        Using New Dialogs
            oDirs.btnAdd.PerformClick()
        End Using
        Assert.True(oDirs.btnDelete.Visible)
        ' The test expects the list to be saved on Close, so every assertion after this line reads
        ' the stored settings.
        oDirs.Close()

        Assert.Equal({cNew}, MoonDirs())
        Assert.Contains(cNew, VREP.My.Settings.cXMLApp)
        ' The RELDP.EXE marker written into cNew at the start is expected to leave RELDP.EX beside
        ' it.
        Assert.True(File.Exists(Path.Combine(cNew, "RELDP.EX")))
        ' A data-box request file in each: only the watched one is opened (and refused, its attachment missing).
        Dim oDialogs As New Dialogs
        Using oDialogs
            ' cOld's request names code 999 and cNew's names 111; neither attachment exists, so
            ' any request that is picked up is refused.
            File.WriteAllLines(Path.Combine(cOld, "VREP", "#stary.EKO"), {"999", "stary.pdf"})
            File.WriteAllLines(Path.Combine(cNew, "VREP", "#novy.EKO"), {"111", "novy.pdf"})
            ' Five seconds of DoEvents with 50 ms sleeps gives the watchers time to fire and their
            ' posted work time to run.
            Dim dEnd As Date = Now.AddSeconds(5)
            Do While Now < dEnd
                Application.DoEvents()
                Thread.Sleep(50)
            Loop
        End Using
        ' Watchers are removed before asserting, so that they cannot fire into later tests.
        oMain.ClearWatcher()
        ' Exactly one refusal is expected, from cNew; the file in cOld, which is no longer listed,
        ' must produce nothing.
        Assert.Equal({"Neexistující příloha pro odeslání"}, oDialogs.Texts)
    End Sub

End Class
