Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Xml
Imports Microsoft.Office.Interop
Imports HelixPile.PileResult
Partial Module MOD_Footings





End Module
