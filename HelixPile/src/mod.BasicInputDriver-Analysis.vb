''' <summary>
''' Rewrites the spring stiffnesses and earth pressures held by a WallSolver for one wall, phase and
''' load case, choosing a treatment from the wall type and the number of supports. Analyze is the
''' entry point: it calls SoilSpringSetup to modify springs, drive Ka or Ka-Ko pressures and set
''' minimum pressures and spring R, then hands over to the soldier-pile or sheet-pile driver. Each
''' driver applies Peck, or the Ka-Ko apparent pressure, when at least one support exists, then
''' dispatches by support count. The per-count helpers either multiply spring R values over a range
''' of indices or integrate the pressures already on the solver and replace them with a trapezoidal
''' or piecewise-linear profile scaled from that integral. The helpers receive the caller's iPhase
''' in their parameter named iMat and the caller's iCase in their parameter named iPhase, and pass
''' them on in those same slots.
''' </summary>
Module WallAnalysisHelpers
    Public Class WallAnalyzer
        ''' <summary>
        ''' Used only to turn 50 into 0.05 for the two-support limit when UnitSystem is 1.
        ''' </summary>
        Private Const mm2m As Double = 0.001 ' millimetres to metres
        ' Pressure multiplier handed to MODIFY_WALLsprings_ChangeKa: every other caller of it passes this
        ' hidden number in that place (SoilSpringSetup.26, .30, .32, .68).
        Private ReadOnly ApproachingDistance05h As Double = BinaryResources.GetDouble(9)
        ' Spring multipliers from the surface to a quarter of the excavation depth and from there to the
        ' excavation level. Guess from the callers' comment (multiply springs by 1/0.51 but only between
        ' Surface and iFirstSpring): the upper part by 1/0.51, the lower part unchanged.
        Private Const UpperREstimator As Double = 1 / 0.51
        ''' <summary>
        ''' Paired with UpperREstimator in the soldier-pile Within02H helper and in the sheet-pile
        ''' Within03H and 1Top_2UpperHalf helpers. The boundary index between the two ranges gets
        ''' its A spring scaled by the first call and its B spring by the second, so no spring there
        ''' is scaled twice.
        ''' </summary>
        Private Const QuarterToLowerREstimator As Double = 1.0

        ''' <summary>
        ''' Every argument is passed ByRef, so a callee that reassigns one changes the caller's
        ''' variable. WallSectionsOfSuitableKP and KIParameters reach only the spring modification
        ''' call; the rest are forwarded to the wall drivers. The SoilSpringSetup and
        ''' EquationSettings calls below run before the wall driver, so the integrations in the
        ''' driver helpers read the pressures those calls have left on d1.
        ''' </summary>
        Sub Analyze(ByRef d1 As WallAnalysis.WallSolver,
                    ByRef iMat As Integer,
                    ByRef iCase As Integer,
                    ByRef iPhase As Integer,
                    ByRef pr0 As SummaryTableBuilder.DesignSection,
                    ByRef SoilProfile As StageListHelpers.StageSettings,
                    ByRef ExcavationID As String,
                    ByRef Use50PercentClay As Boolean,
                    ByRef mClay As Double,
                    ByRef DIESEL As FormulaFormatting.FractionBuilder,
                    ByRef WallSectionsOfSuitableKP As List(Of EarthPressure.SoilLayer2),
                    ByRef KIParameters As WallAnalysis.RetainingWall,
                    ByRef lsWallSectionsWithPassivePiles As List(Of EarthPressure.SoilLayer2),
                    ByRef PhaseMD As CountryLookup.ProjectModel)

            ' Modify Wall Springs at Penetration
            Call SoilSpringSetup.MODIFY_WALLsprings_ChangeKa(iMat, d1, iPhase,
                                                        pr0.SoilChanges, SoilProfile, pr0.ProjectInfo.UnitSystem, WallSectionsOfSuitableKP, pr0.ProjectInfo, False,
                                                        KIParameters,
                                                        ApproachingDistance05h)

            ' The same SoilProfile.y = 3 test is repeated in both wall drivers, where it chooses
            ' SetApparentBetweenKaKo instead of Drive_Peck, so the Ka-Ko path stays consistent
            ' from start to finish.
            If SoilProfile.y = 3 Then
                ' The Ka-Ko ratio comes from SoilProfile; the Ka path takes no ratio.
                Call SoilSpringSetup.Drive_KaKo(iPhase, d1, iCase, SoilProfile.KaKoRatio)
            Else
                Call SoilSpringSetup.Drive_Ka(iPhase, d1, iCase)
            End If

            ' Activate Boundary Pressures - Minimum Active Pressures
            Call SoilProfile.EquationSettings.SetMinActivePressures(d1, iPhase, iCase, SoilProfile, pr0, iMat, -1)
            ' Runs after the minimum active pressures are set and before any driver rescales R
            ' values, so the helpers multiply whatever minimum R this call leaves.
            Call SoilProfile.EquationSettings.SetSpringMinR(d1, iPhase, iCase, SoilProfile, pr0, iMat)


            ' Check Wall Type : Driver Procedure for Soldier Piles, Sheet Piles or Bored Piles (lumped)
            If pr0.GetWallSection(iMat, PhaseMD).y = 0 Then
                ' A wall section whose y value is 0 takes the soldier-pile path; any other value,
                ' including a negative one, takes the sheet-pile path.
                Call Analyze_SoldierPileWall(d1, iMat, iCase, iPhase, pr0, SoilProfile, ExcavationID, Use50PercentClay, mClay, DIESEL, lsWallSectionsWithPassivePiles)
            Else
                Call Analyze_SheetPileWall(d1, iMat, iCase, iPhase, pr0, SoilProfile, ExcavationID, Use50PercentClay, mClay, DIESEL, lsWallSectionsWithPassivePiles)
            End If


        End Sub
        ''' <summary>
        ''' Gets the supports acting on the wall in this phase, applies Peck or the Ka-Ko apparent
        ''' pressure when there is at least one, then picks a helper by support count. The entries
        ''' of the list are indices into pr0.Supports2, and position 0 is read as the top support by
        ''' the one- and two-support helpers.
        ''' </summary>
        Sub Analyze_SoldierPileWall(
        ByRef d1 As WallAnalysis.WallSolver,
        ByRef iMat As Integer,
        ByRef iCase As Integer,
        ByRef iPhase As Integer,
        ByRef pr0 As SummaryTableBuilder.DesignSection,
        ByRef SoilProfile As StageListHelpers.StageSettings,
        ByRef ExcavationID As String,
        ByRef Use50PercentClay As Boolean,
        ByRef mClay As Double,
        ByRef DIESEL As FormulaFormatting.FractionBuilder,
        ByRef lsWallSectionsWithPassivePiles As List(Of EarthPressure.SoilLayer2))
            'get list of supports on the wall
            Dim ls As New List(Of Integer)

            ' The empty list created on the line above is replaced by this result.
            ls = pr0.ListOfSupportsAtWall(iMat, iPhase, True, True)


            'check number of supports
            Dim iSupp As Integer = ls.Count

            ' Apply Peck on Excavation Levels
            If iSupp > 0 Then
                If SoilProfile.y = 3 Then
                    ' Ka-Ko profiles get their own apparent trapezoid instead of Drive_Peck; the
                    ' count-based helpers below then run in both cases.
                    Call SetApparentBetweenKaKo(d1, iMat, iCase, iPhase, pr0, SoilProfile, ExcavationID, Use50PercentClay, mClay, DIESEL)
                Else
                    Call SoilSpringSetup.Drive_Peck(iPhase, d1, iCase, SoilProfile.mClay, SoilProfile.Use50PerCentLimitStiffProfiles, ExcavationID, "", Use50PercentClay, mClay, DIESEL, lsWallSectionsWithPassivePiles, pr0.ProjectInfo,
                                    SoilProfile.gp)
                End If
            End If

            ' Counts group as 0, 1, 2, 3 to 4, and 5 or more; Count can never be negative, so Case
            ' Else only ever sees five or more.
            Select Case iSupp

                Case 1
                    Call SoldierPile_SingleSupport(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)
                Case 2
                    Call SoldierPile_TwoSupports(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)

                Case 3, 4
                    Call SoldierPile_ThreeFourSupports(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)

                ' With no supports the Peck step above was skipped as well, so only the pressures
                ' set in Analyze remain.
                Case 0
                    'no wall springs case
                Case Else
                    Call SoldierPile_FiveOrMoreSupports(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)
            End Select

        End Sub

        ''' <summary>
        ''' Classifies the single support by how far below the surface it sits, as a fraction of the
        ''' excavation depth ds. If ds is 0, x1 becomes infinite or NaN; both fail the first three
        ''' tests, so the trapezoidal branch runs.
        ''' </summary>
        Sub SoldierPile_SingleSupport(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)
            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur As Double = d1.RES.EL(iSur)
            Dim ds As Double = ZSur - ZEx
            ' Example: ZSur 0, ZEx -10 and a support at -3 give ds 10 and x1 0.3. A value above 1
            ' means the support lies below the excavation level. iFirstSpring is the solver index
            ' nearest the support and is used only in the last branch.
            Dim x1 As Double = (ZSur - pr0.Supports2(supports(0)).Elevation) / ds, iFirstSpring As Integer = WallDesign.Find_iAtEL(d1, pr0.Supports2(supports(0)).Elevation)

            ' The bands are x1 up to 0.2 (nothing changed), above 0.2 up to 0.8, above 0.8 up to
            ' 5, and above 5. Each lower bound is exclusive, so a value of exactly 0.2 or 0.8
            ' falls in the lower band.
            If x1 <= 0.2 Then
                ' custom pressures
            ElseIf x1 > 0.2 And x1 <= 0.8 Then
                ' multiply springs by 1/0.51 but only between Surface and iFirstSpring
                Call SoldierPile_SingleSupportWithin02H(d1, iPhase, iSur, iex, iCase)
            ElseIf x1 > 0.8 And x1 <= 5 Then
                ' multiply springs by 1/0.447 but only between Surface and iFirstSpring
                Call SoldierPile_SingleSupportWithin03H(d1, iPhase, iSur, iex, iCase)
            Else
                ' place trapezoidals
                Call SoldierPile_SingleSupportGreater03H(d1, iPhase, iFirstSpring, iSur, iex, iCase)

            End If

        End Sub
        ''' <summary>
        ''' Splits the span from surface to excavation at a quarter of its depth. R values from iSur
        ''' to iQuarter are multiplied by UpperREstimator and those from iQuarter to iex by
        ''' QuarterToLowerREstimator. The phase/case choice in MultiplyWallSpringR is made by the
        ''' caller's iCase, which arrives here as iPhase.
        ''' </summary>
        Sub SoldierPile_SingleSupportWithin02H(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' approachdistance
            Dim ZSur = r.RES.EL(iSur), zEx = r.RES.EL(iex), ds = ZSur - zEx
            ' Example: ZSur 0 and ZEx -10 give ds 10, so iQuarter is the index found at -2.5.
            Dim iQuarter = WallDesign.Find_iAtEL(r, ZSur - 0.25 * ds)
            Dim f As Double
            f = UpperREstimator
            Call MultiplyWallSpringR(f, r, iSur, iQuarter, iPhase, iMat)
            f = QuarterToLowerREstimator
            Call MultiplyWallSpringR(f, r, iQuarter, iex, iPhase, iMat)
        End Sub

        ''' <summary>
        ''' Same quarter split as Within02H, but with fixed factors: 447 * 0.01 = 4.47 above the
        ''' quarter point and 431 * 0.01 = 4.31 below it.
        ''' </summary>
        Sub SoldierPile_SingleSupportWithin03H(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' approachdistance
            Dim ZSur = r.RES.EL(iSur), iEx_Z = r.RES.EL(iex), ds = ZSur - iEx_Z
            Dim iQuarter = WallDesign.Find_iAtEL(r, ZSur - 0.25 * ds)
            Dim f As Double, f2 As Double
            f = 447 * 0.01
            f2 = 431 * 0.01
            Call MultiplyWallSpringR(f, r, iSur, iQuarter, iPhase, iMat)
            Call MultiplyWallSpringR(f2, r, iQuarter, iex, iPhase, iMat)
        End Sub

        ''' <summary>
        ''' Replaces the pressures with a Peck trapezoid whose height is 1.2 times the mean of the
        ''' integrated pressure over the excavated depth. The integration runs from index 0 to iex,
        ''' not from iSur.
        ''' </summary>
        Sub SoldierPile_SingleSupportGreater03H(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iFirstSpring As Integer, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' get the integration of last y springs
            Dim rP = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur = r.RES.EL(iSur), iEx_Z = r.RES.EL(iex), ds = ZSur - iEx_Z
            ' Example: rP 120 over ds 10 gives Peck 1.2 * 120 / 10 = 14.4.
            Dim Peck = 1.2 * rP / ds

            ' Splits ds at the support spring. Example: ZSur 0, support spring at -6 and
            ' excavation at -10 give 6 above and 4 below, which add up to ds.
            Dim zAbovengwl = ZSur - r.RES.EL(iFirstSpring), zBelowNGWl = r.RES.EL(iFirstSpring) - iEx_Z

            ' place new pressures
            Call SoilSpringSetup.Drive_PlaceTrapezoidalPressures(iMat, iPhase, r, iSur, iex, ds, zAbovengwl, zBelowNGWl, Peck)
        End Sub

        ''' <summary>
        ''' Chooses between scaling springs, when the top support is close to the surface and the
        ''' second is in the upper quarter, and a Peck trapezoid between the two supports. positions
        ''' 0 and 1 of the list are taken as the top and second supports.
        ''' </summary>
        Sub SoldierPile_TwoSupports(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)

            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur As Double = d1.RES.EL(iSur)
            Dim ds As Double = ZSur - ZEx

            Dim iTop As Integer = WallDesign.Find_iAtEL(d1, pr0.Supports2(supports(0)).Elevation)
            Dim iMid As Integer = WallDesign.Find_iAtEL(d1, pr0.Supports2(supports(1)).Elevation)

            Dim lim As Double = 5.07

            ' With UnitSystem 1 the limit is 50 * 0.001 = 0.05; any other unit system keeps 5.07.
            If pr0.ProjectInfo.UnitSystem = 1 Then lim = 50 * mm2m

            Dim ZTop As Double = pr0.Supports2(supports(0)).Elevation, ZMid As Double = pr0.Supports2(supports(1)).Elevation
            Dim xTop As Double = (ZSur - ZTop) / ds, xMid As Double = (ZSur - ZMid) / ds
            Dim diffTopSur As Double = ZSur - ZTop
            ' All four tests must hold. Example with UnitSystem 1: ZSur 0, ZEx -10, top support at
            ' -0.03 and second at -2 give xTop 0.003, diffTopSur 0.03 (not more than 0.05) and
            ' xMid 0.2, so the spring-scaling branch runs. xMid > 0 requires the second support to
            ' lie below the surface.
            If xTop <= 0.2 And diffTopSur <= lim And xMid <= 0.25 And xMid > 0 Then
                ' Math.Max takes the larger of the top-support and surface indices, so the scaled
                ' range does not start before the surface index.
                Call SoldierPile_TwoSupports_1Top_2UpperHalf(d1, iPhase, Math.Max(iTop, iSur), iMid, iex, iCase)
            Else
                ' if top spring is below 0.2h from surface, proceed normally
                ' if tow springs are close then shift the 2nd to middle-half of excact
                ' the rest of procedure in next chapters
                If iTop <> iSur Then

                    ' Runs only when the top support's index differs from the surface index; when
                    ' they coincide, neither branch changes anything.
                    Call SoldierPile_TwoSupports_2ndCloseToMiddleHalf(d1, iPhase, iSur, iTop, iMid, iex, iCase)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Scales R from the top index to the second support by 4.47 and from there to the
        ''' excavation by 4.31, using the same A/B boundary handling as the quarter-split helpers.
        ''' </summary>
        Sub SoldierPile_TwoSupports_1Top_2UpperHalf(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iTop As Integer, ByRef iMid As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' approachdistance
            Dim ZSur = r.RES.EL(iTop), zEx = r.RES.EL(iex)
            Dim f As Double, f2 As Double
            f = 447 * 0.01
            f2 = 431 * 0.01
            Call MultiplyWallSpringR(f, r, iTop, iMid, iPhase, iMat)
            Call MultiplyWallSpringR(f2, r, iMid, iex, iPhase, iMat)
        End Sub

        ''' <summary>
        ''' Integrates the existing pressures and spreads them as a trapezoid whose sloped parts are
        ''' d1 (surface to top support) and d3 (second support to excavation).
        ''' </summary>
        Sub SoldierPile_TwoSupports_2ndCloseToMiddleHalf(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iTop As Integer, ByRef iMid As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' get the integration of last y springs

            Dim rP = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur As Double = r.RES.EL(iSur), zEX As Double = r.RES.EL(iex), ds = ZSur - zEX
            Dim d1 As Double = ZSur - r.RES.EL(iTop), d3 = r.RES.EL(iMid) - zEX

            ' Example: rP 100, ds 10, d1 2 and d3 3 give 120 / (12 - 5), about 17.14. The
            ' denominator is 0 when d1 + d3 equals 1.2 * ds.
            Dim Peck = 1.2 * rP / (1.2 * ds - d1 - d3)

            'place new pressures  
            Call SoilSpringSetup.Drive_PlaceTrapezoidalPressures(iMat, iPhase, r, iSur, iex, ds, d1, d3, Peck)

        End Sub

        ''' <summary>
        ''' Finds the first support after position 0 that lies below the surface and pairs it with a
        ''' lower support, then places a Peck trapezoid between them. If no such support is found,
        ''' nothing is changed.
        ''' </summary>
        Sub SoldierPile_ThreeFourSupports(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)
            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur = d1.RES.EL(iSur)

            Dim UnitSystem = pr0.ProjectInfo.UnitSystem

            ' find first support below surface
            '' first, find in overall wall supports , the supports possibly under the surface
            Dim iFirstBelSurface As Integer = -1
            ' Starts at position 1, so the support at position 0 is never tested here.
            For iSupp = 1 To supports.Count - 1
                ' if this one is below iSurface
                Dim ZSupp = pr0.Supports2(supports(iSupp)).Elevation
                If ZSupp < ZSur Then
                    ' Stores the Supports2 index held in the list, not the list position; it is
                    ' used directly as an index into pr0.Supports2 below.
                    iFirstBelSurface = supports(iSupp)
                    Exit For
                End If
            Next


            ' find last support that affects places new pressures across
            If iFirstBelSurface >= 0 Then
                ' For three supports this is position 2, and for four it is position 3, the last
                ' entry in both cases.
                Dim iSecondTopSupport As Integer = supports.Count - 1

                'check if is 2nd tier excavation and modify if needed
                If supports.Count = 4 Then iSecondTopSupport = 3

                'compute and place new pressures
                Dim ZSecondTopSupport = pr0.Supports2(supports(iSecondTopSupport)).Elevation
                Dim iTopSPring = WallDesign.Find_iAtEL(d1, pr0.Supports2(iFirstBelSurface).Elevation)
                Dim iSecondTopSpring = WallDesign.Find_iAtEL(d1, ZSecondTopSupport)
                ' Passes iPhase and iCase into the helper's iMat and iPhase slots, as the other
                ' dispatchers do.
                Call SoldierPile_MultipleSupports(d1, iPhase, iSur, iTopSPring, iSecondTopSpring, iex, iCase)

            End If
        End Sub

        ''' <summary>
        ''' Same search as the three-to-four case, but the lower support is always the second to
        ''' last in the list.
        ''' </summary>
        Sub SoldierPile_FiveOrMoreSupports(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)
            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur = d1.RES.EL(iSur)

            Dim UnitSystem = pr0.ProjectInfo.UnitSystem

            ' find first support below surface
            '' first, find in overall wall supports , the supports possibly under the surface
            Dim iFirstBelSurface As Integer = -1
            For iSupp = 1 To supports.Count - 1
                ' if this one is below iSurface
                Dim ZSupp = pr0.Supports2(supports(iSupp)).Elevation
                If ZSupp < ZSur Then
                    iFirstBelSurface = supports(iSupp)
                    Exit For
                End If
            Next


            ' find last support that affects places new pressures across
            If iFirstBelSurface >= 0 Then
                ' Example: with six supports this reads position 4.
                Dim ZSecondTopSupport = pr0.Supports2(supports(supports.Count - 2)).Elevation

                'compute and place new pressures
                Dim iTopSPring = WallDesign.Find_iAtEL(d1, pr0.Supports2(iFirstBelSurface).Elevation)
                Dim iSecondTopSpring = WallDesign.Find_iAtEL(d1, ZSecondTopSupport)
                Call SoldierPile_MultipleSupports(d1, iPhase, iSur, iTopSPring, iSecondTopSpring, iex, iCase)
            End If
        End Sub

        ''' <summary>
        ''' Uses the same Peck formula as the two-support trapezoid, with d3 measured from the lower
        ''' chosen support to the excavation. If iTop and iSecondTop swap order, d1 + d3 can exceed
        ''' ds and the trapezoid overlaps itself.
        ''' </summary>
        Sub SoldierPile_MultipleSupports(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iTop As Integer, ByRef iSecondTop As Integer, ByRef iex As Integer, ByRef iPhase As Integer)

            ' get the integration of last y springs
            Dim rP = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur As Double = r.RES.EL(iSur), zEX = r.RES.EL(iex), ds = ZSur - zEX
            Dim d1 As Double = ZSur - r.RES.EL(iTop), d3 = r.RES.EL(iSecondTop) - zEX

            ' Example: rP 100, ds 10, d1 1 and d3 2 give 120 / (12 - 3), about 13.33.
            Dim Peck = 1.2 * rP / (1.2 * ds - d1 - d3)

            'place new pressures
            Call SoilSpringSetup.Drive_PlaceTrapezoidalPressures(iMat, iPhase, r, iSur, iex, ds, d1, d3, Peck)

        End Sub
        ''' <summary>
        ''' Repeats the soldier-pile driver step for step: same support list, same Peck or Ka-Ko
        ''' choice and same count bands. Only the sheet-pile helpers it calls differ.
        ''' </summary>
        Sub Analyze_SheetPileWall(
        ByRef d1 As WallAnalysis.WallSolver,
        ByRef iMat As Integer,
        ByRef iCase As Integer,
        ByRef iPhase As Integer,
        ByRef pr0 As SummaryTableBuilder.DesignSection,
        ByRef SoilProfile As StageListHelpers.StageSettings,
        ByRef ExcavationID As String,
        ByRef Use50PercentClay As Boolean,
        ByRef mClay As Double,
        ByRef DIESEL As FormulaFormatting.FractionBuilder,
        ByRef lsWallSectionsWithPassivePiles As List(Of EarthPressure.SoilLayer2))
            'get list of supports on the wall
            Dim ls As New List(Of Integer)
            ' The list from the line above is replaced, as in the soldier-pile driver.
            ls = pr0.ListOfSupportsAtWall(iMat, iPhase, True, True)
            'check number of supports
            Dim iSupp As Integer = ls.Count

            ' Apply Peck on Excavation Levels
            If iSupp > 0 Then
                If SoilProfile.y = 3 Then
                    Call SetApparentBetweenKaKo(d1, iMat, iCase, iPhase, pr0, SoilProfile, ExcavationID, Use50PercentClay, mClay, DIESEL)
                Else
                    Call SoilSpringSetup.Drive_Peck(iPhase, d1, iCase, SoilProfile.mClay, SoilProfile.Use50PerCentLimitStiffProfiles, ExcavationID, "", Use50PercentClay, mClay, DIESEL, lsWallSectionsWithPassivePiles, pr0.ProjectInfo,
                                    SoilProfile.gp)
                End If
            End If


            ' Zero supports leave the pressures from Analyze; five or more fall to Case Else.
            Select Case iSupp

                Case 1
                    Call SheetPile_SingleSupport(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)
                Case 2
                    Call SheetPile_TwoSupports(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)

                Case 3, 4
                    Call SheetPile_ThreeFourSupports(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)

                Case 0
                    'no wall springs case
                Case Else
                    Call SheetPile_FiveOrMoreSupports(ls, iPhase, d1, iCase, iMat, pr0, SoilProfile)
            End Select

        End Sub
        ''' <summary>
        ''' Uses the same x1 fraction and bands as the soldier-pile version; only the helpers
        ''' differ. A ds of 0 again sends the case to the last branch.
        ''' </summary>
        Sub SheetPile_SingleSupport(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)
            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur As Double = d1.RES.EL(iSur)
            Dim ds As Double = ZSur - ZEx
            Dim x1 As Double = (ZSur - pr0.Supports2(supports(0)).Elevation) / ds, iFirstSpring As Integer = WallDesign.Find_iAtEL(d1, pr0.Supports2(supports(0)).Elevation)

            ' Example: ZSur 0, ZEx -10 and a support at -9 give x1 0.9, the third band.
            If x1 <= 0.2 Then
                ' custom pressures
            ElseIf x1 > 0.2 And x1 <= 0.8 Then
                ' multiply springs by 1/0.51 but only between Surface and iFirstSpring
                Call SheetPile_SingleSupportWithin02H(d1, iPhase, iSur, iex, iCase)
            ElseIf x1 > 0.8 And x1 <= 5 Then
                ' multiply springs by 1/0.447 but only between Surface and iFirstSpring
                Call SheetPile_SingleSupportWithin03H(d1, iPhase, iSur, iex, iCase)
            Else
                ' place trapezoidals
                Call SheetPile_SingleSupportGreater03H(d1, iPhase, iFirstSpring, iSur, iex, iCase)

            End If

        End Sub
        ''' <summary>
        ''' Quarter split with factors 0.845 above and 0.846 below, so sheet-pile springs in this
        ''' band are reduced rather than raised.
        ''' </summary>
        Sub SheetPile_SingleSupportWithin02H(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' approachdistance
            Dim ZSur = r.RES.EL(iSur), zEx = r.RES.EL(iex), ds = ZSur - zEx
            Dim iQuarter = WallDesign.Find_iAtEL(r, ZSur - 0.25 * ds)
            Dim f As Double
            f = 0.845
            Call MultiplyWallSpringR(f, r, iSur, iQuarter, iPhase, iMat)
            f = 0.846
            Call MultiplyWallSpringR(f, r, iQuarter, iex, iPhase, iMat)
        End Sub

        ''' <summary>
        ''' Quarter split using UpperREstimator above iQuarter and QuarterToLowerREstimator below
        ''' it, so only the upper range changes.
        ''' </summary>
        Sub SheetPile_SingleSupportWithin03H(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' approachdistance
            Dim ZSur = r.RES.EL(iSur), zEx = r.RES.EL(iex), ds = ZSur - zEx
            Dim iQuarter = WallDesign.Find_iAtEL(r, ZSur - 0.25 * ds)
            Dim f As Double
            f = UpperREstimator
            Call MultiplyWallSpringR(f, r, iSur, iQuarter, iPhase, iMat)
            f = QuarterToLowerREstimator
            Call MultiplyWallSpringR(f, r, iQuarter, iex, iPhase, iMat)
        End Sub

        ''' <summary>
        ''' Replaces the pressures with a three-point profile: 0 at the surface, Peck at the support
        ''' spring and 0.25 * Peck at the excavation. Peck divides the integral by a weighted
        ''' length: 0.25 of the depth above the support plus 2.34 times the depth below it.
        ''' </summary>
        Sub SheetPile_SingleSupportGreater03H(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iFirstSpring As Integer, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' get the integration of last y springs
            Dim rp = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur = r.RES.EL(iSur), iEx_Z = r.RES.EL(iex), ds = ZSur - iEx_Z
            ' Example: rp 100, ds 10 and a support spring 2 below the surface give 0.25 * 2 + 2.34
            ' * 8 = 19.22, so Peck is about 5.20.
            Dim Peck = rp / (0.25 * (ZSur - r.RES.EL(iFirstSpring)) + 2.34 * (ds - (ZSur - r.RES.EL(iFirstSpring))))

            Dim Pr As New UnitConversions.PressureProfile

            ' Three points, indices 0 to 2, are written after Resize(2), just as four points
            ' follow Resize(3) in the helpers below.
            Call Pr.Resize(2)

            ' Upper Spring load
            Pr.Points(0) = New GraphDrawing2.DataPoint With {
                .Y = ZSur,
                .X = 0
            }

            ' Middle Spring load
            Pr.Points(1) = New GraphDrawing2.DataPoint With {
                .Y = r.RES.EL(iFirstSpring),
                .X = Peck
            }

            ' Bottom Spring load
            Pr.Points(2) = New GraphDrawing2.DataPoint With {
                .Y = iEx_Z,
                .X = 0.25 * Peck
            }

            ' The profile applies over the indices from iSur to iex.
            Call SoilSpringSetup.CustomPressure_ApplyToWall(iMat, iPhase, r, Pr, iSur, iex)
        End Sub

        ''' <summary>
        ''' Same first test as the soldier-pile version. Otherwise it adds a split by depth: a
        ''' second support within 1.11 depths of the surface, with the top within 5, gets a
        ''' four-point profile; any other case gets the low-support profile.
        ''' </summary>
        Sub SheetPile_TwoSupports(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)

            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur As Double = d1.RES.EL(iSur)
            Dim ds As Double = ZSur - ZEx

            Dim iTop As Integer = WallDesign.Find_iAtEL(d1, pr0.Supports2(supports(0)).Elevation)
            Dim iMid As Integer = WallDesign.Find_iAtEL(d1, pr0.Supports2(supports(1)).Elevation)

            Dim lim As Double = 5.07

            If pr0.ProjectInfo.UnitSystem = 1 Then lim = 50 * mm2m

            Dim ZTop As Double = pr0.Supports2(supports(0)).Elevation, ZMid As Double = pr0.Supports2(supports(1)).Elevation
            Dim xTop As Double = (ZSur - ZTop) / ds, xMid As Double = (ZSur - ZMid) / ds
            Dim diffTopSur As Double = ZSur - ZTop
            If xTop <= 0.2 And diffTopSur <= lim And xMid <= 0.25 And xMid > 0 Then
                Call SheetPile_TwoSupports_1Top_2UpperHalf(d1, iPhase, Math.Max(iTop, iSur), iMid, iex, iCase)
            Else
                ' if top spring is below 0.2h from surface, proceed normally
                ' if tow springs are close then shift the 2nd to middle-half of excact
                ' the rest of procedure in next chapters
                If iTop <> iSur Then
                    ' Example: ZSur 0, ZEx -10 and the second support at -11 give xMid 1.1, which
                    ' passes; at -12, xMid is 1.2 and the low-support branch runs.
                    If xMid <= 1.11 And xTop <= 5 Then
                        ' place lower 2 wall springs 10/11 of  iMid to excavation

                        Call SheetPile_TwoSupports_2ndCloseToMiddleHalf(d1, iPhase, iSur, iTop, iMid, iex, iCase)

                    Else
                        Call SheetPile_TwoSupports_LowSupports(d1, iPhase, iSur, iTop, iMid, iex, iCase)

                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Scales R from the top index to the second support by UpperREstimator and leaves the part
        ''' below unchanged, since QuarterToLowerREstimator is 1.0.
        ''' </summary>
        Sub SheetPile_TwoSupports_1Top_2UpperHalf(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iTop As Integer, ByRef iMid As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' approachdistance
            Dim ZSur = r.RES.EL(iTop), zEx = r.RES.EL(iex)
            Dim f As Double, f2 As Double
            f = UpperREstimator
            f2 = QuarterToLowerREstimator
            Call MultiplyWallSpringR(f, r, iTop, iMid, iPhase, iMat)
            Call MultiplyWallSpringR(f2, r, iMid, iex, iPhase, iMat)
        End Sub

        ''' <summary>
        ''' Builds a four-point profile: 0 at the surface, Peck at both support springs and 0.25 *
        ''' Peck at the excavation. d1, d2 and d3 are the depths from the surface to the top,
        ''' between the supports, and from the second support to the excavation.
        ''' </summary>
        Sub SheetPile_TwoSupports_2ndCloseToMiddleHalf(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iTop As Integer, ByRef iMid As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' get the integration of last two y springs
            Dim rp = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur As Double = r.RES.EL(iSur), zEX As Double = r.RES.EL(iex)
            Dim d1 As Double = ZSur - r.RES.EL(iTop), d2 = r.RES.EL(iTop) - r.RES.EL(iMid), d3 = r.RES.EL(iMid) - zEX

            ' Example: rp 100, d1 2, d2 3 and d3 5 give 0.5 + 3 + 11.7 = 15.2, so Peck is about
            ' 6.58.
            Dim Peck = rp / (0.25 * d1 + d2 + 2.34 * d3)

            'place new pressures
            Dim rpr As New UnitConversions.PressureProfile

            ' An argument of 3 is followed by points 0 to 3, four points in all.
            Call rpr.Resize(3)

            Call rpr.SetPoint(0, ZSur, 0)
            Call rpr.SetPoint(1, r.RES.EL(iTop), Peck)
            Call rpr.SetPoint(2, r.RES.EL(iMid), Peck)
            Call rpr.SetPoint(3, zEX, 0.25 * Peck)
            Call SoilSpringSetup.CustomPressure_ApplyToWall(iMat, iPhase, r, rpr, iSur, iex)


        End Sub

        ''' <summary>
        ''' Builds a three-point profile with Peck held from the top support spring down to the
        ''' excavation; the second support is not used in the shape.
        ''' </summary>
        Sub SheetPile_TwoSupports_LowSupports(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iTop As Integer, ByRef iMid As Integer, ByRef iex As Integer, ByRef iPhase As Integer)
            ' get the integration of last two y springs
            Dim rp = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur As Double = r.RES.EL(iSur), zEX As Double = r.RES.EL(iex), ds = ZSur - zEX
            Dim d1 As Double = ZSur - r.RES.EL(iTop)

            ' Example: rp 100, ds 10 and d1 2 give 0.25 * (12 - 2) = 2.5, so Peck is 40.
            Dim Peck = rp / (0.25 * (1.2 * ds - d1))

            Dim rpr As New UnitConversions.PressureProfile

            Call rpr.Resize(2)

            Call rpr.SetPoint(0, ZSur, 0)
            Call rpr.SetPoint(1, r.RES.EL(iTop), Peck)
            Call rpr.SetPoint(2, zEX, Peck)
            Call SoilSpringSetup.CustomPressure_ApplyToWall(iMat, iPhase, r, rpr, iSur, iex)
        End Sub
        ''' <summary>
        ''' Same search as the soldier-pile three-to-four case, but with four supports the lower
        ''' support is position 2, the second to last, while with three it is position 2, the last.
        ''' </summary>
        Sub SheetPile_ThreeFourSupports(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)
            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur = d1.RES.EL(iSur)

            Dim UnitSystem = pr0.ProjectInfo.UnitSystem

            ' find first support below surface
            '' first, find in overall wall supports , the supports possibly under the surface
            Dim iFirstBelSurface As Integer = -1
            For iSupp = 1 To supports.Count - 1
                ' if this one is below iSurface
                Dim ZSupp = pr0.Supports2(supports(iSupp)).Elevation
                If ZSupp < ZSur Then
                    iFirstBelSurface = supports(iSupp)
                    Exit For
                End If
            Next


            ' find last support that affects places new pressures across
            If iFirstBelSurface >= 0 Then
                ' Starts as the last position; only the four-support case below moves it up by
                ' one.
                Dim iSecondTopSupport As Integer = supports.Count - 1

                'check if is 2nd tier excavation and modify if needed
                If supports.Count = 4 Then iSecondTopSupport = 2

                'compute and place new pressures
                Dim ZSecondTopSupport = pr0.Supports2(supports(iSecondTopSupport)).Elevation
                Dim iTopSPring = WallDesign.Find_iAtEL(d1, pr0.Supports2(iFirstBelSurface).Elevation)
                Dim iSecondTopSpring = WallDesign.Find_iAtEL(d1, ZSecondTopSupport)
                Call SheetPile_MultipleSupports(d1, iPhase, iSur, iTopSPring, iSecondTopSpring, iex, iCase)
            End If
        End Sub
        ''' <summary>
        ''' The first support below the surface, skipping position 0, is paired with the second to
        ''' last support in the list; if none lies below the surface, nothing changes.
        ''' </summary>
        Sub SheetPile_FiveOrMoreSupports(ByRef supports As List(Of Integer), ByRef iPhase As Integer, ByRef d1 As WallAnalysis.WallSolver, ByRef iCase As Integer, ByRef iMat As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef sp As StageListHelpers.StageSettings)
            Dim ZEx As Double = pr0.GetExcavationLevel(iMat, iPhase)
            Dim iex As Integer = WallDesign.Find_iAtEL(d1, ZEx)
            Dim iSur As Integer = WallDesign.Find_iSur(d1, sp)
            Dim ZSur = d1.RES.EL(iSur)

            Dim UnitSystem = pr0.ProjectInfo.UnitSystem

            ' find first support below surface
            '' first, find in overall wall supports , the supports possibly under the surface
            Dim iFirstBelSurface As Integer = -1
            For iSupp = 1 To supports.Count - 1
                ' if this one is below iSurface
                Dim ZSupp = pr0.Supports2(supports(iSupp)).Elevation
                If ZSupp < ZSur Then
                    iFirstBelSurface = supports(iSupp)
                    Exit For
                End If
            Next


            ' find last support that affects places new pressures across
            If iFirstBelSurface >= 0 Then
                Dim iSecondTopSupport As Integer = supports.Count - 2
                Dim ZSecondTopSupport = pr0.Supports2(supports(iSecondTopSupport)).Elevation

                'compute and place new pressures
                Dim iTopSPring = WallDesign.Find_iAtEL(d1, pr0.Supports2(iFirstBelSurface).Elevation)
                Dim iSecondTopSpring = WallDesign.Find_iAtEL(d1, ZSecondTopSupport)
                Call SheetPile_MultipleSupports(d1, iPhase, iSur, iTopSPring, iSecondTopSpring, iex, iCase)
            End If
        End Sub

        ''' <summary>
        ''' Four-point profile: 0 at the surface, Peck at the top and lower support springs and 0.25
        ''' * Peck at the excavation. The middle span, ds - d1 - d3, counts at full weight and d3 at
        ''' 2.34.
        ''' </summary>
        Sub SheetPile_MultipleSupports(ByRef r As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iSur As Integer, ByRef iTop As Integer, ByRef iSecondTop As Integer, ByRef iex As Integer, ByRef iPhase As Integer)

            ' get the integration of last two y springs
            Dim rp = SoilSpringSetup.Integrate_PressuresR(r, iMat, 0, iex, iPhase)
            Dim ZSur As Double = r.RES.EL(iSur), zEX As Double = r.RES.EL(iex), ds = ZSur - zEX
            Dim d1 As Double = ZSur - r.RES.EL(iTop), d3 = r.RES.EL(iSecondTop) - zEX

            ' Example: rp 100, ds 10, d1 2 and d3 3 give 0.5 + 5 + 7.02 = 12.52, so Peck is about
            ' 7.99.
            Dim Peck = rp / (0.25 * d1 + (ds - d1 - d3) + 2.34 * d3)

            Dim rpr As New UnitConversions.PressureProfile

            Call rpr.Resize(3)

            Call rpr.SetPoint(0, ZSur, 0)
            Call rpr.SetPoint(1, r.RES.EL(iTop), Peck)
            Call rpr.SetPoint(2, r.RES.EL(iSecondTop), Peck)
            Call rpr.SetPoint(3, zEX, 0.25 * Peck)

            Call SoilSpringSetup.CustomPressure_ApplyToWall(iMat, iPhase, r, rpr, iSur, iex)
        End Sub
        ''' <summary>
        ''' Multiplies R at index iMat on each spring from iSur to iex. It uses the B spring at
        ''' iSur, both A and B strictly between, and the A spring at iex, so two calls that share an
        ''' end index never scale the same spring twice. If iSur equals iex, that index gets both
        ''' its B and A spring scaled once.
        ''' </summary>
        Sub MultiplyWallSpringR(ByRef factor As Double, ByRef r As WallAnalysis.WallSolver, ByRef iSur As Integer, ByRef iex As Integer, ByRef iPhase As Integer, ByRef iMat As Integer)
            ' A value of 0 or less selects the active springs and anything greater selects the
            ' passive ones. The helpers pass the drivers' iCase in this slot.
            If iPhase <= 0 Then
                r.ActiveSpringsB(iSur).R(iMat) *= factor
                For i As Integer = iSur + 1 To iex - 1
                    r.ActiveSpringsA(i).R(iMat) *= factor
                    r.ActiveSpringsB(i).R(iMat) *= factor
                Next
                r.ActiveSpringsA(iex).R(iMat) *= factor
            Else

                r.PassiveSpringsB(iSur).R(iMat) *= factor
                For i As Integer = iSur + 1 To iex - 1
                    r.PassiveSpringsA(i).R(iMat) *= factor
                    r.PassiveSpringsB(i).R(iMat) *= factor
                Next
                r.PassiveSpringsA(iex).R(iMat) *= factor

            End If
        End Sub

        ''' <summary>
        ''' For the Ka-Ko case, integrates the pressures between index 0 and the excavation index
        ''' and places a trapezoid scaled to 1.2 times that integral. Each step is written to DIESEL
        ''' as a formula line for the report. SetExcavationLevelsAndIndexes fills ZEx, iSur and iZEX
        ''' through its ByRef arguments before they are read.
        ''' </summary>
        Private Sub SetApparentBetweenKaKo(ByRef d1 As WallAnalysis.WallSolver, ByRef iMat As Integer, ByRef iCase As Integer, ByRef iPhase As Integer, ByRef pr0 As SummaryTableBuilder.DesignSection, ByRef SoilProfile As StageListHelpers.StageSettings, ByRef ExcavationID As String,
                                                   ByRef Use50PercentClay As Boolean,
                                                   ByRef mClay As Double,
                                                   ByRef DIESEL As FormulaFormatting.FractionBuilder)
            Dim rpi As Double, rpo As Double, ZEx As Double, iZEX As Integer, iSur As Integer
            Dim ZExIn As Double, ZExOut As Double
            ' set Excavation Level and Excavation Index at each side
            Call SoilSpringSetup.SetExcavationLevelsAndIndexes(SoilProfile, d1, ZExIn, ZExOut, ZEx, iCase, iSur, iZEX)
            ' Integrate Ka-Ko Pressures
            Dim rp = SoilSpringSetup.Integrate_PressuresR(d1, iPhase, 0, iZEX, iCase)
            ' rp is rounded with pr0.ProjectInfo.ai only for the text; the unrounded value feeds
            ' rpa.
            DIESEL.Add_SimpleEqual("r_{pout}", "=\int\left(ko-ka\right)dz", CStr(Math.Round(rp, pr0.ProjectInfo.ai)), pr0.ProjectInfo.b)
            ' Uses the same form as the Peck formula, 1.2 * integral / (1.2 * depth - upper length
            ' - lower length), with ZEx as the depth and rpi and rpo as the two lengths.
            Dim rpa As Double = 1.2 * rp / (1.2 * ZEx - rpi - rpo)
            DIESEL.Add_FractionOneByTwo("r_{pa}", "=", "1", "=\int\left(ko-ka\right)dz", "", "Z_{ex}", "-", "", "r_{pi}", "-", "", CStr(Math.Round(rpa, 3)), pr0.ProjectInfo.c)

            ' rpi and rpo fill the two sloped-length slots that the other trapezoid calls fill
            ' with d1 and d3.
            Call SoilSpringSetup.Drive_PlaceTrapezoidalPressures(iPhase, iCase, d1, iSur, iZEX, ZEx, rpi, rpo, rpa)
        End Sub

    End Class

End Module
