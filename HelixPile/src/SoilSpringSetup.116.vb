' Searches for a reinforcement length for an MSE wall. It picks the supports of one design region
' and sets all of their Lfix values to each trial length in a range. For each trial it reshapes
' the soil zones and surface surcharges near the reinforcement tips, then runs a sliding check
' and, if needed, a bearing capacity check. It returns as soon as one trial length passes.
' Everything works on the shared supRegions object in place. Clones of the affected soil zones and
' surcharges are taken before the loop and copied back only when no trial length passes.
' ListOfInteresectedSoilZonesMSE supplies the indices of the soil zones that the reinforcement
' tips fall into.
Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        Public Shared Function MSE_OptimizeReinfLength(ByRef mvcSupport As Integer, ByRef supRegions As SummaryTableBuilder.DesignSection,
                                                       ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                       ByRef MSEdesignParams As StageListHelpers.StageSettings,
                                                       ByRef index_DesRegion As Integer, ByRef mvcIndexMSE As Integer,
                                                       ByRef projectData As CountryLookup.ProjectModel,
                                                       ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                                       ByRef soilCodes As SoilCodeDefaults.SoilCodeSet,
                                                       ByRef analysisSettings As FlowBoundaryHelpers.AnalysisOptions,
                                                       ByRef solver As WallAnalysis.WallSolver,
                                                       ByRef mvcGeoIndex As Integer,
                                                       ByRef Is_Support_type1 As Boolean, ByRef SlidingMinfs As Double, Optional ByRef maxFs As Double = -1, Optional ByRef minFbc As Double = -1) As Boolean

            ' The optional thresholds default to -1. When both maxFs and minFbc are below the
            ' resource bound, no trial is run and the method returns at once.
            If maxFs < BinaryResources.GetDouble(8) And minFbc < BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(1) <> 0

            Dim supportList = New List(Of Integer)
            ' These fixed candidate indices are filtered below by the design section, so they are
            ' only a starting list.
            supportList.Add(BinaryResources.GetInt(19))
            supportList.Add(BinaryResources.GetInt(20))
            supportList.Add(BinaryResources.GetInt(21))

            Dim supportListD = New List(Of Integer)
            ' supRegions decides which of the candidate supports belong to this region and stage.
            ' Every later step works only on supportListD.
            supportListD = supRegions.ReturnSupportList(index_DesRegion, supportList, mvcSupport, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, mvcIndexMSE)

            ' With no matching supports there is nothing to lengthen, so the method exits before
            ' it changes any state.
            If supportListD.Count = 0 Then Return BinaryResources.GetInt(1) <> 0

            Dim GeoSupportIndex As Integer = supRegions.ReturnCriticalGeoSupportIndex(supportListD, mvcSupport)
            ' MSE_G_L0 is a lower limit on length, taken from the critical support: S0 at this
            ' stage times its current Lfix times a resource factor. For example, S0 = 2 and Lfix =
            ' 3 give 6 before the factor is applied.
            Dim MSE_G_L0 As Double = supRegions.Supports2(GeoSupportIndex).S0(mvcSupport) * supRegions.Supports2(GeoSupportIndex).Lfix * BinaryResources.GetDouble(102)

            ' reinfLayerActive is the height of the active wall band. The search bounds below are
            ' scaled from it.
            Dim reinfLayerActive = MSEdesignParams.WallTopActive - MSEdesignParams.WallBottomActive

            ' A zero active height would make both bounds depend only on the step, so the search
            ' is skipped.
            If reinfLayerActive = BinaryResources.GetDouble(8) Then Return BinaryResources.GetInt(1) <> 0

            Dim BaseStep As Double = BinaryResources.GetDouble(9)
            ' The step size depends on the project's unit system. A different base step is used
            ' above the resource threshold.
            If supRegions.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                BaseStep = BinaryResources.GetDouble(17)
            End If

            ' The lower bound is a multiple of the active height, rounded, and never less than one
            ' step.
            Dim minPatternLS As Double = Math.Round(BinaryResources.GetDouble(17) * reinfLayerActive, BinaryResources.GetInt(1))
            minPatternLS = Math.Max(minPatternLS, BaseStep)

            ' The upper bound is also a multiple of the active height, rounded, and never less
            ' than the same multiple of the step.
            Dim maxPatternLs As Double = Math.Round(BinaryResources.GetDouble(83) * reinfLayerActive, BinaryResources.GetInt(1))
            maxPatternLs = Math.Max(maxPatternLs, BinaryResources.GetDouble(83) * BaseStep)

            ' If the critical-support limit is above the height-based minimum, the search starts
            ' there and spans one active height. For example, L0 = 7 with a height of 5 gives a
            ' range of 7 to 12.
            If minPatternLS < MSE_G_L0 Then
                minPatternLS = MSE_G_L0
                maxPatternLs = minPatternLS + reinfLayerActive
            End If

            'intersected soil regions List
            Dim listInterSection As List(Of Integer) = ListOfInteresectedSoilZonesMSE(supportListD, supRegions, mvcSupport)
            ' These deep clones are the only record of the original soil zone shapes. The loop
            ' below edits supRegions.SoilZones directly.
            Dim copyInterSectionSoilZoeRegionList As List(Of SoilModel.SoilZone) = New List(Of SoilModel.SoilZone)
            If Not listInterSection Is Nothing Then
                For Each soilIndex As Integer In listInterSection
                    copyInterSectionSoilZoeRegionList.Add(supRegions.SoilZones(soilIndex).Clone)
                Next
            End If

            ' The tip x of a reference support is its base offset minus its total length projected
            ' horizontally. For example, BaseOffset 10, Lfix + Lfree 4 and angle 0 give x = 6.
            ' This is the pre-search tip used to find nearby surcharges.
            Dim xmvcS As Double = supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).BaseOffset - (supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Lfix + supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Lfree) * Math.Cos(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Angle))

            ' Only the surcharges with a point close to the current tip are collected. These are
            ' the ones whose edge must follow the tip as the length changes.
            Dim cloneSurchargeList = supRegions.ListOfSurfaceSurchargesWithClosePointX(xmvcS, BinaryResources.GetDouble(3))
            supRegions.ListOfSurfaceSurchargesIndexesWithClosePointX(xmvcS)
            Dim Xactive_is_LeftList As New List(Of Integer)
            Dim copyCloneSurchargeList As New List(Of SurchargeCalculations.Surcharge)
            If Not cloneSurchargeList Is Nothing Then
                For Each sur In cloneSurchargeList
                    ' For each surcharge, this records which edge matched the tip after rounding.
                    ' The flag later tells the loop whether to move X1 or X2.
                    If Math.Round(sur.GetX(BinaryResources.GetInt(1)), BinaryResources.GetInt(2)) = Math.Round(xmvcS, BinaryResources.GetInt(2)) Then
                        Xactive_is_LeftList.Add(BinaryResources.GetInt(1))
                    Else
                        Xactive_is_LeftList.Add(BinaryResources.GetInt(0))
                    End If
                    ' Clones are kept so that the surcharges can be reset if the search fails.
                    copyCloneSurchargeList.Add(sur.Clone)
                Next
            End If

            Dim pLengthAll As Double = minPatternLS
            Dim MaxPL As Double = maxPatternLs
            Dim step1 As Double = BaseStep

            ' condition depends on the sign of step1. It selects which comparison against MaxPL
            ' ends the loop, so the bound test matches the direction of the step.
            Dim condition As Boolean = (If(step1 >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1))
            Dim VariableToIncrement As Double = pLengthAll
            Do While If(condition, If(VariableToIncrement <= MaxPL, 0, 1) = BinaryResources.GetInt(1), If(VariableToIncrement >= MaxPL, 0, 1) = BinaryResources.GetInt(1))

                For Each mvc_l As Integer In supportListD
                    ' Every selected support gets the same trial length, so the checks see a
                    ' uniform reinforcement pattern.
                    supRegions.Supports2(mvc_l).Lfix = VariableToIncrement
                Next

                ' These are the new tip coordinates of the reference support after the length
                ' change. They drive both the soil zone reshaping and the surcharge edge moves.
                Dim xmvcS0 As Double = supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).BaseOffset - (supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Lfix + supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Lfree) * Math.Cos(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Angle))
                Dim ymvcS0 As Double = supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Elevation - (supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Lfix + supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Lfree) * Math.Sin(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(BinaryResources.GetInt(1))).Angle))

                ' Reshaping needs soil zones, at least one support, and a list of intersected
                ' zones. Without these, only the surcharges and the checks are updated.
                If Not supRegions.SoilZones Is Nothing AndAlso supRegions.SoilZones.Count > BinaryResources.GetInt(1) AndAlso supportListD.Count > BinaryResources.GetInt(0) AndAlso Not listInterSection Is Nothing Then
                    ' indexL picks a second support, counted back from the end of the list. Its
                    ' tip is compared with the reference tip to choose the reshape case.
                    Dim indexL As Integer = supportListD.Count - BinaryResources.GetInt(0)
                    Dim xmvcSL_L As Double = supRegions.Supports2(supportListD(indexL)).BaseOffset - (supRegions.Supports2(supportListD(indexL)).Lfix + supRegions.Supports2(supportListD(indexL)).Lfree) * Math.Cos(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(indexL)).Angle))

                    For Each YgeoIndex As Integer In listInterSection
                        Dim SoilZoneRegion As SoilModel.SoilZone = supRegions.SoilZones(YgeoIndex)
                        ' The min/max extents are refreshed first because yMin is read below, and
                        ' earlier trials may have moved the points.
                        SoilZoneRegion.SetMinMaxXY()

                        ' Matching rounded x values mean that both tips lie on one vertical line.
                        ' Only in this case is the simple horizontal-zone update possible.
                        If Math.Round(xmvcSL_L, BinaryResources.GetInt(2)) = Math.Round(xmvcS0, BinaryResources.GetInt(2)) Then
                            ' The point count is what separates a horizontal zone, which is moved
                            ' by two vertices, from a dipped zone, which is rebuilt.
                            If SoilZoneRegion.Points.Count = BinaryResources.GetInt(15) Then
                                'horizontal soil zone
                                xmvcS0 = xmvcS0 + BinaryResources.GetDouble(241)

                                ' The top vertex is placed on the ground surface at the shifted x,
                                ' so the zone boundary meets the surface.
                                ymvcS0 = SurfaceCalculations.Y_SurfaceGeneral(mvcSupport, xmvcS0, supRegions, projectData)

                                SoilZoneRegion.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.X = xmvcS0, .Y = ymvcS0}
                                ' The second vertex keeps its own y and only takes the new x. This
                                ' keeps the zone's vertical side at the tip.
                                SoilZoneRegion.Points(BinaryResources.GetInt(2)) = New GraphDrawing2.DataPoint With {.X = xmvcS0, .Y = SoilZoneRegion.Points(BinaryResources.GetInt(2)).Y}
                            Else
                                'dipped soil zone
                                Dim indexM = SoilZoneRegion.FindPointIndexAtY(SoilZoneRegion.yMin)
                                ' The zone is rebuilt only when the search for points at yMin
                                ' gives the expected number of matches. Otherwise the zone is left
                                ' as it is.
                                If indexM.Count = BinaryResources.GetInt(3) Then
                                    ' Points after the bottom vertex are dropped. The
                                    ' tip-following edge is then appended in their place.
                                    SoilZoneRegion.Points.RemoveRange(indexM(BinaryResources.GetInt(0)) + BinaryResources.GetInt(0), SoilZoneRegion.Points.Count - indexM(BinaryResources.GetInt(0)) - BinaryResources.GetInt(0))
                                    xmvcSL_L = xmvcSL_L + BinaryResources.GetDouble(241)

                                    SoilZoneRegion.Points(indexM(BinaryResources.GetInt(0))) = New GraphDrawing2.DataPoint With {.X = xmvcSL_L, .Y = SoilZoneRegion.yMin}

                                    ' Supports are walked backwards from indexL. Each step appends
                                    ' a vertex at that support's shifted tip.
                                    For j1 As Integer = indexL To BinaryResources.GetInt(1) Step -1
                                        Dim newX As Double = supRegions.Supports2(supportListD(j1)).BaseOffset - (supRegions.Supports2(supportListD(j1)).Lfix + supRegions.Supports2(supportListD(j1)).Lfree) * Math.Cos(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(j1)).Angle)) + BinaryResources.GetDouble(241)
                                        Dim newY As Double = supRegions.Supports2(supportListD(j1)).Elevation - (supRegions.Supports2(supportListD(j1)).Lfix + supRegions.Supports2(supportListD(j1)).Lfree) * Math.Sin(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(j1)).Angle))

                                        ' Math.Min keeps the appended x values non-increasing, so
                                        ' the edge never steps back outward. For example, tips at
                                        ' 6.2 and then 6.5 both produce x = 6.2.
                                        xmvcSL_L = Math.Min(newX, xmvcSL_L)
                                        SoilZoneRegion.Points.Add(New GraphDrawing2.DataPoint With {.X = xmvcSL_L, .Y = newY})
                                    Next
                                    ' The first vertex is then placed on the ground surface at the
                                    ' final x, which closes the zone at the top.
                                    Dim ynewD1 As Double = SurfaceCalculations.Y_SurfaceGeneral(mvcSupport, xmvcSL_L, supRegions, projectData)
                                    SoilZoneRegion.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.X = xmvcSL_L, .Y = ynewD1}

                                End If
                            End If
                        Else
                            ' When the tips are not aligned, the same trim-and-rebuild is applied
                            ' whatever the zone's point count.
                            Dim indexM = SoilZoneRegion.FindPointIndexAtY(SoilZoneRegion.yMin)

                            If indexM.Count = BinaryResources.GetInt(3) Then
                                SoilZoneRegion.Points.RemoveRange(indexM(BinaryResources.GetInt(0)) + BinaryResources.GetInt(0), SoilZoneRegion.Points.Count - indexM(BinaryResources.GetInt(0)) - BinaryResources.GetInt(0))
                                xmvcSL_L = xmvcSL_L + BinaryResources.GetDouble(241)

                                SoilZoneRegion.Points(indexM(BinaryResources.GetInt(0))) = New GraphDrawing2.DataPoint With {.X = xmvcSL_L, .Y = SoilZoneRegion.yMin}

                                For j1 As Integer = indexL To BinaryResources.GetInt(1) Step -1
                                    Dim newX As Double = supRegions.Supports2(supportListD(j1)).BaseOffset - (supRegions.Supports2(supportListD(j1)).Lfix + supRegions.Supports2(supportListD(j1)).Lfree) * Math.Cos(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(j1)).Angle)) + BinaryResources.GetDouble(241)
                                    Dim newY As Double = supRegions.Supports2(supportListD(j1)).Elevation - (supRegions.Supports2(supportListD(j1)).Lfix + supRegions.Supports2(supportListD(j1)).Lfree) * Math.Sin(GeometryHelpers.ToRadians(supRegions.Supports2(supportListD(j1)).Angle))

                                    xmvcSL_L = Math.Min(newX, xmvcSL_L)
                                    SoilZoneRegion.Points.Add(New GraphDrawing2.DataPoint With {.X = xmvcSL_L, .Y = newY})
                                Next
                                Dim ynewD1 As Double = SurfaceCalculations.Y_SurfaceGeneral(mvcSupport, xmvcSL_L, supRegions, projectData)
                                SoilZoneRegion.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.X = xmvcSL_L, .Y = ynewD1}
                            End If
                        End If
                    Next
                End If

                ' Surcharge edges follow the new tip only when the size test on the surcharge list
                ' passes.
                If Not cloneSurchargeList Is Nothing AndAlso cloneSurchargeList.Count > BinaryResources.GetInt(1) Then
                    For i As Integer = BinaryResources.GetInt(1) To cloneSurchargeList.Count - BinaryResources.GetInt(0)
                        ' The flag recorded before the loop picks the edge to move. One value
                        ' moves X1 and the other moves X2 to the new tip x.
                        Select Case Xactive_is_LeftList(i)
                            Case 0
                                cloneSurchargeList(i).X1 = xmvcS0
                            Case BinaryResources.GetInt(0)
                                cloneSurchargeList(i).X2 = xmvcS0
                        End Select
                    Next
                    ' After the edges are moved, the surcharges are rechecked against the project
                    ' and the current stage so that their coordinates stay consistent.
                    StageArrayUtils.Recheck_SurchargeXY(cloneSurchargeList, supRegions.ProjectInfo, supRegions.Walls(index_DesRegion).Stages(mvcSupport), supRegions, CountryLookup.Project3D)
                End If

                Dim TestingSlidingMin As New FormulaFormatting.FractionBuilder
                ' The sliding factor of safety is computed on the modified section.
                ' TestingSlidingMin is created fresh for each trial and is passed on to the
                ' bearing check.
                Dim Fs_Sliding As Double = MSE_SlidingCheck(mvcSupport, supRegions, projectInfo, MSEdesignParams, index_DesRegion, mvcIndexMSE, projectData, soilLayers, soilCodes, analysisSettings, solver, mvcGeoIndex, Is_Support_type1, SlidingMinfs, TestingSlidingMin)

                ' A trial is accepted when sliding exceeds maxFs. If minFbc is above the resource
                ' bound, bearing capacity must also exceed minFbc. An early return here leaves the
                ' trial length and the reshaped zones in place.
                If Fs_Sliding > maxFs Then
                    If minFbc > BinaryResources.GetDouble(8) Then
                        If (MSE_BearingCapacityCheck(mvcSupport, supRegions, projectInfo, MSEdesignParams, index_DesRegion, mvcIndexMSE, projectData, soilLayers, soilCodes, analysisSettings, solver, mvcGeoIndex, Is_Support_type1, SlidingMinfs, TestingSlidingMin, MSEdesignParams.hp) > minFbc) Then
                            Return BinaryResources.GetInt(0) <> 0
                        End If
                    Else
                        Return BinaryResources.GetInt(0) <> 0
                    End If
                End If

                ' Non-passing trials simply advance the length. The next pass rebuilds the zones
                ' from their current, already edited shapes.
                VariableToIncrement += step1
            Loop

            ' This point is reached only when no trial length passed. The snapshots are copied
            ' back over the edited zones, and then over the surcharge list entries.
            If Not listInterSection Is Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To copyInterSectionSoilZoeRegionList.Count - BinaryResources.GetInt(0)
                    supRegions.SoilZones(listInterSection(i)) = copyInterSectionSoilZoeRegionList(i).Clone
                Next

                If Not cloneSurchargeList Is Nothing Then
                    For i As Integer = BinaryResources.GetInt(1) To cloneSurchargeList.Count - BinaryResources.GetInt(0)
                        cloneSurchargeList(i) = copyCloneSurchargeList(i).Clone
                    Next
                End If
            End If

            ' This result marks a search that ran out of lengths without meeting the thresholds.
            Return BinaryResources.GetInt(1) <> 0
        End Function

        Public Shared Function ListOfInteresectedSoilZonesMSE(ByRef listSupGeo As List(Of Integer), ByRef VarsupportsGeo As SummaryTableBuilder.DesignSection, ByRef stationIndex As Integer) As List(Of Integer)
            Dim TotalList As New List(Of Integer)
            For Each mvc_l As Integer In listSupGeo
                ' Each support's tip is projected with Lfix scaled by the same resource factor
                ' used for the lower search bound, plus the full Lfree.
                Dim xmvcS As Double = VarsupportsGeo.Supports2(mvc_l).BaseOffset - (BinaryResources.GetDouble(17) * VarsupportsGeo.Supports2(mvc_l).Lfix + VarsupportsGeo.Supports2(mvc_l).Lfree) * Math.Cos(GeometryHelpers.ToRadians(VarsupportsGeo.Supports2(mvc_l).Angle))
                Dim ymvcS As Double = VarsupportsGeo.Supports2(mvc_l).Elevation - (BinaryResources.GetDouble(17) * VarsupportsGeo.Supports2(mvc_l).Lfix + VarsupportsGeo.Supports2(mvc_l).Lfree) * Math.Sin(GeometryHelpers.ToRadians(VarsupportsGeo.Supports2(mvc_l).Angle))

                ' The soil zones containing that tip point are looked up for the given stage. A
                ' Nothing result is skipped.
                Dim listgeoSoilIndex As List(Of Integer) = SoilModel.SoilZone.ReturnSoilRegionListAtPoints(xmvcS, ymvcS, VarsupportsGeo.SoilZones, stationIndex)
                If Not listgeoSoilIndex Is Nothing Then
                    For Each item As Integer In listgeoSoilIndex
                        ' Adjacent supports often fall in the same zone, so duplicates are
                        ' dropped. Each zone is then cloned and reshaped only once by the caller.
                        If Not TotalList.Contains(item) Then
                            TotalList.Add(item)
                        End If
                    Next
                End If
            Next
            ' The result is never Nothing; it is empty when no tip lies in any zone.
            Return TotalList
        End Function

    End Class

End Module
