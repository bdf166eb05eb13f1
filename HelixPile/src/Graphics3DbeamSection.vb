''' <summary>
''' Base for beam-section drawing: two overridable methods receive a segment's two end points, the
''' second also a color for each end, and both return GetInt(1) without drawing anything.
''' </summary>
Public Class Graphics3DbeamSection
    Public colorS As Color
    Public Overridable Function createGraphics(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double,
                                                ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double)
        CreateGraphics = NumericConstants.GetInt(1)
    End Function
    ''' <summary>
    ''' Without an As clause this function, like createGraphics, returns Object.
    ''' </summary>
    Public Overridable Function createGraphicsColor(ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double,
                                                ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double)
        createGraphicsColor = NumericConstants.GetInt(1)
    End Function
End Class
