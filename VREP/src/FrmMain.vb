Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Threading
Imports System.Web
''' <summary>
''' Tray form that runs the whole program. Load checks the network and any pending installer, starts
''' the update check on Worker, then does registration (CheckGUID) and the encryption certificate
''' check (CheckSifra). It then finds the MZDYMAIN.EXE folders, arms a watcher on each VREP
''' subfolder and restores the saved signing certificate. Timer then polls the queued portal entries
''' stored in _XMLApp.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Loaded from SIFRA.CER in the application folder by CheckSifra, which loads it again from
    ''' disk at its end whenever it returns True.
    ''' </summary>
    Public oSIFRA As X509Certificate2
    ''' <summary>
    ''' Set in frmMain_Load from SynchronizationContext.Current on the UI thread; Watcher_Created
    ''' uses it to move watcher events onto that thread.
    ''' </summary>
    Public uiContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Settings store with the sections MoonDirs, Portal and Certifikat, created first in
    ''' frmMain_Load because every later step reads or writes it.
    ''' </summary>
    Public _XMLApp As XMLSetings
    ''' <summary>
    ''' Signing certificate chosen through itmCertifikát; Nothing means none is chosen, and ShowWind
    ''' then opens frmSend for the user instead of sending on its own.
    ''' </summary>
    Public _Certifikat As X509Certificate2

    ''' <summary>
    ''' Decrypts the User attribute of App/Portal/ISDS_ID entries in Timer_Tick; the plain text must
    ''' split on "|" into at least two parts.
    ''' </summary>
    Public _Crypt As ISDS.Crypt

    ''' <summary>
    ''' Rows of three columns, indexed (row, column): a code, a seven-character box identifier and a
    ''' display name.
    ''' </summary>
    Public _AdresarISDS(,) As String = {{"111", "i48ae3q", "Všeobecná zdravotní pojišťovna"}, _
                                        {"201", "p3aaext", "Vojenská zdravodní pojišťovna"}, _
                                        {"205", "mk5ab8i", "Česká průmyslová zdravotní pojišťovna"}, _
                                        {"207", "q9iadw9", "Oborová zdravotní pojišťovna bank, pojišťoven .."}, _
                                        {"209", "5kpadkp", "Zaměstnanecká pojišťovna Škoda"}, _
                                        {"211", "9swaix3", "Zdravotní pojišťovna ministerstva vnitra"}, _
                                        {"213", "edyadmh", "Revírní bratrská pokladna"}, _
                                        {"CSSZ", "5ffu6xk", "Česká správa sociálního zabezpečení"}}

    ''' <summary>
    ''' Pairs of file extension (column 0, lower case, no dot) and the MIME type for it (column 1).
    ''' </summary>
    Public _AvailableExtension(,) As String = {{"gif", "image/gif"},
                                                  {"jpg", "image/jpeg"},
                                                  {"pdf", "application/pdf"},
                                                  {"rtf", "application/rtf"},
                                                  {"txt", "text/plain"},
                                                  {"xls", "application/vnd.ms-excel"},
                                                  {"xml", "application/xml"}}

    ''' <summary>
    ''' Keeps the tray tooltip within the NotifyIcon text length limit: a 75-character text becomes
    ''' its first 58 characters plus " ..." (62 characters), while a text of 60 characters or fewer
    ''' passes unchanged.
    ''' </summary>
    Private Sub SetTips(ByVal pcText As String)
        If pcText.Length > 60 Then
            pcText = pcText.Substring(0, 58) + " ..."
        End If
        NotifyIcon.Text = pcText
        NotifyIcon.BalloonTipText = pcText
    End Sub

    ''' <summary>
    ''' Records the folder of a found MZDYMAIN.EXE, creates its VREP subfolder (the one SetWatcher
    ''' watches) and renames any RELDP.EXE there to RELDP.EX; an old RELDP.EX is deleted first
    ''' because File.Move fails when the target exists.
    ''' </summary>
    Private Sub SetMoonDirs(ByVal p_File As System.IO.FileInfo)
        _XMLApp.Add("App/MoonDirs", "MoonDir", p_File.DirectoryName)

        If Not Directory.Exists(p_File.DirectoryName & "\VREP") Then
            Directory.CreateDirectory(p_File.DirectoryName & "\VREP")
        End If

        If File.Exists(p_File.DirectoryName & "\RELDP.EXE") Then
            If File.Exists(p_File.DirectoryName & "\RELDP.EX") Then
                File.Delete(p_File.DirectoryName & "\RELDP.EX")
            End If
            File.Move(p_File.DirectoryName & "\RELDP.EXE", p_File.DirectoryName & "\RELDP.EX")
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search for MZDYMAIN.EXE below one folder, calling itself for each subfolder and
    ''' passing every hit to SetMoonDirs.
    ''' </summary>
    Private Sub GetSubMoonDirs(ByVal p_SubDir As System.IO.DirectoryInfo)
        Dim aFiles() As System.IO.FileInfo = Nothing
        SetTips(My.Resources.ToolSearch + " - " + p_SubDir.FullName)
        ' A symbolic link is not followed, nor searched through by GetFiles: links such as Linux's
        ' /proc/<pid>/root lead back into the searched tree without end.
        If p_SubDir.Name.Substring(0, 1) = "$" OrElse (p_SubDir.Attributes And FileAttributes.ReparsePoint) <> 0 Then
            Exit Sub
        End If

        Try
            ' When the attributes read as 0, aFiles stays Nothing, the For Each below throws and
            ' the empty Catch swallows it, so that folder's files are skipped but its subfolders
            ' are still searched.
            If p_SubDir.Attributes <> 0 Then
                aFiles = p_SubDir.GetFiles("MZDYMAIN.EXE", System.IO.SearchOption.TopDirectoryOnly)
            End If


            For Each oFILE As System.IO.FileInfo In aFiles
                SetMoonDirs(oFILE)
            Next
        Catch ex As Exception
        End Try
        ' A separate Try, so that failing to list files (for example access denied) does not stop
        ' the descent into subfolders, and an unreadable subfolder list only ends this branch.
        Try
            For Each oDIR As System.IO.DirectoryInfo In p_SubDir.GetDirectories
                If oDIR.Attributes <> 0 Then
                    GetSubMoonDirs(oDIR)
                End If
            Next
        Catch ex2 As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Asks before a full search of every ready fixed or network drive; only the folders below each
    ''' drive root are passed to GetSubMoonDirs, so files in the root itself are not checked.
    ''' </summary>
    Private Sub GetMoonDirs()
        If MessageBox.Show("Vyhledat adresáře programu MOON ?", My.Resources.Hlavicka, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Dim aDRIVES() As DriveInfo = DriveInfo.GetDrives

            For Each oDRIVE As DriveInfo In aDRIVES
                If oDRIVE.DriveType = DriveType.Fixed Or oDRIVE.DriveType = DriveType.Network Then
                    If oDRIVE.IsReady Then
                        Dim oIO As New IO.DirectoryInfo(oDRIVE.Name)
                        For Each oDIR As IO.DirectoryInfo In oIO.GetDirectories
                            GetSubMoonDirs(oDIR)
                        Next
                        ' Resets the tooltip after each drive, because GetSubMoonDirs leaves the
                        ' last searched path in it.
                        SetTips(My.Resources.ToolEmpty)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stops and disposes every watcher SetWatcher made; slots left Nothing (folders without VREP,
    ''' or trailing slots) are skipped. The array itself is kept.
    ''' </summary>
    Public Sub ClearWatcher()
        For INDX As Integer = 0 To aWatcher.Length - 1
            If Not IsNothing(aWatcher(INDX)) Then
                aWatcher(INDX).EnableRaisingEvents = False
                aWatcher(INDX).Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Filled from index 0 in the order of the MoonDir entries that have a VREP folder, so any
    ''' slots beyond that stay Nothing.
    ''' </summary>
    Dim aWatcher() As FileSystemWatcher
    Public Sub SetWatcher()
        ' The upper bound is the count minus one; a count of 0 gives ReDim (-1), which is an empty
        ' array.
        ReDim aWatcher(_XMLApp.Count("App/MoonDirs") - 1)

        Dim INDX As Integer = 0
        For Each oNODE As XmlNode In _XMLApp.Nodes("App/MoonDirs/MoonDir")
            ' A folder without VREP gets no watcher and does not advance INDX, so the next watcher
            ' takes its slot.
            If Directory.Exists(oNODE.InnerText & "\VREP") Then
                Dim oW As New System.IO.FileSystemWatcher

                aWatcher(INDX) = oW
                oW.Path = Path.Combine(oNODE.InnerText, "VREP")
                ' Only new *.EKO files matter: just the Created event is handled.
                oW.Filter = "*.EKO"
                AddHandler oW.Created, AddressOf Watcher_Created

                Dim aFILE() As String

                ' Stale .EKO files are removed before watching starts, because the watcher reports
                ' only files created later; a locked file stays behind without a message.
                aFILE = Directory.GetFiles(oNODE.InnerText & "\VREP")
                For Each cFILE As String In aFILE
                    If Path.GetExtension(cFILE).ToUpper = ".EKO" Then
                        Try
                            File.Delete(cFILE)
                        Catch ex As Exception

                        End Try
                    End If
                Next


                Try
                    ' Puts this program's RELDP.EXE into the watched folder, overwriting the old
                    ' one; a missing source or a file in use is ignored.
                    File.Copy(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\RELDP.EXE", oNODE.InnerText & "\RELDP.EXE", True)
                Catch ex As Exception

                End Try


                ' Events start only after the cleanup and copy, so each watcher reports just files
                ' written from now on.
                oW.EnableRaisingEvents = True
                INDX += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on a watcher thread; Send is synchronous, so this thread waits until ShowWind has
    ''' finished on the UI thread.
    ''' </summary>
    Private Sub Watcher_Created(sender As Object, e As System.IO.FileSystemEventArgs)

        uiContext.Send(AddressOf ShowWind, e.FullPath)

    End Sub

    ''' <summary>
    ''' Picks one of three paths by file name and certificate: "#A.EKO" opens frmISDS; "A.EKO" with
    ''' no certificate chosen opens frmSend for the user; "A.EKO" with a certificate sends in the
    ''' background and reports only through balloons.
    ''' </summary>
    Private Sub ShowWind(ByVal p_IniFile As String)
        If System.IO.Path.GetFileNameWithoutExtension(p_IniFile).StartsWith("#") Then
            ' The tray icon is hidden while the form is open; when GetParam fails, the icon is
            ' shown again here.
            NotifyIcon.Visible = False
            If frmISDS.GetParam(p_IniFile) Then
                ' Setting TopMost on and then off brings the window to the front once without
                ' keeping it above other windows.
                frmISDS.TopMost = True
                frmISDS.Show()
                frmISDS.TopMost = False
                frmISDS.Focus()
            Else
                ' Disposing the default instance lets My.Forms make a new one on the next file.
                frmISDS.Dispose()
                NotifyIcon.Visible = True
            End If
        ElseIf IsNothing(_Certifikat) Then
            NotifyIcon.Visible = False
            If frmSend.GetParam(p_IniFile, _Certifikat) Then
                frmSend.TopMost = True
                frmSend.Show()
                frmSend.TopMost = False
                frmSend.Focus()
            Else
                frmSend.ZrusFile()
                frmSend.Close()
                frmSend.Dispose()
                NotifyIcon.Visible = True
            End If
        Else
            ' Background send: a new frmSend instance is never shown; SendData fills RESULT, which
            ' is read right after.
            NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, "Odesílám data na OSSZ", ToolTipIcon.Info)
            SetTips(My.Resources.StatusOdesilam)
            Dim Send As New frmSend
            If Send.GetParam(p_IniFile, _Certifikat) Then
                Send.TopMost = True
                Send.SendData()

                Dim cRESULT As String = Send.RESULT
                ' "Send" means delivered but still waiting for the portal (tooltip ToolPortal),
                ' "Ok" means accepted, and any other value is error text shown for 50000 ms.
                Select Case cRESULT
                    Case "Send"
                        NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, My.Resources.StatusProslo, ToolTipIcon.Info)
                        SetTips(My.Resources.ToolPortal)
                    Case "Ok"
                        NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, My.Resources.PodaniOK, ToolTipIcon.Info)
                        SetTips(My.Resources.ToolEmpty)
                    Case Else
                        NotifyIcon.ShowBalloonTip(50000, My.Resources.Hlavicka, cRESULT, ToolTipIcon.Error)
                        SetTips(My.Resources.ToolEmpty)
                End Select
            End If

            ' Cleanup runs whether or not GetParam succeeded, so the instance is always closed and
            ' disposed.
            Send.ZrusFile()
            Send.Close()
            Send.Dispose()

            NotifyIcon.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Registration: when no serial number exists but an earlier certificate or ISDS use is
    ''' recorded, a new GUID is sent with acti=new. Any serial number is then checked with acti=ver.
    ''' Returns True or ends the process.
    ''' </summary>
    Public Function CheckGUID() As Boolean
        If My.Settings.cSerialNumber = "" Then
            If My.Settings.cLastCertifikat <> "" OrElse My.Settings.cLastISDS_IDs <> "" Then
                Dim oGuid As New System.Guid

                oGuid = System.Guid.NewGuid
                My.Settings.cSerialNumber = oGuid.ToString

                Dim cPostData As String

                ' The user field is the certificate ID when a last certificate is recorded,
                ' otherwise the ISDS user name, URL-encoded in code page 1250.
                If My.Settings.cLastCertifikat <> "" Then
                    cPostData = "acti=new&guid=" + HttpUtility.UrlEncode(oGuid.ToString) + _
                                                "&user=" + HttpUtility.UrlEncode(My.Settings.cIdCertificat, System.Text.Encoding.GetEncoding(1250)) + _
                                                "&vers=" + HttpUtility.UrlEncode(Application.ProductVersion) + _
                                                "&prog=" + HttpUtility.UrlEncode(Application.ProductName)
                Else
                    cPostData = "acti=new&guid=" + HttpUtility.UrlEncode(oGuid.ToString) + _
                                                "&user=" + HttpUtility.UrlEncode(My.Settings.cISDSUser, System.Text.Encoding.GetEncoding(1250)) + _
                                                "&vers=" + HttpUtility.UrlEncode(Application.ProductVersion) + _
                                                "&prog=" + HttpUtility.UrlEncode(Application.ProductName)
                End If

                Dim oISDS As New WebClient
                oISDS.Headers.Add("Content-Type", "multipart/form-data")

                ' All parameters travel in the query string; the POST body is empty.
                Dim cResult As String = oISDS.UploadString("http://www.vendor.example/vb_prg.php?" & cPostData, "POST", "")
                If cResult = "Ok" Then
                    ' Settings are saved only on "Ok". Otherwise the new GUID lives only in memory
                    ' for this run: the check below still uses it, and the next start creates
                    ' another.
                    My.Settings.Save()
                End If
            End If
        End If

        If My.Settings.cSerialNumber <> "" Then
            Dim cPostData1 As String = "acti=ver&guid=" + HttpUtility.UrlEncode(My.Settings.cSerialNumber)

            Dim oISDS1 As New WebClient
            Dim cResult As String
            oISDS1.Headers.Add("Content-Type", "multipart/form-data")
            Try
                cResult = oISDS1.UploadString("http://www.vendor.example/vb_prg.php?" & cPostData1, "POST", "")
            Catch oNO As System.Net.WebException
                MessageBox.Show("Chyba při ověření programu!" + Environment.NewLine + oNO.Message, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' An unreachable server counts as a pass after the message, so the program still
                ' works offline.
                cResult = "Ok"
            End Try

            If cResult <> "Ok" Then
                MessageBox.Show(cResult, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Any reply other than "Ok" is shown as an error; Close followed by End stops the
                ' process at once.
                Me.Close()
                End
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Makes sure a valid SIFRA.CER exists. An expired file is deleted; offline, the user is asked
    ''' to insert removable media and SearchFilePelvoVex looks for a copy. A still missing file is
    ''' downloaded through MyRunner when online. Returns False when no certificate can be had.
    ''' </summary>
    Private Function CheckSifra() As Boolean
        If File.Exists(CESTY.CESTY.AppPath + "SIFRA.CER") Then
            oSIFRA = New X509Certificate2(CESTY.CESTY.AppPath + "SIFRA.CER")
            ' Compare below 0 means NotAfter lies before today's midnight, so a certificate that
            ' expires later today still counts as valid.
            If Date.Compare(oSIFRA.NotAfter, Now.Date) < 0 Then
                File.Delete(CESTY.CESTY.AppPath + "SIFRA.CER")

                If Not My.Computer.Network.IsAvailable Then
                    If MessageBox.Show("Platnost šifrovací certifikátu vypršela a nejste připojeni k internetu!" + Environment.NewLine + _
                                       "Pokud máte soubor tento soubor na výměnném médiu (disketa, flash, cd) nasaďte to médium a stlačte <Opakovat>", _
                                       My.Resources.Hlavicka, MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                        Return False
                    End If


                    ' The search result comes back through lFind and cFullName.
                    Dim FIND As New SearchFilePelvoVex("VREP\Sifra.cer")
                    If Not FIND.lFind Then
                        MessageBox.Show("Šifrovací certifikát neexistuje!", My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                    Try
                        File.Copy(FIND.cFullName, CESTY.CESTY.AppPath + "SIFRA.CER", True)
                    Catch ex As Exception
                        ' A failed copy only shows a message; the check after this block then
                        ' finds no file and, still offline, returns False.
                        MessageBox.Show("Šifrovací certifikát nelze nakopírovat!", My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If

            End If
        End If

        If Not File.Exists(CESTY.CESTY.AppPath + "SIFRA.CER") Then
            ' The download goes straight to SIFRA.CER; a True result from xPROVED(False) is
            ' handled here as failure.
            MyRunner.xSet(My.Resources.URLSifra, WebActions.DonwLoad, CESTY.CESTY.AppPath + "SIFRA.CER", "", "")
            If My.Computer.Network.IsAvailable Then
                If MyRunner.xPROVED(False) Then
                    MessageBox.Show("Nelze stáhnout šifrovací certifikát!", My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Else
                MessageBox.Show("Šifrovací certifikát neexistuje!", My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If
        oSIFRA = New X509Certificate2(CESTY.CESTY.AppPath + "SIFRA.CER")
        Return True
    End Function

    ''' <summary>
    ''' Called silently on the Worker thread at start and with p_Silent False from the menu. If the
    ''' server's INSTALL.XML is newer, it stages the installer and update files and then closes the
    ''' program, so that frmMain_FormClosed starts the installer.
    ''' </summary>
    Private Sub CheckForUpdate(ByVal Optional p_Silent As Boolean = True)

        If My.Computer.Network.IsAvailable Then
            Try


                Dim oWEB As New WebClient
                oWEB.DownloadFile("https://" & My.Settings.cDownloadUrl & Application.ProductName & "\INSTALL.XML", CESTY.CESTY.Temp & "Install.xml")

                Dim oXML As New XmlDocument
                oXML.Load(CESTY.CESTY.Temp & "Install.xml")

                Dim aVersion() As String = oXML.SelectSingleNode("Instalation").Attributes("Version").Value.Split(".")
                Dim aVerAPP() As String = Application.ProductVersion.Split(".")

                If (Val(aVerAPP(0)) < Val(aVersion(0))) OrElse _
               ((Val(aVerAPP(0)) = Val(aVersion(0))) AndAlso (Val(aVerAPP(1)) < Val(aVersion(1)))) OrElse _
               ((Val(aVerAPP(0)) = Val(aVersion(0))) AndAlso (Val(aVerAPP(1)) = Val(aVersion(1))) AndAlso (Val(aVerAPP(2)) < Val(aVersion(2)))) OrElse _
               ((Val(aVerAPP(0)) = Val(aVersion(0))) AndAlso (Val(aVerAPP(1)) = Val(aVersion(1))) AndAlso (Val(aVerAPP(2)) = Val(aVersion(2))) AndAlso (Val(aVerAPP(3)) < Val(aVersion(3)))) Then
                    oWEB.DownloadFile("https://" & My.Settings.cDownloadUrl & Application.ProductName & "\__INSTALL.ZIP", CESTY.CESTY.Temp & "\__INSTALL.ZIP")

                    Dim Z As New ICSharpCode.SharpZipLib.Zip.FastZip
                    ' An empty filter extracts every entry into Temp\INSTALL.
                    Z.ExtractZip(CESTY.CESTY.Temp & "__INSTALL.ZIP", CESTY.CESTY.Temp & "INSTALL", "")

                    File.Delete(CESTY.CESTY.Temp & "__INSTALL.ZIP")
                    If Not Directory.Exists(CESTY.CESTY.AppPath & "\install") Then
                        Directory.CreateDirectory(CESTY.CESTY.AppPath & "\install")
                    End If
                    ' The installer goes to the application folder itself and every other
                    ' extracted file to its install subfolder.
                    File.Copy(CESTY.CESTY.Temp & "INSTALL\PelvoVexInstall.exe", CESTY.CESTY.AppPath & "\PelvoVexInstall.exe", True)

                    For Each oFILE As String In Directory.EnumerateFiles(CESTY.CESTY.Temp & "INSTALL\")
                        If Path.GetFileName(oFILE).ToUpper <> "PELVOVEXINSTALL.EXE" Then
                            File.Copy(oFILE, CESTY.CESTY.AppPath & "\install\" & Path.GetFileName(oFILE), True)
                        End If
                    Next

                    ' The installer and Install.XML together in the application folder mark a
                    ' pending update: frmMain_Load ends at once while both exist, and
                    ' frmMain_FormClosed starts the installer.
                    File.Copy(CESTY.CESTY.Temp & "Install.xml", CESTY.CESTY.AppPath & "\Install.XML", True)

                    NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, "Je k dispozici nová verze programu!", ToolTipIcon.Info)

                    Dim cPostData As String = "acti=upd&guid=" + HttpUtility.UrlEncode(My.Settings.cSerialNumber) + _
                                              "&vers=" + HttpUtility.UrlEncode(Application.ProductVersion)

                    Using oISDS As New WebClient

                        oISDS.Headers.Add("Content-Type", "multipart/form-data")
                        Try
                            ' The reply is not used and web errors are swallowed, so a failed
                            ' notice does not stop the update.
                            Dim cResult As String = oISDS.UploadString("http://www.vendor.example/vb_prg.php?" & cPostData, "POST", "")
                        Catch no As System.Net.WebException

                        End Try

                    End Using

                    ' Invoke runs Close on the UI thread, because this method may be running on
                    ' Worker; closing fires frmMain_FormClosed, and End then stops the process.
                    Me.Invoke(New MethodInvoker(AddressOf Close))
                    End
                Else
                    If Not p_Silent Then
                        NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, "Program je aktuální!", ToolTipIcon.Info)
                    End If
                End If

            Catch ex As Exception
                ' Any failure (download, XML without a Version attribute, extraction, copy) is
                ' only reported; the program keeps running on its current version.
                MessageBox.Show("Chyba při kontrole nové verze programu!" + Environment.NewLine + ex.Message, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Finds the certificate with serial number cIDCERT in the CurrentUser personal store and
    ''' checks it with CertVerify. On success it puts its CN into oITEM and checks the item;
    ''' otherwise it returns Nothing and unchecks it. An empty serial matches nothing and shows no
    ''' message.
    ''' </summary>
    Private Function CertGet(ByRef oITEM As ToolStripMenuItem, cIDCERT As String) As X509Certificate2

        Dim aCOMMON() As String

        Dim STORE As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        STORE.Open(OpenFlags.OpenExistingOnly)

        ' validOnly is False, so expired certificates are found too and CertVerify can report
        ' them.
        Dim oCERT As X509Certificate2Collection = STORE.Certificates.Find(X509FindType.FindBySerialNumber, cIDCERT, False)
        STORE.Close()

        If (oCERT Is Nothing) OrElse (oCERT.Count = 0) OrElse Not CertVerify(oCERT(0)) Then
            If (cIDCERT <> "") Then
                MessageBox.Show("Certifikát byl zrušen", My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            CertGet = Nothing
            oITEM.Checked = False
        Else
            CertGet = oCERT.Item(0)
            aCOMMON = Split(oCERT.Item(0).SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines), Environment.NewLine)
            ' Takes the first subject line beginning with "CN=" and drops those three characters:
            ' "CN=Example Signer" gives "Example Signer".
            oITEM.Text = Array.Find(aCOMMON, Function(cVAL As String) cVAL.Substring(0, 3) = "CN=").Substring(3)
            oITEM.Checked = True
        End If
    End Function

    ''' <summary>
    ''' An expired certificate gives an error and False. One expiring within 30 days gives a warning
    ''' but True: today 1 March and NotAfter 20 March is before 31 March, so the user is warned.
    ''' </summary>
    Private Function CertVerify(ByVal oCERT As X509Certificate2) As Boolean
        If Date.Compare(oCERT.NotAfter, Now.Date) < 0 Then
            MessageBox.Show("Certifikát je neplatný - platnost skončila k " & oCERT.NotAfter.ToString, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
            CertVerify = False
        Else
            If Date.Compare(oCERT.NotAfter, DateAdd(DateInterval.Day, 30, Now.Date)) < 0 Then
                MessageBox.Show("Platnost certifikátu skončí k " & oCERT.NotAfter.ToString, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            CertVerify = True
        End If
    End Function

    Private Sub frmMain_FormClosed(ByVal sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The tray icon goes with the form: left to End's finalizers, Mono's hangs or fails on the
        ' closed display.
        NotifyIcon.Dispose()
        ' Both files exist only after CheckForUpdate staged an update; the installer gets this
        ' program's path and "Install.XML" joined by a comma as its single argument.
        If File.Exists(CESTY.CESTY.AppPath + "\PelvoVexInstall.exe") Then
            If File.Exists(CESTY.CESTY.AppPath + "\Install.XML") Then
                Process.Start(CESTY.CESTY.AppPath + "\PelvoVexInstall.exe", Application.ExecutablePath + ",Install.XML")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Order matters: _XMLApp first, then the pending-update check, the update worker, registration
    ''' and the certificate file, then folders, watchers, uiContext, the signing certificate and
    ''' finally Timer.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The key uses the serial number as it stands now, before My.Settings.Reload and CheckGUID
        ' run.
        _Crypt = New ISDS.Crypt(My.Settings.cSerialNumber, "CRYPT_KEY_PLACEHOLDER")
        _XMLApp = New XMLSetings("cXMLApp", New String() {"MoonDirs", "Portal", "Certifikat"})
        SetTips(My.Resources.ToolStart)

        ' Offline, the user may go on or end the program here.
        If Not My.Computer.Network.IsAvailable Then
            If MessageBox.Show("Nejste připojeni k internetu, " & Environment.NewLine & _
                               "bude povolen pouze výstup na výměnné zařízení !" & Environment.NewLine & _
                               "Pokračovat ?", My.Resources.Hlavicka, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Me.Close()
                End
            End If
        End If

        If File.Exists(CESTY.CESTY.AppPath & "\PelvoVexInstall.exe") Then
            ' A staged update is waiting: end now so that the update can run.
            If File.Exists(CESTY.CESTY.AppPath & "Install.XML") Then
                Me.Close()
                End
            End If

            ' The updater may still be ending: its file is tried again for a while, then left.
            Dim nTry As Integer = 0
            ' The loop ends once the file is gone or after 20 failed deletes spaced 500 ms apart,
            ' about 10 seconds; nTry grows only on a failed delete.
            Do While File.Exists(CESTY.CESTY.AppPath & "\PelvoVexInstall.exe") AndAlso nTry < 20
                Try
                    File.Delete(CESTY.CESTY.AppPath & "PelvoVexInstall.exe")
                Catch ex As Exception
                    nTry += 1
                    Thread.Sleep(500)
                End Try
            Loop
        End If

        ' The update check runs on a background thread, alongside the rest of Load.
        Worker.RunWorkerAsync("Update")

        My.Settings.Reload()
        ' CheckGUID returns True or ends the process itself, so the False case here comes from
        ' CheckSifra.
        If Not CheckGUID() OrElse Not CheckSifra() Then
            Me.Close()
            End
        End If

        SetTips(My.Resources.ToolEmpty)

        ' Only when no folder is known yet, typically on the first run, does the user get offered
        ' the drive search.
        If _XMLApp.Count("App/MoonDirs") = 0 Then
            GetMoonDirs()
        End If

        SetWatcher()

        Dim INDX As Integer
        INDX = _XMLApp.Count("App/Portal")

        If INDX > 0 Then
            SetTips(My.Resources.ToolPortal)
            ' INDX is the number of pending portal entries, shown in the balloon.
            NotifyIcon.ShowBalloonTip(1, My.Resources.Hlavicka, My.Resources.ToolPortalBaloon + INDX.ToString, ToolTipIcon.Info)
        End If

        uiContext = SynchronizationContext.Current

        Dim CNodes As XmlNodeList = _XMLApp.Nodes("App/Certifikat")

        ' Restores the saved serial number from the first Certifikat node; an empty value gives
        ' Nothing without a message.
        _Certifikat = CertGet(itmCertifikát, CNodes(0).InnerText)

        ' The first poll comes after 1 second; Timer_Tick then sets 60 seconds.
        Timer.Interval = 1000
        Timer.Enabled = True
    End Sub


    Private Sub Worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        ' Only the "Update" argument does anything.
        If e.Argument = "Update" Then
            CheckForUpdate()
        End If

    End Sub

    Private Sub itmKonec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmKonec.Click
        ' Asks for confirmation only while portal entries are pending; the default button is No.
        If _XMLApp.Count("App/Portal") = 0 OrElse _
            MessageBox.Show("Program čeká na odezvu ČSSZ !" & Environment.NewLine & "Chcete jej přesto ukončit ?", _
                            My.Resources.Hlavicka, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Me.Close()
            End
        End If
    End Sub

    Private Sub itmAdresare_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmAdresare.Click
        NotifyIcon.Visible = False
        frmDirs.Show()
    End Sub

    Private Sub itmOprogramu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmOprogramu.Click
        NotifyIcon.Visible = False
        frmAbout.Show()
    End Sub

    ''' <summary>
    ''' Two passes over App/Portal. CorrelationId entries are asked through clsGov and removed when
    ''' Response returns True. ISDS_ID entries that are due are queried through ISDS and removed
    ''' once a result arrives. The timer is off while this runs, so a long poll cannot overlap the
    ''' next tick.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Dim aFORDELETE() As String = Nothing
        Dim lDELETE As Boolean = False

        Timer.Enabled = False

        For Each oNODE As XmlNode In _XMLApp.Nodes("App/Portal/CorrelationId")
            ' Makes this entry current, so that GetAttribut reads its Action.
            _XMLApp.SetCurrentNode("App/Portal/CorrelationId", "Id", oNODE.Attributes("Id").Value)
            Dim autoID As clsGov
            ' Action "Poll" uses the Submission_poll template; any other value uses
            ' Delete_request.
            If _XMLApp.GetAttribut("Action") = "Poll" Then
                autoID = New clsGov(My.Resources.Submission_poll)
            Else
                autoID = New clsGov(My.Resources.Delete_request)
            End If
            Dim lRESULT As Boolean
            lRESULT = autoID.Response(oNODE.Attributes("Id").Value, False)
            If lRESULT Then
                If aFORDELETE Is Nothing Then
                    ' Grows the array by one per hit: the first ReDim gives length 1, and each
                    ' later ReDim (Length) adds one slot, so the new Id goes into the last index.
                    ReDim Preserve aFORDELETE(0)
                Else
                    ReDim Preserve aFORDELETE(aFORDELETE.Length)
                End If
                aFORDELETE(aFORDELETE.Length - 1) = oNODE.Attributes("Id").Value

            End If
        Next

        ' Deleting after the loop keeps the node list unchanged while it is being enumerated.
        If aFORDELETE IsNot Nothing Then
            lDELETE = True
            For Each cDEL As String In aFORDELETE
                _XMLApp.Delete("//App/Portal/CorrelationId", "Id", cDEL)
            Next
        End If
        aFORDELETE = Nothing

        For Each oNODE As XmlNode In _XMLApp.Nodes("App/Portal/ISDS_ID")
            _XMLApp.SetCurrentNode("App/Portal/ISDS_ID", "Id", oNODE.Attributes("Id").Value)
            ' Only entries whose Time has passed are queried; the others wait for a later tick.
            If CDate(oNODE.Attributes("Time").Value) <= Now Then
                ' The decrypted text splits on "|"; the first two parts are the first two
                ' ISDS.ISDS constructor arguments.
                Dim cCREDENTIALS() As String = _Crypt.Decrypt(oNODE.Attributes("User").Value).Split("|")
                Dim lISACTIVE As Boolean
                ' For the two listed ICO values lISACTIVE is False, so ISDS.ISDS receives True as
                ' its third argument; every other ICO gives False.
                lISACTIVE = (Not (oNODE.Attributes("ICO").Value = "9999910749")) And (Not (oNODE.Attributes("ICO").Value = "25369034"))

                Dim oISDS As New ISDS.ISDS(cCREDENTIALS(0), cCREDENTIALS(1), Not lISACTIVE)
                Dim cRESULT As String
                cRESULT = oISDS.ISDS_Get_CSSZ_Result(oNODE.Attributes("Id").Value)
                If IsNothing(cRESULT) Then
                    ' No result yet: the entry is due again in 4 hours (checked at 10:00, next at
                    ' 14:00), and CheckToUpdate(True) marks the change for saving.
                    oNODE.Attributes("Time").Value = DateAdd(DateInterval.Hour, 4, Now).ToString
                    _XMLApp.CheckToUpdate(True)
                Else

                    ' The error marker skips processing but still lets the entry be removed; for
                    ' any other result, constructing clsGov with True handles it.
                    If cRESULT <> "**** Error *****" Then
                        Dim oRESULT As New clsGov(cRESULT, True)
                    End If

                    If aFORDELETE Is Nothing Then
                        ReDim Preserve aFORDELETE(0)
                    Else
                        ReDim Preserve aFORDELETE(aFORDELETE.Length)
                    End If

                    aFORDELETE(aFORDELETE.Length - 1) = oNODE.Attributes("Id").Value

                End If
            End If
        Next

        If aFORDELETE IsNot Nothing Then
            lDELETE = True
            For Each cDEL As String In aFORDELETE
                _XMLApp.Delete("//App/Portal/ISDS_ID", "Id", cDEL)
            Next
        End If

        Dim INDX As Integer
        INDX = _XMLApp.Count("App/Portal")

        ' The tooltip changes only when something was removed or entries remain; once the last
        ' entry is gone, a balloon says all are done.
        If lDELETE Or (INDX <> 0) Then
            If INDX = 0 Then
                NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, "Všechny požadavky na portál byly zpracovány!", ToolTipIcon.Info)
                SetTips(My.Resources.ToolEmpty)
            Else
                SetTips(My.Resources.ToolPortalBaloon + INDX.ToString)
            End If
        End If

        ' Every later poll comes 60 seconds after the previous one finishes.
        Timer.Interval = 60000
        Timer.Enabled = True
    End Sub

    Private Sub itmDownLoad_Click(sender As Object, e As System.EventArgs) Handles itmDownLoad.Click
        CheckForUpdate(False)
    End Sub

    Private Sub itmPrehled_Click(sender As Object, e As System.EventArgs) Handles itmPrehled.Click
        NotifyIcon.Visible = False
        frmPrehled.Show()
    End Sub

    ''' <summary>
    ''' Works as a toggle: with no certificate, the user picks one and its serial number is saved to
    ''' App/Certifikat; with one chosen, a click clears it.
    ''' </summary>
    Private Sub itmCertifikát_Click(sender As Object, e As System.EventArgs) Handles itmCertifikát.Click
        If IsNothing(_Certifikat) Then
            Dim STORE As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            STORE.Open(OpenFlags.OpenExistingOnly)

            ' A store opened by name alone lies under CurrentUser; ReadWrite creates it when
            ' missing, and certificates added to it remain there between runs.
            Dim oGOODCERT As New X509Store("Platne")
            oGOODCERT.Open(OpenFlags.ReadWrite)

            For Each cCERT As X509Certificate2 In STORE.Certificates
                ' Both bounds are strict against today's midnight, so a certificate whose
                ' NotBefore is later today is not offered.
                If (Date.Compare(cCERT.NotAfter, Date.Today) > 0) And (Date.Compare(cCERT.NotBefore, Date.Today) < 0) Then
                    oGOODCERT.Add(cCERT)
                End If
            Next

            Dim oCERT As X509Certificate2Collection
            oCERT = X509Certificate2UI.SelectFromCollection(oGOODCERT.Certificates, "Certifikáty", "Vyberte certifikát pro podpis", X509SelectionFlag.SingleSelection)
            STORE.Close()
            oGOODCERT.Close()

            ' Cancel gives an empty collection and changes nothing, but My.Settings.Save below
            ' still runs.
            If oCERT.Count = 1 Then
                If Date.Compare(oCERT(0).NotAfter, Now) > 0 Then
                    _Certifikat = oCERT(0)

                    ' Stored in the first Certifikat node so that CertGet restores the choice at
                    ' the next start.
                    _XMLApp.Nodes("App/Certifikat")(0).InnerText = _Certifikat.SerialNumber
                    _XMLApp.CheckToUpdate(True)


                    Dim aCOMMON() As String

                    aCOMMON = Split(_Certifikat.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines), Environment.NewLine)
                    itmCertifikát.Text = Array.Find(aCOMMON, Function(cVAL As String) cVAL.Substring(0, 3) = "CN=").Substring(3)
                    itmCertifikát.Checked = True
                End If
            End If
            My.Settings.Save()
        Else
            itmCertifikát.Checked = False
            itmCertifikát.Text = "Výběr certifikátu"
            ' With no certificate, the next ShowWind opens frmSend for the user instead of sending
            ' in the background.
            _Certifikat = Nothing
            _XMLApp.Nodes("App/Certifikat")(0).InnerText = ""
            _XMLApp.CheckToUpdate(True)
        End If

    End Sub
End Class
