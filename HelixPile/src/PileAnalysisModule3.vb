Partial Module PileAnalysisModule3


End Module

''' <summary>
''' Shaft_Friction_Method codes by the names Set_StressPointLateralStress_K uses. Where the older
''' settings name the same method (MOD_HelicalPileAnalysisSettings: Ko 0, AASHTO Norlund 4,
''' Caltrans 8) the code is the same; the others follow in the order the routine lists them.
''' </summary>
Public Enum ShaftFrictionMethods As Integer
    API_2000 = 0
    Clay = 1
    CaquotKerisel_Revised_Nowatzki = 2
    HQburst_Carter = 3
    Norlund = 4
    HQburst_Cor_Gravel_Initial_Set = 5
    Fleming_Alt = 6
    USER_PROGRAMMED = 7
    Caltrans_AverageLines = 8
    Caltrans_Cohesionless = 9
End Enum

''' <summary>
''' PileAnalysisSettings.NorlandAdjustmentMethod codes (NorlandOption0 to NorlandOption2).
''' </summary>
Public Enum NorlandAdjustmentMethod As Integer
    None_Rankine = 0
    Page_2_5_Pile_Stress_Graph = 1
    Norland_1979 = 2
End Enum
