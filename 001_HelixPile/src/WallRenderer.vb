''' <summary>
''' Draws a wall of a design section, or one of its wall elements, into the drawing's entities
''' (the section views of SectionRenderer and the DXF export): the wall as its outline from its
''' top down its length, X to X plus the wall's width; a wall element as the same outline at the
''' element's own X, top and bottom (AlternateProfile); its name; its plan section; and the
''' interlock of sheet piles (renderLock). Walls go on the layer WALL and elements on WALL_ITEM,
''' the layer names of the DXF export.
''' </summary>
Friend Class WallRenderer
    Friend Const WallLayer As String = "WALL"
    Friend Const ElementLayer As String = "WALL_ITEM"

    Friend WallData As WallDesign.Wall
    Friend Project As ProjectData2
    Friend WallIndex As Integer
    Friend Element As BeamDrawing.WallElement
    ''' <summary>The wall as the section places it: X, Top and length L.</summary>
    Friend ExcavationSection As WallAnalysis.RetainingWall
    ''' <summary>The drawn profile: the element's X, top and length, or the wall's where there is no element.</summary>
    Friend AlternateProfile As WallAnalysis.RetainingWall
    Friend Settings As Object
    ''' <summary>Ground elevations on the two sides of the wall, set by setSurfaceElevations.</summary>
    Friend RightSurfaceY As Double, LeftSurfaceY As Double

    Friend Sub New(ByVal wall As WallDesign.Wall, ByVal project As ProjectData2, ByVal index As Integer, ByVal wallElement As BeamDrawing.WallElement,
                   ByVal placedWall As WallAnalysis.RetainingWall, ByVal wallSettings As Object)
        WallData = If(wall, New WallDesign.Wall)
        Me.Project = project
        WallIndex = index
        Element = wallElement
        ExcavationSection = If(placedWall, New WallAnalysis.RetainingWall)
        Settings = wallSettings
        If wallElement Is Nothing Then
            AlternateProfile = ExcavationSection
        Else
            AlternateProfile = New WallAnalysis.RetainingWall
            AlternateProfile.X = wallElement.XPosition
            AlternateProfile.Top = wallElement.Top
            AlternateProfile.L = wallElement.Top - wallElement.Bottom
        End If
        RightSurfaceY = ExcavationSection.Top
        LeftSurfaceY = ExcavationSection.Top
    End Sub

    ''' <summary>
    ''' Keeps the ground elevations beside the wall: the lower of the right surface's two ends and
    ''' the lower of the left surface's two vertices.
    ''' </summary>
    Friend Sub setSurfaceElevations(ByVal rightLastY As Double, ByVal rightStartY As Double, ByVal leftLast As ObbeNia.sVertexType, ByVal leftStart As ObbeNia.sVertexType)
        RightSurfaceY = Math.Min(rightLastY, rightStartY)
        LeftSurfaceY = Math.Min(leftLast.Y, leftStart.Y)
    End Sub

    ''' <summary>The outline of the wall (or element), a closed polyline on its layer.</summary>
    Private Function Outline() As ObbeNia.sPolylineType
        Dim p As New ObbeNia.sPolylineType(If(Element Is Nothing, WallLayer, ElementLayer))
        Dim x As Double = AlternateProfile.X, top As Double = AlternateProfile.Top
        Dim bottom As Double = top - AlternateProfile.L, w As Double = WallData.Width
        p.addVertex(x, top)
        p.addVertex(x + w, top)
        p.addVertex(x + w, bottom)
        p.addVertex(x, bottom)
        p.addVertex(x, top)
        Return p
    End Function

    ''' <summary>
    ''' Draws the outline; an inactive element is left out, the hatch of the element is not drawn
    ''' (the outline alone stands for it).
    ''' </summary>
    Friend Sub render(ByVal entities As ObbeNia.classEntitiesCollection, ByVal renderer As SectionRenderer, ByVal isActive As Boolean, ByVal dontRenderHatch As Boolean)
        If Element IsNot Nothing AndAlso Not isActive Then Exit Sub
        entities.addPolyline(Outline())
    End Sub

    ''' <summary>A block holding the wall's outline, under the layer given.</summary>
    Friend Function renderDecorations(ByVal txtHt As Double, ByVal layer As String) As ObbeNia.sSimpleBlock
        Dim block As New ObbeNia.sSimpleBlock(layer)
        block.Entities.Add(Outline())
        Return block
    End Function

    ''' <summary>Writes the wall's name at the position given, in the text height given.</summary>
    Friend Sub renderNameProkat(ByVal collection As DrawingProject, ByVal renderer As SectionRenderer, ByVal txtHt As Double, ByVal alignment As Integer,
                                ByVal position As ObbeNia.sVertexType, ByVal rotation As Integer, ByVal side As Integer, ByRef model As CountryLookup.ProjectModel)
        Dim label As New ObbeNia.sTextType(If(WallData.Name, ""), position.X, position.Y, CSng(txtHt), rotation, WallLayer)
        label.Alignment = alignment
        collection.Entities.addLabel(label)
    End Sub

    ''' <summary>
    ''' The plan section of the wall at a stage: a rectangle of the wall's width and thickness (the
    ''' sheet's depth for a sheet pile wall) centred on the position, with the name when asked.
    ''' </summary>
    Friend Sub renderSection(ByVal entities As ObbeNia.classEntitiesCollection, ByVal renderer As SectionRenderer, ByVal position As ObbeNia.sVertexType,
                             ByVal showName As Boolean, ByVal showDims As Boolean, ByVal scale As Double)
        Dim w As Double = WallData.Width, t As Double = SectionThickness()
        entities.addRectangle(position.X - w / 2, position.Y - t / 2, w, t, WallLayer)
        If showName Then entities.addLabel(New ObbeNia.sTextType(If(WallData.Name, ""), position.X + w / 2 + t, position.Y, CSng(Math.Max(t, 0.1)), 0, WallLayer))
    End Sub

    ''' <summary>The width of the plan section, dimensioned beneath it when asked.</summary>
    Friend Sub renderSectionDimensions(ByVal collection As DrawingProject, ByVal renderer As SectionRenderer, ByVal position As ObbeNia.sVertexType, ByVal txtHt As Double,
                                       ByVal layer As String, ByVal showName As Boolean, ByVal showDims As Boolean, ByVal scale As Double)
        If Not showDims Then Exit Sub
        Dim w As Double = WallData.Width, t As Double = SectionThickness()
        Dim a As New ObbeNia.sVertexType(position.X - w / 2, position.Y - t / 2, 0)
        Dim b As New ObbeNia.sVertexType(position.X + w / 2, position.Y - t / 2, 0)
        collection.Entities.addLinearDimension(New ObbeNia.sLinearDimension(a, b, 0, -2 * txtHt, txtHt, layer))
    End Sub

    Private Function SectionThickness() As Double
        If WallData.WallType = 0 AndAlso WallData.Sheet.b > 0 Then Return WallData.Sheet.b
        Return If(WallData.S > 0, WallData.S, WallData.Width)
    End Function

    ''' <summary>
    ''' The interlock of a sheet pile at p: the open triangle from p to the first point, to the
    ''' second, back to p, the two points moved across by offset (scaled), on the layer given.
    ''' </summary>
    Friend Shared Function renderLock(ByVal layer As String, ByVal p As ObbeNia.sVertexType, ByVal first As ObbeNia.sVertexType, ByVal second As ObbeNia.sVertexType,
                                      ByVal offset As Double, ByVal scale As Double) As ObbeNia.sPolylineType
        Dim lock As New ObbeNia.sPolylineType(layer)
        lock.addVertex(p.X, p.Y)
        lock.addVertex(first.X + offset * scale, first.Y)
        lock.addVertex(second.X + offset * scale, second.Y)
        lock.addVertex(p.X, p.Y)
        Return lock
    End Function
End Class
