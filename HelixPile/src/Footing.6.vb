Imports HelixPile.MODsoils

Partial Module MOD_Footings


End Module
