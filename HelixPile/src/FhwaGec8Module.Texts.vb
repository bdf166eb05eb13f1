' The symbol names that SoilSpringSetup.44's report lines read from FhwaGec8Module and that no file
' held. Like GeometryHelpers.Texts, they are the program's hidden strings under other names: their
' text is absent on purpose, nothing is decoded, and each reads as its own name.
Partial Module FhwaGec8Module
    Public ReadOnly Property σΔN_SVE0 As String = "σΔN_SVE0"
    Public ReadOnly Property σΔN_SVE_1 As String = "σΔN_SVE_1"
    Public ReadOnly Property σΔN_SVE0_1 As String = "σΔN_SVE0_1"
End Module
