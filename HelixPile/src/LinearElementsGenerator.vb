''' <summary>
''' Describes a rectangular slab cross-section of width Width and thickness FlangeThickness,
''' computes its section properties from a polygon, and turns it into a 2D picture and into vertex,
''' index and colour arrays for 3D drawing. DrawSection combines the per-section arrays, and
''' SideIndices and WireSideIndices join each section to the one placed just before it in a shared
''' vertex buffer. SpanSectionlist holds the deck sections and copies them by calling each entry's
''' CopyMe. ParabolaSectionData collects the spline parameters of sections at positions along a
''' span. It fits one SplinesLORNETIA per parameter and passes interpolation requests to the section
''' registered last.
''' </summary>
Public Class slabSection
    Dim gr As New graphics2dLORNETIA
    Public type As String = ""
    Public Width, FlangeThickness, Rvoid, Nvoid As Double
    Public material As Elastic
    Public name As String
    Public Area, MomentOfInertiaY, MomentOfInertiaZ, ElasticModulus, ShearModulus, TorsionConstant As Double
    Public mass As Double
    Public numVertex As Integer = 81
    Public numIndices As Integer = 16
    Public numSideNdices As Integer = 174
    Public numWireIndices As Integer = 70
    Public numWireSideIndices As Integer = 70
    ''' <summary>
    ''' Only name and material are stored here; the dimension arguments are not read, so
    ''' calcProperties works from the current Width and FlangeThickness fields.
    ''' </summary>
    Public Sub New(name, material, w1, wo, H, tfu, tfb, hw, wb, tilt, Optional internalwebs = 0, Optional hiw = 0)

        Me.name = name
        Me.material = material
        calcProperties()
    End Sub

    Public Sub New()
        name = ""
        material = New Elastic(3257, 3258, 101)
        calcProperties()

    End Sub

    Public Sub New(name As Object)

        Me.name = name
        material = New Elastic(3257, 3258, 101)
        calcProperties()

    End Sub

    Public Function CopyMe() As Object

    End Function

    ''' <summary>
    ''' The words argument is not read; derived properties are simply recomputed from the current
    ''' fields.
    ''' </summary>
    Public Sub load(words() As Object)
        calcProperties()
    End Sub
    ''' <summary>
    ''' PrintLine writes to file number 1, so the caller must already have that file open or the
    ''' call throws.
    ''' </summary>
    Public Sub save()
        Dim f = 1
        Dim features(0) As Object
        features(0) = name
        PrintLine(f, features)

    End Sub

    ''' <summary>
    ''' Must be rerun whenever Width, FlangeThickness or material change, since Area, inertias and
    ''' mass are cached in fields. The rectangle spans z from 0 down to -FlangeThickness, and the
    ''' first point is repeated to close the outline.
    ''' </summary>
    Public Sub calcProperties()
        Dim ps = New PolygonalSection
        Dim p = New polygon(1)
        p.addPoint(New point2d(-Width / 2, 0))
        p.addPoint(New point2d(Width / 2, 0))

        p.addPoint(New point2d(Width / 2, -FlangeThickness))

        p.addPoint(New point2d(-Width / 2, -FlangeThickness))
        p.addPoint(New point2d(-Width / 2, 0))


        ps.addPolygon(p)
        Area = ps.calcA
        ' The polygon's X-axis inertia is stored as the section's Y inertia, and the polar inertia
        ' is used as the torsion constant.
        MomentOfInertiaY = ps.CalculateInertiaX
        MomentOfInertiaZ = ps.CalculateInertiaZ
        TorsionConstant = ps.CalculatePolarInertia
        ElasticModulus = material.YoungsModulus
        ShearModulus = material.ShearModulus
        ' Area times density, so this is mass per unit length of member.
        mass = Area * material.Density
    End Sub

    Public Sub Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Graphics)

        gr.define(illustration, illustration.BackColor, False, 0)
        gr.clearBackGround()
        Const ar As Single = 190.0F
        Dim pen1 As New Pen(Brushes.Black, 1.4)
        Dim pen2 As New Pen(Brushes.DimGray, 0.0)

        ' The section is scaled by the smaller of the two picture-to-section ratios so that it
        ' fits in both directions, then multiplied by the fixed factor ar.
        Dim scale As Single = ar * Math.Min(gr.width / Width, gr.height / FlangeThickness)
        Dim polygon(3) As pointLornetia
        ' Unlike calcProperties, the drawn rectangle is centred on the origin vertically.
        polygon(0) = New pointLornetia(-Width / 2.0, FlangeThickness / 2.0, 0, 0)
        polygon(1) = New pointLornetia(Width / 2.0, FlangeThickness / 2.0, 0, 0)
        polygon(2) = New pointLornetia(Width / 2.0, -FlangeThickness / 2.0, 0, 0)

        polygon(3) = New pointLornetia(-Width / 2.0, -FlangeThickness / 2.0, 0, 0)

        gr.drawFillPolygon(pen1, Brushes.LightGray, polygon, scale, 0, 0)

        gr.RenderInPicture(graphics)
    End Sub
    ''' <summary>
    ''' vertexId is the position of this section's first vertex in the shared buffer. Connecting
    ''' assumes the previous section's four vertices sit at vertexId-4 to vertexId-1.
    ''' </summary>
    Public Function DrawSection(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz)
        Dim SectionGr = New SectionGraphicsStorageLORNETIA
        '-----------------------------Definition of vertices and their Ids belonging to Current Section------------------------------
        SectionGr.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        SectionGr.Sectionindices = SectionIndices(vertexId)
        SectionGr.Sectioncolors = SectionColors()
        SectionGr.Wireindices = WireIndices(vertexId)
        SectionGr.Wirecolors = WireColors()

        If connectWithPrevious Then
            '--------------------------------------Definition of sideindices for the connection-------------------------------------
            SectionGr.SideIndices = SideIndices(vertexId)
            SectionGr.WireSideIndices = WireSideIndices(vertexId)

        End If
        Return SectionGr
    End Function

    Public Function SectionVertices(xc, yc, zc, Optional thetax = 0, Optional thetay = 0, Optional thetaz = 0)

        ' Four corners stored as x,y,z triplets in the plane y=yc, ordered top-left, top-right,
        ' bottom-right, bottom-left, as in calcProperties.
        Dim sectVertices(11) As Single
        sectVertices(0) = xc - Width / 2.0
        sectVertices(1) = yc
        sectVertices(2) = zc

        sectVertices(3) = xc + Width / 2.0
        sectVertices(4) = yc
        sectVertices(5) = zc

        sectVertices(6) = xc + Width / 2.0
        sectVertices(7) = yc
        sectVertices(8) = zc - FlangeThickness

        sectVertices(9) = xc - Width / 2.0
        sectVertices(10) = yc
        sectVertices(11) = zc - FlangeThickness
        Dim vertices = sectVertices
        ' 12 values give 4 corners; corner i starts at j=3*(i-1), so corner 4 uses entries 9 to
        ' 11.
        Dim number = vertices.Count / 3

        For i = 1 To number
            Dim j = 3 * (i - 1)
            rotatePointLORNETIA(vertices(j), vertices(j + 1), vertices(j + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next

        Return vertices
    End Function

    Public Function SectionIndices(vertexId)
        ' Indices are Short, so a vertexId above 32764 makes vertexId+3 overflow.
        Dim sectIndices(3) As Short
        sectIndices(0) = vertexId + 0
        sectIndices(1) = vertexId + 1
        sectIndices(2) = vertexId + 2
        sectIndices(3) = vertexId + 3

        Return sectIndices
    End Function

    Public Function SectionColors()
        Dim sectColors(11) As Single
        For i = 1 To 4

            ' Every channel gets the same value, giving grey: i=1 gives 247-111/95 ≈ 245.8 and i=4
            ' gives ≈ 242.3.
            sectColors(3 * i - 3) = 247 - i / 95 * 111
            sectColors(3 * i - 2) = 247 - i / 95 * 111
            sectColors(3 * i - 1) = 247 - i / 95 * 111

        Next
        Return sectColors
    End Function

    Public Function SideIndices(vertexId)
        ' shiftCoeff is the four vertices per section. Each group of four indices is a quad
        ' joining one edge of this section to the same edge of the previous one; with vertexId 8
        ' the first quad is 8, 9, 5, 4.
        Dim shiftCoeff As Integer = 4
        Dim sectionSideIndices(15) As Short
        sectionSideIndices(0) = vertexId
        sectionSideIndices(1) = vertexId + 1
        sectionSideIndices(2) = vertexId + 1 - shiftCoeff
        sectionSideIndices(3) = vertexId - shiftCoeff
        sectionSideIndices(4) = vertexId + 1
        sectionSideIndices(5) = vertexId + 2
        sectionSideIndices(6) = vertexId + 2 - shiftCoeff
        sectionSideIndices(7) = vertexId + 1 - shiftCoeff
        sectionSideIndices(8) = vertexId + 2
        sectionSideIndices(9) = vertexId + 3
        sectionSideIndices(10) = vertexId + 3 - shiftCoeff
        sectionSideIndices(11) = vertexId + 2 - shiftCoeff
        sectionSideIndices(12) = vertexId + 3
        sectionSideIndices(13) = vertexId
        sectionSideIndices(14) = vertexId - shiftCoeff
        sectionSideIndices(15) = vertexId + 3 - shiftCoeff
        Return sectionSideIndices
    End Function

    Public Function WireIndices(vertexId)
        ' Pairs of indices form line segments 0-1, 1-2, 2-3 and 3-0, which close the outline.
        Dim sectionIndices(7) As Short
        sectionIndices(0) = vertexId + 0
        sectionIndices(1) = vertexId + 1
        sectionIndices(2) = vertexId + 1
        sectionIndices(3) = vertexId + 2
        sectionIndices(4) = vertexId + 2
        sectionIndices(5) = vertexId + 3
        sectionIndices(6) = vertexId + 3
        sectionIndices(7) = vertexId + 0
        Return sectionIndices
    End Function

    Public Function WireColors()
        Dim sectionColors(11) As Single
        For i = 1 To 4
            ' All four outline vertices get the same dark grey.
            sectionColors(3 * i - 3) = 0.0812
            sectionColors(3 * i - 2) = 0.0812
            sectionColors(3 * i - 1) = 0.0812
        Next
        Return sectionColors
    End Function

    Public Function WireSideIndices(vertexId)
        Dim shiftCoeff As Integer = 4
        ' Four segments, each joining a corner to the matching corner of the previous section.
        Dim sectionSideIndices(7) As Short
        sectionSideIndices(0) = vertexId
        sectionSideIndices(1) = vertexId - shiftCoeff
        sectionSideIndices(2) = vertexId + 1
        sectionSideIndices(3) = vertexId + 1 - shiftCoeff
        sectionSideIndices(4) = vertexId + 2
        sectionSideIndices(5) = vertexId + 2 - shiftCoeff
        sectionSideIndices(6) = vertexId + 3
        sectionSideIndices(7) = vertexId + 3 - shiftCoeff
        Return sectionSideIndices
    End Function
    ''' <summary>
    ''' sec2 and per are not read; a default section with an empty name is returned.
    ''' </summary>
    Public Function getIntermediateSectionLinear(sec2 As slabSection, per As Double)
        Dim sec = New slabSection
        sec.name = ""
        Return sec
    End Function
    Public Function getIntermediateSection(ByRef Li As Double, ByRef splineList As ParabolaSectionData)
        Dim sec As New BoxSection
        sec.name = ""
    End Function
    Public Function GetSplineValue(i)
    End Function
    Public Function SplineParNum()
        ' Number of spline parameter series that ParabolaSectionData allocates for this section
        ' type.
        Return 8
    End Function

End Class
Public Class SpanSectionlist
    Public sections As New List(Of DeckSection)
    Public Sub New()
        ' A new list starts with one entry, so copyMe clears it before adding the copies.
        sections.Add(New boxgirderSection(""))
    End Sub

    Public Function copyMe()
        Dim lService = New SpanSectionlist()
        lService.sections.Clear()
        For k = 0 To Me.sections.Count - 1
            ' The copy keeps the same order and count as the source list.
            lService.sections.Add(Me.sections(k).CopyMe())
        Next
        Return lService
    End Function

End Class
'--------------------------end list-------------------------------
Public Class ParabolaSectionData
    Public StartPosition, EndPosition As Double
    Public splines As New List(Of SplinesLORNETIA)
    ''' <summary>
    ''' Stations along the span; y(i)(j) is parameter i at station x(j).
    ''' </summary>
    Private x As New List(Of Double)
    Private y As New List(Of List(Of Double))
    ''' <summary>
    ''' Overwritten by each AddSection, so the last registered section handles
    ''' getIntermediateSection.
    ''' </summary>
    Private sectionid As Integer
    Public Sub clear()
        x.Clear()
        y.Clear()
        splines.Clear()
    End Sub
    ''' <summary>
    ''' sectionid indexes AppState.DeckSections.sections. If its parameter count differs from the
    ''' current number of series, y is rebuilt empty while x keeps its earlier stations.
    ''' </summary>
    Public Sub AddSection(xi, sectionid)

        Me.sectionid = sectionid
        If AppState.DeckSections.sections(sectionid).SplineParNum <> y.Count Then
            y.Clear()
            For i = 1 To AppState.DeckSections.sections(sectionid).SplineParNum
                y.Add(New List(Of Double))
            Next
        End If
        x.Add(xi)
        For i = 0 To AppState.DeckSections.sections(sectionid).SplineParNum - 1
            y(i).Add(AppState.DeckSections.sections(sectionid).GetSplineValue(i))
        Next

    End Sub
    Public Sub tuneSplines()
        ' Needs at least one station; the start and end positions are the first and last added x
        ' values, not a minimum and maximum.
        StartPosition = x(0)
        EndPosition = x(x.Count - 1)
        Dim xtemp(x.Count - 1) As Double
        Dim ytemp(x.Count - 1) As Double
        For i = 0 To y.Count - 1
            For j = 0 To x.Count - 1
                xtemp(j) = x(j)
                ytemp(j) = y(i)(j)
            Next
            ' splines is appended to and not cleared here, so calling twice without clear
            ' duplicates the fitted splines.
            splines.Add(New SplinesLORNETIA(xtemp, ytemp))
        Next

    End Sub

    Public Function getIntermediateSection(Li)
        ' An out-of-range position only shows a message; execution still falls through to the
        ' section's interpolation.
        If Li > EndPosition Or Li < StartPosition Then

            MsgBox("Length parameter is out of range")
        End If
        Return AppState.DeckSections.sections(sectionid).getIntermediateSection(Li, Me)
    End Function
End Class
