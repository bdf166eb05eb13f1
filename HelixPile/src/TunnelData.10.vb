Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Module TunnelData

    Partial Public Class TunnelModelRegion
        ' points per quadrant of a filled circular region (SetCircular's 60 points over four quadrants)
        Private NotInheritable Class dU
            ''' <summary>
            ''' Builds and draws the regions of a tunnel model. TunnelModelRegion holds an outer
            ''' Boundary, a list of Cuts subtracted from it, an optional CenterLine and the stages
            ''' in which it is active, filled either from XML or from the shape setters. Path2 is a
            ''' point list that those setters fill as circles, rectangles, polygons, horseshoes or
            ''' circular segments, and that maps itself onto the canvas as a closed GraphicsPath.
            ''' Draw fills the boundary minus the cuts only in active stages, outlines every path
            ''' and stores the filled region in Parameters.ClipRegion. PlanPath takes a Path2
            ''' section, scales, rotates and moves it into place, and records the indices of its
            ''' extreme points.
            ''' </summary>
            Public NotInheritable Class T3DInputs
                ''' <summary>
                ''' SetCircFill uses this count directly for one arc, and SetCircFill_D halves it.
                ''' </summary>
                Public Const nPolyPointsperQuadrant As Integer = 15
            End Class
        End Class

        Public Sub ReadFromXML(ByRef wl As XmlNodeList)

            ' Both lists are cleared so reading replaces earlier content, while Boundary is read
            ' in place and CenterLine keeps its old value when the XML has no CenterLine node.
            Cuts.Clear()
            ListOfActiveStages.Clear()
            For Each w As XmlNode In wl
                Select Case w.LocalName
                    Case "Type"
                        Me.Type = w.InnerText
                    Case "Description"
                        Description = w.InnerText
                    Case "Type_Description"
                        DescriptionType = w.InnerText

                    Case "MatIndex"
                        MatIndex = w.InnerText
                    Case "LiningSectionIndex"
                        LiningSectionIndex = w.InnerText
                    Case "Outer"
                        Me.Boundary.ReadFromXML(w)
                    ' Each Cut node adds one more cut, in document order.
                    Case "Cut"
                        Dim C As New Path2
                        C.ReadFromXML(w)
                        Cuts.Add(C)
                    Case "ListOfActiveStages"
                        XmlStore.ReadIntegerListFromXML(w, ListOfActiveStages)
                    Case "CenterLine"
                        CenterLine = New Path2
                        CenterLine.ReadFromXML(w)

                End Select
            Next
        End Sub

        Public Sub SetCircular(ByRef r1 As Double, ByRef xc As Double, ByRef yc As Double, Optional nPoints As Integer = 60)
            Me.Boundary.SetCircular(r1, xc, yc, nPoints)

        End Sub
        ''' <summary>
        ''' Builds the circular segment above a horizontal chord at ytop, for fill_type 0 only; any
        ''' other fill_type leaves the boundary empty. The two chord ends come first, then 14 arc
        ''' points strictly between them, from the right end's angle to the left end's. Example: R1
        ''' = 1, centre (0, 0), ytop = 0.5 puts the ends near (-0.866, 0.5) and (0.866, 0.5) at 150°
        ''' and 30°, and arc points at 30° + 120°·i/15, passing over the top of the circle.
        ''' </summary>
        Public Sub SetCircFill(ByRef R1 As Double, ByRef xc As Double, ByRef yc As Double, ByRef ytop As Double, ByRef fill_type As Double)
            Dim FillnPointsPerFace As Integer = dU.T3DInputs.nPolyPointsperQuadrant
            Me.Boundary.Points.Clear()
            If fill_type = 0 Then
                ' A ytop farther than R1 from yc gives the square root of a negative number, which
                ' is NaN.
                Dim x1 = xc - Math.Sqrt(R1 ^ 2 - (ytop - yc) ^ 2)
                Dim y1 = ytop
                Dim x2 = xc + Math.Sqrt(R1 ^ 2 - (ytop - yc) ^ 2)
                Dim y2 = ytop
                Me.Boundary.Points.Add(New GraphDrawing2.DataPoint With {.X = x1, .Y = y1})
                Me.Boundary.Points.Add(New GraphDrawing2.DataPoint With {.X = x2, .Y = y2})

                Dim angle1 = Math.Atan2(y1 - yc, x1 - xc)
                ' Atan2 returns -π to π; adding 2π moves both ends into 0 to 2π before
                ' interpolating.
                If angle1 < 0 Then angle1 += 2 * Math.PI
                Dim angle2 = Math.Atan2(y2 - yc, x2 - xc)
                If angle2 < 0 Then angle2 += 2 * Math.PI

                ' Starting at 1 and stopping before FillnPointsPerFace keeps the chord ends,
                ' already added, from being repeated.
                For i = 1 To FillnPointsPerFace - 1
                    Dim angle = angle2 + (angle1 - angle2) * i / FillnPointsPerFace
                    Me.Boundary.Points.Add(New GraphDrawing2.DataPoint With {
                        .X = xc + R1 * Math.Cos(angle),
                        .Y = yc + R1 * Math.Sin(angle)
                        })
                Next

            End If

        End Sub

        ''' <summary>
        ''' For fill_type 0, builds the part of the circle between horizontal chords at ytop and
        ''' ybot as two arcs. The first runs from the left top point's angle to the left bottom
        ''' point's angle. The second runs from the right bottom point's angle to the right top
        ''' point's angle. Any other fill_type leaves the boundary empty.
        ''' </summary>
        Public Sub SetCircFill_D(ByRef R1 As Double, ByRef xc As Double, ByRef yc As Double, ByRef ytop As Double, ByRef ybot As Double,
     ByRef fill_type As Double)
            ' 15 / 2 is 7.5, which becomes 8 when stored in an Integer, so each arc gets 8 points.
            Dim FillnPointsPerFace As Integer = dU.T3DInputs.nPolyPointsperQuadrant / 2
            Me.Boundary.Points.Clear()

            If fill_type = 0 Then

                Dim x11atop = xc - Math.Sqrt(R1 ^ 2 - (ytop - yc) ^ 2)
                Dim y1atop = ytop
                Dim x12atop = xc + Math.Sqrt(R1 ^ 2 - (ytop - yc) ^ 2)
                Dim y2atop = ytop

                Dim angle1top = Math.Atan2(y1atop - yc, x11atop - xc)
                If angle1top < 0 Then angle1top += 2 * Math.PI

                Dim angle2top = Math.Atan2(y2atop - yc, x12atop - xc)
                If angle2top < 0 Then angle2top += 2 * Math.PI

                Dim x11abot = xc - Math.Sqrt(R1 ^ 2 - (ybot - yc) ^ 2)
                Dim y1abot = ybot
                Dim x12abot = xc + Math.Sqrt(R1 ^ 2 - (ybot - yc) ^ 2)
                Dim y2abot = ybot

                Dim angle1bot = Math.Atan2(y1abot - yc, x11abot - xc)
                If angle1bot < 0 Then angle1bot += 2 * Math.PI

                Dim angle2bot = Math.Atan2(y2abot - yc, x12abot - xc)
                If angle2bot < 0 Then angle2bot += 2 * Math.PI

                ' Dividing by FillnPointsPerFace - 1 includes both end angles. Example: R1 = 1,
                ' centre at the origin, ytop 0.5, ybot -0.5 gives left angles 150° and 210° (-150°
                ' shifted by 360°), with points every 60°/7, about 8.6°.
                For i = 0 To FillnPointsPerFace - 1
                    Dim angle = angle1top + (angle1bot - angle1top) * (i) / (FillnPointsPerFace - 1)
                    Me.Boundary.Points.Add(New GraphDrawing2.DataPoint With {
                              .X = xc + R1 * Math.Cos(angle),
                              .Y = yc + R1 * Math.Sin(angle)
                           })
                Next

                For i = 0 To FillnPointsPerFace - 1
                    Dim angle = angle2bot + (angle2top - angle2bot) * (i) / (FillnPointsPerFace - 1)
                    Me.Boundary.Points.Add(New GraphDrawing2.DataPoint With {
                              .X = xc + R1 * Math.Cos(angle),
                              .Y = yc + R1 * Math.Sin(angle)
                           })
                Next

            End If
        End Sub

        ''' <summary>
        ''' dpipe is passed as the outer radius and dpipe - TunThk as the radius of the single cut,
        ''' leaving a ring. Example: dpipe 3 and TunThk 0.4 give a cut of radius 2.6 and, when
        ''' requested, a centre line of radius 2.8 at mid-thickness.
        ''' </summary>
        Public Sub SetPipe(ByRef dpipe As Double, ByRef TunThk As Double, ByRef xc As Double, ByRef yc As Double,
                            Optional nSides As Integer = 60, Optional DefineCenterLine As Boolean = False)
            Boundary.SetCircular(dpipe, xc, yc, nSides)
            Cuts.Clear()
            Dim inner As New Path2
            inner.SetCircular(dpipe - TunThk, xc, yc, nSides)
            Cuts.Add(inner)
            ' Cleared first, so a pipe rebuilt without a centre line does not keep an older one.
            CenterLine = Nothing
            If DefineCenterLine Then
                CenterLine = New Path2
                CenterLine.SetCircular(dpipe - TunThk / 2, xc, yc, nSides)
            End If
        End Sub


        Public Sub setPolygon(ByRef x As List(Of Double), ByRef y As List(Of Double))
            Boundary.SetPolygon(x, y)
            ' Clearing the cuts makes the polygon a solid region.
            Cuts.Clear()
        End Sub


        Public Sub SetRectangularOuterBox(ByRef xmin As Double, ByRef ymin As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef L As TunnelSection, ByRef LiningSection As List(Of HelixPile.LiningSection))
            Boundary.SetRectangular(xmin, ymin, xmax, ymax)
            Cuts.Clear()
            Dim inner As New Path2
            ' The inner box is inset by the wall lining's HeightEq on both sides, by the base
            ' lining at the bottom and by the roof lining at the top. Example: xmin 0, xmax 10 and
            ' wall HeightEq 0.5 give inner X from 0.5 to 9.5. The three lining ids must be valid
            ' indices into LiningSection.
            Dim xmin_inner = xmin + LiningSection(L.LiningId_wall).HeightEq
            Dim xmax_inner = xmax - LiningSection(L.LiningId_wall).HeightEq
            Dim ymin_inner = ymin + LiningSection(L.LiningId_base).HeightEq
            Dim ymax_inner = ymax - LiningSection(L.LiningId_roof).HeightEq

            inner.SetRectangular(xmin_inner, ymin_inner, xmax_inner, ymax_inner)
            Cuts.Add(inner)
        End Sub

        Public Sub SetHorseShoeBox(ByRef r As Double, ByRef xc As Double, ByRef yc As Double, ByRef A As Double, ByRef L1 As TunnelSection,
                                 Optional HasBottomPlate As Boolean = False)
            Boundary.SetHorseShoe(r, xc, yc, L1.Height, L1.Radius)
            ' Clearing the cuts makes the horseshoe a solid region.
            Cuts.Clear()
        End Sub

        Public Function IsActive(ByVal para1 As Integer) As Boolean
            If ListOfActiveStages.Contains(para1) Then
                Return True
            Else
                Return False
            End If
        End Function
        Public Sub ActivateForStage(ByRef para1 As Integer)
            ' Checking membership first keeps each stage at most once in the list.
            If ListOfActiveStages.Contains(para1) = False Then
                ListOfActiveStages.Add(para1)
            End If
        End Sub
        Public Sub DeactivateForStage(ByRef para1 As Integer)
            ' List.Remove drops one occurrence and does nothing when the stage is absent.
            ListOfActiveStages.Remove(para1)
        End Sub
        Public Sub ActivateFromStage(ByRef para1 As Integer, ByRef para2 As Integer)
            ' The range is inclusive: (2, 4) activates 2, 3 and 4, and when para1 > para2 nothing
            ' changes.
            For i = para1 To para2
                ActivateForStage(i)
            Next
        End Sub
        Public Sub DeactivateFromStage(ByRef para1 As Integer, ByRef para2 As Integer)
            For i = para1 To para2
                DeactivateForStage(i)
            Next
        End Sub

        Public Sub AddStage(ByRef envstage As Integer)

            ' A new stage is active only when the stage just before it is. With list {0, 1},
            ' AddStage(2) gives {0, 1, 2}, while AddStage(4) changes nothing.
            If ListOfActiveStages.Contains(envstage - 1) Then
                ListOfActiveStages.Add(envstage)
            End If


        End Sub
        Public Sub DeleteStage(ByRef s As Integer)
            If ListOfActiveStages.Contains(s) Then
                ListOfActiveStages.Remove(s)
            End If
        End Sub

        Public Sub Draw(ByRef g As Graphics, ByRef stageindex As Integer, ByRef extent As GraphDrawing2.GraphSettings,
                            ByRef canvasMaxX As Integer, ByRef canvasMaxY As Integer, ByRef wbrush As Brush)
            ' Active regions get a black outline; inactive ones get a dark gray outline and no
            ' fill.
            Dim cpen As Pen = New Pen(Color.Black)

            If IsActive(stageindex) = False Then
                cpen = New Pen(Color.DarkGray)
                cpen.DashStyle = DashStyle.Custom
            End If

            ' generate outer
            Dim pa2 As New GraphicsPath    ' outer
            Dim cutpath As New List(Of GraphicsPath)
            pa2 = Me.Boundary.GenerateGraphicsPath(extent, canvasMaxX, canvasMaxY)
            ''draw in between part
            Dim pab As New GraphicsPath
            pab.AddPath(pa2, False)

            ' The region starts as the whole outer path, and each cut is excluded below, so the
            ' fill covers only the area between the boundary and its cuts.
            Dim regt As Region = New Region(pa2)

            ''for each cut generate the path and exclude it
            For Each c In Cuts
                cutpath.Add(c.GenerateGraphicsPath(extent, canvasMaxX, canvasMaxY))
                Dim paT As New GraphicsPath
                paT.AddPath(cutpath.Item(cutpath.Count - 1), True)

                regt.Exclude(paT)
            Next
            ' Filling depends on the stage, but outlines of the boundary and every cut are drawn
            ' in all stages.
            If IsActive(stageindex) = True Then g.FillRegion(wbrush, regt)

            g.DrawPath(cpen, pa2)

            For Each c In cutpath
                g.DrawPath(cpen, c)

            Next

            ' The final region replaces whatever the previous call left in the shared
            ' Parameters.ClipRegion.
            Parameters.ClipRegion = New Region
            Parameters.ClipRegion = regt
        End Sub

        ''' <summary>
        ''' Maps a combo index to a stage change. 1 and 2 activate or deactivate StageIndex alone. 4
        ''' and 5 cover StageIndex to FromStageIndex. 6 and 7 cover stage 0 to StageIndex. 8 and 9
        ''' cover 0 to FromStageIndex. Example: ComboIndex 6 with StageIndex 3 activates stages 0 to
        ''' 3. Other indices change nothing.
        ''' </summary>
        Public Sub Handle_ItemOptions(ByRef ComboIndex As Integer, ByRef StageIndex As Integer, ByRef FromStageIndex As Integer)

            Try
                Select Case ComboIndex
                    Case 1
                        ActivateForStage(StageIndex)
                    Case 2
                        DeactivateForStage(StageIndex)
                    Case 4 ' From Selected Stage

                        ActivateFromStage(StageIndex, FromStageIndex)

                    Case 5
                        DeactivateFromStage(StageIndex, FromStageIndex)
                    Case 6

                        ActivateFromStage(0, StageIndex)
                    Case 7
                        DeactivateFromStage(0, StageIndex)
                    Case 8
                        ActivateFromStage(0, FromStageIndex)
                    Case 9
                        DeactivateFromStage(0, FromStageIndex)
                End Select
            Catch ex As Exception

            End Try

        End Sub

        Public Function getYc() As Double
            ' Mid-height of the boundary's extent; Y from -2 to 4 gives 1.
            Return (Boundary.GetMaxY + Boundary.GetMinY) / 2
        End Function
        Public Function GetMinX() As Double
            Return Boundary.GetMinX
        End Function
        Public Function GetMaxX() As Double
            Return Boundary.GetMaxX
        End Function
        Public Function GetMinY() As Double
            Return Boundary.GetMinY
        End Function
        Public Function GetMaxY() As Double
            Return Boundary.GetMaxY
        End Function
        Public Sub Move(ByRef dx As Double, ByRef dy As Double)
            ' The boundary and every cut shift by the same offset so the region keeps its shape.
            If Boundary IsNot Nothing Then Boundary.Move(dx, dy)
            For Each c In Cuts
                c.Move(dx, dy)
            Next
        End Sub
        Public Function ReturnListOfStageActive(ByRef NumberOfStages As Integer) As List(Of Boolean)
            Dim newlist As New List(Of Boolean)
            ' Returns NumberOfStages + 1 entries, one for each stage 0 to N. Example: N = 2 with
            ' active list {1} gives False, True, False.
            For i = 0 To NumberOfStages
                newlist.Add(IsActive(i))
            Next
            Return newlist
        End Function

    End Class

    Public Class Path2
        Public Points As New List(Of GraphDrawing2.DataPoint)
        Public IsClosed As Boolean = True

        ''' <summary>
        ''' Returns a new Path2 whose own list holds the same points in order; the copy's IsClosed
        ''' starts at its default True.
        ''' </summary>
        Public Function Clone() As Path2
            Dim newc As New Path2
            For Each p In Points
                newc.Points.Add(p)
            Next
            Return newc
        End Function

        Public Sub SetCircular(ByRef radius As Double, ByRef xc As Double, ByRef yc As Double, Optional nPoints As Integer = 60)
            Points.Clear()
            For i = 0 To nPoints - 1
                ' Equal angle steps counter-clockwise from the point (xc + radius, yc); 60 points
                ' sit 6° apart, the last at 354°, and the path closes back to the first.
                Dim angle = i * 2 * Math.PI / (nPoints)
                Points.Add(New GraphDrawing2.DataPoint With {
                    .X = xc + radius * Math.Cos(angle),
                    .Y = yc + radius * Math.Sin(angle)
                })
            Next
        End Sub

        Public Sub SetPolygon(ByRef X As List(Of Double), ByRef Y As List(Of Double))
            Points.Clear()
            ' Y must hold at least as many items as X, since both are read at each index of X.
            For i = 0 To X.Count - 1
                Points.Add(New GraphDrawing2.DataPoint With {
                    .X = X.Item(i),
                    .Y = Y.Item(i)
                })
            Next

        End Sub
        Public Sub SetRectangular(ByRef xmin As Double, ByRef ymin As Double, ByRef xmax As Double, ByRef ymax As Double)
            Points.Clear()
            ' The corners run clockwise in a y-up frame, starting at the minimum corner.
            Points.Add(New GraphDrawing2.DataPoint With {
            .X = xmin,
            .Y = ymin})
            Points.Add(New GraphDrawing2.DataPoint With {
           .X = xmin,
           .Y = ymax})
            Points.Add(New GraphDrawing2.DataPoint With {
           .X = xmax,
           .Y = ymax})
            Points.Add(New GraphDrawing2.DataPoint With {
           .X = xmax,
           .Y = ymin})

        End Sub

        ''' <summary>
        ''' Adds four straight points at X = xc and X = r1 between heights yc and y1 = yc + w, then
        ''' a 43-point arc (i from 0 to 42) over the top between those two X positions.
        ''' </summary>
        Public Sub SetHorseShoe(ByRef r1 As Double, ByRef yc As Double, ByRef xc As Double, ByRef w As Double, ByRef rc As Double)

            Dim y1 As Double = yc + w

            Points.Clear()
            Points.Add(New GraphDrawing2.DataPoint With {
                      .X = xc,
                      .Y = y1})
            Points.Add(New GraphDrawing2.DataPoint With {
                     .X = xc,
                     .Y = yc})
            Points.Add(New GraphDrawing2.DataPoint With {
                     .X = r1,
                     .Y = yc})
            Points.Add(New GraphDrawing2.DataPoint With {
                     .X = r1,
                     .Y = y1})
            Dim rr = xc - r1
            Dim rc1 = rc
            ' h is the radius of the circle through a chord of length rr that rises rc above it
            ' (radius = chord²/(8·rise) + rise/2). Example: xc 4, r1 0, rc 1 gives rr 4 and h =
            ' 16/8 + 0.5 = 2.5.
            Dim h = (rr ^ 2) / (8 * rc1) + rc1 / 2

            ' The centre sits h - rc below y1, so the highest arc point is at y1 + rc; in the
            ' example yc1 = y1 - 1.5.
            Dim yc1 = y1 + rc - h

            Dim xc1 = 1 / 2 * (xc + r1)

            Dim angleend = GeometryHelpers.FindAngle_From3Points(xc1, yc1, xc, y1, r1, y1)

            ' Starting half the swept angle past π/2 and stepping down by angleend makes the arc
            ' symmetric about the vertical through xc1.
            Dim angleStart = Math.PI / 2 + angleend / 2

            Dim nsidesc = 42

            For i = 0 To nsidesc
                Dim angle = angleStart - angleend * i / nsidesc
                Points.Add(New GraphDrawing2.DataPoint With {
  .X = xc1 + h * Math.Cos(angle),
  .Y = yc1 + h * Math.Sin(angle)
})
            Next
        End Sub

        Public Function GenerateGraphicsPath(ByRef extent As GraphDrawing2.GraphSettings, ByRef canvasMaxX As Integer, ByRef canvasMaxY As Integer) As GraphicsPath
            Dim ga As New GraphicsPath

            ' An empty path yields Nothing rather than an empty GraphicsPath.
            If Points.Count < 1 Then Return Nothing
            Dim gp(Points.Count - 1) As PointF ' path to create
            ''create the points of the excavation
            For pt = 0 To Points.Count - 1
                ' Model X maps to pixels as canvasMaxX + (X - Xmin)·XScale, and Y is flipped
                ' through (Ymax - Y)·YScale so larger Y sits higher on screen. Example: Xmin 0,
                ' XScale 10, canvasMaxX 5 and X = 2 give pixel 25.
                gp(pt).X = canvasMaxX + (Points.Item(pt).X - extent.Xmin) * extent.XScale
                gp(pt).Y = canvasMaxY + (extent.Ymax - Points.Item(pt).Y) * extent.YScale
            Next
            ga.AddPolygon(gp)
            ga.CloseFigure()
            Return ga
        End Function

        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, ByRef GenName As String)
            XmlStore.WriteDpointListToXML(w, Points, GenName, ID)
        End Sub

        Public Sub ReadFromXML(ByRef w As XmlNode)

            XmlStore.ReadDpointListFromXML(w, Points)

        End Sub


        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            If Points.Count = 0 Then Exit Sub
            For i = 0 To Points.Count - 1
                ModifyUnitsDpoint(Points.Item(i), U, DoRound)
            Next
        End Sub

        Public Sub ModifyUnitsDpoint(ByRef p1 As GraphDrawing2.DataPoint, ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            ' Both coordinates are multiplied by the length factor U.L and, when DoRound is set,
            ' rounded to U.h decimal places.
            p1.X *= U.L
            p1.Y *= U.L
            If DoRound Then
                p1.X = Math.Round(p1.X, U.h)
                p1.Y = Math.Round(p1.Y, U.h)
            End If
        End Sub

        ''' <summary>
        ''' Tests the line from start to end against each segment i to i+1 and against the closing
        ''' segment from the last point to the first. Among the hits, it returns the one nearest
        ''' (xstart, ystart) and sets pointangle to that segment's angle from FindAnglefromX. With
        ''' no hit, it returns the start point and leaves pointangle unchanged.
        ''' </summary>
        Public Function FindClosestIntersectionWithPath(ByRef xstart As Double, ByRef ystart As Double, ByRef xend As Double, ByRef yend As Double, ByRef pointangle As Double) As GraphDrawing2.DataPoint
            ''find the intersections of the line with the path and the angle of each intersected segment
            Dim listDP As New List(Of GraphDrawing2.DataPoint)
            Dim listDPangle As New List(Of Double)
            Dim xint, yint As Double
            Dim i As Integer
            For i = 0 To Points.Count - 2
                If GeometryHelpers.LineSegmentsIntesect(xstart, ystart, xend, yend, Points.Item(i).X, Points.Item(i).Y, Points.Item(i + 1).X, Points.Item(i + 1).Y, xint, yint) = True Then
                    listDP.Add(New GraphDrawing2.DataPoint With {.X = xint, .Y = yint})
                    listDPangle.Add(GeometryHelpers.FindAnglefromX(Points.Item(i), Points.Item(i + 1)))
                End If
            Next
            i = Points.Count - 1
            If GeometryHelpers.LineSegmentsIntesect(Points.Item(i).X, Points.Item(i).Y, Points.Item(0).X, Points.Item(0).Y, xstart, ystart, xend, yend, xint, yint) = True Then
                listDP.Add(New GraphDrawing2.DataPoint With {.X = xint, .Y = yint})
                listDPangle.Add(GeometryHelpers.FindAnglefromX(Points.Item(i), Points.Item(0)))

            End If
            If listDP.Count > 1 Then
                Dim min = 0
                Dim distmin = Math.Sqrt((listDP.Item(0).X - xstart) ^ 2 + (listDP.Item(0).Y - ystart) ^ 2)
                For i = 1 To listDP.Count - 1
                    Dim dist = Math.Sqrt((listDP.Item(i).X - xstart) ^ 2 + (listDP.Item(i).Y - ystart) ^ 2)
                    ' The strict comparison means the first of two equally near hits wins.
                    If dist < distmin Then

                        distmin = dist
                        min = i
                    End If

                Next
                pointangle = listDPangle.Item(min)
                Return listDP.Item(min)
            Else
                If listDP.Count = 1 Then
                    pointangle = listDPangle.Item(0)
                    Return listDP.Item(0)

                End If

            End If
            Return New GraphDrawing2.DataPoint With {.X = xstart, .Y = ystart}
        End Function
        Public Function CalculateArea() As Double
            Return GeometryHelpers.Region_Area(Points, False)
        End Function
        Public Function GetMaxY() As Double
            If Points Is Nothing Then
                ' Nothing returned as a Double is 0.
                Return Nothing
            End If
            Dim MaxY = Points.Item(0).Y
            For i = 1 To Points.Count - 1
                MaxY = Math.Max(Points.Item(i).Y, MaxY)
            Next
            Return MaxY
        End Function

        Public Function GetMinY() As Double
            If Points Is Nothing Then
                Return Nothing
            End If
            Dim MinY = Points.Item(0).Y
            For i = 1 To Points.Count - 1
                MinY = Math.Min(Points.Item(i).Y, MinY)
            Next
            Return MinY
        End Function

        Public Function GetMaxX() As Double
            If Points Is Nothing Then
                Return Nothing
            End If
            Dim MaxX = Points.Item(0).X
            For i = 1 To Points.Count - 1
                MaxX = Math.Max(Points.Item(i).X, MaxX)
            Next
            Return MaxX
        End Function

        Public Function GetMinX() As Double
            If Points Is Nothing Then
                Return Nothing
            End If
            Dim MinX = Points.Item(0).X
            For i = 1 To Points.Count - 1
                MinX = Math.Min(Points.Item(i).X, MinX)

            Next
            Return MinX
        End Function

        Public Function IsClockWise() As Boolean

            Return GeometryHelpers.Path_IsClockWise(Points)
        End Function
        Public Sub Move(ByRef dx As Double, ByRef dy As Double)
            If Points IsNot Nothing Then
                For i = 0 To Points.Count - 1
                    ' Each point is replaced by a new DataPoint with shifted coordinates.
                    Points.Item(i) = New GraphDrawing2.DataPoint With {
                        .X = Points.Item(i).X + dx,
                        .Y = Points.Item(i).Y + dy
                            }
                Next
            End If
        End Sub

    End Class

    Partial Public Class PlanPath
        Public Name As String
        Public Points As New List(Of SlabReinforcement.SlabPoint)

        ''' <summary>
        ''' All four start at -1 until GenerateAndPosition or SetMinYminYmax sets them.
        ''' </summary>
        Public MinXIndex, EndIndex, Layer, MaxZIndex As Integer

        Public Sub New()
            MinXIndex = -1
            EndIndex = -1
            Layer = -1
            MaxZIndex = -1
        End Sub
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean)
            For Each pt In Me.Points
                pt.ModifyUnits(u, DoRound)
            Next
        End Sub
        Public Sub GenerateAndPosition(ByRef C As Path2, ByRef zoffset As Double, ByRef P1 As HelixPile.sNodeCl,
                                       ByRef P2 As HelixPile.sNodeCl, ByRef ScaleX As Double, ByRef ScaleY As Double)
            ' Both indices start at point 0 and change only on a strictly larger or smaller X, so
            ' ties keep the earliest index.
            MinXIndex = 0
            EndIndex = 0

            Dim xmin = C.Points.Item(0).X
            Dim xmax = C.Points.Item(0).X

            For i = 0 To C.Points.Count - 1

                If C.Points.Item(i).X > xmax Then
                    EndIndex = i
                    xmax = C.Points.Item(i).X
                End If
                If C.Points.Item(i).X < xmin Then
                    MinXIndex = i
                    xmin = C.Points.Item(i).X

                End If
            Next
            ' The section is copied at zero offset and scaled. It is then rotated, only when P1 is
            ' not at the origin, moved by P2, and finally scanned for its Z extremes.
            SetFrom2Dsection(C, 0)
            ScaleXY(ScaleX, ScaleY)

            If Math.Sqrt(P1.x ^ 2 + P1.y ^ 2) <> 0 Then
                ' The plan rotation angle is P1's angle from FindAnglefromX, shifted by -2π.
                Dim theta = GeometryHelpers.FindAnglefromX(P1.x, P1.y, 0, 0) - 2 * Math.PI

                Dim p = New SlabReinforcement.SlabPoint
                RotateInPlan(theta, p)

            End If

            Transpose(P2.x, P2.y, P2.z)

            Me.SetMinYminYmax()
        End Sub

        Public Sub SetMinYminYmax()
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.Count = 0 Then Exit Sub
            ' Scans Z values: MaxZIndex gets the index of the highest Z and Layer that of the
            ' lowest. Both use strict comparisons, so ties keep the earlier index, and when point
            ' 0 holds an extreme that index keeps its previous value.
            Dim MaxY As Double = Points.Item(0).Z
            Dim MinY As Double = Points.Item(0).Z
            For i = 0 To Points.Count - 1
                If Points.Item(i).Z > MaxY Then
                    Me.MaxZIndex = i
                    MaxY = Points.Item(i).Z
                End If
                If Points.Item(i).Z < MinY Then
                    Me.Layer = i
                    MinY = Points.Item(i).Z
                End If
            Next

        End Sub


    End Class



End Module
