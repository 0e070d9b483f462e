Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono writes a setting that was not set in this run as an empty value. Setting each one
        ''' to its own value before saving keeps its stored or default value.
        ''' </summary>
        Public Overrides Sub Save()
            For Each SettingProperty As Global.System.Configuration.SettingsProperty In Me.Properties
                Me(SettingProperty.Name) = Me(SettingProperty.Name)
            Next
            MyBase.Save()
        End Sub
    End Class
End Namespace
