Option Strict Off
Option Explicit On
Partial Module MOD_Footings




End Module
