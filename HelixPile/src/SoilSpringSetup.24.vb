Option Strict Off
Option Explicit On

Partial Module SoilSpringSetup
    ''' <summary>
    ''' Reduces cohesion over SofteningDepth below the layer top Y, then recomputes the spring
    ''' pressures. At node j the factor is (Y - EL(j)) / SofteningDepth: Y = 10, EL = 9 and depth 2
    ''' give 0.5, which halves the cohesion. The loop stops at the first node whose factor exceeds
    ''' GetDouble(9). When nRes = GetInt(0), it changes the passive springs using ResultsRa and
    ''' AtRestU. Otherwise it changes the active springs using AtRestV and AtRestT.
    ''' </summary>
    Sub Resist_Passive_SofteningCohesion(ByRef profile As WallAnalysis.WallSolver, ByRef ILayer As Integer, ByRef nRes As Integer, ByRef layer As StageListHelpers.StageSettings, ByRef su As WallAnalysis.RetainingWall, ByRef soil As ProjectInfoHelper.ProjectInfo2)
        Dim Y As Double
        If (nRes > BinaryResources.GetInt(1)) Then
            ' Y comes from the first RightSurface point when nRes exceeds GetInt(1). Otherwise it
            ' comes from the last LeftSurface point, the same choice Resist_UserDefinedSlopeMethod
            ' makes with iLayer.
            Y = layer.RightSurface(BinaryResources.GetInt(1)).Y
        Else
            Y = layer.LeftSurface(layer.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
        End If

        Dim i As Integer
        'Find the res point at the top of the layer
        i = WallDesign.Find_iAtEL(profile.RES.EL, Y)
        ' The routine exits when Find_iAtEL returns an index below GetInt(1) or the softening
        ' depth is at or below GetDouble(8). The second test also keeps SofteningDepth out of the
        ' divisor for those values.
        If (i < BinaryResources.GetInt(1)) Then Exit Sub
        If (layer.SofteningDepth <= BinaryResources.GetDouble(8)) Then Exit Sub

        Dim fact As Double
        Dim adhesion As Double
        ' This uses the same adhesionPerSu / GetDouble(88) scaling as Effect_Of_c in
        ' Resist_AdjustSoilSpringR_Bwall. The result goes to every SoilSpringPressuresKpBase call
        ' below.
        adhesion = su.adhesionPerSu / BinaryResources.GetDouble(88)

        If nRes = BinaryResources.GetInt(0) Then
            For j As Integer = i To profile.NodeCount() Step BinaryResources.GetInt(0)
                fact = (Y - profile.RES.EL(j)) / layer.SofteningDepth
                If fact > BinaryResources.GetDouble(9) Then Exit For

                ' Cohesion is multiplied in place, so each further call for the same layer index
                ' compounds the reduction. Both springs of the pair are reduced before their
                ' pressures are rebuilt from the new cohesion.
                profile.PassiveSpringsA(j).Cohesion(ILayer) *= fact
                profile.PassiveSpringsB(j).Cohesion(ILayer) *= fact
                SoilSpringPressuresKpBase(ILayer, profile.ResultsRa(j, ILayer), profile.PassiveSpringsA(j), layer, adhesion, BinaryResources.GetInt(1) <> 0, Nothing, profile.AtRestU(j, ILayer), soil)
                SoilSpringPressuresKpBase(ILayer, profile.ResultsRa(j, ILayer), profile.PassiveSpringsB(j), layer, adhesion, BinaryResources.GetInt(1) <> 0, Nothing, profile.AtRestU(j, ILayer), soil)
            Next
        Else
            ' nRes is set to -1 through ByRef, so after the active side has been processed the
            ' caller sees -1 rather than the value it passed in.
            nRes = -1
            For j As Integer = i To profile.NodeCount() Step BinaryResources.GetInt(0)
                fact = (Y - profile.RES.EL(j)) / layer.SofteningDepth
                If fact > BinaryResources.GetDouble(9) Then Exit For

                profile.ActiveSpringsA(j).Cohesion(ILayer) *= fact
                profile.ActiveSpringsB(j).Cohesion(ILayer) *= fact
                SoilSpringPressuresKpBase(ILayer, profile.AtRestV(j, ILayer), profile.ActiveSpringsA(j), layer, adhesion, BinaryResources.GetInt(1) <> 0, Nothing, profile.AtRestT(j, ILayer), soil)
                SoilSpringPressuresKpBase(ILayer, profile.AtRestV(j, ILayer), profile.ActiveSpringsB(j), layer, adhesion, BinaryResources.GetInt(1) <> 0, Nothing, profile.AtRestT(j, ILayer), soil)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Turns the layer's UpperPressure points (elevation Y, pressure P) into two per-node arrays,
    ''' PRESS_Prev and PRESS_Next, then writes them to R(ires) of a spring pair. iLayer = -1 writes
    ''' to ActiveSpringsA/B and iLayer = GetInt(0) writes to PassiveSpringsA/B. Other values compute
    ''' the arrays but write nothing. Nodes the curve does not reach keep the array default of 0.
    ''' </summary>
    Sub Resist_Custom(ByRef ires As Integer,
             ByRef iLayer As Integer,
             ByRef p As WallAnalysis.WallSolver,
             ByRef layer As StageListHelpers.StageSettings)

        Dim n As Integer = p.NodeCount()
        Dim i, j As Integer
        Dim m As Double
        Dim p1 As Double
        Dim PRESS_Prev(n + BinaryResources.GetInt(0) - 1) As Double
        Dim PRESS_Next(n + BinaryResources.GetInt(0) - 1) As Double
        ' i is the point count minus GetInt(0). The first branch handles curves with several
        ' segments and the ElseIf handles i = 0, the single-point curve.
        i = layer.UpperPressure.Points.Count - BinaryResources.GetInt(0)
        If i > BinaryResources.GetInt(1) Then
            For j = BinaryResources.GetInt(1) To i - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                '....Previous Point To The Left Of Current Node
                If layer.UpperPressure.Y(j + BinaryResources.GetInt(0)) < layer.UpperPressure.Y(j) Then
                    Try
                        m = (layer.UpperPressure.P(j + BinaryResources.GetInt(0)) - layer.UpperPressure.P(j)) / (layer.UpperPressure.Y(j + BinaryResources.GetInt(0)) - layer.UpperPressure.Y(j))
                    Catch ex As Exception
                    End Try
                    For k As Integer = BinaryResources.GetInt(1) To p.NodeCount() Step BinaryResources.GetInt(0)
                        If If(p.RES.EL(k) <= layer.UpperPressure.Y(j), 0, 1) = BinaryResources.GetInt(1) And
                           If(p.RES.EL(k) >= layer.UpperPressure.Y(j + BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1) Then
                            p1 = layer.UpperPressure.P(j) + m * (p.RES.EL(k) - layer.UpperPressure.Y(j))
                            PRESS_Prev(k) = p1
                            PRESS_Next(k) = p1
                        End If
                        ' The node scan for this segment stops at the first node lying below the
                        ' segment's lower end.
                        If p.RES.EL(k) < layer.UpperPressure.Y(j + BinaryResources.GetInt(0)) Then Exit For
                    Next

                ElseIf layer.UpperPressure.Y(j) = layer.UpperPressure.Y(j + BinaryResources.GetInt(0)) Then
                    For k As Integer = BinaryResources.GetInt(1) To p.NodeCount() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If If(layer.UpperPressure.Y(j) <= p.RES.EL(k), 0, 1) = BinaryResources.GetInt(1) And
                               layer.UpperPressure.Y(j) > p.RES.EL(k + BinaryResources.GetInt(0)) Then
                            PRESS_Prev(k) = layer.UpperPressure.P(j)
                            PRESS_Next(k) = layer.UpperPressure.P(j + BinaryResources.GetInt(0))
                        End If
                    Next
                End If
            Next

            ' The node at the curve's first elevation gets PRESS_Prev set to GetDouble(8). Any
            ' interpolated value written there by the loop above is replaced.
            Dim ig As Integer = WallDesign.Find_iAtEL(p, layer.UpperPressure.Y(BinaryResources.GetInt(1)))
            If ig >= BinaryResources.GetInt(1) Then
                PRESS_Prev(ig) = BinaryResources.GetDouble(8)
            End If
        ElseIf i = 0 Then
            ' A single point applies its pressure P to every node below its elevation. A node
            ' exactly at that elevation gets GetDouble(8) in PRESS_Prev and P in PRESS_Next.
            p1 = layer.UpperPressure.P(BinaryResources.GetInt(1))
            For j = BinaryResources.GetInt(1) To p.NodeCount() Step BinaryResources.GetInt(0)
                If p.RES.EL(j) < layer.UpperPressure.Y(BinaryResources.GetInt(1)) Then
                    PRESS_Prev(j) = p1
                    PRESS_Next(j) = p1
                End If
                If p.RES.EL(j) = layer.UpperPressure.Y(BinaryResources.GetInt(1)) Then
                    PRESS_Prev(j) = BinaryResources.GetDouble(8)
                    PRESS_Next(j) = p1
                End If
            Next
        End If
        ' The last node's PRESS_Next is always set to GetDouble(8), whichever branch ran.
        PRESS_Next(p.NodeCount()) = BinaryResources.GetDouble(8)

        If iLayer = -1 Then   'Curve Prev
            For j = BinaryResources.GetInt(1) To p.NodeCount() Step BinaryResources.GetInt(0)
                p.ActiveSpringsA(j).R(ires) = PRESS_Prev(j)
                p.ActiveSpringsB(j).R(ires) = PRESS_Next(j)
            Next
        ElseIf iLayer = BinaryResources.GetInt(0) Then    'Curve Next
            For j = BinaryResources.GetInt(1) To p.NodeCount() Step BinaryResources.GetInt(0)
                p.PassiveSpringsA(j).R(ires) = PRESS_Prev(j)
                p.PassiveSpringsB(j).R(ires) = PRESS_Next(j)
            Next
        End If


    End Sub
    ''' <summary>
    ''' Places a custom pressure curve below the ground level Y1a, which is the surface elevation
    ''' minus layer.Main.Depth. The surface point is chosen as in Resist_Passive_SofteningCohesion,
    ''' and the routine exits when Y1a is at or below WallBottomActive. When UpDown is true, it
    ''' writes report lines whose form depends on where the water elevation lies. It then applies
    ''' the curve through CustomPressure_ApplyToWall and sets R at the node nearest Y1a to
    ''' GetDouble(8).
    ''' </summary>
    Sub Resist_UserDefinedSlopeMethod(ByRef ires As Integer,
                     ByRef iLayer As Integer,
                     ByRef p As WallAnalysis.WallSolver,
                     ByRef layer As StageListHelpers.StageSettings,
                     ByRef Proj As SummaryTableBuilder.DesignSection,
                     ByRef UpDown As Boolean,
                     ByRef Rep As FormulaFormatting.FractionBuilder)

        Dim Y1, Y1a, Yw1 As Double
        If iLayer > BinaryResources.GetInt(1) Then
            Y1 = layer.RightSurface(BinaryResources.GetInt(1)).Y
            Yw1 = layer.RightSurface(BinaryResources.GetInt(1)).X
        Else
            Y1 = layer.LeftSurface(layer.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            Yw1 = layer.LeftSurface(layer.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
        End If
        Y1a = Y1 - layer.Main.Depth

        Dim iw As Integer
        Dim curve As UnitConversions.PressureProfile

        If Y1a <= layer.WallBottomActive Then Exit Sub

        '....Original Groundwater Elevation (Free Surface High Side)
        Dim PL_elev As Double
        Dim n As Integer
        ' The water elevation comes from FlowBoundaryHelpers.Water_EL, using the surface X (Yw1)
        ' and the ires stage of the first wall.
        PL_elev = FlowBoundaryHelpers.Water_EL(ires, Yw1, Proj, iw, Proj.Walls(BinaryResources.GetInt(1)).Stages(ires))
        ' n is the upper bound of the node elevations, so EL(n) is the last node, used below as
        ' the bottom reference.
        n = p.RES.EL.GetUpperBound(BinaryResources.GetInt(1))

        '...Output Data Sheet
        If UpDown = True Then
            '....Layer
            Rep.Add_SimpleText(TextDecoder.Decode("", 60583))

            '....GroundWater Elevation (Free Surface)
            Rep.Add_SimpleEqual(TextDecoder.Decode("", 58665), TextDecoder.Decode("", 63624),
                               Math.Round(layer.Main.Ratio, BinaryResources.GetInt(15)), Proj.ProjectInfo.Grade & TextDecoder.Decode("", 58900))

            '....Groundwater Elevation (SoilSpring)
            Rep.Add_SimpleEqual(TextDecoder.Decode("", 57595), TextDecoder.Decode("", 63624),
                               Math.Round(layer.Main.Depth, BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel & TextDecoder.Decode("", 61685))

            '....Top Elevation
            Rep.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58728), TextDecoder.Decode("", 59433),
                               Math.Round(layer.Main.TopElevation, BinaryResources.GetInt(2)), "", "", Proj.ProjectInfo.Material, "", Proj.ProjectInfo.Panel & TextDecoder.Decode("", 61652), "", TextDecoder.Decode("", 63168), TextDecoder.Decode("", 63168))
            '....Bottom Elevation
            Rep.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61996), TextDecoder.Decode("", 59573),
                               Math.Round(layer.Main.BottomElevation, BinaryResources.GetInt(2)), "", "", Proj.ProjectInfo.Material, "", Proj.ProjectInfo.Panel & TextDecoder.Decode("", 61652), "", TextDecoder.Decode("", 63168), TextDecoder.Decode("", 63168))

            '....Ground Surface Elevation
            Rep.Add_SimpleEqual(TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60472),
                                Math.Round(Y1, BinaryResources.GetInt(2)) & Proj.ProjectInfo.Panel, TextDecoder.Decode("", 61539))

            '....Depth From Ground Surface
            Rep.Add_TwoParameterSubtract(TextDecoder.Decode("", 58456), TextDecoder.Decode("", 63624),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60472),
                                         TextDecoder.Decode("", 57595), TextDecoder.Decode("", 63624),
                                         Math.Round(Y1a, BinaryResources.GetInt(2)) & Proj.ProjectInfo.Panel,
                                         TextDecoder.Decode("", 62474))
            '....Ground Surface Elevation (SoilVision)
            Rep.Add_SimpleEqual(TextDecoder.Decode("", 58456), TextDecoder.Decode("", 58012),
                                Math.Round(PL_elev, BinaryResources.GetInt(2)) & Proj.ProjectInfo.Panel, TextDecoder.Decode("", 61920))
        End If

        ' This block only writes report text. There are three cases: water between the last node
        ' and Y1a, water at or above Y1a, and water at or below the last node.
        If PL_elev > p.RES.EL(n) And PL_elev < Y1a Then
            '....Calculation Location
            If UpDown = True Then
                Rep.Add_SimpleText(TextDecoder.Decode("", 61734))
                Rep.Add_TwoParameterSubtract(TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59433),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 63624),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 58012),
                                         Math.Round(Y1a - PL_elev, BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)
                '....Sofeting Cohesion Mehtod
                Rep.Add_ThreeParameterMerge(TextDecoder.Decode("", 58665),
                                            TextDecoder.Decode("", 61210) & Math.Round(PL_elev, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57722),
                                            TextDecoder.Decode("", 58665), TextDecoder.Decode("", 63624), "", TextDecoder.Decode("", 60552), "",
                                            TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59433), "", "",
                                            TextDecoder.Decode("", 62070), TextDecoder.Decode("", 59433), "", "",
                                            Math.Round(curve.P(BinaryResources.GetInt(0)), BinaryResources.GetInt(15)), Proj.ProjectInfo.Grade & TextDecoder.Decode("", 58751))

                '....Zero Passive Force Elevation
                Rep.Add_SimpleEqual(TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60447),
                                     Math.Round(p.RES.EL(n), BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)

                '....Depth to Softening Cohesion Location
                Rep.Add_TwoParameterSubtract(TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59573),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 58012),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60447),
                                         Math.Round(Y1a - p.RES.EL(ires), BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)

                '....Top of Soil Spring Elevation and Bottom of Soil Spring Elevation
                Rep.Add_ThreeParameterMerge(TextDecoder.Decode("", 58665),
                                        TextDecoder.Decode("", 61210) & Math.Round(p.RES.EL(n), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57722),
                                        TextDecoder.Decode("", 58665),
                                        TextDecoder.Decode("", 61210) & Math.Round(PL_elev, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57722),
                                        "", TextDecoder.Decode("", 60552), "",
                                        TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59573), "", "",
                                        TextDecoder.Decode("", 62070), TextDecoder.Decode("", 59573), "", "",
                                        Math.Round(curve.P(BinaryResources.GetInt(3)), BinaryResources.GetInt(15)), Proj.ProjectInfo.Grade & TextDecoder.Decode("", 61532))
            End If

        ElseIf PL_elev >= Y1a Then
            If UpDown = True Then
                Rep.Add_SimpleText(TextDecoder.Decode("", 60987))
                '....Zero Passive Resistance Elevation
                Rep.Add_SimpleEqual(TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60447),
                                       Math.Round(p.RES.EL(n), BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)
                '....Depth to Softening Cohesion Location
                Rep.Add_TwoParameterSubtract(TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59573),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 63624),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60447),
                                         Math.Round(Y1a - p.RES.EL(n), BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)

                '....Top of Softening Cohesion Layer and Bottom Yielding Force
                Rep.Add_ThreeParameterMerge(TextDecoder.Decode("", 58665),
                                            TextDecoder.Decode("", 61210) & Math.Round(p.RES.EL(n), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57722),
                                            TextDecoder.Decode("", 58665), TextDecoder.Decode("", 63624), "", TextDecoder.Decode("", 60552), "",
                                            TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59573), "", "",
                                            TextDecoder.Decode("", 62070), TextDecoder.Decode("", 59573), "", "",
                                            Math.Round(curve.P(BinaryResources.GetInt(0)), BinaryResources.GetInt(15)), Proj.ProjectInfo.Grade & TextDecoder.Decode("", 61532))
            End If
        Else
            If UpDown = True Then
                Rep.Add_SimpleText(TextDecoder.Decode("", 60170))
                '....Zero Passive Resistance Elevation
                Rep.Add_SimpleEqual(TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60447),
                                       Math.Round(p.RES.EL(n), BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)
                '....Depth to Softening Cohesion Location
                Rep.Add_TwoParameterSubtract(TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59433),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 63624),
                                         TextDecoder.Decode("", 58456), TextDecoder.Decode("", 60447),
                                         Math.Round(Y1a - p.RES.EL(n), BinaryResources.GetInt(2)), Proj.ProjectInfo.Panel)

                '....Top of Soil Spring Elevation and Bottom of Soil Spring Elevation
                Rep.Add_ThreeParameterMerge(TextDecoder.Decode("", 58665),
                                            TextDecoder.Decode("", 61210) & Math.Round(PL_elev, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57722),
                                            TextDecoder.Decode("", 58665), TextDecoder.Decode("", 63624), "", TextDecoder.Decode("", 60552), "",
                                            TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59433), "", "",
                                            TextDecoder.Decode("", 62070), TextDecoder.Decode("", 59433), "", "",
                                            Math.Round(curve.P(BinaryResources.GetInt(0)), BinaryResources.GetInt(15)), Proj.ProjectInfo.Grade & TextDecoder.Decode("", 61532))
            End If
        End If

        Dim r As Integer
        r = curve.Points.Count - BinaryResources.GetInt(0)
        '...Find Yielding Force Elevation
        Dim ig As Integer
        ' ig is the node found at Y1a. Math.Max raises it to at least GetInt(1) so the index below
        ' stays usable even when Find_iAtEL finds nothing.
        ig = WallDesign.Find_iAtEL(p, Y1a)
        ig = Math.Max(ig, BinaryResources.GetInt(1))

        '...Apply Custom Pressure to the Wall
        CustomPressure_ApplyToWall(ires, iLayer, p, curve)
        ' This runs after CustomPressure_ApplyToWall, so GetDouble(8) is the last value this
        ' routine writes to R at node ig. It goes to the A spring of the passive family when
        ' iLayer exceeds GetInt(1), and to the active family otherwise.
        If iLayer > BinaryResources.GetInt(1) Then
            p.PassiveSpringsA(ig).R(ires) = BinaryResources.GetDouble(8)
        Else
            p.ActiveSpringsA(ig).R(ires) = BinaryResources.GetDouble(8)
        End If
    End Sub

End Module
