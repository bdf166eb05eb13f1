Imports HelixPile.MOD_KnownSoils

Partial Module MODsoils

End Module
