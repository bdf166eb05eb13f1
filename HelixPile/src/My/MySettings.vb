Namespace My

    ' The program's settings, read as My.MySettings.Default. Only the setting that the files read is
    ' here, with a plain default value.
    Partial Friend NotInheritable Class MySettings

        Private Shared defaultInstance As New MySettings

        Public Shared ReadOnly Property [Default] As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ' Divider between the pile, segment and element numbers of a result tag
        ' (CapacityModule.SegmentResult.GetFEMtag).
        Public Property ResultSectionDivider As String = "_"

    End Class

End Namespace
