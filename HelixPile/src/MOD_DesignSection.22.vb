Imports HelixPile.MODprojectInfo
Imports HelixPile.ModMain
Imports HelixPile.MODwater
Imports HelixPile.MOD_LoadsV2
Imports HelixPile.MOD_Piles
Imports HelixPile.MOD_Soils
Imports HelixPile.MOD_PlotParatie
Imports HelixPile.MODspreadsheet
Imports HelixPile.MOD_DeepFND
Imports HelixPile.MODplotTools
Imports HelixPile.MODunits
Imports System.Math
Imports DeepExLinkCsharp
Imports HelixPile.MOD_DesignDWALL
Imports HelixPile.MOD_Footings
Partial Module MOD_DesignSection
    ' Project unit systems counted from 1, as the design sections keep them: 1 is imperial.
    Private Enum myUnits
        imperialUnits = 1
    End Enum

End Module
