Partial Public Class boxgirderSection
    Inherits DeckSection

    ''' <summary>
    ''' Full width of the top slab, saved as w1. The outline runs from minus to plus TopWidth over
    ''' one BinaryResources divisor, so the section is symmetric about x = 0.
    ''' </summary>
    Public TopWidth As Double
    ''' <summary>
    ''' Width across the bottom corners, saved as wo. The bottom edge at y = -H runs between plus
    ''' and minus BottomWidth over the same divisor used for TopWidth.
    ''' </summary>
    Public BottomWidth As Double
    ''' <summary>
    ''' Total depth; the outline's lowest edge sits at y = -H. H - tfu - tfb is the clear web height
    ''' that divides both the slant-web and offset formulas, so that difference must not be zero.
    ''' For Doubles a zero divisor gives Infinity or NaN instead of an error.
    ''' </summary>
    Public H As Double
    ''' <summary>
    ''' Depth of the top slab: the outline's inner edges and every void's top corners sit at y =
    ''' -tfu.
    ''' </summary>
    Public tfu As Double
    ''' <summary>
    ''' Thickness of the bottom slab: every void's bottom corners sit at y = -H + tfb.
    ''' </summary>
    Public tfb As Double
    Public tw As Double 'plate girder webs thickness
    ''' <summary>
    ''' Horizontal distance between a slanted web's outer face and the void beside it. It is derived
    ''' from tw and the other dimensions, so it has to be recomputed whenever any of them changes.
    ''' </summary>
    Public SlantWebWidth As Double
    ''' <summary>
    ''' Thickness of each interior web between neighbouring cells of a multi-cell section, saved as
    ''' tiw.
    ''' </summary>
    Public CellWebThickness As Double
    ''' <summary>
    ''' Chooses the void layout in genericSectionasSpine: one value gives a single cell, and values
    ''' at or above another give multi-cell voids. Any other value adds no void, so the section is
    ''' drawn solid.
    ''' </summary>
    Public cellsnum As Integer
    ''' <summary>
    ''' How far in from each top edge the slanted web starts at depth -tfu. The constructor takes it
    ''' as wb.
    ''' </summary>
    Public BottomFlangeWidth As Double
    Public tilt As Double 'the tilt of inclined web with respect to vertical axis
    ''' <summary>
    ''' Horizontal shift of a slanted web across the bottom slab depth. It is applied to the void's
    ''' bottom corners so they follow the web's slope instead of sitting straight below the top
    ''' corners.
    ''' </summary>
    Private webOffset As Double
    ''' <summary>
    ''' When 0 the material comes from CountryLookup.Concrete; any other value takes it from
    ''' CountryLookup.Steel.
    ''' </summary>
    Public matType As Integer
    ''' <summary>
    ''' Index into whichever of those two tables matType selects.
    ''' </summary>
    Public matId As Integer

    ''' <summary>
    ''' Converts every Object argument, derives SlantWebWidth and webOffset, then builds the
    ''' geometry, so an instance made here is complete. CopyMe depends on this to rebuild a section
    ''' rather than copy one.
    ''' </summary>
    Public Sub New(name As Object, w1 As Object, wo As Object, H As Object,
                   tfu As Object, tfb As Object, tw As Object,
                   wb As Object, tilt As Object, cellsnum As Object,
                   hiw As Object, matId As Object, mattype As Object) 'w1 is full width
        Me.type = "Box Girder Section"

        Me.name = CStr(name)
        ' Both material fields get BinaryResources values here and are then replaced by the
        ' arguments further down, so the final material always comes from the arguments.
        Me.matId = BinaryResources.GetInt(1)
        Me.matType = BinaryResources.GetInt(1)
        'dimensions Set
        Me.TopWidth = CDbl(w1)
        Me.BottomWidth = CDbl(wo)
        Me.H = CDbl(H)
        Me.tfu = CDbl(tfu)
        Me.tfb = CDbl(tfb)
        Me.tw = CDbl(tw)
        Me.BottomFlangeWidth = CDbl(wb)
        Me.tilt = CDbl(tilt)
        Me.cellsnum = CInt(cellsnum)
        CellWebThickness = CDbl(hiw)
        ' Inside the constructor the parameter names hide the fields, so this arithmetic runs on
        ' the raw Object arguments through late binding. The web's run is w1 over the divisor,
        ' less wb, less wo over the divisor; it is combined with the clear height H - tfu - tfb,
        ' which also divides.
        Me.SlantWebWidth = tw * Math.Sqrt((w1 / BinaryResources.GetInt(3) - wb - wo / BinaryResources.GetInt(3)) ^ BinaryResources.GetInt(3) + (H - tfu - tfb) ^ BinaryResources.GetInt(3)) / (H - tfu - tfb)
        ' Takes the same run-over-clear-height ratio as the slant width and scales it by tfb,
        ' giving the web's horizontal travel across the bottom slab. Example: a run of 1.5 over a
        ' clear height of 3 with tfb 0.3 gives 0.15.
        webOffset = tfb * (w1 / BinaryResources.GetInt(3) - wb - wo / BinaryResources.GetInt(3)) / (H - tfu - tfb)
        'materials Set 
        Me.matId = matId
        Me.matType = mattype
        'this is a generic section as spine concept
        genericSectionasSpine()
    End Sub

    ''' <summary>
    ''' Leaves every dimension at 0 and builds no geometry. getIntermediateSectionLinear and
    ''' getIntermediateSection fill in the fields and call genericSectionasSpine themselves.
    ''' </summary>
    Public Sub New()
        Me.type = "Box Girder Section"
    End Sub

    ''' <summary>
    ''' Builds a section from default dimensions taken from BinaryResources, with tfu, tfb and tw
    ''' sharing one value. It then derives the slant web and offset and builds the geometry, just as
    ''' the full constructor does.
    ''' </summary>
    Public Sub New(name As Object)
        Me.type = "Box Girder Section"

        Me.name = CStr(name)
        Me.matId = BinaryResources.GetInt(1)
        matType = BinaryResources.GetInt(1)
        'default dimensions Set 
        TopWidth = BinaryResources.GetDouble(92)
        BottomWidth = BinaryResources.GetDouble(11)
        H = BinaryResources.GetDouble(51)
        tfu = BinaryResources.GetDouble(22)
        tfb = BinaryResources.GetDouble(22)
        tw = BinaryResources.GetDouble(22)
        BottomFlangeWidth = BinaryResources.GetDouble(9)
        tilt = BinaryResources.GetDouble(8)
        cellsnum = BinaryResources.GetInt(3)
        CellWebThickness = BinaryResources.GetDouble(16)
        ' Uses the same formulas as the full constructor, but on the typed fields, with the
        ' divisor and power taken from GetDouble instead of GetInt.
        Me.SlantWebWidth = tw * Math.Sqrt((TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - BottomWidth / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11) + (H - tfu - tfb) ^ BinaryResources.GetDouble(11)) / (H - tfu - tfb)
        webOffset = tfb * (TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - BottomWidth / BinaryResources.GetDouble(11)) / (H - tfu - tfb)
        'this is a generic section as spine concept
        genericSectionasSpine()

    End Sub

    ''' <summary>
    ''' Passes every stored field to the full constructor. The copy therefore gets freshly derived
    ''' SlantWebWidth, webOffset and girder geometry instead of sharing this instance's arrays.
    ''' </summary>
    Public Overrides Function CopyMe()
        Dim me2 As New boxgirderSection(name, TopWidth, BottomWidth, H, tfu, tfb, tw, BottomFlangeWidth, tilt, cellsnum, CellWebThickness, matId, matType)
        Return me2
    End Function

    ''' <summary>
    ''' Call this after changing dimension fields directly, for example after ReadFromXML. The two
    ''' derived widths are recomputed first because the void corners built next depend on them.
    ''' </summary>
    Public Overrides Sub reloadproperties()
        SlantWebWidth = tw * Math.Sqrt((TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - BottomWidth / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11) + (H - tfu - tfb) ^ BinaryResources.GetDouble(11)) / (H - tfu - tfb)
        webOffset = tfb * (TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - BottomWidth / BinaryResources.GetDouble(11)) / (H - tfu - tfb)
        'this is a generic section as spine concept
        genericSectionasSpine()
    End Sub


    ''' <summary>
    ''' Rebuilds the whole girder description from the fields: material, outline and void polygons,
    ''' then the vertex, index and colour arrays. It reads SlantWebWidth and webOffset, so those
    ''' must already match the dimensions.
    ''' </summary>
    Public Sub genericSectionasSpine()
        'poligons Set for polygonal section 1
        clear()

        'set up poligonal section 
        Dim plgs As New deckGirder
        ' A single polygonal section carries the outline and every void. All material and polygon
        ' calls below reach it through the same BinaryResources index.
        plgs.polygonals.Add(New PolygonalSection)
        'polygonals Set for polygonal section 1
        If matType = 0 Then
            ' Young's modulus and density are scaled by CountryLookup.GeneralInfo.s. The shear
            ' modulus is then derived from the Young's modulus just stored and the table's v, so
            ' these assignments must keep this order.
            plgs.polygonals(BinaryResources.GetInt(1)).Material.YoungsModulus = CountryLookup.Concrete(matId).E * CountryLookup.GeneralInfo.s
            plgs.polygonals(BinaryResources.GetInt(1)).Material.Density = CountryLookup.Concrete(matId).g * CountryLookup.GeneralInfo.s
            plgs.polygonals(BinaryResources.GetInt(1)).Material.ShearModulus = plgs.polygonals(BinaryResources.GetInt(1)).Material.YoungsModulus / BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(9) + CountryLookup.Concrete(matId).v)
        Else
            ' The steel branch mirrors the concrete one with the same shear formula, taking E, g
            ' and v from CountryLookup.Steel.
            plgs.polygonals(BinaryResources.GetInt(1)).Material.YoungsModulus = CountryLookup.Steel(matId).E * CountryLookup.GeneralInfo.s
            plgs.polygonals(BinaryResources.GetInt(1)).Material.Density = CountryLookup.Steel(matId).g * CountryLookup.GeneralInfo.s
            plgs.polygonals(BinaryResources.GetInt(1)).Material.ShearModulus = plgs.polygonals(BinaryResources.GetInt(1)).Material.YoungsModulus / BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(9) + CountryLookup.Steel(matId).v)
        End If
        'input poligon for polygonal section(i) and girder j
        Dim plg1 As New polygon(BinaryResources.GetInt(0))
        ' Traces the outer outline: across the top, down the right edge to -tfu, in by
        ' BottomFlangeWidth, then down the slanted web to the bottom corner at -H. From there it
        ' goes across the bottom and back up the left side, and the last point repeats the first
        ' to close the ring.
        plg1.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11), BinaryResources.GetInt(1)))
        plg1.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11), BinaryResources.GetInt(1)))
        plg1.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11), -tfu))
        plg1.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth, -tfu))
        plg1.addPoint(New point2d(BottomWidth / BinaryResources.GetDouble(11), -H))
        plg1.addPoint(New point2d(-BottomWidth / BinaryResources.GetDouble(11), -H))
        plg1.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth, -tfu))
        plg1.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11), -tfu))
        plg1.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11), BinaryResources.GetInt(1)))
        plgs.polygonals(BinaryResources.GetInt(1)).addPolygon(plg1)

        'set polygonal designating voids for polygonal Section (i) and Girder(j)
        If cellsnum = BinaryResources.GetInt(0) Then
            ' Single cell: the void's top corners sit SlantWebWidth inside each web start. Its
            ' bottom corners are pulled in by SlantWebWidth and pushed back out by webOffset, so
            ' both sides follow the web slope.
            Dim plgv As New polygon(-1)
            plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth, -tfu))
            plgv.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - SlantWebWidth, -tfu))
            plgv.addPoint(New point2d(BottomWidth / BinaryResources.GetDouble(11) - SlantWebWidth + webOffset, -H + tfb))
            plgv.addPoint(New point2d(-BottomWidth / BinaryResources.GetDouble(11) + SlantWebWidth - webOffset, -H + tfb))
            plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth, -tfu))
            plgs.polygonals(BinaryResources.GetInt(1)).addPolygon(plgv)
        ElseIf cellsnum >= BinaryResources.GetInt(3) Then 'multi-cell
            ' Width of each cell: the top width less both overhangs, both slanted-web widths and
            ' every interior web, shared evenly over cellsnum cells. Example: 10 left after
            ' overhangs and slanted webs, with interior webs totalling 1 and 3 cells, gives (10 -
            ' 1) / 3 = 3.
            Dim hole As Double = (TopWidth - BottomFlangeWidth * BinaryResources.GetDouble(11) - BinaryResources.GetDouble(11) * SlantWebWidth - (cellsnum - BinaryResources.GetInt(0)) * CellWebThickness) / (cellsnum)
            'set up first cell
            Dim plgv As New polygon(-1)
            ' The first cell's left side follows the slanted web, with its bottom corner placed
            ' from BottomWidth and webOffset. Its right side is vertical, one hole width from the
            ' web's inner face.
            plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth, -tfu))
            plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + hole, -tfu))
            plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + hole, -H + tfb))
            plgv.addPoint(New point2d(-BottomWidth / BinaryResources.GetDouble(11) + SlantWebWidth - webOffset, -H + tfb))
            plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth, -tfu))
            plgs.polygonals(BinaryResources.GetInt(1)).addPolygon(plgv)
            'set up central cells
            For i = BinaryResources.GetInt(0) To cellsnum - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                plgv = New polygon(-1)
                plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + i * (CellWebThickness + hole), -tfu))
                plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + i * (CellWebThickness + hole) + hole, -tfu))
                plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + i * (CellWebThickness + hole) + hole, -H + tfb))
                plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + i * (CellWebThickness + hole), -H + tfb))
                plgv.addPoint(New point2d(-TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth + i * (CellWebThickness + hole), -tfu))
                plgs.polygonals(BinaryResources.GetInt(1)).addPolygon(plgv)
            Next
            'set up last cell
            plgv = New polygon(-1)
            ' The last cell mirrors the first: its left side is vertical, one hole width left of
            ' the right web's inner face. Its slanted right side ends at the bottom corner shifted
            ' by webOffset.
            plgv.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - SlantWebWidth - hole, -tfu))
            plgv.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - SlantWebWidth, -tfu))
            plgv.addPoint(New point2d(BottomWidth / BinaryResources.GetDouble(11) - SlantWebWidth + webOffset, -H + tfb))
            plgv.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - SlantWebWidth - hole, -H + tfb))
            plgv.addPoint(New point2d(TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - SlantWebWidth - hole, -tfu))
            plgs.polygonals(BinaryResources.GetInt(1)).addPolygon(plgv)
        End If
        ' The order below matters: SectionIndices reads the verticesBasic array that
        ' SectionVertices stores. Each array is set on the girder added here.
        girders.Add(plgs)

        'Section Vertices Set 
        SectionVertices()
        'Section Indices Set 
        SectionIndices()
        SectionColors()
        'Section SideIndices Set 
        SideIndices()
        'Wire Indices Set 
        WireIndices()
        WireColors()
        'Wire SideIndices Set 
        WireSideIndices()
        'calculate number of triangles and vertices for 3d section for every girder
        girders(BinaryResources.GetInt(1)).calculateNums3Dgraphics()
    End Sub

    ''' <summary>
    ''' Writes one Section element with each dimension as child text, using the element names
    ''' ReadFromXML matches. Numbers go through Visual Basic's implicit string conversion and come
    ''' back through CDbl and CInt, all under the current culture, so values read back the same only
    ''' under a matching number format.
    ''' </summary>
    Public Overrides Sub WriteToXML(ByRef x As Xml.XmlWriter, ByVal id As Integer)
        'geometry 
        x.WriteStartElement("Section")
        x.WriteAttributeString("id", id)
        x.WriteElementString("Name", name)
        x.WriteElementString("Type", Me.type)

        x.WriteElementString("w1", TopWidth)
        x.WriteElementString("wo", BottomWidth)
        x.WriteElementString("H", H)
        x.WriteElementString("tfu", tfu)
        x.WriteElementString("tfb", tfb)
        x.WriteElementString("tw", tw)
        x.WriteElementString("tiw", CellWebThickness)
        x.WriteElementString("cellsnum", cellsnum)
        x.WriteElementString("tilt", tilt)
        x.WriteElementString("matType", matType)
        x.WriteElementString("matId", matId)
        x.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Sets only the fields whose element names it recognises, in any order, and ignores the rest;
    ''' a missing element leaves its field unchanged. SlantWebWidth, webOffset and the geometry are
    ''' not touched here, so reloadproperties must run afterwards.
    ''' </summary>
    Public Overrides Sub ReadFromXML(ByRef xl As Xml.XmlNode)

        For Each xi As Xml.XmlNode In xl.ChildNodes
            Select Case xi.LocalName
                Case "Name"
                    name = xi.InnerText
                Case "Type"
                    Me.type = xi.InnerText
                Case "w1"
                    TopWidth = CDbl(xi.InnerText)
                Case "wo"
                    BottomWidth = CDbl(xi.InnerText)
                Case "H"
                    H = CDbl(xi.InnerText)
                Case "tfu"
                    tfu = CDbl(xi.InnerText)
                Case "tfb"
                    tfb = CDbl(xi.InnerText)
                Case "tw"
                    tw = CDbl(xi.InnerText)
                Case "tiw"
                    CellWebThickness = CDbl(xi.InnerText)
                Case "cellsnum"
                    cellsnum = CInt(xi.InnerText)
                Case "tilt"
                    tilt = CDbl(xi.InnerText)
                Case "matType"
                    matType = CInt(xi.InnerText)
                Case "matId"
                    matId = CInt(xi.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Takes the smaller of box width per TopWidth and box height per H, so the section fits in
    ''' both directions, then multiplies it by a BinaryResources factor. Example: a 400 by 300 box
    ''' with TopWidth 10 and H 2 gives min(40, 150) = 40 before the factor.
    ''' </summary>
    Public Overrides Function getScale(ByRef illustrationobject As PictureBox)
        Return CSng(BinaryResources.GetDouble(247) * Math.Min(illustrationobject.Width / TopWidth, illustrationobject.Height / H))
    End Function

    ''' <summary>
    ''' dim1 is a BinaryResources distance divided by scale, so the dimension-line offset shrinks in
    ''' section units as the drawing scale grows. Depth is dimensioned at the left edge, w1 above
    ''' and w0 below, with labels ending in CountryLookup.GeneralInfo.pan.
    ''' </summary>
    Public Overrides Sub PlotDimensions(ByRef illustration As System.Windows.Forms.PictureBox, scale As Double)
        Dim dim1 As Double
        dim1 = BinaryResources.GetDouble(97) / scale
        sectionGraphics.drawVertDim(-TopWidth / BinaryResources.GetDouble(11), -H / BinaryResources.GetDouble(11), -TopWidth / BinaryResources.GetDouble(11), H / BinaryResources.GetDouble(11), "H=" & H & CountryLookup.GeneralInfo.pan, -dim1, scale)
        ''determine dimension positions
        sectionGraphics.drawHorDim(-TopWidth / BinaryResources.GetDouble(11), H / BinaryResources.GetDouble(11), TopWidth / BinaryResources.GetDouble(11), H / BinaryResources.GetDouble(11), "w1=" & TopWidth & CountryLookup.GeneralInfo.pan, dim1, scale)
        ''determine dimension positions
        sectionGraphics.drawHorDim(-BottomWidth / BinaryResources.GetDouble(11), -H / BinaryResources.GetDouble(11), BottomWidth / BinaryResources.GetDouble(11), -H / BinaryResources.GetDouble(11), "w0=" & BottomWidth & CountryLookup.GeneralInfo.pan, -dim1, scale)
    End Sub

    ''' <summary>
    ''' Returns the total depth H, not the clear web height.
    ''' </summary>
    Public Overrides Function getH()
        Return H
    End Function
    ''' <summary>
    ''' Each vertex takes three slots, x first and y next, which is the layout FaceVertexAt reads;
    ''' slots never written stay 0 and so match a point at the origin. Every x,y pair must repeat
    ''' the polygon formulas exactly, because SectionIndices finds face corners by matching polygon
    ''' points to these coordinates.
    ''' </summary>
    Public Sub SectionVertices()
        Dim plgs = girders(BinaryResources.GetInt(1))
        'Section Vertices Set 
        Dim vert(BinaryResources.GetInt(81) - 1) As Single
        'most external points 
        vert(BinaryResources.GetInt(0)) = -TopWidth / BinaryResources.GetDouble(11)
        vert(BinaryResources.GetInt(15)) = TopWidth / BinaryResources.GetDouble(11)
        vert(BinaryResources.GetInt(18)) = TopWidth / BinaryResources.GetDouble(11) : vert(BinaryResources.GetInt(19)) = -tfu
        vert(BinaryResources.GetInt(21)) = TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth : vert(BinaryResources.GetInt(22)) = -tfu
        vert(BinaryResources.GetInt(24)) = BottomWidth / BinaryResources.GetDouble(11) : vert(BinaryResources.GetInt(25)) = -H
        vert(BinaryResources.GetInt(27)) = -BottomWidth / BinaryResources.GetDouble(11) : vert(BinaryResources.GetInt(28)) = -H
        'rest of the section 
        vert(BinaryResources.GetInt(66)) = -TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth : vert(BinaryResources.GetInt(42)) = -tfu
        vert(BinaryResources.GetInt(68)) = -TopWidth / BinaryResources.GetDouble(11) : vert(BinaryResources.GetInt(69)) = -tfu
        ' These void corners carry the SlantWebWidth and webOffset shifts exactly as the
        ' single-cell void polygon does, so the face triangulation can match them.
        vert(BinaryResources.GetInt(71)) = -TopWidth / BinaryResources.GetDouble(11) + BottomFlangeWidth + SlantWebWidth : vert(BinaryResources.GetInt(72)) = -tfu
        vert(BinaryResources.GetInt(74)) = TopWidth / BinaryResources.GetDouble(11) - BottomFlangeWidth - SlantWebWidth : vert(BinaryResources.GetInt(75)) = -tfu
        vert(BinaryResources.GetInt(43)) = BottomWidth / BinaryResources.GetDouble(11) - SlantWebWidth + webOffset : vert(BinaryResources.GetInt(77)) = -H + tfb
        vert(BinaryResources.GetInt(79)) = -BottomWidth / BinaryResources.GetDouble(11) + SlantWebWidth - webOffset : vert(BinaryResources.GetInt(80)) = -H + tfb
        plgs.verticesBasic = vert
    End Sub

    ' The section's face for the 3D view: its outline less its void, each corner the vertex of verticesBasic
    ' (SectionVertices) at its place, cut into triangles (ear clipping, the void joined to the outline at their
    ' nearest corners) stored as quads with the last corner repeated, as the side faces are quads.
    ' A void whose corners are not all vertices (the cells past the first of a multi-cell girder) is left out.
    Public Sub SectionIndices()
        ' Each polygon becomes a ring of vertex indices. A repeated index, such as the closing
        ' point that repeats the first, is kept once. A polygon with an unmatched point or fewer
        ' than three distinct corners is skipped.
        Dim plgs = girders(BinaryResources.GetInt(1))
        Dim vert = plgs.verticesBasic
        Dim outline As New List(Of Integer)
        Dim voids As New List(Of List(Of Integer))
        For Each plg In plgs.polygonals(BinaryResources.GetInt(1)).polygons
            Dim ring As New List(Of Integer)
            Dim complete As Boolean = True
            For Each p In plg.points2d
                Dim k As Integer = FaceVertexAt(vert, p.x, p.y)
                If k < 0 Then complete = False
                If k >= 0 AndAlso Not ring.Contains(k) Then ring.Add(k)
            Next
            If Not complete Or ring.Count < 3 Then Continue For
            ' An InOut of -1 marks a void, as set by New polygon(-1). Any other polygon replaces
            ' the outline, so the last one wins.
            If plg.InOut = -1 Then voids.Add(ring) Else outline = ring
        Next
        Dim faces As New List(Of Integer)
        If outline.Count >= 3 Then
            ' The signed area fixes the winding: the outline is made counter-clockwise (positive
            ' area) and each void clockwise, as the bridge and ear test below assume.
            If FaceArea(vert, outline) < 0 Then outline.Reverse()
            For Each ring In voids
                If FaceArea(vert, ring) > 0 Then ring.Reverse()
                ' Finds the closest outline corner and void corner by squared distance. Because
                ' the comparison is strict, a tie keeps the first pair found.
                Dim bo As Integer = 0, bh As Integer = 0
                Dim best As Double = Double.MaxValue
                For i = 0 To outline.Count - 1
                    For j = 0 To ring.Count - 1
                        Dim d As Double = (vert(3 * outline(i)) - vert(3 * ring(j))) ^ 2 + (vert(3 * outline(i) + 1) - vert(3 * ring(j) + 1)) ^ 2
                        If d < best Then best = d : bo = i : bh = j
                    Next
                Next
                ' Splices the void into the outline through that pair: the outline up to bo, the
                ' whole void starting and ending at bh, then the outline from bo again. Example:
                ' outline a,b,c,d with bo 1 and void p,q,r with bh 2 gives a,b,r,p,q,r,b,c,d, one
                ' ring with b and r doubled.
                Dim joined As New List(Of Integer)(outline.GetRange(0, bo + 1))
                For j = 0 To ring.Count
                    joined.Add(ring((bh + j) Mod ring.Count))
                Next
                joined.AddRange(outline.GetRange(bo, outline.Count - bo))
                outline = joined
            Next
            ' tries is the corner under test and i0, i2 are its neighbours. Clipping an ear emits
            ' its triangle and restarts the scan at 0. The loop stops at three corners, or after a
            ' full pass finds no ear, in which case the remaining corners get no faces.
            Dim left As New List(Of Integer)(outline)
            Dim tries As Integer = 0
            Do While left.Count > 3 And tries < left.Count
                Dim n As Integer = left.Count
                Dim i0 As Integer = (tries + n - 1) Mod n, i2 As Integer = (tries + 1) Mod n
                If FaceIsEar(vert, left, i0, tries, i2) Then
                    faces.AddRange({left(i0), left(tries), left(i2), left(i2)})
                    left.RemoveAt(tries)
                    tries = 0
                Else
                    tries += 1
                End If
            Loop
            ' Reached with exactly three corners only after clipping has gone all the way through.
            If left.Count = 3 Then faces.AddRange({left(0), left(1), left(2), left(2)})
        End If
        ' The array is empty when no outline matched the vertex array.
        plgs.indices = faces.ToArray
    End Sub

    ''' <summary>
    ''' Returns the first vertex whose x and y each lie within 0.000001 plus 0.01% of the target's
    ''' magnitude, or -1 if none does. Example: x = 5 allows 0.000501, while x = 0 allows only
    ''' 0.000001. The relative part covers the Single rounding of the stored coordinates.
    ''' </summary>
    Private Shared Function FaceVertexAt(ByRef vert() As Single, ByVal x As Double, ByVal y As Double) As Integer
        For j = 0 To vert.Length \ 3 - 1
            If Math.Abs(vert(3 * j) - x) < 0.000001 + 0.0001 * Math.Abs(x) AndAlso Math.Abs(vert(3 * j + 1) - y) < 0.000001 + 0.0001 * Math.Abs(y) Then Return j
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Shoelace sum over each index's x and y slots, positive for counter-clockwise rings. Example:
    ''' (0,0), (1,0), (1,1), (0,1) gives 1.
    ''' </summary>
    Private Shared Function FaceArea(ByRef vert() As Single, ByRef ring As List(Of Integer)) As Double
        Dim a As Double = 0
        For i = 0 To ring.Count - 1
            Dim j As Integer = (i + 1) Mod ring.Count
            a += vert(3 * ring(i)) * vert(3 * ring(j) + 1) - vert(3 * ring(j)) * vert(3 * ring(i) + 1)
        Next
        Return a / 2
    End Function

    ' A convex corner (counter-clockwise ring) whose triangle holds no other corner of the ring.
    Private Shared Function FaceIsEar(ByRef vert() As Single, ByRef ring As List(Of Integer), ByVal i0 As Integer, ByVal i1 As Integer, ByVal i2 As Integer) As Boolean
        Dim ax As Double = vert(3 * ring(i0)), ay As Double = vert(3 * ring(i0) + 1)
        Dim bx As Double = vert(3 * ring(i1)), by As Double = vert(3 * ring(i1) + 1)
        Dim cx As Double = vert(3 * ring(i2)), cy As Double = vert(3 * ring(i2) + 1)
        ' Takes the cross product of a-to-b and a-to-c; zero or negative means a reflex or
        ' straight corner, which is never an ear. Example: a (0,0), b (1,0), c (0,1) gives 1, a
        ' convex corner.
        If (bx - ax) * (cy - ay) - (by - ay) * (cx - ax) <= 0 Then Return False
        For k = 0 To ring.Count - 1
            Dim v As Integer = ring(k)
            ' Compares vertex indices, so the copies of the three corners that the bridge doubled
            ' are skipped as well.
            If v = ring(i0) Or v = ring(i1) Or v = ring(i2) Then Continue For
            Dim px As Double = vert(3 * v), py As Double = vert(3 * v + 1)
            Dim d1 As Double = (bx - ax) * (py - ay) - (by - ay) * (px - ax)
            Dim d2 As Double = (cx - bx) * (py - by) - (cy - by) * (px - bx)
            Dim d3 As Double = (ax - cx) * (py - cy) - (ay - cy) * (px - cx)
            ' A corner inside the triangle or on an edge blocks the ear. Example: (0.2, 0.2)
            ' against the triangle above gives 0.2, 0.6 and 0.2, all non-negative, so it blocks.
            If d1 >= 0 And d2 >= 0 And d3 >= 0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' For each i, three slots get the same value: a BinaryResources base less i times a ratio of
    ''' two others, so the value falls linearly as i grows. The array has the vertex array's size.
    ''' </summary>
    Public Sub SectionColors()
        girders(BinaryResources.GetInt(1)).colors = New Single(BinaryResources.GetInt(81) - 1) {}
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
            girders(BinaryResources.GetInt(1)).colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(247) - i / BinaryResources.GetDouble(95) * BinaryResources.GetDouble(111)
            girders(BinaryResources.GetInt(1)).colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(247) - i / BinaryResources.GetDouble(95) * BinaryResources.GetDouble(111)
            girders(BinaryResources.GetInt(1)).colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(247) - i / BinaryResources.GetDouble(95) * BinaryResources.GetDouble(111)
        Next
    End Sub

    ''' <summary>
    ''' Builds groups of four indices for the side walls. Each group links two neighbouring corner
    ''' indices, counted from no, to the same indices shifted back by no1. Slots never written stay
    ''' 0.
    ''' </summary>
    Public Sub SideIndices()
        Dim no As Integer = BinaryResources.GetInt(1), no1 As Integer = BinaryResources.GetInt(23)
        Dim plgs = girders(BinaryResources.GetInt(1))

        Dim sindex(BinaryResources.GetInt(174) - 1) As Integer
        sindex(BinaryResources.GetInt(1)) = no : sindex(BinaryResources.GetInt(0)) = no + BinaryResources.GetInt(0) : sindex(BinaryResources.GetInt(3)) = no + BinaryResources.GetInt(0) - no1 : sindex(BinaryResources.GetInt(2)) = no - no1
        sindex(BinaryResources.GetInt(15)) = no + BinaryResources.GetInt(0) : sindex(BinaryResources.GetInt(16)) = no + BinaryResources.GetInt(3) : sindex(BinaryResources.GetInt(17)) = no + BinaryResources.GetInt(3) - no1 : sindex(BinaryResources.GetInt(18)) = no + BinaryResources.GetInt(0) - no1
        sindex(BinaryResources.GetInt(19)) = no + BinaryResources.GetInt(3) : sindex(BinaryResources.GetInt(20)) = no + BinaryResources.GetInt(2) : sindex(BinaryResources.GetInt(21)) = no + BinaryResources.GetInt(2) - no1 : sindex(BinaryResources.GetInt(22)) = no + BinaryResources.GetInt(3) - no1 : sindex(BinaryResources.GetInt(23)) = no + BinaryResources.GetInt(2)
        sindex(BinaryResources.GetInt(24)) = no + BinaryResources.GetInt(15) : sindex(BinaryResources.GetInt(25)) = no + BinaryResources.GetInt(15) - no1 : sindex(BinaryResources.GetInt(26)) = no + BinaryResources.GetInt(2) - no1 : sindex(BinaryResources.GetInt(27)) = no + BinaryResources.GetInt(15)
        sindex(BinaryResources.GetInt(28)) = no + BinaryResources.GetInt(16) : sindex(BinaryResources.GetInt(14)) = no + BinaryResources.GetInt(16) - no1 : sindex(BinaryResources.GetInt(66)) = no + BinaryResources.GetInt(15) - no1 : sindex(BinaryResources.GetInt(42)) = no + BinaryResources.GetInt(16)
        sindex(BinaryResources.GetInt(67)) = no + BinaryResources.GetInt(17) : sindex(BinaryResources.GetInt(68)) = no + BinaryResources.GetInt(17) - no1 : sindex(BinaryResources.GetInt(69)) = no + BinaryResources.GetInt(16) - no1 : sindex(BinaryResources.GetInt(70)) = no + BinaryResources.GetInt(17)
        sindex(BinaryResources.GetInt(71)) = no + BinaryResources.GetInt(18) : sindex(BinaryResources.GetInt(72)) = no + BinaryResources.GetInt(18) - no1 : sindex(BinaryResources.GetInt(73)) = no + BinaryResources.GetInt(17) - no1 : sindex(BinaryResources.GetInt(74)) = no + BinaryResources.GetInt(18)
        sindex(BinaryResources.GetInt(75)) = no + BinaryResources.GetInt(1) : sindex(BinaryResources.GetInt(76)) = no + BinaryResources.GetInt(1) - no1 : sindex(BinaryResources.GetInt(43)) = no + BinaryResources.GetInt(18) - no1
        sindex(BinaryResources.GetInt(77)) = no + BinaryResources.GetInt(19) : sindex(BinaryResources.GetInt(78)) = no + BinaryResources.GetInt(20) : sindex(BinaryResources.GetInt(79)) = no + BinaryResources.GetInt(20) - no1 : sindex(BinaryResources.GetInt(80)) = no + BinaryResources.GetInt(19) - no1
        sindex(BinaryResources.GetInt(81)) = no + BinaryResources.GetInt(20) : sindex(BinaryResources.GetInt(82)) = no + BinaryResources.GetInt(21) : sindex(BinaryResources.GetInt(256)) = no + BinaryResources.GetInt(21) - no1 : sindex(BinaryResources.GetInt(257)) = no + BinaryResources.GetInt(20) - no1
        sindex(BinaryResources.GetInt(37)) = no + BinaryResources.GetInt(21) : sindex(BinaryResources.GetInt(39)) = no + BinaryResources.GetInt(22) : sindex(BinaryResources.GetInt(172)) = no + BinaryResources.GetInt(22) - no1 : sindex(BinaryResources.GetInt(258)) = no + BinaryResources.GetInt(21) - no1
        sindex(BinaryResources.GetInt(259)) = no + BinaryResources.GetInt(22) : sindex(BinaryResources.GetInt(260)) = no + BinaryResources.GetInt(19) : sindex(BinaryResources.GetInt(173)) = no + BinaryResources.GetInt(19) - no1 : sindex(BinaryResources.GetInt(261)) = no + BinaryResources.GetInt(22) - no1
        plgs.sideindices = sindex
    End Sub

    ''' <summary>
    ''' Builds line-segment pairs around the section. Apart from where a loop starts, each corner
    ''' index is written twice, ending one segment and starting the next, and the list returns to
    ''' earlier corners to close the loops.
    ''' </summary>
    Public Sub WireIndices()
        Dim no As Integer = BinaryResources.GetInt(1)
        Dim plgs = girders(BinaryResources.GetInt(1))
        Dim sindex(BinaryResources.GetInt(70) - 1) As Integer
        sindex(BinaryResources.GetInt(1)) = no + BinaryResources.GetInt(1) : sindex(BinaryResources.GetInt(0)) = no + BinaryResources.GetInt(0) : sindex(BinaryResources.GetInt(3)) = no + BinaryResources.GetInt(0)
        sindex(BinaryResources.GetInt(2)) = no + BinaryResources.GetInt(3) : sindex(BinaryResources.GetInt(15)) = no + BinaryResources.GetInt(3) : sindex(BinaryResources.GetInt(16)) = no + BinaryResources.GetInt(2) : sindex(BinaryResources.GetInt(17)) = no + BinaryResources.GetInt(2)
        sindex(BinaryResources.GetInt(18)) = no + BinaryResources.GetInt(15) : sindex(BinaryResources.GetInt(19)) = no + BinaryResources.GetInt(15) : sindex(BinaryResources.GetInt(20)) = no + BinaryResources.GetInt(16) : sindex(BinaryResources.GetInt(21)) = no + BinaryResources.GetInt(16)
        sindex(BinaryResources.GetInt(22)) = no + BinaryResources.GetInt(17) : sindex(BinaryResources.GetInt(23)) = no + BinaryResources.GetInt(17) : sindex(BinaryResources.GetInt(24)) = no + BinaryResources.GetInt(18) : sindex(BinaryResources.GetInt(25)) = no + BinaryResources.GetInt(18)
        sindex(BinaryResources.GetInt(26)) = no + BinaryResources.GetInt(1) : sindex(BinaryResources.GetInt(27)) = no + BinaryResources.GetInt(19) : sindex(BinaryResources.GetInt(28)) = no + BinaryResources.GetInt(20) : sindex(BinaryResources.GetInt(14)) = no + BinaryResources.GetInt(20)
        sindex(BinaryResources.GetInt(66)) = no + BinaryResources.GetInt(21) : sindex(BinaryResources.GetInt(42)) = no + BinaryResources.GetInt(21) : sindex(BinaryResources.GetInt(67)) = no + BinaryResources.GetInt(22) : sindex(BinaryResources.GetInt(68)) = no + BinaryResources.GetInt(22)
        sindex(BinaryResources.GetInt(69)) = no + BinaryResources.GetInt(19)

        plgs.Wireindices = sindex
    End Sub

    ''' <summary>
    ''' Allocates a colour array for the wires, the same size as the face colours and left at zero.
    ''' </summary>
    Public Sub WireColors()
        girders(BinaryResources.GetInt(1)).wirecolors = New Single(BinaryResources.GetInt(81) - 1) {}
    End Sub

    ''' <summary>
    ''' Builds segment pairs that join each corner index to that index less no1.
    ''' </summary>
    Public Sub WireSideIndices()
        Dim no As Integer = BinaryResources.GetInt(1), no1 As Integer = BinaryResources.GetInt(23)
        Dim plgs = girders(BinaryResources.GetInt(1))
        Dim sindex(BinaryResources.GetInt(70) - 1) As Integer
        sindex(BinaryResources.GetInt(1)) = no : sindex(BinaryResources.GetInt(0)) = no - no1 : sindex(BinaryResources.GetInt(3)) = no + BinaryResources.GetInt(0) : sindex(BinaryResources.GetInt(2)) = no + BinaryResources.GetInt(0) - no1
        sindex(BinaryResources.GetInt(15)) = no + BinaryResources.GetInt(3) : sindex(BinaryResources.GetInt(16)) = no + BinaryResources.GetInt(3) - no1 : sindex(BinaryResources.GetInt(17)) = no + BinaryResources.GetInt(2) : sindex(BinaryResources.GetInt(18)) = no + BinaryResources.GetInt(2) - no1
        sindex(BinaryResources.GetInt(19)) = no + BinaryResources.GetInt(15) : sindex(BinaryResources.GetInt(20)) = no + BinaryResources.GetInt(15) - no1 : sindex(BinaryResources.GetInt(21)) = no + BinaryResources.GetInt(16) : sindex(BinaryResources.GetInt(22)) = no + BinaryResources.GetInt(16) - no1
        sindex(BinaryResources.GetInt(23)) = no + BinaryResources.GetInt(17) : sindex(BinaryResources.GetInt(24)) = no + BinaryResources.GetInt(17) - no1 : sindex(BinaryResources.GetInt(25)) = no + BinaryResources.GetInt(18) : sindex(BinaryResources.GetInt(26)) = no + BinaryResources.GetInt(18) - no1
        sindex(BinaryResources.GetInt(27)) = no + BinaryResources.GetInt(19) : sindex(BinaryResources.GetInt(28)) = no + BinaryResources.GetInt(19) - no1 : sindex(BinaryResources.GetInt(14)) = no + BinaryResources.GetInt(20) : sindex(BinaryResources.GetInt(66)) = no + BinaryResources.GetInt(20) - no1
        sindex(BinaryResources.GetInt(42)) = no + BinaryResources.GetInt(21) : sindex(BinaryResources.GetInt(67)) = no + BinaryResources.GetInt(21) - no1 : sindex(BinaryResources.GetInt(68)) = no + BinaryResources.GetInt(22) : sindex(BinaryResources.GetInt(69)) = no + BinaryResources.GetInt(22) - no1
        plgs.wireSideIndices = sindex
    End Sub

    ''' <summary>
    ''' Blends every dimension linearly between this section (per = 0) and sec2 (per = 1); sec2 is
    ''' late bound, so it must expose these same fields. Example: TopWidth 10 and 14 with per 0.25
    ''' gives 11. Material, tilt and cellsnum come unblended from this section, and the derived
    ''' widths are recomputed before the geometry is built.
    ''' </summary>
    Public Overrides Function getIntermediateSectionLinear(sec2 As Object, per As Double)
        Dim boxsection As New boxgirderSection
        boxsection.name = "special"
        boxsection.TopWidth = TopWidth + (sec2.TopWidth - TopWidth) * per
        boxsection.BottomWidth = BottomWidth + (sec2.BottomWidth - BottomWidth) * per
        boxsection.H = H + (sec2.H - H) * per
        boxsection.tfu = tfu + (sec2.tfu - tfu) * per
        boxsection.tfb = tfb + (sec2.tfb - tfb) * per
        boxsection.tw = tw + (sec2.tw - tw) * per
        boxsection.BottomFlangeWidth = BottomFlangeWidth + (sec2.BottomFlangeWidth - BottomFlangeWidth) * per
        boxsection.CellWebThickness = CellWebThickness + (sec2.CellWebThickness - CellWebThickness) * per
        boxsection.matId = matId
        boxsection.matType = matType
        boxsection.tilt = tilt
        boxsection.cellsnum = cellsnum
        boxsection.SlantWebWidth = boxsection.tw * Math.Sqrt((boxsection.TopWidth / BinaryResources.GetDouble(11) - boxsection.BottomFlangeWidth - boxsection.BottomWidth / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11) + (boxsection.H - boxsection.tfu - boxsection.tfb) ^ BinaryResources.GetDouble(11)) / (boxsection.H - boxsection.tfu - boxsection.tfb)
        boxsection.webOffset = boxsection.tfb * (boxsection.TopWidth / BinaryResources.GetDouble(11) - boxsection.BottomFlangeWidth - boxsection.BottomWidth / BinaryResources.GetDouble(11)) / (boxsection.H - boxsection.tfu - boxsection.tfb)
        boxsection.genericSectionasSpine()
        Return boxsection
    End Function

    ''' <summary>
    ''' Reads each dimension from its spline at position Li, using the same index-to-field mapping
    ''' as GetSplineValue, so a spline built from one field's values feeds back into that field.
    ''' Material, tilt and cellsnum come from this section.
    ''' </summary>
    Public Overrides Function getIntermediateSection(ByRef Li As Double, ByRef splineList As ParabolaSectionData)

        Dim boxsection As New boxgirderSection
        boxsection.name = "special"
        boxsection.TopWidth = splineList.splines(BinaryResources.GetInt(1)).SplineValue(Li)
        boxsection.BottomWidth = splineList.splines(BinaryResources.GetInt(0)).SplineValue(Li)
        boxsection.H = splineList.splines(BinaryResources.GetInt(3)).SplineValue(Li)
        boxsection.tfu = splineList.splines(BinaryResources.GetInt(2)).SplineValue(Li)
        boxsection.tfb = splineList.splines(BinaryResources.GetInt(15)).SplineValue(Li)
        boxsection.tw = splineList.splines(BinaryResources.GetInt(16)).SplineValue(Li)
        boxsection.BottomFlangeWidth = splineList.splines(BinaryResources.GetInt(17)).SplineValue(Li)
        boxsection.CellWebThickness = splineList.splines(BinaryResources.GetInt(18)).SplineValue(Li)
        boxsection.matId = matId
        boxsection.matType = matType
        boxsection.tilt = tilt
        boxsection.cellsnum = cellsnum
        boxsection.SlantWebWidth = boxsection.tw * Math.Sqrt((boxsection.TopWidth / BinaryResources.GetDouble(11) - boxsection.BottomFlangeWidth - boxsection.BottomWidth / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11) + (boxsection.H - boxsection.tfu - boxsection.tfb) ^ BinaryResources.GetDouble(11)) / (boxsection.H - boxsection.tfu - boxsection.tfb)
        boxsection.webOffset = boxsection.tfb * (boxsection.TopWidth / BinaryResources.GetDouble(11) - boxsection.BottomFlangeWidth - boxsection.BottomWidth / BinaryResources.GetDouble(11)) / (boxsection.H - boxsection.tfu - boxsection.tfb)
        boxsection.genericSectionasSpine()
        Return boxsection
    End Function
    ''' <summary>
    ''' Maps each spline index to its dimension. An index that matches none falls through and
    ''' returns Nothing.
    ''' </summary>
    Public Overrides Function GetSplineValue(i As Object)
        If i = BinaryResources.GetInt(1) Then Return TopWidth
        If i = BinaryResources.GetInt(0) Then Return BottomWidth
        If i = BinaryResources.GetInt(3) Then Return H
        If i = BinaryResources.GetInt(2) Then Return tfu
        If i = BinaryResources.GetInt(15) Then Return tfb
        If i = BinaryResources.GetInt(16) Then Return tw
        If i = BinaryResources.GetInt(17) Then Return BottomFlangeWidth
        If i = BinaryResources.GetInt(18) Then Return CellWebThickness
    End Function


    Public Overrides Function SplineParNum()
        Return BinaryResources.GetInt(19)
    End Function
End Class
