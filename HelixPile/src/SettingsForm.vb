Partial Friend Class SettingsForm

End Class
