' Converts a strip surcharge into lateral loads on the wall's soil springs for one stage.
' StripSurcharge_CiriaSP95_1993_MEthod places the strip relative to the wall and samples the soil
' for a friction angle. It uses Footing helpers to get two depths and a stress increment, then
' fills one pair of vertical-stress arrays. SurchargeApplyLateralFromVertical reorders the arrays
' and hands them to Surcharge_ApplySVE_toQ, which turns each node's stress into spring loads.
' Those loads are accumulated into solver.SurchargeK and SurchargeL at the stage column.
Option Strict Off
Option Explicit On

Partial Module SoilSpringSetup


    Partial Public Class MseCalculator

        ''' <summary>
        ''' Per node, adds active-spring loads and subtracts passive-spring loads in place, so
        ''' calling it twice for a stage doubles the result. Array param sv2 feeds ActiveSpringsA,
        ''' sv1 feeds ActiveSpringsB, sv4 feeds PassiveSpringsA and sv3 feeds PassiveSpringsB; every
        ''' sv array must be indexable over firstNode..lastNode.
        ''' </summary>
        Public Shared Sub Surcharge_ApplySVE_toQ(ByRef solver As WallAnalysis.WallSolver, ByRef stageIndex As Integer, ByRef settings As StageListHelpers.StageSettings, ByRef sv1() As Double, ByRef sv2() As Double, ByRef sv3() As Double, ByRef sv4() As Double, ByRef firstNode As Integer, ByRef lastNode As Integer, ByRef wall As WallAnalysis.RetainingWall)


            ' settings.LateralPressureMode selects the coefficient helper: the Ko form, the
            ' combined Ka/Ko form, or the Ka form.
            If settings.LateralPressureMode = BinaryResources.GetInt(0) Then
                For xf As Integer = firstNode To lastNode Step BinaryResources.GetInt(0)
                    solver.SurchargeK(xf, stageIndex) += SurchargeOnSpringFromKoSV(solver.ActiveSpringsA(xf), stageIndex, sv2(xf), wall)
                    solver.SurchargeL(xf, stageIndex) += SurchargeOnSpringFromKoSV(solver.ActiveSpringsB(xf), stageIndex, sv1(xf), wall)
                    ' Passive contributions are subtracted from the same K and L totals the active
                    ' ones add to, so each stored value is the net of both.
                    solver.SurchargeK(xf, stageIndex) -= SurchargeOnSpringFromKoSV(solver.PassiveSpringsA(xf), stageIndex, sv4(xf), wall)
                    solver.SurchargeL(xf, stageIndex) -= SurchargeOnSpringFromKoSV(solver.PassiveSpringsB(xf), stageIndex, sv3(xf), wall)
                Next
            ElseIf settings.LateralPressureMode = BinaryResources.GetInt(19) Then
                For xf As Integer = firstNode To lastNode Step BinaryResources.GetInt(0)
                    ' Only this variant also receives settings.
                    solver.SurchargeK(xf, stageIndex) += SurchargeOnSpringFromKaKoSV(solver.ActiveSpringsA(xf), stageIndex, sv2(xf), wall, settings)
                    solver.SurchargeL(xf, stageIndex) += SurchargeOnSpringFromKaKoSV(solver.ActiveSpringsB(xf), stageIndex, sv1(xf), wall, settings)
                    solver.SurchargeK(xf, stageIndex) -= SurchargeOnSpringFromKaKoSV(solver.PassiveSpringsA(xf), stageIndex, sv4(xf), wall, settings)
                    solver.SurchargeL(xf, stageIndex) -= SurchargeOnSpringFromKaKoSV(solver.PassiveSpringsB(xf), stageIndex, sv3(xf), wall, settings)
                Next
            Else
                ' Any mode value other than the two tested falls through to the Ka form.
                For xf As Integer = firstNode To lastNode Step BinaryResources.GetInt(0)
                    solver.SurchargeK(xf, stageIndex) += SurchargeOnSpringFromKaSV(solver.ActiveSpringsA(xf), stageIndex, sv2(xf), wall)
                    solver.SurchargeL(xf, stageIndex) += SurchargeOnSpringFromKaSV(solver.ActiveSpringsB(xf), stageIndex, sv1(xf), wall)
                    solver.SurchargeK(xf, stageIndex) -= SurchargeOnSpringFromKaSV(solver.PassiveSpringsA(xf), stageIndex, sv4(xf), wall)
                    solver.SurchargeL(xf, stageIndex) -= SurchargeOnSpringFromKaSV(solver.PassiveSpringsB(xf), stageIndex, sv3(xf), wall)
                Next
            End If

            'Vertical loads
            'revert the sign because negative surcharge generates STRESSES, whereas positive surcharge generates

        End Sub



        ''' <summary>
        ''' The reordered argument list means caller SV1 reaches ActiveSpringsA, SV2 ActiveSpringsB,
        ''' SV3 PassiveSpringsA and SV4 PassiveSpringsB. Nodes run up to the RES.EL upper bound on
        ''' the resource-given dimension, and wall is passed as Nothing.
        ''' </summary>
        Public Shared Sub SurchargeApplyLateralFromVertical(ByRef solver As WallAnalysis.WallSolver, ByRef stageIndex As Integer, ByRef settings As StageListHelpers.StageSettings, ByRef sv1() As Double, ByRef sv2() As Double, ByRef sv3() As Double, ByRef sv4() As Double)
            Surcharge_ApplySVE_toQ(solver, stageIndex, settings, sv2, sv1, sv4, sv3, BinaryResources.GetInt(1), solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1)), Nothing)
        End Sub


        Public Shared Sub StripSurcharge_CiriaSP95_1993_MEthod(ByRef stageIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef section As SummaryTableBuilder.DesignSection, ByRef settings As StageListHelpers.StageSettings, ByRef strip As SurchargeCalculations.Surcharge, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef FD_WIDTH As Double, ByRef project As CountryLookup.ProjectModel)


            Dim X_1_FootingLeftX = strip.GetX(BinaryResources.GetInt(0))
            Dim ZSurfaceSurcharge = strip.GetZ(BinaryResources.GetInt(0), stageIndex)
            Dim ZFotingLvSurcharge = strip.GetZ(BinaryResources.GetInt(1), stageIndex)
            Dim ZConfinLeft = strip.GetStageZ(BinaryResources.GetInt(0), stageIndex)
            Dim ZConfinRight = strip.GetStageZ(BinaryResources.GetInt(1), stageIndex)
            Dim ZInclusLeft = strip.GetStageZ(BinaryResources.GetInt(0), stageIndex)
            ' By default the first strip point is the edge measured from, and the far end is the
            ' wall's x.
            Dim X_2_FooritingRightX As Double = solver.RES.x

            ' Strip width, independent of point order: points at 4 and 7 give 3.
            Dim B_Bet_i10x = Math.Abs(strip.GetX(BinaryResources.GetInt(0)) - strip.GetX(BinaryResources.GetInt(1)))

            ' Stays -1 unless the strip orientation below swaps the edges.
            Dim iSideToCheck As Integer = -1
            Dim oSoil As BoringHelpers.Boring = section.BoringAtX(solver.XCoordinate(), stageIndex, soils)
            ' When the second strip point lies beyond the wall x, the two points swap roles for x,
            ' surface level, footing level and stage levels. iSideToCheck then changes, which
            ' selects the other pair of stress arrays.
            If strip.GetX(BinaryResources.GetInt(1)) > solver.RES.x Then
                X_1_FootingLeftX = strip.GetX(BinaryResources.GetInt(1))
                ZSurfaceSurcharge = strip.GetZ(BinaryResources.GetInt(1), stageIndex)
                ZFotingLvSurcharge = strip.GetZ(BinaryResources.GetInt(0), stageIndex)
                ZInclusLeft = strip.GetStageZ(BinaryResources.GetInt(1), stageIndex)
                X_2_FooritingRightX = solver.RES.x
                iSideToCheck = BinaryResources.GetInt(0)
                ZConfinRight = strip.GetStageZ(BinaryResources.GetInt(0), stageIndex)
                ZConfinLeft = strip.GetStageZ(BinaryResources.GetInt(1), stageIndex)
            End If
            ' Horizontal offset from the chosen strip point to the wall: 7.5 and 10 give 2.5.
            Dim x_d = Math.Abs(X_2_FooritingRightX - X_1_FootingLeftX)

            ' Soil is sampled at that strip point, offset below the surcharge surface, and only
            ' its friction angle is used afterwards.
            Dim oNewPoint = UnitConversions.SoilAt_XYZ(stageIndex, X_1_FootingLeftX, ZSurfaceSurcharge - BinaryResources.GetDouble(241), settings, oSoil, soils, codeSet, BinaryResources.GetInt(0) <> 0, section, section.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project)

            ' This instance exists to reach the CIRIA helper methods.
            Dim tmp = New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)

            Dim CIRIA_ZZ = tmp.CIRIA_METHOD_depthA(x_d, oNewPoint.FrictionAngle)

            ' A footing set below or above the surface narrows the width by the level difference
            ' times a cosine term. For example, width 3, difference 1 and cosine 0.5 give 2.5, and
            ' the result is then floored at a resource minimum.
            If ZFotingLvSurcharge <> ZSurfaceSurcharge Then
                Dim deltavert = ZFotingLvSurcharge - ZSurfaceSurcharge
                B_Bet_i10x = B_Bet_i10x - deltavert * Math.Cos(BinaryResources.GetDouble(231) + oNewPoint.FrictionAngle / BinaryResources.GetDouble(11))
                B_Bet_i10x = Math.Max(B_Bet_i10x, BinaryResources.GetDouble(16))
            End If

            Dim CIRIA_ZZ_TETA = CDbl(tmp.CIRIA_METHOD_depthCD(x_d, B_Bet_i10x, oNewPoint.FrictionAngle))

            ' Stress increment from both depths, the adjusted width and the friction angle.
            Dim incremento_reattivo = tmp.CIRIA_Pn_Footing_Svo(ZInclusLeft, x_d, B_Bet_i10x, CIRIA_ZZ, CIRIA_ZZ_TETA, oNewPoint.FrictionAngle)

            ' Scaled by FD_WIDTH unless it equals the resource default.
            If FD_WIDTH <> BinaryResources.GetDouble(9) Then
                incremento_reattivo = incremento_reattivo * FD_WIDTH
            End If

            SurfaceCalculations.Y_SurfaceNoWalls(solver.XCoordinate(), settings)
            ' Both depths become elevations below the surcharge surface: surface 10 and depth 2
            ' give 8.
            Dim ZIncluSurf = ZSurfaceSurcharge - CIRIA_ZZ
            Dim ZconfinSurf = ZSurfaceSurcharge - CIRIA_ZZ_TETA

            Dim upperBound As Integer = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
            ' All four arrays share one size derived from RES.EL, and they start at zero.
            Dim SV1 = New Double(upperBound + BinaryResources.GetInt(0) - 1) {}
            Dim SV2 = New Double(upperBound + BinaryResources.GetInt(0) - 1) {}

            Dim SV3 = New Double(upperBound + BinaryResources.GetInt(0) - 1) {}
            Dim SV4 = New Double(upperBound + BinaryResources.GetInt(0) - 1) {}

            ' Differing confinement levels use the overload that also receives both levels.
            If ZConfinLeft <> ZConfinRight Then
                ' Only one pair is filled; the other stays zero, so its springs receive no load.
                If iSideToCheck <= BinaryResources.GetInt(1) Then
                    tmp.CIRIA_SetSVinc(solver, SV1, SV2, ZIncluSurf, ZconfinSurf, incremento_reattivo, ZConfinLeft, ZConfinRight)
                Else
                    tmp.CIRIA_SetSVinc(solver, SV3, SV4, ZIncluSurf, ZconfinSurf, incremento_reattivo, ZConfinLeft, ZConfinRight)
                End If
            Else
                If iSideToCheck <= BinaryResources.GetInt(1) Then
                    tmp.CIRIA_SetSVinc(solver, SV1, SV2, ZIncluSurf, ZconfinSurf, incremento_reattivo)
                Else
                    tmp.CIRIA_SetSVinc(solver, SV3, SV4, ZIncluSurf, ZconfinSurf, incremento_reattivo)
                End If
            End If

            ' The four arrays go on to become spring loads for this stage.
            SurchargeApplyLateralFromVertical(solver, stageIndex, settings, SV1, SV2, SV3, SV4)

        End Sub


    End Class

End Module
