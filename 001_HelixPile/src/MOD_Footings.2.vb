Imports System.Drawing.Drawing2D

Partial Module MOD_Footings
End Module
