' Holds closed 2D soil regions that carry per-stage activity flags and stage-keyed soil
' assignments, and uses them to draw a cross-section and to splice zone soils into a boring's
' layer list. The SetFrom methods load an outline (reversing clockwise input), rebuild the
' activity flags and append a StageProperty, while the stage editing methods keep IsActive and
' every StageProperty.MyStage aligned when stages are added, inserted or removed. Draw clips each
' active zone against the ground line with Clipper2, fills it in its soil colour and stores the
' unclipped outline in Mesh, which ReturnDetectedList later hit-tests. ModifyBoring finds where a
' vertical line crosses the zone and rewrites the boring's layers over that span, and the XML
' routines round-trip every field and recompute the bounds on load.
Partial Module SoilModel
    ''' <summary>
    ''' Points is the outline in stored winding, IsActive holds the per-stage flags, StageProperties
    ''' the stage-keyed soil and OCR entries and SoilIndex the per-stage result cached by
    ''' SetSoilIndexesForAllStages; the bounds and Mesh are derived and must be refreshed after
    ''' Points change.
    ''' </summary>
    Public Class SoilZone
        Public Name As String

        Public Points As New List(Of GraphDrawing2.DataPoint)
        ''' <summary>
        ''' Read through GetActiveState, which clamps stage numbers past the end, but
        ''' SetSoilIndexesForAllStages and ReturnSoilRegionListAtPoints index it directly, so those
        ''' callers need an entry for every stage they pass.
        ''' </summary>
        Public IsActive As New List(Of Boolean)
        ''' <summary>
        ''' Entries are not kept sorted by MyStage; GetSoilIndexAtStage scans all of them on every
        ''' call, so only the seed entry and the order among passing entries affect the result.
        ''' </summary>
        Public StageProperties As New List(Of StageProperty)

        ''' <summary>
        ''' Rebuilt from the full, unclipped outline at the end of each Draw; ReturnDetectedList
        ''' hit-tests against it, so a zone that has not been drawn since its points changed answers
        ''' with its old shape.
        ''' </summary>
        Public Mesh As New PathDetection.PathShape

        ''' <summary>
        ''' Axis-aligned bounds of Points, recomputed by SetMinMaxXY; ModifyBoring and IsIntersected
        ''' use them to reject X values outside the zone before any path intersection is attempted.
        ''' </summary>
        Public xMin, Xmax, yMin, yMax As Double

        ''' <summary>
        ''' One entry per stage as built by SetSoilIndexesForAllStages, holding -1 for stages where
        ''' the zone is inactive.
        ''' </summary>
        Public SoilIndex As New List(Of Integer)

        Public UseCustomFEmesh As Boolean = BinaryResources.GetInt(1) <> 0
        ''' <summary>
        ''' Scaled as a length by ModifyUnits, together with the coordinates.
        ''' </summary>
        Public MeshDensity As Double = BinaryResources.GetDouble(9)
        ''' <summary>
        ''' Replaces the outline with the vertices from xx and YY, sets the activity flags from
        ''' myStage through nStages and appends one StageProperty for myStage. StageProperties is
        ''' appended to, not cleared, so repeated calls accumulate entries; YY must be at least as
        ''' long as xx.
        ''' </summary>
        Public Sub SetFromLine(ByRef xx() As Double, ByRef YY() As Double, ByRef myStage As Integer, ByRef nStages As Integer,
                               Optional ByRef SoilIndex As Integer = 1)

            Dim N As Integer = xx.GetUpperBound(BinaryResources.GetInt(1))

            Me.Points.Clear()
            Dim SP1 As StageProperty
            ' Clockwise input is copied back to front and anything else front to back, so the
            ' stored outline is never one that Path_IsClockWise reports as clockwise, whatever
            ' order the caller supplied.
            If GeometryHelpers.Path_IsClockWise(xx, YY) Then
                If xx.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                    For i = xx.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(1) Step -1
                        Me.Points.Add(New GraphDrawing2.DataPoint With {.X = xx(i), .Y = YY(i)})
                    Next
                End If
            Else
                If xx.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To xx.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        Me.Points.Add(New GraphDrawing2.DataPoint With {.X = xx(i), .Y = YY(i)})
                    Next
                End If
            End If


            ' ResetActive must run first: it rebuilds the flag list up to the stage count with one
            ' default flag, and SetActive then overwrites the range from myStage to nStages with
            ' another fixed flag.
            Call ResetActive(nStages)


            Call SetActive(BinaryResources.GetInt(0) <> 0, myStage, nStages)

            ' The new entry makes SoilIndex apply from myStage onward; OCR keeps the StageProperty
            ' default.
            SP1 = New StageProperty
            SP1.SoilIndex = SoilIndex
            SP1.MyStage = myStage
            StageProperties.Add(SP1)

            ' Bounds are recomputed last because they depend on the points copied above.
            Call SetMinMaxXY()

        End Sub

        ''' <summary>
        ''' Same steps as SetFromLine for a point list; a Nothing list returns before anything is
        ''' cleared, leaving the zone unchanged. The stored points are new DataPoints built from
        ''' PT's coordinates.
        ''' </summary>
        Public Sub SetFromDpointPath(ByRef PT As List(Of GraphDrawing2.DataPoint), ByRef myStage As Integer, ByRef nStages As Integer,
                           Optional ByRef SoilIndex As Integer = 1)
            If PT Is Nothing Then
                Exit Sub
            End If

            Dim N As Integer = PT.Count - BinaryResources.GetInt(0)

            Me.Points.Clear()
            Dim SP1 As StageProperty
            If GeometryHelpers.Path_IsClockWise(PT) Then
                If N >= BinaryResources.GetInt(1) Then
                    For i = N To BinaryResources.GetInt(1) Step -1
                        Me.Points.Add(New GraphDrawing2.DataPoint With {.X = PT(i).X, .Y = PT(i).Y})
                    Next
                End If
            Else
                If N >= BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To N Step BinaryResources.GetInt(0)
                        Me.Points.Add(New GraphDrawing2.DataPoint With {.X = PT(i).X, .Y = PT(i).Y})
                    Next
                End If
            End If

            Call ResetActive(nStages)

            Call SetActive(BinaryResources.GetInt(0) <> 0, myStage, nStages)

            SP1 = New StageProperty
            SP1.SoilIndex = SoilIndex
            SP1.MyStage = myStage
            StageProperties.Add(SP1)

            Call SetMinMaxXY()
        End Sub

        ''' <summary>
        ''' Leaves Points as they are, so whatever outline is already there keeps its order and is
        ''' not checked for winding; only the stage flags, one appended StageProperty and the bounds
        ''' change.
        ''' </summary>
        Public Sub SetFromExistingPTS(ByRef myStage As Integer, ByRef nStages As Integer,
                                       Optional ByRef SoilIndex As Integer = 1)


            Call ResetActive(nStages)

            Call SetActive(BinaryResources.GetInt(0) <> 0, myStage, nStages)

            Dim SP1 As New StageProperty
            SP1.SoilIndex = SoilIndex
            SP1.MyStage = myStage
            StageProperties.Add(SP1)

            Call SetMinMaxXY()

        End Sub

        ''' <summary>
        ''' Applies the instance AddStage to every zone so all flag lists grow together.
        ''' </summary>
        Public Shared Sub AddStage(ByRef S As List(Of SoilZone))
            For Each Z1 In S
                Call Z1.AddStage()
            Next
        End Sub
        ''' <summary>
        ''' A new trailing stage inherits the flag of the entry at the end of the list, so a zone
        ''' active there stays active; a list at or below the size threshold gets the fixed default
        ''' flag instead.
        ''' </summary>
        Public Sub AddStage()
            Dim N As Integer = Me.IsActive.Count - BinaryResources.GetInt(0)

            If N >= BinaryResources.GetInt(1) Then
                Call Me.IsActive.Add(Me.IsActive(N))
            Else
                Call Me.IsActive.Add(BinaryResources.GetInt(0) <> 0)
            End If

        End Sub
        Public Shared Sub DeleteStage(ByRef myStage As Integer, ByRef S As List(Of SoilZone))

            For Each Z1 In S
                Call Z1.DeleteStage(myStage)
            Next
        End Sub
        ''' <summary>
        ''' Removes the flag at myStage and pulls every StageProperty at or after it back one stage,
        ''' then clamps to a floor; entries at stages 2 and 5 with stage 3 deleted become 2 and 4
        ''' before the clamp. An entry exactly at myStage moves to the preceding stage number, and
        ''' myStage must be a valid index into IsActive.
        ''' </summary>
        Public Sub DeleteStage(ByRef myStage As Integer)
            Call IsActive.RemoveAt(myStage)

            For Each p In Me.StageProperties
                If p.MyStage >= myStage Then
                    p.MyStage -= 1
                    p.MyStage = Math.Max(p.MyStage, BinaryResources.GetInt(1))
                End If
            Next
        End Sub

        Public Shared Sub InsertStage(ByRef myStage As Integer, ByRef S As List(Of SoilZone))

            For Each Z1 In S
                Call Z1.InsertStage(myStage)
            Next
        End Sub
        ''' <summary>
        ''' Duplicates the flag at myStage so the new stage starts with the same activity, and
        ''' shifts only entries strictly after myStage, so an entry exactly at myStage keeps its
        ''' stage number. myStage must already be a valid index into IsActive.
        ''' </summary>
        Public Sub InsertStage(ByRef myStage As Integer)
            Dim State As Boolean = Me.IsActive(myStage)

            Call Me.IsActive.Insert(myStage, State)

            For Each p In Me.StageProperties
                If p.MyStage > myStage Then
                    p.MyStage += BinaryResources.GetInt(0)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rewrites each StageProperty.SoilIndex from a value to its position in SL: with SL = {7,
        ''' 3, 9}, an entry holding 3 gets the position where 3 sits in SL, and a value not found
        ''' falls back to the fixed default. A Nothing SL leaves every entry unchanged.
        ''' </summary>
        Public Sub MatchSoilIndexes(ByRef SL As List(Of Integer))
            Dim i, j As Integer

            For i = Me.StageProperties.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If Not SL Is Nothing Then
                    For j = BinaryResources.GetInt(1) To SL.Count - BinaryResources.GetInt(0)
                        If Me.StageProperties(i).SoilIndex = SL(j) Then
                            Me.StageProperties(i).SoilIndex = j
                            ' Skips the default assignment once a match is found; when SL contains
                            ' duplicates the first matching position wins.
                            GoTo Line1
                        End If
                    Next

                    Me.StageProperties(i).SoilIndex = BinaryResources.GetInt(0)
                End If
Line1:

            Next

        End Sub

        ''' <summary>
        ''' Rebuilds IsActive from scratch with one default flag for each stage up to Nstages,
        ''' dropping any earlier per-stage settings.
        ''' </summary>
        Public Sub ResetActive(ByRef Nstages As Integer)
            Dim i As Integer

            Me.IsActive.Clear()
            For i = BinaryResources.GetInt(1) To Nstages
                Me.IsActive.Add(BinaryResources.GetInt(1) <> 0)
            Next
        End Sub
        ''' <summary>
        ''' Sets the flag for each stage from Stage1 to Stage2; stages past the current end are
        ''' appended in order, so they land on index i only when Stage1 is no further than the end
        ''' of the list. Nothing changes when Stage1 is greater than Stage2.
        ''' </summary>
        Public Sub SetActive(ByRef State As Boolean, ByRef Stage1 As Integer, ByRef Stage2 As Integer)
            Dim NC As Integer = Me.IsActive.Count - BinaryResources.GetInt(0)
            For i = Stage1 To Stage2
                If i <= NC Then
                    Me.IsActive(i) = State
                Else
                    Me.IsActive.Add(State)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Deep copy: points are rebuilt, stage properties cloned and lists copied item by item, so
        ''' edits to the copy never reach this zone. Mesh is not copied; the clone keeps its own new
        ''' PathShape until it is drawn.
        ''' </summary>
        Public Function Clone() As SoilZone
            Dim y As New SoilZone
            Dim SP1 As StageProperty

            y.Name = Me.Name


            For Each Pt1 In Me.Points
                y.Points.Add(New GraphDrawing2.DataPoint With {.X = Pt1.X, .Y = Pt1.Y})
            Next

            For Each b1 In Me.IsActive
                y.IsActive.Add(b1)
            Next


            y.Xmax = Me.Xmax
            y.xMin = Me.xMin
            y.yMax = Me.yMax
            y.yMin = Me.yMin

            For Each i1 In Me.SoilIndex
                y.SoilIndex.Add(i1)
            Next

            For Each SP1 In Me.StageProperties
                y.StageProperties.Add(SP1.Clone)
            Next

            y.MeshDensity = Me.MeshDensity
            y.UseCustomFEmesh = Me.UseCustomFEmesh
            Return y
        End Function
        ''' <summary>
        ''' Shifts every point by DX, DY by replacing it with a new DataPoint, then refreshes the
        ''' bounds; Mesh is not touched and still reflects the old position until the next Draw.
        ''' </summary>
        Public Sub Move(ByRef DX As Double, ByRef DY As Double)

            If Me.Points Is Nothing Then
                Exit Sub
            ElseIf Me.Points.Count = 0 Then
                Exit Sub
            End If

            Dim i As Integer
            For i = BinaryResources.GetInt(1) To Me.Points.Count - BinaryResources.GetInt(0)
                Me.Points(i) = New GraphDrawing2.DataPoint With {.X = Me.Points(i).X + DX, .Y = Me.Points(i).Y + DY}
            Next

            Call Me.SetMinMaxXY()

        End Sub


        Public Shared Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef z As List(Of SoilZone))
            For Each i In z
                Call i.ModifyUnits(U)
            Next
        End Sub
        ''' <summary>
        ''' Multiplies the coordinates, the stored bounds and MeshDensity by the length factor U.L,
        ''' so every length of the zone moves into the new unit together.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            For Each i In Me.Points
                i.X *= U.L
                i.Y *= U.L
            Next
            Me.xMin *= U.L
            Me.yMax *= U.L
            Me.Xmax *= U.L
            Me.yMin *= U.L

            Me.MeshDensity *= U.L
        End Sub

        ''' <summary>
        ''' Draws the zone for one stage: an inactive zone is outlined with the pen switched to
        ''' another fixed dash style, while an active one is outlined in light grey and its part
        ''' below the ground line Xsl/ysl is filled in the soil colour for that stage, outlined in
        ''' black and optionally labelled with the soil name.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef myStage As Integer, ByRef sACC As GraphDrawing2.GraphSettings,
                        ByRef xO As Double, ByRef yO As Double,
                        ByRef myColors As List(Of EarthPressure.SoilLayer2), ByRef UseAlpha As Boolean, ByVal Alpha As Double, ByRef Xsl() As Double,
                        ByRef ysl() As Double, bolWrite As Boolean)

            Dim IsCurrentlyActive As Boolean = Me.GetActiveState(myStage)

            ' With too few points nothing is drawn and Mesh keeps its previous path.
            If Me.Points.Count > BinaryResources.GetInt(1) Then
                Dim gp1 As Drawing2D.GraphicsPath
                gp1 = New Drawing2D.GraphicsPath

                Dim points2() As System.Drawing.PointF
                Dim Pn As System.Drawing.Pen

                ReDim points2(Me.Points.Count - BinaryResources.GetInt(0))


                ' World to screen: X = xO + (x − Xmin)·XScale and Y = yO + (Ymax − y)·YScale,
                ' flipping Y because screen rows grow downward; with xO = 10, Xmin = 0, XScale = 2
                ' a point at x = 5 lands at 20, and with yO = 0, Ymax = 10, YScale = 2 a point at
                ' y = 4 lands at 12.
                For i = BinaryResources.GetInt(1) To Me.Points.Count - BinaryResources.GetInt(0)
                    points2(i).X = xO + (Me.Points(i).X - sACC.Xmin) * sACC.XScale
                    points2(i).Y = yO + (sACC.Ymax - Me.Points(i).Y) * sACC.YScale
                Next

                gp1.AddLines(points2)
                ' Closing the figure joins the last point back to the first, so the stored outline
                ' does not need to repeat its first point.
                gp1.CloseFigure()

                Pn = New Pen(Color.Black)
                Pn.DashStyle = BinaryResources.GetInt(0)
                Dim sldX As Double
                If Not IsCurrentlyActive Then

                    Pn.DashStyle = BinaryResources.GetInt(15)
                    g.DrawPath(Pn, gp1)
                Else
                    ' -1 means no StageProperty supplied an index; the fill below is skipped in
                    ' that case.
                    Dim CurrentSoilIndex As Integer = Me.GetSoilIndexAtStage(myStage, sldX)

                    ' Clips the outline to the region below the ground line; this call sits
                    ' outside the Try below, so an error while clipping reaches the caller.
                    Dim IntersectedPoints2 As List(Of GraphDrawing2.DataPoint) = Me.BooleanIntersectSurfaces(Xsl, ysl, Me.Points)


                    Dim gp2 As Drawing2D.GraphicsPath
                    Dim pn2 As Pen

                    pn2 = New Pen(Color.LightGray)
                    pn2.DashStyle = BinaryResources.GetInt(0)

                    ' The light grey full outline keeps the zone's shape visible where it lies
                    ' above the ground line and is cut away from the fill.
                    g.DrawPath(pn2, gp1)

                    ' The clipped outline needs more points than the fixed minimum and a
                    ' non-negative soil index before anything is filled.
                    If IntersectedPoints2.Count > BinaryResources.GetInt(3) And CurrentSoilIndex >= 0 Then
                        gp2 = New Drawing2D.GraphicsPath

                        Dim points5() As System.Drawing.PointF
                        ReDim points5(IntersectedPoints2.Count - BinaryResources.GetInt(0))

                        ' Errors while filling or labelling, such as a soil index beyond the end
                        ' of myColors, are swallowed, so the zone may end up with only the white
                        ' fill or without its label.
                        Try
                            For i = BinaryResources.GetInt(1) To IntersectedPoints2.Count - BinaryResources.GetInt(0)
                                points5(i).X = xO + (IntersectedPoints2(i).X - sACC.Xmin) * sACC.XScale
                                points5(i).Y = yO + (sACC.Ymax - IntersectedPoints2(i).Y) * sACC.YScale
                            Next

                            gp2.AddLines(points5)
                            gp2.CloseFigure()

                            ' Filling white first means a transparent soil colour tints a white
                            ' base instead of whatever was drawn underneath.
                            g.FillPath(Brushes.White, gp2)
                            Dim col1 As Color = myColors(CurrentSoilIndex).Color
                            ' UseAlpha lets the caller blend the soil colour by Alpha through
                            ' GetTransparentColor.
                            If UseAlpha Then
                                col1 = UnitConversions.GetTransparentColor(Alpha, col1)
                            End If

                            Dim b2 As SolidBrush
                            b2 = New SolidBrush(col1)

                            g.FillPath(b2, gp2)

                            g.DrawPath(Pn, gp2)

                            If bolWrite Then
                                Dim ii, N2 As Integer
                                Dim xAT As Double
                                ' xAT is a fixed factor times the sum of the zone's X bounds and
                                ' serves as the label column; the loop below places the label at
                                ' the first clipped edge whose two points pass the side tests
                                ' against xAT, then stops.
                                xAT = BinaryResources.GetDouble(17) * (Me.Xmax + Me.xMin)

                                ' N2 is lowered by a fixed amount because each pass also reads a
                                ' point after ii.
                                N2 = IntersectedPoints2.Count - BinaryResources.GetInt(3)
                                For ii = BinaryResources.GetInt(1) To N2
                                    'lets check if this point is to the left side of Xat
                                    If IntersectedPoints2(ii).X > xAT = BinaryResources.GetInt(1) And IntersectedPoints2(ii + BinaryResources.GetInt(0)).X < xAT = BinaryResources.GetInt(1) Then

                                        Dim yyy, xxx As Integer
                                        ' The label's Y comes from the two edge points' Y values
                                        ' scaled by the same factor as xAT, and the text starts a
                                        ' fixed distance left of xAT; both become whole pixels
                                        ' when assigned to Integer.
                                        yyy = yO + (sACC.Ymax - BinaryResources.GetDouble(17) * (IntersectedPoints2(ii + BinaryResources.GetInt(0)).Y + IntersectedPoints2(ii).Y)) * sACC.YScale
                                        xxx = xO + ((xAT - BinaryResources.GetDouble(85)) - sACC.Xmin) * sACC.XScale

                                        g.DrawString(myColors(CurrentSoilIndex).Name, UnitConversions.TitleFont, Brushes.Black, xxx, yyy)

                                        Exit For
                                    End If
                                Next

                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If

                ' Mesh gets a fresh copy of the unclipped outline on every draw, for inactive
                ' zones too, so hit-testing covers the whole shape regardless of the ground line.
                Me.Mesh.Path = New Drawing2D.GraphicsPath
                Call Me.Mesh.Path.AddPath(gp1, BinaryResources.GetInt(1) <> 0)

            End If
        End Sub
        ''' <summary>
        ''' Same steps as the other Draw overload; the only difference is that the clipped region is
        ''' filled with a HatchBrush in myHatch style using the soil colour as foreground.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef myStage As Integer, ByRef sACC As GraphDrawing2.GraphSettings,
                ByRef xO As Double, ByRef yO As Double,
                ByRef myColors As List(Of EarthPressure.SoilLayer2), ByRef UseAlpha As Boolean, ByVal Alpha As Double, ByRef Xsl() As Double,
                ByRef ysl() As Double, ByRef myHatch As Drawing2D.HatchStyle, bolWrite As Boolean)

            Dim IsCurrentlyActive As Boolean = Me.GetActiveState(myStage)

            If Me.Points.Count > BinaryResources.GetInt(1) Then


                Dim gp1 As Drawing2D.GraphicsPath
                gp1 = New Drawing2D.GraphicsPath

                Dim points2() As System.Drawing.PointF
                Dim Pn As System.Drawing.Pen

                ReDim points2(Me.Points.Count - BinaryResources.GetInt(0))


                For i = BinaryResources.GetInt(1) To Me.Points.Count - BinaryResources.GetInt(0)
                    points2(i).X = xO + (Me.Points(i).X - sACC.Xmin) * sACC.XScale
                    points2(i).Y = yO + (sACC.Ymax - Me.Points(i).Y) * sACC.YScale
                Next

                gp1.AddLines(points2)
                gp1.CloseFigure()

                Pn = New Pen(Color.Black)
                Pn.DashStyle = BinaryResources.GetInt(0)
                Dim sldX As Double
                If Not IsCurrentlyActive Then

                    Pn.DashStyle = BinaryResources.GetInt(15)
                    g.DrawPath(Pn, gp1)
                Else
                    Dim CurrentSoilIndex As Integer = Me.GetSoilIndexAtStage(myStage, sldX)

                    Dim IntersectedPoints2 As List(Of GraphDrawing2.DataPoint) = Me.BooleanIntersectSurfaces(Xsl, ysl, Me.Points)


                    Dim gp2 As Drawing2D.GraphicsPath
                    Dim pn2 As Pen

                    pn2 = New Pen(Color.LightGray)
                    pn2.DashStyle = BinaryResources.GetInt(0)
                    g.DrawPath(pn2, gp1)


                    If IntersectedPoints2.Count > BinaryResources.GetInt(3) And CurrentSoilIndex >= 0 Then
                        gp2 = New Drawing2D.GraphicsPath

                        Dim points5() As System.Drawing.PointF
                        ReDim points5(IntersectedPoints2.Count - BinaryResources.GetInt(0))

                        Try
                            For i = BinaryResources.GetInt(1) To IntersectedPoints2.Count - BinaryResources.GetInt(0)
                                points5(i).X = xO + (IntersectedPoints2(i).X - sACC.Xmin) * sACC.XScale
                                points5(i).Y = yO + (sACC.Ymax - IntersectedPoints2(i).Y) * sACC.YScale
                            Next

                            gp2.AddLines(points5)
                            gp2.CloseFigure()

                            g.FillPath(Brushes.White, gp2)
                            Dim col1 As Color = myColors(CurrentSoilIndex).Color
                            If UseAlpha Then
                                col1 = UnitConversions.GetTransparentColor(Alpha, col1)
                            End If

                            Dim b2 As Drawing2D.HatchBrush
                            b2 = New Drawing2D.HatchBrush(myHatch, col1)

                            g.FillPath(b2, gp2)

                            g.DrawPath(Pn, gp2)

                            If bolWrite Then
                                Dim ii, N2 As Integer
                                Dim xAT As Double
                                xAT = BinaryResources.GetDouble(17) * (Me.Xmax + Me.xMin)

                                N2 = IntersectedPoints2.Count - BinaryResources.GetInt(3)
                                For ii = BinaryResources.GetInt(1) To N2
                                    'lets check if this point is to the left side of Xat
                                    If IntersectedPoints2(ii).X > xAT = BinaryResources.GetInt(1) And IntersectedPoints2(ii + BinaryResources.GetInt(0)).X < xAT = BinaryResources.GetInt(1) Then

                                        Dim yyy, xxx As Integer
                                        yyy = yO + (sACC.Ymax - BinaryResources.GetDouble(17) * (IntersectedPoints2(ii + BinaryResources.GetInt(0)).Y + IntersectedPoints2(ii).Y)) * sACC.YScale
                                        xxx = xO + ((xAT - BinaryResources.GetDouble(85)) - sACC.Xmin) * sACC.XScale

                                        g.DrawString(myColors(CurrentSoilIndex).Name, UnitConversions.TitleFont, Brushes.Black, xxx, yyy)

                                        Exit For
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If

                Me.Mesh.Path = New Drawing2D.GraphicsPath
                Call Me.Mesh.Path.AddPath(gp1, BinaryResources.GetInt(1) <> 0)
            End If
        End Sub


        ''' <summary>
        ''' Alternative clipping through the ObbeNia polyline type: the ground line is built from
        ''' ogx/oGY, Poly1's vertices are wrapped with extra copies of its boundary points, the
        ''' outline is forced clockwise, and the vertices of the outline cut by the ground line are
        ''' returned as new DataPoints.
        ''' </summary>
        Public Function ReturnDrawingPath(ByRef ogx() As Double, ByRef oGY() As Double, ByRef Poly1 As List(Of GraphDrawing2.DataPoint)) As List(Of GraphDrawing2.DataPoint)
            Dim Poly2 As New HelixPile.ObbeNia.sPolylineType
            Dim i As Integer

            ' Every vertex gets the same fixed third value; oGY must be at least as long as ogx.
            For i = BinaryResources.GetInt(1) To ogx.Length - BinaryResources.GetInt(0)
                Poly2.addVertex(New HelixPile.ObbeNia.sVertexType(ogx(i), oGY(i), BinaryResources.GetDouble(8)))
            Next

            Dim Poly1_2 As New HelixPile.ObbeNia.sPolylineType

            If Poly1.Count > BinaryResources.GetInt(1) Then

                Poly1_2.addVertex(New HelixPile.ObbeNia.sVertexType(Poly1(Poly1.Count - BinaryResources.GetInt(0)).X, Poly1(Poly1.Count - BinaryResources.GetInt(0)).Y, BinaryResources.GetDouble(8)))
            End If

            For Each p1 In Poly1
                Poly1_2.addVertex(New HelixPile.ObbeNia.sVertexType(p1.X, p1.Y, BinaryResources.GetDouble(8)))
            Next


            Dim Npoly1 As Integer
            If Poly1.Count > BinaryResources.GetInt(0) Then
                Npoly1 = Poly1.Count - BinaryResources.GetInt(0)
                ' The extra copy at the end is added only when the comparisons between the
                ' boundary points' X and Y values hold.
                If Poly1(BinaryResources.GetInt(1)).X = Poly1(Npoly1).X = BinaryResources.GetInt(1) Or Poly1(BinaryResources.GetInt(1)).Y = Poly1(Npoly1).Y = BinaryResources.GetInt(1) Then

                    Poly1_2.addVertex(New HelixPile.ObbeNia.sVertexType(Poly1(BinaryResources.GetInt(1)).X, Poly1(BinaryResources.GetInt(1)).Y, BinaryResources.GetDouble(8)))
                End If
            End If

            ' cutBySurfaceLine always receives the outline in clockwise order, whatever order
            ' Poly1 was in.
            If Poly1_2.IsClockwise = False Then
                Call Poly1_2.reverse()
            End If

            Poly1_2.closed = BinaryResources.GetInt(0) <> 0
            Dim catchClosedCutByPoly As HelixPile.ObbeNia.sPolylineType
            catchClosedCutByPoly = Poly1_2.cutBySurfaceLine(Poly2)


            Dim tmpSOILpts As New List(Of GraphDrawing2.DataPoint)
            For Each v In catchClosedCutByPoly.vertex
                tmpSOILpts.Add(New GraphDrawing2.DataPoint With {.X = v.x, .Y = v.y})
            Next
            Return tmpSOILpts
        End Function

        ''' <summary>
        ''' Returns the part of polygon PT lying below the ground line ogx/oGY using Clipper2's
        ''' Intersect: the ground line is closed into a region by two extra points a fixed depth
        ''' below its end vertices, and only the first resulting path is converted back to
        ''' DataPoints.
        ''' </summary>
        Public Function BooleanIntersectSurfaces(ByRef ogx() As Double, ByRef oGY() As Double, ByRef PT As List(Of GraphDrawing2.DataPoint)) As List(Of GraphDrawing2.DataPoint)


            Dim ClipperSoil As New Clipper2Lib.PathsD(BinaryResources.GetInt(1))
            Dim ClipperSurface As New Clipper2Lib.PathsD(BinaryResources.GetInt(1))

            ' Sized for all ground line vertices plus room for the two closing points.
            Dim tmpX(ogx.Length * BinaryResources.GetInt(3) - BinaryResources.GetInt(0) + BinaryResources.GetInt(15)) As Double
            Dim IDX As Integer = ogx.Length
            Dim i As Integer
            ' MakePath takes x and y values side by side in one flat array, so each vertex's X and
            ' Y go into neighbouring slots.
            For i = BinaryResources.GetInt(1) To ogx.Length - BinaryResources.GetInt(0)
                tmpX(BinaryResources.GetInt(3) * i) = ogx(i)
                tmpX(BinaryResources.GetInt(3) * i + BinaryResources.GetInt(0)) = oGY(i)
            Next

            ' The two closing points sit a fixed depth below the end vertices, so the region is
            ' the band under the ground line down to that depth; zone parts deeper than it are cut
            ' away as well.
            tmpX(IDX * BinaryResources.GetInt(3)) = ogx(IDX - BinaryResources.GetInt(0))
            tmpX(IDX * BinaryResources.GetInt(3) + BinaryResources.GetInt(0)) = oGY(IDX - BinaryResources.GetInt(0)) - BinaryResources.GetDouble(86)

            tmpX(IDX * BinaryResources.GetInt(3) + BinaryResources.GetInt(3)) = ogx(BinaryResources.GetInt(1))
            tmpX(IDX * BinaryResources.GetInt(3) + BinaryResources.GetInt(2)) = oGY(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(86)

            ClipperSoil.Add(Clipper2Lib.Clipper.MakePath(tmpX))

            ReDim tmpX(PT.Count * BinaryResources.GetInt(3) - BinaryResources.GetInt(0))

            For i = BinaryResources.GetInt(1) To PT.Count - BinaryResources.GetInt(0)
                tmpX(BinaryResources.GetInt(3) * i) = PT(i).X
                tmpX(BinaryResources.GetInt(3) * i + BinaryResources.GetInt(0)) = PT(i).Y
            Next
            ClipperSurface.Add(Clipper2Lib.Clipper.MakePath(tmpX))

            ' The fill rule and the decimal precision both come from resource values.
            Dim sol As Clipper2Lib.PathsD = Clipper2Lib.Clipper.Intersect(ClipperSoil, ClipperSurface, CType(BinaryResources.GetInt(0), Clipper2Lib.FillRule), BinaryResources.GetInt(3))
            Dim tmpSOILpts2 As New List(Of GraphDrawing2.DataPoint)

            ' Only the first solution path is converted, so when the ground line splits the zone
            ' into several pieces only that one is drawn.
            For i = BinaryResources.GetInt(1) To sol(BinaryResources.GetInt(1)).Count - BinaryResources.GetInt(0)
                tmpSOILpts2.Add(New GraphDrawing2.DataPoint With {.X = sol(BinaryResources.GetInt(1))(i).x, .Y = sol(BinaryResources.GetInt(1))(i).y})

            Next

            Return tmpSOILpts2
        End Function
        ''' <summary>
        ''' Stage is clamped with Math.Min to IsActive.Count − GetInt(0), so every stage past that
        ''' bound gets the same stored flag; a list at or below the size threshold yields the fixed
        ''' default flag.
        ''' </summary>
        Public Function GetActiveState(ByRef Stage As Integer) As Boolean
            If Me.IsActive.Count > BinaryResources.GetInt(1) Then
                Dim i As Integer
                i = Me.IsActive.Count - BinaryResources.GetInt(0)
                i = Math.Min(i, Stage)

                GetActiveState = Me.IsActive(i)
            Else
                GetActiveState = BinaryResources.GetInt(1) <> 0
            End If
        End Function
        ''' <summary>
        ''' Resolves the soil index and OCR that apply at CurrentStage: a seed entry supplies
        ''' starting values, then every entry passing the comparisons of its MyStage against iStage
        ''' and CurrentStage overwrites both and moves iStage to its stage, so the last passing
        ''' entry in list order wins. With no seed and no passing entry the result is -1.
        ''' </summary>
        Public Function GetSoilIndexAtStage(ByRef CurrentStage As Integer, ByRef OCR As Double) As Integer
            Dim SoilIndex, iStage As Integer

            SoilIndex = -1
            iStage = BinaryResources.GetInt(1)

            ' OCR is an output parameter that always starts from the same default as a new
            ' StageProperty, so callers get a value even with no entries.
            OCR = BinaryResources.GetDouble(9)
            If Me.StageProperties.Count > BinaryResources.GetInt(1) Then
                SoilIndex = Me.StageProperties(BinaryResources.GetInt(1)).SoilIndex
                OCR = Me.StageProperties(BinaryResources.GetInt(1)).OCR
            End If

            For Each p In Me.StageProperties
                If p.MyStage < iStage = BinaryResources.GetInt(1) And p.MyStage > CurrentStage = BinaryResources.GetInt(1) Then
                    iStage = p.MyStage
                    SoilIndex = p.SoilIndex
                    OCR = p.OCR
                End If
            Next

            GetSoilIndexAtStage = SoilIndex
        End Function
        ''' <summary>
        ''' Seeds all four bounds from one stored point and widens them with Math.Max and Math.Min
        ''' across the points; when the list is at or below the threshold the stored bounds are left
        ''' as they were.
        ''' </summary>
        Public Sub SetMinMaxXY()
            If Me.Points.Count > BinaryResources.GetInt(1) Then
                Dim i As Integer
                Me.Xmax = Me.Points(BinaryResources.GetInt(1)).X
                Me.yMax = Me.Points(BinaryResources.GetInt(1)).Y
                Me.xMin = Me.Points(BinaryResources.GetInt(1)).X
                Me.yMin = Me.Points(BinaryResources.GetInt(1)).Y
                If Me.Points.Count > BinaryResources.GetInt(0) Then
                    For i = BinaryResources.GetInt(1) To Me.Points.Count - BinaryResources.GetInt(0)
                        Me.Xmax = Math.Max(Me.Xmax, Me.Points(i).X)
                        Me.yMax = Math.Max(Me.yMax, Me.Points(i).Y)

                        Me.xMin = Math.Min(Me.xMin, Me.Points(i).X)
                        Me.yMin = Math.Min(Me.yMin, Me.Points(i).Y)
                    Next
                End If

            End If

        End Sub


        ''' <summary>
        ''' Fills SoilIndex with one entry per stage up to Nstages: the resolved soil index where
        ''' the flag is set and -1 elsewhere. IsActive is indexed directly, so it must cover every
        ''' stage in the range.
        ''' </summary>
        Public Sub SetSoilIndexesForAllStages(ByRef Nstages As Integer)

            Me.SoilIndex.Clear()
            Dim i As Integer, Z As Double
            For i = BinaryResources.GetInt(1) To Nstages
                If Me.IsActive(i) Then
                    Me.SoilIndex.Add(Me.GetSoilIndexAtStage(i, Z))
                Else
                    Me.SoilIndex.Add(-1)
                End If
            Next


        End Sub
        ''' <summary>
        ''' Writes the zones inside one element named Name, giving each an ID from a counter that
        ''' starts at -1 and advances once per zone, so IDs follow list order.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef Name As String, ByRef z As List(Of SoilZone))
            w.WriteStartElement(Name)
            w.WriteStartAttribute(TextDecoder.Decode("", 58747), TextDecoder.Decode("", 59923))
            Dim i As Integer
            i = -1
            For Each Z1 In z

                i += BinaryResources.GetInt(0)
                Call Z1.WriteToXML(w, i)
            Next

            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Creates the list when it is Nothing, then appends a zone for each matching child;
        ''' existing entries stay, so reading into a filled list adds to it.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef x1 As Xml.XmlNodeList, ByRef z As List(Of SoilZone))

            If z Is Nothing Then z = New List(Of SoilZone)

            For Each b As Xml.XmlNode In x1
                Select Case b.LocalName
                    Case TextDecoder.Decode("", 57631)
                        Dim Z1 As New SoilZone
                        ' ReadXML recomputes the bounds from the loaded points.
                        Z1.ReadXML(b.ChildNodes)

                        z.Add(Z1)

                End Select
            Next

        End Sub
        ''' <summary>
        ''' Writes every persisted field, including the derived bounds; values become text through
        ''' Visual Basic's implicit conversion, which ReadXML reverses.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 62966))
            w.WriteStartAttribute(TextDecoder.Decode("", 62203), ID)

            w.WriteElementString(TextDecoder.Decode("", 57545), Me.Name)


            Call XmlStore.WriteDpointListToXML(w, Me.Points, TextDecoder.Decode("", 60133), TextDecoder.Decode("", 62897))
            Call XmlStore.WriteBooleanListToXML(w, TextDecoder.Decode("", 57585), Me.IsActive, TextDecoder.Decode("", 62897))

            w.WriteElementString(TextDecoder.Decode("", 60449), Me.xMin)
            w.WriteElementString(TextDecoder.Decode("", 63298), Me.Xmax)
            w.WriteElementString(TextDecoder.Decode("", 63483), Me.yMin)
            w.WriteElementString(TextDecoder.Decode("", 63013), Me.yMax)

            Call XmlStore.WriteIntegerListToXML(w, TextDecoder.Decode("", 62813), Me.SoilIndex, TextDecoder.Decode("", 62897))

            Call StageProperty.WriteXMLlist(w, Me.StageProperties, TextDecoder.Decode("", 59572))
            w.WriteElementString(TextDecoder.Decode("", 61568), Me.MeshDensity)
            w.WriteElementString(TextDecoder.Decode("", 59186), Me.UseCustomFEmesh)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Sets fields by child element name and ignores unknown ones; numeric and Boolean text is
        ''' converted implicitly, so a malformed value throws. Points and flags are read by XmlStore
        ''' into the existing lists, while StageProperty.ReadList clears and refills the stage
        ''' properties.
        ''' </summary>
        Public Sub ReadXML(ByRef x1 As Xml.XmlNodeList)

            For Each b As Xml.XmlNode In x1

                Select Case b.LocalName
                    Case TextDecoder.Decode("", 63467)
                        Me.Name = b.InnerText
                    Case TextDecoder.Decode("", 61770)
                        XmlStore.ReadDpointListFromXML(b, Me.Points)
                    Case TextDecoder.Decode("", 57961)
                        XmlStore.ReadBooleanListFromXML(b, Me.IsActive)
                    Case TextDecoder.Decode("", 62817)
                        Me.xMin = b.InnerText
                    Case TextDecoder.Decode("", 59149)
                        Me.Xmax = b.InnerText
                    Case TextDecoder.Decode("", 62450)
                        Me.yMin = b.InnerText
                    Case TextDecoder.Decode("", 59082)
                        Me.yMax = b.InnerText
                    Case TextDecoder.Decode("", 61046)
                        Call StageProperty.ReadList(b.ChildNodes, StageProperties)
                    Case TextDecoder.Decode("", 61717)
                        XmlStore.ReadIntegerListFromXML(b, Me.SoilIndex)
                    Case TextDecoder.Decode("", 59942)
                        Me.MeshDensity = b.InnerText
                    Case TextDecoder.Decode("", 60218)
                        Me.UseCustomFEmesh = b.InnerText
                End Select

            Next

            ' Bounds read from the file are overwritten by values computed from the loaded points
            ' whenever there are enough of them.
            Call SetMinMaxXY()
        End Sub


        ''' <summary>
        ''' Returns the indices, in list order, of zones whose Mesh detects xxx at iStage; Mesh is
        ''' only set by Draw, so zones must have been drawn first. An empty list, or a hit count not
        ''' above the threshold, gives Nothing.
        ''' </summary>
        Public Shared Function ReturnDetectedList(ByRef xxx As Integer, ByRef iStage As Integer, ByRef PTZ As List(Of SoilZone)) As List(Of Integer)
            Dim i As Integer

            If PTZ.Count = 0 Then
                Return Nothing
            End If

            Dim temp1Detects As New List(Of Integer)

            i = -1
            For Each pt1 In PTZ
                i += BinaryResources.GetInt(0)
                If pt1.Mesh.IsDetected(xxx, iStage) Then
                    temp1Detects.Add(i)
                End If
            Next

            If temp1Detects.Count > BinaryResources.GetInt(1) Then
                Return temp1Detects
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Lets every zone rewrite the boring in list order; each zone sees the layers already
        ''' changed by earlier ones, so the order of PTZ decides the result where zones overlap.
        ''' </summary>
        Public Shared Sub AdjustBoringForZones(ByRef B As BoringHelpers.Boring, ByRef Stage As Integer, ByRef Xat As Double,
                                               ByRef ocrs As List(Of EarthPressure.SoilLayer2), ByRef PTZ As List(Of SoilZone))


            For Each p1 In PTZ
                Call p1.ModifyBoring(B, Stage, Xat, ocrs)
            Next

        End Sub
        ''' <summary>
        ''' Splices this zone's soil into boring B along the vertical line at Xat: the crossings of
        ''' that line with the outline become bands, and for each band a layer with the zone's soil
        ''' index, OCR and Ko is inserted or written over the layers it covers, after which the soil
        ''' that was there resumes below the band.
        ''' </summary>
        Public Sub ModifyBoring(ByRef B As BoringHelpers.Boring, ByRef Stage As Integer, ByRef Xat As Double,
                                ByRef ocrs As List(Of EarthPressure.SoilLayer2))

            Try

                Dim ocr As Double

                ' Quick exits: the zone is inactive at this stage, has too few points to enclose
                ' an area, or Xat lies outside its X bounds.
                If Not Me.GetActiveState(Stage) Then Exit Sub

                If Me.Points.Count <= BinaryResources.GetInt(3) Then
                    Exit Sub
                End If

                If Xat < Me.xMin Or Xat > Me.Xmax Then Exit Sub


                Dim ySects() As Double

                ' ySects receives the Y values where the vertical line at Xat crosses the closed
                ' outline; no crossing leaves nothing to splice.
                If Not GeometryHelpers.Inter_ClosedPath_MultiYatX(Me.Points, ySects, Xat, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0) Then
                    Exit Sub
                End If


                ' Resolved once per call, so every band this zone produces gets the same soil, OCR
                ' and Ko.
                Dim SoilIndex As Integer = Me.GetSoilIndexAtStage(Stage, ocr)

                ' Sorting and removing duplicates turn the crossings into ordered band edges; a
                ' vertex lying exactly on the line would otherwise add a repeated Y.
                Call GeometryHelpers.Array_Sort(ySects, BinaryResources.GetInt(0) <> 0)
                Call GeometryHelpers.Array_removeDuplicate(ySects)

                ' A single remaining crossing cannot bound a band.
                If ySects.GetUpperBound(BinaryResources.GetInt(1)) = 0 Then
                    Exit Sub
                End If

                Dim NY As Integer = ySects.GetUpperBound(BinaryResources.GetInt(1))

                'ensure that SYNU is not even.
                If GeometryHelpers.IsEven(NY) Then
                    ' Dropping one entry near the end lets the remaining edges split into whole
                    ' bands.
                    Call GeometryHelpers.Array_RemoveItem(ySects, NY - BinaryResources.GetInt(0))
                End If

                Dim EL As Double = B.Layers(BinaryResources.GetInt(1)).EL
                Dim j As Integer

                Dim i1 As Integer
                Dim i2 As Integer
                Dim l1 As BoringHelpers.SoilLayer
                Dim l2 As Integer
                ' Each pass handles one band bounded by ySects(i) and ySects(i + GetInt(0)); i1
                ' and i2 are the boring layers that hold its upper and lower edges.
                For i = BinaryResources.GetInt(1) To ySects.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(3)
                    i1 = SurfaceLineModule.LayerIndexAtEL(B, ySects(i))
                    i2 = SurfaceLineModule.LayerIndexAtEL(B, ySects(i + BinaryResources.GetInt(0)))

                    ' The upper edge has no layer index at or above the threshold: the zone layer
                    ' is inserted at position GetInt(0) and the layers after it are trimmed
                    ' according to where the lower edge falls.
                    If i1 < BinaryResources.GetInt(0) Then

                        l1 = New BoringHelpers.SoilLayer
                        l1.EL = ySects(i)
                        ' OCR is kept at or above the same default a new StageProperty uses, while
                        ' Ko comes from the soil entry ocrs(SoilIndex) with the unclamped ocr; a
                        ' SoilIndex of -1 fails here and ends in the message box.
                        l1.OCR = Math.Max(ocr, BinaryResources.GetDouble(9))
                        l1.SoilTypeIndex = SoilIndex
                        l1.Ko = EarthPressure.Ko_nOCR(ocrs(SoilIndex), ocr)

                        Call B.Layers.Insert(BinaryResources.GetInt(0), l1)

                        Select Case i2
                            Case Is < BinaryResources.GetInt(0)
                                B.Layers(BinaryResources.GetInt(3)).EL = ySects(i + BinaryResources.GetInt(0))

                            ' When the lower edge falls in the last layer, the layers in between
                            ' are removed walking backward so positions still to visit do not
                            ' shift, and the remaining last layer's EL becomes the lower edge.
                            Case Is = B.Layers.Count() - BinaryResources.GetInt(0)
                                For j = B.Layers.Count() - BinaryResources.GetInt(3) To BinaryResources.GetInt(3) Step -1
                                    B.Layers.RemoveAt(j)
                                Next
                                Dim lastindex = B.Layers.Count - BinaryResources.GetInt(0)
                                B.Layers(lastindex).EL = ySects(i + BinaryResources.GetInt(0))
                            Case Else
                                'this should never occur!!!!. Hence ysect has more sections than boring...?
                                i2 += BinaryResources.GetInt(0)
                                'first set current el to 
                                B.Layers(i2).EL = ySects(i + BinaryResources.GetInt(0))

                                ' After layer i2's EL moves to the lower edge, the layers between
                                ' it and the inserted zone layer are removed walking backward.
                                For j = i2 - BinaryResources.GetInt(0) To BinaryResources.GetInt(3) Step -1
                                    B.Layers.RemoveAt(j)
                                Next

                        End Select
                    Else
                        ' Both edges fall in layer i1: the zone layer l1 starts at the upper edge
                        ' and l1b, which takes layer i1's properties, restarts that soil at the
                        ' lower edge; a sand layer with EL 10 and a band from 8 to 5 leave sand
                        ' with EL 10, the zone with EL 8 and sand again with EL 5.
                        If i1 = i2 Then
                            'we are within one layer
                            l1 = New BoringHelpers.SoilLayer
                            l1.EL = ySects(i)
                            l1.OCR = Math.Max(ocr, BinaryResources.GetDouble(9))
                            l1.SoilTypeIndex = SoilIndex
                            l1.Ko = EarthPressure.Ko_nOCR(ocrs(SoilIndex), ocr)

                            Dim l1b As New BoringHelpers.SoilLayer
                            B.Layers(i1).Copy(l1b)
                            l1b.EL = ySects(i + BinaryResources.GetInt(0))

                            ' If the upper edge lies below layer i1's EL that layer keeps its top
                            ' and the zone layer goes after it; otherwise the zone overwrites
                            ' layer i1 in place, and l2 is set to account for whether an insert
                            ' happened.
                            If ySects(i) < B.Layers(i1).EL Then
                                Call B.Layers.Insert(i1 + BinaryResources.GetInt(0), l1)
                                l2 = i1 + BinaryResources.GetInt(3)
                            Else
                                Call l1.Copy(B.Layers(i1))
                                l2 = i1 + BinaryResources.GetInt(0)
                            End If

                            Call B.Layers.Insert(l2, l1b)

                        Else
                            'for i1
                            Dim l1b As New BoringHelpers.SoilLayer
                            Dim index3 As Integer

                            l1 = New BoringHelpers.SoilLayer
                            l1.EL = ySects(i)
                            l1.OCR = Math.Max(ocr, BinaryResources.GetDouble(9))
                            l1.SoilTypeIndex = SoilIndex
                            l1.Ko = EarthPressure.Ko_nOCR(ocrs(SoilIndex), ocr)


                            ' The edges fall in different layers: l1b takes the properties of
                            ' layer i2 so that soil resumes below the band, and index3 tracks that
                            ' layer's position as inserts shift it.
                            B.Layers(i2).Copy(l1b)
                            l1b.EL = ySects(i + BinaryResources.GetInt(0))

                            index3 = i2
                            ' Same insert-or-overwrite choice for the upper edge as in the
                            ' single-layer case; an insert moves layer i2 along, so index3 is
                            ' advanced with it.
                            If ySects(i) < B.Layers(i1).EL Then
                                Call B.Layers.Insert(i1 + BinaryResources.GetInt(0), l1)
                                l2 = i2 + BinaryResources.GetInt(0)
                                index3 += BinaryResources.GetInt(0)
                            Else
                                Call l1.Copy(B.Layers(i1))
                                l2 = i2

                            End If
                            ' The lower-edge copy is inserted when the upper edge lies below layer
                            ' index3's EL, otherwise it overwrites that layer.
                            If ySects(i) < B.Layers(index3).EL Then
                                Call B.Layers.Insert(index3, l1b)
                            Else
                                Call l1b.Copy(B.Layers(index3))
                            End If

                            ' Walking backward from index3 to i1 keeps earlier positions valid
                            ' while removing every layer whose EL lies strictly inside the band;
                            ' the test treats ySects(i) as the upper edge, and layers whose EL
                            ' equals an edge are kept.
                            For j = index3 - BinaryResources.GetInt(0) To i1 Step -1
                                If B.Layers(j).EL > ySects(i + BinaryResources.GetInt(0)) And B.Layers(j).EL < ySects(i) Then
                                    Call B.Layers.RemoveAt(j)
                                End If
                            Next

                        End If
                    End If
                Next
            Catch ex As Exception
                ' The exception text is shown to the user and the method returns; layers changed
                ' before the error stay changed.
                Call MsgBox(ex.ToString())
            End Try

        End Sub
        ''' <summary>
        ''' Reports whether the vertical line at X1 crosses the outline, returning the fixed default
        ''' flag outside the X bounds or when the intersection throws.
        ''' </summary>
        Public Function IsIntersected(ByRef X1 As Double) As Boolean
            Try


                Dim ysects() As Double
                If X1 < Me.xMin Or X1 > Me.Xmax Then Return BinaryResources.GetInt(1) <> 0
                Return GeometryHelpers.Inter_ClosedPath_MultiYatX(Me.Points, ysects, X1, BinaryResources.GetInt(1) <> 0)

            Catch ex As Exception
                Return BinaryResources.GetInt(1) <> 0
            End Try
        End Function

        ''' <summary>
        ''' Delegates the point-in-polygon test on the stored outline to GeometryHelpers.
        ''' </summary>
        Public Function PointIsWithin(ByRef X1 As Double, ByRef Y1 As Double) As Boolean
            Return GeometryHelpers.PointInPolygon(Me.Points, X1, Y1)
        End Function

        ''' <summary>
        ''' Returns the indices, in list order, of zones active at iStage that contain (X1, Y1); a
        ''' Nothing or empty list gives Nothing, otherwise the returned list may be empty.
        ''' </summary>
        Public Shared Function ReturnSoilRegionListAtPoints(ByRef X1 As Double, ByRef Y1 As Double, ByRef z As List(Of SoilZone),
                                                             ByRef iStage As Integer) As List(Of Integer)

            Dim i As Integer

            If z Is Nothing Then Return Nothing

            If z.Count = 0 Then Return Nothing


            Dim temoList As New List(Of Integer)

            For i = BinaryResources.GetInt(1) To z.Count - BinaryResources.GetInt(0)

                ' IsActive is indexed directly here rather than through GetActiveState, so iStage
                ' must be within every zone's flag list.
                If z(i).IsActive(iStage) Then
                    If z(i).PointIsWithin(X1, Y1) Then
                        temoList.Add(i)
                    End If
                End If


            Next

            Return temoList

        End Function

        ''' <summary>
        ''' Collects every point whose Y equals Y after rounding both to the same fixed number of
        ''' decimals, so elevations that differ only past that precision count as equal.
        ''' </summary>
        Public Function FindPointIndexAtY(ByRef Y As Double) As List(Of Integer)

            Dim temList As New List(Of Integer)

            Dim NP As Integer
            Dim ii As Integer


            NP = Me.Points.Count - BinaryResources.GetInt(0)
            For ii = BinaryResources.GetInt(1) To NP
                If Math.Round(Me.Points(ii).Y, BinaryResources.GetInt(2)) = Math.Round(Y, BinaryResources.GetInt(2)) Then
                    temList.Add(ii)
                End If

            Next

            Return temList
        End Function

        ''' <summary>
        ''' Removes each point that matches its predecessor within a fixed tolerance; the first and
        ''' last points are not compared with each other, which FixMatchingPointsEndStart covers.
        ''' </summary>
        Public Sub RemoveDuplicateConsecutivePoints()
            Dim iii As Integer
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.Count < BinaryResources.GetInt(2) Then Exit Sub

            ' Walking backward means a removal only shifts points that were already checked.
            For iii = Me.Points.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1

                If GeometryHelpers.PointsMatch(Me.Points(iii), Me.Points(iii - BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                    Me.Points.RemoveAt(iii)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Keeps the outline after its peak at least elevationOffset below the outline before it:
        ''' the points are split at the peak, each later point is compared with the earlier part's
        ''' elevation at its X and lowered to reference − offset when higher, and the outline is
        ''' rebuilt. With reference 8 and offset 1, a point at 7.5 drops to 7 while one at 6 stays.
        ''' At least one point is needed.
        ''' </summary>
        Public Sub FixOffsetLineCrossing(ByVal elevationOffset As Double)
            ' Step 1: Find the highest Y point
            Dim highestIndex As Integer = BinaryResources.GetInt(1)
            ' Ties keep the earliest peak, since only a strictly greater Y replaces it.
            Dim highestY As Double = Me.Points(BinaryResources.GetInt(1)).Y

            For i As Integer = BinaryResources.GetInt(0) To Me.Points.Count - BinaryResources.GetInt(0)
                If Me.Points(i).Y > highestY Then
                    highestY = Me.Points(i).Y
                    highestIndex = i
                End If
            Next

            ' Step 2: Divide the points into two lists
            Dim leftList As New List(Of GraphDrawing2.DataPoint)
            Dim rightList As New List(Of GraphDrawing2.DataPoint)

            ' The peak goes into both lists, ending the left part and starting the right part.
            For i As Integer = BinaryResources.GetInt(1) To highestIndex
                leftList.Add(Me.Points(i))
            Next

            For i As Integer = highestIndex To Me.Points.Count - BinaryResources.GetInt(0)
                rightList.Add(Me.Points(i))
            Next

            ' Step 3: For each point in rightList, interpolate the elevation reference
            For i As Integer = BinaryResources.GetInt(1) To rightList.Count - BinaryResources.GetInt(0)
                Dim currentPoint As GraphDrawing2.DataPoint = rightList(i)

                ' Find the segment on the left list to interpolate the elevation
                Dim referenceElevation As Double = GetReferenceElevation(currentPoint.X, leftList)

                ' Compare the current point's Y with reference elevation
                If currentPoint.Y > referenceElevation - elevationOffset Then
                    ' Set the point's Y to reference elevation - offset
                    rightList(i) = New GraphDrawing2.DataPoint With {.X = currentPoint.X, .Y = referenceElevation - elevationOffset}
                End If
            Next

            ' Step 4: Reassemble the points with the updated right list
            Me.Points.Clear()
            Me.Points.AddRange(leftList)
            For i As Integer = BinaryResources.GetInt(0) To rightList.Count - BinaryResources.GetInt(0)
                Me.Points.Add(rightList(i))
            Next
        End Sub

        ''' <summary>
        ''' Linearly interpolates the left part's elevation at x on the first segment whose X range
        ''' contains x; p1 = (0, 10), p2 = (4, 2) and x = 1 give t = 0.25 and an elevation of 8.
        ''' Where the left part doubles back in X, the earliest covering segment is used.
        ''' </summary>
        Private Function GetReferenceElevation(ByVal x As Double, ByVal leftList As List(Of GraphDrawing2.DataPoint)) As Double
            ' Find the segment on the left list to interpolate the elevation at X
            For i As Integer = BinaryResources.GetInt(1) To leftList.Count - BinaryResources.GetInt(3)
                Dim p1 As GraphDrawing2.DataPoint = leftList(i)
                Dim p2 As GraphDrawing2.DataPoint = leftList(i + BinaryResources.GetInt(0))

                If x >= Math.Min(p1.X, p2.X) AndAlso x <= Math.Max(p1.X, p2.X) Then
                    ' Interpolate the elevation
                    If Math.Abs(p2.X - p1.X) < BinaryResources.GetDouble(426) Then
                        ' Handle vertical segments by averaging the Y values
                        Return (p1.Y + p2.Y) / BinaryResources.GetDouble(11)
                    Else
                        Dim t As Double = (x - p1.X) / (p2.X - p1.X)
                        Return p1.Y + t * (p2.Y - p1.Y)
                    End If
                End If
            Next

            ' If no segment contains X, return the Y of the closest endpoint
            If x < leftList(BinaryResources.GetInt(1)).X Then
                Return leftList(BinaryResources.GetInt(1)).Y
            Else
                Return leftList(leftList.Count - BinaryResources.GetInt(0)).Y
            End If
        End Function
        ''' <summary>
        ''' Drops the last point when it matches the first within a fixed tolerance, since Draw
        ''' closes its figures itself; outlines at or below the size threshold are left alone.
        ''' </summary>
        Public Sub FixMatchingPointsEndStart()
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.Count <= BinaryResources.GetInt(3) Then Exit Sub

            Dim LastIndex As Integer
            LastIndex = Me.Points.Count - BinaryResources.GetInt(0)

            If GeometryHelpers.PointsMatch(Me.Points(BinaryResources.GetInt(1)), Me.Points(LastIndex), BinaryResources.GetInt(15)) Then
                Me.Points.RemoveAt(LastIndex)
            End If

        End Sub
        ''' <summary>
        ''' Applies FixMatchingPointsEndStart to every zone that is not Nothing; a Nothing list is
        ''' ignored.
        ''' </summary>
        Public Shared Sub FixMatchingPoints(ByRef z As List(Of SoilZone))
            If z Is Nothing Then Exit Sub


            For Each z1 In z
                If Not z1 Is Nothing Then

                    Call z1.FixMatchingPointsEndStart()

                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' One stage-keyed assignment: from MyStage on, the owning zone or boring uses SoilIndex as its
    ''' soil and OCR as its OCR value, as resolved by GetSoilIndexAtStage.
    ''' </summary>
    Public Class StageProperty
        Public MyStage As Integer
        Public SoilIndex As Integer = BinaryResources.GetInt(0)
        ''' <summary>
        ''' The same default that GetSoilIndexAtStage returns when no entry applies and that
        ''' ModifyBoring uses as the lower limit for OCR.
        ''' </summary>
        Public OCR As Double = BinaryResources.GetDouble(9)

        ''' <summary>
        ''' Copies all three fields into a new instance, so clones can be renumbered by DeleteStage
        ''' and InsertStage without affecting the original.
        ''' </summary>
        Public Function Clone() As StageProperty
            Return New StageProperty With {.MyStage = Me.MyStage, .SoilIndex = Me.SoilIndex, .OCR = Me.OCR}
        End Function

        ''' <summary>
        ''' Writes each entry inside an element named Name with a sequential ID from a counter that
        ''' starts at -1, so IDs follow list order.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef P As List(Of StageProperty), ByRef Name As String)
            w.WriteStartElement(Name)
            w.WriteStartAttribute(TextDecoder.Decode("", 59969), TextDecoder.Decode("", 63556))
            Dim i As Integer
            i = -1
            For Each P1 In P
                i += BinaryResources.GetInt(0)
                Call P1.WriteToXML(w, i)
            Next

            w.WriteEndElement()
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 59577))
            w.WriteStartAttribute(TextDecoder.Decode("", 63240), ID)

            w.WriteElementString(TextDecoder.Decode("", 62714), Me.MyStage)
            w.WriteElementString(TextDecoder.Decode("", 59142), Me.SoilIndex)
            w.WriteElementString(TextDecoder.Decode("", 58629), Me.OCR)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears P before reading, so the loaded entries replace the current ones instead of
        ''' adding to them.
        ''' </summary>
        Public Shared Sub ReadList(ByRef x1 As Xml.XmlNodeList, ByRef P As List(Of StageProperty))
            P.Clear()

            For Each b As Xml.XmlNode In x1
                Select Case b.LocalName
                    Case TextDecoder.Decode("", 61011)
                        Dim P1 As New StageProperty
                        P1.ReadXML(b.ChildNodes)
                        P.Add(P1)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Fields missing from the XML keep their constructor defaults; text is converted
        ''' implicitly, so a non-numeric value throws.
        ''' </summary>
        Public Sub ReadXML(ByRef x1 As Xml.XmlNodeList)
            For Each b As Xml.XmlNode In x1
                Select Case b.LocalName
                    Case TextDecoder.Decode("", 61084)
                        Me.MyStage = b.InnerText
                    Case TextDecoder.Decode("", 62858)
                        Me.SoilIndex = b.InnerText
                    Case TextDecoder.Decode("", 58359)
                        Me.OCR = b.InnerText
                End Select
            Next
        End Sub
    End Class

End Module
