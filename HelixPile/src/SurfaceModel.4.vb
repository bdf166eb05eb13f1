' Utility operations on a surface's topo points, DtmLite and stage elevations: extent and
' elevation queries, unit scaling, plan translation, stage comparison, lookups in surface lists
' and building of perimeter node rings. Most queries return early or Nothing when TopoPoints is
' absent or empty, and the extent methods take ByRef accumulators so callers can combine results
' from several surfaces.
Partial Module SurfaceModel
    Partial Public Class Surface3D
        ''' <summary>
        ''' MaxEl is an accumulator that is only ever raised, so the caller seeds it and may pass it
        ''' through several surfaces.
        ''' </summary>
        Public Sub SetMaxTopoPointEL(ByRef MaxEl As Double)
            If TopoPoints Is Nothing Then Exit Sub
            If TopoPoints.Points.Count = 0 Then Exit Sub
            For i = 0 To TopoPoints.Points.Count - 1
                MaxEl = Math.Max(MaxEl, TopoPoints.Points(i).z)
            Next
        End Sub
        ''' <summary>
        ''' Same as SetMaxTopoPointEL but lowers MinE.
        ''' </summary>
        Public Sub SetMinTopoPointEL(ByRef MinE As Double)
            If TopoPoints Is Nothing Then Exit Sub
            If TopoPoints.Points.Count = 0 Then Exit Sub
            For i = 0 To TopoPoints.Points.Count - 1
                MinE = Math.Min(MinE, TopoPoints.Points(i).z)
            Next
        End Sub
        ''' <summary>
        ''' Lowest stage elevation from Zuser; Z is used only when Zuser is Nothing.
        ''' </summary>
        Public Function GetMinElevation() As Double
            If Zuser IsNot Nothing Then
                Return Array_FindMin(Zuser)
            Else
                Return Z
            End If

        End Function

        ''' <summary>
        ''' Scales lengths by u.L: Z, Zuser, this surface's topo points and every stage topo point
        ''' set. Zfix, Zper, Zvar and DtmLite keep their values.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion)
            Z *= u.L
            Array_Multiply(Zuser, u.L)
            ModifyUnitsTopoPoints(u.L)
            If StageTopo Is Nothing Then Exit Sub
            For Each stt In StageTopo
                Dim sp As ObbeNiaMark2.TopoPointCollection = stt.TopoPoints
                If sp Is Nothing Then Continue For
                If sp.Points Is Nothing Then Continue For
                For Each p In sp.Points
                    p.X = p.X * u.L
                    p.Y = p.Y * u.L
                    p.z = p.z * u.L

                Next

            Next

        End Sub


        Public Sub ModifyUnitsTopoPoints(ByRef L As Double)
            If TopoPoints Is Nothing Then Exit Sub
            If TopoPoints.Points Is Nothing Then Exit Sub
            For Each p In TopoPoints.Points

                p.X *= L
                p.Y *= L
                p.z *= L

            Next

        End Sub

        ''' <summary>
        ''' Shifts topo points and DtmLite vertices by the same offset; the cached sDtm in GetDtm
        ''' keeps the old coordinates because the vertex count does not change.
        ''' </summary>
        Public Sub MovePlan(ByRef XC As Double, ByRef YC As Double, ByVal ZC As Double)
            If TopoPoints IsNot Nothing Then
                For Each p In TopoPoints.Points
                    p.X += XC
                    p.Y += YC
                    p.z += ZC

                Next
            End If

            If DtmLite IsNot Nothing Then
                For i = 0 To DtmLite.vertexList.Count - 1
                    DtmLite.vertexList(i).X += XC
                    DtmLite.vertexList(i).Y += YC
                    DtmLite.vertexList(i).Z += ZC
                Next
            End If

        End Sub


        ''' <summary>
        ''' Returns False as soon as any surface reports its two stages as the same, and True only
        ''' when none does, including for an empty list.
        ''' </summary>
        Public Shared Function IsSameFromStage(ByRef Sur As List(Of Surface3D), ByRef St0 As Integer, ByRef st1 As Integer) As Boolean

            For Each S In Sur
                If S.IsSameFromStage(St0, st1) = True Then Return False
            Next
            Return True

        End Function
        ''' <summary>
        ''' Both stages are clamped to the last IsActive entry (0 when IsActive is Nothing), e.g.
        ''' with upper bound 3, stages 4 and 6 both map to 3 and compare equal. A surface with any
        ''' topo points is always reported the same; otherwise the Zuser values are compared, and an
        ''' index error also counts as the same.
        ''' </summary>
        Public Function IsSameFromStage(ByRef st0 As Integer, ByRef St1 As Integer) As Boolean

            Dim imin As Integer = 0
            If Me.IsActive IsNot Nothing Then imin = IsActive.GetUpperBound(0)
            Dim I0 As Integer = Math.Min(imin, st0)
            Dim I1 As Integer = Math.Min(imin, St1)
            If I0 = I1 Then Return True

            If TopoPoints IsNot Nothing Then
                If TopoPoints.Points IsNot Nothing Then
                    If TopoPoints.Points.Count > 0 Then Return (True)
                End If
            End If

            Try
                If Zuser(I0) = Zuser(I1) Then
                    Return True

                Else
                    Return False
                End If
            Catch ex As Exception
                Return True
            End Try

        End Function

        ''' <summary>
        ''' Matches on Type and WP_Index, not PerimeterIndex; returns the first match or Nothing.
        ''' </summary>
        Public Shared Function returnFromPerimeterIndex(ByVal PERN As Integer, ByRef Srf As List(Of Surface3D), ByRef PERTYPE As Integer) As Surface3D
            If Srf Is Nothing Then Return Nothing
            If Srf.Count = 0 Then Return Nothing
            For Each srf0 In Srf
                If srf0.Type <> PERTYPE Then Continue For
                If srf0.WP_Index <> PERN Then Continue For
                Return srf0

            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Keeps points inside the box with inclusive bounds and returns them as new SlabPoints;
        ''' Nothing means no topo points at all, an empty list means none fell inside.
        ''' </summary>
        Public Function TopoPointsWithinBoxPerimeter(ByRef XminO As Double, ByRef YminO As Double, ByRef XmaxO As Double, ByRef YmaxO As Double) As List(Of SlabReinforcement.SlabPoint)

            If TopoPoints Is Nothing Then Return Nothing
            If TopoPoints.Points.Count = 0 Then Return Nothing
            Dim LP1 As New List(Of SlabReinforcement.SlabPoint)
            For Each p In TopoPoints.Points
                If (p.X >= XminO = True) And (p.X <= XmaxO = True) Then
                    If (p.Y <= YmaxO = True) And (p.Y >= YminO = True) Then
                        LP1.Add(New SlabReinforcement.SlabPoint With {.X = p.X, .Y = p.Y, .Z = p.z})
                    End If
                End If
            Next
            Return LP1

        End Function
        ''' <summary>
        ''' Linear scan for the nearest point in plan, ignoring elevation; with equal distances the
        ''' first point wins. RangeL is always reset to -1 and plays no part in the search.
        ''' </summary>
        Public Function GetClosestPoint(ByRef XO As Double, ByRef YO As Double, Optional ByRef RangeL As Double = -1) As SlabReinforcement.SlabPoint

            RangeL = -1

            If TopoPoints Is Nothing Then Return Nothing
            If TopoPoints.Points.Count = 0 Then Return Nothing
            Dim Ds As Double = Double.MaxValue
            Dim Dist As Double = 0
            Dim PS1 As SlabReinforcement.SlabPoint
            For Each p In TopoPoints.Points
                Dist = Math.Sqrt((p.X - XO) ^ 2 + (p.Y - YO) ^ 2)
                If Dist < Ds Then
                    PS1 = New SlabReinforcement.SlabPoint With {.X = p.X, .Y = p.Y, .Z = p.z}

                    Ds = Dist
                End If

            Next

            Return PS1

        End Function
        ''' <summary>
        ''' With N0 True the extents start from the first point; with N0 False the caller's current
        ''' values are extended, so repeated calls gather the extents of several surfaces.
        ''' </summary>
        Public Sub FindMaxMinXY(ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double, ByRef EMIN As Double, ByRef EMAX As Double, Optional ByVal N0 As Boolean = True)
            If TopoPoints Is Nothing Then Exit Sub
            If TopoPoints.Points Is Nothing Then Exit Sub
            If TopoPoints.Points.Count = 0 Then Exit Sub
            If N0 Then
                Xmin = TopoPoints.Points(0).X
                Xmax = Xmin
                Ymin = TopoPoints.Points(0).Y
                Ymax = Ymin
                EMIN = TopoPoints.Points(0).z
                EMAX = EMIN
            End If


            For Each p In TopoPoints.Points
                Xmin = Math.Min(p.X, Xmin)
                Xmax = Math.Max(Xmax, p.X)
                Ymin = Math.Min(p.Y, Ymin)
                Ymax = Math.Max(p.Y, Ymax)
                EMIN = Math.Min(p.z, EMIN)
                EMAX = Math.Max(p.z, EMAX)


            Next

        End Sub

        Public Function IsWithinPerimeter(ByRef F As CountryLookup.ProjectModel, ByRef X As Double, ByRef Y As Double) As Boolean

            ' A surface without a perimeter counts as covering every point.
            If Not Me.UsePerimeter Then Return True
            Return F.Perimeters(Me.PerimeterIndex).PointIsWithinPerimeter(F.Nodes, F.Connectors, X, Y)
        End Function
        ''' <summary>
        ''' Returns up to three node rings from perimeter W: the plan ring at offset 0 at EL0, a
        ''' bench ring at offset -ZB also at EL0 when ZB &gt; 0, and a ring at offset
        ''' -(max(ZB,0)+ZE) at ELE when ZE &gt; 0. Example: ZB = 2 and ZE = 3 give offsets 0, -2 and
        ''' -5.
        ''' </summary>
        Public Function SetBenchedFromPerimeter(ByRef W As Perimeters2.Perimeter, ByRef EL0 As Double, ByRef ELE As Double, ByRef ZB As Double, ByRef ZE As Double, ByRef F As CountryLookup.ProjectModel) As List(Of NodeTools.Node)

            SetBenchedFromPerimeter = New List(Of NodeTools.Node)

            Dim NodeList As List(Of NodeTools.Node) = W.GetPerimeterPlanNodes(0, F.Nodes, F.Connectors)
            NodeTools.Node.SetElevations(NodeList, EL0)

            SetBenchedFromPerimeter.AddRange(NodeList)

            If ZB > 0 Then

                Dim NodeListB As List(Of NodeTools.Node) = W.GetPerimeterPlanNodes(-ZB, F.Nodes, F.Connectors)
                NodeTools.Node.SetElevations(NodeListB, EL0)
                SetBenchedFromPerimeter.AddRange(NodeListB)

            End If
            If ZE > 0 Then
                Dim ZEU As Double = Math.Max(ZB, 0) + ZE
                Dim NodeListE As List(Of NodeTools.Node) = W.GetPerimeterPlanNodes(-ZEU, F.Nodes, F.Connectors)
                NodeTools.Node.SetElevations(NodeListE, ELE)
                SetBenchedFromPerimeter.AddRange(NodeListE)

            End If

        End Function
        Public Function ReturnStageTopoForStage(ByRef n As Integer) As StageTopo2
            Return StageTopo2.ReturnStageTopoForStage(n, StageTopo)


        End Function
        ''' <summary>
        ''' Rebuilds the stage arrays with one active stage per list value; an empty list gives
        ''' zero-length arrays.
        ''' </summary>
        Public Sub GenerateFromElevationList(ByRef LST As List(Of Double))
            Dim uu As Integer = LST.Count - 1
            ReDim IsActive(uu)
            ReDim Zuser(uu)
            For i = 0 To uu
                IsActive(i) = True
                Zuser(i) = LST(i)
            Next


        End Sub
    End Class
End Module
