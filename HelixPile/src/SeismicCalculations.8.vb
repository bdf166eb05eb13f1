Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Builds the seismic pressure distribution on one face of the wall for stage stageIndex
        ''' and writes it into wall.EarthquakeAc and wall.EarthquakeAd, as a top value and a bottom
        ''' value for each node. The side argument picks the face: zero or less means the left face
        ''' at wall.RES.x, and exactly 1 means the right face at wall.RES.x + wall.RES.W. Two
        ''' candidate intensities come from differences of the wall's per-node results between the
        ''' surface node and the bottom node. Each buried node then takes one of them, depending on
        ''' the soil's shear stiffness at that node. Text goes to report, optional formula lines go
        ''' to formulas, and a summary goes back onto stage.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Automatic(ByRef stageIndex As Integer, ByRef side As Integer, ByRef wall As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef flow As FlowBoundaryHelpers.FlowSettings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByVal boring As BoringHelpers.Boring, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByVal averageBelowSurface As Boolean, ByRef report As String, ByRef section As SummaryTableBuilder.DesignSection, ByRef generateBoring As Boolean, ByRef linePrefix As String, ByRef writeFormulas As Boolean, ByRef formulas As FormulaFormatting.FractionBuilder, ByRef project As CountryLookup.ProjectModel)
            Dim strBot As String
            Dim strTop As String
            ' This is the required shear stiffness that switches between the two intensities. It
            ' is rescaled by the ratio of the L value of MaterialTable entry 1 to the L value of
            ' the entry for the project's unit system. When both entries hold the same L, the
            ' value passes through unchanged.
            Dim EQ_Kx_Req As Double = BinaryResources.GetDouble(454)
            EQ_Kx_Req *= UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(info.UnitSystem - 1).L
            Dim iz As Integer
            Dim iBot As Integer
            Dim iSoil As Integer
            Dim iMid As Integer
            Dim iTop As Integer
            Dim EQ_ztop_lbottom As Double
            Dim EQ_ybot As Double
            Dim EQ_ywatTop As Double
            Dim EQ_ywatBot As Double
            Dim EQ_ysurTop As Double
            Dim EQ_ysurBot As Double
            Dim EQ_ax As Double
            Dim EQ_az As Double
            Dim EQ_slope As Double
            Dim EQ_Utop As Double()
            Dim EQ_Ubot As Double()
            Dim EQ_ysoil As Double
            Dim EQ_CSat_bot As Double
            Dim EQ_DamFactor As Double
            Dim EQ_DamGamw As Double
            Dim EQ_udif As Double
            Dim EQ_tdif As Double
            Dim EQ_Uwat As Double
            Dim EQ_JustM As Double
            Dim EQ_JustK As Double
            Dim EQ_slope_Disp As Double
            Dim EQ_Kx_r As Double
            Dim EQ_iBot_Uwat As Integer
            Dim EQ_Uwat_afterIf As Double
            Dim EQ_dzWater As Double
            Dim EQ_dzSoil As Double
            Dim db As Double
            ' The threshold is only echoed to the formula builder here. No computed value depends
            ' on this block.
            If writeFormulas Then
                formulas.Add_SimpleText(TextDecoder.Decode("", 61451))
                formulas.Add_SimpleEqual(TextDecoder.Decode("", 57478), TextDecoder.Decode("", 60643), CStr(Math.Round(EQ_Kx_Req, 8)), info.Panel & TextDecoder.Decode("", 59074))
            End If
            ' When requested, an equivalent boring is regenerated on the first surface line. It is
            ' placed at the x coordinate of the face being analysed: wall.RES.x for side zero or
            ' less, and wall.RES.x + wall.RES.W otherwise.
            If generateBoring Then
                If side <= 0 Then
                    section.SurfaceLines(0).GenerateEquivalentBoringAtX(stageIndex, wall.RES.x, section, boring, project.Sleeves, project)
                Else
                    section.SurfaceLines(0).GenerateEquivalentBoringAtX(stageIndex, wall.RES.x + wall.RES.W, section, boring, project.Sleeves, project)
                End If
            End If
            ' iBot starts as the last node index, and strBot records that node's rounded elevation
            ' for the report.
            iBot = wall.NodeCount()
            strBot = TextDecoder.Decode("", 59310) & Math.Round(wall.RES.EL(iBot), 3) & info.Panel
            db = wall.RES.Top - wall.RES.L

            ' These are the water elevations at the left and right faces. Only the one on the
            ' analysed side is kept later, in EQ_CSat_bot, where it is compared with the soil
            ' surface and stored in the stage summary.
            EQ_ywatTop = FlowBoundaryHelpers.Y_water(stageIndex, stage.WaterData, wall.RES.x)
            EQ_ywatBot = FlowBoundaryHelpers.Y_water(stageIndex, stage.WaterData, wall.RES.x + wall.RES.W)
            ' The elevation is taken as wall.RES.Top minus wall.RES.L, and EQ_ybot is given the
            ' same value.
            EQ_ztop_lbottom = wall.RES.Top - wall.RES.L
            EQ_ybot = EQ_ztop_lbottom
            iTop = wall.NodeCount()
            strTop = TextDecoder.Decode("", 63670) & Math.Round(wall.RES.EL(iSoil), 3) & info.Panel

            ' When EQ_Hexc is set, the bottom label is rebuilt and an extra formula line is
            ' written. iBot is assigned iTop, which already equals wall.NodeCount(), so the node
            ' range stays the same.
            If stage.EQ_Hexc Then
                iBot = iTop
                strBot = TextDecoder.Decode("", 59618) & Math.Round(wall.RES.EL(iBot), 3) & info.Panel
                If writeFormulas Then
                    formulas.Add_SimpleText(TextDecoder.Decode("", 57871) & Math.Round(wall.RES.EL(iBot), 3) & info.Panel)
                End If
            End If
            ' Both labels are appended to report as separate lines, each with linePrefix, before
            ' any numbers are computed.
            report &= linePrefix & TextDecoder.Decode("", 60855) & strTop & TextDecoder.Decode("", 60041)
            report &= linePrefix & TextDecoder.Decode("", 60855) & strBot & TextDecoder.Decode("", 60041)
            EQ_ysurTop = SurfaceCalculations.Y_SurfaceNoWalls(wall.RES.x, stage)
            EQ_ysurBot = SurfaceCalculations.Y_SurfaceNoWalls(wall.RES.x + wall.RES.W, stage)
            ' iBot is reset to the last node, so every loop below covers the full node list
            ' whichever branch ran above. Both arrays get one slot per node index, from 0 through
            ' NodeCount().
            iBot = wall.NodeCount()
            ReDim EQ_Utop(wall.NodeCount())
            ReDim EQ_Ubot(wall.NodeCount())
            ' Only the magnitude of the horizontal coefficient is used, and the sign is applied
            ' later from side. For example, stage.EQ_ax = -0.25 gives EQ_ax = 0.25 for either
            ' face.
            EQ_ax = Math.Abs(stage.EQ_ax)
            EQ_az = stage.EQ_az
            EQ_slope = EQ_ax / (BinaryResources.GetDouble(9) - EQ_az)
            EQ_slope_Disp = BinaryResources.GetDouble(9)
            ' EQ_slope_Disp ends as the resource value from GetDouble(9) minus the vertical
            ' coefficient. This factor multiplies both candidate intensities below.
            EQ_slope_Disp = BinaryResources.GetDouble(9) - EQ_az
            report &= linePrefix & TextDecoder.Decode("", 60098) & wall.XCoordinate() & TextDecoder.Decode("", 61529) & EQ_ax & TextDecoder.Decode("", 61039) & EQ_az & TextDecoder.Decode("", 59915)

            ' For the left face, the soil surface elevation at wall.RES.x locates iMid. The
            ' AtRestV and AtRestT differences between iBot and iMid become EQ_udif and EQ_tdif.
            ' Clamping iMid to zero stops a negative result from Find_iAtEL from indexing before
            ' the first node. For example, AtRestV of 50 at iBot and 20 at iMid gives EQ_udif =
            ' 30.
            If side <= 0 Then
                iSoil = stage.LeftSurface.GetUpperBound(0)
                EQ_ysoil = SurfaceCalculations.Y_SurfaceNoWalls(wall.RES.x, stage)
                iMid = wall.Find_iAtEL(EQ_ysoil)
                iMid = Math.Max(iMid, 0)
                EQ_udif = wall.AtRestV(iBot, stageIndex) - wall.AtRestV(iMid, stageIndex)
                EQ_tdif = wall.AtRestT(iBot, stageIndex) - wall.AtRestT(iMid, stageIndex)
                EQ_Uwat = EQ_udif * EQ_ax
                EQ_CSat_bot = EQ_ywatTop
                report &= linePrefix & TextDecoder.Decode("", 63064) & Math.Round(wall.AtRestV(iBot, stageIndex), 3) & TextDecoder.Decode("", 59190) & Math.Round(wall.AtRestV(iMid, stageIndex), 3) _
                    & TextDecoder.Decode("", 61042) & Math.Round(EQ_udif, 3) & TextDecoder.Decode("", 60041)
                report &= linePrefix & TextDecoder.Decode("", 57701) & Math.Round(wall.AtRestT(iBot, stageIndex), 3) & TextDecoder.Decode("", 59190) & Math.Round(wall.AtRestT(iMid, stageIndex), 3) _
                    & TextDecoder.Decode("", 61042) & Math.Round(EQ_tdif, 3) & TextDecoder.Decode("", 60041)

                ' The formula lines echo the four node values behind the two differences. The
                ' surface elevation appears inside the labels of the surface-node entries.
                If writeFormulas Then
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62606), CStr(Math.Round(wall.AtRestT(iBot, stageIndex), 3)), info.Grade)
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61014) & Math.Round(EQ_ysoil, 3) & TextDecoder.Decode("", 57810), CStr(Math.Round(wall.AtRestT(iMid, stageIndex), 3)), info.Grade)
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62384), CStr(Math.Round(wall.AtRestV(iBot, stageIndex), 3)), info.Grade)
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61236) & Math.Round(EQ_ysoil, 3) & TextDecoder.Decode("", 57810), CStr(Math.Round(wall.AtRestV(iMid, stageIndex), 3)), info.Grade)
                End If
            ElseIf side = 1 Then
                iSoil = 0
                EQ_ysoil = SurfaceCalculations.Y_SurfaceNoWalls(wall.RES.x + wall.RES.W, stage)
                iMid = wall.Find_iAtEL(EQ_ysoil)
                iMid = Math.Max(iMid, 0)
                EQ_udif = wall.ResultsRa(iBot, stageIndex) - wall.ResultsRa(iMid, stageIndex)
                EQ_tdif = wall.AtRestU(iBot, stageIndex) - wall.AtRestU(iMid, stageIndex)
                EQ_Uwat = EQ_udif * EQ_ax
                EQ_CSat_bot = EQ_ywatBot
                report &= linePrefix & TextDecoder.Decode("", 63064) & Math.Round(wall.ResultsRa(iBot, stageIndex), 3) & TextDecoder.Decode("", 59190) & Math.Round(wall.ResultsRa(iMid, stageIndex), 3) _
                    & TextDecoder.Decode("", 61042) & Math.Round(EQ_udif, 3) & TextDecoder.Decode("", 60041)
                report &= linePrefix & TextDecoder.Decode("", 58272) & Math.Round(wall.AtRestU(iBot, stageIndex), 3) & TextDecoder.Decode("", 59190) & Math.Round(wall.AtRestU(iMid, stageIndex), 3) _
                    & TextDecoder.Decode("", 61042) & Math.Round(EQ_tdif, 3) & TextDecoder.Decode("", 60041)
                ' The right-face formula lines reuse the left-face labels, and only the values
                ' come from AtRestU and ResultsRa.
                If writeFormulas Then
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62606), CStr(Math.Round(wall.AtRestU(iBot, stageIndex), 3)), info.Grade)
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61014) & Math.Round(EQ_ysoil, 3) & TextDecoder.Decode("", 57810), CStr(Math.Round(wall.AtRestU(iMid, stageIndex), 3)), info.Grade)
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62384), CStr(Math.Round(wall.ResultsRa(iBot, stageIndex), 3)), info.Grade)
                    formulas.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61236) & Math.Round(EQ_ysoil, 3) & TextDecoder.Decode("", 57810), CStr(Math.Round(wall.ResultsRa(iMid, stageIndex), 3)), info.Grade)
                End If
            End If
            ' The two candidate intensities are each difference times the horizontal coefficient
            ' times EQ_slope_Disp. For example, EQ_udif = 30 and EQ_ax = 0.2 give 6, so EQ_JustM
            ' is 6 times EQ_slope_Disp.
            EQ_JustM = EQ_udif * EQ_ax * EQ_slope_Disp
            EQ_JustK = EQ_tdif * EQ_ax * EQ_slope_Disp

            ' Both intensities are reported with their inputs rounded, while the intensities
            ' themselves are appended unrounded.
            report &= linePrefix & TextDecoder.Decode("", 60633) & Math.Round(EQ_udif, 3) & TextDecoder.Decode("", 63331) & Math.Round(EQ_ax, 3) & TextDecoder.Decode("", 63685) & Math.Round(EQ_az, 3) & TextDecoder.Decode("", 61588) & EQ_JustM & TextDecoder.Decode("", 60041)
            report &= linePrefix & TextDecoder.Decode("", 59765) & Math.Round(EQ_tdif, 3) & TextDecoder.Decode("", 63331) & Math.Round(EQ_ax, 3) & TextDecoder.Decode("", 63685) & Math.Round(EQ_az, 3) & TextDecoder.Decode("", 61588) & EQ_JustK & TextDecoder.Decode("", 60041)

            Dim parameters As String()
            ' Each intensity is shown as a generic equation built from four parameters made by
            ' Return_OneParameter. The same parameters array is refilled for the second equation,
            ' so all four slots must be rewritten before the second Add_GenericEquations call.
            If writeFormulas Then
                ReDim parameters(3)
                parameters(0) = formulas.Return_OneParameter(TextDecoder.Decode("", 58418) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62384), "")
                parameters(1) = formulas.Return_OneParameter(TextDecoder.Decode("", 59190) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63595) & Math.Round(EQ_ysoil, 3) & TextDecoder.Decode("", 57810), "")
                parameters(2) = formulas.Return_OneParameter(TextDecoder.Decode("", 61677), TextDecoder.Decode("", 62024), "")
                parameters(3) = formulas.Return_OneParameter(TextDecoder.Decode("", 60430), TextDecoder.Decode("", 62488), "")
                formulas.Add_GenericEquations(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 60563), parameters, CStr(Math.Round(EQ_JustM, 3)), info.Grade & TextDecoder.Decode("", 60281))
                parameters(0) = formulas.Return_OneParameter(TextDecoder.Decode("", 58418) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62606), "")
                parameters(1) = formulas.Return_OneParameter(TextDecoder.Decode("", 59190) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60867) & Math.Round(EQ_ysoil, 3) & TextDecoder.Decode("", 57810), "")
                parameters(2) = formulas.Return_OneParameter(TextDecoder.Decode("", 61677), TextDecoder.Decode("", 62024), "")
                parameters(3) = formulas.Return_OneParameter(TextDecoder.Decode("", 60430), TextDecoder.Decode("", 62488), "")
                formulas.Add_GenericEquations(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 58382), parameters, CStr(Math.Round(EQ_JustK, 3)), info.Grade & TextDecoder.Decode("", 63667))
            End If
            EQ_dzWater = Math.Max(EQ_CSat_bot - wall.RES.EL(iBot), BinaryResources.GetDouble(8))
            EQ_dzSoil = Math.Max(EQ_ybot - EQ_ztop_lbottom, BinaryResources.GetDouble(8))

            EQ_DamFactor = BinaryResources.GetDouble(9)
            EQ_DamGamw = EQ_ax * EQ_DamFactor
            EQ_udif *= EQ_DamGamw
            EQ_tdif *= EQ_DamGamw

            ' EQ_iBot_Uwat holds the soil index last reported. Starting it at -1 makes the first
            ' node at or below the surface always produce a soil header.
            EQ_iBot_Uwat = -1
            ' The left-face sweep runs from node 0 to iBot. A node at or below EQ_ysoil takes
            ' EQ_JustK when the soil's ShearStiffnessX at wall.RES.x and that elevation is below
            ' EQ_Kx_Req, and EQ_JustM otherwise. A node above the surface takes the resource value
            ' from GetDouble(8). The chosen value is written to both ends of the node.
            If side <= 0 Then
                For iz = 0 To iBot
                    If wall.RES.EL(iz) <= EQ_ysoil Then
                        EQ_Kx_r = UnitConversions.SoilAt_XYZ(stageIndex, wall.RES.x, wall.RES.EL(iz), stage, boring, project.Sleeves, codeSet, False, section, False, False, False, project).ShearStiffnessX
                        If EQ_Kx_r < EQ_Kx_Req Then
                            EQ_Uwat = EQ_JustK
                        Else
                            EQ_Uwat = EQ_JustM
                        End If
                        ' A header and the chosen intensity are reported only when the soil index
                        ' of the node's active spring changes. A layer spanning many nodes is
                        ' therefore written once; for example, indices 2, 2, 3 report at the first
                        ' and third nodes only.
                        If wall.ActiveSpringsA(iz).SoilIndex(stageIndex) <> EQ_iBot_Uwat Then
                            EQ_iBot_Uwat = wall.ActiveSpringsA(iz).SoilIndex(stageIndex)
                            report &= TextDecoder.Decode("", 60041) & linePrefix & TextDecoder.Decode("", 57622) & EQ_iBot_Uwat & TextDecoder.Decode("", 61086) & Math.Round(wall.RES.EL(iz), 3) & info.Panel & TextDecoder.Decode("", 61717) & project.Sleeves(EQ_iBot_Uwat).Name & TextDecoder.Decode("", 60041)
                            If EQ_Kx_r < EQ_Kx_Req Then
                                report &= linePrefix & TextDecoder.Decode("", 59304) & EQ_Kx_r & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 62128) & EQ_Kx_Req & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 62700) & Math.Round(EQ_JustK, 3) & info.Grade & TextDecoder.Decode("", 60041)
                            Else
                                report &= linePrefix & TextDecoder.Decode("", 61658) & EQ_Kx_r & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 62128) & EQ_Kx_Req & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 57949) & Math.Round(EQ_JustM, 3) & info.Grade & TextDecoder.Decode("", 60041)
                            End If
                            ' For each newly reported layer, the formula lines show its name and
                            ' elevation, its stiffness rounded to ten decimals, and the intensity
                            ' it selected.
                            If writeFormulas Then
                                formulas.Add_SimpleText(TextDecoder.Decode("", 61650) & project.Sleeves(EQ_iBot_Uwat).Name & TextDecoder.Decode("", 59498) & Math.Round(wall.RES.EL(iz), 3) & info.Panel)
                                formulas.Add_SimpleEqual(TextDecoder.Decode("", 57478), TextDecoder.Decode("", 62488), CStr(Math.Round(EQ_Kx_r, 10)), info.Panel & TextDecoder.Decode("", 62702))
                                If EQ_Kx_r < EQ_Kx_Req Then
                                    formulas.Add_SimpleEqual(TextDecoder.Decode("", 59473) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 58382), CStr(Math.Round(EQ_JustK, 3)), info.Grade)
                                Else
                                    formulas.Add_SimpleEqual(TextDecoder.Decode("", 62580) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 60563), CStr(Math.Round(EQ_JustM, 3)), info.Grade)
                                End If
                            End If
                        End If
                    Else
                        EQ_Uwat = BinaryResources.GetDouble(8)
                    End If
                    EQ_Utop(iz) = EQ_Uwat
                    EQ_Ubot(iz) = EQ_Uwat
                Next
            Else
                For iz = 0 To iBot
                    If wall.RES.EL(iz) <= EQ_ysoil Then
                        EQ_Kx_r = UnitConversions.SoilAt_XYZ(stageIndex, wall.XCoordinate() + wall.RES.W, wall.RES.EL(iz), stage, boring, project.Sleeves, codeSet, False, section, False, False, False, project).ShearStiffnessX
                        If EQ_Kx_r < EQ_Kx_Req Then
                            EQ_Uwat = EQ_JustK
                        Else
                            EQ_Uwat = EQ_JustM
                        End If
                        If wall.PassiveSpringsA(iz).SoilIndex(stageIndex) <> EQ_iBot_Uwat Then
                            EQ_iBot_Uwat = wall.PassiveSpringsA(iz).SoilIndex(stageIndex)
                            report &= TextDecoder.Decode("", 60041) & linePrefix & TextDecoder.Decode("", 57622) & EQ_iBot_Uwat & TextDecoder.Decode("", 61086) & Math.Round(wall.RES.EL(iz), 3) & info.Panel & TextDecoder.Decode("", 61717) & project.Sleeves(EQ_iBot_Uwat).Name & TextDecoder.Decode("", 60041)
                            If EQ_Kx_r < EQ_Kx_Req Then
                                report &= linePrefix & TextDecoder.Decode("", 59304) & EQ_Kx_r & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 62128) & EQ_Kx_Req & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 62700) & Math.Round(EQ_JustK, 3) & info.Grade & TextDecoder.Decode("", 60041)
                            Else
                                report &= linePrefix & TextDecoder.Decode("", 61658) & EQ_Kx_r & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 62128) & EQ_Kx_Req & TextDecoder.Decode("", 61382) & section.ProjectInfo.Panel & TextDecoder.Decode("", 57949) & Math.Round(EQ_JustM, 3) & info.Grade & TextDecoder.Decode("", 60041)
                            End If
                            If writeFormulas Then
                                formulas.Add_SimpleText(TextDecoder.Decode("", 61650) & project.Sleeves(EQ_iBot_Uwat).Name & TextDecoder.Decode("", 59498) & Math.Round(wall.RES.EL(iz), 3) & info.Panel)
                                formulas.Add_SimpleEqual(TextDecoder.Decode("", 57478), TextDecoder.Decode("", 62488), CStr(Math.Round(EQ_Kx_r, 10)), info.Panel & TextDecoder.Decode("", 62702))
                                If EQ_Kx_r < EQ_Kx_Req Then
                                    formulas.Add_SimpleEqual(TextDecoder.Decode("", 59473) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 58382), CStr(Math.Round(EQ_JustK, 3)), info.Grade)
                                Else
                                    formulas.Add_SimpleEqual(TextDecoder.Decode("", 62580) & GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 60563), CStr(Math.Round(EQ_JustM, 3)), info.Grade)
                                End If
                            End If
                        End If
                    Else
                        EQ_Uwat = BinaryResources.GetDouble(8)
                    End If
                    EQ_Utop(iz) = EQ_Uwat
                    EQ_Ubot(iz) = EQ_Uwat
                Next
            End If
            ' This loop runs only when iBot is below NodeCount(). It gives every later node the
            ' resource value from GetDouble(8) at both ends.
            If iBot < wall.NodeCount() Then
                For iz = iBot + 1 To wall.NodeCount()
                    EQ_Utop(iz) = BinaryResources.GetDouble(8)
                    EQ_Ubot(iz) = BinaryResources.GetDouble(8)
                Next
            End If

            ' When the soil surface is above the water level on this face, the top value at the
            ' surface node iMid is replaced by the resource value from GetDouble(8).
            If EQ_ysoil > EQ_CSat_bot Then EQ_Utop(iMid) = BinaryResources.GetDouble(8)

            ' In averaging mode, the node values are integrated over elevation. Each interval adds
            ' the bottom value of the upper node plus the top value of the lower node, times the
            ' drop EL(iz - 1) - EL(iz), divided by the resource value from GetDouble(11). The
            ' total is then divided by the height between iMid and iBot to give one uniform
            ' intensity.
            If averageBelowSurface Then
                For iz = 1 To iBot
                    EQ_Uwat_afterIf += (EQ_Ubot(iz - 1) + EQ_Utop(iz)) * (wall.RES.EL(iz - 1) - wall.RES.EL(iz)) / BinaryResources.GetDouble(11)
                Next
                report &= linePrefix & TextDecoder.Decode("", 61045) & Math.Round(EQ_Uwat_afterIf, 3) & TextDecoder.Decode("", 61382) & info.Pigment & TextDecoder.Decode("", 60041)
                ' If anything in this block throws, EQ_Uwat falls back to the resource value from
                ' GetDouble(8) and the averaged intensity line is not reported.
                Try
                    EQ_Uwat = EQ_Uwat_afterIf / (wall.RES.EL(iMid) - wall.RES.EL(iBot))
                    report &= linePrefix & TextDecoder.Decode("", 59243) & Math.Round(EQ_Uwat_afterIf, 3) & TextDecoder.Decode("", 61727) & Math.Round(EQ_Uwat, 3) & info.Grade & TextDecoder.Decode("", 60041)
                Catch ex As Exception
                    EQ_Uwat = BinaryResources.GetDouble(8)
                End Try
                If writeFormulas Then
                    formulas.Add_SimpleEqual(TextDecoder.Decode("", 63492), TextDecoder.Decode("", 61298), CStr(Math.Round(EQ_Uwat_afterIf, info.Style)), info.Material)
                    formulas.Add_FractionOneByTwo(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60852), TextDecoder.Decode("", 57719), TextDecoder.Decode("", 62081), TextDecoder.Decode("", 61298), "", TextDecoder.Decode("", 61630), TextDecoder.Decode("", 60357), "", TextDecoder.Decode("", 58165), TextDecoder.Decode("", 58659), "", CStr(Math.Round(EQ_Uwat, 3)), info.Grade)
                End If
                ' The uniform value replaces the per-node values from iMid down to iBot. The top
                ' end of iMid keeps the resource value, so the block begins at that node's bottom
                ' end.
                EQ_Utop(iMid) = BinaryResources.GetDouble(8)
                EQ_Ubot(iMid) = EQ_Uwat
                For iz = iMid + 1 To iBot
                    EQ_Utop(iz) = EQ_Uwat
                    EQ_Ubot(iz) = EQ_Uwat
                Next
            End If

            ' Both ends of the loaded range are set to the resource value. Then every value from
            ' node 0 to iBot is raised with Math.Max to at least that value.
            EQ_Utop(0) = BinaryResources.GetDouble(8)
            EQ_Ubot(iBot) = BinaryResources.GetDouble(8)
            For iz = 0 To iBot
                EQ_Utop(iz) = Math.Max(EQ_Utop(iz), BinaryResources.GetDouble(8))
                EQ_Ubot(iz) = Math.Max(EQ_Ubot(iz), BinaryResources.GetDouble(8))
            Next
            ' The right face stores negated values, so loads on opposite faces act in opposite
            ' directions, while side zero or less stores them as computed. For example, EQ_Utop(5)
            ' = 3 becomes EarthquakeAc(5) = -3 when side is 1.
            If side = 1 Then
                For iz = 0 To iBot
                    wall.EarthquakeAc(iz, stageIndex) = -EQ_Utop(iz)
                    wall.EarthquakeAd(iz, stageIndex) = -EQ_Ubot(iz)
                Next
            Else
                For iz = 0 To iBot
                    wall.EarthquakeAc(iz, stageIndex) = EQ_Utop(iz)
                    wall.EarthquakeAd(iz, stageIndex) = EQ_Ubot(iz)
                Next
            End If

            ' With EQ_Hexc set, after the signed copy, the bottom value at iBot and both values of
            ' any later node are overwritten with the resource value.
            If stage.EQ_Hexc Then
                wall.EarthquakeAd(iBot, stageIndex) = BinaryResources.GetDouble(8)
                For iz = iBot + 1 To wall.NodeCount()
                    If iz <= wall.NodeCount() Then
                        wall.EarthquakeAc(iz, stageIndex) = BinaryResources.GetDouble(8)
                        wall.EarthquakeAd(iz, stageIndex) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
            ' The stage summary stores four values. EQ_Ztop is the higher of the soil surface and
            ' the water elevation, and EQ_Zbot is the elevation at iBot. EQ_Utop is the final
            ' EQ_Uwat: the averaged value in averaging mode, otherwise the value set at node iBot.
            ' EQ_Ubot is the signed value stored at iBot. An exception silently skips the
            ' remaining assignments.
            Try
                stage.EQ_Ztop = Math.Round(Math.Max(EQ_ysoil, EQ_CSat_bot), 3)
                stage.EQ_Zbot = Math.Round(wall.RES.EL(iBot), 3)
                stage.EQ_Utop = Math.Round(EQ_Uwat, 3)
                stage.EQ_Ubot = Math.Round(wall.EarthquakeAc(iBot, stageIndex), 3)
            Catch ex As Exception
            End Try
            ' The formula lines read the four summary values back from stage, so they show exactly
            ' what was stored.
            If writeFormulas Then
                formulas.Add_SimpleEqual(TextDecoder.Decode("", 60852), TextDecoder.Decode("", 62334), CStr(Math.Round(stage.EQ_Utop, 3)), info.Grade & TextDecoder.Decode("", 59718))
                formulas.Add_SimpleEqual(TextDecoder.Decode("", 61537), TextDecoder.Decode("", 62334), CStr(Math.Round(stage.EQ_Ztop, 3)), info.Panel & TextDecoder.Decode("", 58932))
                formulas.Add_SimpleEqual(TextDecoder.Decode("", 60852), TextDecoder.Decode("", 61365), CStr(Math.Round(stage.EQ_Ubot, 3)), info.Grade & TextDecoder.Decode("", 62347))
                formulas.Add_SimpleEqual(TextDecoder.Decode("", 61537), TextDecoder.Decode("", 61365), CStr(Math.Round(stage.EQ_Zbot, 3)), info.Panel & TextDecoder.Decode("", 58422))
            End If
        End Sub

    End Class
End Module
