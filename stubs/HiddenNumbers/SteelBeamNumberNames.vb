' The hidden numbers that SteelBeamXml's beam list reads under names instead of by id: the factors
' Fy4070, Fy4070_comp and Fy50 that scale a beam's slenderness KL/r before the list compares it with
' its KL/r limit. No file gives them; like the other reads of this stand-in they read 1, the
' neutral value (the slenderness is compared as it is).
Public Module SteelBeamNumberNames
    Public ReadOnly Property Fy4070 As Double = 1
    Public ReadOnly Property Fy4070_comp As Double = 1
    Public ReadOnly Property Fy50 As Double = 1
End Module
