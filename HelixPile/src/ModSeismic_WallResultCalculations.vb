#Region "Imports"
Imports HelixPile.GeometryHelpers
Imports HelixPile.ModWater
Imports HelixPile.Mod_WallResults
#End Region 'Imports

Partial Module MOD_Seismic
End Module
