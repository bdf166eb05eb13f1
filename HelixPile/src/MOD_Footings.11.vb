Imports MOD_3D_Project.Project3D
Imports System.Drawing.Drawing2D
Partial Module MOD_Footings




End Module
