Imports System.Numerics
Imports System.Drawing.Drawing2D
Imports MathNet.Numerics
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports OpenTK
Imports GeometryLibNet
Imports OpenTK.Graphics.OpenGL
Imports DevExpress.XtraReports.UI
Imports GMap.NET.MapProviders
Imports DeepExLinkCsharp

Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ' 2023-0913


        ''' <summary>
        ''' Builds Slices from the trial surface in xPoints and yPoints, one slice per segment. It
        ''' then applies driving side, neighbour continuity, tension crack, wall and seismic
        ''' settings in that order. Needs at least two points. With exactly two, a third point is
        ''' inserted, giving one inner slice and the end slice.
        ''' </summary>
        Public Sub SetSlicesFromPoints(ByRef stageIndex As Integer, ByRef drivingSide As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeStability2.SlopeSearchSettings, ByRef centerPoint As SlopeStability2.SlipPoint, ByRef radius As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByVal optionFlag As Boolean, ByRef extraX() As Double, ByRef extraY() As Double, ByRef forceVertical As Boolean, ByRef surfaceLine As SurfaceLineModule.SurfaceLine, ByRef useSlopeCode As Boolean, ByRef useSideSlopes As Boolean, ByRef sideValue As Double, ByRef sideFlag As Boolean, ByRef xPoints() As Double, ByRef yPoints() As Double, ByRef useEarthquake As Boolean, ByRef project As CountryLookup.ProjectModel, ByVal isRctaMethod As Boolean)

            Dim sliceIndex As Integer
            ' The upper bound minus one is both the index of the end slice and the number of inner
            ' slices. Example: five points give lastIndex 3, inner slices 0 to 2, and end slice 3.
            Dim lastIndex As Integer = xPoints.GetUpperBound(0) - 1
            Dim sliceLabel As String = Nothing

            ' With two points the inner loop below would be empty. Inserting a point at index 1 in
            ' both arrays gives lastIndex 1 and keeps x and y paired.
            If lastIndex = 0 Then
                GeometryHelpers.Array_InsertPoint(xPoints, BinaryResources.GetDouble(17) * (xPoints(1) + xPoints(0)), 1)
                GeometryHelpers.Array_InsertPoint(yPoints, BinaryResources.GetDouble(17) * (yPoints(1) + yPoints(0)), 1)
                lastIndex = xPoints.GetUpperBound(0) - 1
            End If

            ' Replaces any slices left from an earlier call.
            ReDim Slices(lastIndex)

            Dim side As Integer = drivingSide
            ' As of V16 in DeepEX I added the option to allow DR_Side = -1 for cases where the elevation view is such that the slices points towards the left instead of the right.  Thus whereas
            ' the normal option has the driving side as 1 with the actual vlues of toe and crest depending on the coordinates used, in Reverse mode we just set the driving side as -1 and reverse all the
            ' calcs.
            Dim allowVertical As Boolean  ' allow vertical slices 2024-1021
            ' allowVertical is true when vertical slices are forced, the section has soil zones,
            ' or the first wall's water flag is set for this stage. Only then is the neighbour
            ' copy below skipped.
            If forceVertical = True Then
                allowVertical = True
            End If
            If section.SoilZones.Count > 0 Then
                allowVertical = True
            End If
            If section.Walls(0).Stages(stageIndex).WaterData.UseWaterLine = True Then
                allowVertical = True
            End If
            ' Modes -1 and 1 fix the side. Mode 2 compares the end elevations, but only when there
            ' are more than two slices. Equal ends, and any other mode, keep the caller's
            ' drivingSide.
            Select Case searchSettings.DrivingSideMode
                Case -1
                    '   New scheme to force to always go from R to L
                    side = -1
                Case 1
                    side = 1
                Case 2
                    If lastIndex > 1 Then
                        ' Use coordinates to figure out whether we have to go right to left (-1) or left to right (1)
                        If yPoints(0) > yPoints(lastIndex) Then
                            side = -1
                        ElseIf yPoints(lastIndex) > yPoints(0) Then
                            side = 1
                        End If
                    End If

            End Select

            Dim edgeFlag As Boolean
            For sliceIndex = 0 To lastIndex - 1
                edgeFlag = False
                Slices(sliceIndex) = New SlopeStability2.Slice(sliceIndex, xPoints(sliceIndex), xPoints(sliceIndex + 1), yPoints(sliceIndex), yPoints(sliceIndex + 1), section, stageIndex, project)
                Slices(sliceIndex).DR_Side = side
                ' Only the first slice is flagged as the edge when the side is 1. The end slice
                ' gets the flag instead when drivingSide is -1.
                If sliceIndex = 0 And side = 1 Then
                    edgeFlag = True
                End If

                Slices(sliceIndex).SetSliceParameters(section, boring, stageIndex, soilLayers, codeSet, side, sliceLabel, True, True, allowVertical, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, edgeFlag, useSideSlopes, sideValue, project, searchSettings.UseRu, searchSettings.Ru, searchSettings.HoekBrownMode, searchSettings, isRctaMethod)
            Next

            ' The first slice's base may not start above its head. When it does, the base is
            ' lowered to the head and Capacity is reset to a stored value.
            If Slices(0).BottomLeftY > Slices(0).LeftHead Then
                Slices(0).BottomLeftY = Slices(0).LeftHead
                Slices(0).Capacity = BinaryResources.GetDouble(8)
            End If

            '   organize last slice
            sliceIndex = lastIndex
            ' The end slice is built separately and always allows vertical slices, whatever
            ' allowVertical is.
            Slices(sliceIndex) = New SlopeStability2.Slice(sliceIndex, xPoints(sliceIndex), xPoints(sliceIndex + 1), yPoints(sliceIndex), yPoints(sliceIndex + 1), section, stageIndex, project)
            Slices(sliceIndex).DR_Side = drivingSide
            edgeFlag = False
            If drivingSide = -1 Then
                edgeFlag = True
            End If

            Slices(sliceIndex).SetSliceParameters(section, boring, stageIndex, soilLayers, codeSet, side, sliceLabel, True, True, True, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, edgeFlag, useSideSlopes, sideValue, project, searchSettings.UseRu, searchSettings.Ru, searchSettings.HoekBrownMode, searchSettings, isRctaMethod)

            ' Runs only after every slice, including the end slice, exists, because each inner
            ' slice copies its right-edge values from the left-edge values of the next slice.
            ' Slices tied to a wall (WallIndex of 0 or more) keep their own values. Without this
            ' copy, two neighbours could report different water, load and seismic values on the
            ' edge they share.
            If allowVertical = False Then
                For sliceIndex = 0 To lastIndex - 1
                    '   no slice crossover of ELs/GWT
                    If Slices(sliceIndex).WallIndex < 0 Then
                        Slices(sliceIndex).RightBaseAngle = Slices(sliceIndex + 1).Depth
                        Slices(sliceIndex).Acceleration = Slices(sliceIndex + 1).LeftC
                        Slices(sliceIndex).Kappa = Slices(sliceIndex + 1).ForwardIncrement
                        Slices(sliceIndex).RightSurfaceY = Slices(sliceIndex + 1).Eta
                        Slices(sliceIndex).CentroidRightX = Slices(sliceIndex + 1).CentroidLeftX
                        '   GWT, EL, PWP conditions
                        Slices(sliceIndex).Abscissa = Slices(sliceIndex + 1).MomentCoefficientLeft
                        Slices(sliceIndex).Elevation = Slices(sliceIndex + 1).Surcharge
                        Slices(sliceIndex).Margin = Slices(sliceIndex + 1).Factor
                        Slices(sliceIndex).Demand = Slices(sliceIndex + 1).Capacity
                        '   seismic
                        Slices(sliceIndex).Energy = Slices(sliceIndex + 1).LeftRockQu
                        Slices(sliceIndex).Phase = Slices(sliceIndex + 1).EndNode
                        Slices(sliceIndex).Ratio = Slices(sliceIndex + 1).Friction
                        Slices(sliceIndex).Alpha = Slices(sliceIndex + 1).Cohesion
                        Slices(sliceIndex).Beta = Slices(sliceIndex + 1).Density
                        Slices(sliceIndex).Gamma3 = Slices(sliceIndex + 1).LeftGsi
                        Slices(sliceIndex).Delta = Slices(sliceIndex + 1).LeftMi
                        Slices(sliceIndex).Epsilon = Slices(sliceIndex + 1).LeftDhb
                        '   misc. conditions
                        Slices(sliceIndex).Iteration = Slices(sliceIndex + 1).FirstMode

                        ' Copying values does not move geometry. When the shared edge's head or
                        ' base elevation still differs between the two slices, the slice is
                        ' recomputed with the first two flags False.
                        If Slices(sliceIndex).RightHead <> Slices(sliceIndex + 1).LeftHead Or Slices(sliceIndex).BottomLevel <> Slices(sliceIndex + 1).BottomLeftY Then
                            Slices(sliceIndex).SetSliceParameters(section, boring, stageIndex, soilLayers, codeSet, drivingSide, sliceLabel, False, False, True, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, False, useSideSlopes, sideValue, project, searchSettings.UseRu, searchSettings.Ru, searchSettings.HoekBrownMode, searchSettings, isRctaMethod)
                        End If

                        '   09-0803 If slopes in condition calc. then pass those side slope conditions on to the middle slices that adjoin them
                        '   07-0201
                        If useSideSlopes Then
                            Slices(sliceIndex).PassSideParameters(Slices(sliceIndex + 1), Slices(sliceIndex), False)
                        End If
                    End If
                Next
            End If

            If searchSettings.UseTensionCrack Then
                If searchSettings.Crack_FillWithWater = True Then
                    ' A drivingSide of 0 is treated like -1, so the water-filled crack goes on
                    ' slice 0; otherwise it goes on the end slice.
                    If drivingSide <= 0 Then
                        Slices(0).SetTensionSlice(-1, True, section.Walls(0).GroundWater, section.ProjectInfo)
                    Else
                        Slices(lastIndex).SetTensionSlice(1, True, section.Walls(0).GroundWater, section.ProjectInfo)
                    End If
                End If

                '   2023-0913
                CrackDepth = BinaryResources.GetDouble(8)
                ' Measured on the same slice chosen for the crack, as head minus base left
                ' elevation; e.g. 12.0 - 9.5 = 2.5. Without a tension crack, this method leaves
                ' CrackDepth unchanged.
                If drivingSide <= 0 Then
                    '   toe slice has crack
                    CrackDepth = Slices(0).LeftHead - Slices(0).BottomLeftY
                Else
                    '   last slice has crack
                    CrackDepth = Slices(Slices.GetUpperBound(0)).LeftHead - Slices(Slices.GetUpperBound(0)).BottomLeftY
                End If


            End If


            ' Includes the end slice.
            If useSideSlopes Then
                For sliceIndex = 0 To lastIndex
                    Slices(sliceIndex).SideSliceSetTribDX()
                Next
            End If

            '   check for walls
            Dim pointX As Double = BinaryResources.GetDouble(8)
            Dim pointY As Double
            Dim leftInside, crossesPath As Boolean
            Dim wallIndex As Integer
            ' The upper bound is inclusive, so GetNumberOfWalls() is used here as the last wall
            ' index.
            For wallIndex = 0 To section.GetNumberOfWalls()
                If section.BaseWallIsActive(wallIndex, stageIndex) Then
                    If section.Walls(wallIndex).MyWall.WallType() <> BinaryResources.GetInt(18) Then
                        Dim wallX As Double = section.Walls(wallIndex).MyWall.X
                        Dim surfaceX As Double = section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).X
                        Dim midX As Double = BinaryResources.GetDouble(17) * (wallX + surfaceX)
                        ' Only the first slice whose x range holds midX is changed, so a value on
                        ' a shared edge goes to the left slice. The end slice is not checked.
                        ' Factor and Margin both end at the larger of the two.
                        For sliceIndex = 0 To Slices.GetUpperBound(0) - 1
                            If Slices(sliceIndex).LeftX <= midX And midX <= Slices(sliceIndex).RightX Then
                                Slices(sliceIndex).Factor = Math.Max(Slices(sliceIndex).Factor, Slices(sliceIndex).Margin)
                                Slices(sliceIndex).Margin = Slices(sliceIndex).Factor
                                Exit For
                            End If
                        Next
                    Else
                        '   Using a RT wall
                        '   This is not commonly performed, so I think it took a long time to get this working correctly.
                        '   We cannot simply increase the load at a slice above the RT_wall by taking into account all the soil area layers above the mid-point of the slice to the top of the rt-wall (by default a slice top
                        '   elevation is equal to the top of RT wall).  Doing so leads to an inaccurate summary calc. - when RCTA method output used.  If Soil layers are taken away from sliding mass to the left of the 
                        '   RT wall and added on to the right of the RT back face (left side of slices adjacent to the wall) then the horizontal summary force will come out the same as found with individual slice calcs.

                        If isRctaMethod = True Then
                            '   only true for RCTA method
                            Dim pathStartX As Double = section.Walls(wallIndex).TieRods.NodeX(0)
                            Dim pathMaxX As Double = GeometryHelpers.Array_FindMax(section.Walls(wallIndex).TieRods.NodeX)
                            For sliceIndex = 0 To Slices.GetUpperBound(0) - 1
                                ' Only slices lying wholly between the polygon's first x and its
                                ' largest x are tested.
                                If Slices(sliceIndex).LeftX >= pathStartX And Slices(sliceIndex).RightX <= pathMaxX Then
                                    Dim rightInside As Boolean = section.Walls(wallIndex).TieRods.PointIsWithin(Slices(sliceIndex).RightX, Slices(sliceIndex).BottomLevel)
                                    If rightInside = False Then leftInside = section.Walls(wallIndex).TieRods.PointIsWithin(Slices(sliceIndex).LeftX, Slices(sliceIndex).BottomLeftY)
                                    If rightInside = True And leftInside = True Then
                                        crossesPath = GeometryHelpers.Path_Segment_Intersect_Array(section.Walls(wallIndex).TieRods.NodeX, section.Walls(wallIndex).TieRods.NodeY, Slices(sliceIndex).LeftX, Slices(sliceIndex).BottomLeftY, Slices(sliceIndex).RightX, Slices(sliceIndex).BottomLevel, pointX, pointY)
                                    End If

                                    ' A slice counts when either base end lies inside the wall
                                    ' polygon or its base crosses the polygon outline. Such slices
                                    ' get one fixed cohesion in LeftC, Acceleration and Cohesion2.
                                    If rightInside = True Or leftInside = True Or crossesPath = True Then
                                        '   Work with SI values for the project and then convert to a US value if necessary
                                        If section.ProjectInfo.UnitSystem > 1 Then
                                            ' The stored SI value is scaled by the ratio of table
                                            ' entry 1 to the entry for the project's unit system,
                                            ' so all three fields hold the same converted value.
                                            Slices(sliceIndex).LeftC = BinaryResources.GetDouble(476) * UnitConversions.MaterialTable(1).CohesionCoefficient / UnitConversions.MaterialTable(section.ProjectInfo.UnitSystem - 1).CohesionCoefficient
                                            Slices(sliceIndex).Acceleration = Slices(sliceIndex).LeftC
                                            Slices(sliceIndex).Cohesion2 = Slices(sliceIndex).LeftC
                                        Else
                                            Slices(sliceIndex).LeftC = BinaryResources.GetDouble(88)
                                            Slices(sliceIndex).Acceleration = BinaryResources.GetDouble(88)
                                            Slices(sliceIndex).Cohesion2 = BinaryResources.GetDouble(88)
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' Runs for every active RT wall, whether or not the RCTA cohesion step
                        ' above ran.
                        AdjustSlicesForRTwall(wallIndex, section, boring, stageIndex, soilLayers, codeSet, drivingSide, sliceLabel, False, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, False, useSideSlopes, sideValue, project, searchSettings.UseRu, searchSettings.Ru, searchSettings.HoekBrownMode, searchSettings, isRctaMethod)

                    End If
                End If
            Next

            ' Runs after all wall edits, so weights and averages reflect the changed heads and
            ' cohesions.
            For sliceIndex = 0 To lastIndex
                '   set EL in slices for any case condition
                Slices(sliceIndex).CalculateWeightAndAverageParameters(Slices(sliceIndex))
                Slices(sliceIndex).SetRadius(centerPoint.X, centerPoint.Y)

                '   set trib ELs
                pointX = (Slices(sliceIndex).LeftX + Slices(sliceIndex).RightX) * BinaryResources.GetDouble(17)
                ' Horizontal offset from pointX to the centre; positive when pointX lies left of
                ' the centre.
                Slices(sliceIndex).Depth2 = centerPoint.X - pointX
            Next

            '   Set array of earthquake and water forces on the trial slice
            If useEarthquake = True Then
                ' The horizontal term takes the opposite sign of drivingSide, and the vertical
                ' term carries no side sign. Example: drivingSide 1, EQ_ax 0.1 and F_EQ 1 give
                ' Curvature -0.1; with drivingSide -1 the same inputs give +0.1.
                If useSlopeCode = False Then
                    For sliceIndex = 0 To lastIndex
                        '   surface
                        Slices(sliceIndex).Curvature = (0 - drivingSide) * section.Walls(0).Stages(stageIndex).EQ_ax * codeSet.Cases(0).F_EQ
                        Slices(sliceIndex).Anchor = section.Walls(0).Stages(stageIndex).EQ_ay * codeSet.Cases(0).F_EQ

                        '   surcharge
                        Slices(sliceIndex).ExtraLoadY3 = Slices(sliceIndex).LoadFactor * section.Walls(0).Stages(stageIndex).EQ_ay * codeSet.Cases(0).F_EQ
                        ' Same sign rule as Curvature, scaled by LoadFactor. Example: LoadFactor
                        ' 20, EQ_ax 0.1, drivingSide -1 and F_EQ 1 give Bearing 2.
                        Slices(sliceIndex).Bearing = -Slices(sliceIndex).LoadFactor * section.Walls(0).Stages(stageIndex).EQ_ax * drivingSide * codeSet.Cases(0).F_EQ
                    Next
                Else
                    '   seep/slope slice code special case
                    Dim slopeCodeSet As SoilCodeDefaults.SoilCodeSet
                    slopeCodeSet = New SoilCodeDefaults.SoilCodeSet(0)
                    ' Only F_EQ of this single built case is read below, in place of the F_EQ from
                    ' codeSet.
                    slopeCodeSet.Cases(0) = SlopeStability2.ReturnSlopeCodeCase(stageIndex, codeSet, 0, section, searchSettings, True)

                    For sliceIndex = 0 To lastIndex
                        '   surface
                        Slices(sliceIndex).Curvature = (0 - drivingSide) * section.Walls(0).Stages(stageIndex).EQ_ax * slopeCodeSet.Cases(0).F_EQ
                        Slices(sliceIndex).Anchor = section.Walls(0).Stages(stageIndex).EQ_ay * slopeCodeSet.Cases(0).F_EQ

                        '   surcharge
                        Slices(sliceIndex).ExtraLoadY3 = Slices(sliceIndex).LoadFactor * section.Walls(0).Stages(stageIndex).EQ_ay * slopeCodeSet.Cases(0).F_EQ
                        Slices(sliceIndex).Bearing = -Slices(sliceIndex).LoadFactor * section.Walls(0).Stages(stageIndex).EQ_ax * drivingSide * slopeCodeSet.Cases(0).F_EQ
                    Next
                End If

            End If

        End Sub

        '   2023-1101
        Public Sub AdjustSlicesForRTwall(ByRef wallIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByVal stageIndex As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef drivingSide As Integer, ByRef sliceLabel As String, ByVal adjustFlag As Boolean, ByRef optionFlag As Boolean, ByRef forceVertical As Boolean, ByRef useSlopeCode As Boolean, ByRef analysis As SlopeAnalysis, ByRef extraX() As Double, ByRef extraY() As Double, ByRef continuityFlag As Boolean, ByRef useSideSlopes As Boolean, ByRef sideValue As Double, ByRef project As CountryLookup.ProjectModel, ByRef useRu As Boolean, ByRef ru As Double, ByRef hoekBrownMode As Integer, ByRef searchSettings As SlopeStability2.SlopeSearchSettings, Optional ByVal isRctaMethod As Boolean = True)

            '   Lateral earth force on the RT wall will be computed using the normal slide lines, i.e. when we cut off the sliding mass at the left side of the RT wall (pre-check he). 
            '   By doing this, we can account for all the density and water pressure forces.
            '   But when we cut of the sliding mass at the Left side of the RT wall, the Weight of the cut-off part (Area Trapazoid WL) of the sliding mass becomes an additional stabilising force in the slope. (see drawings, use Page down key to show the drawings)
            '   To account for this additional stabilising force we can add this weight to the slices on the right side of the RT wall.
            '   Also the passive force that acts on the left side of the RT wall will, when computed using the normal 3 point slide lines that are cut off at the left side of the RT wall, not fall on the correct location of the RT wall (above the spine). This is because the 
            '   the sliding mass was originally cut of at the left of the RT wall. In the case of a partial sub soil, the passive mass that acts on the left side of the RT wall will not generate a passive soil force the same as the total first layer above the spine (from spine to slope surface)
            '   because the water force does not act on the left side.
            '   To correct for this normal force, we solve the problem with a composite "Hybrid" RT wall slide plane. 
            '   THE ORIGINAL CUT OFF AT THE RT WALL SLIDE PLANE IS MODIFIED TO BE A SYMETRICAL PLANE WITH 3 POINTS OF 15-25 M spacing, around a mid point dead center above the RT wall 2023-1201
            '   around the point of R.
            '   In the area of the toe prior to reaching center we have a 3 point piece-wise defined as is normal for the sliding plane with no RT wal.
            '   In the area from the bottom of the RT wall back to center we make it a mirror image of the bottom area from toe prior to the wall going to the center.
            '   In this manner, we can account for everything.  The calculation of passive soil force on the left side of the wall will be fixed and so will the aditional weight on the right side of the wall.

            '   the righside of the wall is greater than the left side of the sliding mass then we always adjust
            Dim minX As Double = section.Walls(wallIndex).TieRods.FindMinX()
            Dim maxX As Double = section.Walls(wallIndex).TieRods.FindMaxX()
            Dim upperIndex As Integer = Me.Slices.GetUpperBound(0)
            ' Changes slices only when the slice range overlaps the wall polygon's x range. Inner
            ' points set the right heads of slices whose right edge lies between the wall's left
            ' and right surfaces. The top of the polygon's left edge raises the head of the slice
            ' starting there. Outer points set the left heads of slices from index 1 whose left
            ' edge lies in the same range. Each changed slice is recomputed immediately.
            If Me.Slices(0).LeftX <= maxX And Me.Slices(upperIndex).RightX > minX Then
                '   adjust the shape of the slides for spacial left and right of the RT wall
                Dim outerPoints As New List(Of GraphDrawing2.DataPoint)
                Dim innerPoints As New List(Of GraphDrawing2.DataPoint)
                Dim leftEdge As New List(Of GraphDrawing2.DataPoint)
                Dim rightEdge As New List(Of GraphDrawing2.DataPoint)
                ' leftEdge collects the polygon's first point and the points after it that share
                ' its x after rounding. It stops at the first point that differs.
                leftEdge.Add(New GraphDrawing2.DataPoint With {.X = section.Walls(wallIndex).TieRods.NodeX(0), .Y = section.Walls(wallIndex).TieRods.NodeY(0)})
                Dim lastPoint As Integer = section.Walls(wallIndex).TieRods.NodeX.GetUpperBound(0) - 1
                Dim pointIndex As Integer
                For pointIndex = 1 To lastPoint - 1
                    If Math.Round(section.Walls(wallIndex).TieRods.NodeX(pointIndex), BinaryResources.GetInt(17)) = Math.Round(section.Walls(wallIndex).TieRods.NodeX(0), BinaryResources.GetInt(17)) Then
                        leftEdge.Add(New GraphDrawing2.DataPoint With {.X = section.Walls(wallIndex).TieRods.NodeX(pointIndex), .Y = section.Walls(wallIndex).TieRods.NodeY(pointIndex)})
                    Else
                        Exit For
                    End If
                Next
                Dim found As Boolean = False
                '   get the points greater than right of wall
                For pointIndex = lastPoint - 1 To 1 Step -1
                    If Math.Round(section.Walls(wallIndex).TieRods.NodeX(pointIndex), BinaryResources.GetInt(17)) = Math.Round(maxX, BinaryResources.GetInt(17)) Then
                        rightEdge.Add(New GraphDrawing2.DataPoint With {.X = section.Walls(wallIndex).TieRods.NodeX(pointIndex), .Y = section.Walls(wallIndex).TieRods.NodeY(pointIndex)})
                        found = True
                    Else
                        If found Then Exit For
                    End If
                Next
                For firstIndex As Integer = BinaryResources.GetInt(3) To lastPoint - 1
                    If Math.Round(section.Walls(wallIndex).TieRods.NodeX(firstIndex), BinaryResources.GetInt(17)) = Math.Round(section.Walls(wallIndex).TieRods.NodeX(firstIndex + 1), BinaryResources.GetInt(17)) Then
                        Dim lastIndex As Integer = firstIndex + 1
                        Dim scanStart As Integer = firstIndex + 1
                        For scanIndex As Integer = scanStart To lastPoint
                            If Math.Round(section.Walls(wallIndex).TieRods.NodeX(firstIndex), BinaryResources.GetInt(17)) <> Math.Round(section.Walls(wallIndex).TieRods.NodeX(firstIndex + 1), BinaryResources.GetInt(17)) Then
                                lastIndex = scanIndex
                            End If
                        Next
                        innerPoints.Add(New GraphDrawing2.DataPoint With {.X = section.Walls(wallIndex).TieRods.NodeX(firstIndex), .Y = section.Walls(wallIndex).TieRods.NodeY(firstIndex)})
                        outerPoints.Add(New GraphDrawing2.DataPoint With {.X = section.Walls(wallIndex).TieRods.NodeX(lastIndex), .Y = section.Walls(wallIndex).TieRods.NodeY(lastIndex)})
                        firstIndex = lastIndex
                    End If
                Next

                If innerPoints.Count > 0 Then
                    Dim leftLimit As Double = section.Walls(wallIndex).Stages(stageIndex).LeftSurface(section.Walls(wallIndex).Stages(stageIndex).LeftSurface.GetUpperBound(0)).X
                    Dim rightLimit As Double = section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).X
                    Dim nextStart As Integer = -1
                    Dim sliceUpper As Integer = Me.Slices.GetUpperBound(0)
                    ' Needs more than two slices; otherwise no head is changed.
                    If sliceUpper > 1 Then
                        Dim sliceIndex As Integer
                        For sliceIndex = 0 To sliceUpper
                            If SurchargeCalculations.PointIsWithin(Me.Slices(sliceIndex).RightX, leftLimit, rightLimit) = True Then
                                Dim searchStart As Integer = Math.Max(nextStart, 0)
                                ' Matching resumes just after the previous match, so each inner
                                ' point is used at most once and in increasing index order.
                                ' Math.Max keeps the start at zero while nextStart is still -1; a
                                ' negative start would index outside the list.
                                Dim matchIndex As Integer = FindPointIndexMatchingX(innerPoints, Me.Slices(sliceIndex).RightX, searchStart)
                                If matchIndex >= 0 Then
                                    nextStart = matchIndex + 1
                                    Me.Slices(sliceIndex).RightHead = innerPoints(matchIndex).Y
                                    Me.Slices(sliceIndex).SetSliceParameters(section, boring, stageIndex, soilLayers, codeSet, drivingSide, sliceLabel, False, False, True, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, False, useSideSlopes, sideValue, project, useRu, ru, hoekBrownMode, searchSettings, isRctaMethod)
                                End If
                            End If
                        Next
                        ' Outer points are matched from the start of their own list.
                        nextStart = -1
                        ' Needs at least a stored minimum number of edge points. topY is the
                        ' highest y on the edge.
                        If leftEdge.Count >= BinaryResources.GetInt(3) Then
                            Dim topY As Double = leftEdge(leftEdge.Count - 1).Y
                            Dim lastEdge As Integer = leftEdge.Count - 1
                            Dim edgeIndex As Integer
                            For edgeIndex = 0 To lastEdge
                                topY = Math.Max(topY, leftEdge(edgeIndex).Y)
                            Next
                            For sliceIndex = 0 To sliceUpper
                                If Math.Round(Me.Slices(sliceIndex).LeftX, BinaryResources.GetInt(17)) = Math.Round(leftEdge(0).X, BinaryResources.GetInt(17)) Then
                                    ' Only the first slice starting at the edge's x is changed,
                                    ' and its head is only ever raised.
                                    Me.Slices(sliceIndex).LeftHead = Math.Max(Me.Slices(sliceIndex).LeftHead, topY)
                                    Me.Slices(sliceIndex).SetSliceParameters(section, boring, stageIndex, soilLayers, codeSet, drivingSide, sliceLabel, False, True, False, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, False, useSideSlopes, sideValue, project, useRu, ru, hoekBrownMode, searchSettings, isRctaMethod)
                                    Exit For
                                End If
                            Next
                        End If
                        For sliceIndex = 1 To sliceUpper
                            If SurchargeCalculations.PointIsWithin(Me.Slices(sliceIndex).LeftX, leftLimit, rightLimit) = True Then
                                Dim searchStart As Integer = Math.Max(nextStart, 0)
                                Dim matchIndex As Integer = FindPointIndexMatchingX(outerPoints, Me.Slices(sliceIndex).LeftX, searchStart)
                                If matchIndex >= 0 Then
                                    nextStart = matchIndex + 1
                                    Me.Slices(sliceIndex).LeftHead = outerPoints(matchIndex).Y
                                    ' A slice starting at the right surface is kept no lower than
                                    ' that surface's first point.
                                    If Math.Round(Me.Slices(sliceIndex).LeftX, BinaryResources.GetInt(17)) = Math.Round(rightLimit, BinaryResources.GetInt(17)) Then
                                        Me.Slices(sliceIndex).LeftHead = Math.Max(Me.Slices(sliceIndex).LeftHead, section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).Y)
                                    End If
                                    Me.Slices(sliceIndex).SetSliceParameters(section, boring, stageIndex, soilLayers, codeSet, drivingSide, sliceLabel, False, True, False, optionFlag, forceVertical, useSlopeCode, Me, extraX, extraY, False, useSideSlopes, sideValue, project, useRu, ru, hoekBrownMode, searchSettings, isRctaMethod)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End Sub

        ' 2023-1018
        Public Function FindPointIndexMatchingX(ByRef points As List(Of GraphDrawing2.DataPoint), ByRef targetX As Double, ByRef startIndex As Integer) As Integer
            ' Returns the first index at or after startIndex whose X equals targetX once both are
            ' rounded to the same stored number of digits. Returns -1 when nothing matches, the
            ' list is empty, or startIndex is at or past the end. startIndex must not be negative.
            If points.Count < 0 Then Return -1
            For pointIndex As Integer = startIndex To points.Count - 1
                If Math.Round(points(pointIndex).X, BinaryResources.GetInt(17)) = Math.Round(targetX, BinaryResources.GetInt(17)) Then
                    Return pointIndex
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Generates the trial surface, trims it to the left and right limit points, and adds
        ''' points where inclined walls meet it. It may then flip the driving side and finally
        ''' builds the slices. Because drivingSide and wallIndex are ByRef, any change to them is
        ''' also seen by the caller.
        ''' </summary>
        Public Sub SetSlicesWithLeftRightLimits(ByRef stageIndex As Integer, ByRef drivingSide As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeStability2.SlopeSearchSettings, ByRef centerPoint As SlopeStability2.SlipPoint, ByRef radius As Double, ByRef wallIndex As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByVal optionFlag As Boolean, ByRef extraX() As Double, ByRef extraY() As Double, ByRef forceVertical As Boolean, ByRef entryPoint As GraphDrawing2.DataPoint, ByRef exitPoint As GraphDrawing2.DataPoint, ByRef entryValue As Double, ByRef exitValue As Double, ByRef surfaceLine As SurfaceLineModule.SurfaceLine, ByRef useSlopeCode As Boolean, ByRef useSideSlopes As Boolean, ByRef sideValue As Double, ByRef sideFlag As Boolean, ByVal allowFlip As Boolean, ByRef project As CountryLookup.ProjectModel, ByVal isRctaMethod As Boolean, ByRef leftLimitX As Double, ByRef leftLimitY As Double, ByRef rightLimitX As Double, ByRef rightLimitY As Double)
            '   Load the original arrays that represent the U-pass trial slide path. The x array will contain the exact same point coordinates as defined by the WallSlice or user defined points

            '   The sliding mass will get cut off by first or second walls. And as long as it has flats or walls returning back to the surface it can not again get cut off. Instead the points on the 
            '   surface where the wall or R_Limit cuts it off either goes to level of last horizontal in case of flats or completly horizontal to the left unless in some global stability cases the outer slide 
            '   can eventually again cut the surface and so we add a step up after the vertical tension crack at the surface.

            Dim xPoints() As Double, yPoints() As Double, porePressures() As Double

            Dim passCount As Integer = 1  ' steps to modify left boundary
            Dim startSide As Integer = drivingSide

            Do
                '   toe pass, Passive pass, and calculation for active trial slide to pass through minimum 
                SlopeStability2.GenerateSlipSurface(stageIndex, xPoints, yPoints, porePressures, searchSettings, section.Walls(0).Stages(stageIndex), centerPoint.X, centerPoint.Y, radius, drivingSide, section.Walls(wallIndex).MyWall, section, extraX, extraY, codeSet, boring, soilLayers, forceVertical, entryPoint, exitPoint, entryValue, exitValue, surfaceLine, useSlopeCode, sideFlag, project)

                Dim lastPoint As Integer = xPoints.GetUpperBound(0)  ' top point

                ' Trims only when the top point lies past the right limit, comparing values after
                ' rounding to a stored number of digits.
                If Math.Round(xPoints(lastPoint), BinaryResources.GetInt(2)) > Math.Round(rightLimitX, BinaryResources.GetInt(2)) Then
                    '   Find the end point index in the sliding mass that will be next to the cut-off point. 
                    '   The original led to a crash when the cut -off point was to the left of the last point with the same x value as the first of the circle points.
                    Dim cutIndex As Integer = GeometryHelpers.Find_StartPointInX(xPoints, rightLimitX)
                    ' A negative result leaves the arrays as generated. When the limit lies beyond
                    ' the found point, that point is kept and the limit point goes in the next
                    ' slot; otherwise the found point itself is replaced. Example: xPoints {0, 4,
                    ' 8, 12}, limit 10 and a found index 2 give cutIndex 3 and the surface {0, 4,
                    ' 8, 10}.
                    If cutIndex >= 0 Then
                        If rightLimitX > xPoints(cutIndex) Then
                            cutIndex = cutIndex + 1
                        End If
                        '   insert a point to closw the circular portion of the polygon
                        ReDim Preserve xPoints(cutIndex), yPoints(cutIndex)
                        xPoints(cutIndex) = rightLimitX
                        yPoints(cutIndex) = rightLimitY
                        ' Keeps porePressures the same length as the coordinate arrays, since the
                        ' left trim below removes items from all three at the same index.
                        ReDim Preserve porePressures(cutIndex)
                    End If
                End If

                '   2023-0916
                If Math.Round(xPoints(0), BinaryResources.GetInt(2)) < Math.Round(leftLimitX, BinaryResources.GetInt(2)) Then
                    Dim startIndex As Integer = GeometryHelpers.Find_StartPointInX(xPoints, leftLimitX)
                    If startIndex = 0 Then
                        xPoints(0) = leftLimitX
                        yPoints(0) = leftLimitY
                    ElseIf startIndex >= 1 Then
                        Dim removeIndex As Integer
                        ' Removal runs from the highest index down, so each removal leaves the
                        ' lower indices still to be removed in place. Example: with startIndex 2,
                        ' index 1 and then index 0 are removed, the former point 2 becomes point
                        ' 0, and it is then replaced by the left limit point.
                        For removeIndex = startIndex - 1 To 0 Step -1
                            GeometryHelpers.Array_RemoveItem(xPoints, removeIndex)
                            GeometryHelpers.Array_RemoveItem(yPoints, removeIndex)
                            GeometryHelpers.Array_RemoveItem(porePressures, removeIndex)
                        Next
                        xPoints(0) = leftLimitX
                        yPoints(0) = leftLimitY

                    End If
                End If

                Dim wallCount As Integer = section.GetNumberOfWalls()
                For wall As Integer = 0 To wallCount
                    If section.Walls(wall).MyWall.UseRT_Wall = False Then
                        If section.Walls(wall).MyWall.WallIsInclined = True Then
                            '   identify inner cut-off point on x-array
                            Dim upperPoint As Integer
                            Dim upperX As Double, surfaceX As Double
                            upperPoint = xPoints.GetUpperBound(0)
                            upperX = xPoints(upperPoint)
                            surfaceX = section.Walls(wall).Stages(stageIndex).GetSurfaceELleftX()
                            ' A point is inserted only when the wall's left surface x lies
                            ' strictly between the two ends of the surface.
                            If surfaceX > xPoints(0) And surfaceX < upperX Then
                                If CBool(GeometryHelpers.Path_Insert_Xintersect(xPoints, yPoints, surfaceX)) = True Then
                                    '   expand the pore pressure array
                                    ReDim Preserve porePressures(upperPoint + 1)
                                End If
                            End If
                        End If

                    End If
                Next

                Dim topIndex As Integer = xPoints.GetUpperBound(0) - 1  ' top point
                ' Without allowFlip, the first generated surface is used as is.
                If allowFlip = False Then Exit Do

                If section.UseRightWall Then
                    ' check if the sliding mass will daylight to the left of the crest of the wall.  2023-0904
                    If yPoints(topIndex + 1) < yPoints(0) Then
                        '   Here we identify that the outer slide extends passed the right side of the wall and thus so we set changes
                        '   the DriveSide to -1, and adjust stuff for the geometry of the 
                        '   setting coordinates to -1 will flip them.
                        drivingSide = -1
                        Me.DR_Side = -1
                        If xPoints(topIndex + 1) > section.Walls(1).MyWall.X Then
                            wallIndex = 1  'full pass
                        End If
                    ElseIf xPoints(topIndex + 1) > section.Walls(1).MyWall.X And xPoints(0) > section.Walls(0).Stages(stageIndex).RightSurface(0).X Then
                        '   make sure the lift pushes the sliding mass for the earth force on the other side
                        wallIndex = 1
                        drivingSide = 1
                        Me.DR_Side = 1
                    End If
                End If

                ' 2023-1028
                If drivingSide = startSide Then
                    Exit Do
                End If
                passCount = passCount + 1
            Loop While passCount < 1

            ' Slices are built once, from the final points. The earthquake switch is the first
            ' wall's setting for this stage.
            SetSlicesFromPoints(stageIndex, drivingSide, section, boring, soilLayers, searchSettings, centerPoint, radius, codeSet, optionFlag, extraX, extraY, forceVertical, surfaceLine, useSlopeCode, useSideSlopes, sideValue, sideFlag, xPoints, yPoints, section.Walls(0).Stages(stageIndex).EQ_Use, project, isRctaMethod)

        End Sub




    End Class

End Module
