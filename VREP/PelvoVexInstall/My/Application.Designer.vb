Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.VREP.frmInstall
        End Sub
    End Class
End Namespace
