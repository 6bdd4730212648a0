' Stand-in for Windows' certificate selection dialog (X509Certificate2UI.SelectFromCollection), which
' Mono does not have (it throws NotImplementedException); built into the program only where it is not
' Windows. It lists the given certificates and returns the one picked. Mono's X509Store.Add keeps no
' private key, so the one returned is the same certificate from the user's store My where it is there.
Imports System.Security.Cryptography.X509Certificates

Public NotInheritable Class X509Certificate2UI

    Public Shared Function SelectFromCollection(p_Certificates As X509Certificate2Collection, p_Title As String, p_Message As String, p_Flag As X509SelectionFlag) As X509Certificate2Collection
        Dim oResult As New X509Certificate2Collection
        Using oForm As New Form With {.Text = p_Title, .Width = 480, .Height = 260, .StartPosition = FormStartPosition.CenterScreen}
            Dim oList As New ListBox With {.Dock = DockStyle.Fill}
            For Each oCert As X509Certificate2 In p_Certificates
                oList.Items.Add(oCert.GetNameInfo(X509NameType.SimpleName, False) & " - platný do " & oCert.NotAfter.ToShortDateString())
            Next
            Dim oButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim oOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            oButtons.Controls.AddRange({New Button With {.Text = "Storno", .DialogResult = DialogResult.Cancel}, oOk})
            oForm.Controls.AddRange({oList, New Label With {.Text = p_Message, .Dock = DockStyle.Top}, oButtons})
            oForm.AcceptButton = oOk
            If oList.Items.Count > 0 Then oList.SelectedIndex = 0
            If oForm.ShowDialog() = DialogResult.OK AndAlso oList.SelectedIndex >= 0 Then
                Dim oPicked As X509Certificate2 = p_Certificates(oList.SelectedIndex)
                Dim oMy As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                oMy.Open(OpenFlags.ReadOnly)
                Dim oOwn As X509Certificate2Collection = oMy.Certificates.Find(X509FindType.FindByThumbprint, oPicked.Thumbprint, False)
                oResult.Add(If(oOwn.Count > 0, oOwn(0), oPicked))
            End If
        End Using
        Return oResult
    End Function

End Class
