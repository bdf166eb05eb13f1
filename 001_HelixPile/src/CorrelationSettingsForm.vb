Class CorrelationSettingsForm

End Class
