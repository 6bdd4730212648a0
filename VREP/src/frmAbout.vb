''' <summary>
''' Fills the about dialog's caption and labels from the assembly information and application
''' settings when it loads, and closes when OK is pressed. Every close disposes the form and shows
''' the main form's tray icon again.
''' </summary>
Public NotInheritable Class frmAbout

    Private Sub frmAbout_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        ' The tray icon is restored on every close, whether by OK or by the window's own close
        ' box.
        frmMain.NotifyIcon.Visible = True
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Nastavení titulku formu.
        Dim ApplicationTitle As String
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ' If the title attribute is empty, the caption falls back to the assembly name without
            ' its extension.
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("O programu {0}", ApplicationTitle)
        ' Inicializace štítků formu pro dynamickou správu verzí.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        ' Application.ProductVersion is read from the assembly's version attributes, so the label
        ' follows the build.
        Me.LabelVersion.Text = String.Format("Verse {0}", Application.ProductVersion)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        ' Website
        LabelWWW.Text = "http://www.vendor.example"
        ' Sériové číslo
        LabelGUID.Text = String.Format("Program ID: {0}", My.Settings.cSerialNumber)
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub TextBoxDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDescription.TextChanged

    End Sub

End Class
