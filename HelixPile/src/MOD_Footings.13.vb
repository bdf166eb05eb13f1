Imports HelixPile.ObbeNia
Partial Module MOD_Footings



End Module
