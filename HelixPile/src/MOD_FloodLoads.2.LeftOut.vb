''' <summary>
''' Computes ASCE 7 flood flow loads and debris quantities for one stage, writes them into wall or
''' helical-pile result arrays, and records each step as formula lines in a FractionBuilder. The two
''' Calculate methods follow one path. They find water and ground elevations and get a peak velocity
''' from GetFloodVelocityMax. They spread velocity between ground and water and turn it into drag
''' pressure per node with WaterDragPressure. When a clear distance is given they add a
''' debris-damming share from Ccx_DebrisDamningClosureRatio, then scale and store the result.
''' Helpers that take MyXML may append their own lines to it, so the order of calls fixes the order
''' of the written calculation.
''' </summary>
Module MOD_FloodLoads

    ''' <summary>
    ''' All members are Shared and there are no fields, so the class holds no state; results flow
    ''' only through ByRef arguments and the result objects passed in.
    ''' </summary>
    Public Class FloodLoadCalculatorASCE7


        ''' <summary>
        ''' Wall version: loads are written per elevation node of Wres.RES.EL for stage MyN, on the
        ''' left or right side chosen by the stage settings. The cosine of the difference between
        ''' FlowDirectionRAD and Wres.RES.Thickness reduces both velocities, and nodes outside the
        ''' ground-to-water band are left untouched.
        ''' </summary>
        Public Shared Sub CalculateFloodPressuresOnWallResults(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef Wres As WallAnalysis.WallSolver, ByRef tempCASE As SoilCodeCase,
                                                             ByVal Standardize As Boolean,
                                                             ByVal StandardFactor As Double,
                                                             ByVal AddToWavePressures As Boolean,
                                                             ByVal DoNotAmplifyFlowLoads As Boolean,
                                                             ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                             ByRef ShapeType As Integer,
                                                             ByRef StructureWidth As Double,
                                                             ByRef ClearDistanceBetweenElements As Double, ByRef FlowDirectionRAD As Double, ByRef LongDirectionToFlow As Boolean)

            ' A negative cosine (more than 90 degrees apart) means no load from this flow, so the
            ' method leaves before writing anything, not even the MyXML heading.
            Dim cosW As Double = Math.Cos(FlowDirectionRAD - Wres.RES.Thickness)
            If cosW < 0 Then Exit Sub

            ' Stage settings for stage MyN supply the flood options, water data and side; the same
            ' index MyN selects the result columns written at the end.
            Dim MySTAGE As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim DistF As Double = Wres.RES.x
            Dim SideToCheck As Integer = -1 '-1 = left; +1 right
            Dim IsCoastal As Boolean = MySTAGE.FloodSettings.IsCoastal
            ' Flow and debris loads are both multiplied by this factor at the end. Standardize
            ' divides it by StandardFactor, then DoNotAmplifyFlowLoads overrides it to 1, so that
            ' flag wins; e.g. factor 1.5 with StandardFactor 1.5 gives 1.0.
            Dim FloodWallFactor As Double = tempCASE.ReturnFloodWallFactor(IsCoastal, True)
            If Standardize = True Then FloodWallFactor = FloodWallFactor * (1 / StandardFactor)
            If DoNotAmplifyFlowLoads = True Then FloodWallFactor = 1
            ' Side defaults to left (-1). Auto mode takes the stage's DR_Side only when it is
            ' nonzero; explicit left or right modes override it.
            Select Case MySTAGE.FloodSettings.WallSideMode
                Case FloodAnalysisSettings.WallSide_Auto
                    If MySTAGE.DR_Side <> 0 Then SideToCheck = MySTAGE.DR_Side
                Case FloodAnalysisSettings.WallSide_Left
                    SideToCheck = -1
                Case FloodAnalysisSettings.WallSide_Right
                    SideToCheck = 1
            End Select

            Dim NewY As Double = 0
            Dim NewYr As Double = 0
            Dim GroundEL As Double = 0

            ' Water elevation at the wall's x position; the same x is passed twice, and the
            ' right-side value is set equal to it, so both sides read the same level.
            NewY = MODwater.Y_water(MyN, MySTAGE.WaterData, DistF, DistF)
            NewYr = NewY
            GroundEL = ModMain.Y_Surface(DistF, MySTAGE) 'get ground EL at x

            Dim WaterDepth As Double
            ' WaterDepth holds a water elevation, not a depth, and is compared with GroundEL in
            ' the same units. When water is at or below ground there is no flow load and the
            ' method exits.
            Select Case SideToCheck
                Case -1 : WaterDepth = NewY
                Case 1 : WaterDepth = NewYr
            End Select
            If WaterDepth <= GroundEL Then Exit Sub 'no need to do anything!

            ' Flow depth is the water elevation minus the ground elevation and is always positive
            ' here; e.g. water at 112.0 and ground at 104.0 give 8.0.
            Dim DepthWaterBelowGroundEL As Double = WaterDepth - GroundEL
            '## THIS WRITES THE RESULTS AS A STRUCTURE LOAD (VIRTUAL) IN THE XML FILE
            MyXML.Add_SimpleText("Calculate water flow flood pressures on wall results x " & Wres.RES.x & " at stage " & DS.Stages(MyN).Name)
            MyXML.Add_SimpleEqual("EL", "water", Math.Round(WaterDepth, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_SimpleEqual("EL", "ground", Math.Round(GroundEL, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_TwoParameterSubtract("d", "f", "EL", "water", "EL", "ground", Math.Round(DepthWaterBelowGroundEL, 3), DS.ProjectInfo.UnitL)

            '2. Calculate water velocity
            Dim V_Depth As Double = GetFloodVelocityMax(MySTAGE.FloodSettings, DepthWaterBelowGroundEL, DS.ProjectInfo, MyXML)
            ' V and FloodPressures get one entry per elevation node, and entries for nodes outside
            ' the wet band stay 0. The later sums rely on those zeros. GetFloodVelocityMax returns
            ' 0 for calculation modes other than 1 or 2, which makes every pressure 0.
            Dim IndexTo As Double = Wres.RES.EL.GetUpperBound(0)
            Dim V(IndexTo) As Double
            Dim FloodPressures(IndexTo) As Double
            Dim V_base As Double = V_Depth
            Dim V_Unit As String = DS.ProjectInfo.UnitL & "/sec"
            ' Sets the velocity at ground level to one of three values: the peak, zero, or
            ' VbasePercent of the peak. For example, 40 percent of 8.0 gives 3.2. Other setting
            ' values leave it equal to the peak without a MyXML line.
            Select Case MySTAGE.FloodSettings.WaterVelocityDistribution
                Case FloodAnalysisSettings.RiskCategoryValue0
                    MyXML.Add_SimpleEqual("v", "base", Math.Round(V_base, 3), V_Unit & " water flow velocity assumed equal for all water column")
                Case FloodAnalysisSettings.RiskCategoryValue1
                    V_base = 0
                    MyXML.Add_SimpleEqual("v", "base", "0", " water flow velocity assumed zero at base per user selection")
                Case FloodAnalysisSettings.RiskCategoryValue2
                    V_base = MySTAGE.FloodSettings.VbasePercent * V_Depth / 100
                    MyXML.Add_TwoParameterMultiply("v", "base", Math.Round(MySTAGE.FloodSettings.VbasePercent, 3) & "%", "", "v", "max", Math.Round(V_base, 3), " base velocity set as percent from max")
            End Select

            '3. Adjust V at base to angle of structure and V
            If cosW < 1 Then
                ' Velocities are scaled only when flow is oblique. Because pressure follows v
                ' squared, a 60-degree offset (cos 0.5) cuts pressures to one quarter.
                V_base = V_base * cosW
                V_Depth = V_Depth * cosW
                MyXML.Add_SimpleText("Flow direction differs From face, adjust by cos of insident angle")
                MyXML.Add_SimpleEqual("cos(a)", "", Math.Round(cosW, 3), " incident angle cosine")
                MyXML.Add_SimpleEqual("v", "max", Math.Round(V_Depth, 3), " max velocity adjusted")
                MyXML.Add_SimpleEqual("v", "base", Math.Round(V_base, 3), " base velocity adjusted")
            End If

            ' DS.Water.Height is passed as the gWater term of WaterDragPressure, which scales the
            ' water density by it in the unit system 1 branch.
            Dim WaterWeight As Double = DS.Water.Height
            ' Both coefficients default to 2.0, which stays in use when DragCoefficientMode
            ' matches none of the three cases.
            Dim Cdepth As Double = 2.0
            Dim CDwidth As Double = 2.0

            Select Case MySTAGE.FloodSettings.DragCoefficientMode
                Case FloodAnalysisSettings.DragCoefficientValue1
                    ' Coefficient from the structure width to flow depth ratio; e.g. width 60 and
                    ' depth 8 give 7.5, which is under 12, so 1.25.
                    Cdepth = DragCoefficientRectlinearStructures(StructureWidth, DepthWaterBelowGroundEL)
                    MyXML.Add_SimpleEqual("c", "d", Math.Round(Cdepth, 3), " drag coefficient for linear structure")

                Case FloodAnalysisSettings.DragCoefficientValue0
                    Cdepth = MySTAGE.FloodSettings.DragCoefficient
                    MyXML.Add_SimpleEqual("c", "d", Math.Round(Cdepth, 3), " user defined drag coefficient")

                Case FloodAnalysisSettings.DragCoefficientValue2
                    'do inside the loop
            End Select

            Dim Cdepths() As Double
            ' Per-node mode: every node starts at CDwidth (2.0), and only wet nodes get the
            ' concrete-shape coefficient from ShapeType. Flow is treated as not diagonal, and
            ' LongDirectionToFlow selects 1.6 for shape 0.
            If MySTAGE.FloodSettings.DragCoefficientMode = FloodAnalysisSettings.DragCoefficientValue2 Then
                'depth
                ReDim Cdepths(IndexTo)
                MyXML.Add_SimpleEqual("c", "d.linear", Math.Round(CDwidth, 3), " for a linear structure")
                ArraySetVal(Cdepths, CDwidth)
                For i As Integer = 0 To IndexTo
                    ' Wet band test: the node elevation lies between ground and water, both ends
                    ' included. The same test guards every later loop, so the arrays line up node
                    ' by node.
                    If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                        Cdepths(i) = DragCoefficientConcreteShape(ShapeType, False, LongDirectionToFlow)
                    End If
                Next

                'Pressures:
                For i As Integer = 0 To IndexTo
                    If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                        ' Velocity at this elevation comes from Find_VALinBetweenX, between the
                        ' base velocity at ground and the peak velocity at the water level.
                        V(i) = Find_VALinBetweenX(Wres.RES.EL(i), GroundEL, V_base, WaterDepth, V_Depth)
                        ' WaterDragPressure also writes this node's velocity and pressure lines to
                        ' MyXML when the velocity is nonzero, so a wet column with many nodes
                        ' produces many lines.
                        FloodPressures(i) = WaterDragPressure(DS.ProjectInfo, V(i), Cdepths(i), WaterWeight, MyXML, Wres.RES.EL(i))
                    End If
                Next
            Else
                'Pressures:
                For i As Integer = 0 To IndexTo
                    If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                        V(i) = Find_VALinBetweenX(Wres.RES.EL(i), GroundEL, V_base, WaterDepth, V_Depth)
                        FloodPressures(i) = WaterDragPressure(DS.ProjectInfo, V(i), Cdepth, WaterWeight, MyXML, Wres.RES.EL(i))
                    End If
                Next
            End If

            '8. Check if the structure is not added along, but inside a group
            Dim clearDist As Double = ClearDistanceBetweenElements
            ' V2k keeps its zeros when there is no clear distance, so the final sums reduce to the
            ' flow term. The debris factor FS2 equals the same FloodWallFactor used for the flow
            ' term.
            Dim V2k(IndexTo) As Double
            Dim FS2 As Double = FloodWallFactor
            If clearDist > 0 Then

                MyXML.Add_SimpleEqual("clear", "distance", Math.Round(clearDist, 3), DS.ProjectInfo.UnitL & " between wall elements")

                '8.1 Calculate debris damming ratio
                Dim Ccx As Double = Ccx_DebrisDamningClosureRatio(clearDist, DS.ProjectInfo, MyXML) 'convert to decimal

                '8.2 Find local GWT and calculate debris based on applied GWT
                Dim EL_start As Double = GroundEL
                ' Sets the lowest elevation that takes debris pressure. In user-height mode it is
                ' the water level minus DebrisHeightUser, clamped to ground: water 112.0 with
                ' height 4.0 gives 108.0, while height 15.0 gives 97.0, raised to ground 104.0.
                ' Other modes use the whole wet column from ground.
                Select Case MySTAGE.FloodSettings.DebrisDamningHeightMode
                    Case FloodAnalysisSettings.DebrisDamningHeightValue1
                        EL_start = WaterDepth - MySTAGE.FloodSettings.DebrisHeightUser 'wet area for considering debris
                        MyXML.Add_SimpleEqual("H", "debris", Math.Round(MySTAGE.FloodSettings.DebrisHeightUser, 3), DS.ProjectInfo.UnitL & " below water table")
                        EL_start = Math.Max(EL_start, GroundEL)
                        MyXML.Add_TwoParameterSubtract("EL", "debris", "EL", "water", "H", "debris", Math.Round(EL_start, 3), DS.ProjectInfo.UnitL & " but not smaller than ground EL")

                    Case Else
                        'full wet
                        MyXML.Add_SimpleEqual("EL", "debris", Math.Round(EL_start, 3), DS.ProjectInfo.UnitL & " at ground elevation")
                End Select

                '8.3 Create debris pressure and settings
                Dim Cdebris As Double = 2

                ' With Ccx of 0 (a gap at or above the upper limit) the debris loop is skipped and
                ' V2k stays 0.
                If Ccx > 0 Then
                    For i As Integer = 0 To IndexTo
                        If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= EL_start Then
                            ' Debris pressure uses a fixed Cd of 2 and this node's velocity,
                            ' scaled by Ccx times clear distance over StructureWidth, which must
                            ' be nonzero here; e.g. 0.124 x 0.7 x 5/10 = 0.0434. EL_start is never
                            ' below GroundEL, so V(i) is already set for these nodes.
                            V2k(i) = WaterDragPressure(DS.ProjectInfo, V(i), Cdebris, WaterWeight, MyXML, Wres.RES.EL(i)) * Ccx * clearDist / StructureWidth 'distributed load
                            ' Writes one debris line per node, showing its pressure after the
                            ' spacing adjustment.
                            MyXML.Add_FractionTwoByOne("p", "debris.EL" & Math.Round(Wres.RES.EL(i), 3), "p", "flow.EL" & Math.Round(Wres.RES.EL(i), 3), "", "clear.distance C", "cx", "", "Wall", "spacing", "", Math.Round(V2k(i), DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " adjusted for wall spacing")
                        End If
                    Next
                End If
            End If

            '9. Add flow pressures and wall impact to waves
            If AddToWavePressures = True Then
                'to a wave load
                If SideToCheck = -1 Then
                    ' Wave path, left side: the combined load is added onto Wres.WaveLoad, so any
                    ' wave pressure already stored for this stage is kept and increased.
                    MyXML.Add_SimpleText("Water flow pressures and impact added to wave pressures on left side.")
                    MyXML.Add_TwoParameterAdd("u", "wave.L", "add m x p", "water.flow", "FS.debris p", "debris", " typical equation", "")
                    MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " factor on flow pressures")
                    MyXML.Add_SimpleEqual("FS", "debris", Math.Round(FS2, 3), " load factor on debris")
                    MyXML.Add_SimpleText("If using an LRFD combination these loads will be multiplied in the beam analysis or other parts of the calculation")

                    For i As Integer = 0 To IndexTo
                        If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                            ' Each wet node gets flow pressure times FloodWallFactor plus debris
                            ' pressure times FS2; e.g. 0.124 x 1.0 + 0.0434 x 1.0 = 0.1674. Dry
                            ' nodes are not touched.
                            Wres.WaveLoad(i, MyN) += FloodPressures(i) * FloodWallFactor + V2k(i) * FS2
                        End If
                    Next

                ElseIf SideToCheck = 1 Then
                    ' Wave path, right side: the same sum is added onto Wres.LoadZ.
                    MyXML.Add_SimpleText("Water flow pressures added to wave pressures on right side.")
                    MyXML.Add_TwoParameterAdd("u", "wave.R", "add m x p", "water.flow", "FS.debris p", "debris", " typical equation", "")
                    MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " factor on flow pressures")
                    MyXML.Add_SimpleEqual("FS", "debris", Math.Round(FS2, 3), " load factor on debris")
                    MyXML.Add_SimpleText("If using an LRFD combination these loads will be multiplied in the beam analysis or other parts of the calculation")

                    For i As Integer = 0 To IndexTo
                        If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                            Wres.LoadZ(i, MyN) += FloodPressures(i) * FloodWallFactor + V2k(i) * FS2
                        End If
                    Next
                End If

            Else 'directly to the flow pressures
                ' Separate path: for wet nodes, the left (WaveAa) or right (SeismicAb) value is
                ' replaced rather than added to, and nodes outside the wet band keep their
                ' previous values. SideToCheck values other than -1 or 1 write nothing in either
                ' path.
                If SideToCheck = -1 Then
                    MyXML.Add_SimpleText("Water flow pressures and impact added on left side.")
                    MyXML.Add_TwoParameterAdd("u", "flow.L", "m x p", "water.flow", "FS.debris p", "debris", " typical equation", "")
                    MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " factor on flow pressures")
                    MyXML.Add_SimpleEqual("FS", "debris", Math.Round(FS2, 3), " load factor on debris")
                    MyXML.Add_SimpleText("If using an LRFD combination these loads will be multiplied in the beam analysis or other parts of the calculation")

                    For i As Integer = 0 To IndexTo
                        If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                            Wres.WaveAa(i, MyN) = FloodPressures(i) * FloodWallFactor + V2k(i) * FS2
                        End If
                    Next
                ElseIf SideToCheck = 1 Then
                    MyXML.Add_SimpleText("Water flow pressures and impact added on right side.")
                    MyXML.Add_TwoParameterAdd("u", "flow.R", "m x p", "water.flow", "FS.debris p", "debris", " typical equation", "")
                    MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " factor on flow pressures")
                    MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " ")
                    MyXML.Add_SimpleEqual("FS", "debris", Math.Round(FS2, 3), " load factor on debris")
                    MyXML.Add_SimpleText("If using an LRFD combination these loads will be multiplied in the beam analysis or other parts of the calculation")

                    For i As Integer = 0 To IndexTo
                        If Wres.RES.EL(i) <= WaterDepth And Wres.RES.EL(i) >= GroundEL Then
                            Wres.SeismicAb(i, MyN) = FloodPressures(i) * FloodWallFactor + V2k(i) * FS2
                        End If
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Pile version: loads go to the stress points of stage MyN, and the ground elevation is
        ''' taken at the pile's ground node instead of a surface profile. Instead of a cosine
        ''' reduction, each node's load is resolved into X and Y parts with the local flow angle and
        ''' multiplied by that node's widths.
        ''' </summary>
        Public Shared Sub CalculateFloodPressuresOnPileElement(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef MyPILE As Helical_Pile, ByRef MyPileX As Double, ByRef MyPileY As Double, ByRef MyPileAnglePlanRAD As Double,
                                                             ByRef Wres As HelicalPileResults, ByRef tempCASE As SoilCodeCase,
                                                             ByVal Standardize As Boolean,
                                                             ByVal StandardFactor As Double,
                                                             ByVal AddToWavePressures As Boolean,
                                                             ByVal DoNotAmplifyFlowLoads As Boolean,
                                                             ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                             ByRef Bstructure As Double, ByRef FlowDirectionRAD As Double, ByRef ClearDistance As Double, ByRef ReferenceAngleRAD As Double)


            Dim MySTAGE As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim DistF As Double = MyPileX
            Dim localFlowAngleRAD As Double = FlowDirectionRAD
            ' Local flow angle in the pile's frame is the pile plan angle plus ReferenceAngleRAD
            ' minus FlowDirectionRAD; e.g. 0.5 + 0 - 0.5 = 0 sends the whole load to X, since sin
            ' 0 is 0.
            localFlowAngleRAD = MyPileAnglePlanRAD + ReferenceAngleRAD - FlowDirectionRAD
            Dim SideToCheck As Integer = -1 '-1 = left; +1 right
            Dim IsCoastal As Boolean = MySTAGE.FloodSettings.IsCoastal()
            ' Index of the node at ground for this stage; its Z value becomes GroundEL.
            Dim Iindex As Integer = Wres.FindPointIndexAtGround(MyN)
            Dim FloodWallFactor As Double = tempCASE.ReturnFloodWallFactor(IsCoastal, True)
            If Standardize = True Then FloodWallFactor = FloodWallFactor * (1 / StandardFactor)
            If DoNotAmplifyFlowLoads = True Then FloodWallFactor = 1
            Select Case MySTAGE.FloodSettings.WallSideMode
                Case FloodAnalysisSettings.DebrisImpactDistributionValue0
                    SideToCheck = MySTAGE.DR_Side
                Case FloodAnalysisSettings.DebrisImpactDistributionValue1
                    SideToCheck = -1
                Case FloodAnalysisSettings.DebrisImpactDistributionValue2
                    SideToCheck = 1
            End Select

            ' Water level at the pile's x position; one level is used for the whole pile.
            Dim NewY As Double = MODwater.Y_water(MyN, DS.Stages(MyN).WaterData, DistF, DistF)
            Dim Ry_sideX As Double = Wres.StressPoints(MyN).Z(Iindex)

            Dim GroundEL, WaterDepth As Double
            GroundEL = Ry_sideX
            WaterDepth = NewY 'NewY defines the structure centerline, not a footprint
            ' As in the wall version, WaterDepth is an elevation, and no load is computed when
            ' water is not above the ground node.
            If WaterDepth <= GroundEL Then Exit Sub 'no need to do anything!

            Dim DepthWaterBelowGroundEL As Double = WaterDepth - GroundEL
            '## THIS WRITES THE RESULTS AS A STRUCTURE LOAD (VIRTUAL) IN THE XML FILE
            MyXML.Add_SimpleText("Calculate water flow flood pressures on pile " & MyPILE.Name & " at stage " & DS.Stages(MyN).Name)
            MyXML.Add_SimpleEqual("EL", "water", Math.Round(WaterDepth, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_SimpleEqual("EL", "ground", Math.Round(GroundEL, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_TwoParameterSubtract("d", "f", "EL", "water", "EL", "ground", Math.Round(DepthWaterBelowGroundEL, 3), DS.ProjectInfo.UnitL)

            '2. Calculate water velocity
            Dim V_Depth As Double = GetFloodVelocityMax(MySTAGE.FloodSettings, DepthWaterBelowGroundEL, DS.ProjectInfo, MyXML)
            ' Arrays are sized to the stage's Z nodes; dry nodes keep zero velocity and pressure.
            Dim IndexTo As Double = Wres.StressPoints(MyN).Z.GetUpperBound(0)
            Dim V(IndexTo) As Double
            Dim FloodPressures(IndexTo) As Double
            Dim V_base As Double = V_Depth
            Dim V_Unit As String = DS.ProjectInfo.UnitL & "/sec"
            ' Same three base-velocity choices as the wall version, with the same fallback to the
            ' peak for other values.
            Select Case MySTAGE.FloodSettings.WaterVelocityDistribution
                Case FloodAnalysisSettings.RiskCategoryValue0
                    MyXML.Add_SimpleEqual("v", "base", Math.Round(V_base, 3), V_Unit & " water flow velocity assumed equal for all water column")
                Case FloodAnalysisSettings.RiskCategoryValue1
                    V_base = 0
                    MyXML.Add_SimpleEqual("v", "base", "0", " water flow velocity assumed zero at base per user selection")
                Case FloodAnalysisSettings.RiskCategoryValue2
                    V_base = MySTAGE.FloodSettings.VbasePercent * V_Depth / 100
                    MyXML.Add_TwoParameterMultiply("v", "base", Math.Round(MySTAGE.FloodSettings.VbasePercent, 3) & "%", "", "v", "max", Math.Round(V_base, 3), " base velocity set as percent from max")
            End Select

            '3. No angle adjustment, pressures based on flow obstruction (multiplied by the element width)

            Dim WaterWeight As Double = DS.Water.Height
            Dim Cdepth As Double = 2.0
            Dim CDwidth As Double = 2.0

            Select Case MySTAGE.FloodSettings.DragCoefficientMode
                Case FloodAnalysisSettings.DragCoefficientValue1
                    ' Bstructure is the width in the width-to-depth ratio.
                    Cdepth = DragCoefficientRectlinearStructures(Bstructure, DepthWaterBelowGroundEL)
                    MyXML.Add_SimpleEqual("c", "d", Math.Round(Cdepth, 3), " drag coefficient for linear structure")

                Case FloodAnalysisSettings.DragCoefficientValue0
                    Cdepth = MySTAGE.FloodSettings.DragCoefficient
                    MyXML.Add_SimpleEqual("c", "d", Math.Round(Cdepth, 3), " user defined drag coefficient")

                Case FloodAnalysisSettings.DragCoefficientValue2
                    'do inside the loop
            End Select

            Dim Cdepths() As Double
            ' Per-node mode starts every node at 2.0 and gives wet nodes the coefficient of the
            ' pile section found at that node.
            If MySTAGE.FloodSettings.DragCoefficientMode = FloodAnalysisSettings.DragCoefficientValue2 Then
                'depth
                ReDim Cdepths(IndexTo)
                MyXML.Add_SimpleEqual("c", "d.linear", Math.Round(CDwidth, 3), " for a linear structure")
                ArraySetVal(Cdepths, CDwidth)
                For i As Integer = 0 To IndexTo
                    If Wres.StressPoints(MyN).Z(i) <= WaterDepth And Wres.StressPoints(MyN).Z(i) >= GroundEL Then
                        Cdepths(i) = GetDragCoefficientPileType(MyPILE, MyN, Wres, i)
                    End If
                Next

                'Pressures:
                For i As Integer = 0 To IndexTo
                    If Wres.StressPoints(MyN).Z(i) <= WaterDepth And Wres.StressPoints(MyN).Z(i) >= GroundEL Then
                        ' V(i) is set only for nodes between ground and water. The debris loop
                        ' below reads it only at or above EL_start, which is never below ground.
                        V(i) = Find_VALinBetweenX(Wres.StressPoints(MyN).Z(i), GroundEL, V_base, WaterDepth, V_Depth)
                        FloodPressures(i) = WaterDragPressure(DS.ProjectInfo, V(i), Cdepths(i), WaterWeight, MyXML, Wres.StressPoints(MyN).Z(i))
                    End If
                Next
            Else
                'Pressures:
                For i As Integer = 0 To IndexTo
                    If Wres.StressPoints(MyN).Z(i) <= WaterDepth And Wres.StressPoints(MyN).Z(i) >= GroundEL Then
                        V(i) = Find_VALinBetweenX(Wres.StressPoints(MyN).Z(i), GroundEL, V_base, WaterDepth, V_Depth)
                        ' Uses the single coefficient chosen before the loops for every wet node.
                        FloodPressures(i) = WaterDragPressure(DS.ProjectInfo, V(i), Cdepth, WaterWeight, MyXML, Wres.StressPoints(MyN).Z(i))
                    End If
                Next
            End If

            '8. Check if the structure is not added along, but inside a group
            Dim clearDist As Double = ClearDistance
            ' V2k stays 0 without a clear distance.
            Dim V2k(IndexTo) As Double
            Dim FS2 As Double = FloodWallFactor
            If clearDist > 0 Then

                MyXML.Add_SimpleEqual("clear", "distance", Math.Round(clearDist, 3), DS.ProjectInfo.UnitL & " between pile elements")

                '8.1 Calculate debris damming ratio
                Dim Ccx As Double = Ccx_DebrisDamningClosureRatio(clearDist, DS.ProjectInfo, MyXML) 'convert to decimal

                '8.2 Find local GWT and calculate debris based on applied GWT
                Dim EL_start As Double = GroundEL
                Select Case MySTAGE.FloodSettings.DebrisDamningHeightMode
                    Case FloodAnalysisSettings.DebrisDamningHeightValue1
                        EL_start = WaterDepth - MySTAGE.FloodSettings.DebrisHeightUser 'wet area for considering debris
                        MyXML.Add_SimpleEqual("H", "debris", Math.Round(MySTAGE.FloodSettings.DebrisHeightUser, 3), DS.ProjectInfo.UnitL & " below water table")
                        EL_start = Math.Max(EL_start, GroundEL)
                        MyXML.Add_TwoParameterSubtract("EL", "debris", "EL", "water", "H", "debris", Math.Round(EL_start, 3), DS.ProjectInfo.UnitL & " but not smaller than ground EL")

                    Case Else
                        'full wet
                        MyXML.Add_SimpleEqual("EL", "debris", Math.Round(EL_start, 3), DS.ProjectInfo.UnitL & " at ground elevation")
                End Select

                '8.3 Create debris pressure and settings
                Dim Cdebris As Double = 2

                ' Unlike the wall version, there is no Ccx > 0 check (a zero ratio gives zero
                ' anyway) and no division by width. Debris pressure times Ccx times clear distance
                ' is a load per length, while the flow pressure is multiplied by node widths
                ' later.
                For i As Integer = 0 To IndexTo
                    If Wres.StressPoints(MyN).Z(i) <= WaterDepth And Wres.StressPoints(MyN).Z(i) >= EL_start Then
                        V2k(i) = WaterDragPressure(DS.ProjectInfo, V(i), Cdebris, WaterWeight, MyXML, Wres.StressPoints(MyN).Z(i)) * Ccx * clearDist 'distributed load
                    End If
                Next

            End If

            '9. Add flow pressures and wall impact to waves
            For i As Integer = 0 To IndexTo
                ' Flow arrays are zeroed for every node before either branch. The separate path
                ' therefore starts from zero even though it uses +=, and a call with
                ' AddToWavePressures still clears flow loads left by an earlier call.
                Wres.StressPoints(MyN).uFlowX(i) = 0
                Wres.StressPoints(MyN).uFlowY(i) = 0
            Next

            ' Wave path adds onto uWaveX and uWaveY, keeping existing wave loads.
            If AddToWavePressures = True Then
                'to a wave load
                MyXML.Add_SimpleText("Water flow pressures and impact added to wave pressures.")
                MyXML.Add_TwoParameterAdd("u", "wave.L", "add m x p", "water.flow", "FS.debris p", "debris", " typical equation", "")
                MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " factor on flow pressures")
                MyXML.Add_SimpleEqual("FS", "debris", Math.Round(FS2, 3), " load factor on debris")
                MyXML.Add_SimpleText("If using an LRFD combination these loads will be multiplied in the beam analysis or other parts of the calculation")

                For i As Integer = 0 To IndexTo
                    If Wres.StressPoints(MyN).Z(i) <= WaterDepth And Wres.StressPoints(MyN).Z(i) >= GroundEL Then
                        ' X part is flow pressure times xWidth times FloodWallFactor, plus debris
                        ' times FS2, all times cos of the local angle. Y uses yWidth and sin.
                        ' Debris V2k is not multiplied by a width.
                        Wres.StressPoints(MyN).uWaveX(i) += (Wres.StressPoints(MyN).xWidth(i) * FloodPressures(i) * FloodWallFactor + V2k(i) * FS2) * Math.Cos(localFlowAngleRAD)
                        Wres.StressPoints(MyN).uWaveY(i) += (Wres.StressPoints(MyN).yWidth(i) * FloodPressures(i) * FloodWallFactor + V2k(i) * FS2) * Math.Sin(localFlowAngleRAD)
                    End If
                Next
            Else 'directly to the flow pressures
                MyXML.Add_SimpleText("Water flow pressures separated from wave.")
                MyXML.Add_TwoParameterAdd("u", "wave.L", "add m x p", "water.flow", "FS.debris p", "debris", " typical equation", "")
                MyXML.Add_SimpleEqual("m", "", Math.Round(FloodWallFactor, 3), " factor on flow pressures")
                MyXML.Add_SimpleEqual("FS", "debris", Math.Round(FS2, 3), " load factor on debris")
                MyXML.Add_SimpleText("If using an LRFD combination these loads will be multiplied in the beam analysis or other parts of the calculation")

                ' Separate path fills uFlowX and uFlowY, zeroed above, for wet nodes only.
                For i As Integer = 0 To IndexTo
                    If Wres.StressPoints(MyN).Z(i) <= WaterDepth And Wres.StressPoints(MyN).Z(i) >= GroundEL Then
                        Wres.StressPoints(MyN).uFlowX(i) += (Wres.StressPoints(MyN).xWidth(i) * FloodPressures(i) * FloodWallFactor + V2k(i) * FS2) * Math.Cos(localFlowAngleRAD)
                        Wres.StressPoints(MyN).uFlowY(i) += (Wres.StressPoints(MyN).yWidth(i) * FloodPressures(i) * FloodWallFactor + V2k(i) * FS2) * Math.Sin(localFlowAngleRAD)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Peak velocity by CalculationMode: 1 uses the coastal formula, 2 returns the user value
        ''' Vuser, and any other value returns 0 with no MyXML line.
        ''' </summary>
        Public Shared Function GetFloodVelocityMax(ByRef o As FloodAnalysisSettings, ByRef df As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Select Case o.CalculationMode
                ' Passes RiskCategory as the category index and 0.5 as cV.
                Case 1 : Return FloodVelocityCoastal(MyI, o.RiskCategory, df, MyXML, 0.5)
                Case 2
                    MyXML.Add_SimpleEqual("V", "max", o.Vuser, MyI.UnitL & "/sec user defined")
                    Return o.Vuser
                Case Else : Return 0.0
            End Select
        End Function

        ''' <summary>
        ''' Velocity is cV times sqrt(g x df), capped at CvMax(CAT) times a base limit. Unit system
        ''' 1 uses 32.2 and 10 (ft/sec).
        ''' </summary>
        Public Shared Function FloodVelocityCoastal(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef CAT As Integer, ByRef df As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, Optional ByVal cV As Double = 0.5) As Double
            'NOTE ASCE 7-22 EQ 5.3.4 save to Xml on bottom
            Dim g As Double = 32.2
            Dim VmaxLimit As Double = 10
            ' Unit systems above 1 switch g and the velocity limit together, to 9.81 and 3.05.
            If MyI.UnitSystem > 1 Then g = 9.81 : VmaxLimit = 3.05
            MyXML.Add_SimpleEqual("g", "", Math.Round(g, 2), MyI.UnitL & "/sec2")
            MyXML.Add_SimpleEqual("V", "max.limit", Math.Round(VmaxLimit, 2), MyI.UnitL & "/sec")
            MyXML.Add_SimpleEqual("c", "v", Math.Round(cV, 2), " drag coefficient")

            '3. Calculate V1 from ASCE 7-22 Eq. 5.3-4
            Dim V1 As Double = cV * Math.Sqrt(g * df)
            MyXML.Add_ThreeParameterMergeExternalPower("v", "1", "c", "v", "", "", "(", "g", "", "", "", "d", "f", "", ")", "0.5", Math.Round(V1, 3), MyI.UnitL & "/sec ASCE 7-22 Eq. 5.3.4")

            'calculate V_max
            Dim Vmax As Double = CvMax(CAT, MyXML) * VmaxLimit
            ' For df 8 ft, V1 = 0.5 x sqrt(32.2 x 8), about 8.03. Category index 1 gives Vmax =
            ' 1.35 x 10 = 13.5, so 8.03 is returned. For df 30 ft, V1 is about 15.54 and is capped
            ' to 13.5.
            MyXML.Add_TwoParameterMultiply("v", "max", "c", "v.max1", "v", "1", Math.Round(Vmax, 3), MyI.UnitL & "/sec")

            'calculate V_base
            V1 = Math.Min(V1, Vmax) '######################### V base ########################
            MyXML.Add_TwoParameterMinComma("v", "", "v", "1", "v", "max1", Math.Round(V1, 3), MyI.UnitL & "/sec")
            Return V1
        End Function

        ''' <summary>
        ''' Multiplier for the velocity cap, picked by CAT 0 to 3 (1.0, 1.35, 1.45, 1.5); other
        ''' values return 1.0 without a MyXML line.
        ''' </summary>
        Public Shared Function CvMax(ByRef CAT As Integer, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            'ASCE 7-22 Table 5.3-2
            Select Case CAT
                Case 0 : MyXML.Add_SimpleEqual("c", "v.max1", "1", " Category I Table 5.3-2") : Return 1.0
                Case 1 : MyXML.Add_SimpleEqual("c", "v.max1", "1.35", " Category II Table 5.3-2") : Return 1.35
                Case 2 : MyXML.Add_SimpleEqual("c", "v.max1", "1.45", " Category III Table 5.3-2") : Return 1.45
                Case 3 : MyXML.Add_SimpleEqual("c", "v.max1", "1.5", " Category V Table 5.3-2") : Return 1.5
            End Select
            Return 1.0
        End Function

        ''' <summary>
        ''' Multiplier by CAT and LOCATION_TYPE. CAT 0 and unknown location types return 1.0.
        ''' Otherwise CAT is a zero-based position in a four-entry list, so it must lie between 0
        ''' and 3. Location 3 repeats the location 0 values.
        ''' </summary>
        Public Shared Function CMRI(ByRef CAT As Integer, ByVal LOCATION_TYPE As Integer) As Double
            If CAT = 0 Then Return 1.0
            Dim CMRIlist As List(Of Double) = New List(Of Double)
            Select Case LOCATION_TYPE
                Case 0 'gulf
                    CMRIlist.Add(1.0)
                    CMRIlist.Add(1.35)
                    CMRIlist.Add(1.45)
                    CMRIlist.Add(1.5)
                Case 1 'other coastal
                    CMRIlist.Add(1.0)
                    CMRIlist.Add(1.25)
                    CMRIlist.Add(1.35)
                    CMRIlist.Add(1.4)
                Case 2 'greatlakes
                    CMRIlist.Add(1.0)
                    CMRIlist.Add(1.15)
                    CMRIlist.Add(1.2)
                    CMRIlist.Add(1.25)
                Case 3
                    CMRIlist.Add(1.0)
                    CMRIlist.Add(1.35)
                    CMRIlist.Add(1.45)
                    CMRIlist.Add(1.5)
                Case Else : Return 1.0
            End Select
            Return CMRIlist(CAT)
        End Function

        ''' <summary>
        ''' SWELmri minus Ge plus DeltaSLR; e.g. 12.0 - 4.0 + 1.0 = 9.0.
        ''' </summary>
        Public Shared Function DesignStillwaterFloodDepth(ByRef SWELmri As Double, ByRef Ge As Double, ByRef DeltaSLR As Double) As Double
            Return SWELmri - Ge + DeltaSLR
        End Function

        ''' <summary>
        ''' Scales the SWEL100 height above Zdatum by CMRI for the risk category and location, then
        ''' adds DSLR; e.g. CMRI 1.35, SWEL100 10.0, Zdatum 2.0 and DSLR 1.0 give 11.8.
        ''' </summary>
        Public Shared Function SWELmri(ByRef o As FloodAnalysisSettings) As Double
            Return CMRI(o.RiskCategory, o.LocationType) * (o.SWEL100 - o.Zdatum) + o.DSLR
        End Function

        ''' <summary>
        ''' Limits are 10 and 30 in unit system 1, converted by 0.3048 (ft to m) to 3.048 and 9.144
        ''' for higher unit systems. Gaps between the limits go through Find_VALinBetweenX with end
        ''' values 0.7 and 0.
        ''' </summary>
        Public Shared Function Ccx_DebrisDamningClosureRatio(ByRef ClearDistance As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim LimitC1 As Double = 10.0
            Dim LimitC2 As Double = 30.0
            If MyI.UnitSystem > 1 Then
                LimitC1 = LimitC1 * 0.3048
                LimitC2 = LimitC2 * 0.3048
            End If

            MyXML.Add_SimpleEqual("L", "lim1", Math.Round(LimitC1, 3), MyI.UnitL)
            MyXML.Add_SimpleEqual("L", "lim2", Math.Round(LimitC2, 3), MyI.UnitL)

            ' A gap at or below the lower limit returns 0.7, and one at or above the upper limit
            ' returns 0; each end writes its own reason line.
            If ClearDistance <= LimitC1 Then
                MyXML.Add_SimpleEqual("C", "cx", "0.7", " because clear distance is smaller than L.lim1")
                Return 0.7
            ElseIf ClearDistance >= LimitC2 Then
                MyXML.Add_SimpleEqual("C", "cx", "0", " because clear distance is larger than L.lim2")
                Return 0
            End If
            Dim Cx As Double = Find_VALinBetweenX(ClearDistance, LimitC1, 0.7, LimitC2, 0)

            MyXML.Add_SimpleText("Clear distance between L.lim1 and L.lim2, extrapolate between 0.7 at Lim1 and 0 at Lim2")
            MyXML.Add_SimpleEqual("C", "cx", Math.Round(Cx, 3), " interpolated")

            Return Cx
        End Function

        ''' <summary>
        ''' Drag pressure is 0.5 x density x Cd x v^2 times a unit factor. Unit system 1 scales
        ''' density 1.94 by gWater/62.4 and divides by 1000; e.g. gWater 62.4, Cd 2 and v 8 give 0.5
        ''' x 1.94 x 2 x 64 / 1000, about 0.124. Other systems use density 1000 and a stress
        ''' converter from ModMain.
        ''' </summary>
        Public Shared Function WaterDragPressure(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef v As Double, ByRef Cd As Double, ByRef gWater As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef EL As Double) As Double
            'ASCE 7-22 Section 5.4.3.1
            Dim a As Double = 1.0
            Dim p_unit As Double = 1.0
            If MyI.UnitSystem = 1 Then
                a = 1.94 * gWater / 62.4
                p_unit = 1 / 1000
            Else
                a = 1000
                p_unit = 1 / 1000
                p_unit = p_unit * ModMain.DetermineUnitConvertorStress(2, MyI.UnitSystem)
            End If

            ' The ^ operator binds tighter than *, so only v is squared. A zero velocity still
            ' returns 0 but writes no lines.
            Dim p As Double = 0.5 * a * Cd * v ^ 2 * p_unit
            If v <> 0 Then
                MyXML.Add_SimpleEqual("v", "el." & Math.Round(EL, 4), Math.Round(v, 3), MyI.UnitL & "/sec")
                MyXML.Add_ThreeParameterMerge("p", "flow.EL." & Math.Round(EL, 4), "0.5 p", "water", "", "", "", "c", "d", "", "", "v", "", "0.5", "", Math.Round(p, MyI.RoundF + 1), MyI.UnitS & " from Eq. 5.4.3.1")
            End If
            Return p
        End Function

        ''' <summary>
        ''' Steel shapes 1 and 5 give 1.2; 2 and 6 give 2.5 for diagonal flow or 2.0 otherwise; all
        ''' other shapes give 2.0.
        ''' </summary>
        Public Shared Function DragCoefficientSteelShape(ByRef SHAPE_TYPE As Integer, ByVal FlowIsDiagonal As Boolean) As Double
            Select Case SHAPE_TYPE
                Case 1, 5 : Return 1.2
                Case 2, 6 : If FlowIsDiagonal = True Then Return 2.5 Else Return 2.0
                Case Else
                    Return 2.0
            End Select
        End Function

        ''' <summary>
        ''' Concrete shapes 4, 7, 8 and 10 give 1.2. Shape 0 gives 2.5 for diagonal flow, else 1.6
        ''' when long to flow, else 2.0. Shapes 5, 6, 9 and all others reach the final 2.0.
        ''' </summary>
        Public Shared Function DragCoefficientConcreteShape(ByRef SHAPE_TYPE As Integer, ByVal FlowIsDiagonal As Boolean, ByVal RectWallLongToFlow As Boolean) As Double
            Select Case SHAPE_TYPE
                Case 4, 7, 8, 10 : Return 1.2
                Case 0 : If FlowIsDiagonal = True Then Return 2.5 Else If RectWallLongToFlow = True Then Return 1.6 Else Return 2.0
                Case 5
                Case 6
                Case 9
            End Select
            Return 2.0
        End Function

        ''' <summary>
        ''' Width-to-depth ratio B/df gives 1.25 up to 12, 2.0 from 120, and Find_VALinBetweenX in
        ''' between. The callers shown pass a positive flow depth.
        ''' </summary>
        Public Shared Function DragCoefficientRectlinearStructures(ByRef B As Double, ByRef df As Double) As Double
            Dim bd As Double = B / df
            ' E.g. B 600 and df 10 give 60, which falls between the two limits.
            If bd <= 12 Then Return 1.25
            If bd >= 120 Then Return 2.0
            Return Find_VALinBetweenX(bd, 12, 1.25, 120, 2.0)
        End Function

        ''' <summary>
        ''' Uses the same density and unit factor as WaterDragPressure, times the area B x Df,
        ''' giving a force; it writes nothing to MyXML.
        ''' </summary>
        Public Shared Function WaterDragForce(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef v As Double, ByRef Cd As Double, ByRef gWater As Double, ByRef B As Double, ByRef Df As Double) As Double

            Dim a As Double = 1.0
            Dim p_unit As Double = 1.0
            If MyI.UnitSystem = 1 Then
                a = 1.94 * gWater / 62.4
                p_unit = 1 / 1000
            Else
                a = 1000
                p_unit = 1 / 1000
                p_unit = p_unit * ModMain.DetermineUnitConvertorStress(2, MyI.UnitSystem)
            End If
            Return 0.5 * a * p_unit * Cd * v ^ 2 * (B * Df)
        End Function

        Public Shared Sub AdjustVesselImpactLoad(ByRef FL As FloodAnalysisSettings, ByRef df As Double, ByRef Windex As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer,
                                           ByRef DR_SIDE As Integer, ByRef MyXML As FormulaFormatting.FractionBuilder)

            ' Only runs when a debris impact mode other than DebrisImpactValue0 is set. It scans
            ' DS.LineLoads for a type 15 load on wall Windex and returns at the first one found.
            If FL.DebrisImpactMode <> FloodAnalysisSettings.DebrisImpactValue0 Then
                For Each L As LineLoads.LineLoad In DS.LineLoads
                    If L.Type = 15 And L.IsOnWall AndAlso L.WallIndex = Windex Then
                        Exit Sub
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Impact force by DebrisImpactMode: 0 gives none, 1 a fixed small-vessel force, 2 uses
        ''' table weight and stiffness for DebrisASCETYPE, and 3 uses user weight and stiffness.
        ''' Modes 2 and 3 get velocity, Cr and Cs the same way, and other modes return 0.
        ''' </summary>
        Public Shared Function DebrisImpactLoad(ByRef o As FloodAnalysisSettings, ByRef df As Double, ByRef myI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef BuildingWidth As Double, ByRef DistanceFromEdge As Boolean) As Double

            Select Case o.DebrisImpactMode
                Case 0
                    MyXML.Add_SimpleText("Debris impact not specified") : Return 0.0
                Case 1
                    MyXML.Add_SimpleText("Debris specified for small vessel:") : Return DebrisImpactSmallVessel(myI, MyXML)
                Case 2
                    MyXML.Add_SimpleText("Debris specified for ASCE 7-22 impact types:")
                    Dim V As Double = GetFloodVelocityMax(o, df, myI, MyXML)
                    Dim Cr As Double = Cr_DebrisDepthCoefficient(df, myI)
                    Dim Cs As Double = Cs_DebrisVelocityStagnationCoeff(BuildingWidth, DistanceFromEdge, myI)
                    MyXML.Add_SimpleEqual("C", "r", Math.Round(Cr, 3), " debris depth coefficient")
                    MyXML.Add_SimpleEqual("C", "s", Math.Round(Cs, 3), " debris velocity stagnation coefficient")
                    Dim Wdebris As Double, Ke As Double
                    ' Table values come back through ByRef Wdebris and Ke, already converted to
                    ' project units.
                    SetTypicalMinimumDebrisProperties(Wdebris, Ke, o.DebrisASCETYPE, myI, MyXML)
                    Return DebrisImpactDetailedEQ(V, Wdebris, Cr, Cs, Ke, myI, MyXML)
                Case 3
                    MyXML.Add_SimpleText("Debris specified for ASCE 7-22 user load:")
                    Dim V As Double = GetFloodVelocityMax(o, df, myI, MyXML)
                    Dim Cr As Double = Cr_DebrisDepthCoefficient(df, myI)
                    Dim Cs As Double = Cs_DebrisVelocityStagnationCoeff(BuildingWidth, DistanceFromEdge, myI)
                    Dim Wdebris As Double = o.Wdebris
                    Dim Ke As Double = o.Ke_debris
                    MyXML.Add_SimpleEqual("C", "r", Math.Round(Cr, 3), " debris depth coefficient")
                    MyXML.Add_SimpleEqual("C", "s", Math.Round(Cs, 3), " debris velocity stagnation coefficient")
                    MyXML.Add_SimpleEqual("w", "debris", Math.Round(Wdebris, myI.RoundF), myI.UnitF & " user defined")
                    MyXML.Add_SimpleEqual("k", "e.debris", Math.Round(Ke, myI.RoundF + 1), myI.UnitF & "/" & myI.UnitL & " user defined")
                    Return DebrisImpactDetailedEQ(V, Wdebris, Cr, Cs, Ke, myI, MyXML)

            End Select
            Return 0.0
        End Function

        Public Shared Function DebrisImpactSmallVessel(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' Gives 0.8 x 57 = 45.6 in unit system 1; higher systems convert it with ModMain's
            ' force converter.
            Dim F As Double = 0.8 * 57 'force of 0.8 of 57 kips in kips ASCE 7-22 Eq. 5.4-19
            If MyI.UnitSystem > 1 Then F = F * ModMain.DetermineUnitConvertorForce(1, MyI.UnitSystem)
            MyXML.Add_SimpleEqual("F", "impact", Math.Round(F, MyI.RoundF), " from 0.8 x 57 kips ASCE 7-22 Eq. 5.4-19")
            Return F
        End Function

        ''' <summary>
        ''' F = 0.8 x V x Cr x Cs x sqrt(Ke x mDebris); e.g. V 8, Cr 1, Cs 1, Ke 72 and weight 2.4
        ''' give 0.8 x 8 x sqrt(172.8), about 84.1.
        ''' </summary>
        Public Shared Function DebrisImpactDetailedEQ(ByRef V As Double, ByRef mDebris As Double, ByRef Cr As Double, ByRef Cs As Double, ByRef Ke As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim F As Double = 0.8 * V * Cr * Cs * (Ke * mDebris) ^ 0.5
            MyXML.Add_SimpleEqual("C", "o", "0.8", " ")
            MyXML.Add_SimpleEqual("F", "impact", "Co v Cr Cs (Ke wDebris)^0.5 = " & Math.Round(F, MyI.RoundF), MyI.UnitF & " ASCE 7-22 eq")
            Return F
        End Function

        ''' <summary>
        ''' Cr is 0 at depths up to 1 ft (0.3 m) and 1 from 5 ft (1.52 m), with Find_VALinBetweenX
        ''' in between; the upper test runs first.
        ''' </summary>
        Public Shared Function Cr_DebrisDepthCoefficient(ByRef depthFlood As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim d1 As Double = 5.0
            Dim d2 As Double = 1.0
            If MyI.UnitSystem > 1 Then d1 = 1.52 : d2 = 0.3 'ASCE 7-22 Chapter 5
            If depthFlood >= d1 Then Return 1.0
            If depthFlood <= d2 Then Return 0.0
            Return Find_VALinBetweenX(depthFlood, d2, 0.0, d1, 1.0)
        End Function

        ''' <summary>
        ''' Reference distance is the larger of 10 ft (3.048 m) and 0.2 x B_buildingWidth. For
        ''' example, width 100 gives 20, so an edge distance of 15 returns 1.0 and 25 returns 0.5.
        ''' </summary>
        Public Shared Function Cs_DebrisVelocityStagnationCoeff(ByRef B_buildingWidth As Double, ByRef distanceFromEdge As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim bdist As Double = 0.2 * B_buildingWidth
            Dim tempDistance As Double = 10.0 'ASCE 7-22 Chapter 5
            If MyI.UnitSystem > 1 Then tempDistance = 3.048
            tempDistance = Math.Max(tempDistance, bdist)
            If distanceFromEdge <= tempDistance Then Return 1.0 Else Return 0.5
        End Function

        ''' <summary>
        ''' Fills Wdebris and Ke from a six-entry table by TYPE_DEBRIS, in kips and kips/ft; unknown
        ''' types give W = -1 and K = 0. Higher unit systems convert W with the force converter and
        ''' K with the same converter divided by 0.3048, changing per foot to per metre.
        ''' </summary>
        Public Shared Sub SetTypicalMinimumDebrisProperties(ByRef Wdebris As Double, ByRef Ke As Double, ByRef TYPE_DEBRIS As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder)
            Dim SELECTTYPE As String = "load type not defined"
            Dim W As Double
            Dim K As Double
            Select Case TYPE_DEBRIS
                Case 0 : SELECTTYPE = "Wood log pole debris" : W = 1.0 : K = 4200 'kips per ft ASCE 7-22 5.4.3.4
                Case 1 : SELECTTYPE = "Passenger vehicle debris" : W = 2.4 : K = 72 'kips per ft
                Case 2 : SELECTTYPE = "Small vessel debris" : W = 2.5 : K = 360 'kips per ft
                Case 3 : SELECTTYPE = "20 ft shipping container debris" : W = 5.0 : K = 2940 'kips per ft
                Case 4 : SELECTTYPE = "40 ft shipping container debris" : W = 8.4 : K = 2040 'kips per ft
                Case 5 : SELECTTYPE = "Large timber debris" : W = 4.0 : K = 8200 'kips per ft
                Case Else : W = -1
            End Select
            ' Table lines are written in kips first; converted lines follow only for higher unit
            ' systems.
            MyXML.Add_SimpleText(SELECTTYPE & " weight and stiffness for impact load calculation:")
            MyXML.Add_SimpleEqual("w", "debris", Math.Round(W, 2), " kips per ASCE 7-22 table")
            MyXML.Add_SimpleEqual("k", "e.debris", Math.Round(K, 2), " kips/ft per ASCE 7-22 table")
            If MyI.UnitSystem > 1 Then
                W = W * ModMain.DetermineUnitConvertorForce(1, MyI.UnitSystem)
                K = K * (ModMain.DetermineUnitConvertorForce(1, MyI.UnitSystem) / 0.3048)
                MyXML.Add_SimpleEqual("w", "debris", Math.Round(W, MyI.RoundF), MyI.UnitF & " per ASCE 7-22 table")
                MyXML.Add_SimpleEqual("k", "e.debris", Math.Round(K, MyI.RoundF + 1), MyI.UnitF & "/" & MyI.UnitL & " per ASCE 7-22 table")
            End If
            Wdebris = W
            Ke = K
        End Sub

        ''' <summary>
        ''' Helical piles return 2.0. Other piles look up the section at node iNODE and pass its
        ''' type to DragCoefficientConcreteShape, with flow not diagonal and not long to flow, so
        ''' shape 0 gives 2.0.
        ''' </summary>
        Public Shared Function GetDragCoefficientPileType(ByRef MyPile As Helical_Pile, ByRef MyN As Integer, ByRef Wres As HelicalPileResults, ByRef iNODE As Integer)
            Dim dragCoeff As Double = 2.0
            If MyPile.IsHelical() = True Then
                Return dragCoeff
            Else
                Dim sectionID As Integer = Wres.StressPoints(MyN).NHsectionID(iNODE)
                ' The section comes from ModMain.NonHelicalSections by the ID stored at this node,
                ' so different nodes can get different coefficients.
                Dim secA As ConcreteSection = ModMain.NonHelicalSections(sectionID).GetConcreteSection
                Dim Sidefriction As Boolean = False
                dragCoeff = DragCoefficientConcreteShape(secA.Type, False, Sidefriction)
                Return dragCoeff
            End If
        End Function

    End Class

End Module
