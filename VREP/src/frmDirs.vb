' Lets the user edit the list of watched directories stored under App/MoonDirs in the main form's
' XML store. Loading fills the list box from those nodes. Add and Delete change only the list box
' and set lChanged. On close, and only when lChanged is set, the XML entries are rewritten, each
' directory is prepared and the main form's watcher is rebuilt. Every close disposes the form and
' re-shows the tray icon.
Imports System.IO
Imports System.Xml

Public Class frmDirs

    ''' <summary>
    ''' Set only by Add and Delete, so opening and closing without edits leaves the XML and the
    ''' watcher untouched.
    ''' </summary>
    Dim lChanged As Boolean = False

    Private Sub ShowButtons()
        '-----------------------
        'tahle procedura zobrazuje/skryva tlacitka
        If lstBox.Items.Count < 1 Then
            ' Delete is hidden whenever the list is empty.
            btnDelete.Visible = False
        Else
            btnDelete.Visible = True
        End If
    End Sub

    Private Sub frmDirs_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        '------------------------------------------------

        If lChanged Then
            ' Existing entries are removed first, so the stored list ends up matching the list box
            ' exactly, removals included.
            frmMain._XMLApp.DeleteSubNodes("App/MoonDirs")
            ' Ulozeni vybranych adresaru
            For Each i As String In lstBox.Items
                frmMain._XMLApp.Add("App/MoonDirs", "MoonDir", i)
                ' Pokud neni na prislusnem adresari vytvoren adresar VREP, tak se vytvori
                If Not Directory.Exists(i & "\VREP") Then
                    Directory.CreateDirectory(String.Format("{0}\VREP", i))
                End If
                ' RELDP.EXE is renamed to RELDP.EX, and any older RELDP.EX is deleted first
                ' because File.Move fails when the target already exists.
                If File.Exists(i & "\RELDP.EXE") Then
                    If File.Exists(i & "\RELDP.EX") Then File.Delete(i & "\RELDP.EX")
                    File.Move(i & "\RELDP.EXE", i & "\RELDP.EX")
                End If
            Next
            ' Nastaveni watcheru
            frmMain.ClearWatcher()
            ' The watcher is cleared and then set again so that it follows the newly saved
            ' directory list.
            frmMain.SetWatcher()
        End If

        Me.Dispose()
        frmMain.NotifyIcon.Visible = True
    End Sub

    Private Sub frmDirs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------------------------
        ' Nacteni adresaru
        For Each Item As XmlNode In frmMain._XMLApp.Nodes("App/MoonDirs/MoonDir")
            lstBox.Items.Add(Item.InnerText)
        Next
        ' Filling the list does not count as a change.
        ShowButtons()
        ' Nezmeneno
        lChanged = False
        ' Zaznam prvni polozky
        If lstBox.Items.Count > 0 Then lstBox.SelectedIndex = 0
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' smaze vybranou polozku
        '--------------------------------------------------------------------------------
        Dim iIndex As Integer
        Try
            iIndex = lstBox.SelectedIndex
            lstBox.Items.Remove(lstBox.SelectedItem)
            ' Keeps the selection at the same position. For example, deleting index 2 of 3 items
            ' leaves 2, so index 1 is selected. Emptying the list selects -1, which clears the
            ' selection.
            If iIndex < lstBox.Items.Count Then
                lstBox.SelectedIndex = iIndex
            Else
                lstBox.SelectedIndex = lstBox.Items.Count - 1
            End If
            lChanged = True
        Catch ex As Exception
        End Try
        ShowButtons()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' prida do listboxu novy adresar
        '----------------------------------------------------------------------------------
        If FolderBrowserDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The path is only added to the list box here; it reaches the XML when the form
            ' closes.
            lstBox.Items.Add(FolderBrowserDialog.SelectedPath)
            lChanged = True
            ShowButtons()
        End If
    End Sub

End Class
