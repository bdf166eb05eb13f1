' Holds one triangle given by three surface points, along with an element id and three weight
' arrays, and turns it into drawable data. Either updateGraphics or updateGraphicsPost replaces
' the shared graphicsObject with a fresh one. Each builds it from the vertex coordinates,
' per-vertex colors, triangle indices and wire data, and renderGraphics then draws whatever that
' object holds. The two builders differ in plot type and coloring: the first paints every vertex
' with the color field, while the second paints white and adds texture coordinates clamped from
' caller values. Call a builder before renderGraphics, or the object from the field initializer is
' drawn as created.
Imports GeometryLibNet

Public Class PlaneSectionTriangle
    Public Vertex1 As surfacePoint
    Public Vertex2 As surfacePoint
    Public Vertex3 As surfacePoint

    ''' <summary>
    ''' None of this class's methods read eleid or the weight arrays after the constructor stores
    ''' them.
    ''' </summary>
    Public eleid As Integer
    ''' <summary>
    ''' Each weight array is allocated here with a size taken from the shared constants. The full
    ''' constructor replaces all three with the caller's arrays, which are then shared with the
    ''' caller rather than duplicated.
    ''' </summary>
    Public Weights1(NumericConstants.GetInt(15) - 1) As Double
    Public Weights2(NumericConstants.GetInt(15) - 1) As Double
    Public Weights3(NumericConstants.GetInt(15) - 1) As Double

    ''' <summary>
    ''' Only updateGraphics reads this, so changing it has no visible effect until that method runs
    ''' again.
    ''' </summary>
    Public color As Color = Color.White

    ''' <summary>
    ''' Each update method replaces this object wholesale, so any reference taken earlier keeps
    ''' pointing at the old object and its data.
    ''' </summary>
    Public graphicsObject As New GraphicsObjectInt

    ''' <summary>
    ''' Leaves eleid at zero and the vertices at their defaults, so the public fields must be filled
    ''' before a builder is called.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' ByRef has no effect on the caller here because none of the parameters is reassigned; the
    ''' points and arrays are stored as passed.
    ''' </summary>
    Public Sub New(ByRef refeleid As Integer, ByRef p1 As surfacePoint, ByRef p2 As surfacePoint, ByRef p3 As surfacePoint, ByRef w1() As Double, ByRef w2() As Double, ByRef w3() As Double)
        Me.eleid = refeleid
        Me.Vertex1 = p1
        Me.Vertex2 = p2
        Me.Vertex3 = p3

        Me.Weights1 = w1
        Me.Weights2 = w2
        Me.Weights3 = w3
    End Sub

    Public Sub updateGraphics()
        ' Starting from a new object means nothing set by an earlier build carries over. This plot
        ' type differs from the one updateGraphicsPost sets.
        graphicsObject = New GraphicsObjectInt
        graphicsObject.PlotGraphicsType = NumericConstants.GetInt(1)
        graphicsObject.renderingStyle = NumericConstants.GetInt(0)
        graphicsObject.vertices = New Single(NumericConstants.GetInt(20) - 1) {}
        graphicsObject.colors = New Single(NumericConstants.GetInt(20) - 1) {}
        graphicsObject.indices = New Integer(NumericConstants.GetInt(2) - 1) {}
        ' Each vertex's X, Y and Z go into fixed slots of the flat array. The color arrays below
        ' reuse exactly these slots, so every color entry lines up with its coordinate.
        graphicsObject.vertices(NumericConstants.GetInt(1)) = Vertex1.X
        graphicsObject.vertices(NumericConstants.GetInt(0)) = Vertex1.Y
        graphicsObject.vertices(NumericConstants.GetInt(3)) = Vertex1.Z
        graphicsObject.vertices(NumericConstants.GetInt(2)) = Vertex2.X
        graphicsObject.vertices(NumericConstants.GetInt(15)) = Vertex2.Y
        graphicsObject.vertices(NumericConstants.GetInt(16)) = Vertex2.Z
        graphicsObject.vertices(NumericConstants.GetInt(17)) = Vertex3.X
        graphicsObject.vertices(NumericConstants.GetInt(18)) = Vertex3.Y
        graphicsObject.vertices(NumericConstants.GetInt(19)) = Vertex3.Z

        ' All three vertices get the same color field, so the triangle is flat-colored. Each byte
        ' channel is divided by one shared constant before being stored.
        graphicsObject.colors(NumericConstants.GetInt(1)) = color.R / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(0)) = color.G / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(3)) = color.B / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(2)) = color.R / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(15)) = color.G / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(16)) = color.B / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(17)) = color.R / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(18)) = color.G / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(19)) = color.B / NumericConstants.GetDouble(669)

        ' define indices
        graphicsObject.indices(NumericConstants.GetInt(1)) = NumericConstants.GetInt(1)
        graphicsObject.indices(NumericConstants.GetInt(0)) = NumericConstants.GetInt(0)
        graphicsObject.indices(NumericConstants.GetInt(3)) = NumericConstants.GetInt(3)

        ' We try to set also the exact same wire coordinates 
        graphicsObject.Wirevertices = graphicsObject.vertices

        ' Set the wire color to black
        graphicsObject.Wirecolors = New Single(NumericConstants.GetInt(20) - 1) {}

        ' Define the indices
        graphicsObject.Wireindices = New Integer(NumericConstants.GetInt(17) - 1) {}

        ' The body does not use k, so every pass writes the same six entries and the result equals
        ' a single pass. The values written are the three vertex indices used for the triangle,
        ' each appearing twice.
        For k As Integer = NumericConstants.GetInt(1) To NumericConstants.GetInt(2) Step NumericConstants.GetInt(0)
            graphicsObject.Wireindices(NumericConstants.GetInt(1)) = NumericConstants.GetInt(1)
            graphicsObject.Wireindices(NumericConstants.GetInt(0)) = NumericConstants.GetInt(0)

            graphicsObject.Wireindices(NumericConstants.GetInt(3)) = NumericConstants.GetInt(0)
            graphicsObject.Wireindices(NumericConstants.GetInt(2)) = NumericConstants.GetInt(3)

            graphicsObject.Wireindices(NumericConstants.GetInt(15)) = NumericConstants.GetInt(3)
            graphicsObject.Wireindices(NumericConstants.GetInt(16)) = NumericConstants.GetInt(1)
        Next
    End Sub

    ''' <summary>
    ''' Builds the same geometry as updateGraphics, but the texture rather than the color field
    ''' carries per-vertex values taken from colorvalues. colorvalues must hold the three entries
    ''' read below: a shorter array throws IndexOutOfRangeException and Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub updateGraphicsPost(ByRef colorvalues() As Double)
        graphicsObject = New GraphicsObjectInt
        ' This plot type differs from the one updateGraphics sets.
        graphicsObject.PlotGraphicsType = NumericConstants.GetInt(0)
        graphicsObject.renderingStyle = NumericConstants.GetInt(0)
        graphicsObject.vertices = New Single(NumericConstants.GetInt(20) - 1) {}
        graphicsObject.colors = New Single(NumericConstants.GetInt(20) - 1) {}
        graphicsObject.indices = New Integer(NumericConstants.GetInt(2) - 1) {}
        ' Texture coordinates are allocated only in this builder; updateGraphics never sets them.
        graphicsObject.texcoords = New Single(NumericConstants.GetInt(17) - 1) {}
        graphicsObject.vertices(NumericConstants.GetInt(1)) = Vertex1.X
        graphicsObject.vertices(NumericConstants.GetInt(0)) = Vertex1.Y
        graphicsObject.vertices(NumericConstants.GetInt(3)) = Vertex1.Z
        graphicsObject.vertices(NumericConstants.GetInt(2)) = Vertex2.X
        graphicsObject.vertices(NumericConstants.GetInt(15)) = Vertex2.Y
        graphicsObject.vertices(NumericConstants.GetInt(16)) = Vertex2.Z
        graphicsObject.vertices(NumericConstants.GetInt(17)) = Vertex3.X
        graphicsObject.vertices(NumericConstants.GetInt(18)) = Vertex3.Y
        graphicsObject.vertices(NumericConstants.GetInt(19)) = Vertex3.Z

        'color it white
        Dim tmpColor As Color = Color.White
        ' The color field is ignored here; every vertex gets the white channels, scaled by the
        ' same constant as in updateGraphics.
        graphicsObject.colors(NumericConstants.GetInt(1)) = tmpColor.R / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(0)) = tmpColor.G / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(3)) = tmpColor.B / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(2)) = tmpColor.R / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(15)) = tmpColor.G / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(16)) = tmpColor.B / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(17)) = tmpColor.R / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(18)) = tmpColor.G / NumericConstants.GetDouble(669)
        graphicsObject.colors(NumericConstants.GetInt(19)) = tmpColor.B / NumericConstants.GetDouble(669)

        ' define indices
        graphicsObject.indices(NumericConstants.GetInt(1)) = NumericConstants.GetInt(1)
        graphicsObject.indices(NumericConstants.GetInt(0)) = NumericConstants.GetInt(0)
        graphicsObject.indices(NumericConstants.GetInt(3)) = NumericConstants.GetInt(3)

        'set the texture
        graphicsObject.texcoords(NumericConstants.GetInt(1)) = CSng(Math.Min(Math.Max(colorvalues(NumericConstants.GetInt(1)), NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478)))
        ' Each colorvalues entry is first raised to at least the bound given to Math.Max, then
        ' capped at the bound given to Math.Min. A value below the first bound therefore becomes
        ' that bound, and one above the second becomes the second. The other coordinate of every
        ' vertex is the same constant float.
        graphicsObject.texcoords(NumericConstants.GetInt(0)) = NumericConstants.GetFloat(0)
        graphicsObject.texcoords(NumericConstants.GetInt(3)) = CSng(Math.Min(Math.Max(colorvalues(NumericConstants.GetInt(0)), NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478)))
        graphicsObject.texcoords(NumericConstants.GetInt(2)) = NumericConstants.GetFloat(0)
        graphicsObject.texcoords(NumericConstants.GetInt(15)) = CSng(Math.Min(Math.Max(colorvalues(NumericConstants.GetInt(3)), NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478)))
        graphicsObject.texcoords(NumericConstants.GetInt(16)) = NumericConstants.GetFloat(0)

        ' We try to set also the exact same wire coordinates 
        graphicsObject.Wirevertices = graphicsObject.vertices

        ' Set the wire color to black
        graphicsObject.Wirecolors = New Single(NumericConstants.GetInt(20) - 1) {}

        ' Define the indices
        graphicsObject.Wireindices = New Integer(NumericConstants.GetInt(17) - 1) {}

        ' As in updateGraphics, the wire indices do not depend on k, so repeating the pass changes
        ' nothing.
        For k As Integer = NumericConstants.GetInt(1) To NumericConstants.GetInt(2) Step NumericConstants.GetInt(0)
            graphicsObject.Wireindices(NumericConstants.GetInt(1)) = NumericConstants.GetInt(1)
            graphicsObject.Wireindices(NumericConstants.GetInt(0)) = NumericConstants.GetInt(0)

            graphicsObject.Wireindices(NumericConstants.GetInt(3)) = NumericConstants.GetInt(0)
            graphicsObject.Wireindices(NumericConstants.GetInt(2)) = NumericConstants.GetInt(3)

            graphicsObject.Wireindices(NumericConstants.GetInt(15)) = NumericConstants.GetInt(3)
            graphicsObject.Wireindices(NumericConstants.GetInt(16)) = NumericConstants.GetInt(1)
        Next
    End Sub

    Public Sub renderGraphics()
        ' Draws whatever graphicsObject currently holds without rebuilding it, so vertex or color
        ' changes show only after one of the update methods runs again.
        graphicsObject.drawgraphicsAuto()
    End Sub
End Class
