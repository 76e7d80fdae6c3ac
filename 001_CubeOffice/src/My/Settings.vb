Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Sotto Mono il salvataggio scrive vuote le impostazioni mai lette: prima di salvare ognuna
        ' riceve il proprio valore, così nel file va quel che le impostazioni tengono.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each p As System.Configuration.SettingsProperty In Me.Properties
                Me(p.Name) = Me(p.Name)
            Next
        End Sub

    End Class

End Namespace
