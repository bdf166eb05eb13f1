Option Strict Off
Option Explicit On
Imports System.Math
Imports HelixPile.MOD_StageClass
Imports HelixPile.ModMain
Imports HelixPile.MODcohesion

Partial Module MOD_Seismic


End Module
