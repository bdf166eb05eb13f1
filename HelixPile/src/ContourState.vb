' Holds the state for a contour map of one soil parameter and draws it with GDI+. GenerateFromSet
' averages the parameter per boring between two elevations, turns those averages into topo points
' at the boring offsets, collects borings that got no value, sets the value range and step, and
' triangulates the points into a cached DTM. The drawing routines map world coordinates to screen
' pixels through AdjustVertex and a GraphSettings scale, and colour isobands, contour lines and a
' legend bar from a ColorGradient. The draw calls read the points, range and step that
' GenerateFromSet leaves in the shared Model instance, so it runs first.
Imports ObbeNiaMark2

Module ContourState
    ''' <summary>
    ''' Single shared instance; every caller reads and mutates the same points, range and cached
    ''' DTM.
    ''' </summary>
    Public Model As New ContourModel

    Public Class ContourModel
        Public ItemIndex As Integer
        Public StepCount As Integer
        Public IsVisible As Boolean
        ''' <summary>
        ''' Averaged parameter values as x/y offsets with z holding the value; rebuilt on each
        ''' GenerateFromSet and the input to triangulation.
        ''' </summary>
        Public TopoPoints As New List(Of Entities.sTopoPoint)
        ''' <summary>
        ''' Offsets of borings that produced no averaged value; their z is left at its default.
        ''' </summary>
        Public EmptyPoints As New List(Of Entities.sTopoPoint)
        Public Margin As Double = BinaryResources.GetDouble(43)
        Public Divisions As Integer = BinaryResources.GetInt(19)


        ''' <summary>
        ''' The reference elevation from where the bar starts to draw
        ''' </summary>
        Public MinElevation As Double
        ''' <summary>
        ''' More extreme elevation, something like DTM minimum or so 
        ''' </summary>
        Public MaxElevation As Double
        ''' <summary>
        ''' Passed unchanged to the averaging routine together with the elevation window.
        ''' </summary>
        Public InterpolationSteps As Integer

        ''' <summary>
        ''' MaxValue, MinValue and ValueStep are set by SetMaxMinVals and drive the legend bar and
        ''' its colour bands.
        ''' </summary>
        Public MaxValue As Double
        Public MinValue As Double
        Public ValueStep As Double


        ''' <summary>
        ''' Last DTM built by GetDtm; reused until a regeneration is requested.
        ''' </summary>
        Private cachedDtm As Dtm.sDtmLite
        ''' <summary>
        ''' The order matters: the averages feed both TopoPoints and GetEmptyPTS, the range needs
        ''' ItemIndex, and the DTM is rebuilt last so it reflects the new points.
        ''' </summary>
        Public Sub GenerateFromSet(ByRef i_RES As SoilSetRegistry.SoilEstimationSet, ByRef i_Borings As List(Of BoringHelpers.Boring), ByRef i_efl As ProjectInfoHelper.ProjectInfo2)

            ' Both lists are cleared so a call never mixes points from an earlier parameter or
            ' elevation window.
            TopoPoints.Clear()
            EmptyPoints.Clear()

            ' This empty list is replaced by the averaging result on the next statement.
            Dim temp As New List(Of SeriesTools.DataPoint)
            ' calculate averages
            temp = SoilSetRegistry.SoilEstimationSet.GenerateListOfAveragePointsBetweenElevations(i_RES.RES, Me.MinElevation, Me.MaxElevation, Me.ItemIndex, i_Borings, Me.InterpolationSteps)


            ' transform points

            If temp.Count > 1 Then
                ' Runs only with two or more averages; with zero or one, TopoPoints stays empty
                ' and the DTM is triangulated from an empty list.
                For Each cp In temp
                    Dim newPT As New Entities.sTopoPoint
                    ' BoringIndex indexes into i_Borings, so the averaging result must refer to
                    ' the same boring list passed here.
                    newPT.Name = i_Borings(cp.BoringIndex).Name
                    newPT.x = cp.OffsetX
                    newPT.y = cp.OffsetY
                    newPT.z = cp.VAL
                    TopoPoints.Add(newPT)
                Next
            End If

            ' A zero-height window is widened after the averages were already computed, so it only
            ' affects the elevation text shown on the legend.
            If Me.MinElevation = Me.MaxElevation Then
                Me.MinElevation = i_Borings(0).Layers(0).EL
                Dim dist As Double = BinaryResources.GetDouble(85)
                If CountryLookup.Project3D.GeneralInfo.UnitSystem > 0 Then
                    dist = BinaryResources.GetDouble(315)
                End If
                ' The subtracted distance depends on the project's unit system, one value for
                ' UnitSystem 0 and another for any positive value.
                Me.MaxElevation = Me.MaxElevation - dist
            End If

            ' Computes the legend range from the whole estimation set for ItemIndex, not from the
            ' averaged points.
            SetMaxMinVals(i_RES, i_efl)
            ' Replaces the list cleared above with a new instance, so earlier references to
            ' EmptyPoints keep the old list.
            EmptyPoints = GetEmptyPTS(temp, i_Borings)
            ' Forces a rebuild so the cache matches the new TopoPoints.
            GetDtm(True)

        End Sub

        ''' <summary>
        ''' Returns the cached DTM when ReGenerate is False and one exists; otherwise triangulates
        ''' the current TopoPoints and caches the result.
        ''' </summary>
        Public Function GetDtm(ReGenerate As Boolean) As Dtm.sDtmLite


            If ReGenerate = False AndAlso cachedDtm IsNot Nothing Then
                Return cachedDtm
            Else
                cachedDtm = StatPointTriangulation(TopoPoints)
                Return cachedDtm
            End If


        End Function

        ''' <summary>
        ''' Builds a full DTM from the points, triangulates it, deactivates triangles judged
        ''' distorted, then converts it to the lite form and normalises vertex order. Deactivated
        ''' triangles are later skipped by DrawTriangle through isActive.
        ''' </summary>
        Public Function StatPointTriangulation(ByVal mPT As List(Of Entities.sTopoPoint)) As Dtm.sDtmLite
            Dim mDTM As New Dtm.sDtm
            ' create a dtm from points
            mDTM.importFromTopoPoints(mPT)
            ' triangulate them
            mDTM.Triangulate()
            ' disable distorted triangles
            mDTM.DisableBadTriangles()
            ' generate dtm lite to proceed
            Dim md As Dtm.sDtmLite = mDTM.generateDTMlite
            ' optional:  normalize triangle vertex order (if z1<z0 => p0<-->p1,...)
            md.normalizeTriangles()
            Return md

        End Function
        ''' <summary>
        ''' This one is for the ones that are missing the point cloud
        ''' </summary>
        ''' <param name="temp"></param>
        ''' <param name="boringsSource"></param>
        ''' <returns></returns>
        Public Function GetEmptyPTS(ByRef temp As List(Of SeriesTools.DataPoint), ByRef boringsSource As List(Of BoringHelpers.Boring)) As List(Of Entities.sTopoPoint)
            Dim pTlist As New List(Of Entities.sTopoPoint)
            ' check first which boring do not have a result on this item and add it
            ' to complete the set
            Dim MissingBoringIndexes As New List(Of Integer)
            ' A single boring yields an empty list right away.
            If boringsSource.Count = 1 Then
                Return pTlist
            End If
            ' The scan starts at index 1, so the first boring is never added as missing.
            For i = 1 To boringsSource.Count - 1
                Dim addIt As Boolean = True
                For Each ntp In temp
                    ' A boring counts as covered only when an average has exactly its X and Y; any
                    ' floating-point difference marks it missing.
                    If ntp.OffsetX = boringsSource(i).X And ntp.OffsetY = boringsSource(i).Y Then
                        addIt = False
                        Exit For
                    End If

                Next
                If addIt Then MissingBoringIndexes.Add(i)
            Next

            ' Indexes are collected first and converted afterwards, giving one point per missing
            ' boring in list order.
            For Each i In MissingBoringIndexes
                Dim newPT As New Entities.sTopoPoint
                newPT.x = boringsSource(i).X
                newPT.y = boringsSource(i).Y
                pTlist.Add(newPT)
            Next
            Return pTlist

        End Function


        ''' <summary>
        ''' Converts a world vertex to screen pixels in place, with the Y axis flipped so larger
        ''' world Y is drawn higher. Example: Xmin 100, XScale 2, StartX 10 maps X 105 to 20; Ymax
        ''' 50, YScale 2, StartY 20 maps Y 45 to 30.
        ''' </summary>
        Public Shared Sub AdjustVertex(ByRef vertex As HelixPile.ObbeNia.sVertexType, ByRef StartX As Integer, ByRef StartY As Integer, ByRef b As GraphDrawing2.GraphSettings)

            vertex.X = StartX + (vertex.X - b.Xmin) * b.XScale
            vertex.Y = StartY + (b.Ymax - vertex.Y) * b.YScale

        End Sub
        ''' <summary>
        ''' CInt rounds to the nearest integer, sending halves to the even neighbour.
        ''' </summary>
        Public Function GetScreenPoint(ByRef vertex As HelixPile.ObbeNia.sVertexType) As Point
            Return New Point With {.X = CInt(vertex.X), .Y = CInt(vertex.Y)}
        End Function
        ''' <summary>
        ''' Draws one quad per contour step from the rounded-down minimum to the rounded-up maximum,
        ''' stacking the quads upward from Aystep in world units before converting them to screen
        ''' coordinates.
        ''' </summary>
        Public Sub DrawGradientBar(ByRef gfx As System.Drawing.Graphics, ByRef b As GraphDrawing2.GraphSettings, ByVal aX As Double, ByVal Aystep As Double, ByRef i_Gradient As HelixPile.ColorGradient, ByVal AXstep As Double, pixelStep As Double, ByRef StartX As Integer, ByRef StartY As Integer)


            ' The loop bounds come from contour heights around the gradient range, so the bar can
            ' extend beyond MinValue and MaxValue.
            Dim BelowValue = Dtm.sDtmTriangleL.GetBelowContourHeight(i_Gradient.MinValue, i_Gradient.ValueStep)
            Dim AboveValue = Dtm.sDtmTriangleL.GetAboveContourHeight(i_Gradient.MaxValue, i_Gradient.ValueStep)

            Dim adjust As Boolean = True

            ' With ValueStep at zero or below, the For loop never reaches AboveValue.
            For currentValue = BelowValue To AboveValue Step i_Gradient.ValueStep
                ' Each step moves up by ValueStep times pixelStep, so quads touch without gaps.
                Dim LocationY As Double = Aystep + (currentValue - BelowValue) * pixelStep

                Dim p0 As New HelixPile.ObbeNia.sVertexType(aX, LocationY, 0)
                Dim p1 As New HelixPile.ObbeNia.sVertexType(aX + AXstep, LocationY, 0)
                Dim p2 As New HelixPile.ObbeNia.sVertexType(aX + AXstep, LocationY + i_Gradient.ValueStep * pixelStep, 0)
                Dim p3 As New HelixPile.ObbeNia.sVertexType(aX, LocationY + i_Gradient.ValueStep * pixelStep, 0)

                If adjust Then
                    AdjustVertex(p0, StartX, StartY, b)
                    AdjustVertex(p1, StartX, StartY, b)
                    AdjustVertex(p2, StartX, StartY, b)
                    AdjustVertex(p3, StartX, StartY, b)
                End If

                Dim q(3) As Point

                q(0) = GetScreenPoint(p0)
                q(1) = GetScreenPoint(p1)
                q(2) = GetScreenPoint(p2)
                q(3) = GetScreenPoint(p3)

                Dim pts As Point() = q

                Dim path As New System.Drawing.Drawing2D.GraphicsPath
                path.AddPolygon(pts)

                ' Each quad takes the gradient colour at its lower bound and gets a black outline.
                gfx.FillPath(New SolidBrush(i_Gradient.InterpolateColor(currentValue)), path)
                gfx.DrawPath(Pens.Black, path)

            Next
        End Sub


        ''' <summary>
        ''' Draws a vertical legend of len pixels growing downward from StartY, one band per
        ''' ValueStep, with a title above it and value labels at the right of the tick marks.
        ''' </summary>
        Public Sub DrawGradientBarPixel(ByRef gfx As System.Drawing.Graphics, ByRef len As Integer, ByRef i_Gradient As HelixPile.ColorGradient, ByVal Width As Integer, ByVal AXstep As Double, ByRef StartX As Integer, ByRef StartY As Integer)

            ' Guards the step loop below against a zero or negative step.
            If ValueStep <= 0 Then Return

            Dim gHeight As Double = (MaxValue - MinValue)


            ' A zero range would divide by zero in the band position, so nothing is drawn.
            If Not (gHeight = 0) Then

                Dim units As String = SeriesTools.DataPoint.ReturnItemTypeUnits(CountryLookup.Project3D.GeneralInfo, ItemIndex)
                Dim units_2 As String = SeriesTools.DataPoint.ReturnItemType(ItemIndex) & " (" & units & ")"

                Dim dec = 2

                Dim stV As Integer

                Dim sz As New Drawing.SizeF
                sz = gfx.MeasureString(units_2, UnitConversions.LabelFont)
                stV = CInt(sz.Height)

                ' The title shows the elevation window rounded to three decimals ahead of the
                ' parameter name and units.
                units_2 = "Min " & Math.Round(Me.MinElevation, 3) & " Max " & Math.Round(Me.MaxElevation, 3) & " ( " & units_2

                ' The title is lifted above StartY by a multiple of the measured text height.
                gfx.DrawString(units_2, UnitConversions.LabelFont, Brushes.Black, StartX, CSng(StartY - stV * BinaryResources.GetDouble(101)))

                Dim x1 = StartX
                Dim x2 = StartX + Width
                Dim y1 = StartY
                Dim x_txt = x2 + 5
                Dim y2 As Integer
                gfx.DrawLine(Pens.Black, x2, y1, x_txt, y1)
                ' Vertical position of the label last drawn, shifted up by part of the text height
                ' so the label sits on its tick.
                Dim x_2 = CInt(y1 - stV / BinaryResources.GetDouble(11))
                gfx.DrawString(CStr(Math.Round(Me.MinValue, dec)), UnitConversions.LabelFont, Brushes.Black, x_txt + 3, x_2)
                For currentValue = Me.MinValue + Me.ValueStep To Me.MaxValue Step Me.ValueStep
                    ' Band edge in pixels, proportional to the value. Example: MinValue 0,
                    ' MaxValue 10, len 200, StartY 50 and value 2 give y2 = 50 + 200*2/10 = 90.
                    y2 = CInt(StartY + len * (currentValue - Me.MinValue) / gHeight)
                    Dim path As New Drawing2D.GraphicsPath

                    path.AddLine(x1, y1, x2, y1)
                    path.AddLine(x2, y1, x2, y2)
                    path.AddLine(x2, y2, x1, y2)

                    path.CloseFigure()
                    ' Each band is coloured by its lower value, one step below the current edge.
                    gfx.FillPath(New SolidBrush(i_Gradient.InterpolateColor(currentValue - Me.ValueStep)), path)
                    gfx.DrawPath(Pens.Black, path)
                    gfx.DrawLine(Pens.Black, x2, y2, x_txt, y2)
                    ' A label is drawn only once the tick is more than a text height below the
                    ' previous label, so crowded ticks keep their lines but lose their text.
                    If y2 > x_2 + stV Then
                        x_2 = CInt(y2 - stV / BinaryResources.GetDouble(11))
                        gfx.DrawString(CStr(Math.Round(CDbl(currentValue), dec)), UnitConversions.LabelFont, Brushes.Black, x_txt + 3, x_2)
                    End If
                    ' The next band starts where this one ended.
                    y1 = y2
                Next

            End If

        End Sub

        ''' <summary>
        ''' Draws one DTM triangle: optional filled isobands coloured by their lowest height,
        ''' optional contour segments, and the triangle outline when fill is set.
        ''' </summary>
        Public Shared Sub DrawTriangle(ByRef gfx As System.Drawing.Graphics, ByRef b As GraphDrawing2.GraphSettings, ByRef dtmL As Dtm.sDtmLite, ByVal aIndex As Integer, ByRef i_Gradient As HelixPile.ColorGradient, ByVal fill As Boolean, ByVal DrawStrokes As Boolean, ByVal DrawIsoband As Boolean, ByRef StartX As Integer, ByRef StartY As Integer)

            Dim uT As Dtm.sDtmTriangleL = dtmL.triangleList(aIndex)
            ' Triangles deactivated during triangulation are skipped entirely.
            If uT.isActive = False Then Exit Sub

            If DrawIsoband Then
                Dim isoPolygonList As List(Of List(Of sVector3))
                ' Isoband polygons are cut at multiples of the gradient step from this triangle's
                ' vertices.
                isoPolygonList = uT.GetIsoPolys(i_Gradient.ValueStep, dtmL.vertexList)
                For Each ipl In isoPolygonList
                    Dim cpts As New List(Of System.Drawing.Point)
                    ' The lowest height over the polygon's points picks its colour.
                    Dim elmin As Double = ipl(0).z
                    For Each pt In ipl

                        Dim cpt As New HelixPile.ObbeNia.sVertexType(pt.x, pt.y, pt.z)
                        AdjustVertex(cpt, StartX, StartY, b)

                        Dim drawingpoint As New System.Drawing.Point
                        With drawingpoint
                            .X = CInt(cpt.X)
                            .Y = CInt(cpt.Y)
                        End With
                        cpts.Add(drawingpoint)

                        elmin = Math.Min(pt.z, elmin)
                    Next

                    Dim p As New System.Drawing.Drawing2D.GraphicsPath()
                    ' A polygon with fewer than three points leaves the path empty, so the fill
                    ' below paints nothing.
                    If cpts.Count > 2 Then
                        p.AddPolygon(cpts.ToArray)

                    End If
                    gfx.FillPath(New SolidBrush(i_Gradient.InterpolateColor(elmin)), p)
                Next
            End If

            Dim isoLines As List(Of List(Of sVector3))
            ' Each contour entry is drawn as a segment between its first two points only; entries
            ' with fewer points are skipped.
            isoLines = uT.GetContourLines(i_Gradient.ValueStep, dtmL.vertexList) ' <--- draw the countour lines


            If DrawStrokes Then
                Dim myIsopen As New Pen(i_Gradient.ContourColor)
                For Each x In isoLines
                    If x.Count > 1 Then
                        Dim vertx1 As New HelixPile.ObbeNia.sVertexType(x(0).x, x(0).y, x(0).z)
                        Dim vertx2 As New HelixPile.ObbeNia.sVertexType(x(1).x, x(1).y, x(1).z)
                        AdjustVertex(vertx1, StartX, StartY, b)
                        AdjustVertex(vertx2, StartX, StartY, b)

                        Dim f1 As New System.Drawing.Point
                        Dim f2 As New System.Drawing.Point

                        With f1
                            .X = CInt(vertx1.X)
                            .Y = CInt(vertx1.Y)
                        End With

                        With f2
                            .X = CInt(vertx2.X)
                            .Y = CInt(vertx2.Y)
                        End With
                        gfx.DrawLine(myIsopen, f1, f2)
                    End If
                Next
            End If

            ' The three vertices are projected with z set to zero, since only the screen position
            ' is needed.
            If fill Then
                Dim vertx0 As New HelixPile.ObbeNia.sVertexType(dtmL.vertexList(uT.v0).x, dtmL.vertexList(uT.v0).y, 0)
                Dim vertx1 As New HelixPile.ObbeNia.sVertexType(dtmL.vertexList(uT.v1).x, dtmL.vertexList(uT.v1).y, 0)
                Dim vertx2 As New HelixPile.ObbeNia.sVertexType(dtmL.vertexList(uT.v2).x, dtmL.vertexList(uT.v2).y, 0)
                AdjustVertex(vertx0, StartX, StartY, b)
                AdjustVertex(vertx1, StartX, StartY, b)
                AdjustVertex(vertx2, StartX, StartY, b)

                Dim trianglePath As New System.Drawing.Drawing2D.GraphicsPath
                Dim p As Point()
                ReDim p(2)
                p(0).X = CInt(vertx0.X)
                p(0).Y = CInt(vertx0.Y)

                p(1).X = CInt(vertx1.X)
                p(1).Y = CInt(vertx1.Y)

                p(2).X = CInt(vertx2.X)
                p(2).Y = CInt(vertx2.Y)

                trianglePath.AddPolygon(p)

                ' The triangle is stroked with the perimeter colour; the outline is not filled.
                gfx.DrawPath(New Pen(i_Gradient.PerimeterColor), trianglePath)
            End If


        End Sub


        ''' <summary>
        ''' Sets the legend range from the set's extremes for ItemIndex and snaps both ends to whole
        ''' steps.
        ''' </summary>
        Public Sub SetMaxMinVals(ByRef i_RES As SoilSetRegistry.SoilEstimationSet, ByRef i_efl As ProjectInfoHelper.ProjectInfo2)
            Me.MaxValue = i_RES.ReturnMaxVal(ItemIndex)
            Me.MinValue = i_RES.ReturnMinVal(ItemIndex)
            ' Equal extremes are pushed apart so later range divisions never see zero height.
            If (Me.MaxValue = Me.MinValue) Then
                Me.MaxValue += BinaryResources.GetDouble(9)
            End If
            ValueStep = SoilSetRegistry.ParameterSet.ReturnDiv(ItemIndex, i_efl)
            ' VB Int floors toward negative infinity. Example: 7.3 with step 2 gives 6, and -7.3
            ' gives -8.
            Me.MinValue = Int(Me.MinValue / Me.ValueStep) * Me.ValueStep
            ' The maximum is floored to a step, then raised by a fixed number of steps so it lies
            ' above the data.
            Me.MaxValue = (Int(Me.MaxValue / Me.ValueStep) + BinaryResources.GetDouble(9)) * Me.ValueStep
        End Sub


        ''' <summary>
        ''' Writes a text label with the name, value and units beside each topo point, offset from
        ''' its projected screen position.
        ''' </summary>
        Public Sub DrawPTpoint(ByRef gfx As System.Drawing.Graphics, ByRef _aStyleArial As Drawing.Font, ByRef StartX As Integer, ByRef StartY As Integer, ByRef b As GraphDrawing2.GraphSettings)
            Dim currX As Integer
            Dim currY As Integer
            Dim units As String = " (" & SeriesTools.DataPoint.ReturnItemTypeUnits(CountryLookup.Project3D.GeneralInfo, ItemIndex)
            Dim units_2 As String = SeriesTools.DataPoint.ReturnItemType(ItemIndex) & "="
            Dim dec As Integer = 2
            Dim hght As String


            For Each cpt In TopoPoints

                ' Same world-to-screen mapping as AdjustVertex, plus fixed pixel offsets so the
                ' text sits beside the point.
                currX = CInt(StartX + (cpt.x - b.Xmin) * b.XScale + BinaryResources.GetDouble(60))
                currY = CInt(StartY + (b.Ymax - cpt.y) * b.YScale + BinaryResources.GetDouble(85))
                hght = units_2 & Math.Round(cpt.z, dec) & units
                gfx.DrawString(hght, _aStyleArial, Brushes.Black, currX, currY)
            Next
        End Sub
        ''' <summary>
        ''' Labels each topo point with its z rounded to two decimals followed by the given units
        ''' text.
        ''' </summary>
        Public Shared Sub DrawPointList(ByRef gfx As System.Drawing.Graphics, ByRef _aStyleArial As Drawing.Font, ByRef StartX As Integer, ByRef StartY As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef units_1 As String, ByRef lis As List(Of Entities.sTopoPoint))
            Dim currX As Integer
            Dim currY As Integer
            Dim dec As Integer = 2
            Dim hght As String
            For Each cpt In lis

                currX = CInt(StartX + (cpt.x - b.Xmin) * b.XScale + BinaryResources.GetDouble(60))
                currY = CInt(StartY + (b.Ymax - cpt.y) * b.YScale + BinaryResources.GetDouble(85))
                hght = Math.Round(cpt.z, dec) & units_1
                gfx.DrawString(hght, _aStyleArial, Brushes.Black, currX, currY)
            Next

        End Sub


        ''' <summary>
        ''' Same labelling as the overload above, for lite DTM vertices.
        ''' </summary>
        Public Shared Sub DrawPointList(ByRef gfx As System.Drawing.Graphics, ByRef _aStyleArial As Drawing.Font, ByRef StartX As Integer, ByRef StartY As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef units_1 As String, ByRef lis As List(Of Dtm.sDtmVertexL))
            Dim currX As Integer
            Dim currY As Integer
            Dim dec As Integer = 2
            Dim hght As String

            For Each cpt In lis

                currX = CInt(StartX + (cpt.x - b.Xmin) * b.XScale + BinaryResources.GetDouble(60))
                currY = CInt(StartY + (b.Ymax - cpt.y) * b.YScale + BinaryResources.GetDouble(85))
                hght = Math.Round(cpt.z, dec) & units_1
                gfx.DrawString(hght, _aStyleArial, Brushes.Black, currX, currY)

            Next

        End Sub

    End Class


End Module
