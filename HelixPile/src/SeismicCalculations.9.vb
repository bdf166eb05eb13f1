Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' This overload takes an extra RetainingWall argument and builds per-node seismic values
        ''' on one face of the wall for stage i, writing them to RES.EarthquakeAc and
        ''' RES.EarthquakeAd. It picks its node range differently from the other overload. The lower
        ''' end comes from Stage.WallBottomActive or the water-surface node. The upper end comes
        ''' from the stage's left or right surface points instead of a surface query at the face. An
        ''' N_COND_Zero_minus_One_plus_One of 1 means the right face, and zero or less the left,
        ''' with -1 and 0 differing in how the water node and bottom node are chosen.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Automatic(ByRef i As Integer, ByRef N_COND_Zero_minus_One_plus_One As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, grid As BoringHelpers.Boring, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, PassiveIsFinal As Boolean, ByRef Lat_Coeffs_Brief As String, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef do_PROFILER As Boolean, ByRef Soil_Section As String, ByRef Do_Show_Lat_Coeffs_Breakdown As Boolean, ByRef EQ_Report_Cs As FormulaFormatting.FractionBuilder, ByRef WALL_DESIGN As WallAnalysis.RetainingWall, ByRef project_setting As CountryLookup.ProjectModel)
            Dim waterIndex As Integer
            Dim topNode As Integer
            Dim CVL_Xleft As Double
            Dim CVL_Xright As Double
            Dim topEl As Double
            Dim sideWater As Double
            Dim deltaV As Double
            Dim deltaT As Double
            Dim pressure As Double
            Dim resultant As Double
            Dim CVL_Hbot_TEXT As String
            Dim CVL_Dwleft_Dwright As String
            ' This is the stiffness threshold, rescaled by the ratio of the L value of
            ' MaterialTable entry 1 to that of the entry for the project's unit system.
            Dim pcLimit As Double = BinaryResources.GetDouble(454)
            pcLimit *= UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(projectInfo.UnitSystem - 1).L
            Dim iNode As Integer
            Dim bottomNode As Integer
            Dim waterNode As Integer
            Dim leftSurfaceEl As Double
            Dim rightSurfaceEl As Double
            Dim ax As Double
            Dim ay As Double
            Dim topPressure() As Double
            Dim botPressure() As Double
            Dim scale As Double
            Dim pressureHigh As Double
            Dim pressureLow As Double
            Dim khFactor As Double
            Dim unitWeight As Double
            Dim soilKx As Double
            Dim lastSoil As Integer

            ' The threshold is only echoed to the formula builder here and does not change any
            ' value.
            If Do_Show_Lat_Coeffs_Breakdown Then
                EQ_Report_Cs.Add_SimpleText("Equivalent Modified Soil Pressure Coefficients")
                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 57361), TextDecoder.Decode("", 63062), CStr(Math.Round(pcLimit, 8)), projectInfo.Panel & TextDecoder.Decode("", 57630))
            End If
            ' The equivalent boring is regenerated at RES.RES.x for the left face. For the right
            ' face it is placed at the x of the first right-surface point, not at the wall face.
            If do_PROFILER Then
                If N_COND_Zero_minus_One_plus_One <= 0 Then
                    designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(i, RES.RES.x, designSection, grid, project_setting.Sleeves, project_setting)
                Else
                    designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(i, Stage.RightSurface(0).X, designSection, grid, project_setting.Sleeves, project_setting)
                End If
            End If
            ' The first choice of bottom node is the one at Stage.WallBottomActive. The EQ_Hexc
            ' step may move it to waterNode, and the Select Case below may move it back.
            bottomNode = WallDesign.Find_iAtEL(RES, Stage.WallBottomActive)
            CVL_Hbot_TEXT = "Active Wall Bottom Elev = " & CStr(Math.Round(RES.RES.EL(bottomNode), 3)) & projectInfo.Panel
            ' CVL_Xleft and CVL_Xright receive the two side values at RES.RES.x. One of them
            ' becomes sideWater, which is compared with surface elevations and feeds
            ' Stage.EQ_Ztop.
            Stage.GetLeftRightWaterElev(CVL_Xleft, CVL_Xright, RES.RES.x)
            ' For -1, waterNode is the node at the first right-surface point. For every other
            ' value it is the node at the last left-surface point, and only that path sets
            ' waterIndex here.
            If N_COND_Zero_minus_One_plus_One = -1 Then
                waterNode = WallDesign.Find_iAtEL(RES, Stage.RightSurface(0).Y)
            Else
                waterIndex = Stage.LeftSurface.GetUpperBound(0)
                waterNode = WallDesign.Find_iAtEL(RES, Stage.LeftSurface(waterIndex).Y)
            End If
            CVL_Dwleft_Dwright = "Active Water Elev = " & CStr(Math.Round(RES.RES.EL(waterIndex), 3)) & projectInfo.Panel

            ' With EQ_Hexc set, bottomNode moves to waterNode, and the bottom label and the
            ' optional formula text switch to that node's elevation.
            If Stage.EQ_Hexc Then
                bottomNode = waterNode
                CVL_Hbot_TEXT = "Water Depth = " & CStr(Math.Round(RES.RES.EL(bottomNode), 3)) & projectInfo.Panel

                If Do_Show_Lat_Coeffs_Breakdown Then EQ_Report_Cs.Add_SimpleText("Using EQ Altenate Method for Hydrodynamic Loading: hi = " & CStr(Math.Round(RES.RES.EL(bottomNode), 3)) & projectInfo.Panel)
            End If

            ' Both labels are appended to Lat_Coeffs_Brief, each prefixed by Soil_Section.
            Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58404) & CVL_Dwleft_Dwright & TextDecoder.Decode("", 57601)
            Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58404) & CVL_Hbot_TEXT & TextDecoder.Decode("", 57601)
            ' These are the surface elevations at the wall: the last left-surface point and the
            ' first right-surface point.
            leftSurfaceEl = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(0)).Y
            rightSurfaceEl = Stage.RightSurface(0).Y

            ' The bottom node goes back to WallBottomActive when the surface on the other side is
            ' higher: for -1 when the right surface is above the left, and for 1 when it is below.
            ' For example, side -1 with right 12 and left 10 restores the WallBottomActive node.
            ' Zero is not listed, so it keeps the node chosen above.
            Select Case N_COND_Zero_minus_One_plus_One
                Case -1
                    If rightSurfaceEl > leftSurfaceEl Then
                        bottomNode = WallDesign.Find_iAtEL(RES, Stage.WallBottomActive)
                    End If
                Case 1
                    If rightSurfaceEl < leftSurfaceEl Then
                        bottomNode = WallDesign.Find_iAtEL(RES, Stage.WallBottomActive)
                    End If
            End Select

            ' Both arrays get one slot per node index, from 0 through NodeCount().
            ReDim topPressure(RES.NodeCount())
            ReDim botPressure(RES.NodeCount())

            ' Only the magnitude of the horizontal coefficient is used, and the sign comes later
            ' from the side value.
            ax = Math.Abs(Stage.EQ_ax)
            ay = Stage.EQ_ay

            ' khFactor is the resource value from GetDouble(9) minus the vertical coefficient, and
            ' it scales both candidate intensities.
            khFactor = BinaryResources.GetDouble(9) - ay
            Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 62938) & WALL_DESIGN.Name & TextDecoder.Decode("", 61955) & CStr(ax) & TextDecoder.Decode("", 58014) & CStr(ay) & TextDecoder.Decode("", 62922)
            ' For the left face, topEl is the elevation of the last left-surface point and topNode
            ' is its node, clamped to zero. deltaV and deltaT are the AtRestV and AtRestT
            ' differences between bottomNode and topNode, and sideWater takes CVL_Xleft. For
            ' example, AtRestT of 40 at bottomNode and 15 at topNode gives deltaT = 25.
            If N_COND_Zero_minus_One_plus_One <= 0 Then
                waterIndex = Stage.LeftSurface.GetUpperBound(0)
                topEl = Stage.LeftSurface(waterIndex).Y
                topNode = WallDesign.Find_iAtEL(RES, Stage.LeftSurface(waterIndex).Y)
                topNode = Math.Max(topNode, 0)
                deltaV = RES.AtRestV(bottomNode, i) - RES.AtRestV(topNode, i)
                deltaT = RES.AtRestT(bottomNode, i) - RES.AtRestT(topNode, i)
                pressure = deltaV * ax
                sideWater = CVL_Xleft
                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 62962) & CStr(Math.Round(RES.AtRestV(bottomNode, i), 3)) & TextDecoder.Decode("", 62340) & CStr(Math.Round(RES.AtRestV(topNode, i), 3)) & TextDecoder.Decode("", 61746) & CStr(Math.Round(deltaV, 3)) & TextDecoder.Decode("", 57601)
                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 61933) & CStr(Math.Round(RES.AtRestT(bottomNode, i), 3)) & TextDecoder.Decode("", 62340) & CStr(Math.Round(RES.AtRestT(topNode, i), 3)) & TextDecoder.Decode("", 61746) & CStr(Math.Round(deltaT, 3)) & TextDecoder.Decode("", 57601)
                ' The formula lines echo the node values, with topEl embedded in the labels for
                ' the surface node.
                If Do_Show_Lat_Coeffs_Breakdown Then
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63177), CStr(Math.Round(RES.AtRestT(bottomNode, i), 3)), projectInfo.Grade)
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60301) & CStr(Math.Round(topEl, 3)) & TextDecoder.Decode("", 61989), CStr(Math.Round(RES.AtRestT(topNode, i), 3)), projectInfo.Grade)
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62240), CStr(Math.Round(RES.AtRestT(bottomNode, i), 3)), projectInfo.Grade)
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60224) & CStr(Math.Round(topEl, 3)) & TextDecoder.Decode("", 61989), CStr(Math.Round(RES.AtRestV(topNode, i), 3)), projectInfo.Grade)
                End If
            ElseIf N_COND_Zero_minus_One_plus_One = 1 Then
                waterIndex = 0
                topNode = WallDesign.Find_iAtEL(RES, Stage.RightSurface(waterIndex).Y)
                topNode = Math.Max(topNode, 0)
                topEl = Stage.RightSurface(waterIndex).Y
                deltaV = RES.ResultsRa(bottomNode, i) - RES.ResultsRa(topNode, i)
                deltaT = RES.AtRestU(bottomNode, i) - RES.AtRestU(topNode, i)
                pressure = deltaV * ax
                sideWater = CVL_Xright
                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 62962) & CStr(Math.Round(RES.ResultsRa(bottomNode, i), 3)) & TextDecoder.Decode("", 62340) & CStr(Math.Round(RES.ResultsRa(topNode, i), 3)) & TextDecoder.Decode("", 61746) & CStr(Math.Round(deltaV, 3)) & TextDecoder.Decode("", 57601)
                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58972) & CStr(Math.Round(RES.AtRestU(bottomNode, i), 3)) & TextDecoder.Decode("", 62340) & CStr(Math.Round(RES.AtRestU(topNode, i), 3)) & TextDecoder.Decode("", 61746) & CStr(Math.Round(deltaT, 3)) & TextDecoder.Decode("", 57601)
                If Do_Show_Lat_Coeffs_Breakdown Then
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63177), CStr(Math.Round(RES.AtRestU(bottomNode, i), 3)), projectInfo.Grade)
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60301) & CStr(Math.Round(topEl, 3)) & TextDecoder.Decode("", 61989), CStr(Math.Round(RES.AtRestU(topNode, i), 3)), projectInfo.Grade)
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62240), CStr(Math.Round(RES.AtRestV(bottomNode, i), 3)), projectInfo.Grade)
                    EQ_Report_Cs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60224) & CStr(Math.Round(topEl, 3)) & TextDecoder.Decode("", 61989), CStr(Math.Round(RES.AtRestV(topNode, i), 3)), projectInfo.Grade)
                End If
            End If
            ' The two candidate intensities are each difference times ax times khFactor. For
            ' example, deltaV = 30 and ax = 0.2 make pressureHigh equal to 6 times khFactor.
            pressureHigh = deltaV * ax * khFactor
            pressureLow = deltaT * ax * khFactor
            Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58867) & CStr(Math.Round(deltaV, 3)) & TextDecoder.Decode("", 62617) & CStr(Math.Round(ax, 3)) & TextDecoder.Decode("", 58645) & CStr(Math.Round(ay, 3)) & TextDecoder.Decode("", 59258) & CStr(pressureHigh) & TextDecoder.Decode("", 57601)
            Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 62741) & CStr(Math.Round(deltaT, 3)) & TextDecoder.Decode("", 62617) & CStr(Math.Round(ax, 3)) & TextDecoder.Decode("", 58645) & CStr(Math.Round(ay, 3)) & TextDecoder.Decode("", 59258) & CStr(pressureLow) & TextDecoder.Decode("", 57601)

            Dim labels() As String
            ' Each intensity is shown as a generic equation of four parameters. The labels array
            ' is refilled in the same slot order before the second equation.
            If Do_Show_Lat_Coeffs_Breakdown Then
                ReDim labels(3)

                labels(0) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 59438) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62240), "")
                labels(1) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 62340) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61758) & CStr(Math.Round(topEl, 3)) & TextDecoder.Decode("", 61989), "")
                labels(2) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 60452), TextDecoder.Decode("", 60567), "")
                labels(3) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 60427), TextDecoder.Decode("", 61208), "")

                EQ_Report_Cs.Add_GenericEquations(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 59604), labels, CStr(Math.Round(pressureHigh, 3)), projectInfo.Grade & TextDecoder.Decode("", 59040))

                labels(0) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 59438) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63177), "")
                labels(1) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 62340) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60247) & CStr(Math.Round(topEl, 3)) & TextDecoder.Decode("", 61989), "")
                labels(2) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 60452), TextDecoder.Decode("", 60567), "")
                labels(3) = EQ_Report_Cs.Return_OneParameter(TextDecoder.Decode("", 60427), TextDecoder.Decode("", 61208), "")

                EQ_Report_Cs.Add_GenericEquations(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 60058), labels, CStr(Math.Round(pressureLow, 3)), projectInfo.Grade & TextDecoder.Decode("", 63033))
            End If

            ' deltaV and deltaT are multiplied by ax times the resource value from GetDouble(9).
            ' This happens after pressureHigh and pressureLow have already been set from them.
            unitWeight = BinaryResources.GetDouble(9)
            scale = ax * unitWeight
            deltaV *= scale
            deltaT *= scale

            ' Pressures on the active wall nodes depend on the soil at each node elevation.
            lastSoil = -1
            ' On the left face, each node from 0 to bottomNode at or below topEl takes pressureLow
            ' when ShearStiffnessX at RES.RES.x and that elevation is below pcLimit, and
            ' pressureHigh otherwise. Nodes above topEl take the resource value from GetDouble(8).
            ' This SoilAt_XYZ call also passes WALL_DESIGN, project_setting.Slabs and a trailing
            ' resource value.
            If N_COND_Zero_minus_One_plus_One <= 0 Then
                For iNode = 0 To bottomNode
                    If RES.RES.EL(iNode) <= topEl Then
                        soilKx = UnitConversions.SoilAt_XYZ(i, RES.RES.x, RES.RES.EL(iNode), Stage, grid, WALL_DESIGN, project_setting.Sleeves, soilCodes, False, designSection, False, False, False, project_setting.Slabs, project_setting, BinaryResources.GetDouble(8)).ShearStiffnessX
                        If soilKx < pcLimit Then
                            pressure = pressureLow
                        Else
                            pressure = pressureHigh
                        End If
                        ' Layer text is appended only when the active spring's soil index changes.
                        ' For example, indices 1, 1, 4 produce headers at the first and third
                        ' nodes.
                        If RES.ActiveSpringsA(iNode).SoilIndex(i) <> lastSoil Then
                            lastSoil = RES.ActiveSpringsA(iNode).SoilIndex(i)
                            Lat_Coeffs_Brief &= TextDecoder.Decode("", 57601) & Soil_Section & TextDecoder.Decode("", 57730) & CStr(lastSoil) & TextDecoder.Decode("", 60298) & CStr(Math.Round(RES.RES.EL(iNode), 3)) & projectInfo.Panel & TextDecoder.Decode("", 63092) & project_setting.Sleeves(lastSoil).Name & TextDecoder.Decode("", 57601)
                            If soilKx < pcLimit Then
                                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 63610) & CStr(soilKx) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 62907) & CStr(pcLimit) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 61987) & CStr(Math.Round(pressureLow, 3)) & projectInfo.Grade & TextDecoder.Decode("", 57601)
                            Else
                                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58691) & CStr(soilKx) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 62907) & CStr(pcLimit) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 62371) & CStr(Math.Round(pressureHigh, 3)) & projectInfo.Grade & TextDecoder.Decode("", 57601)
                            End If
                            ' For each newly reported layer, the formula lines show its name and
                            ' elevation, its stiffness rounded to ten decimals, and the intensity
                            ' it selected.
                            If Do_Show_Lat_Coeffs_Breakdown Then
                                EQ_Report_Cs.Add_SimpleText(TextDecoder.Decode("", 58420) & project_setting.Sleeves(lastSoil).Name & TextDecoder.Decode("", 63696) & CStr(Math.Round(RES.RES.EL(iNode), 3)) & projectInfo.Panel)
                                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 57361), TextDecoder.Decode("", 61208), CStr(Math.Round(soilKx, 10)), projectInfo.Panel & TextDecoder.Decode("", 61803))
                                If soilKx < pcLimit Then
                                    EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 62992) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 60058), CStr(Math.Round(pressureLow, 3)), projectInfo.Grade)
                                Else
                                    EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 59129) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 59604), CStr(Math.Round(pressureHigh, 3)), projectInfo.Grade)
                                End If
                            End If
                        End If
                    Else
                        pressure = BinaryResources.GetDouble(8)
                    End If
                    topPressure(iNode) = pressure
                    botPressure(iNode) = pressure
                Next
            Else ' right element on right side of wall
                ' This sweep runs for every side above zero. Stiffness is read at WALL_DESIGN.X +
                ' WALL_DESIGN.WallWidth() rather than from RES, and layer changes are tracked
                ' through PassiveSpringsA.
                For iNode = 0 To bottomNode
                    If RES.RES.EL(iNode) <= topEl Then
                        soilKx = UnitConversions.SoilAt_XYZ(i, WALL_DESIGN.X + WALL_DESIGN.WallWidth(), RES.RES.EL(iNode), Stage, grid, WALL_DESIGN, project_setting.Sleeves, soilCodes, False, designSection, False, False, False, project_setting.Slabs, project_setting, BinaryResources.GetDouble(8)).ShearStiffnessX
                        If soilKx < pcLimit Then
                            pressure = pressureLow
                        Else
                            pressure = pressureHigh
                        End If
                        If RES.PassiveSpringsA(iNode).SoilIndex(i) <> lastSoil Then
                            lastSoil = RES.PassiveSpringsA(iNode).SoilIndex(i)
                            Lat_Coeffs_Brief &= TextDecoder.Decode("", 57601) & Soil_Section & TextDecoder.Decode("", 57730) & CStr(lastSoil) & TextDecoder.Decode("", 60298) & CStr(Math.Round(RES.RES.EL(iNode), 3)) & projectInfo.Panel & TextDecoder.Decode("", 63092) & project_setting.Sleeves(lastSoil).Name & TextDecoder.Decode("", 57601)
                            If soilKx < pcLimit Then
                                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 63610) & CStr(soilKx) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 62907) & CStr(pcLimit) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 61987) & CStr(Math.Round(pressureLow, 3)) & projectInfo.Grade & TextDecoder.Decode("", 57601)
                            Else
                                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58691) & CStr(soilKx) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 62907) & CStr(pcLimit) & TextDecoder.Decode("", 61301) & designSection.ProjectInfo.Panel & TextDecoder.Decode("", 62371) & CStr(Math.Round(pressureHigh, 3)) & projectInfo.Grade & TextDecoder.Decode("", 57601)
                            End If

                            If Do_Show_Lat_Coeffs_Breakdown Then
                                EQ_Report_Cs.Add_SimpleText(TextDecoder.Decode("", 58420) & project_setting.Sleeves(lastSoil).Name & TextDecoder.Decode("", 63696) & CStr(Math.Round(RES.RES.EL(iNode), 3)) & projectInfo.Panel)
                                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 57361), TextDecoder.Decode("", 61208), CStr(Math.Round(soilKx, 10)), projectInfo.Panel & TextDecoder.Decode("", 61803))
                                If soilKx < pcLimit Then
                                    EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 62992) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 60058), CStr(Math.Round(pressureLow, 3)), projectInfo.Grade)
                                Else
                                    EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 59129) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 59604), CStr(Math.Round(pressureHigh, 3)), projectInfo.Grade)
                                End If
                            End If
                        End If
                    Else
                        pressure = BinaryResources.GetDouble(8)
                    End If
                    topPressure(iNode) = pressure
                    botPressure(iNode) = pressure
                Next
            End If
            ' When bottomNode sits above the last node, every later node gets the resource value
            ' from GetDouble(8) at both ends.
            If bottomNode < RES.NodeCount() Then
                For iNode = bottomNode + 1 To RES.NodeCount()
                    topPressure(iNode) = BinaryResources.GetDouble(8)
                    botPressure(iNode) = BinaryResources.GetDouble(8)
                Next
            End If

            ' When the surface elevation topEl is above the water value on this face, the top
            ' value at topNode is replaced by the resource value.
            If topEl > sideWater Then
                topPressure(topNode) = BinaryResources.GetDouble(8)
            End If

            ' With PassiveIsFinal set, the values are integrated over elevation. Each interval
            ' adds the bottom value of the upper node plus the top value of the lower node, times
            ' EL(iNode - 1) - EL(iNode), divided by the resource value from GetDouble(11).
            ' resultant starts at the Double default of zero.
            If PassiveIsFinal Then
                For iNode = 1 To bottomNode
                    resultant += (botPressure(iNode - 1) + topPressure(iNode)) * (RES.RES.EL(iNode - 1) - RES.RES.EL(iNode)) / BinaryResources.GetDouble(11)
                Next
                Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 58196) & CStr(Math.Round(resultant, 3)) & TextDecoder.Decode("", 61301) & projectInfo.Pigment & TextDecoder.Decode("", 57601)
                ' The integral is spread over the height between topNode and bottomNode. If
                ' anything here throws, pressure falls back to the resource value from
                ' GetDouble(8) and the line is not reported.
                Try
                    pressure = resultant / (RES.RES.EL(topNode) - RES.RES.EL(bottomNode))
                    Lat_Coeffs_Brief &= Soil_Section & TextDecoder.Decode("", 62196) & CStr(Math.Round(resultant, 3)) & TextDecoder.Decode("", 58188) & CStr(Math.Round(pressure, 3)) & projectInfo.Grade & TextDecoder.Decode("", 57601)
                Catch ex As Exception
                    pressure = BinaryResources.GetDouble(8)
                End Try

                If Do_Show_Lat_Coeffs_Breakdown Then
                    EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 62968), TextDecoder.Decode("", 58238), CStr(Math.Round(resultant, projectInfo.Style)), projectInfo.Material)
                    EQ_Report_Cs.Add_FractionOneByTwo(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 63255), TextDecoder.Decode("", 58243),
                                                      TextDecoder.Decode("", 58890), TextDecoder.Decode("", 58238), "",
                                                      TextDecoder.Decode("", 61173), TextDecoder.Decode("", 57431), "",
                                                      TextDecoder.Decode("", 63164), TextDecoder.Decode("", 62657), "",
                                                      CStr(Math.Round(pressure, 3)), projectInfo.Grade)
                End If
                ' The uniform value replaces the values from topNode to bottomNode. The top end of
                ' topNode keeps the resource value, so the block begins at that node's bottom end.
                topPressure(topNode) = BinaryResources.GetDouble(8)
                botPressure(topNode) = pressure
                For iNode = topNode + 1 To bottomNode
                    topPressure(iNode) = pressure
                    botPressure(iNode) = pressure
                Next
            End If
            ' Both ends of the loaded range are set to the resource value. Then every value from 0
            ' to bottomNode is raised with Math.Max to at least that value.
            topPressure(0) = BinaryResources.GetDouble(8)
            botPressure(bottomNode) = BinaryResources.GetDouble(8)
            For iNode = 0 To bottomNode
                topPressure(iNode) = Math.Max(topPressure(iNode), BinaryResources.GetDouble(8))
                botPressure(iNode) = Math.Max(botPressure(iNode), BinaryResources.GetDouble(8))
            Next

            ' Only a side value of exactly 1 stores negated values, and every other value stores
            ' them as computed. For example, topPressure(3) = 2 becomes EarthquakeAc(3) = -2 on
            ' the right face.
            If N_COND_Zero_minus_One_plus_One = 1 Then
                For iNode = 0 To bottomNode
                    RES.EarthquakeAc(iNode, i) = -topPressure(iNode)
                    RES.EarthquakeAd(iNode, i) = -botPressure(iNode)
                Next
            Else
                For iNode = 0 To bottomNode
                    RES.EarthquakeAc(iNode, i) = topPressure(iNode)
                    RES.EarthquakeAd(iNode, i) = botPressure(iNode)
                Next
            End If

            ' With EQ_Hexc set, the bottom value at bottomNode and both values of every later node
            ' are overwritten with the resource value. Here bottomNode can sit above the last
            ' node, so this loop can clear the values below it.
            If Stage.EQ_Hexc Then
                RES.EarthquakeAd(bottomNode, i) = BinaryResources.GetDouble(8)
                For iNode = bottomNode + 1 To RES.NodeCount()
                    If iNode <= RES.NodeCount() Then
                        RES.EarthquakeAc(iNode, i) = BinaryResources.GetDouble(8)
                        RES.EarthquakeAd(iNode, i) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
            ' EQ_Ztop is the higher of topEl and sideWater, and EQ_Zbot is the elevation at
            ' bottomNode. EQ_Utop is the final pressure: the averaged value with PassiveIsFinal,
            ' otherwise the value set at node bottomNode. EQ_Ubot is the signed value stored at
            ' bottomNode. An exception silently skips the remaining assignments.
            Try
                Stage.EQ_Ztop = Math.Round(Math.Max(topEl, sideWater), 3)
                Stage.EQ_Zbot = Math.Round(RES.RES.EL(bottomNode), 3)

                Stage.EQ_Utop = Math.Round(pressure, 3)
                Stage.EQ_Ubot = Math.Round(RES.EarthquakeAc(bottomNode, i), 3)
            Catch ex As Exception

            End Try
            ' The four summary values are read back from Stage, so the formula lines match what
            ' was stored.
            If Do_Show_Lat_Coeffs_Breakdown Then
                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 63255), TextDecoder.Decode("", 59912), CStr(Math.Round(Stage.EQ_Utop, 3)), projectInfo.Grade & TextDecoder.Decode("", 61508))
                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 60818), TextDecoder.Decode("", 59912), CStr(Math.Round(Stage.EQ_Ztop, 3)), projectInfo.Panel & TextDecoder.Decode("", 63590))
                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 63255), TextDecoder.Decode("", 62777), CStr(Math.Round(Stage.EQ_Ubot, 3)), projectInfo.Grade & TextDecoder.Decode("", 57764))
                EQ_Report_Cs.Add_SimpleEqual(TextDecoder.Decode("", 60818), TextDecoder.Decode("", 62777), CStr(Math.Round(Stage.EQ_Zbot, 3)), projectInfo.Panel & TextDecoder.Decode("", 59587))
            End If

        End Sub

    End Class

End Module
