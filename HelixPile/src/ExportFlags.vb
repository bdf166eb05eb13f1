''' <summary>
''' Two shared Boolean switches, visible across the assembly, with no logic of their own.
''' </summary>
Friend Module ExportFlags

    Public Class FlagValues

        Public Shared EnabledFlag As Boolean
        Public Shared DebugFlag As Boolean

    End Class

End Module
