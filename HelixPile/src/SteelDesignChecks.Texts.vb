' The symbol names that SteelDesignChecks.33's and .49's report lines read (Fy, Sxx, k) and that no file held. They
' are the program's hidden strings under other names, like the AASHTO_LRFD_* and npl_Rd names beside them in
' stubs/HiddenStrings: their text is absent on purpose and each reads as its own name. Held in
' BeamChecker, not in a module, because a module member would capture the locals of the same name
' in other files.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        Private ReadOnly Property Fy As String = "Fy"
        Private ReadOnly Property Sxx As String = "Sxx"
        Private ReadOnly Property k As String = "k"
    End Class
End Module
