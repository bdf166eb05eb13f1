Imports HelixPile.ModBorings
Imports System.Xml
Imports HelixPile.MOD_AreaLoad
Imports HelixPile.MOD_LoadGroup
Imports HelixPile.MOD_LineLoading
Imports HelixPile.MOD_SlabStrip
Partial Module MOD_Footings




End Module
