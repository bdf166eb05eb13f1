Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Drawing.Drawing2D
Imports HelixPile.MOD_SlabStrip
Imports OpenTK
Imports OpenTK.Graphics.OpenGL

Partial Module MOD_Footings

End Module
