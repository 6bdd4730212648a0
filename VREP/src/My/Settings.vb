Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono's settings provider saves a setting that still holds its default as empty. Giving
        ''' each loaded value back to itself makes Save write every setting as it is.
        ''' </summary>
        Private Sub MySettings_SettingsLoaded(sender As Object, e As Global.System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            For Each oVALUE As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                oVALUE.PropertyValue = oVALUE.PropertyValue
            Next
        End Sub
    End Class
End Namespace
