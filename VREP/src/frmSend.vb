' Sends one prepared input file, either to a health-insurer portal or as a CSSZ_VREP submission,
' and then tracks the reply. GetParam must run first. It reads the file and sets g_SendPoj, which
' chooses the route: a file named "@HOZ…" or "@PPPZ…" goes to the portal, and anything else is
' wrapped in an envelope and gets the per-job resource manager. SendData or the OK button then
' runs SEND_POJ or SEND_CSSZ. SEND_CSSZ sends through a data box, through clsGov, or to disk,
' stores copies under a per-ID folder and records the ID in frmMain._XMLApp, which Timer_Tick then
' polls. Every close runs frmSend_FormClosed, which deletes the input file and restarts the main
' form's timer.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.X509Certificates

Public Class frmSend
    Private g_Cancel As Boolean                 'Bylo kliknuto na tlačítko storno
    Private g_ICO As String                     'ičo zpracovávané firmy
    Private g_JOB As String                     'Typ zpracovávané úlohy
    Private g_IniFile As String                 'Vstupní soubor k odeslání
    Private g_Id As String                      'Odpověď komunikace
    Private g_ISDS_ID As String                 'Odpověď komunikace
    Private g_Resource As Resources.ResourceManager    'Globální resource manager
    Private g_CERTIFIKAT As X509Certificate2    'V pripade zadaneho certifikatu
    ''' <summary>
    ''' Set together with g_CERTIFIKAT in GetParam. When True, SEND_CSSZ skips its questions and
    ''' error boxes, so a run with a preset certificate needs no user input.
    ''' </summary>
    Private g_ISCertifikat As Boolean           'True pokud se automaticky načetl certifikát
    Private g_ISActive As Boolean               'True pokud je zapnutý provoz
    'ZP
    Private g_ID_ZP As Integer                  'Cislo zadavajici pojistovny
    Private g_Action As Integer                 'Cislo odesilane akce
    Private g_File As String                    'Nazev souboru k odeslani
    ''' <summary>
    ''' Chooses the branch in btnOk_Click: True sends through Send_ZP, False through SEND_CSSZ.
    ''' </summary>
    Private g_SendPoj As Boolean                'Anonymni komunikace pro odeslání pojištěnců
    ''' <summary>
    ''' Holds "Ok" or "Send" on success, otherwise a formatted error text, for whoever reads RESULT
    ''' after the form closes.
    ''' </summary>
    Private _RESULT As String                   'Výstupní status
    ''' <summary>
    ''' Columns read here: 0 display name, 1 code matched against the first line of a portal input
    ''' file, 3 portal URL, 4 PORTALY value stored as a string. For example, code "211" matches row
    ''' 5, whose column 4 selects the ZPMV handling in Send_ZP.
    ''' </summary>
    Public ZP(,) As String = {
        {"Všeobecná zdravotní pojišťovna", "111", "VZP", "https://portal.vzp.cz/anonymous/portalzp", PORTALY.VZP, ""},
        {"Vojenská oborová zdravotní pojišťovna", "201", "VOZP", "https://portal.vozp.cz/", PORTALY.OSTATNI, "VYU_PROTOKOL"},
        {"Česká průmyslová zdravotní pojišťovna", "205", "CPZP", "https://portalz.cpzp.cz/", PORTALY.OSTATNI, ""},
        {"Oborová zdravotní pojišťovna", "207", "OZP", "https://portal.ozp.cz/", PORTALY.OSTATNI, "VYU_PROTOKOL"},
        {"Zdravotní pojišťovna Škoda", "209", "ZPS", "https://portal.zpskoda.cz/", PORTALY.OSTATNI, "VYU_PROTOKOL"},
        {"Zdravotní pojišťovna ministerstva vnitra", "211", "ZPMV", "https://eforms.zpmvcr.cz/DavkyServer/DavkyServer", PORTALY.ZPMV, ""},
        {"Revírní bratrská pokladna", "213", "RBP", "https://portal.rbp-zp.cz/", PORTALY.OSTATNI, "SchrankaVyu"},
        {"Zdravotní pojišťovna METAL-ALIANCE", "217", "ZPMA", "https://portal.zpma.cz/", PORTALY.OSTATNI, "VYU_PROTOKOL"},
        {"Zdravotní pojišťovna MEDIA", "228", "MEDIA", "https://mportal.mediazp.cz/", PORTALY.OSTATNI, "SchrankaZZ"}
    }
    ''' <summary>
    ''' Columns 1 and 0 (code and description) go to clsPORTAL.UVOD for the row picked by g_Action.
    ''' </summary>
    Public AKCE(,) As String = {
        {"Vyúčtování zdravotní péče", "VYU", 0},
        {"Odeslání registrací", "ORL", 0},
        {"Ověření rodných čísel", "VERPOJ", 500},
        {"Ověření zdravotního zařízení", "VERZZ", 20},
        {"Přehled plateb pojistného zaměstnavatele", "PPPZ", 0},
        {"Hromadné oznámení zaměstnavatele", "HOZ", 0}
    }
    ''' <summary>
    ''' Kept in ZP column 4. Send_ZP passes it to clsPORTAL and clsKOMUNIKACE and compares it with
    ''' ZPMV to decide whether a session is required.
    ''' </summary>
    Enum PORTALY
        VZP
        ZPMV
        OSTATNI
    End Enum
    
    Public Property RESULT() As String
        Get
            Return _RESULT
        End Get
        Set(ByVal value As String)
            _RESULT = value
        End Set
    End Property
    Public Function GetParam(p_IniFile As String, p_Cert As X509Certificate2) As Boolean
        Dim cdata() As String
        If Path.GetFileNameWithoutExtension(p_IniFile).StartsWith("@HOZ") Or Path.GetFileNameWithoutExtension(p_IniFile).StartsWith("@PPPZ") Then
            g_SendPoj = True
            cdata = File.ReadAllLines(p_IniFile)
            If Path.GetFileNameWithoutExtension(p_IniFile).StartsWith("@HOZ") Then
                g_Action = 5
            Else
                g_Action = 4
            End If
            g_File = Path.GetDirectoryName(p_IniFile) & "\" & cdata(1)
            ' The first line names the insurer by its code (ZP column 1); ZPMV's login and password
            ' may follow on lines 3 and 4.
            For g_ID_ZP = 0 To ZP.GetUpperBound(0)
                If ZP(g_ID_ZP, 1) = cdata(0).Trim Then Exit For
            Next
            If cdata.Length > 3 Then
                cmbISDS.Text = cdata(2)
                txtPasword.Text = cdata(3)
            End If
            g_IniFile = p_IniFile
            g_CERTIFIKAT = p_Cert
            g_ISCertifikat = Not IsNothing(p_Cert)
            Return True
        End If
        g_SendPoj = False

        'Naplnění parametrů
        Dim oCSSZ As CSSZ_VREP = New CSSZ_VREP(My.Resources.CSSZ_Message, File.ReadAllText(p_IniFile), Nothing, Nothing)
        If oCSSZ._CSSZEnvelope Is Nothing Then
            g_IniFile = p_IniFile
            Return False
        End If
        g_JOB = oCSSZ._Job
        g_ICO = oCSSZ._ICO
        g_IniFile = p_IniFile
        ' The resource set name is "VREP.res" followed by the job code. FormHeader, the XSD names,
        ' CSSZ_eType and GovTalk_Class are all read from this set later, so it must exist for
        ' every job the envelope can report.
        g_Resource = New Resources.ResourceManager("VREP.res" & g_JOB, System.Reflection.Assembly.GetCallingAssembly)
        Me.Text = g_Resource.GetObject("FormHeader")
        'Certifikát
        g_CERTIFIKAT = p_Cert
        If Not IsNothing(g_CERTIFIKAT) Then
            ' A supplied certificate locks every input field but leaves OK and Cancel enabled, and
            ' it is shown as signer straight away.
            Povol(False, True)
            txtSigner.Lines = Split(g_CERTIFIKAT.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines), Environment.NewLine)
            g_ISCertifikat = True
        Else
            g_ISCertifikat = False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs the same path as pressing OK, so a caller can send without user interaction once
    ''' GetParam has succeeded.
    ''' </summary>
    Public Sub SendData()
        btnOk_Click(btnOk, New System.EventArgs)

    End Sub
    ''' <summary>
    ''' Builds the request with clsPORTAL in the order UVOD, DATA, PODPIS, then exchanges it through
    ''' clsKOMUNIKACE. It returns False only when the connection cannot be set up; once the exchange
    ''' is attempted it returns True whatever KOMUNIKACE reports.
    ''' </summary>
    Private Function Send_ZP() As Boolean
        Dim oSESE As clsPORTAL = New clsPORTAL(Me.ZP(g_ID_ZP, 4), cmbISDS.Text.Trim, txtPasword.Text.Trim)        'Test pod nazvem uctu
        Dim oKOM As clsKOMUNIKACE = New clsKOMUNIKACE(Me.ZP(g_ID_ZP, 1), Me.ZP(g_ID_ZP, 4), Me.ZP(g_ID_ZP, 3), oSESE.cZADOST)
        ' A ZPMV portal also needs a session XML from the connection; the other portal types are
        ' checked only for initialization.
        If (Not oKOM.gbInitialized) OrElse (Me.ZP(g_ID_ZP, 4) = PORTALY.ZPMV And oKOM.oSessionXML Is Nothing) Then
            'Nastala chyba při připojení k portálu, chvilkový nedostupnost??
            Return False
        End If
        oSESE.UVOD(Me.ZP(g_ID_ZP, 0), Me.AKCE(g_Action, 1), Me.AKCE(g_Action, 0), oKOM.oSessionXML)
        If Me.ZP(g_ID_ZP, 4) = PORTALY.ZPMV Then
            oSESE.DATA(g_File, "")
        Else
            oSESE.DATA(g_File, "")
        End If
        oSESE.PODPIS(g_CERTIFIKAT)
        ' Only after a successful exchange is the request saved, the answer shown and the data
        ' file deleted.
        If oKOM.KOMUNIKACE(oSESE.cZADOST, 0) Then
            oSESE.SAVEZADOST()
            oKOM.ZOBRAZ()
            File.Delete(g_File)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Enables OK only for a certificate that loads and passes CertVerify. With no preset
    ''' certificate it loads the file in txtCertifikat with the typed password, and an empty
    ''' password or a failed load disables OK and clears the signer box. Once g_CERTIFIKAT is set,
    ''' later calls reuse it without loading again.
    ''' </summary>
    Private Sub VerifyOk()
        If IsNothing(g_CERTIFIKAT) Then
            If txtPasword.Text.Trim = "" Then
                btnOk.Enabled = False
                txtSigner.Text = ""
                Exit Sub
            End If
            Try
                g_CERTIFIKAT = New X509Certificate2(txtCertifikat.Text.Trim, txtPasword.Text.Trim)
            Catch ex As Exception
                btnOk.Enabled = False
                txtSigner.Text = ""
                Exit Sub
            End Try
        End If
        'Typ a podepsal
        txtSigner.Lines = Split(g_CERTIFIKAT.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines), Environment.NewLine)
        'Kontrola certifikát
        If CertVerify(g_CERTIFIKAT) Then
            btnOk.Enabled = True
            My.Settings.cLastCertifikat = txtCertifikat.Text
            ' Takes the subject line that starts with "CN=" and stores the rest of it, so
            ' "CN=Test" is stored as "Test".
            My.Settings.cIdCertificat = Array.Find(Split(g_CERTIFIKAT.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines), Environment.NewLine), Function(cVAL) cVAL.Substring(0, 3) = "CN=").Substring(3)
            ' frmMain.CheckGUID is called only while no serial number has been saved yet; the
            ' data-box branch of SEND_CSSZ does the same.
            If My.Settings.cSerialNumber = "" Then
                frmMain.CheckGUID()
            End If
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Rules for a data-box password: at least one digit, one capital and one lowercase letter, and
    ''' 8 to 32 characters from the listed set. "Abcdef12" passes; "abcdef12" fails because it has
    ''' no capital letter.
    ''' </summary>
    Private Sub VerifyISDS()
        If Regex.IsMatch(txtPasword.Text, "[0-9]") And
            Regex.IsMatch(txtPasword.Text, "[A-Z]") And
            Regex.IsMatch(txtPasword.Text, "[a-z]") And
            Regex.IsMatch(txtPasword.Text, "^[!#\$%&\(\)\*\+,-\.:=\?@\[\]_\{\|\}~0-9A-Za-z]{8,32}$") Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If
    End Sub
    ' Kontrola existence certifikátu
    Private Function CertGet(ByRef oITEM As ToolStripMenuItem, ByVal cIDCERT As String) As X509Certificate2
        Dim oCollCert As X509Certificate2Collection
        Dim MyStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        MyStore.Open(OpenFlags.OpenExistingOnly)
        oCollCert = MyStore.Certificates.Find(X509FindType.FindBySerialNumber, cIDCERT, False)
        If oCollCert Is Nothing OrElse oCollCert.Count = 0 OrElse (Not CertVerify(oCollCert(0))) Then
            If cIDCERT <> "" Then   'True pokud se ctou nastaveni, tudy neni mozne
                MessageBox.Show("Certifikát byl zrušen", My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            CertGet = Nothing
            oITEM.Enabled = False
            oITEM.Checked = False
        Else
            CertGet = oCollCert(0)
        End If
    End Function
    ''' <summary>
    ''' p_Povol switches all input controls; p_PovolBtn can keep OK and Cancel enabled on its own.
    ''' (False, False) locks the whole form while sending, and (False, True) leaves only the buttons
    ''' active.
    ''' </summary>
    Private Sub Povol(p_Povol As Boolean, Optional p_PovolBtn As Boolean = False)
        btnOk.Enabled = p_Povol Or p_PovolBtn
        btnCancel.Enabled = p_Povol Or p_PovolBtn
        btnCertifikat.Enabled = p_Povol
        lblCertifikat.Enabled = p_Povol
        lblISDS.Enabled = p_Povol
        lblOutput.Enabled = p_Povol
        lblPasword.Enabled = p_Povol
        txtCertifikat.Enabled = p_Povol
        txtPasword.Enabled = p_Povol
        cmbISDS.Enabled = p_Povol
        panOutput.Enabled = p_Povol
    End Sub
    ''' <summary>
    ''' An expired certificate is rejected with a stop message. One expiring within 30 days is
    ''' accepted with a notice, so a certificate ten days from its end date shows the notice and
    ''' returns True.
    ''' </summary>
    Private Function CertVerify(ByVal oCERT As X509Certificate2) As Boolean
        If oCERT.NotAfter < Now.Date Then
            MessageBox.Show("Certifikát je neplatný - platnost skončila k " & oCERT.NotAfter.ToString, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If
        If oCERT.NotAfter < DateAdd(DateInterval.Day, 30, Now.Date) Then
            MessageBox.Show("Platnost certifikátu skončí k " & oCERT.NotAfter.ToString, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Called from frmSend_FormClosed, so every close deletes the input file. It also turns the
    ''' main form's timer back on after frmSend_Load turned it off.
    ''' </summary>
    Public Sub ZrusFile()
        If File.Exists(g_IniFile) Then
            File.Delete(g_IniFile)
        End If
        frmMain.Timer.Enabled = True
    End Sub
    Private Sub btnCertifikat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCertifikat.Click
        With OpenFileDialog
            .Title = "Vyberte certifikát k podpisu"
            .DefaultExt = "pfx"
            .Filter = "Výměna osobních informací(*.pfx;*.p12)|*.pfx;*.p12|Certifikáty C.509(*.cer;*.crt)|*.cer;*.crt|Certifikáty PKCS #7(*.spc;*.p7b)|*.spc;*.p7b|Všechny soubory (*.*)|*.*"
            .CheckFileExists = True
            .CheckPathExists = True
            .FilterIndex = 1
            .Multiselect = False
            .ValidateNames = True
            .AutoUpgradeEnabled = True
            .InitialDirectory = Application.StartupPath
            ' A cancelled dialog clears the path, and the VerifyOk call below then recomputes the
            ' OK button.
            If .ShowDialog(Me) = DialogResult.OK Then
                txtCertifikat.Text = OpenFileDialog.FileName
            Else
                txtCertifikat.Text = ""
            End If
        End With
        VerifyOk()
    End Sub
    Private Sub txtCertifikat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCertifikat.TextChanged
        VerifyOk()
    End Sub
    Private Sub txtCertifikat_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCertifikat.Validating
        ' A path that does not point to an existing file reopens the file dialog instead of
        ' validating.
        If Not File.Exists(txtCertifikat.Text) Then
            btnCertifikat.PerformClick()
        Else
            VerifyOk()
        End If
    End Sub
    Private Sub txtPasword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPasword.TextChanged
        ' The same password box serves both modes: data-box rules apply when that mode is
        ' selected, and a certificate load otherwise.
        If radISDS.Checked Then
            VerifyISDS()
        Else
            VerifyOk()
        End If
    End Sub
    ' Volba storno
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The polling timer is paused while the question is open, so no tick runs during it.
        ' Answering No resumes polling, and Yes closes the form; polling can still finish in the
        ' background through the record in frmMain._XMLApp.
        If Timer.Enabled Then       'Beziciho kolecka
            Timer.Enabled = False
            If MessageBox.Show("Opravdu přerušit čekání ?" & Environment.NewLine & "(Kontrola bude probíhat na pozadí)", g_Resource.GetObject("FormHeader"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If
            Timer.Enabled = True
        Else
            Me.Close()
        End If
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If g_SendPoj Then
            SEND_POJ()
        Else
            SEND_CSSZ()
        End If
    End Sub
    ''' <summary>
    ''' RESULT carries the portal URL (ZP column 3) on failure. Close then deletes the input file
    ''' through the close handler.
    ''' </summary>
    Private Sub SEND_POJ()
        Povol(False, False)
        StatusLabel.Text = My.Resources.StatusOdesilam
        If Send_ZP() Then
            Me.RESULT = "Ok"
        Else
            Me.RESULT = String.Format(My.Resources.PodaniKomunikaceErr, Me.ZP(g_ID_ZP, 3))
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Validates the input, remembers the chosen output, builds the signed envelope and sends it by
    ''' one of three routes. After a sent submission, a record in frmMain._XMLApp plus either an
    ''' immediate poll or the timer decides when the form closes.
    ''' </summary>
    Private Sub SEND_CSSZ()
        Dim oCSSZ As CSSZ_VREP
        Dim oISDS As ISDS.ISDS
        Dim cISDS_ID As String
        Dim Main_XML As String
        Dim Second_XML As String

        ' The XSD resource names are looked up first through the strings Main_XSD and Second_XSD,
        ' and the schemas are then loaded under those names.
        Dim oXML As XMLPelvoVex = New XMLPelvoVex(g_IniFile, g_Resource.GetObject(g_Resource.GetString("Main_XSD")), g_Resource.GetObject(g_Resource.GetString("Second_XSD")))
        g_Cancel = False
        'Ulož data
        If Not oXML._ResultOk Then
            oXML.ShowErrors()
            Me.RESULT = "Chybný vstupní soubor, nelze odeslat !"
            ' With a preset certificate an invalid file closes the form unsent; interactively the
            ' user may choose to send it anyway.
            If g_ISCertifikat Then
                Me.Close()
                Exit Sub
            End If
            If MessageBox.Show("Vstupní soubor je chybný, opravdu odeslat ?", g_Resource.GetObject("FormHeader"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Me.Close()
                Exit Sub
            End If
        End If
        'Ulozim posledni nastaveni
        If radInternet.Checked Then
            My.Settings.nLastOutputType = 0
        ElseIf radISDS.Checked Then
            My.Settings.nLastOutputType = 1
        Else
            My.Settings.nLastOutputType = 2
        End If
        My.Settings.Save()
        'Odešli data
        Povol(False, False)
        StatusLabel.Text = My.Resources.StatusOdesilam
        ' Unlike in GetParam, this envelope gets the signing certificate and frmMain.oSIFRA.
        oCSSZ = New CSSZ_VREP(My.Resources.CSSZ_Message, File.ReadAllText(g_IniFile), g_CERTIFIKAT, frmMain.oSIFRA)
        If oCSSZ._CSSZEnvelope Is Nothing Then
            MessageBox.Show(My.Resources.PodaniNoData, g_Resource.GetObject("FormHeader"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If
        oCSSZ.CSSZ_Attribute("Message", "eType", g_Resource.GetObject("CSSZ_eType"))
        'Je aktivni provoz ?
        g_ISActive = Not (g_ICO = "9999910749" Or g_ICO = "25369034")
        If radISDS.Checked Then
            'Přes datovou schránku
            Dim cISDS_ID_Send As String = "9tsaf6s"
            If g_ISActive Then cISDS_ID_Send = "5ffu6xk"
            oISDS = New ISDS.ISDS(cmbISDS.Text, txtPasword.Text, Not g_ISActive)
            g_ISDS_ID = Nothing
            ' g_ISDS_ID is cleared before this call and read afterwards as the message ID. Subject
            ' and attachment name are "Podani" plus the CSSZ_eType value plus a 14-digit
            ' timestamp.
            cISDS_ID = oISDS.ISDS_Send_Message(cISDS_ID_Send, String.Format("Podani {1} {0:yyyyMMddhhmmss}", Date.Now, g_Resource.GetObject("CSSZ_eType")), g_IniFile, String.Format("Podani-{1}-{0:yyyyMMddhhmmss}.xml", Date.Now, g_Resource.GetObject("CSSZ_eType")), g_ISDS_ID)
            ' "9999" re-enables the inputs and keeps the form open for another try; "0000" counts
            ' as sent; any other code is shown and the form closes.
            If cISDS_ID = "9999" Then
                MessageBox.Show("Datová schránka neexistuje nebo je chybné heslo!", "Odeslání přes datovou schránku", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Povol(True, False)
                Exit Sub
            End If
            If cISDS_ID = "0000" Then
                ' Moves this box ID to the front of the saved list. With "B|A|" and box A, Replace
                ' leaves "B|" and the result is "A|B|".
                My.Settings.cLastISDS_IDs = cmbISDS.Text & "|" & My.Settings.cLastISDS_IDs.Replace(cmbISDS.Text & "|", "")
                If My.Settings.cISDSUser = "" Then
                    My.Settings.cISDSUser = oISDS.ISDS_Get_User()
                End If
                If My.Settings.cSerialNumber = "" Then
                    frmMain.CheckGUID()
                End If
                My.Settings.Save()
                If Not Directory.Exists(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\ISDS-" + g_ISDS_ID) Then
                    Directory.CreateDirectory(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\ISDS-" + g_ISDS_ID)
                End If
                File.WriteAllText(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\ISDS-" + g_ISDS_ID + "\Data.xml", oCSSZ._InData)
                ' The box and password are stored encrypted in the record, so polling can use them
                ' later. Time is set one minute ahead, and Timer_Tick waits for it before polling.
                Dim cPWD As String = frmMain._Crypt.Encrypt(cmbISDS.Text & "|" & txtPasword.Text)
                frmMain._XMLApp.AddAttributes("App/Portal", "ISDS_ID", {
                  {"User", cPWD},
                  {"Id", g_ISDS_ID},
                  {"Time", (Now().AddMinutes(1)).ToString},
                  {"Class", g_Resource.GetObject("GovTalk_Class")},
                  {"ICO", g_ICO}
                                   }
                    )
                StatusLabel.Text = My.Resources.StatusProslo
                frmMain._XMLApp.SetCurrentNode("App/Portal/ISDS_ID", "Id", g_ISDS_ID)
                ' No ends with RESULT "Send". Yes keeps the form open with Cancel enabled and lets
                ' the timer poll for the result.
                If MessageBox.Show(My.Resources.PodaniOdeslano, g_Resource.GetObject("FormHeader"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Me.RESULT = "Send"
                    Me.Close()
                Else
                    btnCancel.Enabled = True
                    Timer.Enabled = True
                End If
            Else
                MessageBox.Show(String.Format(My.Resources.PodaniKomunikaceErr, cISDS_ID), g_Resource.GetObject("FormHeader"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
            End If
            Exit Sub
        Else
            'Přes komunikaci s ČSSZ
            Dim oGOV As clsGov = New clsGov(My.Resources.Submission_request)
            oGOV.Gov_Params("GovTalkMessage/Header/MessageDetails/Class", g_Resource.GetObject("GovTalk_Class"))
            oGOV.Gov_Params("GovTalkMessage/GovTalkDetails/Keys/Key", g_ICO)
            oCSSZ.CSSZ_Attribute("Message/Header/Vendor", "productName", "PelvoVex-VREP")
            oCSSZ.CSSZ_Attribute("Message/Header/Vendor", "version", Application.ProductVersion)
            oGOV.Gov_XML("GovTalkMessage/Body", oCSSZ.CSSZ_Get_Elements("Message"))
            'Czszservis
            Main_XML = My.Resources.VREP1_submission
            Second_XML = My.Resources.VREP2_submission
            'Pokud cislo 
            If g_ISActive Then
                Main_XML = Main_XML.Replace("-t", "")
                Second_XML = Second_XML.Replace("-t", "")
            End If


            'odesli data
            If radDisk.Checked Then     'Ulož data
                SaveFileDialog.FileName = g_Resource.GetObject("CSSZ_eType")
                SaveFileDialog.ValidateNames = True
                SaveFileDialog.Filter = "Data pro ČSSZ|*.XML"
                If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    oGOV.SaveRequest(SaveFileDialog.FileName)
                    Me.Close()
                    Exit Sub
                Else
                    Povol(True, False)
                    Exit Sub
                End If
            End If
            ' On failure the form stays open. Interactively the inputs come back if a certificate
            ' path was typed; otherwise only the buttons stay enabled.
            If Not oGOV.Gov_Send(Main_XML, Me.MyRunner) Then     'Nepodarilo se odeslat
                If Not g_ISCertifikat Then
                    MessageBox.Show(String.Format(My.Resources.PodaniKomunikaceErr, oGOV._Error), g_Resource.GetObject("FormHeader"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If txtCertifikat.Text.Trim <> "" Then Povol(True, False) Else Povol(False, True)
                End If
                Me.RESULT = String.Format(My.Resources.PodaniKomunikaceErr, oGOV._Error)
                Exit Sub
            End If
            ' The correlation ID names the folder for the saved files and is the key of the
            ' polling record.
            g_Id = oGOV._CorrelationId
            ' One directory per correlation ID holds Data.xml, Send.Xml and Send_Response.xml.
            If Not Directory.Exists(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\" + g_Id) Then       'Prvních 5 min
                Directory.CreateDirectory(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\" + g_Id)
            End If
            'Uložení dat odeslaného XML  a odpověď
            File.WriteAllText(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\" + g_Id + "\Data.xml", oCSSZ._InData)
            oGOV.SaveRequest(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\" + g_Id + "\Send.Xml")
            oGOV._XMLResult.Save(CESTY.CESTY.CommonData + g_Resource.GetObject("GovTalk_Class") + "\" + g_Id + "\Send_Response.xml")
            'Uložit status a přidat novou položku s correlationId
            frmMain._XMLApp.AddAttributes("App/Portal", "CorrelationId", {
                                   {"Id", g_Id},
                                   {"URL", oGOV._ResponseURL},
                                   {"Time", oGOV._TimeResponse.ToString},
                                   {"Class", g_Resource.GetObject("GovTalk_Class")},
                                   {"ICO", g_ICO},
                                   {"Action", "Poll"}
                                   }
                )
            StatusLabel.Text = My.Resources.StatusProslo
            'Správné odeslání ?
            If oGOV._Qualifier = "acknowledgement" Then
                ' With a preset certificate, or when the user answers No, the form closes at once
                ' with RESULT "Send" and the stored record stays for later polling.
                If g_ISCertifikat OrElse MessageBox.Show(My.Resources.PodaniOdeslano, g_Resource.GetObject("FormHeader"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Me.RESULT = "Send"
                    Me.Close()
                Else
                    'Můžu stahnout data ?
                    Dim nGOV As clsGov = New clsGov(My.Resources.Submission_poll)
                    ' One immediate poll. If it succeeds, the record is removed. If the record is
                    ' already marked "Delete", success is reported. Otherwise the timer keeps
                    ' polling.
                    If nGOV.Response(g_Id, False) Then
                        frmMain._XMLApp.Delete("//App/Portal/CorrelationId", "Id", g_Id)
                        Me.Close()
                    ElseIf frmMain._XMLApp.GetAttribut("Action") = "Delete" Then
                        MessageBox.Show(My.Resources.PodaniOK, g_Resource.GetObject("FormHeader"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                    Else
                        btnCancel.Enabled = True
                        Timer.Enabled = True
                    End If
                End If
            ElseIf oGOV._Qualifier = "error" Then ' Něco se semlelo ?
                frmMain._XMLApp.Delete("App/Portal/CorrelationId", "Id", g_Id)
                Me.Close()
            Else
                ' Submit is OK
                If Not g_ISCertifikat Then MessageBox.Show(My.Resources.PodaniOK, g_Resource.GetObject("FormHeader"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                RESULT = "Ok"
                ' The record is marked with Action "Delete" rather than removed here.
                frmMain._XMLApp.SetCurrentNode("App/Portal/CorrelationId", "Id", g_Id)
                frmMain._XMLApp.SetAttribut("Action", "Delete")
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on every close path: the input file is deleted, the tray icon comes back, and the form
    ''' is disposed.
    ''' </summary>
    Private Sub frmSend_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Zrušení souboru
        ZrusFile()
        frmMain.NotifyIcon.Visible = True
        Me.Dispose()
    End Sub
    Private Sub frmSend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The last certificate path is offered only when no certificate was supplied.
        If IsNothing(g_CERTIFIKAT) Then
            txtCertifikat.Text = My.Settings.cLastCertifikat
        Else
            txtCertifikat.Text = ""
        End If
        ' Without a network, every choice is disabled and saving to disk is forced.
        If My.Computer.Network.IsAvailable() Then
            radInternet.Enabled = True
            radISDS.Enabled = True
            radDisk.Enabled = True
            'Default - Disk, Internet, Id schránky
            Select Case My.Settings.nLastOutputType
                Case 0
                    radInternet.Checked = True
                Case 1
                    radISDS.Checked = True
                Case Else
                    radDisk.Checked = True
            End Select
        Else
            radInternet.Enabled = False
            radDisk.Enabled = False
            radISDS.Enabled = False
            radDisk.Checked = True
        End If
        frmMain.Timer.Enabled = False
        ' TopMost is turned off so that other windows, such as a login window, can come in front
        ' of this form.
        Me.TopMost = False      '15.12.2015 kvůli možnosti přihlášení 
        If Not g_ISCertifikat Then   'Certifikát je editovatelný
            txtPasword.Focus()
        End If
    End Sub
    'Pokud bylo odesláno
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Timer.Enabled = False
        If frmMain._XMLApp.GetAttribut("Time") >= Now Then
            ' Replaces "{0}" with the seconds still left; a Time 45 seconds ahead shows 45.
            StatusLabel.Text = My.Resources.StatusWait.Replace("{0}", DateDiff(DateInterval.Second, Now, CDate(frmMain._XMLApp.GetAttribut("Time"))))
        Else
            If radISDS.Checked Then
                'Přes datovou schránku
                Dim oISDS As ISDS.ISDS = New ISDS.ISDS(cmbISDS.Text, txtPasword.Text, Not g_ISActive)
                Dim cXML As String = oISDS.ISDS_Get_CSSZ_Result(g_ISDS_ID)
                ' When nothing has arrived yet, the record's Time moves 60 seconds ahead, so the
                ' next attempt waits a minute.
                If IsNothing(cXML) Then     'Není stažené nic
                    ' Program v tohle dobré víře a zkusí to časově pozdeji 
                    frmMain._XMLApp.SetAttribut("Time", DateAdd(DateInterval.Second, 60, Now()).ToString)
                Else
                    ' The downloaded XML goes to clsGov, then the record is removed and the form
                    ' closes.
                    Dim oRESP As clsGov = New clsGov(cXML, True)
                    frmMain._XMLApp.Delete("//App/Portal/ISDS_ID", "Id", g_ISDS_ID)
                    Me.Close()
                    Exit Sub
                End If
            Else
                'Přes komunikaci s ČSSZ
                Dim oGOV As clsGov = New clsGov(My.Resources.Submission_poll)
                ' If the poll succeeds, the record is removed and the form closes. Otherwise a
                ' record already marked "Delete" is reported as OK.
                If oGOV.Response(g_Id, False) Then      'Zpracování odesílaného dotazu 
                    frmMain._XMLApp.Delete("//App/Portal/CorrelationId", "Id", g_Id)
                    Me.Close()
                    Exit Sub
                End If
                If frmMain._XMLApp.GetAttribut("Action") = "Delete" Then
                    MessageBox.Show(My.Resources.PodaniOK, g_Resource.GetObject("FormHeader"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If
        Timer.Enabled = True
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Handles both checking and unchecking. It swaps the certificate controls for the box
    ''' selector, resizes the form and refills the box list. Both layouts keep the buttons 85 pixels
    ''' above the bottom edge: 210 minus 125, and 320 minus 235.
    ''' </summary>
    Private Sub radISDS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radISDS.CheckedChanged
        Dim cID As String(), nID As Integer
        If CType(sender, RadioButton).Checked Then
            txtCertifikat.Visible = False
            btnCertifikat.Visible = False
            lblCertifikat.Visible = False
            txtSigner.Visible = False
            cmbISDS.Visible = True
            lblISDS.Visible = True
            Me.Height = 210
            btnOk.Top = 125
            btnCancel.Top = 125
            StatusLabel.Text = "Vyberte ID schránky pro odeslání dat"
            lblPasword.Text = "Heslo schránky"
            cID = My.Settings.cLastISDS_IDs.Split("|")
            ' The list always ends with "|", so Split leaves a trailing empty item; stopping at
            ' Length - 2 skips it. "A|B|" gives {"A","B",""} and adds A and B, to a list emptied first.
            cmbISDS.Items.Clear()
            For nID = 0 To cID.Length - 2
                cmbISDS.Items.Add(cID(nID))
            Next
            If cID.Length > 0 Then
                ' The first saved entry is the most recently used box, because SEND_CSSZ puts each
                ' successful box at the front.
                cmbISDS.Text = cID(0)
            End If
        Else
            cmbISDS.Visible = False
            lblISDS.Visible = False
            btnCertifikat.Visible = True
            txtCertifikat.Visible = True
            lblCertifikat.Visible = True
            txtSigner.Visible = True
            Me.Height = 320
            btnOk.Top = 235
            btnCancel.Top = 235
            StatusLabel.Text = "Vyberte certifikát k podpisu"
            lblPasword.Text = "Heslo certifikátu"
        End If
    End Sub

End Class
