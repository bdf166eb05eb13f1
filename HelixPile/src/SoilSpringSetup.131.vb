Partial Friend Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Sets up soil spring stiffnesses for a custom layer line with separate soil zones
        ''' </summary>
        ''' <param name="InputBoreholeCase">Original un-modified borehole information</param>
        ''' <param name="RES"></param>
        ''' <param name="LISTX"></param>
        ''' <param name="SS1"></param>
        ''' <param name="SS2"></param>
        ''' <param name="SS3"></param>
        ''' <param name="P1"></param>
        ''' <param name="INPUTDEFINEDKS"></param>
        ''' <param name="CountKS"></param>
        ''' <param name="BOTTOM2"></param>
        ''' <param name="SoilCodes3"></param>
        ''' <param name="DXFImportSet"></param>
        ''' <remarks></remarks>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(ByVal InputBoreholeCase As BoringHelpers.Boring, ByRef RES As WallAnalysis.WallSolver, ByRef LISTX As List(Of StageListHelpers.StageSettings), ByRef SS1 As FlowBoundaryHelpers.FlowSettings, ByRef SS2 As List(Of EarthPressure.SoilLayer2), ByRef SS3 As SoilCodeDefaults.SoilCodeSet, ByRef P1 As SummaryTableBuilder.DesignSection, ByRef INPUTDEFINEDKS As Boolean, ByRef CountKS As Integer, ByRef BOTTOM2 As WallAnalysis.RetainingWall, ByRef SoilCodes3 As List(Of EarthPressure.SoilLayer2), ByRef DXFImportSet As CountryLookup.ProjectModel)

            ' Boreholes3 is the working copy that gets reset and zone-adjusted for each stage.
            ' Boreholes holds the equivalent boring generated at one X position, and every reset
            ' copies from it.
            Dim Boreholes3 As New BoringHelpers.Boring(False, False)
            Dim Boreholes As New BoringHelpers.Boring(False, False)

            'Remove previous layer data
            InputBoreholeCase.CopyTo(Boreholes3, False, False)
            Boreholes3.Nlayers()

            ' cnt is the last index of LISTX, so each stage loop below runs once per stage entry.
            Dim cnt As Integer = LISTX.Count - 1
            Dim d As Double = BinaryResources.GetDouble(9) / P1.ProjectInfo.Unitsy
            Dim c1 As Double = P1.ProjectInfo.GroundLevel ^ BinaryResources.GetDouble(11)

            'Modify soil boreholes, for all structure points:
            Dim i As Integer = 0
            ' The left-side equivalent boring is generated once at the wall's X (RES.RES.x) and
            ' reused for every stage of the first loop.
            P1.SurfaceLines(0).GenerateEquivalentBoringAtX(0, RES.RES.x, P1, Boreholes, SS2, DXFImportSet)
            ' For each stage, the working copy is reset from Boreholes before the zones are
            ' applied, so zone changes made for one stage never carry into the next.
            For i = 0 To cnt
                'nodes on left side of excavation
                Boreholes.CopyTo(Boreholes3, False, False) 'Remove previous layer data
                ' On the left side, zones are applied at BOTTOM2.X, while the boring itself was
                ' generated at RES.RES.x.
                SoilModel.SoilZone.AdjustBoringForZones(Boreholes3, i, BOTTOM2.X, SS2, P1.SoilZones)
                ' Spring strengths for stage i are set from the zone-adjusted copy, so this call
                ' must follow AdjustBoringForZones.
                SetLeftSideSprings(Boreholes3, i, RES, SS2, LISTX, SS3, P1, SoilCodes3, DXFImportSet.SuProfiles)
            Next

            ' The right side repeats the same reset, adjust and set sequence. Here the boring and
            ' the zones are both taken at the X of the first point of stage 0's right surface.
            P1.SurfaceLines(0).GenerateEquivalentBoringAtX(0, LISTX(0).RightSurface(0).X, P1, Boreholes, SS2, DXFImportSet)
            For i = 0 To cnt
                'nodes on right side of excavation
                Boreholes.CopyTo(Boreholes3, False, False) 'Remove previous layer data
                SoilModel.SoilZone.AdjustBoringForZones(Boreholes3, i, LISTX(0).RightSurface(0).X, SS2, P1.SoilZones)
                SetRightSideSprings(Boreholes3, i, RES, SS2, LISTX, SS3, P1, SoilCodes3, DXFImportSet.SuProfiles)
            Next

            ' This third pass runs after the spring strengths are set. It decides the activity and
            ' water flags of every node for each stage from that stage's surfaces and water
            ' levels.
            For i = 0 To cnt
                ' j indexes the last point of the left surface and k the first point of the right
                ' surface. Only the Y values of these two points are compared with the node
                ' elevations.
                Dim j = LISTX(i).LeftSurface.GetUpperBound(0)
                Dim k As Integer = 0
                ' By default, the left-side level is read from WaterData.Z and the right-side
                ' level from WaterData.PrimaryValue.
                Dim LEVW As Double = LISTX(i).WaterData.Z 'surf level left side
                Dim LEVW2 As Double = LISTX(i).WaterData.PrimaryValue 'surf level right side
                ' When a custom water line is used, both levels are read from it instead: at the
                ' wall X for the left side and at the right surface's first X for the right side.
                If LISTX(i).WaterData.UseWaterLine Then
                    LEVW = LISTX(i).WaterData.CustomSurface.Y_Surface(RES.RES.x)
                    LEVW2 = LISTX(i).WaterData.CustomSurface.Y_Surface(LISTX(i).RightSurface(0).X)
                End If

                ' The loop bound is inclusive, so it visits node indices 0 through
                ' RES.NodeCount().
                For step_v = 0 To RES.NodeCount()
                    ' Activity flags are rewritten only when INPUTDEFINEDKS is True. Otherwise the
                    ' springs keep whatever IsActive values they already hold for stage i.
                    If INPUTDEFINEDKS Then  'set final state of springs at top of wall
                        ' A node below the surface gets both its A and B springs active, a node
                        ' above gets neither, and a node exactly at the surface gets only B. For
                        ' example, with surface Y 10, nodes at 9, 10 and 11 give A/B on/on, off/on
                        ' and off/off.
                        If RES.RES.EL(step_v) < LISTX(i).LeftSurface(j).Y Then
                            RES.ActiveSpringsA(step_v).IsActive(i) = True
                            RES.ActiveSpringsB(step_v).IsActive(i) = True
                        End If
                        If RES.RES.EL(step_v) > LISTX(i).LeftSurface(j).Y Then
                            RES.ActiveSpringsA(step_v).IsActive(i) = False
                            RES.ActiveSpringsB(step_v).IsActive(i) = False
                        End If
                        If RES.RES.EL(step_v) = LISTX(i).LeftSurface(j).Y Then
                            RES.ActiveSpringsA(step_v).IsActive(i) = False
                            RES.ActiveSpringsB(step_v).IsActive(i) = True
                        End If

                        ' The passive springs follow the same three-way rule against the Y of the
                        ' right surface's first point.
                        If RES.RES.EL(step_v) < LISTX(i).RightSurface(k).Y Then
                            RES.PassiveSpringsA(step_v).IsActive(i) = True
                            RES.PassiveSpringsB(step_v).IsActive(i) = True
                        End If
                        If RES.RES.EL(step_v) > LISTX(i).RightSurface(k).Y Then
                            RES.PassiveSpringsA(step_v).IsActive(i) = False
                            RES.PassiveSpringsB(step_v).IsActive(i) = False
                        End If
                        If RES.RES.EL(step_v) = LISTX(i).RightSurface(k).Y Then
                            RES.PassiveSpringsA(step_v).IsActive(i) = False
                            RES.PassiveSpringsB(step_v).IsActive(i) = True
                        End If
                    End If

                    ' Water flags are cleared first and then set only for nodes strictly below the
                    ' level, so a node exactly at the water level is not water loaded. This runs
                    ' for every stage, whatever the value of INPUTDEFINEDKS.
                    RES.ActiveSpringsA(step_v).IsWaterLoaded(i) = False
                    RES.ActiveSpringsB(step_v).IsWaterLoaded(i) = False
                    If RES.RES.EL(step_v) < LEVW Then
                        RES.ActiveSpringsA(step_v).IsWaterLoaded(i) = True
                        RES.ActiveSpringsB(step_v).IsWaterLoaded(i) = True
                    End If

                    RES.PassiveSpringsA(step_v).IsWaterLoaded(i) = False
                    RES.PassiveSpringsB(step_v).IsWaterLoaded(i) = False
                    ' Passive springs are tested against the right-side level LEVW2 rather than
                    ' LEVW.
                    If RES.RES.EL(step_v) < LEVW2 Then
                        RES.PassiveSpringsA(step_v).IsWaterLoaded(i) = True
                        RES.PassiveSpringsB(step_v).IsWaterLoaded(i) = True
                    End If
                Next
                ' Anchor deactivation runs after the surface rules, so it can switch off springs
                ' this stage has just enabled. Any exception it throws is swallowed and the stage
                ' loop carries on.
                Try
                    If P1.Anchors IsNot Nothing Then
                        ' The call goes through the first anchor but also receives the whole
                        ' Anchors list, CountKS and the wall at index CountKS.
                        P1.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(i, RES, P1.Anchors, CountKS, BOTTOM2, P1.Walls(CountKS))
                    End If
                Catch ex As Exception

                End Try

            Next

        End Sub

        ''' <summary>
        ''' Calculate wave pressures on the sidewall footing nodes
        ''' </summary>
        ''' <param name="a">Stage number</param>
        ''' <param name="footing"></param>
        ''' <param name="P1"></param>
        ''' <param name="CLSFOOTING"></param>
        ''' <param name="SS1"></param>
        ''' <param name="bo"></param>
        ''' <param name="dia"></param>
        ''' <remarks></remarks>
        Public Shared Sub WaveCalculationsFootingSideWalls(ByRef a As Integer,
                     ByRef footing As FootingModule.Footing, ByRef P1 As SummaryTableBuilder.DesignSection, ByRef CLSFOOTING As CountryLookup.ProjectModel, ByRef SS1 As SoilCodeDefaults.SoilCodeSet,
                     ByRef bo As Boolean, ByRef dia As Double)
            ' With no links there are no wall results to load, so the method returns before
            ' reading the stage.
            If footing.FootingLinks.Count = 0 Then Exit Sub

            Dim STAGEdata As StageListHelpers.StageSettings
            ' STAGEdata is the settings object of stage a. Its WaveSettings supply the pressure
            ' calculation that is called for each exposed node.
            STAGEdata = P1.Stages(a)

            Dim c_xco(), c_yco() As Double
            ' The outline comes back as parallel X and Y arrays. Copying the first point into a
            ' new last slot closes the polygon, so the crossing test also checks the closing edge.
            footing.GenerateCoordinatePath(c_xco, c_yco)
            Dim c As Integer = c_xco.GetUpperBound(0)
            ReDim Preserve c_xco(c + 1), c_yco(c + 1)
            c_xco(c + 1) = c_xco(0)
            c_yco(c + 1) = c_yco(0)

            GeometryHelpers.ToRadians(STAGEdata.WaveSettings.ReferenceDepth)
            Dim Sd As Integer = STAGEdata.WaveSettings.Side
            Dim Linelength As Integer = BinaryResources.GetInt(3)
            ' SegmentLength is a fixed probe length read from BinaryResources. The flood routine
            ' below derives its probe length from the footing width instead.
            Dim SegmentLength As Double = BinaryResources.GetDouble(476)
            Dim WLEVthe As Integer = -1
            Dim improved As Boolean = False
            ' improved is set when the unfavourable wave factor of the first code case differs
            ' from BinaryResources.GetDouble(9). The same flag is then passed to the pressure
            ' calculation for every node.
            If SS1.Cases(0).ReturnWaveFactorUnfavorable(False, True) <> BinaryResources.GetDouble(9) Then
                improved = True
            End If
            For Each GEOMETRY In footing.FootingLinks
                WLEVthe += 1
                ' val is the link's angle. It gives the direction of the small start offsets
                ' applied at the two end results of the link.
                Dim val As Double = GEOMETRY.GetAngle
                ' p indexes the results along the link, so p = 0 and p = Count - 1 select its two
                ' end results.
                For p = 0 To GEOMETRY.RES.Count - 1
                    Dim RESp As WallAnalysis.WallSolver = GEOMETRY.RES(p)
                    ' theta1 is the probe direction, derived from the result's normal angle. A
                    ' further shift is added when its rounded value reaches the threshold read
                    ' from BinaryResources.
                    Dim theta1 As Double = RESp.RES.NormalAngle + BinaryResources.GetDouble(10)
                    If Math.Round(theta1, BinaryResources.GetInt(15)) >= BinaryResources.GetDouble(397) Then theta1 += BinaryResources.GetDouble(432)

                    Dim val_temp As New List(Of SlabReinforcement.SlabPoint)
                    Dim sX As Double = BinaryResources.GetDouble(8)
                    Dim sY As Double = BinaryResources.GetDouble(8)

                    ' The first and last results shift the probe start along the link direction
                    ' val by different amounts. Interior results keep the default sX and sY.
                    If p = 0 Then
                        sX = BinaryResources.GetDouble(426) * Math.Cos(val)
                        sY = BinaryResources.GetDouble(426) * Math.Sin(val)
                    ElseIf p = GEOMETRY.RES.Count - 1 Then
                        sX = BinaryResources.GetDouble(477) * Math.Cos(val)
                        sY = BinaryResources.GetDouble(477) * Math.Sin(val)
                    End If

                    ' The probe runs from a point behind the node, set back by GetDouble(16)
                    ' against theta1, to SegmentLength ahead of it. Every crossing with the closed
                    ' outline is collected into val_temp.
                    If GeometryHelpers.Path_Segment_Intersect_List(c_xco, c_yco,
                                           RESp.RES.x - BinaryResources.GetDouble(16) * Math.Cos(theta1) + sX,
                                           RESp.RES.y - BinaryResources.GetDouble(16) * Math.Sin(theta1) + sY,
                                           RESp.RES.x + SegmentLength * Math.Cos(theta1),
                                           RESp.RES.y + SegmentLength * Math.Sin(theta1),
                                               val_temp) Then

                        'Add first node in line to the collision list  
                        Dim tNode2 As New SlabReinforcement.SlabPoint With {.X = RESp.RES.x, .Y = RESp.RES.y}
                        ' Crossings at the node's own plan position are removed first, so only
                        ' crossings elsewhere on the outline remain.
                        GeometryHelpers.NodeListRemoveMatchingPlanNodes(val_temp, tNode2)

                        ' For a link's end results, a single remaining crossing is checked again
                        ' with NodeMatchesToPlan using the tolerance from GetInt(2). If it matches
                        ' the node, the list is cleared.
                        If val_temp.Count = 1 AndAlso ((p = 0) Or (p = GEOMETRY.RES.Count - 1)) Then
                            'if the first node in the line was the collision node, then remove by comparison
                            Dim TestNode As SlabReinforcement.SlabPoint = val_temp(0)
                            tNode2 = New SlabReinforcement.SlabPoint With {.X = RESp.RES.x, .Y = RESp.RES.y}
                            If TestNode.NodeMatchesToPlan(tNode2, BinaryResources.GetInt(2)) Then
                                val_temp.Clear()
                            End If
                        End If

                        ' The node gets wave pressure only when its probe meets the outline
                        ' nowhere except at the node itself. A node whose probe crosses another
                        ' part of the footing outline is skipped.
                        If val_temp.Count = 0 Then
                            Dim OUTPUTJ As New FormulaFormatting.FractionBuilder
                            ' A failure on one node is caught, so the remaining nodes and links
                            ' are still processed.
                            Try
                                STAGEdata.WaveSettings.CalculateWavePressuresSideWalls(a, P1, OUTPUTJ, RESp,
                                            CLSFOOTING, improved,
                                            SS1, bo, dia)
                            Catch ex As Exception
                                WLEVthe = WLEVthe
                            End Try


                        End If

                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Calculate flood pressures on the sidewall footing nodes
        ''' </summary>
        ''' <param name="a">Stage</param>
        ''' <param name="footing"></param>
        ''' <param name="P1"></param>
        ''' <param name="SS1"></param>
        ''' <param name="bo"></param>
        ''' <param name="dia"></param>
        ''' <remarks></remarks>
        Public Shared Sub FlowCalculationsFooringSideWalls(ByRef a As Integer,
                                                           ByRef footing As FootingModule.Footing, ByRef P1 As SummaryTableBuilder.DesignSection,
                                                           ByRef SS1 As SoilCodeDefaults.SoilCodeSet, ByRef bo As Boolean, ByRef dia As Double)
            ' With no links there is nothing to load, so the method returns before reading the
            ' stage.
            If footing.FootingLinks.Count = 0 Then Exit Sub

            Dim STAGEdata As StageListHelpers.StageSettings = P1.Stages(a)

            Dim c_xco(), c_yco() As Double
            ' The outline is closed in the same way as in the wave routine, by repeating its first
            ' point at the end.
            footing.GenerateCoordinatePath(c_xco, c_yco)
            Dim c As Integer = c_xco.GetUpperBound(0)
            ReDim Preserve c_xco(c + 1), c_yco(c + 1)
            c_xco(c + 1) = c_xco(0)
            c_yco(c + 1) = c_yco(0)

            Dim alpha, segment_length, total_length As Double
            ' alpha is the reference depth setting converted to radians, and it serves as the flow
            ' direction below. When the side equals GetInt(3), alpha is replaced by GetDouble(10).
            alpha = GeometryHelpers.ToRadians(STAGEdata.WaveSettings.ReferenceDepth)
            Dim SideID As Integer = STAGEdata.WaveSettings.Side

            If SideID = BinaryResources.GetInt(3) Then alpha = BinaryResources.GetDouble(10)

            segment_length = BinaryResources.GetDouble(476)
            Dim WLEVthe As Integer = -1
            Dim improved As Boolean = False
            Dim length As Integer = 0
            ' total_length is the footing's width across the flow. It defaults to BaseWidthY and
            ' is replaced according to the shape.
            total_length = footing.BaseWidthY
            Dim CIRCL As Double
            ' Shapes 1, 3 and 4 use fixed length values and scale either BaseWidthY or Radius.
            ' Shapes 0 and 2, and any unlisted value, project the rotated rectangle onto the flow
            ' direction.
            Select Case footing.Shape
                Case 1 'XSRECSK.RECTANGLE
                    length = BinaryResources.GetInt(15)
                    total_length = footing.BaseWidthY * BinaryResources.GetDouble(11)
                Case 3, 4
                    'Circular
                    length = BinaryResources.GetInt(19)
                    total_length = footing.Radius * BinaryResources.GetDouble(11)
                Case 0, 2 'XSRECSK.CustomShape, XSRECSK.ImportedSection
                    'Rectangular foundations with width Bx, By and foundation angle THETA to the global X, Y coordinate system
                    length = 0
                    CIRCL = GeometryHelpers.ToRadians(footing.THETA) - alpha

                    ' This is the width presented across the flow for rotation CIRCL. For example,
                    ' Bx 4, By 2 and CIRCL of 90 degrees give |4·1| + |2·0| = 4 across, while the
                    ' along-flow extent is |4·0| + |2·1| = 2.
                    total_length = Math.Abs(footing.BaseWidthX * Math.Sin(CIRCL)) + Math.Abs(footing.BaseWidthY * Math.Cos(CIRCL))
                    ' improved is True only when the footing extends further along the flow than
                    ' across it. In the example above, 2 is not greater than 4, so it stays False.
                    If Math.Abs(footing.BaseWidthX * Math.Cos(CIRCL)) + Math.Abs(footing.BaseWidthY * Math.Sin(CIRCL)) > total_length Then
                        improved = True
                    Else
                        improved = False
                    End If
                ' Unlisted shapes use the same projection as shapes 0 and 2.
                Case Else 'XSRECSK.UnknownProfile
                    length = 0
                    CIRCL = GeometryHelpers.ToRadians(footing.THETA) - alpha
                    total_length = Math.Abs(footing.BaseWidthX * Math.Sin(CIRCL)) +
                                    Math.Abs(footing.BaseWidthY * Math.Cos(CIRCL))
                    If Math.Abs(footing.BaseWidthX * Math.Cos(CIRCL)) + Math.Abs(footing.BaseWidthY * Math.Sin(CIRCL)) > total_length Then
                        improved = True
                    Else
                        improved = False
                    End If
            End Select
            ' structure_area scales total_length by a factor from BinaryResources. It is passed,
            ' together with length, total_length, alpha and improved, to the flood calculation of
            ' every node.
            Dim structure_area As Double = BinaryResources.GetDouble(60) * total_length
            ' The probe length is derived from the footing width here, replacing the value read
            ' earlier from BinaryResources.
            segment_length = total_length / BinaryResources.GetDouble(11)

            For Each GEOMETRY In footing.FootingLinks
                WLEVthe += 1
                For Each RESp In GEOMETRY.RES
                    ' The probe direction is computed as in the wave routine. Unlike there, the
                    ' start point is not shifted at link ends, and no second end-node check is
                    ' made.
                    Dim theta_1 As Double = RESp.RES.NormalAngle + BinaryResources.GetDouble(10)
                    If Math.Round(theta_1, BinaryResources.GetInt(15)) >= BinaryResources.GetDouble(397) Then theta_1 += BinaryResources.GetDouble(432)


                    Dim val_temp As New List(Of SlabReinforcement.SlabPoint)

                    If GeometryHelpers.Path_Segment_Intersect_List(c_xco, c_yco,
                                           RESp.RES.x - BinaryResources.GetDouble(16) * Math.Cos(theta_1),
                                           RESp.RES.y - BinaryResources.GetDouble(16) * Math.Sin(theta_1),
                                           RESp.RES.x + segment_length * Math.Cos(theta_1),
                                           RESp.RES.y + segment_length * Math.Sin(theta_1),
                                           val_temp) Then

                        'Add first node in line to the collision list
                        Dim tNode2 As New SlabReinforcement.SlabPoint With {.X = RESp.RES.x, .Y = RESp.RES.y}


                        GeometryHelpers.NodeListRemoveMatchingPlanNodes(val_temp, tNode2)

                        ' As with waves, only nodes whose probe meets no other part of the outline
                        ' receive flood pressure.
                        If val_temp.Count = 0 Then
                            Dim OUTPUTJ As New FormulaFormatting.FractionBuilder
                            ' A failure on one node is swallowed, so the loop moves on to the next
                            ' result.
                            Try
                                DebrisLoadModule.Context.CalculateFloodPressuresOnWallResults(P1, a, RESp, SS1.Cases(0),
                                                   bo, dia, False, True, OUTPUTJ, length,
                                                   total_length, structure_area, alpha,
                                                   improved)
                            Catch ex As Exception
                                WLEVthe = WLEVthe
                            End Try


                        End If

                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Generates the hydraulic pressure load due to infilling and/or wave pressures
        ''' acting on the external faces of each of the respective footings
        ''' </summary>
        ''' <param name="identify_FOOTINGS_inducing_SOIL_Suction"></param>
        ''' <param name="bo2"></param>
        ''' <remarks>
        ''' The hydraulic pressure load is generated as a linear force to be applied to the
        ''' perimter of the footing. 
        ''' </remarks>
        Public Shared Function GeneratePerimeterWallLineLoadsFootings(ByRef footing As FootingModule.Footing, ByRef P1 As SummaryTableBuilder.DesignSection,
                                                                      identify_FOOTINGS_inducing_SOIL_Suction As Boolean,
                                                    bo2 As Boolean) As List(Of LinearLoadModule.LinearLoad)

            ' The return variable is created first, so the early exit below returns an empty list
            ' rather than Nothing.
            GeneratePerimeterWallLineLoadsFootings = New List(Of LinearLoadModule.LinearLoad)
            Dim NumberOfStages As Integer = P1.GetNumberOfStages

            ' When the flag is set, loads are built only if at least one stage, indices 0 through
            ' NumberOfStages, has a wave design method or flood calculation mode above 0.
            If identify_FOOTINGS_inducing_SOIL_Suction Then
                Dim [continue] As Boolean = False
                For i = 0 To NumberOfStages
                    If P1.Stages(i).WaveSettings.DesignMethod > 0 Or P1.Stages(i).FloodSettings.CalculationMode > 0 Then
                        [continue] = True
                    End If
                Next
                If Not [continue] Then
                    Exit Function
                End If
            End If


            ' Each link contributes its own load list. Links with no wall results return Nothing
            ' and add nothing.
            For k = 0 To footing.FootingLinks.Count - 1
                Dim tempLLs As List(Of LinearLoadModule.LinearLoad) = GeneratePerimeterWallLineLoads(footing.FootingLinks(k),
                                        NumberOfStages, footing, k)
                If tempLLs IsNot Nothing Then
                    GeneratePerimeterWallLineLoadsFootings.AddRange(tempLLs)
                End If

            Next

            ' With bo2 set, the footing's own RES.Loads is cleared and refilled with only the
            ' uplift loads, which are also appended to the result. The perimeter loads are
            ' returned but are not stored on the footing.
            If bo2 Then
                footing.RES.Loads.Clear()
                'Add the waves uplift on footing to the list of load
                Dim tempLLs As List(Of LinearLoadModule.LinearLoad) = GenerateWaveUpliftWallLineLoadsFooting(footing, P1)
                If tempLLs IsNot Nothing Then
                    GeneratePerimeterWallLineLoadsFootings.AddRange(tempLLs)
                    footing.RES.Loads.AddRange(tempLLs)
                End If

            End If

        End Function

        ''' <summary>
        ''' Generates the hydraulic pressure load due to infilling and/or wave pressures
        ''' acting on the external faces of each of the respective footings
        ''' </summary>
        ''' <param name="footing"></param>
        ''' <param name="code"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GeneratePerimeterWallLineLoads(ByRef footing As FootingModule.FootingLink, ByRef code As Integer,
                                                              ByRef GEOMETRY As FootingModule.Footing, ByRef geometrySet As Integer) As List(Of LinearLoadModule.LinearLoad)
            ' Returns Nothing rather than an empty list when the link has no wall results. The
            ' caller checks for this.
            If footing.RES.Count = 0 Then Return Nothing
            GeneratePerimeterWallLineLoads = New List(Of LinearLoadModule.LinearLoad)

            ' Each pass builds loads on the segment from RES(i) to RES(i + 1), so the loop has to
            ' stop before the last result.
            For i = 0 To footing.RES.Count - BinaryResources.GetInt(3)
                ' Four candidate loads share this segment's geometry: B for the X component, C for
                ' Y, and ii1 and jj1 for the X and Y components times a lever arm. They differ
                ' only in ForceType.
                Dim B As New LinearLoadModule.LinearLoad With {.IsSameAllStages = True}
                B.StartX = footing.RES(i).RES.x
                B.StartY = footing.RES(i).RES.y

                B.EndX = footing.RES(i + 1).RES.x
                B.EndY = footing.RES(i + 1).RES.y
                B.ForceType = BinaryResources.GetInt(3)

                B.Stages.Clear()

                Dim C As New LinearLoadModule.LinearLoad With {.IsSameAllStages = True}
                C.StartX = footing.RES(i).RES.x
                C.StartY = footing.RES(i).RES.y

                C.EndX = footing.RES(i + 1).RES.x
                C.EndY = footing.RES(i + 1).RES.y
                C.ForceType = 1

                C.Stages.Clear()
                ' These flags latch. Once any stage gives a nonzero component they stay True for
                ' the later stages of this segment, which also enables the lever-arm checks for
                ' those stages.
                Dim IsActiveWAVEDEPTHS As Boolean = False
                Dim IsActiveFLOWDEPTHS As Boolean = False

                Dim ii1 As New LinearLoadModule.LinearLoad With {.IsSameAllStages = True}
                ii1.StartX = footing.RES(i).RES.x
                ii1.StartY = footing.RES(i).RES.y

                ii1.EndX = footing.RES(i + 1).RES.x
                ii1.EndY = footing.RES(i + 1).RES.y
                ii1.ForceType = BinaryResources.GetInt(2)
                ii1.Stages.Clear()

                Dim jj1 As New LinearLoadModule.LinearLoad With {.IsSameAllStages = True}
                jj1.StartX = footing.RES(i).RES.x
                jj1.StartY = footing.RES(i).RES.y

                jj1.EndX = footing.RES(i + 1).RES.x
                jj1.EndY = footing.RES(i + 1).RES.y
                jj1.ForceType = BinaryResources.GetInt(15)
                jj1.Stages.Clear()

                Dim dIs1Active As Boolean = False
                Dim dIs2Active As Boolean = False

                ' Every stage from 0 to code adds exactly one entry to each of the four loads,
                ' active or not. This keeps each entry's index equal to its stage number.
                For C1 = 0 To code

                    If GEOMETRY.IsActive(C1) Then
                        ' cs compares the stage's SectionStations angle with the node normal. When
                        ' cs is below GetDouble(8), the components are multiplied by GetDouble(3)
                        ' instead of GetDouble(9).
                        Dim cs As Double = Math.Cos(GEOMETRY.SectionStations(C1) - footing.RES(i).RES.NormalAngle)

                        Dim improved As Double = BinaryResources.GetDouble(9)
                        If cs < BinaryResources.GetDouble(8) Then improved = BinaryResources.GetDouble(3)

                        ' Wa and Wb are this stage's line load magnitudes at the two segment ends.
                        ' Each is resolved along the SectionStations angle into X and Y parts.
                        Dim Wa As Double = footing.RES(i).WaveAndFloodForcesLineLoad(C1)
                        Dim Wb As Double = footing.RES(i + 1).WaveAndFloodForcesLineLoad(C1)

                        Dim PX1 As Double = BinaryResources.GetDouble(8)
                        Dim PY1 As Double = BinaryResources.GetDouble(8)
                        Dim PX2 As Double = BinaryResources.GetDouble(8)
                        Dim PY2 As Double = BinaryResources.GetDouble(8)
                        If Wa <> BinaryResources.GetDouble(8) Then
                            PX1 = Wa * Math.Cos(GEOMETRY.SectionStations(C1)) * improved
                            PY1 = Wa * Math.Sin(GEOMETRY.SectionStations(C1)) * improved
                        End If
                        If Wb <> BinaryResources.GetDouble(8) Then
                            PX2 = Wb * Math.Cos(GEOMETRY.SectionStations(C1)) * improved
                            PY2 = Wb * Math.Sin(GEOMETRY.SectionStations(C1)) * improved
                        End If

                        ' An X entry is active when either end has a nonzero X part. Otherwise an
                        ' inactive placeholder keeps the stage alignment.
                        If PX1 <> BinaryResources.GetDouble(8) Or PX2 <> BinaryResources.GetDouble(8) Then
                            Dim XX As New LinearLoadModule.StageLinearLoadParameters With {.IsActive = True, .StartValue = PX1, .EndValue = PX2}
                            B.Stages.Add(XX)
                            IsActiveWAVEDEPTHS = True

                        Else
                            B.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})

                        End If
                        If PY1 <> BinaryResources.GetDouble(8) Or PY2 <> BinaryResources.GetDouble(8) Then
                            Dim XX As New LinearLoadModule.StageLinearLoadParameters With {.IsActive = True, .StartValue = PY1, .EndValue = PY2}
                            C.Stages.Add(XX)
                            IsActiveFLOWDEPTHS = True
                        Else
                            C.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})

                        End If

                        ' Lever arms are the moment-centre elevations measured above the footing's
                        ' BaseElevation. An active entry is added only when either end's centre
                        ' lies above the base.
                        If IsActiveWAVEDEPTHS Then
                            Dim WL1 As Double = footing.RES(i).WaveFloodForceMomentCenter(C1)
                            Dim WL2 As Double = footing.RES(i + 1).WaveFloodForceMomentCenter(C1)
                            If WL1 > GEOMETRY.BaseElevation Or WL2 > GEOMETRY.BaseElevation Then
                                Dim XX As New LinearLoadModule.StageLinearLoadParameters With {.IsActive = True, .StartValue = PX1 * (WL1 - GEOMETRY.BaseElevation), .EndValue = PX2 * (WL1 - GEOMETRY.BaseElevation)}
                                ii1.Stages.Add(XX)
                                dIs1Active = True
                            Else
                                ii1.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                            End If
                        Else
                            ii1.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                        End If

                        ' The Y lever-arm load follows the same rule, using the Y parts PY1 and
                        ' PY2.
                        If IsActiveFLOWDEPTHS Then
                            Dim WL1 As Double = footing.RES(i).WaveFloodForceMomentCenter(C1)
                            Dim WL2 As Double = footing.RES(i + 1).WaveFloodForceMomentCenter(C1)
                            If WL1 > GEOMETRY.BaseElevation Or WL2 > GEOMETRY.BaseElevation Then
                                Dim XX As New LinearLoadModule.StageLinearLoadParameters With {.IsActive = True, .StartValue = PY1 * (WL1 - GEOMETRY.BaseElevation), .EndValue = PY2 * (WL1 - GEOMETRY.BaseElevation)}
                                jj1.Stages.Add(XX)
                                dIs2Active = True
                            Else
                                jj1.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                            End If
                        Else
                            jj1.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                        End If

                    Else
                        ' A stage where the footing is inactive still adds an inactive entry to
                        ' all four loads.
                        B.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                        C.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                        ii1.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                        jj1.Stages.Add(New LinearLoadModule.StageLinearLoadParameters With {.IsActive = False})
                    End If
                Next

                ' Only loads with at least one active stage are returned, and each is named with
                ' its segment index.
                If IsActiveWAVEDEPTHS Then
                    B.Name = "Waves " & i
                    GeneratePerimeterWallLineLoads.Add(B)
                End If
                If IsActiveFLOWDEPTHS Then
                    C.Name = "Flood " & i
                    GeneratePerimeterWallLineLoads.Add(C)
                End If

                If dIs1Active Then
                    ii1.Name = "Flood " & i
                    GeneratePerimeterWallLineLoads.Add(ii1)
                End If
                If dIs2Active Then
                    jj1.Name = "Flood Moment  " & i
                    GeneratePerimeterWallLineLoads.Add(jj1)
                End If

            Next

        End Function

    End Class

End Module
