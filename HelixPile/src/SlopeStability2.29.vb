' Transfers external loads and support forces onto the slices of a slip-surface analysis and
' lowers slice strengths by a slope factor of safety. MP_LoadsAddQX_MFX and its tip-wedge variant
' walk the line-load, surcharge and footing lists for a stage, get a load factor for each active
' item from the LoadFactorSlope_* functions, and pass it to a per-load helper that finds the
' affected slices and adds forces and moments to them. The wall, nail and reinforcement routines
' convert support resistance into slice base cohesion or into point forces at the slip surface;
' the reinforcement routines also keep the largest tension per stage on each control point. All
' results are written into the slice objects in place.
' ReduceSliceBaseParametersForCombinationFS_RES divides whatever strength values the slices hold
' when it is called, so each further call reduces them again.
Partial Module SlopeStability2


    Partial Public Class SlopeAnalysis


        ''' <summary>
        ''' Each of the three load groups has its own Try block, so an exception inside one group
        ''' ends that group's loop, but the following groups still run. The list at index i is
        ''' paired with section.LineLoads(i) or section.Surcharges(i), so each list must match its
        ''' section collection in order and length.
        ''' </summary>
        Public Sub MP_LoadsAddQX_MFX(ByRef stage As Integer, ByRef side As Integer, ByRef lineLoadList As List(Of LineLoads.LineLoad), ByRef surchargeList As List(Of SurchargeCalculations.Surcharge), ByRef sliceArray() As Slice, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef isTotal As Boolean, ByRef mode As Integer, ByRef point As SlipPoint, ByRef referenceX As Double, ByRef referenceY As Double, ByRef footingList As List(Of FootingModule.Footing), ByRef project As CountryLookup.ProjectModel)

            ' The starting value is never used, because factor is recomputed before every helper
            ' call.
            Dim factor As Double = 1.0#
            Dim index As Integer
            Dim message As String
            Dim footingStage As Integer

            Try

                'Line Loads
                If lineLoadList.Count = 0 Then GoTo NextStep
                ' An empty list jumps straight to NextStep. The section's LineLoads collection is
                ' read with the same index as lineLoadList.
                For index = 0 To lineLoadList.Count - 1
                    If lineLoadList(index).IsActive(stage) Then


                        ' The factor depends on the stage, the section entry, isTotal, the code
                        ' set, mode, side and the slip point coordinates. message is passed along
                        ' but is not read here.
                        factor = LoadFactorSlope_LineLoad(stage, section.LineLoads(index), index, section, isTotal, codeSet, mode, message, side, False, 1.0#, point.X, point.Y)
                        Call MP_LineLoadAddQx_MFX(lineLoadList(index), sliceArray, stage, side, codeSet, False, factor)

                    End If

                Next
            Catch ex As Exception
            End Try
' Reached both after the line-load loop and directly from the empty-list jump.
NextStep:

            Try

                'Surcharge Loads
                If surchargeList.Count = 0 Then GoTo NextStep2
                For index = 0 To surchargeList.Count - 1
                    If surchargeList(index).IsActive(stage) Then


                        ' For the strip surcharge factor, isTotal comes before section in the
                        ' argument order, unlike the line-load and footing calls.
                        factor = LoadFactorSlope_StripSurcharge(stage, section.Surcharges(index), index, isTotal, section, codeSet, mode, message, side, False, 1.0#, point.X, point.Y)

                        ' True and False become firstOption and secondOption in the strip helper,
                        ' which hands them on to every slice.
                        Call MP_StripLoadAddQx_MFX(stage, side, surchargeList(index), section, sliceArray, codeSet, True, False, factor)

                    End If
                Next
            Catch ex As Exception
            End Try
NextStep2:

            'Footing Loads
            If footingList IsNot Nothing Then
                ' footingList may be Nothing, and in that case footings are skipped. The line-load
                ' and surcharge lists are used without that check.
                Try
                    For index = 0 To footingList.Count - 1
                        ' Clamps the stage to the footing's IsActive upper bound. With an upper
                        ' bound of 3 and stage 5, footingStage is 3, so a footing defined for
                        ' fewer stages keeps its last defined state.
                        footingStage = Math.Min(footingList(index).IsActive.GetUpperBound(0), stage)
                        If footingList(index).IsActive(footingStage) Then

                            ' The clamped footingStage, not stage, is used for both the factor and
                            ' the placement.
                            factor = LoadFactorSlope_Footing(footingStage, footingList(index), index, section, isTotal, codeSet, mode, message, side, False, 1.0#, point.X, point.Y)

                            Call MP_FootingLoadAddQx_MFX(footingList(index), sliceArray, footingStage, side, codeSet, False, factor, section, referenceX, referenceY, project)

                        End If
                    Next
                Catch ex As Exception
                End Try
            End If


        End Sub
        ''' <summary>
        ''' Same sequence as MP_LoadsAddQX_MFX, except that line loads and surcharges marked
        ''' IsOnWall are left out of the tip wedge. Footings are handled exactly as in the general
        ''' version.
        ''' </summary>
        Public Sub MP_LoadsAddQX_MFX_TipWedgeAnalysis(ByRef stage As Integer, ByRef side As Integer, ByRef lineLoadList As List(Of LineLoads.LineLoad), ByRef surchargeList As List(Of SurchargeCalculations.Surcharge), ByRef sliceArray() As Slice, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef isTotal As Boolean, ByRef mode As Integer, ByRef point As SlipPoint, ByRef referenceX As Double, ByRef referenceY As Double, ByRef footingList As List(Of FootingModule.Footing), ByRef project As CountryLookup.ProjectModel)

            Dim factor As Double = 1.0#
            Dim index As Integer
            Dim message As String
            Dim footingStage As Integer

            Try

                'Line Loads
                If lineLoadList.Count = 0 Then GoTo NextStep
                For index = 0 To lineLoadList.Count - 1
                    ' A load must be both active in this stage and not on the wall to be added.
                    If lineLoadList(index).IsActive(stage) AndAlso lineLoadList(index).IsOnWall = False Then


                        factor = LoadFactorSlope_LineLoad(stage, section.LineLoads(index), index, section, isTotal, codeSet, mode, message, side, False, 1.0#, point.X, point.Y)
                        Call MP_LineLoadAddQx_MFX(lineLoadList(index), sliceArray, stage, side, codeSet, False, factor)

                    End If

                Next
            Catch ex As Exception
            End Try
NextStep:

            Try

                'Surcharge Loads
                If surchargeList.Count = 0 Then GoTo NextStep2
                For index = 0 To surchargeList.Count - 1
                    If surchargeList(index).IsActive(stage) AndAlso surchargeList(index).IsOnWall = False Then


                        factor = LoadFactorSlope_StripSurcharge(stage, section.Surcharges(index), index, isTotal, section, codeSet, mode, message, side, False, 1.0#, point.X, point.Y)

                        Call MP_StripLoadAddQx_MFX(stage, side, surchargeList(index), section, sliceArray, codeSet, True, False, factor)

                    End If
                Next
            Catch ex As Exception
            End Try
NextStep2:

            'Footing Loads
            If footingList IsNot Nothing Then
                Try
                    For index = 0 To footingList.Count - 1
                        ' Same stage clamp as the general version: a footing with fewer stages
                        ' than the analysis uses its last defined stage.
                        footingStage = Math.Min(footingList(index).IsActive.GetUpperBound(0), stage)
                        If footingList(index).IsActive(footingStage) Then

                            factor = LoadFactorSlope_Footing(footingStage, footingList(index), index, section, isTotal, codeSet, mode, message, side, False, 1.0#, point.X, point.Y)

                            Call MP_FootingLoadAddQx_MFX(footingList(index), sliceArray, footingStage, side, codeSet, False, factor, section, referenceX, referenceY, project)

                        End If
                    Next
                Catch ex As Exception
                End Try
            End If


        End Sub
        ''' <summary>
        ''' Applies a line load to the single slice that contains its point (XPosition,
        ''' ZPositions(stage)). If no slice contains that point, the load is ignored.
        ''' </summary>
        Public Sub MP_LineLoadAddQx_MFX(ByRef load As LineLoads.LineLoad, ByRef sliceArray() As Slice, ByRef stage As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef flag As Boolean, ByRef factor As Double)
            Dim sliceIndex As Integer
            Dim forceX As Double
            Dim forceY As Double

            ' This repeats the caller's activity check, so the helper can also be called directly.
            If Not load.IsActive(stage) Then Exit Sub

            sliceIndex = -1
            ' sliceIndex is preset to -1, and any negative result is treated as "no slice found".
            sliceIndex = ReturnSliceIndexAtPoint(sliceArray, load.XPosition, load.ZPositions(stage))
            If sliceIndex < 0 Then Exit Sub

            ' Both components use the same factor. For example, Px = 10, Pz = -50 and factor = 1.5
            ' give forceX = 15 and forceY = -75.
            forceX = load.PxLoads(stage) * factor
            forceY = load.PzLoads(stage) * factor

            ' The force acts at the load's own coordinates, not at the slice centre. True is
            ' fixed, while flag is passed through from the caller.
            sliceArray(sliceIndex).Force_GenerateMomentsForcesXYToSlices(forceX, forceY, load.XPosition, load.ZPositions(stage), side, True, flag)


        End Sub
        ''' <summary>
        ''' Quickly rejects a strip that lies wholly outside the slice span, then lets every slice
        ''' work out its own share through Surcharge_GenerateMFXonSlice. section and codeSet are not
        ''' used here.
        ''' </summary>
        Public Sub MP_StripLoadAddQx_MFX(ByRef stage As Integer, ByRef side As Integer, ByRef stripLoad As SurchargeCalculations.Surcharge, ByRef section As SummaryTableBuilder.DesignSection, ByRef sliceArray() As Slice, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef firstOption As Boolean, ByRef secondOption As Boolean, ByRef factor As Double)

            Dim sliceIndex As Integer
            Dim lastSlice As Integer


            If Not stripLoad.IsActive(stage) Then Exit Sub

            ' sliceArray needs at least one element, because slices 0 and lastSlice are read
            ' unconditionally.
            lastSlice = sliceArray.GetUpperBound(0)
            ' The two strip ends may be stored in either order, which is why Max and Min are used.
            ' For a strip from x = 12 to 8 over slices spanning 10 to 30, the maximum 12 is not
            ' below 10 and the minimum 8 is not above 30, so processing continues.
            If Math.Max(stripLoad.GetX(0), stripLoad.GetX(1)) < sliceArray(0).LeftX Then Exit Sub
            If Math.Min(stripLoad.GetX(0), stripLoad.GetX(1)) > sliceArray(lastSlice).RightX Then Exit Sub

            For sliceIndex = 0 To lastSlice

                sliceArray(sliceIndex).Surcharge_GenerateMFXonSlice(stripLoad, stage, side, factor, firstOption, secondOption)

            Next

        End Sub
        ''' <summary>
        ''' For each wall flagged fb in this stage whose position lies within the slice span, the
        ''' method finds the slice tagged with that wall. If that slice is below the wall, the
        ''' wall's resisting force is turned into an equivalent cohesion on that slice's base, with
        ''' the friction-related fields set to zero.
        ''' </summary>
        Public Sub MP_PlaceActiveWallFxFyMXY(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef point As SlipPoint, ByRef firstOption As Boolean, ByRef logger As FileUtilities.LogFile, ByRef secondOption As Boolean, ByRef project As CountryLookup.ProjectModel)

            Dim firstPointX As Double
            Dim resistingForce As Double
            Dim leftX As Double
            Dim rightX As Double
            Dim lastSlice As Integer
            Dim wallIndex As Integer
            Dim sliceIndex As Integer


            'Find Wall Extremeties
            leftX = analysis.Slices(0).LeftX
            ' leftX and rightX span the whole failure mass, from the first slice's left edge to
            ' the last slice's right edge.
            lastSlice = analysis.Slices.GetUpperBound(0)
            rightX = analysis.Slices(lastSlice).RightX

            Try

                ' The loop runs from 0 through GetNumberOfWalls inclusive, so that value is used
                ' as the last wall index rather than as a count.
                For wallIndex = 0 To section.GetNumberOfWalls

                    If section.Walls(wallIndex).Stages(stage).fb Then

                        'Determine whether active wall entered correctly
                        firstPointX = section.Walls(wallIndex).Stages(stage).RightSurface(0).X
                        ' Both the wall X and the first point of its right surface must lie within
                        ' [leftX, rightX]. Otherwise the wall is skipped.
                        If section.Walls(wallIndex).MyWall.X < leftX Then Continue For
                        If section.Walls(wallIndex).MyWall.X > rightX Then Continue For
                        If firstPointX < leftX Then Continue For
                        If firstPointX > rightX Then Continue For

                        'Locate active wall index in ni_DR
                        For sliceIndex = 0 To lastSlice
                            ' Only the first slice with a matching WallIndex is considered. If
                            ' that slice is not IsBelowWall, the search stops and the wall
                            ' contributes nothing.
                            If analysis.Slices(sliceIndex).WallIndex = wallIndex Then
                                If analysis.Slices(sliceIndex).IsBelowWall Then GoTo AddActiveWallForces
                                Exit For
                            End If
                        Next
                        ' Reached when no slice matched, or when the matched slice was not below
                        ' the wall.
                        GoTo ExitBlend   'not an active  wall

                        'Add wall forces to comment --> stability summation
AddActiveWallForces:
                        ' DR_Side is used here rather than this method's own side data, with a
                        ' factor of 1.0. resistingForce starts at zero, and the value used below
                        ' is the one this call leaves in it.
                        Call MresistWalls(stage, DR_Side, searchSettings, analysis, point, 1.0#, section, resistingForce, codeSet, boringData, layers, firstOption, logger, secondOption, project.Walls, project)

                        'Add wall forces to failure wedge
                        analysis.Slices(sliceIndex).AdditionalCohesion = 0.0#
                        analysis.Slices(sliceIndex).FrictionAngle = 0.0#
                        analysis.Slices(sliceIndex).Depth = 0.0#
                        analysis.Slices(sliceIndex).RightBaseAngle = 0.0#
                        ' The force is spread over the base length and corrected for base
                        ' inclination. For example, F = 120, Length = 4 and BaseAngle = 0.5236 rad
                        ' (cos 0.866) give about 34.64. A zero Length gives an infinite Double
                        ' rather than an exception.
                        analysis.Slices(sliceIndex).Cohesion2 = resistingForce / analysis.Slices(sliceIndex).Length / Math.Abs(Math.Cos(analysis.Slices(sliceIndex).BaseAngle))
                        ' The same value is copied into LeftC and Acceleration, so all three
                        ' cohesion-like fields agree for this slice.
                        analysis.Slices(sliceIndex).LeftC = analysis.Slices(sliceIndex).Cohesion2
                        analysis.Slices(sliceIndex).Acceleration = analysis.Slices(sliceIndex).Cohesion2
                        analysis.Slices(sliceIndex).FrictionAngle = 0.0#

ExitBlend:
                    End If

                Next

            Catch ex As Exception
                ' Unlike the load routines, failures here are rethrown to the caller, with the
                ' original stack trace kept.
                Throw
            End Try

        End Sub
        ''' <summary>
        ''' A point load adds only a vertical component, applied to the one slice containing
        ''' (XCoord, Depths(stage)). If no slice contains that point, nothing is added.
        ''' </summary>
        Public Sub MP_PointLoadAddQx_MFX(ByRef load As LoadCalculator.PointLoad, ByRef sliceArray() As Slice, ByRef stage As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef flag As Boolean, ByRef factor As Double)

            Dim sliceIndex As Integer
            Dim forceX As Double
            Dim forceY As Double

            If Not load.IsActive(stage) Then Exit Sub

            sliceIndex = -1
            sliceIndex = ReturnSliceIndexAtPoint(sliceArray, load.XCoord, load.Depths(stage))
            If sliceIndex < 0 Then Exit Sub

            forceX = 0.0#
            forceY = load.LoadValues(stage) * factor

            sliceArray(sliceIndex).Force_GenerateMomentsForcesXYToSlices(forceX, forceY, load.XCoord, load.Depths(stage), side, True, flag)

        End Sub
        ''' <summary>
        ''' Works out the footing's plan extent along X after rotation by THETA. For each slice that
        ''' overlaps it, the method asks P_FootingWithinSlice for the vertical load inside that
        ''' slice's X range and applies it at the middle of the overlap, at the footing base
        ''' elevation.
        ''' </summary>
        Public Sub MP_FootingLoadAddQx_MFX(ByRef footingLoad As FootingModule.Footing, ByRef sliceArray() As Slice, ByRef stage As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef flag As Boolean, ByRef factor As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef referenceX As Double, ByRef referenceY As Double, ByRef project As CountryLookup.ProjectModel)

            Dim lastSlice As Integer
            Dim sliceIndex As Integer
            Dim beta As Double
            Dim midX As Double
            Dim rightX As Double
            Dim leftX As Double
            Dim forceY As Double


            If Not footingLoad.IsActive(stage) Then Exit Sub

            lastSlice = sliceArray.GetUpperBound(0)
            beta = footingLoad.THETA * Math.PI / 180.0#   'Beta in radians
            ' The half-width is the projection of both plan dimensions onto X. For BaseWidthX = 2,
            ' BaseWidthY = 1, THETA = 30 degrees and CenterX = 10, the half-width is 0.5 × (2 ×
            ' 0.866 + 1 × 0.5) = 1.116, so rightX = 11.116 and leftX = 8.884. When THETA is 0, the
            ' half-width is just half of BaseWidthX.
            rightX = footingLoad.CenterX + 0.5# * (footingLoad.BaseWidthX * Math.Abs(Math.Cos(beta)) + footingLoad.BaseWidthY * Math.Abs(Math.Sin(beta)))
            leftX = footingLoad.CenterX - 0.5# * (footingLoad.BaseWidthX * Math.Abs(Math.Cos(beta)) + footingLoad.BaseWidthY * Math.Abs(Math.Sin(beta)))
            ' Edges that only touch, where the values are equal, count as no overlap, both here
            ' and in the per-slice tests below.
            If sliceArray(0).LeftX >= rightX Then Exit Sub
            If sliceArray(lastSlice).RightX <= leftX Then Exit Sub

            For sliceIndex = 0 To lastSlice

                If rightX <= sliceArray(sliceIndex).LeftX Then Continue For
                If leftX >= sliceArray(sliceIndex).RightX Then Continue For

                ' The factor multiplies whatever load the footing puts inside this slice's
                ' interval. The slice's bottom levels and the reference point are passed so the
                ' load can be worked out for that slice.
                forceY = factor * FootingModule.P_FootingWithinSlice(footingLoad, stage, referenceX, referenceY, sliceArray(sliceIndex).LeftX, sliceArray(sliceIndex).RightX, section, sliceArray(sliceIndex).BottomLeftY, sliceArray(sliceIndex).BottomLevel, project)
                ' For a slice from 10 to 12 and a footing from 8.884 to 11.116, the overlap runs
                ' from 10 to 11.116, so midX = 10.558.
                midX = 0.5# * (Math.Max(leftX, sliceArray(sliceIndex).LeftX) + Math.Min(rightX, sliceArray(sliceIndex).RightX))
                sliceArray(sliceIndex).Force_GenerateMomentsForcesXYToSlices(0.0#, forceY, midX, footingLoad.BaseElevation, side, True, flag)

            Next

        End Sub
        ''' <summary>
        ''' Each nail that is active and included in shear capacity for the stage supplies points on
        ''' the sliding surface. Each point's nail force is applied to the slice whose X range
        ''' contains it, at an angle opposite to that slice's base angle.
        ''' </summary>
        Public Sub MP_PlaceSoilNailFacingFxFyMXY(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings)


            Dim nailIndex As Integer
            Dim pointIndex As Integer
            Dim sliceIndex As Integer
            Dim angle As Double
            Dim force As Double

            Dim points() As GraphDrawing2.DataPoint

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.
            ' Setting SUP_Type to 2 turns off nail forces here, and the same test gates the
            ' reinforcement routines.
            If section.Nails.Count = 0 OrElse searchSettings.SUP_Type = 2 Then Exit Sub
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.

            Try


                For nailIndex = 0 To section.Nails.Count - 1
                    If section.Nails(nailIndex).IsActive(stage) AndAlso section.Nails(nailIndex).IncludeInShearCap(stage) Then

                        'Find Sliding Surface
                        points = Nothing
                        ' points is reset just before this call, so a nail that yields no points
                        ' is skipped instead of reusing the previous nail's points.
                        Call section.Nails(nailIndex).IncludeInSlidingSurface(analysis, stage, points)
                        If points IsNot Nothing Then


                            ' The DR_Side sign decides the scan direction and the boundary rule.
                            ' When DR_Side is 0 or less, slices are scanned from the last one down
                            ' and the interval is (LeftX, RightX]. Otherwise they are scanned from
                            ' the first one up with the open interval (LeftX, RightX), so a point
                            ' exactly on a slice edge adds nothing.
                            If DR_Side <= 0 Then

                                For pointIndex = 0 To points.GetUpperBound(0)


                                    'Determine If Slide Surface within slice under consideration
                                    For sliceIndex = analysis.Slices.GetUpperBound(0) To 0 Step -1

                                        If points(pointIndex).X <= analysis.Slices(sliceIndex).RightX And points(pointIndex).X > analysis.Slices(sliceIndex).LeftX Then

                                            ' The angle is read from Me.Slices at the same index,
                                            ' while the force is added to analysis.Slices.
                                            angle = -Me.Slices(sliceIndex).BaseAngle
                                            ' Every surface point of a nail receives the same
                                            ' force value, taken from the nail's stage data.
                                            force = section.Nails(nailIndex).s(stage).l
                                            analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(force, points(pointIndex).X, points(pointIndex).Y, angle, DR_Side, False)
                                            Exit For
                                        End If
                                    Next

                                Next

                            Else

                                For pointIndex = 0 To points.GetUpperBound(0)

                                    For sliceIndex = 0 To analysis.Slices.GetUpperBound(0)

                                        ' These jumps act as Continue For, skipping slices that do
                                        ' not strictly contain the point.
                                        If points(pointIndex).X >= analysis.Slices(sliceIndex).RightX Then GoTo NextStepNext
                                        If points(pointIndex).X <= analysis.Slices(sliceIndex).LeftX Then GoTo NextStepNext

                                        angle = -Me.Slices(sliceIndex).BaseAngle
                                        force = section.Nails(nailIndex).s(stage).l
                                        analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(force, points(pointIndex).X, points(pointIndex).Y, angle, DR_Side, False)
                                        Exit For
NextStepNext:
                                    Next
                                Next
                            End If
                        End If

                    End If


                Next

            Catch ex As Exception
                Throw
            End Try

        End Sub
        ''' <summary>
        ''' Picks a slope factor of safety and reduces slice strengths by it. Angles become
        ''' atan(tan/F) and cohesion values are divided by F. For example, F = 1.25 takes 0.5236 rad
        ''' (30 degrees) to atan(0.5774 / 1.25) = 0.4326 rad, and a cohesion of 20 to 16.
        ''' </summary>
        Public Sub ReduceSliceBaseParametersForCombinationFS_RES(ByRef sliceArray() As Slice, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef isTotal As Boolean, ByRef totalCodeSet As SoilCodeDefaults.SoilCodeSet)


            Dim sliceIndex As Integer
            Dim factor As Double = 1.0#

            'Condwt-RES FS_Slope
            If isTotal = False Then
                If section.Walls(0).Stages(0).SoilCode_Use And section.Walls(0).Stages(0).UseMultipleCodes = False Then
                    factor = SoilCodeDefaults.Columns(section.Walls(0).Stages(0).SoilCode_Index).Cases(section.Walls(0).Stages(0).SoilCode_Case).F_Slope
                ElseIf section.Walls(0).Stages(0).UseMultipleCodes Then
                    factor = codeSet.Cases(0).F_Slope
                End If
            Else  'Condwt-Total FS_Slope
                factor = totalCodeSet.Cases(0).F_Slope
            End If
            ' A factor below 1 is raised to 1, so strengths are never increased. A factor of
            ' exactly 1 then leaves the slices untouched.
            factor = Math.Max(factor, 1.0)

            If factor = 1.0 Then Exit Sub
            For sliceIndex = 0 To sliceArray.GetUpperBound(0)
                With sliceArray(sliceIndex)

                    ' Depth, RightBaseAngle and FrictionAngle are reduced through their tangent,
                    ' so they are treated as angles in radians. LeftC, Acceleration and Cohesion2
                    ' are divided directly.
                    .Depth = Math.Atan(Math.Tan(.Depth) / factor)
                    .LeftC = .LeftC / factor
                    .RightBaseAngle = Math.Atan(Math.Tan(.RightBaseAngle) / factor)
                    .Acceleration = .Acceleration / factor
                    .FrictionAngle = Math.Atan(Math.Tan(.FrictionAngle) / factor)
                    .Cohesion2 = .Cohesion2 / factor


                End With

            Next

        End Sub
        ''' <summary>
        ''' For each active reinforcement, CAP_SoilReinf_Tension gives a tension together with a
        ''' point, a slice index and a code. These are stored in the analysis arrays by
        ''' reinforcement index, the stage maximum is tracked on the control point, and a positive
        ''' tension per unit spacing is applied as a point force on that slice.
        ''' </summary>
        Public Sub MP_PlaceSoilReinforcementsFxFyMXY(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef project As CountryLookup.ProjectModel, ByRef isFinal As Boolean)


            Dim reinforcementIndex As Integer
            Dim sliceIndex As Integer
            Dim flagValue As Integer
            Dim code As Integer
            Dim resultA As Double
            Dim resultB As Double
            Dim pointX As Double
            Dim pointY As Double
            Dim tension As Double
            Dim capacity As Double
            Dim angle As Double

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.
            If section.ControlPoints.Count = 0 OrElse searchSettings.SUP_Type = 2 Then Exit Sub
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.

            Try


                For reinforcementIndex = 0 To section.ControlPoints.Count - 1

                    If section.ControlPoints(reinforcementIndex).DisplacedXs Is Nothing Then
                        ' The three result arrays are created on first use with upper bound
                        ' GetNumberOfStages. Only DisplacedXs is checked, so the other two are
                        ' expected to be in the same state.
                        ReDim section.ControlPoints(reinforcementIndex).DisplacedXs(section.GetNumberOfStages)
                        ReDim section.ControlPoints(reinforcementIndex).DisplacedZs(section.GetNumberOfStages)
                        ReDim section.ControlPoints(reinforcementIndex).Deflections(section.GetNumberOfStages)
                    End If

                    ' The arrays are allocated even for a reinforcement that is inactive in this
                    ' stage.
                    If section.ControlPoints(reinforcementIndex).IsActive(stage) = False Then Continue For


                    ' code is preset to -1. The pointX, pointY, sliceIndex and code used
                    ' afterwards are the values left by this call.
                    code = -1
#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.
                    capacity = section.ControlPoints(reinforcementIndex).CAP_SoilReinf_Tension(stage, section.ControlPoints(reinforcementIndex), analysis, boringData, resultA, resultB, DR_Side, section.Geometry.UnitSystem, layers, codeSet, section, pointX, pointY, sliceIndex, flagValue, code, project, isFinal, searchSettings.SOILREINF_TYPE)
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.

                    tension = capacity
                    ' The analysis arrays are indexed by reinforcement and store, in order, the
                    ' tension, pointX, pointY and code, despite their names.
                    analysis.ExtraXs(reinforcementIndex) = tension
                    analysis.ExtraYs(reinforcementIndex) = pointX
                    analysis.EarthquakeHorizontalForces(reinforcementIndex) = pointY
                    analysis.EarthquakeVerticalForces(reinforcementIndex) = code

                    ' HorizontalForces keeps the largest tension seen for the stage across calls.
                    ' With a stored 30, a new 25 leaves both the value and the location unchanged,
                    ' while a new 40 replaces both. An equal value also rewrites the location.
                    section.ControlPoints(reinforcementIndex).HorizontalForces(stage) = Math.Max(tension, section.ControlPoints(reinforcementIndex).HorizontalForces(stage))
                    If tension > 0.0# Then
                        If section.ControlPoints(reinforcementIndex).HorizontalForces(stage) = tension Then
                            section.ControlPoints(reinforcementIndex).DisplacedXs(stage) = pointX
                            section.ControlPoints(reinforcementIndex).DisplacedZs(stage) = pointY
                            section.ControlPoints(reinforcementIndex).Deflections(stage) = code
                        End If

                        ' Only a positive tension records DR_Side in Codes and adds a force to a
                        ' slice.
                        section.ControlPoints(reinforcementIndex).Codes(stage) = DR_Side
                        ' Dividing by Spacing gives force per unit width. For example, 60 with a
                        ' spacing of 1.5 gives 40. A zero spacing would give an infinite Double.
                        tension = tension / section.ControlPoints(reinforcementIndex).Spacing
                        ' The stored angle is in degrees. For example, 15 degrees becomes 0.2618
                        ' rad before it is applied at (pointX, pointY).
                        angle = section.ControlPoints(reinforcementIndex).Angle * Math.PI / 180.0#
                        analysis.Slices(sliceIndex).Force_GenerateMomentsForcesToSlices(tension, pointX, pointY, angle, DR_Side, False)
                    End If

                Next


            Catch ex As Exception
                Throw
            End Try


        End Sub
        ''' <summary>
        ''' Same capacity lookup and bookkeeping as MP_PlaceSoilReinforcementsFxFyMXY. The
        ''' difference is that only a normal force is added, through
        ''' Force_GenerateNormalNailForcesToSlices, and any exception is swallowed instead of
        ''' rethrown.
        ''' </summary>
        Public Sub MP_PlaceSoilReinforcementsFxFyMXY_MobilizedShear(ByRef analysis As SlopeAnalysis, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef boringData As BoringHelpers.Boring, ByRef searchSettings As SlopeSearchSettings, ByRef project As CountryLookup.ProjectModel, ByRef isFinal As Boolean)


            Dim reinforcementIndex As Integer
            Dim sliceIndex As Integer
            Dim flagValue As Integer
            Dim code As Integer
            Dim resultA As Double
            Dim resultB As Double
            Dim pointX As Double
            Dim pointY As Double
            Dim tension As Double
            Dim capacity As Double
            Dim angle As Double

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.
            If section.ControlPoints.Count = 0 OrElse searchSettings.SUP_Type = 2 Then Exit Sub
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.

            Try


                For reinforcementIndex = 0 To section.ControlPoints.Count - 1

                    If section.ControlPoints(reinforcementIndex).DisplacedXs Is Nothing Then
                        ReDim section.ControlPoints(reinforcementIndex).DisplacedXs(section.GetNumberOfStages)
                        ReDim section.ControlPoints(reinforcementIndex).DisplacedZs(section.GetNumberOfStages)
                        ReDim section.ControlPoints(reinforcementIndex).Deflections(section.GetNumberOfStages)
                    End If

                    If section.ControlPoints(reinforcementIndex).IsActive(stage) = False Then Continue For


                    code = -1
#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.
                    capacity = section.ControlPoints(reinforcementIndex).CAP_SoilReinf_Tension(stage, section.ControlPoints(reinforcementIndex), analysis, boringData, resultA, resultB, DR_Side, section.Geometry.UnitSystem, layers, codeSet, section, pointX, pointY, sliceIndex, flagValue, code, project, isFinal, searchSettings.SOILREINF_TYPE)
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may result in loss of value of some non-integer values.

                    tension = capacity
                    analysis.ExtraXs(reinforcementIndex) = tension
                    analysis.ExtraYs(reinforcementIndex) = pointX
                    analysis.EarthquakeHorizontalForces(reinforcementIndex) = pointY
                    analysis.EarthquakeVerticalForces(reinforcementIndex) = code


                    section.ControlPoints(reinforcementIndex).HorizontalForces(stage) = Math.Max(tension, section.ControlPoints(reinforcementIndex).HorizontalForces(stage))
                    If tension > 0.0# Then
                        If section.ControlPoints(reinforcementIndex).HorizontalForces(stage) = tension Then
                            section.ControlPoints(reinforcementIndex).DisplacedXs(stage) = pointX
                            section.ControlPoints(reinforcementIndex).DisplacedZs(stage) = pointY
                            section.ControlPoints(reinforcementIndex).Deflections(stage) = code
                        End If

                        section.ControlPoints(reinforcementIndex).Codes(stage) = DR_Side
                        tension = tension / section.ControlPoints(reinforcementIndex).Spacing
                        angle = section.ControlPoints(reinforcementIndex).Angle * Math.PI / 180.0#
                        ' No point coordinates are passed here, only the tension per unit spacing,
                        ' the angle and DR_Side.
                        analysis.Slices(sliceIndex).Force_GenerateNormalNailForcesToSlices(tension, angle, DR_Side)

                    End If

                Next


            Catch ex As Exception

            End Try


        End Sub
        ''' <summary>
        ''' Applies wave pressure for each wall from 0 through GetNumberOfWalls inclusive. It does
        ''' this through the overload that takes that wall's settings and the wall object, always
        ''' with a factor of 1.0.
        ''' </summary>
        Public Sub MP_WavePressureQx_MFX(ByRef stage As Integer, ByRef sliceArray() As Slice, ByRef side As Integer, ByRef section As SummaryTableBuilder.DesignSection)

            Dim wallIndex As Integer
            Dim factor As Double

            factor = 1.0#

            For wallIndex = 0 To section.GetNumberOfWalls

                Call MP_WavePressureQx_MFX(section.Walls(wallIndex).Settings, stage, sliceArray, side, factor, section.Walls(wallIndex))

            Next

        End Sub

    End Class

End Module
