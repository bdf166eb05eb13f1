Imports DeepExLink
Imports DeepExLink.DeepEx

Partial Module MOD_Footings


End Module
