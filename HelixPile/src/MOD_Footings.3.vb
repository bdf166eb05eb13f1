Partial Module MOD_Footings

End Module
