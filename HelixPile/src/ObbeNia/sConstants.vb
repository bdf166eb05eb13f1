Namespace ObbeNia
''' <summary>
''' The named numbers the ObbeNia geometry classes use: zero and one, pi and its half, a small
''' tolerance, and the whole numbers of the powers, degree and grad conversions (vbsDoublePowN is N).
''' </summary>
Friend Module sConstants
    Friend Const vbsIntZero As Integer = 0
    Friend Const vbsIntOne As Integer = 1
    Friend Const vbsDoubleZero As Double = 0.0
    Friend Const vbsDoubleEps10 As Double = 0.0000000001
    Friend Const vbsPI As Double = Math.PI
    Friend Const vbsDoublePowPI2 As Double = Math.PI / 2
    Friend Const vbsDoublePow2 As Double = 2.0
    Friend Const vbsDoublePow100 As Double = 100.0
    Friend Const vbsDoublePow180 As Double = 180.0
    Friend Const vbsDoublePow200 As Double = 200.0
    Friend Const vbsDoublePow300 As Double = 300.0
    Friend Const vbsDoublePow360 As Double = 360.0
    Friend Const vbsDoublePow400 As Double = 400.0
End Module

''' <summary>The colour names of the ObbeNia entities.</summary>
Friend Class sColor
    Friend Const ByLayerColorString As String = "ByLayer"
End Class

''' <summary>The colours the DXF entities are given, as their AutoCAD colour index in text (the form
''' an entity's color holds).</summary>
Friend Class sColors
    Friend Const Red As String = "1", Yellow As String = "2", Green As String = "3", Cyan As String = "4"
    Friend Const Magenta As String = "6", White As String = "7", LightGray As String = "9", DarkRed As String = "16"
End Class

''' <summary>The names the block reference and viewport entities give their base entity.</summary>
Friend Module SGCmain
    Friend Const lng_block As String = "Block"
    Friend Const lng_blockReference As String = "BlockReference"
    Friend Const lng_viewport As String = "Viewport"
    Friend Const lng_viewportName As String = "ViewportName"
    Friend Const lng_viewportCenter As String = "ViewportCenter"
    Friend Const lng_viewportSize As String = "ViewportSize"
End Module
End Namespace
