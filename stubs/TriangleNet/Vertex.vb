' Replacement for the Triangle.NET meshing library (not the real library). HelixPile keeps only its
' vertex type (a 2D point with an id, for the corners and Gauss points of result triangles); the
' section and terrain meshing it once did runs in the dxSectionTriangulator and ObbeNiaMark2
' replacements under stubs/.
Namespace Global.TriangleNet.Geometry

    Public Class Vertex
        Public Property ID As Integer
        Public Property X As Double
        Public Property Y As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class

End Namespace
