Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Friend Module BuildingDamageAnalysis
    Partial Public Class Building

        ''' <summary>
        ''' Returns Nothing when there are zero or one buildings, otherwise a list (possibly empty)
        ''' of the later index j of every pair whose AveLocation X and Y match after rounding to
        ''' whole units. System.Math.Round rounds midpoints to even, so (10.4, 5.6) and (9.6, 6.4)
        ''' both become (10, 6) and match. An index appears once for each earlier building it
        ''' matches.
        ''' </summary>
        Public Shared Function DuplicateStructures(ByRef buildings As List(Of Building)) As List(Of Integer)
            If buildings.Count <= 1 Then Return Nothing
            Dim result As New List(Of Integer)
            Dim i, j As Integer

            For i = 0 To buildings.Count - 2
                For j = i + 1 To buildings.Count - 1
                    If Round(buildings(i).AveLocation.X, 0) = Round(buildings(j).AveLocation.X, 0) And Round(buildings(i).AveLocation.Y, 0) = Round(buildings(j).AveLocation.Y, 0) Then
                        result.Add(j)
                    End If
                Next
            Next
            Return result
        End Function
        ''' <summary>
        ''' Collects the index of every building whose footprint, taken as a circle of its Radius
        ''' around AveLocation, comes within distance of the point. Example: Radius 5, distance 2,
        ''' and Node_DistancePlan giving 6 puts the building in the list, because 6 &lt;= 7.
        ''' </summary>
        Public Shared Function ListOfStructuresNearPoint(ByRef buildings As List(Of Building), ByRef point As NodeTools.Node, ByRef distance As Double) As List(Of Integer)
            Dim ii As Integer
            Dim result As New List(Of Integer)

            For ii = 0 To buildings.Count - 1
                If GeometryHelpers.Node_DistancePlan(buildings(ii).AveLocation, point) <= buildings(ii).Radius + distance Then
                    result.Add(ii)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Only standard triangles (TYPE 0) that already carry a surcharge outline are tested. The
        ''' test runs both ways: any polyline vertex inside the triangle's outline, or any outline
        ''' corner contained by the polyline, returns True. With no triangles, or none that qualify,
        ''' the result is False.
        ''' </summary>
        Public Function StructureIntersectsPolygon(ByRef polyline As HelixPile.ObbeNia.sPolylineType) As Boolean
            For Each s As Triangle In Me.Triangles
                If s.TYPE = 0 Then
                    'check that any of the vertices of the polyline are within the triangle
                    If s.Surcharge IsNot Nothing AndAlso s.Surcharge.X IsNot Nothing Then
                        For Each v As HelixPile.ObbeNia.sVertexType In polyline.vertex
                            If s.PointIsWithin(New SlabReinforcement.SlabPoint With {.X = v.X, .Y = v.Y}) Then
                                Return True
                            End If
                        Next
                        ' Each corner pairs X(i) with Y(i), so the Y array must be at least as
                        ' long as X. Corners are passed with Z = 0 because only the plan position
                        ' matters here.
                        For i As Integer = 0 To s.Surcharge.X.GetUpperBound(0)
                            If polyline.containsVertex(New HelixPile.ObbeNia.sVertexType(s.Surcharge.X(i), s.Surcharge.Y(i), 0)) Then
                                Return True
                            End If
                        Next
                    End If
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Every wall's footing must lie inside the four limits. The first one outside returns
        ''' False, and a building with no walls counts as within.
        ''' </summary>
        Public Function IsWithinBoxLimits(ByRef limit1 As Double, ByRef limit2 As Double, ByRef limit3 As Double, ByRef limit4 As Double) As Boolean

            For Each w As Wall2 In Me.Walls
                If w.Foot.IsWithinBoxLimits(limit1, limit2, limit3, limit4) = False Then Return False
            Next
            Return True
        End Function
        ''' <summary>
        ''' Uses no instance state: s1 "B2" and iWall 3 give "FEM3DB2.3".
        ''' </summary>
        Public Function ReturnFEM3DwallFootingID(ByRef s1 As String, ByRef iWall As Integer) As String
            Return "FEM3D" & s1 & "." & iWall
        End Function
        ''' <summary>
        ''' Like DuplicateStructures, but it lists every other index whose rounded location equals
        ''' that of buildings(index), whether it comes before or after. The result is in ascending
        ''' order because the loop runs upward. Nothing is returned for lists of zero or one
        ''' building.
        ''' </summary>
        Public Shared Function ListOfDuplicateStructures(ByRef index As Integer, ByRef buildings As List(Of Building)) As List(Of Integer)
            If buildings.Count <= 1 Then Return Nothing
            Dim i As Integer
            Dim result As New List(Of Integer)

            For i = 0 To buildings.Count - 1
                If Not index = i Then
                    If Round(buildings(index).AveLocation.X, 0) = Round(buildings(i).AveLocation.X, 0) And Round(buildings(index).AveLocation.Y, 0) = Round(buildings(i).AveLocation.Y, 0) Then
                        result.Add(i)
                    End If
                End If

            Next
            Return result
        End Function
        ''' <summary>
        ''' Removes location duplicates in place and returns how many were removed. Scanning from
        ''' the end, the first building that has duplicates keeps its place, and all of its matches
        ''' are deleted. Example: five buildings with indexes 0, 2 and 4 at rounded (0,0); at i = 4
        ''' the list [0,2] is found, 2 and then 0 are removed, count becomes 2, and the survivor is
        ''' the former index 4.
        ''' </summary>
        Public Shared Function RemoveDuplicateStructures(ByRef buildings As List(Of Building)) As Integer
            Dim i As Integer
            Dim count As Integer = 0
            Dim duplicates As List(Of Integer)
TryAgain:
            ' A null or empty list returns the running count, which is 0 on the first pass.
            If buildings Is Nothing Then Return count
            If buildings.Count = 0 Then Return count
            For i = buildings.Count - 1 To 0 Step -1
                duplicates = ListOfDuplicateStructures(i, buildings)
                If duplicates IsNot Nothing Then
                    If duplicates.Count > 0 Then

                        count += duplicates.Count
                        ' Removing from the highest index down keeps the positions still waiting
                        ' to be removed valid.
                        duplicates.Sort()
                        For k As Integer = duplicates.Count - 1 To 0 Step -1
                            buildings.RemoveAt(duplicates(k))
                        Next
                        ' The list has shrunk and the loop index may be stale or out of range, so
                        ' the scan restarts from the end. The loop stops only when no building has
                        ' a duplicate left.
                        GoTo TryAgain
                    End If
                End If

            Next
            Return count
        End Function

    End Class
    ''' <summary>
    ''' A triangle refers to its corners by index (N1, N2, N3) into a node list that each geometric
    ''' method receives. It can carry a uniform surcharge whose X/Y outline is the triangle in plan.
    ''' </summary>
    Public Class Triangle
        Public N1 As Integer
        Public N2 As Integer
        Public N3 As Integer
        Public Width As Double
        Public Height As Double
        Public Depth As Double
        ''' <summary>
        ''' Corner stresses; SetUniformAreaSurcharge averages these into the surcharge load.
        ''' </summary>
        Public Stress1 As Double
        Public Stress2 As Double
        Public Stress3 As Double
        Public Weight As Double
        Public Cohesion As Double
        Public Friction As Double
        Public Centroid As NodeTools.Node = New NodeTools.Node(False)
        ''' <summary>
        ''' Only TYPE 0 (TypeStandard) triangles are considered by StructureIntersectsPolygon and
        ''' ReturnListOfMatchingBaseTriangles.
        ''' </summary>
        Public [TYPE] As Integer
        Public Const TypeStandard As Integer = 0
        Public Const TypeSpecial As Integer = 1
        ''' <summary>
        ''' Remains Nothing until SetUniformAreaSurcharge runs; PointIsWithin and
        ''' SetUniformAreaSurchargeColorFromMaxLimit read it without a null check.
        ''' </summary>
        Public Surcharge As UniformSurchargeTools.UniformSurcharge

        ''' <summary>
        ''' Builds a new list holding the CloneBasic of each triangle, in the same order.
        ''' </summary>
        Public Shared Function CloneBasic(ByRef triangles As List(Of Triangle)) As List(Of Triangle)
            Dim li As New List(Of Triangle)
            For Each s As Triangle In triangles
                li.Add(s.CloneBasic)
            Next
            Return li
        End Function

        ''' <summary>
        ''' Copies only the node indexes, TYPE and centroid coordinates. Dimensions, stresses, soil
        ''' values and Surcharge stay at their defaults. The centroid is passed to Copy_Node3D along
        ''' with the clone's own Centroid node, instead of being assigned by reference.
        ''' </summary>
        Public Function CloneBasic() As Triangle
            Dim s As New Triangle
            s.N1 = N1
            s.N2 = N2
            s.N3 = N3
            s.TYPE = TYPE
            GeometryHelpers.Copy_Node3D(Me.Centroid, s.Centroid)
            Return s
        End Function

        ''' <summary>
        ''' Width, Height and Depth are scaled by the length factor and the three stresses by
        ''' u1.SectionModulus. Weight, Cohesion, Friction and Centroid are left unchanged, and the
        ''' surcharge converts itself when present.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u1 As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            Me.Width *= u1.L
            Me.Height *= u1.L
            Me.Depth *= u1.L

            Me.Stress1 *= u1.SectionModulus
            Me.Stress2 *= u1.SectionModulus
            Me.Stress3 *= u1.SectionModulus
            If Me.Surcharge IsNot Nothing Then
                Me.Surcharge.ModifyUnits(u1, DoRound)
            End If

        End Sub
        ''' <summary>
        ''' Checks only for repeated node indexes; three distinct nodes at the same position still
        ''' pass.
        ''' </summary>
        Public Function IsDegenerate() As Boolean
            Return N1 = N2 Or N2 = N3 Or N3 = N1
        End Function
        ''' <summary>
        ''' Counts how many of the other triangle's node indexes appear among this one's. Exactly
        ''' two means one shared edge. An identical triangle (3) or a single shared corner (1)
        ''' returns False.
        ''' </summary>
        Public Function IsConnectedTo(ByRef other As Triangle) As Boolean
            Dim i As Integer = 0
            Dim li As New List(Of Integer)({N1, N2, N3})
            If li.Contains(other.N1) Then
                i += 1

            End If
            If li.Contains(other.N2) Then
                i += 1

            End If
            If li.Contains(other.N3) Then
                i += 1

            End If
            If i = 2 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Compares only the magnitudes of the centroid X and Y. With the default Tol of 0.05,
        ''' centroids (1.00, 2.00) and (-1.03, 2.04) match, since they differ by 0.03 and 0.04.
        ''' </summary>
        Public Function OrientationMatchesXY(ByRef other As Triangle, Optional ByRef Tol As Double = 0.05) As Boolean

            If Abs(Abs(other.Centroid.X) - Abs(Me.Centroid.X)) > Tol Then Return False
            If Abs(Abs(other.Centroid.Y) - Abs(Me.Centroid.Y)) > Tol Then Return False
            Return True

        End Function

        ''' <summary>
        ''' Lowest Z among the three corner nodes.
        ''' </summary>
        Public Function BaseElevation(ByRef nodes As List(Of NodeTools.Node)) As Double
            BaseElevation = System.Math.Min(System.Math.Min(nodes(N1).Z, nodes(N2).Z), nodes(N3).Z)
        End Function
        ''' <summary>
        ''' Highest Z among the three corner nodes.
        ''' </summary>
        Public Function TopElevation(ByRef nodes As List(Of NodeTools.Node)) As Double
            TopElevation = System.Math.Max(System.Math.Max(nodes(N1).Z, nodes(N2).Z), nodes(N3).Z)
        End Function
        Public Sub SetUniformAreaSurcharge(ByRef nodes As List(Of NodeTools.Node), ByRef base As Double)
            ' Example: stresses 30000, 33000 and 36000 sum to 99000, giving q = 99000 / 3000 = 33.
            Dim q As Double = (Me.Stress1 + Me.Stress2 + Me.Stress3) / 3000 'in KN/m2 
            ' Replaces any surcharge already on the triangle.
            Me.Surcharge = New UniformSurchargeTools.UniformSurcharge
            ' Three outline corners (indexes 0..2), one for each node.
            ReDim Me.Surcharge.X(2), Me.Surcharge.Y(2)
            ' A single load case: one active flag, one load value and one base elevation.
            ReDim Me.Surcharge.IsActive(0), Me.Surcharge.LoadValues(0), Me.Surcharge.Z(0)
            Me.Surcharge.IsPerm = True
            Me.Surcharge.IsActive(0) = True
            Me.Surcharge.X(0) = nodes(Me.N1).X
            Me.Surcharge.X(1) = nodes(Me.N2).X
            Me.Surcharge.X(2) = nodes(Me.N3).X
            Me.Surcharge.Y(0) = nodes(Me.N1).Y
            Me.Surcharge.Y(1) = nodes(Me.N2).Y
            Me.Surcharge.Y(2) = nodes(Me.N3).Y
            Me.Surcharge.LoadValues(0) = q
            Me.Surcharge.Z(0) = base
            ' Alpha 45 of 255 gives a translucent fill; SetUniformAreaSurchargeColorFromMaxLimit
            ' can recolor it later.
            Me.Surcharge.MyColor = Color.FromArgb(45, Color.Orange)
            ' Both arrays are reversed together so each X stays paired with its Y, leaving the
            ' outline clockwise.
            If GeometryHelpers.Path_IsClockWise(Me.Surcharge.X, Me.Surcharge.Y) = False Then
                GeometryHelpers.Array_ReverseOrder(Me.Surcharge.X)
                GeometryHelpers.Array_ReverseOrder(Me.Surcharge.Y)
            End If
        End Sub
        ''' <summary>
        ''' The colour scale tops out at 35 for UnitSystem 1 or lower and 700 above that, converted
        ''' from system 2 when UnitSystem exceeds 2.
        ''' </summary>
        Public Sub SetUniformAreaSurchargeColorFromMaxLimit(ByRef project As ProjectInfoHelper.ProjectInfo2)
            Dim qMax As Double = 35
            Dim rat As Double

            If project.UnitSystem > 1 Then
                qMax = 700
                'convert to units
                If project.UnitSystem > 2 Then
                    qMax *= UnitConversions.DetermineUnitConvertorStress(2, project.UnitSystem)

                End If
            End If
            'check that max value holds

            qMax = Math.Max(Building.qMax, qMax)
            ' The ceiling is first raised to the shared Building.qMax if that is larger. Example:
            ' in UnitSystem 1 with Building.qMax at most 35, a load of 17.5 gives rat 0.5.
            ' Surcharge must already be set.
            rat = Me.Surcharge.LoadValues(0) / qMax
            Me.Surcharge.MyColor = Color.FromArgb(45, UnitConversions.interpolatedColor(rat))
        End Sub
        ''' <summary>
        ''' Intersects the section line through origin at the given angle with each of the
        ''' triangle's three edges. The Z of each hit is interpolated linearly along the edge by
        ''' plan distance from the edge's first node. Example: N1 at Z 0, N2 at Z 10, edge length 4
        ''' and a hit 1 from N1 gives Z 2.5.
        ''' </summary>
        Public Function IntersectionNodesForSection(ByRef origin As NodeTools.Node, ByRef angle As Double, ByRef nodes As List(Of NodeTools.Node)) As List(Of NodeTools.Node)
            Dim li As New List(Of NodeTools.Node)
            Dim p As New NodeTools.Node(False)
            Dim dist As Double
            ' Plan length of edge N1-N2; the later branches recompute it for their own edges.
            Dim length As Double = Sqrt((nodes(N2).X - nodes(N1).X) ^ 2 + (nodes(N2).Y - nodes(N1).Y) ^ 2)

            If GeometryHelpers.VectorLineSegmentIntersect(origin, angle, nodes(N1), nodes(N2), p, False) Then
                dist = Sqrt((p.X - nodes(N1).X) ^ 2 + (p.Y - nodes(N1).Y) ^ 2)
                p.Z = nodes(N1).Z + (nodes(N2).Z - nodes(N1).Z) * dist / length
                li.Add(p)
            End If
            If GeometryHelpers.VectorLineSegmentIntersect(origin, angle, nodes(N1), nodes(N3), p, False) Then
                length = Sqrt((nodes(N3).X - nodes(N1).X) ^ 2 + (nodes(N3).Y - nodes(N1).Y) ^ 2)
                dist = Sqrt((p.X - nodes(N1).X) ^ 2 + (p.Y - nodes(N1).Y) ^ 2)
                p.Z = nodes(N1).Z + (nodes(N3).Z - nodes(N1).Z) * dist / length
                li.Add(p)
            End If
            If GeometryHelpers.VectorLineSegmentIntersect(origin, angle, nodes(N2), nodes(N3), p, False) Then
                length = Sqrt((nodes(N3).X - nodes(N2).X) ^ 2 + (nodes(N3).Y - nodes(N2).Y) ^ 2)
                dist = Sqrt((p.X - nodes(N2).X) ^ 2 + (p.Y - nodes(N2).Y) ^ 2)
                p.Z = nodes(N2).Z + (nodes(N3).Z - nodes(N2).Z) * dist / length
                li.Add(p)
            End If
            ' Points are shifted so origin sits at 0,0, rotated by -angle and shifted back. The
            ' section then runs along X in the returned coordinates, which the drawing and zone
            ' tests rely on.
            If li.Count > 0 Then
                For i As Integer = 0 To li.Count - 1
                    GeometryHelpers.MoveNode(li(i), -origin.X, -origin.Y)
                    GeometryHelpers.Rotate_Coordinates(li(i), 0, 0, -angle)
                    GeometryHelpers.MoveNode(li(i), origin.X, origin.Y)
                Next
            End If
            Return li
        End Function
        ''' <summary>
        ''' Draws the triangle's cut as a polyline in section view. The rotated X maps horizontally
        ''' and Z vertically. Example: Xmin 0, XScale 10, origin1 50 and X 3 give 80.
        ''' </summary>
        Public Sub DrawIntersectedTriangleSection(ByRef g As Graphics, ByRef origin As NodeTools.Node, ByRef angle As Double, ByRef nodes As List(Of NodeTools.Node), ByRef origin1 As Integer, ByRef origin2 As Integer, ByRef Limit As GraphDrawing2.GraphSettings, ByRef drawpen As Pen)
            Dim points As New List(Of NodeTools.Node)

            points = Me.IntersectionNodesForSection(origin, angle, nodes)
            If points.Count = 0 Then Exit Sub
            'draw points of intersection
            Dim po1(points.Count - 1) As PointF

            For i = 0 To points.Count - 1
                po1(i).X = origin1 + (points(i).X - Limit.Xmin) * Limit.XScale
                ' Screen Y grows downward, so measuring from Ymax makes higher elevations draw
                ' higher.
                po1(i).Y = origin2 + (Limit.Ymax - points(i).Z) * Limit.YScale
            Next
            Dim path As New Drawing2D.GraphicsPath
            path.AddLines(po1)
            g.DrawPath(drawpen, path)


        End Sub
        ''' <summary>
        ''' Tests whether the triangle falls in a zone: a strip offset1 to one side and offset2 to
        ''' the other of the line through (x, y) at angle, limited along that line to
        ''' lowerLimit..upperLimit in the rotated frame. The angle is converted to degrees for the
        ''' offset and transform helpers.
        ''' </summary>
        Public Function IsWithinZone(ByRef x As Double, ByRef y As Double, ByRef angle As Double, ByRef offset1 As Double, ByRef offset2 As Double, ByRef nodes As List(Of NodeTools.Node), ByRef lowerLimit As Double, ByRef upperLimit As Double) As Boolean
            Dim p1, p2 As SlabReinforcement.SlabPoint
            Dim angleDeg As Double = GeometryHelpers.DEG(angle)
            Dim points As List(Of SlabReinforcement.SlabPoint)
            Dim center As NodeTools.Node
            Dim li As List(Of NodeTools.Node)

            p1 = GeometryHelpers.OffSetNode(x, y, 0, offset1, angleDeg + 90, 0)
            p2 = GeometryHelpers.OffSetNode(x, y, 0, -offset2, angleDeg + 90, 0)
            ' Copies of the corner coordinates are used so the coordinate transform below leaves
            ' the shared node list untouched.
            points = ReturnNodeList(nodes)
            For i As Integer = 0 To points.Count - 1
                If GeometryHelpers.PointIsWithinStrip(p1, p2, angle, points(i)) Then
                    ' The first vertex found in the strip triggers the transform of all three
                    ' copies. The answer then depends on whether any of them, not only the one in
                    ' the strip, lies within the limits.
                    GeometryHelpers.TransformCoordinatesXrefNodes(points, x, y, angleDeg, False)
                    For k As Integer = 0 To points.Count - 1
                        If points(k).X >= lowerLimit And points(k).X <= upperLimit Then Return True
                    Next
                    Return False
                End If
            Next
            ' No vertex lies in the strip, but the section line can still cross the triangle; the
            ' crossing points, already in the rotated frame, are tested instead.
            center = New NodeTools.Node(False) With {.X = x, .Y = y}
            li = New List(Of NodeTools.Node)
            li = IntersectionNodesForSection(center, angle, nodes)
            If li.Count > 0 Then
                For k As Integer = 0 To li.Count - 1
                    If li(k).X >= lowerLimit And li(k).X <= upperLimit Then Return True
                Next
                Return False
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns new SlabPoints with each corner's X, Y and Z, in N1, N2, N3 order.
        ''' </summary>
        Public Function ReturnNodeList(ByRef nodes As List(Of NodeTools.Node)) As List(Of SlabReinforcement.SlabPoint)
            Dim li As New List(Of SlabReinforcement.SlabPoint)
            Dim p1 As New SlabReinforcement.SlabPoint With {.X = nodes(N1).X, .Y = nodes(N1).Y, .Z = nodes(N1).Z}
            li.Add(p1)
            Dim p2 As New SlabReinforcement.SlabPoint With {.X = nodes(N2).X, .Y = nodes(N2).Y, .Z = nodes(N2).Z}
            li.Add(p2)
            Dim p3 As New SlabReinforcement.SlabPoint With {.X = nodes(N3).X, .Y = nodes(N3).Y, .Z = nodes(N3).Z}
            li.Add(p3)
            Return li
        End Function
        ''' <summary>
        ''' Same corner copy as ReturnNodeList, but as DeepExLink.Vertex values with lower-case
        ''' fields.
        ''' </summary>
        Public Function ReturnVertexList(ByRef nodes As List(Of NodeTools.Node)) As List(Of DeepExLink.Vertex)
            Dim li As New List(Of DeepExLink.Vertex)
            Dim v1 As New DeepExLink.Vertex With {.x = nodes(N1).X, .y = nodes(N1).Y, .z = nodes(N1).Z}
            li.Add(v1)
            Dim v2 As New DeepExLink.Vertex With {.x = nodes(N2).X, .y = nodes(N2).Y, .z = nodes(N2).Z}
            li.Add(v2)
            Dim v3 As New DeepExLink.Vertex With {.x = nodes(N3).X, .y = nodes(N3).Y, .z = nodes(N3).Z}
            li.Add(v3)
            Return li
        End Function
        ''' <summary>
        ''' Rotates only the surcharge outline about center; node indexes and Centroid are not
        ''' changed. Does nothing without a surcharge.
        ''' </summary>
        Public Sub Rotate(ByVal center As NodeTools.Node, ByRef Teta As Double)
            If Me.Surcharge Is Nothing Then Exit Sub
            GeometryHelpers.Rotate_CoordinatesMult(Me.Surcharge.X, Me.Surcharge.Y, center.X, center.Y, Teta)
        End Sub
        ''' <summary>
        ''' A plan-only test against the surcharge outline, so it needs Surcharge to be set.
        ''' </summary>
        Public Function PointIsWithin(ByRef p1 As SlabReinforcement.SlabPoint) As Boolean
            Return GeometryHelpers.PointInPolygon(Me.Surcharge.X, Me.Surcharge.Y, p1.X, p1.Y)
        End Function
        ''' <summary>
        ''' Counts every equal pair across the nine index comparisons, and exactly two means one
        ''' shared side. Example: (1,2,3) against (2,3,7) gives 2 and True; against (1,2,3) it gives
        ''' 3 and False.
        ''' </summary>
        Public Function MatchesTriangleSide(ByRef other As Triangle) As Boolean
            Dim n As Integer = 0
            If (Me.N1 = other.N1) Then n += 1
            If (Me.N1 = other.N2) Then n += 1
            If (Me.N1 = other.N3) Then n += 1


            If (Me.N2 = other.N1) Then n += 1
            If (Me.N2 = other.N2) Then n += 1
            If (Me.N2 = other.N3) Then n += 1


            If (Me.N3 = other.N1) Then n += 1
            If (Me.N3 = other.N2) Then n += 1
            If (Me.N3 = other.N3) Then n += 1

            If n = 2 Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Returns the indexes of all other standard (TYPE 0) triangles that share exactly one edge
        ''' with this one. Position index is skipped as this triangle's own entry. A null list gives
        ''' an empty result.
        ''' </summary>
        Public Function ReturnListOfMatchingBaseTriangles(ByRef index As Integer, ByRef triangles As List(Of Triangle)) As List(Of Integer)
            Dim li As New List(Of Integer)
            If triangles IsNot Nothing Then
                For j As Integer = 0 To triangles.Count - 1
                    'skip current entry
                    If Not j = index Then
                        If triangles(j).TYPE = 0 AndAlso IsConnectedTo(triangles(j)) Then li.Add(j)
                    End If
                Next

            End If
            Return li

        End Function
    End Class
    Partial Public Class Wall2
        Public Name As String
        Public BaseEL As Double
        Public TopEL As Double
        ''' <summary>
        ''' Written as the "StruttedEXTENTS" list with one "Strut" entry per integer.
        ''' </summary>
        Public TLIST As New List(Of Integer)
        Public StartNode As New NodeTools.Node(False)
        Public EndNode As New NodeTools.Node(False)
        Public LiveLoad As Double
        Public DeadLoad As Double
        ''' <summary>
        ''' Created with the wall, so Building.IsWithinBoxLimits can call it without a null check.
        ''' </summary>
        Public Foot As New FootingModule.Footing(False)
        Public [Type] As Integer
        Public IsLocationType As Integer
        Public LoadBearingType As Integer
        Public eCrit As Double = 0.075
        Public MatCritIndex As Integer = -1
        ''' <summary>
        ''' Elevations and end nodes are scaled by the length factor. Live and dead loads are
        ''' multiplied by U.PoissonRatio / U.L, and the footing converts itself with Nothing as its
        ''' third argument.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.BaseEL *= U.L
            Me.TopEL *= U.L
            Me.StartNode.ModifyUnits(U.L, DoRound)
            Me.EndNode.ModifyUnits(U.L, DoRound)

            Me.LiveLoad *= U.PoissonRatio / U.L
            Me.DeadLoad *= U.PoissonRatio / U.L

            If Me.Foot IsNot Nothing Then
                Me.Foot.modifyunits(U, DoRound, Nothing)
            End If
        End Sub
#Region "IO"
        ''' <summary>
        ''' Wraps all walls in one element whose id equals its name, and gives each wall its
        ''' zero-based list position as ID, converted to text.
        ''' </summary>
        Public Shared Sub WriteListToXML(ByRef writer As XmlWriter, ByRef walls As List(Of Wall2), Optional ByRef elementName As String = "ExtrudedWalls")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("id", elementName)
            Dim index As Integer = -1
            For Each s As Wall2 In walls
                index += 1
                s.WriteToXML(writer, index)
            Next

            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears the target list first, so a read replaces rather than appends. Only "WallElement"
        ''' nodes make walls, and any other node name is skipped.
        ''' </summary>
        Public Shared Sub ReadListXML(ByRef nodeList As XmlNodeList, ByRef walls As List(Of Wall2))

            walls.Clear()
            For Each e As XmlNode In nodeList
                Select Case e.LocalName
                    Case "WallElement"
                        Dim s As New Wall2
                        s.ReadXML(e.ChildNodes)
                        walls.Add(s)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Child order is Name, elevations, Start and End nodes, loads, strut list, then footing.
        ''' Numbers are written through implicit conversion to text.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("WallElement")
            w.WriteAttributeString("id", ID)
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("BaseEL", Me.BaseEL)
            w.WriteElementString("TopEL", Me.TopEL)


            XmlStore.WriteNode3ToXML(w, Me.StartNode, "Start", "Start")
            XmlStore.WriteNode3ToXML(w, Me.EndNode, "End", "End")

            w.WriteElementString("LiveLoad", Me.LiveLoad)
            w.WriteElementString("DeadLoad", Me.DeadLoad)
            XmlStore.WriteIntegerListToXML(w, "StruttedEXTENTS", Me.TLIST, "Strut")
            '****************************
            'Footing
            '****************************
            If Me.Foot IsNot Nothing Then
                ' The footing element is written only when Foot exists, always under the name
                ' "DrivenPileFootingToRock".
                Me.Foot.WriteXML(w, "DrivenPileFootingToRock")
            End If

            'end of wall element
            w.WriteEndElement()

        End Sub

#End Region

    End Class
End Module
