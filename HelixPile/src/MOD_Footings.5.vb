Imports OpenTK
Imports System.Drawing
Imports System.Math
Imports ZedGraph
Imports Elegant.Ui
Imports System.Drawing.Drawing2D
Imports CBIOS4NET
Partial Module MOD_Footings



End Module
