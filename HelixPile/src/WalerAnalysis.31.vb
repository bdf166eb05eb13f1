Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Builds one arching reduction factor per profile point for this waler's segment, for the
        ''' stage StageIndex. Each end's arching length comes from the elevation gap between
        ''' myT_MATRIX and myT_MATRIX_3D at that segment end. ArchMode decides where factors below 1
        ''' are placed: mode 1 at the corners, 2 at mid-span, 3 at the corners with a floor, 4 at
        ''' mid-span with a floor. Any other mode leaves every processed point at 1.0.
        ''' </summary>
        Public Overloads Function ArchingAnalysisWithSurfaces3D(ByRef StageIndex As Integer, ByRef myT_MATRIX As SurfaceModel.Surface3D, ByRef myT_MATRIX_3D As SurfaceModel.Surface3D, ByRef myPerimeter As WallModel.WallSegment, ByRef SegmentPoints As List(Of NodeTools.Node), ByRef SegmentList As List(Of GeometryHelpers.NodeWithLayers), ByRef WallTotalThickness As Double, Optional ByVal IgnoreWPIndex As Integer = -1, Optional ObeyToLastStageIndex As Integer = -1) As Double()

            ' Plan length of the segment. It is the denominator of every ramp below, so a zero
            ' length gives division by zero in the mode 1 and 2 arching-length formulas.
            Dim mySegmentLength = myPerimeter.ReturnSegmentPlanLength(SegmentPoints, SegmentList)


            ' The result array is always sized to the full profile. ObeyToLastStageIndex only
            ' lowers the last index that gets processed, so entries after it stay 0.0, the array's
            ' default value.
            Dim DoProfileLast = Me.Results.CoordX.GetUpperBound(0)
            Dim myProfileMax = DoProfileLast
            If ObeyToLastStageIndex > -1 Then
                DoProfileLast = ObeyToLastStageIndex
            End If
            Dim myArchingRatios(myProfileMax) As Double
            Dim ElevationOnSurface As Double
            Dim DeltaElev As Double

            Dim ArchingOnStart As Double = 0.0#
            Dim ArchingOnEnd As Double = 0.0#
            Dim mySegmentPointStart As NodeTools.Node = myPerimeter.GetStartVertexDX(SegmentPoints, SegmentList)
            Dim mySegmentPointEnd As NodeTools.Node = myPerimeter.GetEndVertexDX(SegmentPoints, SegmentList)

            ' myI and myS bound every loop below. Only a positive IgnoreWPIndex moves the start,
            ' so passing 0 behaves like the default -1. Entries before myI also stay 0.0.
            Dim myI As Integer = 0 : Dim myS As Integer = DoProfileLast
            If IgnoreWPIndex > 0 Then myI = IgnoreWPIndex
            ' Straight plan distance from the segment's start vertex to profile point myI. Adding
            ' SpanLength(i) and subtracting WallTotalThickness then gives L0, each point's
            ' position measured along the segment from its start.
            Dim mySegPoint_ToProfilePoint_DX As Double = CDbl(Math.Pow((Math.Pow(Me.Results.CoordX(myI) - mySegmentPointStart.X, 2) + Math.Pow(Me.Results.CoordY(myI) - mySegmentPointStart.Y, 2)), 0.5))

            ' Full factor by default. Only points that fall inside an arching zone are lowered
            ' below.
            For i = myI To myS
                myArchingRatios(i) = 1.0
            Next

            ' In every mode the start and end arching lengths are worked out first. The code then
            ' checks whether the two zones fit along the segment without overlapping (start + end
            ' <= length) and picks a ramp shape for each case. The end pass runs after the start
            ' pass, so where both zones cover the same point, the end value wins.
            Select Case myPerimeter.ArchMode
                Case 1
                    If myPerimeter.ConsiderArchOnStart Then
                        ' Surface elevation at the segment start for this stage from each of the
                        ' two surfaces. Their absolute difference is the height that sets the
                        ' arching length.
                        Dim tTopAtSegStart As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegStart - ElevationOnSurface)
                        ' Arching length = max((k1 - k2 * dH / L) * dH, 0), with k1 and k2 read
                        ' from BinaryResources. The length is dH times a factor that shrinks as
                        ' dH/L grows, and it is clamped so that it never becomes negative.
                        ArchingOnStart = Math.Max((BinaryResources.GetDouble(103) - BinaryResources.GetDouble(434) * DeltaElev / mySegmentLength) * DeltaElev, 0.0#)
                    End If
                    If myPerimeter.ConsiderArchOnEnd Then
                        Dim tTopAtSegEnd As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegEnd - ElevationOnSurface)
                        ArchingOnEnd = Math.Max((BinaryResources.GetDouble(103) - BinaryResources.GetDouble(434) * DeltaElev / mySegmentLength) * DeltaElev, 0.0#)
                    End If
                    ' Zones fit. The factor rises linearly from 0 at the start corner to 1 at
                    ' ArchingOnStart. For example, with L = 10 and ArchingOnStart = 2, a point at
                    ' L0 = 1 gets 0.5.
                    If ArchingOnStart + ArchingOnEnd <= mySegmentLength Then
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 <= ArchingOnStart Then myArchingRatios(i) = Math.Max(L0 / ArchingOnStart, 0.0#)
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' Mirror ramp at the end corner. For example, with L = 10 and
                                ' ArchingOnEnd = 3, the zone starts at 7, and L0 = 8.5 gives (10 -
                                ' 8.5) / 3 = 0.5.
                                If L0 >= mySegmentLength - ArchingOnEnd Then myArchingRatios(i) = Math.Max((mySegmentLength - L0) / ArchingOnEnd, 0.0#)
                            Next
                        End If
                    Else
                        ' Zones overlap. The start ramp is squeezed into at most the first half of
                        ' the segment, by shifting L0 forward by ArchingOnStart - tIdle.
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, ArchingOnStart)
                            Dim tArch As Double = Math.Max(mySegmentLength * 0.5, ArchingOnStart)
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' Example: L = 10 and ArchingOnStart = 8 give tIdle = 5. L0 = 2
                                ' shifts to 5, so the factor is 5/8 = 0.625. At L0 = 0 it is 3/8,
                                ' and it reaches 1 only as L0 approaches 5.
                                If L0 < tIdle Then
                                    L0 = L0 + ArchingOnStart - tIdle
                                    myArchingRatios(i) = Math.Min(Math.Max(L0 / ArchingOnStart, 0.0#), 1.0#)
                                End If
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            ' tArch is the later of mid-span and the normal end-zone start.
                            ' Example: L = 10 and ArchingOnEnd = 4 give tArch = 6, and L0 = 8 gets
                            ' (6 + 4 - 8) / 4 = 0.5. The clamp to [0, 1] keeps points past the end
                            ' at 0.
                            Dim tArch As Double = Math.Max(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 > tArch Then
                                    myArchingRatios(i) = Math.Min(Math.Max((tArch + ArchingOnEnd - L0) / ArchingOnEnd, 0.0#), 1.0#)
                                End If
                            Next
                        End If
                    End If

                Case 2
                    If myPerimeter.ConsiderArchOnStart Then
                        Dim tTopAtSegStart As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegStart - ElevationOnSurface)
                        ArchingOnStart = Math.Max((BinaryResources.GetDouble(103) - BinaryResources.GetDouble(434) * DeltaElev / mySegmentLength) * DeltaElev, 0.0#)
                    End If
                    If myPerimeter.ConsiderArchOnEnd Then
                        Dim tTopAtSegEnd As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegEnd - ElevationOnSurface)
                        ArchingOnEnd = Math.Max((BinaryResources.GetDouble(103) - BinaryResources.GetDouble(434) * DeltaElev / mySegmentLength) * DeltaElev, 0.0#)
                    End If
                    ' Mode 2 places the reduction at mid-span instead of the corners. The start
                    ' zone ends at L/2, and the end zone starts there.
                    If ArchingOnStart + ArchingOnEnd <= mySegmentLength Then
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' The factor is 0 at mid-span and rises to 1 at ArchingOnStart
                                ' before the middle. For example, with L = 10 and ArchingOnStart =
                                ' 2, L0 = 4.5 gets (5 - 4.5) / 2 = 0.25.
                                If L0 > (0.5 * mySegmentLength) - ArchingOnStart And L0 <= (0.5 * mySegmentLength) Then myArchingRatios(i) = Math.Max(((0.5 * mySegmentLength) - L0) / ArchingOnStart, 0.0#)
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' After mid-span the factor climbs back from 0 at L/2 to 1 at L/2
                                ' + ArchingOnEnd, since 1 - (L/2 + a - L0) / a equals (L0 - L/2) /
                                ' a.
                                If L0 >= (0.5 * mySegmentLength) And L0 < (0.5 * mySegmentLength) + ArchingOnEnd Then
                                    myArchingRatios(i) = Math.Max(1.0# - (((0.5 * mySegmentLength) + ArchingOnEnd) - L0) / ArchingOnEnd, 0.0#)
                                End If
                            Next
                        End If
                    Else
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, ArchingOnStart)
                                ' Zones overlap. L0 is shifted by ArchingOnStart - tIdle before
                                ' the window test, and the result is clamped to [0, 1].
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) + ArchingOnStart - tIdle - WallTotalThickness
                                If L0 > (0.5 * mySegmentLength) - ArchingOnStart And L0 <= (0.5 * mySegmentLength) Then
                                    myArchingRatios(i) = Math.Min(Math.Max(1.0# - (L0 / ArchingOnStart), 0.0#), 1.0#)
                                End If
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            Dim tArch As Double = Math.Max(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 >= (0.5 * mySegmentLength) And L0 < (0.5 * mySegmentLength) + ArchingOnEnd Then
                                    ' The end ramp in the overlap case is measured from tArch,
                                    ' which is the later of mid-span and L - ArchingOnEnd. The
                                    ' result is clamped to [0, 1].
                                    myArchingRatios(i) = Math.Min(Math.Max(1.0# - ((tArch + ArchingOnEnd - L0) / ArchingOnEnd), 0.0#), 1.0#)
                                End If
                            Next
                        End If
                    End If

                Case 4
                    If myPerimeter.ConsiderArchOnStart Then
                        Dim tTopAtSegStart As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegStart - ElevationOnSurface)
                        ' Modes 4 and 3 take the arching length directly as dH times the user
                        ' ratio ArchUser_aByH, in place of the formula with constants.
                        ArchingOnStart = Math.Max(DeltaElev * myPerimeter.ArchUser_aByH, 0.0#)
                    End If
                    If myPerimeter.ConsiderArchOnEnd Then
                        Dim tTopAtSegEnd As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegEnd - ElevationOnSurface)
                        ArchingOnEnd = Math.Max(DeltaElev * myPerimeter.ArchUser_aByH, 0.0#)
                    End If
                    ' mm1 is the user's mid-span percentage divided by the constant at index 88,
                    ' and is the lowest factor the ramps reach. mm2 is the part that is ramped
                    ' away.
                    Dim mm1 = (myPerimeter.ArchPercentAtCenter / BinaryResources.GetDouble(88)) : Dim mm2 = (1.0# - mm1)
                    If ArchingOnStart + ArchingOnEnd <= mySegmentLength Then
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 > (0.5 * mySegmentLength) - ArchingOnStart And L0 <= (0.5 * mySegmentLength) Then
                                    ' The factor goes from 1 at L/2 - ArchingOnStart down to mm1
                                    ' at mid-span. For example, with mm1 = 0.4, L = 10 and
                                    ' ArchingOnStart = 2, L0 = 4 gives 1 - 0.6 * 1/2 = 0.7.
                                    myArchingRatios(i) = Math.Min(Math.Max(1.0# - mm2 * (L0 - ((0.5 * mySegmentLength) - ArchingOnStart)) / ArchingOnStart, 0.0#), 1.0#)
                                End If
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' The factor goes from mm1 at mid-span back up toward 1 at L/2 +
                                ' ArchingOnEnd. No upper clamp is applied on this branch.
                                If L0 >= (0.5 * mySegmentLength) And L0 < (0.5 * mySegmentLength) + ArchingOnEnd Then myArchingRatios(i) = Math.Max(mm1 + mm2 * (L0 - (0.5 * mySegmentLength)) / ArchingOnEnd, 0.0#)
                            Next
                        End If
                    Else
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, ArchingOnStart)
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 > (0.5 * mySegmentLength) - ArchingOnStart And L0 <= (0.5 * mySegmentLength) Then
                                    ' Overlap case for the start zone. The ramp is measured from
                                    ' L0 = 0 rather than from the window start, and is clamped to
                                    ' [0, 1].
                                    myArchingRatios(i) = Math.Min(Math.Max(1.0# - mm2 * (L0 / ArchingOnStart), 0.0#), 1.0#)
                                End If
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            Dim tArch As Double = Math.Max(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            ' Here tIdle is the far edge of the end window, capped at the segment
                            ' length. The factor is 1 - mm2 * (tIdle - L0) / ArchingOnEnd.
                            Dim tIdle As Double = Math.Min(mySegmentLength * 0.5 + ArchingOnEnd, mySegmentLength)
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 >= (0.5 * mySegmentLength) And L0 < (0.5 * mySegmentLength) + ArchingOnEnd Then myArchingRatios(i) = Math.Min(Math.Max(1.0# - mm2 * (tIdle - L0) / ArchingOnEnd, 0.0#), 1.0#)
                            Next
                        End If
                    End If

                Case 3
                    If myPerimeter.ConsiderArchOnStart Then
                        Dim tTopAtSegStart As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointStart.X, mySegmentPointStart.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegStart - ElevationOnSurface)
                        ArchingOnStart = Math.Max(DeltaElev * myPerimeter.ArchUser_aByH, 0.0#)
                    End If
                    If myPerimeter.ConsiderArchOnEnd Then
                        Dim tTopAtSegEnd As Double = myT_MATRIX.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        ElevationOnSurface = myT_MATRIX_3D.GetElevationAtXY(mySegmentPointEnd.X, mySegmentPointEnd.Y, StageIndex)
                        DeltaElev = Math.Abs(tTopAtSegEnd - ElevationOnSurface)
                        ArchingOnEnd = Math.Max(DeltaElev * myPerimeter.ArchUser_aByH, 0.0#)
                    End If
                    ' Same scaling as mode 4, but using the corner percentage. The corners keep at
                    ' least mm1 instead of dropping to 0 as in mode 1.
                    Dim mm1 = (myPerimeter.ArchPercentAtCorner / BinaryResources.GetDouble(88)) : Dim mm2 = (1.0# - mm1)
                    If ArchingOnStart + ArchingOnEnd <= mySegmentLength Then
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' The factor is mm1 at the start corner and rises to 1 at
                                ' ArchingOnStart. For example, with mm1 = 0.4 and ArchingOnStart =
                                ' 2, L0 = 1 gives 0.4 + 0.6 * 0.5 = 0.7.
                                If L0 <= ArchingOnStart Then myArchingRatios(i) = Math.Max(mm1 + mm2 * (L0 / ArchingOnStart), 0.0#)
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                ' Mirror of the start ramp. The factor is mm1 at the end corner
                                ' and 1 at L - ArchingOnEnd.
                                If L0 >= mySegmentLength - ArchingOnEnd Then myArchingRatios(i) = Math.Max(mm1 + mm2 * (mySegmentLength - L0) / ArchingOnEnd, 0.0#)
                            Next
                        End If
                    Else
                        If myPerimeter.ConsiderArchOnStart And ArchingOnStart > 0.0# Then
                            For i = myI To myS
                                Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, ArchingOnStart)
                                Dim tArch As Double = Math.Max(mySegmentLength * 0.5, ArchingOnStart)
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 < tIdle Then
                                    ' Same shift as in mode 1's overlap case: the ramp is squeezed
                                    ' into the first half, then floored at mm1 and clamped to [0,
                                    ' 1].
                                    L0 = L0 + ArchingOnStart - tIdle
                                    myArchingRatios(i) = Math.Min(Math.Max(mm1 + mm2 * L0 / ArchingOnStart, 0.0#), 1.0#)
                                End If
                            Next
                        End If
                        If myPerimeter.ConsiderArchOnEnd And ArchingOnEnd > 0.0# Then
                            Dim tArch As Double = Math.Max(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            Dim tIdle As Double = Math.Min(mySegmentLength * 0.5, mySegmentLength - ArchingOnEnd)
                            For i = myI To myS
                                Dim L0 = mySegPoint_ToProfilePoint_DX + Me.Results.SpanLength(i) - WallTotalThickness
                                If L0 > tArch Then
                                    ' End-side overlap ramp measured from tArch. The inner term is
                                    ' clamped at 0 before scaling, so the factor never falls below
                                    ' mm1.
                                    myArchingRatios(i) = Math.Min(mm1 + mm2 * (Math.Max(((tArch + ArchingOnEnd - L0) / ArchingOnEnd), 0.0#)), 1.0#)
                                End If
                            Next
                        End If
                    End If

            End Select
            ' Indices outside myI..DoProfileLast come back as 0.0, not 1.0.
            Return myArchingRatios
        End Function
        ''' <summary>
        ''' Total self weight of the waler: weight per unit length of the assigned section times the
        ''' full length from ReturnLength (called with True). Any WalerSectionType other than 0, 1
        ''' or 2 returns 0.
        ''' </summary>
        Public Function TotalWeight(ByRef SegmentPoints As List(Of NodeTools.Node), ByRef SegmentList As List(Of GeometryHelpers.NodeWithLayers), ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef ListOfSteelSections As List(Of WaleSectionModule.WaleSection), ByRef ListOfConcreteSections As MaterialRoutines.Material(), ByRef ListOfCustomSections As List(Of BeamJackModule.JackBeam), ByRef ListOfSolidRectangularConcreteSections As List(Of TimberSectionLibrary.TimberSection), ByRef bw As ProjectInfoHelper.ProjectInfo2, ByRef AllWalls As List(Of Waler)) As Double
            Dim myFullLength = ReturnLength(SegmentPoints, SegmentList, WallPerimeters, AllWalls, True)
            Dim mySelfWeight As Double = 0.0#
            Select Case Me.WalerSectionType
                Case 0
                    ' Steel type 0 takes the beam's W, multiplied by the beam count when several
                    ' beams are used. Any other steel type takes the SL weight instead.
                    If ListOfSteelSections(Me.WL_Index).Type = 0 Then
                        mySelfWeight = ListOfSteelSections(Me.WL_Index).BM.W
                        If ListOfSteelSections(Me.WL_Index).UseMultipleBeams Then mySelfWeight = mySelfWeight * ListOfSteelSections(Me.WL_Index).nBeams
                    Else
                        mySelfWeight = ListOfSteelSections(Me.WL_Index).SL.Weight
                    End If
                Case 1 : mySelfWeight = ListOfCustomSections(Me.WL_Index).PrimaryBeam.W
                ' Type 2 reads the timber section list, and its weight is worked out from the
                ' concrete materials and the project info.
                Case 2 : mySelfWeight = ListOfSolidRectangularConcreteSections(Me.WL_Index).GetWeight(ListOfConcreteSections, bw)
            End Select
            Return mySelfWeight * myFullLength
        End Function
        ''' <summary>
        ''' Assigns iDELTA as the new elevation rather than adding it to the current one.
        ''' </summary>
        Public Sub MoveElevation(ByRef iDELTA As Double)
            Me.Elevation = iDELTA
        End Sub
        ''' <summary>
        ''' Moves every waler that sits at the lowest available 3D level for this stage, within a
        ''' tolerance of 0.5, to the elevation iDELTA. Walers at other elevations are left as they
        ''' are.
        ''' </summary>
        Public Shared Sub MoveElevation(ByRef AllWalls As List(Of Waler), ByRef iDELTA As Double, ByRef StageIndex As Integer, ByRef bW As Integer, ByRef ba As CountryLookup.ProjectModel)
            Dim LOWEST_AVAILABLE_SLAB As Double = CountryLookup.ProjectModel.Return_3D_LowestLevel(StageIndex, ba.Walers, bW, ba)
            For i = 0 To AllWalls.Count - 1
                ' An exception for one waler is caught and ignored, so the loop goes on to the
                ' rest.
                Try
                    Dim LASTTOP = Math.Min(StageIndex, AllWalls(i).IsActive.GetUpperBound(0))
                    If GeometryHelpers.VAL_IsWithinTolerance(AllWalls(i).Elevation, LOWEST_AVAILABLE_SLAB, 0.5) Then
                        AllWalls(i).MoveElevation(iDELTA)
                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub


        ''' <summary>
        ''' Tries every steel section on this waler in turn and returns the index chosen, or -1 when
        ''' the previous section is kept. WL_Index and Results are changed while the method runs and
        ''' are set again at the end.
        ''' </summary>
        Public Function OptimizeFromAvailableSectionList(ByRef ListOfSteelSections As List(Of WaleSectionModule.WaleSection), ByRef StageIndex As Integer, ByRef ListOfConcreteSections As SummaryTableBuilder.DesignSection(), ByRef OnlyChooseFromPreviousStage As Boolean, ByRef ba As CountryLookup.ProjectModel, Optional fVal As Double = 1.0#) As Integer
            Dim ListCount = ListOfSteelSections.Count - 1
            Dim myRatio(ListCount) As Double
            Dim myV(ListCount) As Double
            ' Starting upper bound for the lightest weight, read from BinaryResources. A section
            ' weighing at least this much can never become iMin.
            Dim myMin As Double = BinaryResources.GetDouble(406)
            Dim SuitableSect(ListCount) As Boolean
            Dim iMin As Integer = -1
            Dim OldWL_Index = Me.WL_Index
            Dim myDS_Index As Integer = ba.WallPerimeters(Me.WP_Index).DS_Index
            ' Design-section index of this waler's perimeter, clamped into the bounds of
            ' ListOfConcreteSections before it is used as an index.
            myDS_Index = Math.Max(Math.Min(myDS_Index, ListOfConcreteSections.GetUpperBound(0)), 0)
            For i = 0 To ListCount
                myV(i) = ListOfSteelSections(i).BM.W
                If ListOfSteelSections(i).UseMultipleBeams Then myV(i) = myV(i) * ListOfSteelSections(i).nBeams
                ' Capacity checks read WL_Index, so it is switched to the candidate and the stress
                ' maxima are reset before each run. Otherwise an earlier candidate's peaks would
                ' carry over.
                WL_Index = i
                Results.StressCheckMax = 0.0#
                Results.StressCheckMaxV = 0.0#
                ResetWalerBeamStressChecks(Results.RES, Results.SpanLength.GetUpperBound(0))
                Me.PerformCapacityChecks(StageIndex, ListOfConcreteSections(myDS_Index), ba, True, Nothing)
                ' Utilisation is the larger of the two stress-check maxima. A section passes when
                ' this is at most fVal, and the lightest passing section becomes iMin.
                myRatio(i) = Math.Max(Results.StressCheckMax, Results.StressCheckMaxV)
                If myRatio(i) <= fVal Then
                    'Suitable Section:
                    SuitableSect(i) = True
                    If myV(i) < myMin Then
                        'This is the lowest weight section:
                        iMin = i : myMin = myV(i)
                    End If
                End If
            Next


            ' In interactive mode the user picks from a list. The list takes sections with 0 <
            ' ratio <= 1, a fixed bound rather than fVal, and the choice overrides the automatic
            ' lightest pick.
            If Not OnlyChooseFromPreviousStage Then
                Dim myCount As Integer = -1
                Dim myStringList_Name(), myStringList_Text() As String
                Dim myStringList_Value() As Integer
                Dim myListD() As Double
                For i = 0 To ListCount
                    If myRatio(i) <= 1.0# And myRatio(i) > 0.0# Then
                        myCount = myCount + 1
                        ReDim Preserve myStringList_Value(myCount)
                        ReDim Preserve myListD(myCount)
                        ReDim Preserve myStringList_Text(myCount)
                        myStringList_Value(myCount) = i : myListD(myCount) = myV(i)
                        ' Each entry is the section name, a tab, and the ratio rounded to 2
                        ' decimals.
                        myStringList_Text(myCount) = ListOfSteelSections(i).Name & vbTab & Math.Round(myRatio(i), 2)
                    End If
                Next
                If myCount >= 0 Then
                    'Now display the list of sections to select from:
                    SteelBeamXml.SortListRedesignList(myListD, myStringList_Value, myStringList_Text, Data_Specs.sgDesignParameterName.uTonsSteel, ba.GeneralInfo, myStringList_Name, True)
                    Dim myMsg = "Select a Waler section to for perimeter " & Me.Name
                    Dim FORMX = New HelixPile.FRM_OptimizeSlabsSelect(myStringList_Value, myListD, myStringList_Name, StageIndex, myMsg)
                    ' The form returns a position in the sorted list, which is mapped back to a
                    ' section index through myStringList_Value.
                    iMin = myStringList_Value(FORMX.MyVAL)
                End If
            End If

            ' The checks are run again on the final choice, so that Results describe the section
            ' that is kept and not the last one tried in the loop.
            If iMin >= 0 Then
                Me.WL_Index = iMin
                Results.StressCheckMax = 0.0#
                Results.StressCheckMaxV = 0.0#
                ResetWalerBeamStressChecks(Results.RES, Results.SpanLength.GetUpperBound(0))
                Me.PerformCapacityChecks(StageIndex, ListOfConcreteSections(myDS_Index), ba, True, Nothing)
            Else
                Me.WL_Index = OldWL_Index
            End If

            Return iMin 'imin = -1 --> OLD SECTION WAS KEPT

        End Function

        ''' <summary>
        ''' Returns the first waler whose Tag matches exactly, or Nothing when none does.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef AllWalls As List(Of Waler), ByRef iTAG As String) As Waler
            For Each mW In AllWalls
                If mW.Tag = iTAG Then Return mW
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the list position of the first waler with a matching Tag, or -1.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef AllWalls As List(Of Waler), ByRef iTAG As String) As Integer
            Dim myCount As Integer = -1
            For Each mW In AllWalls
                myCount = myCount + 1
                If mW.Tag = iTAG Then Return myCount
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Searches from StartIndex onward, so a caller can pass the last hit + 1 to find the next
        ''' match. A negative iWP_Index turns off the perimeter filter. iWS_Index is only tested
        ''' when the perimeter matches and iWS_Index &gt;= 0. The depth test, when used, needs exact
        ''' equality.
        ''' </summary>
        Public Shared Function ReturnIndexFromMatchingCriteria(ByRef T As List(Of Waler), ByRef iWP_Index As Integer, ByRef iWS_Index As Integer, ByRef StartIndex As Integer, UseDepth As Boolean, ByRef iDepth As Double) As Integer
            If T Is Nothing Then Return -1
            If T.Count = 0 Then Return -1
            ' A negative StartIndex is treated as 0. A start past the end returns -1 without
            ' searching.
            Dim myA As Integer = Math.Max(StartIndex, 0) : If myA > T.Count - 1 Then Return -1
            For i = myA To T.Count - 1
                Dim DoCont As Boolean = True

                If DoCont Then
                    If iWP_Index >= 0 Then
                        If T(i).WP_Index <> iWP_Index Then
                            DoCont = False
                        Else
                            If iWS_Index >= 0 Then
                                If T(i).WS_Index <> iWS_Index Then DoCont = False
                            End If
                        End If
                    End If
                End If
                If UseDepth Then
                    If T(i).Elevation <> iDepth Then DoCont = False
                End If
                If DoCont Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Collects the walers on one perimeter. A null or empty input returns Nothing rather than
        ''' an empty list, and a negative index returns an empty list.
        ''' </summary>
        Public Shared Function ReturnListOnWallPerimeter(ByRef iPerimeterIndex As Integer, ByRef allWalls As List(Of Waler)) As List(Of Waler)
            If allWalls Is Nothing Then Return Nothing
            If allWalls.Count = 0 Then Return Nothing
            Dim myList = New List(Of Waler)
            For i = 0 To allWalls.Count - 1
                If True Then
                    If iPerimeterIndex >= 0 Then
                        If allWalls(i).WP_Index = iPerimeterIndex Then
                            myList.Add(allWalls(i))
                        End If
                    End If
                End If
            Next
            Return myList
        End Function
        ''' <summary>
        ''' Same filter as the overload above, plus an elevation match after both values are rounded
        ''' to 2 decimals. For example, 5.004 and 4.996 both round to 5.00 and match.
        ''' </summary>
        Public Shared Function ReturnListOnWallPerimeter(ByRef iPerimeterIndex As Integer, ByRef allWalls As List(Of Waler), ByRef Depth As Double) As List(Of Waler)
            If allWalls Is Nothing Then Return Nothing
            If allWalls.Count = 0 Then Return Nothing
            Dim myList = New List(Of Waler)
            For i = 0 To allWalls.Count - 1
                If True Then
                    If iPerimeterIndex >= 0 Then
                        If allWalls(i).WP_Index = iPerimeterIndex Then
                            If Math.Round(Depth, 2) = Math.Round(allWalls(i).Elevation, 2) Then
                                myList.Add(allWalls(i))
                            End If
                        End If
                    End If
                End If
            Next
            Return myList
        End Function
        ''' <summary>
        ''' Returns positions in allWalls instead of the walers, using the same perimeter and
        ''' rounded-depth tests. Null or empty input again returns Nothing.
        ''' </summary>
        Public Shared Function ReturnIndexListOnWallPerimeter(ByRef iPerimeterIndex As Integer, ByRef allWalls As List(Of Waler), ByRef Depth As Double) As List(Of Integer)
            If allWalls Is Nothing Then Return Nothing
            If allWalls.Count = 0 Then Return Nothing
            Dim myList = New List(Of Integer)
            For i = 0 To allWalls.Count - 1
                If True Then
                    If iPerimeterIndex >= 0 Then
                        If allWalls(i).WP_Index = iPerimeterIndex Then
                            If Math.Round(Depth, 2) = Math.Round(allWalls(i).Elevation, 2) Then
                                myList.Add(i)
                            End If
                        End If
                    End If
                End If
            Next
            Return myList
        End Function
        ''' <summary>
        ''' StageIndex is capped at the last entry of IsActive, so later stages reuse the last
        ''' stored flag. A negative StageIndex is not clamped. When UserActive is off, the result is
        ''' False for every stage.
        ''' </summary>
        Public Function ReturnIsActive(ByRef StageIndex As Integer) As Boolean
            If Me.UserActive = True Then
                Return Me.IsActive(Math.Min(StageIndex, Me.IsActive.GetUpperBound(0)))
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Fills the ByRef outputs with this waler's section properties for the finite-element
        ''' model: area, E, both inertias, torsion constant, shear modulus, self weight and Poisson
        ''' ratio. EI is always set to 1e10. Which section list is read depends on WalerSectionType.
        ''' </summary>
        Public Sub SetFEMProperties(ByRef ba As CountryLookup.ProjectModel, ByRef A As Double, ByRef Ixx As Double, ByRef Iyy As Double, ByRef E4 As Double, ByRef G4 As Double, ByRef Jaq As Double, ByRef WSELFG As Double, ByRef EI As Double, ByRef imuc As Double)
            EI = 10000000000.0#
            Select Case Me.WalerSectionType
                Case 0 'Steel
                    Select Case ba.DesignLoads(Me.WL_Index).Type
                        Case 0
                            A = ba.DesignLoads(Me.WL_Index).BM.A
                            E4 = ba.Steel(ba.DesignLoads(Me.WL_Index).SteelMatIndex).ElasticModulus
                            ' Self weight is area times unit weight times Span squared. It is
                            ' taken from the unscaled area, before A is scaled at the end of the
                            ' method.
                            WSELFG = A * ba.Steel(ba.DesignLoads(Me.WL_Index).SteelMatIndex).UnitWeight * ba.GeneralInfo.Span ^ 2.0#
                            Ixx = ba.DesignLoads(Me.WL_Index).BM.Ixx
                            Iyy = ba.DesignLoads(Me.WL_Index).BM.Iyy
                            Jaq = ba.DesignLoads(Me.WL_Index).BM.J
                            imuc = ba.Steel(ba.Corners(Me.WL_Index).SteelMatIndex).PoissonRatio
                            If imuc <= 0.0# Then imuc = 0.28
                            ' For multiple beams, the area, both inertias, the torsion constant
                            ' and the self weight are all multiplied by the beam count.
                            If ba.DesignLoads(Me.WL_Index).UseMultipleBeams Then
                                Dim nBeams = ba.DesignLoads(Me.WL_Index).nBeams
                                A = A * nBeams
                                Ixx = Ixx * nBeams
                                Iyy = Iyy * nBeams
                                Jaq = Jaq * nBeams
                                WSELFG = WSELFG * nBeams
                            End If
                        Case 1
                            A = ba.DesignLoads(Me.WL_Index).SL.Area
                            E4 = ba.Concrete(ba.DesignLoads(Me.WL_Index).ConcMatIndex).ElasticModulus
                            WSELFG = A * ba.Concrete(ba.DesignLoads(Me.WL_Index).ConcMatIndex).UnitWeight * ba.GeneralInfo.Span ^ 2.0#
                            Ixx = SteelBeamXml.RectIxx(ba.DesignLoads(Me.WL_Index).SL.FlangeWidth, ba.DesignLoads(Me.WL_Index).SL.Height)
                            Iyy = SteelBeamXml.RectIxx(ba.DesignLoads(Me.WL_Index).SL.Height, ba.DesignLoads(Me.WL_Index).SL.FlangeWidth)
                            ' For this section type and the rectangular sections below, the
                            ' torsion constant is taken as sqrt(Ixx^2 + Iyy^2).
                            Jaq = Math.Sqrt(Ixx ^ 2.0# + Iyy ^ 2.0#)
                            If imuc <= 0.0# Then imuc = 0.28
                    End Select
                Case 1 'Custom Steel
                    A = ba.Connectors2(Me.WL_Index).PrimaryBeam.A
                    WSELFG = A * ba.Steel(0).UnitWeight * ba.GeneralInfo.Span ^ 2.0#
                    E4 = ba.Connectors2(Me.WL_Index).PrimaryBeam.E
                    Ixx = ba.Connectors2(Me.WL_Index).PrimaryBeam.Ixx
                    Iyy = ba.Connectors2(Me.WL_Index).PrimaryBeam.Iyy
                    Jaq = ba.Connectors2(Me.WL_Index).PrimaryBeam.J
                    imuc = ba.Steel(0).PoissonRatio
                    If imuc <= 0.0# Then imuc = 0.28
                Case 2 'Timber
                    A = ba.Bearings(Me.WL_Index).Area
                    E4 = ba.Bearings(Me.WL_Index).ReturnE(ba.GeneralInfo, ba.StructuralMaterials)
                    WSELFG = A * ba.StructuralMaterials(ba.Bearings(Me.WL_Index).TimbMatIndex).UnitWeight * ba.GeneralInfo.Span ^ 2.0#
                    Ixx = ba.Bearings(Me.WL_Index).ReturnIxx()
                    Iyy = ba.Bearings(Me.WL_Index).ReturnIyy()
                    Jaq = Math.Sqrt(Ixx ^ 2.0# + Iyy ^ 2.0#)
                    imuc = ba.StructuralMaterials(ba.Bearings(Me.WL_Index).TimbMatIndex).PoissonRatio
                    ' The timber default Poisson ratio is 1.0, which gives G = E/4. The other
                    ' section types default to 0.28, which gives G = E/2.56.
                    If imuc <= 0.0# Then imuc = 1.0
                Case 3 'Solid rectangular beam
                    A = ba.DesignLoads(Me.WL_Index).SL.Area
                    E4 = ba.Concrete(ba.DesignLoads(Me.WL_Index).SL.ConcMatIndex).ElasticModulus
                    imuc = ba.Concrete(ba.DesignLoads(Me.WL_Index).SL.ConcMatIndex).PoissonRatio
                    WSELFG = A * ba.Concrete(ba.DesignLoads(Me.WL_Index).ConcMatIndex).UnitWeight * ba.GeneralInfo.Span ^ 2.0#
                    Ixx = ba.DesignLoads(Me.WL_Index).SL.MomentOfInertiaX
                    Iyy = ba.DesignLoads(Me.WL_Index).SL.InertiaY
                    Jaq = Math.Sqrt(Ixx ^ 2.0# + Iyy ^ 2.0#)
                    If imuc <= 0.0# Then imuc = 0.28
            End Select

            ' Each property is multiplied by Span to the power of its length dimension: 2 for
            ' area, 4 for the inertias and the torsion constant. E is scaled by Ratio / Span^2.
            A = A * ba.GeneralInfo.Span ^ 2.0#
            E4 = E4 * (ba.GeneralInfo.Ratio / ba.GeneralInfo.Span ^ 2.0#)
            Ixx = Ixx * ba.GeneralInfo.Span ^ 4.0#
            Iyy = Iyy * ba.GeneralInfo.Span ^ 4.0#
            Jaq = Jaq * ba.GeneralInfo.Span ^ 4.0#
            ' The shear modulus comes from the already scaled E and the Poisson ratio, using G = E
            ' / (2(1 + ν)).
            G4 = E4 / (2.0# * (1.0# + imuc))

        End Sub
    End Class

End Module
