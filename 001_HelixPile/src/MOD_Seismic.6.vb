Option Strict Off
Option Explicit On
Imports System.Math
Partial Module MOD_Seismic

End Module
