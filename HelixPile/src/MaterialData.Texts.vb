' The text names that files read from MaterialData (report lines and labels of the beam and wall
' checks) and that no file held. They are the program's hidden strings under other names; their
' text is absent on purpose and nothing is decoded: under the hidden-strings stand-in
' (stubs/HiddenStrings) each reads as its own name (MaterialData.LoadCase reads "LoadCase").
' As, Eq, mm, Point, Stage and Tb stand in the nested class Texts (MaterialData.Texts.Stage),
' because a module member would capture the loops or the module members of the same name in other
' files.
Partial Module MaterialData

    Public ReadOnly Property ApPreload As String = "ApPreload"
    Public ReadOnly Property AsPreload As String = "AsPreload"
    Public ReadOnly Property Ba As String = "Ba"
    Public ReadOnly Property Braces As String = "Braces"
    Public ReadOnly Property CapacityCheck As String = "CapacityCheck"
    Public ReadOnly Property Combination As String = "Combination"
    Public ReadOnly Property DbSection As String = "DbSection"
    Public ReadOnly Property Ea As String = "Ea"
    Public ReadOnly Property Ec As String = "Ec"
    Public ReadOnly Property Eu As String = "Eu"
    Public ReadOnly Property GammaConc As String = "GammaConc"
    Public ReadOnly Property Iteration As String = "Iteration"
    Public ReadOnly Property LoadCase As String = "LoadCase"
    Public ReadOnly Property LoadsOn1m As String = "LoadsOn1m"
    Public ReadOnly Property Mx As String = "Mx"
    Public ReadOnly Property Nx As String = "Nx"
    Public ReadOnly Property SupportReaction As String = "SupportReaction"
    Public ReadOnly Property TotalPreLoad As String = "TotalPreLoad"
    Public ReadOnly Property Usage As String = "Usage"
    Public ReadOnly Property WalerNumber As String = "WalerNumber"
    Public ReadOnly Property fr As String = "fr"

    Public NotInheritable Class Texts
        Public Shared ReadOnly Property [As] As String = "As"
        Public Shared ReadOnly Property Eq As String = "Eq"
        Public Shared ReadOnly Property mm As String = "mm"
        Public Shared ReadOnly Property Point As String = "Point"
        Public Shared ReadOnly Property Stage As String = "Stage"
        Public Shared ReadOnly Property Tb As String = "Tb"
    End Class

End Module
