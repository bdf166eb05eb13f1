' The hidden numbers that the steel checks read under names instead of by id: the factors Fy4070,
' Fy4070_comp and Fy50 that SteelBeamXml's beam list scales a beam's slenderness KL/r by before it
' compares it with its KL/r limit, and EYEBOLT_Fy, the yield strength that the bolt catalogue gives
' an eye bolt (BoltCatalog.SteelBolt.EYEBOLT_Fy reads it). No file gives them; like the double reads
' of this stand-in they read 1, the neutral value (they have no id for the rule).
Public Module SteelNumberNames
    Public ReadOnly Property Fy4070 As Double = 1
    Public ReadOnly Property Fy4070_comp As Double = 1
    Public ReadOnly Property Fy50 As Double = 1
    Public ReadOnly Property EYEBOLT_Fy As Double = 1
End Module
