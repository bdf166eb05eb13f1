Partial Module DebrisLoadModule
    Partial Public Class Context
#Region "Calculate Flood Pressures On Wall"
        ''' <summary>
        ''' Builds a flood velocity profile over the band between the ground surface hw2 and the top
        ''' elevation rc_rn at each result elevation rc.RES.EL, and turns it into drag pressure per
        ''' point. When Vwp2 exceeds the GetDouble(8) resource it also adds a debris pressure. Both
        ''' terms are scaled by wallFactor and written into one rc array for stage stg_i, while rep
        ''' receives the report lines. Lattice_Exist chooses WaveLoad or LoadZ, which are added to,
        ''' or otherwise WaveAa or SeismicAb, which are overwritten; isPoint chooses within each
        ''' pair.
        ''' </summary>
        Public Shared Sub CalculateFloodPressuresOnWallResults(ByRef i_St As SummaryTableBuilder.DesignSection, ByRef stg_i As Integer, ByRef rc As WallAnalysis.WallSolver, ByRef scc As SoilCodeDefaults.SoilCodeCase, ByVal IsStructuralElement As Boolean, ByVal Lattice_Area As Double, ByVal Lattice_Exist As Boolean, ByVal ForBuoncyCalculations As Boolean, ByRef rep As FormulaFormatting.FractionBuilder, ByRef clcID As Integer, ByRef Vwp As Double, ByRef Vwp2 As Double, ByRef qwp As Double, ByRef JobExecReports_Off As Boolean)
            ' ***************************************************************************************************************
            ' Calculation For Water results.
            ' This Function calculate Water Flood Pressures on Walls
            ' ***************************************************************************************************************
            Dim rc_rn As Double
            Dim tempy_Cos As Double
            ' The cosine of the angle between qwp and the result's ntf decides two things: whether
            ' any flood load is applied at all (next line), and, further down, whether both
            ' velocities are reduced for inclined flow.
            tempy_Cos = Math.Cos(qwp - rc.RES.ntf)
            If tempy_Cos < BinaryResources.GetDouble(8) Then Exit Sub
            Dim stage As StageListHelpers.StageSettings
            Dim dh As Double
            Dim hw As Double
            Dim hw1 As Double
            Dim hw2 As Double
            Dim stg_i_Water_Settings_As_Coastal As Boolean
            Dim xj As Double
            Dim isPoint As Integer
            Dim g As Double
            Dim cl As Double
            Dim zn As Double
            Dim wpRasized1() As Double
            Dim wpRasized2() As Double
            Dim Vwp1 As Double
            Dim VelocityD As Double
            Dim Vwp2c As Double
            Dim VwpC As String
            Dim cDCs As Double
            Dim Cwp() As Double
            Dim wallFactor As Double
            Dim nx0 As Double
            Dim xRnd() As Double
            Dim ccx As Double
            Dim v3 As Double
            Dim cdD As Double
            '' WATER STUFF *******************************************************
            stage = i_St.Stages(stg_i)
            xj = rc.RES.x
            isPoint = -1
            'Results for Water (flood) - not for buoncy or tension or soil strains
            stg_i_Water_Settings_As_Coastal = stage.FloodSettings.IsCoastal()
            wallFactor = scc.ReturnFloodWallFactor(stg_i_Water_Settings_As_Coastal, True)
            ' For a structural element the factor is spread over Lattice_Area. The buoyancy
            ' override on the next statement runs after this, so when ForBuoncyCalculations is set
            ' it replaces the scaled factor outright.
            If IsStructuralElement Then wallFactor *= BinaryResources.GetDouble(9) / Lattice_Area
            'Lattice************************************************************************
            If ForBuoncyCalculations Then wallFactor = BinaryResources.GetDouble(9)
            ' isPoint stays -1 unless WallSideMode is 0 with a nonzero DR_Side, which copies that
            ' side, or WallSideMode is 2, which forces 1. The choice of output array at the end
            ' depends on this value.
            Select Case stage.FloodSettings.WallSideMode
                Case 0
                    If stage.DR_Side <> 0 Then isPoint = stage.DR_Side
                Case 2
                    isPoint = 1
            End Select
            '*************************************************************************************
            'Buoncy in common reinforced beton elements - the area is known. interference on the perimeter of wall for the common RC elements must be applied.
            hw1 = FlowBoundaryHelpers.Y_water(stg_i, stage.WaterData, xj, xj)
            hw = hw1
            hw2 = SurfaceCalculations.Y_SurfaceNoWalls(xj, stage)
            ' With isPoint -1 the top of the wetted band is hw1, and with isPoint 1 it is hw,
            ' which holds the same value. Any other isPoint leaves rc_rn at its Double default of
            ' 0, so the band is empty unless hw2 is below 0. Even then the routine exits at the
            ' routing step without writing loads.
            Select Case isPoint
                Case Is <> -1
                    If isPoint = 1 Then rc_rn = hw
                Case Else 'Descript water buoncy or flow parameters ************************************************************
                    rc_rn = hw1
            End Select
            ' When there is no water above the surface, the jump to ending skips every report line
            ' and leaves all rc arrays untouched. Example: rc_rn 12.0 and hw2 9.5 pass this test
            ' and give dh = 2.5, which is handed to the velocity lookup.
            If rc_rn <= hw2 Then GoTo ending
            dh = rc_rn - hw2
            rep.Add_SimpleText("For Point " & rc.RES.x & " and Stage " & i_St.Stages(stg_i).Name)
            rep.Add_SimpleEqual("H", "", Math.Round(rc_rn, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan)
            rep.Add_SimpleEqual("Z", "", Math.Round(hw2, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan)
            rep.Add_TwoParameterSubtract("ΔH", "", "H", "", "Z", "", Math.Round(dh, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan)
            Vwp1 = GetFloodVelocityMax(stage.FloodSettings, dh, i_St.ProjectInfo, rep)
            ' VelocityD is the upper index of the elevation array. The per-point arrays are sized
            ' from it, so index dc refers to the same elevation in EL, wpRasized1, wpRasized2, Cwp
            ' and xRnd.
            VelocityD = rc.RES.EL.GetUpperBound(0)
            ReDim wpRasized1(VelocityD)
            ReDim wpRasized2(VelocityD)
            Vwp2c = Vwp1
            VwpC = i_St.ProjectInfo.pan & "v"
            ' Vwp2c is the velocity at the bottom of the band (hw2) and Vwp1 the velocity at the
            ' top (rc_rn). Mode 0 keeps them equal, mode 1 sets the bottom to the GetDouble(8)
            ' resource, and mode 2 takes VbasePercent of the top velocity divided by the
            ' GetDouble(88) resource.
            Select Case stage.FloodSettings.WaterVelocityDistribution
                Case 0
                    rep.Add_SimpleEqual("Vd", "", Math.Round(Vwp2c, BinaryResources.GetInt(2)), VwpC & " is constant")
                Case 1
                    Vwp2c = BinaryResources.GetDouble(8)
                    rep.Add_SimpleEqual("Vd", "", "0.50", "is ordinary")
                Case 2
                    Vwp2c = stage.FloodSettings.VbasePercent * Vwp1 / BinaryResources.GetDouble(88)
                    rep.Add_TwoParameterMultiply("Vd", "", Math.Round(stage.FloodSettings.VbasePercent, BinaryResources.GetInt(2)) & "%", "", "Vd", "", Math.Round(Vwp2c, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60962))
            End Select
            ' Scaling both end velocities here, before the profile loops, carries the inclination
            ' reduction into every point's velocity and every drag pressure built from it.
            If tempy_Cos < BinaryResources.GetDouble(9) Then
                Vwp2c *= tempy_Cos
                Vwp1 *= tempy_Cos
                rep.Add_SimpleText("The water inclination angle is below horizontal plane, therefor the minimum water velocity has been calculated:")
                rep.Add_SimpleEqual("δw", "", Math.Round(tempy_Cos, BinaryResources.GetInt(2)), "≤0")
                rep.Add_SimpleEqual("Vd", "min", Math.Round(Vwp2c, BinaryResources.GetInt(2)), "= Vd⋅δw")
                rep.Add_SimpleEqual("Vwp", "min", Math.Round(Vwp2c, BinaryResources.GetInt(2)), "= Vwp⋅δw")
            End If
            cl = BinaryResources.GetDouble(11)
            cDCs = BinaryResources.GetDouble(11)
            g = i_St.Water().Height
            ' Mode 1 derives the coefficient from the Vwp argument and the depth dh, and mode 0
            ' takes the user value. Any other mode keeps the GetDouble(11) resource assigned just
            ' above.
            Select Case stage.FloodSettings.DragCoefficientMode
                Case 1
                    cl = DragCoefficientRectlinearStructures((Vwp), dh)
                    rep.Add_SimpleEqual("Cd", "", Math.Round(cl, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62284))
                Case 0
                    cl = stage.FloodSettings.DragCoefficient
                    rep.Add_SimpleEqual("Cd", "", Math.Round(cl, BinaryResources.GetInt(2)), "is User")
                Case 2
            End Select
            ' In this mode each point gets its own coefficient. Points inside hw2..rc_rn ask
            ' DragCoefficientConcreteShape for theirs, and the rest keep cDCs from ArraySetVal.
            ' The second loop then interpolates velocity between Vwp2c at hw2 and Vwp1 at rc_rn
            ' and converts it to pressure.
            If stage.FloodSettings.DragCoefficientMode = BinaryResources.GetInt(3) Then
                ReDim Cwp(VelocityD)
                rep.Add_SimpleEqual("CdW", "", Math.Round(cDCs, BinaryResources.GetInt(2)), "is by table 6.1 GP99")
                GeometryHelpers.ArraySetVal(Cwp, cDCs)
                For dc As Integer = 0 To CInt(VelocityD)
                    If rc.RES.EL(dc) <= rc_rn And rc.RES.EL(dc) >= hw2 Then Cwp(dc) = DragCoefficientConcreteShape(clcID, False, JobExecReports_Off)
                Next
                For dc As Integer = 0 To CInt(VelocityD)
                    If rc.RES.EL(dc) <= rc_rn And rc.RES.EL(dc) >= hw2 Then
                        wpRasized1(dc) = GeometryHelpers.Find_VALinBetweenX(rc.RES.EL(dc), hw2, Vwp2c, rc_rn, Vwp1)
                        wpRasized2(dc) = WaterDragPressure(i_St.ProjectInfo, wpRasized1(dc), Cwp(dc), g, rep, rc.RES.EL(dc))
                    End If
                Next
            Else
                ' This is the same interpolation as above but with the single coefficient cl.
                ' Points outside hw2..rc_rn keep the zero that ReDim gave wpRasized1 and
                ' wpRasized2.
                For dc As Integer = 0 To CInt(VelocityD)
                    If rc.RES.EL(dc) <= rc_rn And rc.RES.EL(dc) >= hw2 Then
                        wpRasized1(dc) = GeometryHelpers.Find_VALinBetweenX(rc.RES.EL(dc), hw2, Vwp2c, rc_rn, Vwp1)
                        wpRasized2(dc) = WaterDragPressure(i_St.ProjectInfo, wpRasized1(dc), cl, g, rep, rc.RES.EL(dc))
                    End If
                Next
            End If
            zn = Vwp2
            ' xRnd is freshly zeroed here. When there is no debris, or a point lies below the
            ' debris band, its debris term therefore adds nothing to the sums at the end.
            ReDim xRnd(VelocityD)
            ' The debris pressure is scaled by the same factor as the drag pressure.
            nx0 = wallFactor
            Select Case zn
                Case Is > BinaryResources.GetDouble(8)
                    rep.Add_SimpleEqual("H2", "", Math.Round(zn, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan & TextDecoder.Decode("", 58604))
                    ccx = Ccx_DebrisDamningClosureRatio(zn, i_St.ProjectInfo, rep)
                    v3 = hw2
                    ' v3 is the bottom of the debris band: by default the ground surface, or in
                    ' mode 1 the top level less the user debris height, never lower than hw2.
                    ' Example: rc_rn 12.0 and DebrisHeightUser 4.0 give 8.0, which is then raised
                    ' to hw2 = 9.5.
                    Select Case stage.FloodSettings.DebrisDamningHeightMode
                        Case 1
                            v3 = rc_rn - stage.FloodSettings.DebrisHeightUser
                            rep.Add_SimpleEqual("HD", "User", Math.Round(stage.FloodSettings.DebrisHeightUser, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan & TextDecoder.Decode("", 60920))
                            v3 = Math.Max(v3, hw2)
                            rep.Add_TwoParameterSubtract("ΔH", "user", "H", "", "HD", "user", Math.Round(v3, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan & TextDecoder.Decode("", 57725))
                        Case Else
                            rep.Add_SimpleEqual("ΔH", "user", Math.Round(v3, BinaryResources.GetInt(2)), i_St.ProjectInfo.pan & TextDecoder.Decode("", 61437))
                    End Select
                    cdD = BinaryResources.GetDouble(11)
                    If ccx > BinaryResources.GetDouble(8) Then
                        For uay As Integer = 0 To CInt(VelocityD)
                            If rc.RES.EL(uay) <= rc_rn And rc.RES.EL(uay) >= v3 Then
                                ' The debris pressure uses the GetDouble(11) coefficient at the
                                ' point's interpolated velocity, then is multiplied by the closure
                                ' ratio and by zn over the Vwp argument.
                                xRnd(uay) = WaterDragPressure(i_St.ProjectInfo, wpRasized1(uay), cdD, g, rep, rc.RES.EL(uay)) * ccx * zn / Vwp
                                rep.Add_FractionTwoByOne(TextDecoder.Decode("", 62813), TextDecoder.Decode("", 57887) & Math.Round(rc.RES.EL(uay), BinaryResources.GetInt(2)), TextDecoder.Decode("", 62813), TextDecoder.Decode("", 60337) & Math.Round(rc.RES.EL(uay), BinaryResources.GetInt(2)), "", TextDecoder.Decode("", 61654), TextDecoder.Decode("", 59119), "", TextDecoder.Decode("", 60189), TextDecoder.Decode("", 63215), "", Math.Round(xRnd(uay), i_St.ProjectInfo.ai + 1), i_St.ProjectInfo.c & TextDecoder.Decode("", 58597))
                            End If
                        Next
                    End If
            End Select
            ' With a lattice, isPoint -1 adds to WaveLoad and isPoint 1 adds to LoadZ. Without a
            ' lattice, isPoint -1 overwrites WaveAa and isPoint 1 overwrites SeismicAb. Any other
            ' isPoint returns without writing.
            If Lattice_Exist Then
                If isPoint <> -1 Then
                    If isPoint <> 1 Then
                        Exit Sub
                    End If
                Else
                    rep.Add_SimpleText(TextDecoder.Decode("", 62035))
                    rep.Add_TwoParameterAdd(TextDecoder.Decode("", 62545), TextDecoder.Decode("", 58032), TextDecoder.Decode("", 60897), TextDecoder.Decode("", 58580), TextDecoder.Decode("", 62513), TextDecoder.Decode("", 59123), TextDecoder.Decode("", 59254), "")
                    rep.Add_SimpleEqual(TextDecoder.Decode("", 61554), "", Math.Round(wallFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62484))
                    rep.Add_SimpleEqual(TextDecoder.Decode("", 62750), TextDecoder.Decode("", 59123), Math.Round(nx0, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62446))
                    rep.Add_SimpleText(TextDecoder.Decode("", 57383))
                    For xy As Integer = 0 To CInt(VelocityD)
                        If rc.RES.EL(xy) <= rc_rn And rc.RES.EL(xy) >= hw2 Then
                            ' This adds onto whatever WaveLoad already holds for this point and
                            ' stage, whereas the non-lattice branches below assign.
                            rc.WaveLoad(xy, stg_i) += (wpRasized2(xy) * wallFactor) + (xRnd(xy) * nx0)
                        End If
                    Next
                    Exit Sub
                End If
                rep.Add_SimpleText(TextDecoder.Decode("", 59975))
                rep.Add_TwoParameterAdd(TextDecoder.Decode("", 62545), TextDecoder.Decode("", 59038), TextDecoder.Decode("", 60897), TextDecoder.Decode("", 58580), TextDecoder.Decode("", 62513), TextDecoder.Decode("", 59123), TextDecoder.Decode("", 59254), "")
                rep.Add_SimpleEqual(TextDecoder.Decode("", 61554), "", Math.Round(wallFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62484))
                rep.Add_SimpleEqual(TextDecoder.Decode("", 62750), TextDecoder.Decode("", 59123), Math.Round(nx0, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62446))
                rep.Add_SimpleText(TextDecoder.Decode("", 57383))
                For pp As Integer = 0 To CInt(VelocityD)
                    If rc.RES.EL(pp) <= rc_rn And rc.RES.EL(pp) >= hw2 Then
                        rc.LoadZ(pp, stg_i) += (wpRasized2(pp) * wallFactor) + (xRnd(pp) * nx0)
                    End If
                Next
                Exit Sub
            End If
            If isPoint <> -1 Then
                If isPoint <> 1 Then
                    Exit Sub
                End If
            Else
                rep.Add_SimpleText(TextDecoder.Decode("", 59505))
                rep.Add_TwoParameterAdd(TextDecoder.Decode("", 62545), TextDecoder.Decode("", 58774), TextDecoder.Decode("", 58297), TextDecoder.Decode("", 58580), TextDecoder.Decode("", 62513), TextDecoder.Decode("", 59123), TextDecoder.Decode("", 59254), "")
                rep.Add_SimpleEqual(TextDecoder.Decode("", 61554), "", Math.Round(wallFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62484))
                rep.Add_SimpleEqual(TextDecoder.Decode("", 62750), TextDecoder.Decode("", 59123), Math.Round(nx0, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62446))
                rep.Add_SimpleText(TextDecoder.Decode("", 57383))
                For bh As Integer = 0 To CInt(VelocityD)
                    If rc.RES.EL(bh) <= rc_rn And rc.RES.EL(bh) >= hw2 Then
                        ' The assignment replaces values only at band points. Points outside
                        ' hw2..rc_rn keep their previous content.
                        rc.WaveAa(bh, stg_i) = (wpRasized2(bh) * wallFactor) + (xRnd(bh) * nx0)
                    End If
                Next
                Exit Sub
            End If
            rep.Add_SimpleText(TextDecoder.Decode("", 59041))
            rep.Add_TwoParameterAdd(TextDecoder.Decode("", 62545), TextDecoder.Decode("", 59663), TextDecoder.Decode("", 58297), TextDecoder.Decode("", 58580), TextDecoder.Decode("", 62513), TextDecoder.Decode("", 59123), TextDecoder.Decode("", 59254), "")
            rep.Add_SimpleEqual(TextDecoder.Decode("", 61554), "", Math.Round(wallFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62484))
            rep.Add_SimpleEqual(TextDecoder.Decode("", 61554), "", Math.Round(wallFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58636))
            rep.Add_SimpleEqual(TextDecoder.Decode("", 62750), TextDecoder.Decode("", 59123), Math.Round(nx0, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62446))
            rep.Add_SimpleText(TextDecoder.Decode("", 57383))
            For px As Integer = 0 To CInt(VelocityD)
                If rc.RES.EL(px) <= rc_rn And rc.RES.EL(px) >= hw2 Then
                    rc.SeismicAb(px, stg_i) = (wpRasized2(px) * wallFactor) + (xRnd(px) * nx0)
                End If
            Next

' Reached by the jump when the water is not above the surface, and by falling through after the
' SeismicAb loop.
ending:
        End Sub
#End Region
    End Class
End Module
