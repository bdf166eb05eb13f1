Imports System.Math

Partial Module SoilSpringSetup
    Public Function Cant_FS_PAS(ByVal Ecrit As Integer, ByVal Estart As Integer, ByRef bwall As WallAnalysis.WallSolver, ByRef F_Ship() As Double, ByVal L_Ship As Double, ByVal ELF_Ship As Double, ByRef min_thick_for_Slid As Double, ByRef Factored_Slide As Double, ByRef Unfactored_Slide As Double, ByVal bIs_Global As Boolean, ByRef AZW As Double, ByRef ShearTK As Double, ByRef print As Boolean, ByRef reportpas As FormulaFormatting.FractionBuilder, ByRef bPrintWater As Boolean, ByRef bg_temp As WallAnalysis.RetainingWall, ByRef reportstatic As ProjectInfoHelper.ProjectInfo2) As Double
        Dim i As Integer
        'find sliding factor of safety
        AZW = 0
        ShearTK = 0
        'List of forces from each wall element
        Dim N11(bwall.NodeCount) As Double
        Dim P11(bwall.NodeCount) As Double
        Dim N33(bwall.NodeCount) As Double
        Dim p33(bwall.NodeCount) As Double
        Dim Nsum(bwall.NodeCount) As Double
        Dim Psum(bwall.NodeCount) As Double
        Dim Pup(bwall.NodeCount) As Double
        Dim PDONW(bwall.NodeCount) As Double
        ' Reference level for both pressure placements is the elevation of the stage node
        ' bb(Ecrit), lowered to ELpass when the wall caps the passive elevation.
        Dim ELS As Double = bwall.RES.EL(bwall.RES.bb(Ecrit))
        If bg_temp.UseElPass Then ELS = Min(ELS, bg_temp.ELpass)
        'find actual forces by summing from top to bottom assume FS=1
        If Estart <= 0 Then
            ' Driving pressures go to N11/P11 and resisting pressures to N33/p33. The two branches
            ' of this If differ only in the sixth argument to Place_SidePresRES, which is 1 here
            ' and -1 below.
            Place_SidePres(Ecrit, bwall, N11, P11, ELS, Estart, Estart, Factored_Slide, Unfactored_Slide, bIs_Global, bPrintWater)
            Place_SidePresRES(Ecrit, bwall, N33, p33, ELS, 1, Estart, Factored_Slide, Unfactored_Slide, bIs_Global, bPrintWater)
            For i = 0 To bwall.NodeCount
                ' F_Ship is split by sign: positive node forces join the driving total and
                ' negative ones join the resisting total, each added at its own node.
                Psum(i) = Max(F_Ship(i), 0)
                PDONW(i) = Min(F_Ship(i), 0)
            Next
            For i = CInt(L_Ship + 1) To CInt(ELF_Ship)
                ' Each element adds the trapezoid area of its pressure, using N at the upper node
                ' i-1, P at the lower node i, and the elevation drop between them. Example:
                ' N33(i-1)=6, p33(i)=10 and EL(i-1)-EL(i)=0.5 give (10+6)*0.5/2 = 4, plus
                ' PDONW(i).
                Nsum(i) = Nsum(i - 1) + (p33(i) + N33(i - 1)) * (bwall.RES.EL(i - 1) - bwall.RES.EL(i)) / 2 + PDONW(i)
                Pup(i) = Pup(i - 1) + (P11(i) + N11(i - 1)) * (bwall.RES.EL(i - 1) - bwall.RES.EL(i)) / 2 + Psum(i)
            Next
        Else
            Place_SidePres(Ecrit, bwall, N11, P11, ELS, Estart, Estart, Factored_Slide, Unfactored_Slide, bIs_Global, bPrintWater)
            Place_SidePresRES(Ecrit, bwall, N33, p33, ELS, -1, Estart, Factored_Slide, Unfactored_Slide, bIs_Global, bPrintWater)
            For i = 0 To bwall.NodeCount
                Psum(i) = Max(F_Ship(i), 0)
                PDONW(i) = Min(F_Ship(i), 0)
            Next
            For i = CInt(L_Ship + 1) To CInt(ELF_Ship)
                Nsum(i) = Nsum(i - 1) + (p33(i) + N33(i - 1)) * (bwall.RES.EL(i - 1) - bwall.RES.EL(i)) / 2 + PDONW(i)
                Pup(i) = Pup(i - 1) + (P11(i) + N11(i - 1)) * (bwall.RES.EL(i - 1) - bwall.RES.EL(i)) / 2 + Psum(i)
            Next
        End If

        Try
            ' Only the totals at node CInt(ELF_Ship) enter the ratio. Example: Nsum=120 and Pup=80
            ' give 1.5, with AZW=80 and ShearTK=120.
            If Pup(CInt(ELF_Ship)) <> 0 Then
                AZW = Pup(CInt(ELF_Ship))
                ShearTK = Nsum(CInt(ELF_Ship))
                Cant_FS_PAS = Nsum(CInt(ELF_Ship)) / Pup(CInt(ELF_Ship))
                If print Then
                    reportpas.Add_SimpleText(TextDecoder.Decode("", 58702))
                    reportpas.Add_TwoParameterFractionExtended(asb.pSummationForce, " = ", " / ", asb.pSummationForce_Horizontal, "", " / ", asb.pSummationForce_Vertical, "", Math.Round(Cant_FS_PAS, BinaryResources.GetInt(2)), " ", Math.Round(Nsum(CInt(ELF_Ship)), reportstatic.Style), 1, 1, Math.Round(Pup(CInt(ELF_Ship)), reportstatic.Style))
                End If
            ElseIf Pup(CInt(ELF_Ship)) = 0 And Nsum(CInt(ELF_Ship)) <> 0 Then
                ' With no driving total, the result is the resource value GetDouble(86) whatever
                ' Nsum holds; the Else branch assigns the same value.
                Cant_FS_PAS = BinaryResources.GetDouble(86)
                If print Then reportpas.Add_SimpleEqual(asb.p_StFS, " = ", "/", "0")
            Else
                Cant_FS_PAS = BinaryResources.GetDouble(86)
                If print Then reportpas.Add_SimpleEqual(asb.p_StFS, " = ", "/", "0")
            End If
        Catch
        End Try
        ' The scan starts at the stage node bb(Ecrit) and stops at the first node where the
        ' running resisting total has reached the running driving total. Nodes outside L_Ship+1 to
        ' ELF_Ship hold zero in both sums, so the test passes there as 0 >= 0. Example:
        ' EL(bb(Ecrit))=10 with the node found at EL 7.5 gives min_thick_for_Slid = 2.5.
        If Cant_FS_PAS > 0 Then
            For i = bwall.RES.bb(Ecrit) To bwall.NodeCount
                If Nsum(i) >= Pup(i) Then
                    min_thick_for_Slid = bwall.RES.EL(bwall.RES.bb(Ecrit)) - bwall.RES.EL(i)
                    If print Then reportpas.Add_SimpleEqual(asb.p_EL, " = ", Math.Round(min_thick_for_Slid, BinaryResources.GetInt(2)), reportstatic.Panel & asb.pPassiveThickness)
                    If print Then reportpas.Add_SimpleEqual(asb.p_ELOf, " = ", Math.Round(bwall.RES.EL(i), BinaryResources.GetInt(2)), reportstatic.Panel & asb.pnAboveOfReinforcing)

                    Exit Function
                End If
            Next
            ' Reached only when no node passes; the depth then takes the resource value
            ' GetDouble(3).
            min_thick_for_Slid = BinaryResources.GetDouble(3)
        End If
    End Function
    ''' <summary>
    ''' Returns the resisting moment divided by the driving moment, both as magnitudes about node
    ''' Eend, and stores the two moments in wall_curr. It then walks down from the stage node
    ''' bb(Ecrit). At each node it recomputes both moments using only the loads between that node
    ''' and Eend. The depth of the first node whose ratio reaches 1 is written to thick_for_Rot.
    ''' </summary>
    Public Function Cant_Toe_ROT(ByVal Ecrit As Integer, ByRef bwall As WallAnalysis.WallSolver, ByRef wall_curr As StageListHelpers.StageSettings, ByVal Estart As Integer, ByVal Eend As Integer, ByRef F_Ship() As Double, ByVal L_Ship As Double, ByRef thick_for_Rot As Double, ByRef ELF_Ship As Double, ByRef ELF_Pass As Double, ByVal bIs_Global As Boolean, ByRef print As Boolean, ByRef reportpas As FormulaFormatting.FractionBuilder, ByRef bPrintWater As Boolean, ByRef bg_temp As WallAnalysis.RetainingWall, ByRef reportstatic As ProjectInfoHelper.ProjectInfo2) As Double
        Dim i As Integer
        Dim top_part, bottom_part As Double
        wall_curr.RetainingToes_ROT_Active = 0
        wall_curr.RetainingToes_ROT_Passive = 0
        Dim NSA(bwall.NodeCount) As Double
        Dim PSA(bwall.NodeCount) As Double
        Dim NSP(bwall.NodeCount) As Double
        Dim PSP(bwall.NodeCount) As Double
        Dim PS(bwall.NodeCount) As Double
        Dim PSN(bwall.NodeCount) As Double
        ' With Estart = -1, the positive node forces join the active pressures NSA/PSA with iDir
        ' -1, and the negative ones join the passive pressures NSP/PSP with iDir 1. Otherwise both
        ' pairings are swapped. Abs drops the sign, so the ratio below is positive.
        If Estart = -1 Then
            Place_SidePres(Ecrit, bwall, NSA, PSA, L_Ship, Estart, Estart, ELF_Ship, ELF_Pass, bIs_Global, bPrintWater)
            Place_SidePresRES(Ecrit, bwall, NSP, PSP, L_Ship, 1, Estart, ELF_Ship, ELF_Pass, bIs_Global, bPrintWater)
            For i = 0 To bwall.NodeCount
                PS(i) = Max(F_Ship(i), 0)
                PSN(i) = Min(F_Ship(i), 0)
            Next
            ' iTop = 0 takes every element from the top node down to Eend into the moment about
            ' Eend.
            bottom_part = Abs(Mtop_about_i(Eend, 0, bwall, PS, NSA, PSA, 0, -1, bg_temp))
            top_part = Abs(Mtop_about_i(Eend, 0, bwall, PSN, NSP, PSP, 0, 1, bg_temp))
        Else
            Place_SidePres(Ecrit, bwall, NSA, PSA, L_Ship, Estart, Estart, ELF_Ship, ELF_Pass, bIs_Global, bPrintWater)
            Place_SidePresRES(Ecrit, bwall, NSP, PSP, L_Ship, -1, Estart, ELF_Ship, ELF_Pass, bIs_Global, bPrintWater)
            For i = 0 To bwall.NodeCount
                PS(i) = Max(F_Ship(i), 0)
                PSN(i) = Min(F_Ship(i), 0)
            Next
            bottom_part = Abs(Mtop_about_i(Eend, 0, bwall, PSN, NSA, PSA, 0, 1, bg_temp))
            top_part = Abs(Mtop_about_i(Eend, 0, bwall, PS, NSP, PSP, 0, -1, bg_temp))
        End If
        Try
            If bottom_part <> 0 Then
                wall_curr.RetainingToes_ROT_Active = bottom_part
                wall_curr.RetainingToes_ROT_Passive = top_part
                Cant_Toe_ROT = top_part / bottom_part
                If print Then
                    reportpas.Add_SimpleText(asb.T_Wall & wall_curr.Name)
                    reportpas.Add_SimpleEqual(asb.p_EL, asb.p_Elevation_Wall, Math.Round(bwall.RES.EL(Eend), BinaryResources.GetInt(2)), reportstatic.Panel)
                    reportpas.Add_SimpleEqual(asb.d_Le, asb.p_Moment_About, Math.Round(bottom_part, reportstatic.Flags), reportstatic.Packaging & asb.p_Sum_For_Active_Force)
                    reportpas.Add_SimpleEqual(asb.d_Le, asb.p_Moment_About, Math.Round(top_part, reportstatic.Flags), reportstatic.Packaging & asb.p_Sum_for_Passive_Force)
                    reportpas.Add_TwoParameterFraction(asb.ps_FS, " = ", asb.d_Le, asb.p_Moment_About, asb.d_Le, asb.p_Moment_About, Math.Round(Cant_Toe_ROT, BinaryResources.GetInt(2)), asb.pw_1pw_1)
                End If
            ElseIf bottom_part = 0 And top_part <> 0 Then
                ' No driving moment gives the resource value GetDouble(86); the Else branch below
                ' assigns the same value and differs only in the report text.
                Cant_Toe_ROT = BinaryResources.GetDouble(86)
                If print Then reportpas.Add_SimpleEqual(asb.ps_FS, " = ", Math.Round(Cant_Toe_ROT, BinaryResources.GetInt(2)), asb.pu_Di)
            Else
                Cant_Toe_ROT = BinaryResources.GetDouble(86)
                If print Then reportpas.Add_SimpleEqual(asb.ps_FS, " = ", Math.Round(Cant_Toe_ROT, BinaryResources.GetInt(2)), asb.pu_Oo)
            End If
        Catch
        End Try


        If Cant_Toe_ROT > 0 Then
            ' Passing i as iTop drops the loads above node i, so as i moves down, less of the wall
            ' contributes to each moment.
            For i = bwall.RES.bb(Ecrit) To bwall.NodeCount
                'find FS @ each E
                If Estart = -1 Then
                    bottom_part = Abs(Mtop_about_i(Eend, i, bwall, PS, NSA, PSA, 0, -1, bg_temp))
                    top_part = Abs(Mtop_about_i(Eend, i, bwall, PSN, NSP, PSP, 0, 1, bg_temp))
                Else
                    bottom_part = Abs(Mtop_about_i(Eend, i, bwall, PSN, NSA, PSA, 0, 1, bg_temp))
                    top_part = Abs(Mtop_about_i(Eend, i, bwall, PS, NSP, PSP, 0, -1, bg_temp))
                End If
                Dim Rot As Double
                Try
                    If bottom_part <> 0 Then
                        Rot = top_part / bottom_part
                        ' These are overwritten at each node with a nonzero driving moment, so on
                        ' exit they hold the moments of the node where the search stopped.
                        wall_curr.RetainingToes_ROT_Active = bottom_part
                        wall_curr.RetainingToes_ROT_Passive = top_part
                    ElseIf bottom_part = 0 And top_part <> 0 Then
                        Rot = BinaryResources.GetDouble(86)
                    Else
                        Rot = BinaryResources.GetDouble(86)
                    End If
                Catch
                End Try
                ' Example: EL(bb(Ecrit))=10 with the first node having Rot >= 1 at EL 6 gives
                ' thick_for_Rot = 4.
                If Rot >= 1 Then
                    thick_for_Rot = bwall.RES.EL(bwall.RES.bb(Ecrit)) - bwall.RES.EL(i)
                    If print Then reportpas.Add_SimpleEqual(asb.p_Dep_from_wallToe, " = ", Math.Round(thick_for_Rot, BinaryResources.GetInt(2)), reportstatic.Panel & asb.pPassiveThickness)
                    If print Then reportpas.Add_SimpleEqual(asb.p_Elevation_Of_Toe, " = ", Math.Round(bwall.RES.EL(i), BinaryResources.GetInt(2)), reportstatic.Panel & asb.pnAboveOfReinforcing)

                    Exit Function
                End If
            Next
            thick_for_Rot = BinaryResources.GetDouble(3)
            If print Then reportpas.Add_SimpleEqual(asb.p_MinFooting, " = ", asb.g_doesNotExist, asb.p_Criteria)
        End If

    End Function

    ''' <summary>
    ''' Writes both pressure arrays into column nx of the solver's nodal stress arrays: E and F take
    ''' the values as given, and G and H take them divided by b.Spacing. Both arrays are read at
    ''' every index of TOP_WL, so DN_Wl must be at least as long. Example: TOP_WL(i)=12 with Spacing
    ''' 2 gives NodalStressG(i, nx)=6.
    ''' </summary>
    Public Sub Pass_WL_ToWall(ByRef b As WallAnalysis.WallSolver, ByRef nx As Integer, ByRef TOP_WL() As Double, ByRef DN_Wl() As Double)
        Try
            Dim i As Integer
            For i = 0 To TOP_WL.GetUpperBound(0)
                b.NodalStressE(i, nx) = TOP_WL(i)
                b.NodalStressF(i, nx) = DN_Wl(i)
                b.NodalStressG(i, nx) = TOP_WL(i) / b.Spacing
                b.NodalStressH(i, nx) = DN_Wl(i) / b.Spacing
            Next
            ' After the loop, the bottom node's H entry is set to zero, overriding the divided
            ' value.
            b.NodalStressH(TOP_WL.GetUpperBound(0), nx) = 0
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' For each stage k, the code set is fetched once and used for every wall calculated at that
    ''' stage; walls not calculated at k are skipped. Both loops include the upper bound returned by
    ''' the counts, and GeoCase 0 selects the first case.
    ''' </summary>
    Public Sub CalculateNetLoadsOnAllWalls(ByRef PasGEOMETRY As SummaryTableBuilder.DesignSection)
        For k As Integer = 0 To PasGEOMETRY.GetNumberOfStages
            Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet
            PasGEOMETRY.Return_TempUserCode(k, TempUserCode)
            For iw As Integer = 0 To PasGEOMETRY.GetNumberOfWalls Step 1
                If PasGEOMETRY.Walls(iw).Stages(k).IsCalculated Then
                    CalculateNetLoadOnWall(k, PasGEOMETRY.Walls(iw).Settings, PasGEOMETRY.Walls(iw).Stages(k), TempUserCode, 0, PasGEOMETRY.Walls(iw).MyWall)
                End If
            Next
        Next
    End Sub
    Public Sub CalculateNetLoadOnWall(ByRef s As Integer, ByRef b As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef Temp_Dist_Case As SoilCodeDefaults.SoilCodeSet, ByRef GeoCase As Integer, ByRef MyWall As WallAnalysis.RetainingWall)
        Dim b_water_gone As Boolean
        Try
            If stage.UndrainedAnalysis = BinaryResources.GetInt(2) Then b_water_gone = True
            ' Whether the net water method applies is taken from case 0, while the load factors
            ' below come from case GeoCase.
            Dim bIsWater_Calculated = StageArrayUtils.UseNetWaterMethod(stage, Temp_Dist_Case.Cases(0))
            'Find net water pressures for all cases of water

            'Forces from left and right applied to wall
            Dim TOP_WL_New() As Double
            Dim DN_Wl_New() As Double
            Dim Ylago As Double = 1
            Dim F_Water_De As Double = Temp_Dist_Case.Cases(GeoCase).ReturnWaveFactorUnfavorable(stage.WaterData.UseInitialHead, stage.FloodSettings.IsCoastal())
            Dim F_Water_RE As Double = Temp_Dist_Case.Cases(GeoCase).ReturnFloodWallFactor(stage.FloodSettings.IsCoastal(), stage.WaterData.UseBoundaryCondition)
            Dim F_Water_Re_Re As Double = Temp_Dist_Case.Cases(GeoCase).ReturnFloodWallFactorResisting(stage.FloodSettings.IsCoastal(), stage.WaterData.UseBoundaryCondition)
            ' Ylago is capped at 1: F_Water_De = 1.35 gives 1, while 0.9 gives 0.9.
            Ylago = Min(F_Water_De, Ylago)
            ReDim TOP_WL_New(b.RES.EL.GetUpperBound(0))

            ReDim DN_Wl_New(b.RES.EL.GetUpperBound(0))
            ' The starting level is the lower of the last left surface point and the first right
            ' surface point, then capped by ELpass when the wall uses it.
            Dim lowest_water_level As Double = stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).Y
            lowest_water_level = Min(lowest_water_level, stage.RightSurface(0).Y)
            If MyWall.UseElPass Then
                lowest_water_level = Min(lowest_water_level, MyWall.ELpass)
            End If
            ' The final -1 is passed where Anch_FreeEarth passes ReturnIgnorePointForFHWAwater's
            ' result, matching that function's no-point value. Pass_WL_ToWall then stores the
            ' pressures in column s.
            Place_TotalPres(s, b, TOP_WL_New, DN_Wl_New, lowest_water_level, stage.DR_Side, Temp_Dist_Case.Cases(GeoCase).F_WaterDR, Temp_Dist_Case.Cases(GeoCase).F_WaterRES, bIsWater_Calculated, b_water_gone, F_Water_De, Ylago, F_Water_RE, F_Water_Re_Re, -1)
            Pass_WL_ToWall(b, s, TOP_WL_New, DN_Wl_New)
        Catch
        End Try
    End Sub
End Module
