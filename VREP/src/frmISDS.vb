''' <summary>
''' Sends one file as a data box (ISDS) message, configured by a request file. GetParam resolves the
''' recipient, the attachment path and type, and the annotation into form-level fields, so it has to
''' run before btnOk_Click sends them. btnOk_Click logs in with the chosen box and password and
''' sends the message. On success it stores the signed copy under the common data folder. The
''' recently used box names persist in settings as a pipe-terminated list kept by Load and
''' btnOk_Click, and closing the form deletes the request file and restores the tray icon.
''' </summary>
Public Class frmISDS
    Dim g_Anotation As String
    Dim g_Attachement As String
    Dim g_IdAttachement As String
    Dim g_ISDS_ID As String
    Dim g_ISDS_Code As String
    Dim g_IniFile As String

    ''' <summary>
    ''' The request file holds the recipient on its first line, the attachment file name relative to
    ''' the request file's folder on the second, and the annotation on the rest; the first two lines
    ''' are read unconditionally. Returns False after an error message when the recipient or
    ''' attachment cannot be resolved.
    ''' </summary>
    Public Function GetParam(p_FileName As String) As Boolean
        g_IniFile = p_FileName
        Dim Radky() As String = IO.File.ReadAllLines(p_FileName)
        Dim lc_Pole() As String
        For B = 0 To frmMain._AdresarISDS.GetUpperBound(0)
            ' A first line containing a pipe is taken as "code|ID|label" and matches on the first
            ' pass, provided the address table has a row; otherwise it must equal a code in column
            ' 0 of frmMain._AdresarISDS, whose columns 1 and 2 give the box ID and label.
            If frmMain._AdresarISDS(B, 0) = Radky(0) Or Radky(0).Contains("|") Then
                If Radky(0).Contains("|") Then
                    lc_Pole = Radky(0).Split("|")
                    g_ISDS_ID = lc_Pole(1)
                    g_ISDS_Code = lc_Pole(0)
                    lblSchranka.Text = lc_Pole(2)
                Else
                    g_ISDS_ID = frmMain._AdresarISDS(B, 1)
                    g_ISDS_Code = Radky(0)
                    lblSchranka.Text = frmMain._AdresarISDS(B, 2)
                End If
                If Not System.IO.File.Exists(System.IO.Path.GetDirectoryName(p_FileName) & "\" & Radky(1)) Then
                    MessageBox.Show("Neexistující příloha pro odeslání", My.Resources.HlavickaISDS, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                g_Attachement = System.IO.Path.GetDirectoryName(p_FileName) & "\" & Radky(1)
                ' The extension is compared in lower case with column 0 of
                ' frmMain._AvailableExtension, stored without the dot, and column 1 supplies the
                ' attachment type; for example "Report.PDF" matches an entry "pdf".
                For C = 0 To frmMain._AvailableExtension.GetUpperBound(0)
                    If System.IO.Path.GetExtension(g_Attachement).ToLower = "." & frmMain._AvailableExtension(C, 0) Then
                        g_IdAttachement = frmMain._AvailableExtension(C, 1)
                        g_Anotation = ""
                        ' Lines from index 2 on are joined, each followed by a newline; a two-line
                        ' file gives an empty annotation.
                        For D = 2 To Radky.Length - 1
                            g_Anotation = g_Anotation & Radky(D) & Environment.NewLine
                        Next
                        Return True
                    End If
                Next
                ' An extension not found in the table is sent with type text/plain.
                g_IdAttachement = "text/plain"
                g_Anotation = ""
                For D = 2 To Radky.Length - 1
                    g_Anotation = g_Anotation & Radky(D) & Environment.NewLine
                Next
                Return True
            End If
        Next
        MessageBox.Show("Neznámá datová schránka", My.Resources.HlavickaISDS, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    Private Sub frmISDS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        frmMain.NotifyIcon.Visible = True
        ' The request file is removed whether the message was sent or cancelled.
        If System.IO.File.Exists(g_IniFile) Then System.IO.File.Delete(g_IniFile)
        Me.Dispose()
    End Sub

    Private Sub frmISDS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Pole() As String = My.Settings.cLastISDS_IDs.Split("|")
        ' The setting ends with a pipe, so Split yields an empty last element that the bound
        ' Length - 2 skips; "a|b|" fills the list with a and b and preselects a.
        For B = 0 To Pole.Length - 2
            cmbISDS.Items.Add(Pole(B))
        Next
        If Pole.Length > 0 Then cmbISDS.Text = Pole(0)
        Me.Text = My.Resources.HlavickaISDS
        Me.TopMost = False
    End Sub


    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' All inputs are disabled during the blocking send; only a login failure enables them
        ' again.
        Povol(False)
        Dim lc_ISDS As New ISDS.ISDS(cmbISDS.Text, txtPasword.Text, False)
        Dim lc_ResultID As String = Nothing
        Dim návrat As String = lc_ISDS.ISDS_Send_Message(g_ISDS_ID, g_Anotation, g_Attachement, g_IdAttachement, IO.Path.GetFileName(g_Attachement), lc_ResultID)
        ' "9999" is reported as a wrong box or password and keeps the form open for another try;
        ' any code other than "0000" closes the form after showing that code.
        If návrat = "9999" Then
            MessageBox.Show("Datová schránka neexistuje nebo je chybné heslo!", My.Resources.HlavickaISDS, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Povol(True)
            Exit Sub
        End If
        If návrat = "0000" Then
            ' Moves the used box to the front of the recent list and keeps the trailing pipe:
            ' sending with "b" over "a|b|" gives "b|a|".
            My.Settings.cLastISDS_IDs = cmbISDS.Text & "|" & My.Settings.cLastISDS_IDs.Replace(cmbISDS.Text & "|", "")
            ' The user name is fetched from the service only while the setting is still empty.
            If My.Settings.cISDSUser = "" Then
                My.Settings.cISDSUser = lc_ISDS.ISDS_Get_User
            End If
            If My.Settings.cSerialNumber = "" Then
                frmMain.CheckGUID()
            End If
            My.Settings.Save()
            ' The id of the sent message names the folder and fetches the signed copy.
            If Not IO.Directory.Exists(CESTY.CESTY.CommonData & g_ISDS_Code & "\" & "ISDS-" & lc_ResultID) Then
                IO.Directory.CreateDirectory(CESTY.CESTY.CommonData & g_ISDS_Code & "\" & "ISDS-" & lc_ResultID)
            End If
            Dim návrat_S As ISDS.ISDS_Service.tSignedMessDownOutput = lc_ISDS.ISDS_Get_SentMessage(lc_ResultID)
            ' The signature bytes of the sent message are saved as Ok.zfo in a folder per
            ' recipient code and message ID.
            IO.File.WriteAllBytes(CESTY.CESTY.CommonData & g_ISDS_Code & "\" & "ISDS-" & lc_ResultID & "\" & "Ok.zfo", návrat_S.dmSignature)
            StatusLabel.Text = My.Resources.StatusProslo
            MessageBox.Show(My.Resources.PodaniOK, My.Resources.HlavickaISDS, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        Else
            MessageBox.Show(String.Format(My.Resources.PodaniKomunikaceErr, návrat), My.Resources.HlavickaISDS, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

    End Sub

    Private Sub txtPasword_TextChanged(sender As Object, e As EventArgs) Handles txtPasword.TextChanged

        ' The Send button is enabled only for 8 to 32 characters from the allowed set that include
        ' at least one digit, one upper-case and one lower-case letter; "Abcdefg1" passes,
        ' "abcdefg1" does not.
        If System.Text.RegularExpressions.Regex.IsMatch(txtPasword.Text, "[0-9]") And
                    System.Text.RegularExpressions.Regex.IsMatch(txtPasword.Text, "[A-Z]") And
                    System.Text.RegularExpressions.Regex.IsMatch(txtPasword.Text, "[a-z]") And
                    System.Text.RegularExpressions.Regex.IsMatch(txtPasword.Text, "^[!#\$%&\(\)\*\+,-\.:=\?@\[\]_\{\|\}~0-9A-Za-z]{8,32}$") Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' p_Povol enables or disables all inputs; p_PovolBtn keeps the two buttons enabled while the
    ''' other inputs are disabled.
    ''' </summary>
    Private Sub Povol(p_Povol As Boolean, Optional p_PovolBtn As Boolean = False)
        btnOk.Enabled = p_Povol Or p_PovolBtn
        btnCancel.Enabled = p_Povol Or p_PovolBtn
        lblISDS.Enabled = p_Povol
        lblPasword.Enabled = p_Povol
        txtPasword.Enabled = p_Povol
        cmbISDS.Enabled = p_Povol
    End Sub
End Class
