Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.ModBorings
Imports HelixPile.ModMain
Imports HelixPile.MODprojectInfo
Imports HelixPile.MODsoils
Imports HelixPile.MODwater
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MODgraphs
Imports HelixPile.MOD_StageClass
Imports HelixPile.MOD_LineLoads
Imports HelixPile.MOD_Surcharges
Imports HelixPile.MOD_PileClass
Imports HelixPile.MOD_Soil_Equations
Imports HelixPile.MOD_BoringClass
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MOD_Footings
Imports HelixPile.MOD_SoilZone
Imports HelixPile.MOD_StoneColumn
Imports HelixPile.MOD_SoilChanges

Partial Module MOD_DesignSection
    ' How a stage takes Su of clays (StageListHelpers.StageSettings.UndrainedAnalysis, 0 drained, 1 all
    ' cohesive layers undrained, 2 only the flagged ones, as SoilAt_XYZ_BASE reads it).
    Private Enum UstrengthOption
        UseTopOFlayerSu = 0
        UseFixedFraction = 1
        InterpolateSUbetweenTopOfLayers = 2
    End Enum

End Module
