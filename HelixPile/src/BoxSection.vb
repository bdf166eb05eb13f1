' Models a single-cell trapezoidal box cross-section: a top slab of width w1 and depth tfu with
' overhangs wb, two sloped webs down to a bottom slab of width wo at depth Height, and a
' four-sided void inside. Each constructor, load, reloadproperties and both interpolation methods
' first fill the dimension fields, then derive hw and flangeOffset, then call calcProperties; that
' order must be kept because calcProperties reads those two values to place the void.
' calcProperties feeds the outline and void to a PolygonalSection to get area, inertias, torsion
' constant and mass. The drawing methods reuse the same twelve corner points for a 2D picture and
' for 3D vertex, colour and index arrays, where consecutive sections along a member are joined
' through indices offset by twelve.
Imports System.Linq
Imports g2 = HelixPile.graphics2dLORNETIA
Imports System.Windows.Forms


Public Class BoxSection
    ''' <summary>
    ''' Drawing helper reused by Draw2DSection, which redefines it on the given PictureBox at each
    ''' call.
    ''' </summary>
    Dim _2Dgr As New g2

    Public type As String = ""

    Public w1 As Double
    Public wo As Double
    Public Height As Double
    Public tfu As Double
    Public tfb As Double
    Public tw As Double

    ''' <summary>
    ''' Derived value: the horizontal width of a sloped web, which is tw scaled by the web's slope
    ''' length over its vertical height.
    ''' </summary>
    Public hw As Double 'Web Thickness
    Public hiw As Double
    Public internalWebs As Integer
    Public wb As Double
    Public tilt As Double
    ''' <summary>
    ''' Derived value: the horizontal shift of the web's inner face across the bottom slab depth
    ''' tfb, used to place the void's lower corners.
    ''' </summary>
    Dim flangeOffset As Double

    ''' <summary>
    ''' Source of ElasticModulus, ShearModulus and Density; a new material has no effect on the
    ''' results until calcProperties runs again.
    ''' </summary>
    Public material As Elastic
    Public name As String

    ''' <summary>
    ''' Results of calcProperties; they go stale after a dimension field is changed directly until
    ''' reloadproperties is called.
    ''' </summary>
    Public CrossSectionArea As Double
    Public Iy As Double
    Public Iz As Double

    Public ElasticModulus As Double
    Public ShearModulus As Double
    Public TorsionalConstant As Double

    Public mass As Double
    ''' <summary>
    ''' These lengths match the arrays built below: 12 vertices times 3 coordinates, 16 face
    ''' indices, 48 side indices, and 24 indices each for the section and side wire lines.
    ''' </summary>
    Public numVertex As Integer = 3 * 12
    Public numIndices As Integer = 16
    Public numSideNdices As Integer = 4 * 12
    Public numWireIndices As Integer = 2 * 12
    Public numWireSideIndices As Integer = 2 * 12

    ''' <summary>
    ''' The parameters are Object and are converted on assignment to the typed fields, so strings or
    ''' other numeric types are accepted wherever VB can convert them.
    ''' </summary>
    Public Sub New(ByVal name As Object, ByVal material As Object, ByVal w1 As Object, ByVal wo As Object, ByVal H As Object, ByVal tfu As Object, ByVal tfb As Object, ByVal tw As Object, ByVal wb As Object, ByVal tilt As Object, Optional ByVal internalwebs As Object = 0, Optional ByVal hiw As Object = 0)

        Me.name = name
        Me.material = material
        Me.w1 = w1
        Me.wo = wo
        Me.Height = H
        Me.tfu = tfu
        Me.tfb = tfb
        Me.tw = tw
        Me.wb = wb
        Me.tilt = tilt
        Me.internalWebs = internalwebs
        Me.hiw = hiw
        ' Requires Height > tfu + tfb, otherwise the Double division gives Infinity or NaN.
        ' Example: a horizontal web run (w1/2 - wb - wo/2) of 3, a clear height of 4 and tw = 0.4
        ' give hw = 0.4 * 5 / 4 = 0.5.
        Me.hw = tw * Math.Sqrt(((w1 / 2 - wb - wo / 2) ^ 2 + (H - tfu - tfb) ^ 2)) / ((H - tfu - tfb))
        ' With the same run of 3, height of 4 and tfb = 0.4, flangeOffset = 0.4 * 3 / 4 = 0.3; a
        ' negative run, where the webs widen downward, gives a negative offset.
        Me.flangeOffset = tfb * (w1 / 2 - wb - wo / 2) / (H - tfu - tfb)
        calcProperties()
    End Sub
    ''' <summary>
    ''' Call after editing dimension fields directly; it repeats the constructors' derivation so
    ''' calcProperties sees the current hw and flangeOffset.
    ''' </summary>
    Public Sub reloadproperties()
        Me.hw = tw * Math.Sqrt(((w1 / 2 - wb - wo / 2) ^ 2 + (Height - tfu - tfb) ^ 2)) / ((Height - tfu - tfb))
        Me.flangeOffset = tfb * (w1 / 2 - wb - wo / 2) / (Height - tfu - tfb)
        calcProperties()
    End Sub
    ''' <summary>
    ''' Defaults with all thicknesses 2.8, giving a clear web height of 7.2 - 5.6 = 1.6.
    ''' </summary>
    Public Sub New()
        name = ""
        Me.material = New Elastic(1, 1, 1.11)
        w1 = 3.3
        wo = 2
        Height = 7.2
        tfu = 2.8
        tfb = 2.8
        tw = 2.8
        wb = 1
        tilt = 0.5
        internalWebs = 0
        hiw = 0.5
        Me.hw = tw * Math.Sqrt(((w1 / 2 - wb - wo / 2) ^ 2 + (Height - tfu - tfb) ^ 2)) / ((Height - tfu - tfb))
        Me.flangeOffset = tfb * (w1 / 2 - wb - wo / 2) / (Height - tfu - tfb)
        calcProperties()
    End Sub
    ''' <summary>
    ''' Same defaults as the parameterless constructor, but with thicknesses of 2.2 and the given
    ''' name.
    ''' </summary>
    Public Sub New(ByVal name As Object)

        Me.name = name
        Me.material = New Elastic(1, 1, 1.11)
        w1 = 3.3
        wo = 2
        Height = 7.2
        tfu = 2.2
        tfb = 2.2
        tw = 2.2
        wb = 1
        tilt = 0.5
        internalWebs = 0
        hiw = 0.5
        Me.hw = tw * Math.Sqrt(((w1 / 2 - wb - wo / 2) ^ 2 + (Height - tfu - tfb) ^ 2)) / ((Height - tfu - tfb))
        Me.flangeOffset = tfb * (w1 / 2 - wb - wo / 2) / (Height - tfu - tfb)
        calcProperties()
    End Sub
    ''' <summary>
    ''' Goes through the full constructor, so hw, flangeOffset and the section properties are
    ''' recomputed from the inputs instead of being copied.
    ''' </summary>
    Public Function CopyMe()
        Return New BoxSection(name, material, w1, wo, Height, tfu, tfb, tw, wb, tilt, internalWebs, hiw)
    End Function

    ''' <summary>
    ''' Expects the record layout that save writes; entries 0 and 1 are the tag and the name, so
    ''' reading starts at entry 2, and entries 12 to 14 are Young's modulus, shear modulus and
    ''' density in that order.
    ''' </summary>
    Public Sub load(ByVal words() As Object)
        w1 = words(2)
        wo = words(3)
        Height = words(4)
        tfu = words(5)
        tfb = words(6)
        tw = words(7)
        wb = words(8)
        tilt = words(9)
        internalWebs = words(10)
        hiw = words(11)
        material = New Elastic(words(12), words(13), words(14))
        Me.hw = tw * Math.Sqrt(((w1 / 2 - wb - wo / 2) ^ 2 + (Height - tfu - tfb) ^ 2)) / ((Height - tfu - tfb))
        Me.flangeOffset = tfb * (w1 / 2 - wb - wo / 2) / (Height - tfu - tfb)
        calcProperties()
    End Sub

    ''' <summary>
    ''' Writes to VB file number 1, which the caller must already have opened for output, as one
    ''' comma-separated line of 15 fields (indices 0 to 14), the layout load reads.
    ''' </summary>
    Public Sub save()
        Dim fileNumber As Integer
        fileNumber = 1
        Dim line() As Object = {
"BoxSection," & name & "," &
  w1 & "," &
  wo & "," &
  Height & "," &
  tfu & "," &
  tfb & "," &
  tw & "," &
  wb & "," &
  tilt & "," &
  internalWebs & "," &
  hiw & "," &
  material.YoungsModulus & "," & material.ShearModulus & "," & material.Density}
        PrintLine(fileNumber, line)
    End Sub


    Public Sub calcProperties()
        Dim OBSec As PolygonalSection
        Dim pol As polygon
        Dim poll As polygon
        OBSec = New PolygonalSection

        pol = New polygon(1)

        ' Frame with its origin at the top centre and depth negative downward; the outline runs
        ' from the top-left corner clockwise and repeats its first point to close.
        pol.addPoint(New point2d(-w1 / 2, 0))
        pol.addPoint(New point2d(w1 / 2, 0))
        pol.addPoint(New point2d(w1 / 2, -tfu))
        pol.addPoint(New point2d(w1 / 2 - wb, -tfu))
        pol.addPoint(New point2d(wo / 2, -Height))
        pol.addPoint(New point2d(-wo / 2, -Height))
        pol.addPoint(New point2d(-w1 / 2 + wb, -tfu))
        pol.addPoint(New point2d(-w1 / 2, -tfu))
        pol.addPoint(New point2d(-w1 / 2, 0))
        ' The void is built with -1 where the outline used 1; its top corners sit hw inside the
        ' web tops at depth tfu, and its bottom corners sit at the top of the bottom slab.
        poll = New polygon(-1)
        poll.addPoint(New point2d(-w1 / 2 + wb + Me.hw, -tfu))
        poll.addPoint(New point2d(w1 / 2 - wb - Me.hw, -tfu))
        ' The web face keeps sloping through the bottom slab, so at depth Height - tfb the void
        ' corner is shifted by flangeOffset from wo/2 - hw.
        poll.addPoint(New point2d(wo / 2 - Me.hw + Me.flangeOffset, -Height + tfb))
        poll.addPoint(New point2d(-wo / 2 + Me.hw - Me.flangeOffset, -Height + tfb))
        poll.addPoint(New point2d(-w1 / 2 + wb + Me.hw, -tfu))
        OBSec.addPolygon(pol)
        OBSec.addPolygon(poll)

        CrossSectionArea = OBSec.calcA
        Iy = OBSec.CalculateInertiaX
        Iz = OBSec.CalculateInertiaZ
        ' The polar inertia of the polygon set is stored as the torsional constant.
        TorsionalConstant = OBSec.CalculatePolarInertia

        ElasticModulus = Me.material.YoungsModulus
        ShearModulus = Me.material.ShearModulus
        ' Mass is area times density.
        mass = CrossSectionArea * material.Density

    End Sub

    Public Sub Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Drawing.Graphics)
        ' Redefining the helper on each call follows any change to the PictureBox's size or
        ' colour.
        _2Dgr.define(illustration, illustration.BackColor, False, 0)
        _2Dgr.clearBackGround()
        Dim frscale As Single
        Dim pn() As pointLornetia

        Dim outerColor As New Pen(Brushes.Black, 6)
        Dim innerColor As New Pen(Brushes.DimGray, 0)
        ' Scale from the tighter of the two fits, so the section fits both across and down.
        frscale = 250 * Math.Min(_2Dgr.width / w1, _2Dgr.height / Height)

        ReDim pn(8)
        ' Adding Height/2 to every depth centres the section vertically on the origin of the
        ' picture.
        pn(0) = New pointLornetia(-w1 / 2, Height / 2, 0, 0)
        pn(1) = New pointLornetia(w1 / 2, Height / 2, 0, 0)
        pn(2) = New pointLornetia(w1 / 2, -tfu + Height / 2, 0, 0)
        pn(3) = New pointLornetia(w1 / 2 - wb, -tfu + Height / 2, 0, 0)
        pn(4) = New pointLornetia(wo / 2, -Height + Height / 2, 0, 0)
        pn(5) = New pointLornetia(-wo / 2, -Height + Height / 2, 0, 0)
        pn(6) = New pointLornetia(-w1 / 2 + wb, -tfu + Height / 2, 0, 0)
        pn(7) = New pointLornetia(-w1 / 2, -tfu + Height / 2, 0, 0)
        _2Dgr.drawFillPolygon(outerColor, Brushes.LightGray, pn, frscale, 0, 0)

        ReDim pn(4)
        pn(0) = New pointLornetia(-w1 / 2 + wb + hw, -tfu + Height / 2, 0, 0)
        pn(1) = New pointLornetia(w1 / 2 - wb - hw, -tfu + Height / 2, 0, 0)
        pn(2) = New pointLornetia(wo / 2 - hw + flangeOffset, -Height + tfb + Height / 2, 0, 0)
        pn(3) = New pointLornetia(-wo / 2 + hw - flangeOffset, -Height + tfb + Height / 2, 0, 0)
        ' The void is filled with the picture's background colour over the grey outline so the
        ' section appears hollow.
        _2Dgr.drawFillPolygon(outerColor, New SolidBrush(illustration.BackColor), pn, frscale, 0, 0)
        _2Dgr.RenderInPicture(graphics)
    End Sub
    ''' <summary>
    ''' Collects the vertices, face and wire indices and colours for one section; vertexId is the
    ''' index of this section's first vertex in the shared vertex list.
    ''' </summary>
    Public Function DrawSection(xc, yc, zc,
                         vertexId, connectWithPrevious, thetax, thetay, thetaz)

        Dim sections As New SectionGraphicsStorage
        sections.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        sections.Sectionindices = SectionIndices(vertexId)
        sections.Sectioncolors = SectionColors()

        sections.Wireindices = WireIndices(vertexId)
        sections.Wirecolors = WireColors()
        ' Side indices reach back twelve vertices, so they are only valid when the previous
        ' section's vertices were stored immediately before vertexId.
        If connectWithPrevious Then
            sections.SideIndices = SideIndices(vertexId)
            sections.WireSideIndices = WireSideIndices(vertexId)
        End If
        Return sections
    End Function

    Public Function SectionVertices(xc, yc, zc, Optional thetax = 0, Optional thetay = 0, Optional thetaz = 0)
        Dim vertices(3 * 12 - 1) As Single
        '0 point
        vertices(0) = xc
        ' The section lies in the plane x = xc, with y across the width and z downward; points 0
        ' to 7 follow the calcProperties outline without its closing point and 8 to 11 are the
        ' void, an order every index method depends on.
        vertices(1) = yc - w1 / 2
        vertices(2) = zc

        vertices(3) = xc
        vertices(4) = yc + w1 / 2
        vertices(5) = zc

        vertices(6) = xc
        vertices(7) = yc + w1 / 2
        vertices(8) = zc - tfu

        vertices(9) = xc
        vertices(10) = yc + w1 / 2 - wb
        vertices(11) = zc - tfu

        vertices(12) = xc
        vertices(13) = yc + wo / 2
        vertices(14) = zc - Height

        vertices(15) = xc
        vertices(16) = yc - wo / 2
        vertices(17) = zc - Height

        vertices(18) = xc
        vertices(19) = yc - w1 / 2 + wb
        vertices(20) = zc - tfu

        vertices(21) = xc
        vertices(22) = yc - w1 / 2
        vertices(23) = zc - tfu
        'inner section
        vertices(24) = xc
        vertices(25) = yc - w1 / 2 + wb + hw
        vertices(26) = zc - tfu

        vertices(27) = xc
        vertices(28) = yc + w1 / 2 - wb - hw
        vertices(29) = zc - tfu

        vertices(30) = xc
        vertices(31) = yc + wo / 2 - hw + flangeOffset
        vertices(32) = zc - Height + tfb

        vertices(33) = xc
        vertices(34) = yc - wo / 2 + hw - flangeOffset
        vertices(35) = zc - Height + tfb

        ' Bending
        For i = 1 To vertices.Count / 3
            ' Each xyz triple is passed with the pivot (xc, yc, zc) and the three angles; the
            ' array is returned right after this loop, so any change to the vertices has to come
            ' through these arguments.
            PointTransform.rotatePointLORNETIA(vertices(3 * (i - 1)), vertices(3 * (i - 1) + 1), vertices(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return vertices
    End Function

    ''' <summary>
    ''' Sixteen indices in four groups of four, each a face of the solid part: top slab, left web,
    ''' right web, bottom slab.
    ''' </summary>
    Public Function SectionIndices(ByVal vertexId)
        Dim indices(15) As Integer
        indices(0) = vertexId + 0
        ' Top slab across the full width w1, from depth 0 to tfu.
        indices(1) = vertexId + 7
        indices(2) = vertexId + 2
        indices(3) = vertexId + 1
        ' Left web between outer points 6 and 5 and void corners 11 and 8.
        indices(4) = vertexId + 6
        indices(5) = vertexId + 5
        indices(6) = vertexId + 11
        indices(7) = vertexId + 8
        ' Right web between void corners 9 and 10 and outer points 4 and 3.
        indices(8) = vertexId + 9
        indices(9) = vertexId + 10
        indices(10) = vertexId + 4
        indices(11) = vertexId + 3
        ' Bottom slab between the void's lower edge and the outer bottom.
        indices(12) = vertexId + 11
        indices(13) = vertexId + 5
        indices(14) = vertexId + 4
        indices(15) = vertexId + 10
        Return indices
    End Function
    ''' <summary>
    ''' Equal red, green and blue values make a grey that darkens with vertex number: vertex 1 gets
    ''' 250 - 139/8 = 232.625, vertex 8 gets 111 and vertex 12 gets 41.5.
    ''' </summary>
    Public Function SectionColors()
        Dim colors(3 * 12 - 1) As Single
        For i = 1 To 12
            colors(3 * i - 3) = 250 - i / 8 * 139
            colors(3 * i - 2) = 250 - i / 8 * 139
            colors(3 * i - 1) = 250 - i / 8 * 139
        Next
        Return colors
    End Function
    Public Function SideIndices(vertexId)
        ' Twelve vertices per section, so subtracting webOrt lands on the same corner of the
        ' previous section.
        Dim webOrt = 12
        Dim indices(4 * 12 - 1) As Integer

        ' Each group of four joins one edge of this section to the same edge of the previous one,
        ' making a side face along the member.
        indices(0) = vertexId
        indices(1) = vertexId + 1
        indices(2) = vertexId + 1 - webOrt
        indices(3) = vertexId - webOrt 'end 1st

        indices(4) = vertexId + 1
        indices(5) = vertexId + 2
        indices(6) = vertexId + 2 - webOrt  'end 2rd
        indices(7) = vertexId + 1 - webOrt 'end 1st

        indices(8) = vertexId + 2
        indices(9) = vertexId + 3
        indices(10) = vertexId + 3 - webOrt  'end 3rd
        indices(11) = vertexId + 2 - webOrt  'end 2rd

        indices(12) = vertexId + 3
        indices(13) = vertexId + 4
        indices(14) = vertexId + 4 - webOrt  'end 4
        indices(15) = vertexId + 3 - webOrt 'end 1st

        indices(16) = vertexId + 4
        indices(17) = vertexId + 5
        indices(18) = vertexId + 5 - webOrt  'end 222 2rd
        indices(19) = vertexId + 4 - webOrt  'end 4

        indices(20) = vertexId + 5
        indices(21) = vertexId + 6
        indices(22) = vertexId + 6 - webOrt  'end 3
        indices(23) = vertexId + 5 - webOrt 'end 222 2rd

        indices(24) = vertexId + 6
        indices(25) = vertexId + 7
        indices(26) = vertexId + 7 - webOrt  'end 1
        indices(27) = vertexId + 6 - webOrt  'end 3

        ' The section
        indices(28) = vertexId + 7
        ' Edge 7 to 0 closes the outer ring of eight faces.
        indices(29) = vertexId + 0
        indices(30) = vertexId + 0 - webOrt  'end next point1
        indices(31) = vertexId + 7 - webOrt  'end next point0
        'seventh
        indices(32) = vertexId + 8
        ' The void ring starts here with edges 8-9, 9-10 and 10-11.
        indices(33) = vertexId + 9
        indices(34) = vertexId + 9 - webOrt  'end next point1
        indices(35) = vertexId + 8 - webOrt  'end next point0 

        indices(36) = vertexId + 9
        indices(37) = vertexId + 10
        indices(38) = vertexId + 10 - webOrt  'end next point1
        indices(39) = vertexId + 9 - webOrt  'end next point0 

        indices(40) = vertexId + 10
        indices(41) = vertexId + 11
        indices(42) = vertexId + 11 - webOrt  'end next point1
        indices(43) = vertexId + 10 - webOrt  'end next point0 

        'begin further
        ' eight point
        indices(44) = vertexId + 11
        ' Edge 11 to 8 closes the void ring, giving 12 side faces, or 48 indices.
        indices(45) = vertexId + 8
        indices(46) = vertexId + 8 - webOrt  'end next point1
        indices(47) = vertexId + 11 - webOrt  'end next point0 

        Return indices
    End Function

    ''' <summary>
    ''' Pairs of indices form line segments: eight around the outline, then four around the void.
    ''' </summary>
    Public Function WireIndices(ByVal vertexId)
        Dim indices(2 * 12 - 1) As Integer
        indices(0) = vertexId + 0
        indices(1) = vertexId + 1
        indices(2) = vertexId + 1
        indices(3) = vertexId + 2
        indices(4) = vertexId + 2
        indices(5) = vertexId + 3
        indices(6) = vertexId + 3
        indices(7) = vertexId + 4
        indices(8) = vertexId + 4
        indices(9) = vertexId + 5
        indices(10) = vertexId + 5
        indices(11) = vertexId + 6
        indices(12) = vertexId + 6
        indices(13) = vertexId + 7
        indices(14) = vertexId + 7
        indices(15) = vertexId + 0

        ' The void loop is kept separate from the outline so that no line crosses the solid wall.
        indices(16) = vertexId + 8
        indices(17) = vertexId + 9
        indices(18) = vertexId + 9
        indices(19) = vertexId + 10
        indices(20) = vertexId + 10
        indices(21) = vertexId + 11
        indices(22) = vertexId + 11
        indices(23) = vertexId + 8
        Return indices
    End Function
    ''' <summary>
    ''' Every one of the 12 vertices gets the same dark value of 20 in all three channels.
    ''' </summary>
    Public Function WireColors()
        Dim colors(3 * 12 - 1) As Single
        For i = 1 To 12
            colors(3 * i - 3) = 20
            colors(3 * i - 2) = 20
            colors(3 * i - 1) = 20
        Next
        Return colors
    End Function
    ''' <summary>
    ''' Twelve segments, each joining a vertex to the same corner of the previous section.
    ''' </summary>
    Public Function WireSideIndices(ByVal vertexId)
        Dim webOrt = 12
        Dim indices(2 * 12 - 1) As Integer

        indices(0) = vertexId
        indices(1) = vertexId - webOrt
        indices(2) = vertexId + 1
        indices(3) = vertexId + 1 - webOrt 'end 1st

        indices(4) = vertexId + 2
        indices(5) = vertexId + 2 - webOrt
        indices(6) = vertexId + 3
        indices(7) = vertexId + 3 - webOrt  'end 2rd

        indices(8) = vertexId + 4
        indices(9) = vertexId + 4 - webOrt
        indices(10) = vertexId + 5
        indices(11) = vertexId + 5 - webOrt

        indices(12) = vertexId + 6
        indices(13) = vertexId + 6 - webOrt  'end 2rd
        indices(14) = vertexId + 7
        indices(15) = vertexId + 7 - webOrt

        indices(16) = vertexId + 8
        indices(17) = vertexId + 8 - webOrt  'end 2rd

        indices(18) = vertexId + 9
        indices(19) = vertexId + 9 - webOrt

        indices(20) = vertexId + 10
        indices(21) = vertexId + 10 - webOrt  'end 2rd
        indices(22) = vertexId + 11
        indices(23) = vertexId + 11 - webOrt

        Return indices
    End Function
    ''' <summary>
    ''' Interpolates each dimension linearly: per = 0 gives this section and per = 1 gives sec2; for
    ''' example w1 of 3 and 5 with per = 0.25 gives 3 + 2 * 0.25 = 3.5.
    ''' </summary>
    Public Function getIntermediateSectionLinear(ByVal sec2 As BoxSection, per As Double)
        Dim box3 As New BoxSection
        box3.name = ""
        box3.w1 = w1 + (sec2.w1 - w1) * per
        box3.wo = wo + (sec2.wo - wo) * per
        box3.Height = Height + (sec2.Height - Height) * per
        box3.tfu = tfu + (sec2.tfu - tfu) * per
        box3.tfb = tfb + (sec2.tfb - tfb) * per
        box3.tw = tw + (sec2.tw - tw) * per
        box3.wb = wb + (sec2.wb - wb) * per
        box3.hiw = hiw + (sec2.hiw - hiw) * per
        ' tilt and internalWebs are taken from this section, not interpolated.
        box3.tilt = tilt
        box3.internalWebs = internalWebs
        ' The parameterless constructor derived hw and flangeOffset from its defaults, so they are
        ' recomputed here before calcProperties reads them.
        box3.hw = box3.tw * Math.Sqrt(((box3.w1 / 2 - box3.wb - box3.wo / 2) ^ 2 + (box3.Height - box3.tfu - box3.tfb) ^ 2)) / ((box3.Height - box3.tfu - box3.tfb))
        box3.flangeOffset = box3.tfb * (box3.w1 / 2 - box3.wb - box3.wo / 2) / (box3.Height - box3.tfu - box3.tfb)
        box3.calcProperties()
        Return box3
    End Function


    ''' <summary>
    ''' Spline slots 0 to 7 hold w1, wo, Height, tfu, tfb, tw, wb and hiw, in the same order as
    ''' GetSplineValue, each evaluated at position Li.
    ''' </summary>
    Public Function getIntermediateSection(ByRef Li As Double, ByRef splineList As ParabolaSectionData)
        Dim box3 As New BoxSection
        box3.name = ""
        box3.w1 = splineList.splines(0).SplineValue(Li)
        box3.wo = splineList.splines(1).SplineValue(Li)
        box3.Height = splineList.splines(2).SplineValue(Li)
        box3.tfu = splineList.splines(3).SplineValue(Li)
        box3.tfb = splineList.splines(4).SplineValue(Li)
        box3.tw = splineList.splines(5).SplineValue(Li)
        box3.wb = splineList.splines(6).SplineValue(Li)
        box3.hiw = splineList.splines(7).SplineValue(Li)
        box3.tilt = tilt
        ' As in the linear version, tilt and internalWebs come from this section.
        box3.internalWebs = internalWebs
        box3.hw = box3.tw * Math.Sqrt(((box3.w1 / 2 - box3.wb - box3.wo / 2) ^ 2 + (box3.Height - box3.tfu - box3.tfb) ^ 2)) / ((box3.Height - box3.tfu - box3.tfb))
        box3.flangeOffset = box3.tfb * (box3.w1 / 2 - box3.wb - box3.wo / 2) / (box3.Height - box3.tfu - box3.tfb)
        box3.calcProperties()
        Return box3
    End Function
    ''' <summary>
    ''' Index order matches the spline slots read by getIntermediateSection; any index outside 0 to
    ''' 7 reaches End Function and returns Nothing.
    ''' </summary>
    Public Function GetSplineValue(ByVal i)
        If i = 0 Then
            Return w1
        ElseIf i = 1 Then
            Return wo
        ElseIf i = 2 Then
            Return Height
        ElseIf i = 3 Then
            Return tfu
        ElseIf i = 4 Then
            Return tfb
        ElseIf i = 5 Then
            Return tw
        ElseIf i = 6 Then
            Return wb
        ElseIf i = 7 Then
            Return hiw
        End If
    End Function
    ''' <summary>
    ''' The count of indices, 0 to 7, that GetSplineValue answers.
    ''' </summary>
    Public Function SplineParNum()
        Return 8
    End Function

End Class
