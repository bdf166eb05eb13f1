''' <summary>
''' Holds simple 2D and 3D point values and a container of public vertex, color, index and normal
''' arrays for section and wire geometry, which callers fill and read directly.
''' </summary>
Public Class point2d
    Public x As Double
    Public y As Double
    Public Sub New(x, y)
        ' Untyped parameters go through CDbl, so "2.5" becomes 2.5, while non-numeric input throws
        ' InvalidCastException.
        Me.x = CDbl(x)
        Me.y = CDbl(y)
    End Sub
End Class
Public Class point3d
    Public x As Double
    Public y As Double
    Public z As Double
    Public Length As Double
    ''' <summary>
    ''' Length defaults to 0 and is stored as given, not computed from x, y and z.
    ''' </summary>
    Public Sub New(x, y, z, Optional L = 0)
        Me.x = CDbl(x)
        Me.y = CDbl(y)
        Me.z = CDbl(z)
        Me.Length = CDbl(L)
    End Sub
End Class
Public Class SectionGraphicsStorage
    ''' <summary>
    ''' Every array stays Nothing until a caller assigns it.
    ''' </summary>
    Public Sectionvertices() As Single
    Public Wirevertices() As Single
    Public Sectioncolors() As Single
    Public Sectionindices() As Integer
    Public SideIndices() As Integer
    Public Wirecolors() As Single
    Public Wireindices() As Integer
    Public WireSideIndices() As Integer
    Public Normals() As Single
    ''' <summary>
    ''' Evaluated anew for each instance at construction.
    ''' </summary>
    Public renderingstyle As Integer = BinaryResources.GetInt(1)
End Class
