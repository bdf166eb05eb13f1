Imports Clipper2Lib
Imports OpenTK
Imports OpenTK.Graphics.OpenGL

Partial Module MOD_Footings

End Module
