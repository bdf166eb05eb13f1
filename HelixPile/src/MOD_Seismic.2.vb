Partial Module MOD_Seismic
End Module
