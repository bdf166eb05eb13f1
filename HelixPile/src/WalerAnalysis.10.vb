' Builds the distributed loads on this waler for load case n by writing into the WeightI, WeightJ
' and QL arrays of Me.Results.RES(n), then rescales them for an inclined section. End forces of
' connected walers are added into QL at the positions of this waler's own end nodes. Support axial
' forces become a per-length load, spread either over every element or over an index range that
' Find_iAtX derives from pattern coordinates. The two Adjust methods multiply whatever values are
' present when they are called, so loads written after them are not rescaled.
Imports Clipper2Lib
Imports MathNet.Numerics.LinearAlgebra

Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Adds to QL the end force of a waler joined at this waler's start or end, provided that
        ''' waler has no further extension of its own on the joined end and its StartWalerIndex or
        ''' EndWalerIndex passes the resource-based checks.
        ''' </summary>
        Private Sub PassLoadOnExtendedWalerFromConnectedWalers(ByRef n As Integer, ByRef a As CountryLookup.ProjectModel)

            Dim NStart As List(Of NodeTools.Node) = GetStartEndNodes(a.Nodes, a.Connectors, a.WallPerimeters, a.Walers, BinaryResources.GetInt(1) <> 0)
            Dim NEnd As List(Of NodeTools.Node) = GetStartEndNodes(a.Nodes, a.Connectors, a.WallPerimeters, a.Walers, BinaryResources.GetInt(0) <> 0)
            ' Plan distances between resource-selected start and end nodes; Find_iAtX turns them
            ' into the QL indices that receive the transferred force.
            Dim StartDistance As Double = GeometryHelpers.Node_DistancePlan(NEnd(BinaryResources.GetInt(1)), NStart(BinaryResources.GetInt(1)))
            Dim EndDistance As Double = GeometryHelpers.Node_DistancePlan(NEnd(BinaryResources.GetInt(1)), NStart(BinaryResources.GetInt(0)))
            Dim AngleBetween As Double
            If HasExtensionStart(a.Walers) Then
                Dim ConW As Waler = GetStartWaler(a.Walers, BinaryResources.GetInt(1) <> 0)
                If ConW IsNot Nothing Then
                    ' The joined waler's start or end node decides which force is read: its PJ at
                    ' a resource-selected index for the start, or its PI at the last coordinate
                    ' index for the end.
                    If WaleStartMatchesW2PlanNodesOnStart(ConW) Then
                        If Not ConW.HasExtensionStart(a.Walers) AndAlso (ConW.StartWalerIndex = BinaryResources.GetInt(705) Or If(ConW.StartWalerIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) Then

                            Dim PJ As Double = ConW.Results.RES(n).PJ(BinaryResources.GetInt(1))
                            Dim i As Integer = Find_iAtX(StartDistance)
                            AngleBetween = GetAngleBetweenMatchingWales(a.Walers, ConW, a.Nodes, a.Connectors, a.WallPerimeters, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                            ' Only the sin component of the angle between the walers is passed on,
                            ' and Math.Sin treats that angle as radians. Walers at right angles
                            ' pass the full force, while collinear walers pass none. With PJ of 40
                            ' and an angle of pi/6, sin is 0.5, so 20 is added to QL(i).
                            Me.Results.RES(n).QL(i) += Math.Abs(PJ * Math.Sin(AngleBetween))
                        End If
                    ElseIf WaleStartMatchesW2PlanNodesOnEnd(ConW) Then
                        If Not ConW.HasExtensionEnd(a.Walers) AndAlso (ConW.EndWalerIndex = BinaryResources.GetInt(705) Or If(ConW.EndWalerIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) Then
                            ' The last index of CoordX is taken as the end of the joined waler,
                            ' where its PI force is read.
                            Dim iLast As Integer = ConW.Results.CoordX.GetUpperBound(BinaryResources.GetInt(1))
                            Dim PI As Double = ConW.Results.RES(n).PI(iLast)
                            Dim i As Integer = Find_iAtX(StartDistance)
                            AngleBetween = GetAngleBetweenMatchingWales(a.Walers, ConW, a.Nodes, a.Connectors, a.WallPerimeters, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                            Me.Results.RES(n).QL(i) += Math.Abs(PI * Math.Sin(AngleBetween))
                        End If
                    End If
                End If
            End If
            ' The end side is handled in the same way but uses EndDistance, and it returns at once
            ' after adding its force.
            If HasExtensionEnd(a.Walers) Then
                Dim ConW As Waler = GetEndWaler(a.Walers, BinaryResources.GetInt(1) <> 0)
                If ConW IsNot Nothing Then
                    If WaleEndMatchesW2PlanNodesOnStart(ConW) Then
                        If Not ConW.HasExtensionStart(a.Walers) AndAlso (ConW.StartWalerIndex = BinaryResources.GetInt(705) Or If(ConW.StartWalerIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) Then
                            Dim PJ As Double = ConW.Results.RES(n).PJ(BinaryResources.GetInt(1))
                            Dim i As Integer = Find_iAtX(EndDistance)
                            AngleBetween = GetAngleBetweenMatchingWales(a.Walers, ConW, a.Nodes, a.Connectors, a.WallPerimeters, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                            Me.Results.RES(n).QL(i) += Math.Abs(PJ * Math.Sin(AngleBetween))
                            Exit Sub

                        End If
                    ElseIf WaleEndMatchesW2PlanNodesOnEnd(ConW) Then
                        If Not ConW.HasExtensionEnd(a.Walers) AndAlso (ConW.EndWalerIndex = BinaryResources.GetInt(705) Or If(ConW.EndWalerIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) Then
                            Dim iLast As Integer = ConW.Results.CoordX.GetUpperBound(BinaryResources.GetInt(1))
                            Dim PI As Double = ConW.Results.RES(n).PI(iLast)
                            Dim i As Integer = Find_iAtX(EndDistance)
                            AngleBetween = GetAngleBetweenMatchingWales(a.Walers, ConW, a.Nodes, a.Connectors, a.WallPerimeters, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                            Me.Results.RES(n).QL(i) += Math.Abs(PI * Math.Sin(AngleBetween))
                            Exit Sub

                        End If
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Returns a per-length load taken from a support's axial force. Errors inside each Try are
        ''' swallowed, so Loadding keeps whatever it held when the exception occurred and execution
        ''' continues.
        ''' </summary>
        Private Function PassLoadFromSupport(ByRef a As WallModel.WallPerimeter, ByRef b() As SummaryTableBuilder.DesignSection, ByRef n As Integer, ByRef d As CountryLookup.ProjectModel) As Double
            Dim Loadding As Double
            Dim DSi As Integer
            Dim iSP As Integer
            Dim i As Integer
            Try
                ' A segment with its own design section overrides the perimeter's default design
                ' section.
                If a.SEGS(WS_Index).UseCustomDS Then
                    DSi = a.SEGS(WS_Index).DSindex
                Else
                    DSi = a.DS_Index
                End If
                iSP = Me.SP_Index
                If b(DSi).Supports2.Count <> 0 Then
                    ' The support index is clamped against the support count. Below the resource
                    ' minimum, the resource value GetDouble(8) is returned instead of a force.
                    iSP = Math.Min(iSP, b(DSi).Supports2.Count - BinaryResources.GetInt(0))
                    If iSP < BinaryResources.GetInt(1) Then Return BinaryResources.GetDouble(8)
                    ' The stage index is clamped to the support's IsActive upper bound, so later
                    ' stages reuse the last available axial force.
                    i = Math.Min(n, b(DSi).Supports2(iSP).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                    Loadding = b(DSi).Supports2(iSP).AxialForces(i)
                Else
                    ' With no supports, Loadding still holds its default of 0.
                    Return Loadding
                End If
            Catch ex As Exception

            End Try

            ' When linked design sections should pass the worst load, the largest absolute axial
            ' force among them is kept.
            If a.SEGS(WS_Index).LinkedDSpassWorstLoad Then
                Dim iDA As New List(Of Integer)
                iDA = SummaryTableBuilder.DesignSection.ListOfLinkedDS(d.DesignSections, DSi)
                If iDA.Count > BinaryResources.GetInt(0) Then

                    Try

                        Loadding = Math.Abs(Loadding)

                        For Each LinkedDSi As Integer In iDA
                            ' Linked sections are read with the same iSP and i as the primary
                            ' section. If a linked section lacks that support, the exception ends
                            ' the loop and keeps the maximum found so far.
                            Loadding = Math.Max(Loadding, Math.Abs(b(LinkedDSi).Supports2(iSP).AxialForces(i)))
                        Next
                    Catch ex As Exception

                    End Try

                End If
            End If

            Try
                ' The angle is scaled by a resource ratio before the cosine is taken, and the
                ' result is then divided by the support spacing. With Double division, a zero
                ' spacing gives infinity or NaN rather than an exception.
                Loadding *= Math.Cos(b(DSi).Supports2(iSP).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                Loadding = Math.Abs(Loadding / b(DSi).Supports2(iSP).Spacing)
            Catch
            End Try

            Return Loadding
        End Function
        ''' <summary>
        ''' Applies one support load uniformly to both ends of every element, replacing any earlier
        ''' weights for case n.
        ''' </summary>
        Private Sub DistributeLoad(ByRef a As WallModel.WallPerimeter, ByRef b() As SummaryTableBuilder.DesignSection, ByRef n As Integer, ByRef d As CountryLookup.ProjectModel)

            Dim pl As Double = Me.PassLoadFromSupport(a, b, n, d)

            For i As Integer = BinaryResources.GetInt(1) To Me.Results.RES(n).WeightI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Me.Results.RES(n).WeightI(i) = pl
                Me.Results.RES(n).WeightJ(i) = pl
            Next


        End Sub

#Region "Load Pattern Loads"
        ''' <summary>
        ''' Patterns are applied in list order. DistributeLoadCustom assigns rather than adds, so
        ''' where ranges overlap, a later pattern replaces an earlier one.
        ''' </summary>
        Private Sub PassLoadFromLoadPatterns(ByRef a As List(Of WalerAnalysis.LoadingPattern), ByRef b() As SummaryTableBuilder.DesignSection, ByRef n As Integer, ByRef PriorStageDisp As Double)
            If a IsNot Nothing Then
                For Each lp As WalerAnalysis.LoadingPattern In a

                    PassLoadFromLoadPattern(lp, b, n, PriorStageDisp)
                Next
            End If

        End Sub
        Private Sub PassLoadFromLoadPattern(ByRef a As WalerAnalysis.LoadingPattern, ByRef b() As SummaryTableBuilder.DesignSection, ByRef n As Integer, ByRef PriorStageDisp As Double)
            Dim ic As Integer
            Dim ie As Integer
            Dim iLast As Integer = Me.Results.SpanLength.GetUpperBound(BinaryResources.GetInt(1))
            Dim LastPoint As Double = Me.Results.SpanLength(iLast)
            ' Pattern elevations are shifted by the previous stage's displacement before they are
            ' turned into indices.
            ic = Find_iAtX(a.Elevation1 + PriorStageDisp)
            ie = Find_iAtX(a.Elevation2 + PriorStageDisp)
            ' The clamp to iLast compares the unshifted elevation with the last SpanLength value.
            If a.Elevation1 >= LastPoint Then ic = iLast
            If a.Elevation2 >= LastPoint Then ie = iLast
            ' The swap makes the range run from the lower index upward, whatever order the
            ' elevations were given in.
            If ie < ic Then GeometryHelpers.SwapValues(ic, ie)

            ic = Math.Max(BinaryResources.GetInt(1), ic)
            ie = Math.Max(BinaryResources.GetInt(1), ie)

            Dim Pj As Double
            Dim DSi As Integer = a.DSindex
            Dim iSP As Integer = a.PatternIndex
            If b(DSi).Supports2.Count <> 0 Then
                iSP = Math.Min(iSP, b(DSi).Supports2.Count - BinaryResources.GetInt(0))
                Dim i As Integer = Math.Min(n, b(DSi).Supports2(iSP).IsActive.GetUpperBound(BinaryResources.GetInt(1)))

                Pj = b(DSi).Supports2(iSP).AxialForces(i)
                ' The support force is reduced to a per-length load by the same steps as in
                ' PassLoadFromSupport, but here every exception propagates to the caller.
                Pj *= Math.Cos(b(DSi).Supports2(iSP).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                Pj = Math.Abs(Pj / b(DSi).Supports2(iSP).Spacing)
                DistributeLoadCustom(Pj, ic, ie, n)
            End If


        End Sub
        ''' <summary>
        ''' The loop bounds come from BinaryResources, and each pattern is handed to
        ''' PassLoadFromLoadPatternClass in turn.
        ''' </summary>
        Private Sub PassLoadFromLoadPatternsClass(ByRef a As List(Of BracingModel.LoadPattern), ByRef b() As SummaryTableBuilder.DesignSection, ByRef n As Integer)
            If a IsNot Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To a.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    PassLoadFromLoadPatternClass(a.Item(i), b, n)
                Next
            End If

        End Sub
        Private Sub PassLoadFromLoadPatternClass(ByRef a As BracingModel.LoadPattern, ByRef b() As SummaryTableBuilder.DesignSection, ByRef n As Integer)

            Dim ic As Integer
            Dim ie As Integer
            Dim iLast As Integer = Me.Results.SpanLength.GetUpperBound(BinaryResources.GetInt(1))
            Dim LastPoint As Double = Me.Results.SpanLength(iLast)
            ' An unclipped pattern covers the full index range, and its XStart and XEnd are
            ' ignored.
            If a.IsUnclipped Then
                ic = BinaryResources.GetInt(1)
                ie = iLast
            Else
                ' Clipped patterns use XStart and XEnd directly, with no stage displacement added.
                ic = Find_iAtX(a.XStart)
                ie = Find_iAtX(a.XEnd)
                If a.XStart >= LastPoint Then ic = iLast
                If a.XEnd >= LastPoint Then ie = iLast
                If ie < ic Then GeometryHelpers.SwapValues(ic, ie)
                ic = Math.Max(BinaryResources.GetInt(1), ic)
                ie = Math.Max(BinaryResources.GetInt(1), ie)

            End If

            Dim Pj As Double
            Dim DSi As Integer = a.DSindex
            Dim iSP As Integer = a.SupportIndex
            If b(DSi).Supports2.Count <> 0 Then
                iSP = Math.Min(iSP, b(DSi).Supports2.Count - BinaryResources.GetInt(0))
                Dim i As Integer = Math.Min(n, b(DSi).Supports2(iSP).IsActive.GetUpperBound(BinaryResources.GetInt(1)))

                Pj = b(DSi).Supports2(iSP).AxialForces(i)
                Pj *= Math.Cos(b(DSi).Supports2(iSP).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                Pj = Math.Abs(Pj / b(DSi).Supports2(iSP).Spacing)
                DistributeLoadCustom(Pj, ic, ie, n)
            End If


        End Sub
        Private Sub DistributeLoadCustom(ByRef F As Double, ByRef IStart As Integer, ByRef Iend As Integer, ByRef n As Integer)

            ' Nothing is written when IStart reaches the last CoordX index.
            If IStart < Me.Results.CoordX.GetUpperBound(BinaryResources.GetInt(1)) Then
                With Me.Results.RES(n)
                    Dim pi As Integer = IStart
                    .WeightJ(pi) = F
                    For i As Integer = IStart + BinaryResources.GetInt(0) To Iend - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        .WeightI(i) = F
                        .WeightJ(i) = F
                    Next
                    .WeightI(Iend) = F
                End With

            End If
        End Sub
        ''' <summary>
        ''' End result in [KN/m].
        ''' </summary>
        Private Sub AdjustLoadsForWalerCustomAngle(ByRef a As Integer, ByRef b() As SummaryTableBuilder.DesignSection, ByRef c As List(Of WallModel.WallPerimeter), ByRef d As List(Of WaleSectionModule.WaleSection))
            ' Beta is the section angle measured from a resource reference angle. When it differs
            ' from the resource value GetDouble(8), every load is divided by |cos(Beta)| after
            ' conversion through ToRadians.
            Dim Beta As Double = Return_WalerSectionAngle(b, c, d) - BinaryResources.GetDouble(198)
            If Beta <> BinaryResources.GetDouble(8) Then
                Dim Pj As Double = BinaryResources.GetDouble(9) '[kN/m]
                ' If the converted Beta has a cosine of 0.5, the multiplier is twice Pj. As the
                ' cosine approaches zero, the multiplier grows without limit.
                Dim Multiplier As Double = Pj / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(Beta)))
                For i As Integer = BinaryResources.GetInt(1) To Me.Results.RES(a).WeightI.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Me.Results.RES(a).WeightI(i) *= Multiplier
                    Me.Results.RES(a).WeightJ(i) *= Multiplier
                    ' QL is scaled as well, including the forces transferred from connected
                    ' walers.
                    Me.Results.RES(a).QL(i) *= Multiplier
                Next
            End If
        End Sub
        ''' <summary>
        ''' This method is used to adjust the reactions to horizontal.
        ''' </summary>
        Private Sub AdjustReactionsToHorizontal(ByRef a() As Double, ByRef b() As SummaryTableBuilder.DesignSection, ByRef c As List(Of WallModel.WallPerimeter), ByRef d As List(Of WaleSectionModule.WaleSection))
            ' Reactions are multiplied by |cos(Beta)|, the inverse of the load scaling, using the
            ' same reference angle. A Nothing array is left untouched.
            Dim Beta As Double = Return_WalerSectionAngle(b, c, d) - BinaryResources.GetDouble(198)
            If Beta <> BinaryResources.GetDouble(8) AndAlso a IsNot Nothing Then
                Dim Multiplier As Double = Math.Abs(Math.Cos(GeometryHelpers.ToRadians(Beta)))
                For i As Integer = BinaryResources.GetInt(1) To a.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    a(i) *= Multiplier
                Next
            End If
        End Sub
#End Region


    End Class
End Module
