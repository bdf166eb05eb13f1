Imports HelixPile.GeometryHelpers

Partial Module MOD_Seismic


End Module
