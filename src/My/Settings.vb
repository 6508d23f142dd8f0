Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono saves a text setting that was read from its default but never assigned as empty;
        ' each value assigned to itself before the save is written as it is.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each value As System.Configuration.SettingsPropertyValue In PropertyValues
                Me(value.Name) = value.PropertyValue
            Next
        End Sub

    End Class

End Namespace
