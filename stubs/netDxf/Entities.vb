' Replacement for the netDxf drawing-file library (not the real library): the drawing entities
' HelixPile builds and reads, holding their geometry and common properties.
Namespace Global.netDxf.Entities

    Public Enum EntityType
        Line
        Polyline
        LwPolyline
        Text
        Point
        Circle
        Arc
        Hatch
        Dimension
        Insert
        Viewport
    End Enum

    Public MustInherit Class EntityObject
        Inherits DxfObject
        Public ReadOnly Property Type As EntityType
        Public Property Color As New AciColor(256)
        Public Property Layer As New netDxf.Tables.Layer("0")
        Public Property Lineweight As New Lineweight(-1)
        Public Property LineType As New netDxf.Tables.LineType("ByLayer")
        Public Property LineTypeScale As Double = 1
        ''' <summary>The block (model space, paper space or a user block) that holds the entity.</summary>
        Public Property Owner As netDxf.Blocks.Block

        Protected Sub New(type As EntityType)
            Me.Type = type
        End Sub

        ''' <summary>A copy with no owner; lists of vertices are copied too.</summary>
        Public Overridable Function Clone() As Object
            ' The copy is shallow. It shares its Color, Layer and LineType objects with the
            ' original, and also any list that a subclass does not replace. netDxf's own entity
            ' clones copy the color, layer and line type instead.
            Dim c As EntityObject = MemberwiseClone()
            c.Owner = Nothing
            Return c
        End Function
    End Class

    Public Class Line
        Inherits EntityObject
        Public Property StartPoint As Vector3
        Public Property EndPoint As Vector3
        Public Sub New()
            MyBase.New(EntityType.Line)
        End Sub
        Public Sub New(startPoint As Vector2, endPoint As Vector2)
            Me.New(New Vector3(startPoint.X, startPoint.Y, 0), New Vector3(endPoint.X, endPoint.Y, 0))
        End Sub
        Public Sub New(startPoint As Vector3, endPoint As Vector3)
            MyBase.New(EntityType.Line)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
        End Sub
    End Class

    Public Class LwPolylineVertex
        Public Property Location As Vector2
        Public Property Bulge As Double
        Public Sub New(x As Double, y As Double, Optional bulge As Double = 0)
            Location = New Vector2(x, y)
            Me.Bulge = bulge
        End Sub
    End Class

    Public Class LwPolyline
        Inherits EntityObject
        Public Property Vertexes As List(Of LwPolylineVertex)
        Public Property IsClosed As Boolean
        Public Property Elevation As Double
        Public Sub New()
            Me.New(New List(Of LwPolylineVertex), False)
        End Sub
        Public Sub New(vertexes As IEnumerable(Of LwPolylineVertex), isClosed As Boolean)
            MyBase.New(EntityType.LwPolyline)
            Me.Vertexes = New List(Of LwPolylineVertex)(vertexes)
            Me.IsClosed = isClosed
        End Sub
        Public Overrides Function Clone() As Object
            Dim c As LwPolyline = MyBase.Clone()
            c.Vertexes = Vertexes.Select(Function(v) New LwPolylineVertex(v.Location.X, v.Location.Y, v.Bulge)).ToList()
            Return c
        End Function
    End Class

    Public Class PolylineVertex
        Public Property Location As Vector3
        Public Sub New(location As Vector3)
            Me.Location = location
        End Sub
    End Class

    ''' <summary>A 3D polyline of straight segments.</summary>
    Public Class Polyline
        Inherits EntityObject
        Public Property Vertexes As List(Of PolylineVertex)
        Public Property IsClosed As Boolean
        Public Sub New()
            Me.New(New List(Of Vector3), False)
        End Sub
        Public Sub New(vertexes As IEnumerable(Of Vector3), isClosed As Boolean)
            MyBase.New(EntityType.Polyline)
            Me.Vertexes = vertexes.Select(Function(v) New PolylineVertex(v)).ToList()
            Me.IsClosed = isClosed
        End Sub
        Public Overrides Function Clone() As Object
            Dim c As Polyline = MyBase.Clone()
            c.Vertexes = Vertexes.Select(Function(v) New PolylineVertex(v.Location)).ToList()
            Return c
        End Function
    End Class

    Public Class Circle
        Inherits EntityObject
        Public Property Center As Vector3
        ''' <summary>
        ''' This stub keeps any radius, even zero or negative. netDxf's Circle throws for a radius
        ''' of zero or less.
        ''' </summary>
        Public Property Radius As Double
        Public Sub New()
            MyBase.New(EntityType.Circle)
        End Sub
        Public Sub New(center As Vector3, radius As Double)
            MyBase.New(EntityType.Circle)
            Me.Center = center
            Me.Radius = radius
        End Sub
    End Class

    ''' <summary>An arc; the angles are stored and written as given (DXF reads them as degrees).</summary>
    Public Class Arc
        Inherits EntityObject
        Public Property Center As Vector3
        ''' <summary>
        ''' This stub keeps any radius here too. netDxf's Arc throws for a radius of zero or less.
        ''' </summary>
        Public Property Radius As Double
        ''' <summary>
        ''' netDxf normalizes the start and end angles into the 0 to 360 range, so 370 becomes 10.
        ''' This stub keeps 370.
        ''' </summary>
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Sub New()
            MyBase.New(EntityType.Arc)
        End Sub
        Public Sub New(center As Vector3, radius As Double, startAngle As Double, endAngle As Double)
            MyBase.New(EntityType.Arc)
            Me.Center = center
            Me.Radius = radius
            Me.StartAngle = startAngle
            Me.EndAngle = endAngle
        End Sub
    End Class

    ''' <summary>Text alignment; BaselineLeft is the default.</summary>
    Public Enum TextAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaselineLeft = 20
        BaselineCenter = 21
        BaselineRight = 22
    End Enum

    Public Class Text
        Inherits EntityObject
        Public Property Value As String = ""
        Public Property Position As Vector3
        ''' <summary>
        ''' This stub keeps any height, even zero or negative. netDxf's Text throws for a height of
        ''' zero or less.
        ''' </summary>
        Public Property Height As Double = 1
        Public Property Rotation As Double
        Public Property Alignment As TextAlignment = TextAlignment.BaselineLeft
        Public Sub New()
            MyBase.New(EntityType.Text)
        End Sub
        Public Sub New(text As String, position As Vector2, height As Double)
            Me.New(text, New Vector3(position.X, position.Y, 0), height)
        End Sub
        Public Sub New(text As String, position As Vector3, height As Double)
            MyBase.New(EntityType.Text)
            Value = text
            Me.Position = position
            Me.Height = height
        End Sub
    End Class

    Public Class Point
        Inherits EntityObject
        Public Property Location As Vector3
        Public Sub New()
            MyBase.New(EntityType.Point)
        End Sub
        Public Sub New(location As Vector3)
            MyBase.New(EntityType.Point)
            Me.Location = location
        End Sub
    End Class

    Public Enum HatchType
        UserDefined = 0
        Predefined = 1
        Custom = 2
    End Enum

    Public Class HatchPattern
        Public Property Name As String
        Public Property Type As HatchType = HatchType.Predefined
        Public Property Scale As Double = 1
        Public Property Angle As Double
        Public Sub New(name As String)
            ' A null or empty name becomes SOLID in this stub. netDxf's HatchPattern throws for
            ' such a name.
            Me.Name = If(String.IsNullOrEmpty(name), "SOLID", name)
        End Sub
        Public Shared ReadOnly Property Solid As HatchPattern
            Get
                Return New HatchPattern("SOLID")
            End Get
        End Property
    End Class

    ''' <summary>A closed boundary made of the given polylines and lines.</summary>
    Public Class HatchBoundaryPath
        Public ReadOnly Property Edges As List(Of EntityObject)
        Public Sub New(edges As IEnumerable(Of EntityObject))
            Me.Edges = New List(Of EntityObject)(edges)
        End Sub
    End Class

    ''' <summary>
    ''' Hatch does not override Clone, so a copy shares its Pattern and BoundaryPaths list with the
    ''' original. netDxf's Hatch clone copies both.
    ''' </summary>
    Public Class Hatch
        Inherits EntityObject
        Public Property Pattern As HatchPattern
        Public Property BoundaryPaths As List(Of HatchBoundaryPath)
        Public Property Associative As Boolean
        Public Sub New(pattern As HatchPattern, paths As IEnumerable(Of HatchBoundaryPath), associative As Boolean)
            MyBase.New(EntityType.Hatch)
            Me.Pattern = pattern
            BoundaryPaths = New List(Of HatchBoundaryPath)(paths)
            Me.Associative = associative
        End Sub
    End Class

    ''' <summary>Base of the dimensions: two measured points, the dimension line offset and text.</summary>
    Public MustInherit Class Dimension
        Inherits EntityObject
        Public Property FirstReferencePoint As Vector2
        Public Property SecondReferencePoint As Vector2
        Public Property Offset As Double
        Public Property Style As netDxf.Tables.DimensionStyle
        Public Property UserText As String
        Protected Sub New(p1 As Vector2, p2 As Vector2, offset As Double, style As netDxf.Tables.DimensionStyle)
            MyBase.New(EntityType.Dimension)
            FirstReferencePoint = p1
            SecondReferencePoint = p2
            Me.Offset = offset
            Me.Style = style
        End Sub
        ''' <summary>The DXF dimension type code (0 rotated, 1 aligned, 2 angular).</summary>
        Friend MustOverride ReadOnly Property DimensionTypeCode As Integer
        ''' <summary>Angle of the dimension line in degrees.</summary>
        Friend Overridable ReadOnly Property LineAngle As Double
            Get
                Return Math.Atan2(SecondReferencePoint.Y - FirstReferencePoint.Y, SecondReferencePoint.X - FirstReferencePoint.X) * 180 / Math.PI
            End Get
        End Property
        ''' <summary>A point on the dimension line: the first point moved by the offset, square to the line.</summary>
        Friend Function DefinitionPoint() As Vector2
            Dim a As Double = (LineAngle + 90) * Math.PI / 180
            Return New Vector2(FirstReferencePoint.X + Offset * Math.Cos(a), FirstReferencePoint.Y + Offset * Math.Sin(a))
        End Function
    End Class

    ''' <summary>A dimension measured along the given rotation (degrees).</summary>
    Public Class LinearDimension
        Inherits Dimension
        Public Property Rotation As Double
        Public Sub New(p1 As Vector2, p2 As Vector2, offset As Double, rotation As Double, style As netDxf.Tables.DimensionStyle)
            MyBase.New(p1, p2, offset, style)
            Me.Rotation = rotation
        End Sub
        Friend Overrides ReadOnly Property DimensionTypeCode As Integer
            Get
                Return 0
            End Get
        End Property
        Friend Overrides ReadOnly Property LineAngle As Double
            Get
                Return Rotation
            End Get
        End Property
    End Class

    Public Class AlignedDimension
        Inherits Dimension
        Public Sub New(p1 As Vector2, p2 As Vector2, offset As Double, style As netDxf.Tables.DimensionStyle)
            MyBase.New(p1, p2, offset, style)
        End Sub
        Friend Overrides ReadOnly Property DimensionTypeCode As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    ''' <summary>The angle between two lines, each given by two points.</summary>
    Public Class Angular2LineDimension
        Inherits Dimension
        Public Property StartFirstLine As Vector2
        Public Property EndFirstLine As Vector2
        Public Property StartSecondLine As Vector2
        Public Property EndSecondLine As Vector2
        Public Sub New(startFirstLine As Vector2, endFirstLine As Vector2, startSecondLine As Vector2, endSecondLine As Vector2, offset As Double, style As netDxf.Tables.DimensionStyle)
            MyBase.New(endFirstLine, endSecondLine, offset, style)
            Me.StartFirstLine = startFirstLine
            Me.EndFirstLine = endFirstLine
            Me.StartSecondLine = startSecondLine
            Me.EndSecondLine = endSecondLine
        End Sub
        Friend Overrides ReadOnly Property DimensionTypeCode As Integer
            Get
                Return 2
            End Get
        End Property
    End Class

    Public Class Insert
        Inherits EntityObject
        Public Property Block As netDxf.Blocks.Block
        Public Property Position As Vector3
        Public Property Scale As New Vector3(1, 1, 1)
        Public Property Rotation As Double
        Public Sub New(block As netDxf.Blocks.Block, position As Vector3)
            MyBase.New(EntityType.Insert)
            Me.Block = block
            Me.Position = position
        End Sub
    End Class

    ''' <summary>A paper-space window onto model space.</summary>
    Public Class Viewport
        Inherits EntityObject
        Public Property Center As Vector3
        Public Property Width As Double = 297
        Public Property Height As Double = 210
        Public Property ViewCenter As Vector2
        Public Property ViewHeight As Double = 1
        Public Sub New()
            MyBase.New(EntityType.Viewport)
        End Sub
    End Class

End Namespace
