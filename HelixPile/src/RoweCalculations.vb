''' <summary>
''' Computes a Rowe moment reduction factor for one wall stage and, for cantilever stages, applies
''' it to the wall moments. ApplyRowesMethod_Cantilever derives the two heights dc and p0 and hands
''' them to ROWE_ReductionMethod. That method turns the wall stiffness and the heights into
''' flexibility ratios. It then checks whether every engaged soil spring is sand/silt or every one
''' is clay, and reads the matching chart family. Every breakpoint, exponent and coefficient comes
''' from BinaryResources by index, and several curves share the same indices. When the factor is
''' below the GetDouble(9) value, Multiply_WallM scales the stage's moments; otherwise they stay
''' unchanged.
''' </summary>
Module RoweCalculations
    Partial Public Class PileReduction
        ''' <summary>
        ''' Works on stage i of design section j. The moments are touched only when
        ''' ROWE_ReductionMethod returns something below the GetDouble(9) value, so a profile that
        ''' matches neither soil type leaves the wall results as they are.
        ''' </summary>
        Sub ApplyRowesMethod_Cantilever(ByRef wallSolver As WallAnalysis.WallSolver, ByRef i As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef j As Integer, ByRef projinf As SummaryTableBuilder.DesignSection, ByRef SoilData As List(Of EarthPressure.SoilLayer2))
            Dim dc As Double = Find_Hexc(j, i, projinf)

            Dim HL As Double = Math.Max(stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y, stageSettings.RightSurface(0).Y)
            ' LL is the lower of two elevations: the Y of the last left-surface point and the Y of
            ' the first right-surface point. For example, a left Y of 10 and a right Y of 4 give
            ' LL = 4.
            Dim LL As Double = Math.Min(stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y, stageSettings.RightSurface(0).Y)
            Dim PS As Double = stageSettings.WallBottomActive
            ' p0 is the height from WallBottomActive up to LL. For example, LL = 4 and a wall
            ' bottom of -6 give p0 = 10. ROWE_ReductionMethod keeps its default unless both p0 and
            ' dc exceed the GetDouble(8) threshold.
            Dim p0 As Double = LL - PS

            ' The reduction runs only when neither UseWallFRA nor UseWallFRP is set. With either
            ' flag True, the method does nothing.
            If stageSettings.UseWallFRA = False AndAlso stageSettings.UseWallFRP = False Then
                'this is called at cantilever cases only
                Dim DM_magnified As Double = BinaryResources.GetDouble(9)
                ' DR_Side becomes SIDE in ROWE_ReductionMethod. On the clay path it decides
                ' whether Cp is read from AtRestV (SIDE <= 0) or from ResultsRa.
                DM_magnified = ROWE_ReductionMethod(wallSolver, i, projinf.ProjectInfo, dc, p0, stageSettings.DR_Side, stageSettings, SoilData)
                ' The comparison is strict, so a factor exactly equal to the GetDouble(9) value
                ' leaves the moments unscaled.
                If DM_magnified < BinaryResources.GetDouble(9) Then
                    'now we need to multiply the moment
                    Multiply_WallM(wallSolver, i, DM_magnified)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Starts from the GetDouble(9) default and returns it unchanged in three cases: dc or p0
        ''' is not above GetDouble(8), the profile is mixed, or the engaged springs are of some
        ''' other soil type. Otherwise it builds two flexibility ratios from (d + p) and the scaled
        ''' stiffness. p_H goes to the sand charts and d_H to the clay charts.
        ''' </summary>
        Function ROWE_ReductionMethod(ByRef wallSolver As WallAnalysis.WallSolver, ByRef i As Integer, ByRef projinf As ProjectInfoHelper.ProjectInfo2, ByRef dc As Double, ByRef p0 As Double, ByRef SIDE As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef SoilData As List(Of EarthPressure.SoilLayer2)) As Double
            ROWE_ReductionMethod = BinaryResources.GetDouble(9)
            ' This factor multiplies PRz after any unit conversion, so both p_ratio results are
            ' divided by the scaled stiffness.
            Dim ROWEINDEX_5th_Root_Pi As Double = BinaryResources.GetDouble(86)
            If dc > BinaryResources.GetDouble(8) AndAlso p0 > BinaryResources.GetDouble(8) Then
                Dim d_H As Double
                Dim p_H As Double
                Dim PRz As Double
                Dim dcs As Double = dc
                Dim p0s As Double = p0
                Dim d As Double
                Dim p As Double
                ' The stiffness is taken from row 0 of FlexuralStiffness for stage i and divided
                ' by Spacing. p_ratio then divides by this per-spacing value.
                PRz = wallSolver.FlexuralStiffness(0, i) / wallSolver.Spacing
                ' Conversion runs only for UnitSystem values above 1. It converts from
                ' MaterialTable(UnitSystem - 1) into MaterialTable(0); for example, UnitSystem 3
                ' converts from table 2. Unit systems 0 and 1 skip it and use the raw values.
                If projinf.UnitSystem > 1 Then
                    Dim UC = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(projinf.UnitSystem - 1), UnitConversions.MaterialTable(0))
                    ' Stiffness, dc and p0 are each converted with their own factor:
                    ' E·Dx^GetDouble(11)/L for the stiffness, L for dc, and D for p0.
                    PRz *= UC.E * (UC.Dx ^ BinaryResources.GetDouble(11)) / UC.L
                    dcs *= UC.L
                    p0s *= UC.D
                End If
                PRz *= ROWEINDEX_5th_Root_Pi
                ' d and p are captured before the GetDouble(95) scaling. As a result, d_H is built
                ' from the converted but unscaled heights, while p_H uses the scaled ones.
                d = dcs
                p = p0s
                dcs *= BinaryResources.GetDouble(95)
                p0s *= BinaryResources.GetDouble(95)
                ' p_H is used only by the sand branch. d_H is used only by the clay branch, where
                ' it becomes Pzd in Interpolateclay.
                p_H = p_ratio(dcs, p0s, PRz)
                d_H = p_ratio(d, p, PRz)
                Dim dReductionIndex As Double
                Dim ReductionCheck As Double
                ' The sand test runs first, so it wins whenever it succeeds. Both tests write
                ' ReductionCheck ByRef: the sand test leaves the averaged void-ratio value there,
                ' and the clay test resets it and leaves averaged cohesion. A stage with no
                ' engaged springs passes the sand test.
                If SandProfileApplies(wallSolver, i, ReductionCheck, SoilData) Then
                    ROWE_ReductionMethod = Rowe_InterpolateSand(ReductionCheck, p_H)
                ElseIf ClayProfileApplies(wallSolver, i, ReductionCheck, SoilData) Then
                    Dim LAST_NOTE_EL As Double = Find_iAtEL(wallSolver, wallSolver.RES.bb(i))
                    Dim HL As Double = Math.Max(stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y, stageSettings.RightSurface(0).Y)
                    Dim PS As Double = stageSettings.WallBottomActive
                    ' Find_iAtEL gives the row for the wall-bottom elevation. CInt rounds it to
                    ' the nearest whole row before it indexes AtRestV or ResultsRa.
                    Dim iPS As Double = Find_iAtEL(wallSolver, PS)
                    Dim Cp As Double
                    If SIDE <= 0 Then
                        Cp = wallSolver.AtRestV(CInt(iPS), i)
                    Else
                        Cp = wallSolver.ResultsRa(CInt(iPS), i)
                    End If
                    ' The ratio uses the original, unconverted p0 and dc. Both are in the same
                    ' unit, so it is dimensionless. For example, p0 = 6 and dc = 2 give 6 / 8 =
                    ' 0.75.
                    dReductionIndex = p0 / (p0 + dc)
                    ' Me is needed because the local variable has the same name as the
                    ' StabilityNumber method. The averaged cohesion left by ClayProfileApplies is
                    ' the numerator.
                    Dim StabilityNumber As Double = Me.StabilityNumber(ReductionCheck, Cp)
                    ' Interpolateclay returns the GetDouble(9) default when dReductionIndex is
                    ' above GetDouble(155). It raises values below GetDouble(111) up to
                    ' GetDouble(111) before reading the charts.
                    ROWE_ReductionMethod = Interpolateclay(d_H, StabilityNumber, dReductionIndex)
                End If
            End If
        End Function

        ''' <summary>
        ''' Splits StabNumb into three bands with breakpoints GetDouble(135) and GetDouble(115), and
        ''' reads the flexibility ratio zh from one or both sand curves. A NaN StabNumb matches none
        ''' of the branches, so the function returns 0.
        ''' </summary>
        Private Function Rowe_InterpolateSand(ByRef StabNumb As Double, ByRef zh As Double) As Double
            If StabNumb < BinaryResources.GetDouble(135) Then
                Rowe_InterpolateSand = BinaryResources.GetDouble(9)
            ElseIf StabNumb >= BinaryResources.GetDouble(135) And StabNumb <= BinaryResources.GetDouble(115) Then
                Dim dm_m As Double = ROWE_Reduction_MediumCompactSand(zh)
                Dim dm_vc As Double = ROWE_Reduction_VeryCompactSand(zh)
                ' Inside the band, the result moves linearly with StabNumb. At GetDouble(135) it
                ' gives the medium-compact value, and at GetDouble(115) the very-compact value,
                ' both read at the same zh.
                Rowe_InterpolateSand = Find_VALinBetweenX(StabNumb, BinaryResources.GetDouble(135), dm_m, BinaryResources.GetDouble(115), dm_vc)
            ElseIf StabNumb > BinaryResources.GetDouble(115) Then
                Rowe_InterpolateSand = ROWE_Reduction_VeryCompactSand(zh)
            End If
        End Function

        Function p_ratio(ByRef d As Double, ByRef p As Double, ByRef Pz As Double) As Double
            ' (d + p) is raised to the GetDouble(15) power and divided by Pz. A zero Pz gives an
            ' infinite or NaN ratio, because this is Double division and does not throw.
            p_ratio = ((d + p) ^ BinaryResources.GetDouble(15) / Pz)
        End Function

        ''' <summary>
        ''' Sand charts: the flexibility number in, the moment reduction out. Up to the stiff-wall
        ''' bound of the clay charts no reduction applies; past it the curve is read in log space
        ''' and never exceeds the no-reduction value.
        ''' </summary>
        Private Function ROWE_Reduction_MediumCompactSand(ByRef zh As Double) As Double
            ' A zh of zero gives -Infinity and a negative zh gives NaN. The test is written as Not
            ' (logRho > bound), so both cases return the default instead of feeding the
            ' polynomial.
            Dim logRho As Double = Math.Log10(zh)
            If Not logRho > BinaryResources.GetDouble(189) Then Return BinaryResources.GetDouble(9)
            ' Coefficients come from indices 157 to 160 and exponents from indices 43 and 11. The
            ' third moment-ratio clay curves in StiffWallsClay and YieldPointOfPilingClay use the
            ' same set, so editing those indices changes all of these curves.
            Dim Reduction As Double = BinaryResources.GetDouble(157) * (logRho ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(158) * (logRho ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(159) * logRho + BinaryResources.GetDouble(160)
            ' Capping at the GetDouble(9) value stops the polynomial from producing a factor that
            ' would enlarge the moment.
            Return Math.Min(Reduction, BinaryResources.GetDouble(9))
        End Function

        ''' <summary>
        ''' Follows the same guard-then-polynomial-then-cap pattern as the medium-compact curve. It
        ''' uses the seven-term set at indices 148 to 154, which the second clay curves also use.
        ''' </summary>
        Private Function ROWE_Reduction_VeryCompactSand(ByRef zh As Double) As Double
            Dim logRho As Double = Math.Log10(zh)
            If Not logRho > BinaryResources.GetDouble(189) Then Return BinaryResources.GetDouble(9)
            Dim Reduction As Double = BinaryResources.GetDouble(148) * (logRho ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (logRho ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (logRho ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (logRho ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (logRho ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * logRho + BinaryResources.GetDouble(154)
            Return Math.Min(Reduction, BinaryResources.GetDouble(9))
        End Function

        ''' <summary>
        ''' Reads the stiff-wall clay family. There are five moment_ratio bands, with breakpoints
        ''' GetDouble(111), GetDouble(2) and GetDouble(155). Each curve is piecewise in stability:
        ''' below a lower bound it gives the default, above GetDouble(138) a fixed value, and in
        ''' between a polynomial. A NaN moment_ratio fails every comparison and falls into the last
        ''' branch.
        ''' </summary>
        Private Function ROWE_Reduction_StiffWallsClay(ByRef stability As Double, ByRef moment_ratio As Double) As Double
            ' At or below GetDouble(111), only the first curve is used. Its lower bound is
            ' GetDouble(68), its fixed value GetDouble(33), and its polynomial uses indices 139 to
            ' 145.
            If moment_ratio <= BinaryResources.GetDouble(111) Then
                If stability < BinaryResources.GetDouble(68) Then
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(33)
                Else
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(139) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(140) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(141) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(142) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(143) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(144) * stability + BinaryResources.GetDouble(145)
                End If

            ElseIf moment_ratio > BinaryResources.GetDouble(111) And moment_ratio < BinaryResources.GetDouble(2) Then

                ' Between the first two breakpoints, the result lies between the first curve and
                ' the second curve. Both are evaluated at the same stability.
                Dim DH_CLAY_FIRSTMR As Double
                If stability < BinaryResources.GetDouble(68) Then
                    DH_CLAY_FIRSTMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_FIRSTMR = BinaryResources.GetDouble(33)
                Else
                    DH_CLAY_FIRSTMR = BinaryResources.GetDouble(139) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(140) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(141) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(142) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(143) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(144) * stability + BinaryResources.GetDouble(145)
                End If

                Dim DH_CLAY_SECONDMR As Double
                ' The second curve has lower bound GetDouble(146), fixed value GetDouble(147), and
                ' polynomial indices 148 to 154.
                If stability < BinaryResources.GetDouble(146) Then
                    DH_CLAY_SECONDMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_SECONDMR = BinaryResources.GetDouble(147)
                Else
                    DH_CLAY_SECONDMR = BinaryResources.GetDouble(148) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * stability + BinaryResources.GetDouble(154)
                End If
                ' The result is blended by moment_ratio between the first curve at GetDouble(111)
                ' and the second at GetDouble(2). The function's return variable is passed as the
                ' last argument, and this branch assigns it nowhere else.
                Find_InterValPoint(moment_ratio, stability, DH_CLAY_FIRSTMR, BinaryResources.GetDouble(111), stability, DH_CLAY_SECONDMR, BinaryResources.GetDouble(2), stability, ROWE_Reduction_StiffWallsClay)

            ElseIf moment_ratio = BinaryResources.GetDouble(2) Then
                If stability < BinaryResources.GetDouble(146) Then
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(147)
                Else
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(148) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * stability + BinaryResources.GetDouble(154)
                End If

            ElseIf moment_ratio > BinaryResources.GetDouble(2) And moment_ratio < BinaryResources.GetDouble(155) Then

                Dim DH_CLAY_SECONDMR As Double
                If stability < BinaryResources.GetDouble(146) Then
                    DH_CLAY_SECONDMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_SECONDMR = BinaryResources.GetDouble(147)
                Else
                    DH_CLAY_SECONDMR = BinaryResources.GetDouble(148) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * stability + BinaryResources.GetDouble(154)
                End If

                ' The third curve has lower bound GetDouble(103), fixed value GetDouble(156), and
                ' polynomial indices 157 to 160.
                Dim DH_CLAY_THIRDMR As Double
                If stability < BinaryResources.GetDouble(103) Then
                    DH_CLAY_THIRDMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_THIRDMR = BinaryResources.GetDouble(156)
                Else
                    DH_CLAY_THIRDMR = BinaryResources.GetDouble(157) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(158) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(159) * stability + BinaryResources.GetDouble(160)
                End If
                ' Blends the second curve at GetDouble(2) with the third at GetDouble(155). The
                ' return variable again goes in as the last argument.
                Find_InterValPoint(moment_ratio, stability, DH_CLAY_SECONDMR, BinaryResources.GetDouble(2), stability, DH_CLAY_THIRDMR, BinaryResources.GetDouble(155), stability, ROWE_Reduction_StiffWallsClay)

            Else
                If stability < BinaryResources.GetDouble(103) Then
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(156)
                Else
                    ROWE_Reduction_StiffWallsClay = BinaryResources.GetDouble(157) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(158) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(159) * stability + BinaryResources.GetDouble(160)
                End If

            End If
        End Function

        ''' <summary>
        ''' Reads the working-stress clay family, with the same five moment_ratio bands and the same
        ''' stability split as the stiff-wall family. Only the lower bounds, fixed values and
        ''' coefficient indices differ.
        ''' </summary>
        Private Function ROWE_Reduction_WorkingStressClay(ByRef stability As Double, ByRef moment_ratio As Double) As Double
            If moment_ratio <= BinaryResources.GetDouble(111) Then
                ' The first curve has lower bound GetDouble(146), fixed value GetDouble(161), and
                ' polynomial indices 162 to 168.
                If stability < BinaryResources.GetDouble(146) Then
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(161)
                Else
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(162) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(163) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(164) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(165) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(166) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(167) * stability + BinaryResources.GetDouble(168)
                End If

            ElseIf moment_ratio > BinaryResources.GetDouble(111) And moment_ratio < BinaryResources.GetDouble(2) Then

                Dim DH_CLAY_WORK_FIRSTMR As Double
                If stability < BinaryResources.GetDouble(146) Then
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(161)
                Else
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(162) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(163) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(164) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(165) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(166) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(167) * stability + BinaryResources.GetDouble(168)
                End If
                Dim DH_CLAY_PILE_SECONDMR As Double
                ' The second curve has lower bound GetDouble(169), fixed value GetDouble(17), and
                ' polynomial indices 170 to 176.
                If stability < BinaryResources.GetDouble(169) Then
                    DH_CLAY_PILE_SECONDMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_PILE_SECONDMR = BinaryResources.GetDouble(17)
                Else
                    DH_CLAY_PILE_SECONDMR = BinaryResources.GetDouble(170) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(171) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(172) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(173) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(174) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(175) * stability + BinaryResources.GetDouble(176)
                End If

                ' The result is blended by moment_ratio between GetDouble(111) and GetDouble(2),
                ' and is taken through the last argument.
                Find_InterValPoint(moment_ratio, stability, DH_CLAY_WORK_FIRSTMR, BinaryResources.GetDouble(111), stability, DH_CLAY_PILE_SECONDMR, BinaryResources.GetDouble(2), stability, ROWE_Reduction_WorkingStressClay)

            ElseIf moment_ratio = BinaryResources.GetDouble(2) Then
                If stability < BinaryResources.GetDouble(169) Then
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(17)
                Else
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(170) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(171) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(172) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(173) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(174) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(175) * stability + BinaryResources.GetDouble(176)
                End If

            ElseIf moment_ratio > BinaryResources.GetDouble(2) And moment_ratio < BinaryResources.GetDouble(155) Then
                Dim DH_CLAY_WORK_SECONDMR As Double
                If stability < BinaryResources.GetDouble(169) Then
                    DH_CLAY_WORK_SECONDMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_WORK_SECONDMR = BinaryResources.GetDouble(17)
                Else
                    DH_CLAY_WORK_SECONDMR = BinaryResources.GetDouble(170) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(171) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(172) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(173) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(174) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(175) * stability + BinaryResources.GetDouble(176)
                End If

                ' The third curve has the same lower bound, GetDouble(169), but fixed value
                ' GetDouble(177) and polynomial indices 178 to 184.
                Dim DH_CLAY_PILE_THIRDMR As Double
                If stability < BinaryResources.GetDouble(169) Then
                    DH_CLAY_PILE_THIRDMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_PILE_THIRDMR = BinaryResources.GetDouble(177)
                Else
                    DH_CLAY_PILE_THIRDMR = BinaryResources.GetDouble(178) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(179) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(180) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(181) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(182) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(183) * stability + BinaryResources.GetDouble(184)
                End If
                ' Blends the second and third working-stress curves between GetDouble(2) and
                ' GetDouble(155) by moment_ratio.
                Find_InterValPoint(moment_ratio, stability, DH_CLAY_WORK_SECONDMR, BinaryResources.GetDouble(2), stability, DH_CLAY_PILE_THIRDMR, BinaryResources.GetDouble(155), stability, ROWE_Reduction_WorkingStressClay)

            Else
                If stability < BinaryResources.GetDouble(169) Then
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(177)
                Else
                    ROWE_Reduction_WorkingStressClay = BinaryResources.GetDouble(178) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(179) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(180) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(181) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(182) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(183) * stability + BinaryResources.GetDouble(184)

                End If
            End If
        End Function

        ''' <summary>
        ''' Reads the yield-point clay family, with the same band layout. Its first curve reuses the
        ''' stiff-wall polynomial (indices 139 to 145) but with lower bound GetDouble(146) and fixed
        ''' value GetDouble(185).
        ''' </summary>
        Private Function ROWE_Reduction_YieldPointOfPilingClay(ByRef stability As Double, ByRef moment_ratio As Double) As Double
            If moment_ratio <= BinaryResources.GetDouble(111) Then
                If stability < BinaryResources.GetDouble(146) Then
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(185)
                Else
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(139) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(140) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(141) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(142) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(143) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(144) * stability + BinaryResources.GetDouble(145)
                End If

            ElseIf moment_ratio > BinaryResources.GetDouble(111) And moment_ratio < BinaryResources.GetDouble(2) Then

                Dim DH_CLAY_FIRSTMR As Double
                If stability < BinaryResources.GetDouble(146) Then
                    DH_CLAY_FIRSTMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_FIRSTMR = BinaryResources.GetDouble(185)
                Else
                    DH_CLAY_FIRSTMR = BinaryResources.GetDouble(139) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(140) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(141) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(142) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(143) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(144) * stability + BinaryResources.GetDouble(145)
                End If

                ' The second curve has lower bound GetDouble(186) and fixed value GetDouble(161),
                ' and its polynomial reuses indices 148 to 154.
                Dim DH_CLAY_WORK_FIRSTMR As Double
                If stability < BinaryResources.GetDouble(186) Then
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(161)
                Else
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(148) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * stability + BinaryResources.GetDouble(154)
                End If
                Find_InterValPoint(moment_ratio, stability, DH_CLAY_FIRSTMR, BinaryResources.GetDouble(111), stability, DH_CLAY_WORK_FIRSTMR, BinaryResources.GetDouble(2), stability, ROWE_Reduction_YieldPointOfPilingClay)

            ElseIf moment_ratio = BinaryResources.GetDouble(2) Then
                If stability < BinaryResources.GetDouble(186) Then
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(161)
                Else
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(148) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * stability + BinaryResources.GetDouble(154)
                End If

            ElseIf moment_ratio > BinaryResources.GetDouble(2) And moment_ratio < BinaryResources.GetDouble(155) Then

                Dim DH_CLAY_WORK_FIRSTMR As Double
                If stability < BinaryResources.GetDouble(186) Then
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(161)
                Else
                    DH_CLAY_WORK_FIRSTMR = BinaryResources.GetDouble(148) * (stability ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(149) * (stability ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(150) * (stability ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(151) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(152) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(153) * stability + BinaryResources.GetDouble(154)
                End If

                ' The third curve has lower bound GetDouble(187) and fixed value GetDouble(188),
                ' and its polynomial reuses indices 157 to 160.
                Dim DH_CLAY_PILE_SECONMR As Double
                If stability < BinaryResources.GetDouble(187) Then
                    DH_CLAY_PILE_SECONMR = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    DH_CLAY_PILE_SECONMR = BinaryResources.GetDouble(188)
                Else
                    DH_CLAY_PILE_SECONMR = BinaryResources.GetDouble(157) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(158) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(159) * stability + BinaryResources.GetDouble(160)
                End If
                ' Blends the second and third yield-point curves between GetDouble(2) and
                ' GetDouble(155).
                Find_InterValPoint(moment_ratio, stability, DH_CLAY_WORK_FIRSTMR, BinaryResources.GetDouble(2), stability, DH_CLAY_PILE_SECONMR, BinaryResources.GetDouble(155), stability, ROWE_Reduction_YieldPointOfPilingClay)

            Else
                If stability < BinaryResources.GetDouble(187) Then
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(9)
                ElseIf stability > BinaryResources.GetDouble(138) Then
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(188)
                Else
                    ROWE_Reduction_YieldPointOfPilingClay = BinaryResources.GetDouble(157) * (stability ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(158) * (stability ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(159) * stability + BinaryResources.GetDouble(160)
                End If

            End If
        End Function

        ''' <summary>
        ''' Chooses among the three clay families by log10 of PrzL. The bands are set by
        ''' GetDouble(189), GetDouble(190), GetDouble(191) and GetDouble(192), and the chosen value
        ''' goes into the local DR_Clay.
        ''' </summary>
        Private Function ROWE_Reduction_Clay(ByRef StabN As Double, ByRef PrzL As Double, ByRef MoMatio As Double) As Double
            Dim logPRzL As Double = Math.Log10(PrzL)
            Dim DR_Clay As Double = 0
            If logPRzL <= BinaryResources.GetDouble(189) Then
                DR_Clay = ROWE_Reduction_StiffWallsClay(StabN, MoMatio)
            ElseIf logPRzL > BinaryResources.GetDouble(190) And logPRzL < BinaryResources.GetDouble(191) Then
                Dim DRclayStiff As Double = ROWE_Reduction_StiffWallsClay(StabN, MoMatio)
                Dim DRclaysec As Double = ROWE_Reduction_WorkingStressClay(StabN, MoMatio)
                Find_InterValPoint(logPRzL, StabN, DRclayStiff, BinaryResources.GetDouble(189), StabN, DRclaysec, BinaryResources.GetDouble(191), StabN, DR_Clay)
            ElseIf logPRzL = BinaryResources.GetDouble(191) Then
                DR_Clay = ROWE_Reduction_WorkingStressClay(StabN, MoMatio)
            ElseIf logPRzL > BinaryResources.GetDouble(191) And logPRzL < BinaryResources.GetDouble(192) Then
                Dim DrClaysec As Double = ROWE_Reduction_WorkingStressClay(StabN, MoMatio)
                ' The yield-point family is read at the fixed moment ratio GetDouble(193), not at
                ' MoMatio.
                Dim DRpileClay As Double = ROWE_Reduction_YieldPointOfPilingClay(StabN, BinaryResources.GetDouble(193))
                Find_InterValPoint(logPRzL, StabN, DrClaysec, BinaryResources.GetDouble(191), StabN, DRpileClay, BinaryResources.GetDouble(192), StabN, DR_Clay)
            Else
                DR_Clay = ROWE_Reduction_YieldPointOfPilingClay(StabN, BinaryResources.GetDouble(193))
            End If

        End Function

        ''' <summary>
        ''' Returns True only if every engaged spring at every elevation row of stage i lies in sand
        ''' or silt. Active springs count when AtRestV is above GetDouble(8); passive springs count
        ''' when ResultsRa is above it. phir then holds the averaged VoidRatio scaled by
        ''' GetDouble(194).
        ''' </summary>
        Private Function SandProfileApplies(ByRef wallSolver As WallAnalysis.WallSolver, ByRef i As Integer, ByRef phir As Double, ByRef SoilData As List(Of EarthPressure.SoilLayer2)) As Boolean
            SandProfileApplies = False
            ' phir is reset before the scan, so a False result leaves only the partial sum. The
            ' caller ignores that sum, because ClayProfileApplies resets the same variable.
            phir = BinaryResources.GetDouble(8)
            Dim Ns As Integer
            ' Each row j is checked in four spring sets: active A, active B, passive A and passive
            ' B. Any one non-sand spring ends the scan at once with False.
            For j = 0 To wallSolver.RES.EL.GetUpperBound(0)
                If wallSolver.ActiveSpringsA(j).IsActive(i) And wallSolver.AtRestV(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsSandOrSilt(wallSolver.ActiveSpringsA(j), SoilData, i) Then
                        Exit Function
                    End If
                    phir += wallSolver.ActiveSpringsA(j).VoidRatio(i)
                    Ns += 1
                End If

                If wallSolver.ActiveSpringsB(j).IsActive(i) And wallSolver.AtRestV(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsSandOrSilt(wallSolver.ActiveSpringsB(j), SoilData, i) Then
                        Exit Function
                    End If
                    phir += wallSolver.ActiveSpringsB(j).VoidRatio(i)
                    Ns += 1
                End If

                If wallSolver.PassiveSpringsA(j).IsActive(i) And wallSolver.ResultsRa(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsSandOrSilt(wallSolver.PassiveSpringsA(j), SoilData, i) Then
                        Exit Function
                    End If
                    phir += wallSolver.PassiveSpringsA(j).VoidRatio(i)
                    Ns += 1
                End If

                If wallSolver.PassiveSpringsB(j).IsActive(i) And wallSolver.ResultsRa(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsSandOrSilt(wallSolver.PassiveSpringsB(j), SoilData, i) Then
                        Exit Function
                    End If
                    phir += wallSolver.PassiveSpringsB(j).VoidRatio(i)
                    Ns += 1
                End If
            Next
            ' A stage with no engaged springs reaches this line and counts as sand.
            SandProfileApplies = True
            ' When nothing was summed, phir stays at its GetDouble(8) start and Ns is 0. This
            ' guard then skips the division, so the empty case never divides by zero.
            If phir > BinaryResources.GetDouble(8) Then
                phir = phir * (BinaryResources.GetDouble(9) / Ns)
                phir = phir * BinaryResources.GetDouble(194)
            End If
        End Function

        ''' <summary>
        ''' Mirrors SandProfileApplies, but tests for clay layers and accumulates Cohesion into cpm.
        ''' It is reached only after the sand test fails.
        ''' </summary>
        Private Function ClayProfileApplies(ByRef wallSolver As WallAnalysis.WallSolver, ByRef i As Integer, ByRef cpm As Double, ByRef SoilData As List(Of EarthPressure.SoilLayer2)) As Boolean
            ClayProfileApplies = False
            cpm = BinaryResources.GetDouble(8)
            Dim Nc As Integer
            For j = 0 To wallSolver.RES.EL.GetUpperBound(0)
                If wallSolver.ActiveSpringsA(j).IsActive(i) And wallSolver.AtRestV(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsClay(wallSolver.ActiveSpringsA(j), SoilData, i) Then
                        Exit Function
                    End If
                    cpm += wallSolver.ActiveSpringsA(j).Cohesion(i)
                    Nc += 1
                End If

                If wallSolver.ActiveSpringsB(j).IsActive(i) And wallSolver.AtRestV(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsClay(wallSolver.ActiveSpringsB(j), SoilData, i) Then
                        Exit Function
                    End If
                    cpm += wallSolver.ActiveSpringsB(j).Cohesion(i)
                    Nc += 1
                End If

                If wallSolver.PassiveSpringsA(j).IsActive(i) And wallSolver.ResultsRa(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsClay(wallSolver.PassiveSpringsA(j), SoilData, i) Then
                        Exit Function
                    End If
                    cpm += wallSolver.PassiveSpringsA(j).Cohesion(i)
                    Nc += 1
                End If

                If wallSolver.PassiveSpringsB(j).IsActive(i) And wallSolver.ResultsRa(j, i) > BinaryResources.GetDouble(8) Then
                    If Not SoilSpringIsClay(wallSolver.PassiveSpringsB(j), SoilData, i) Then
                        Exit Function
                    End If
                    cpm += wallSolver.PassiveSpringsB(j).Cohesion(i)
                    Nc += 1
                End If
            Next
            ClayProfileApplies = True
            ' For example, three engaged springs with cohesions 20, 30 and 40 sum to 90. That sum
            ' is multiplied by GetDouble(9)/3 and then by GetDouble(194).
            If cpm > BinaryResources.GetDouble(8) Then
                cpm = cpm * (BinaryResources.GetDouble(9) / Nc)
                cpm = cpm * BinaryResources.GetDouble(194)
            End If
        End Function


        ''' <summary>
        ''' Pzd is d_H, Icn is the stability number, and Rda is p0/(p0 + dc). The clay families are
        ''' blended linearly in log10(Pzd). For a Pzd that is zero or negative, Log10 gives
        ''' -Infinity or NaN: -Infinity falls into the first band, and NaN matches no band and
        ''' returns the default.
        ''' </summary>
        Function Interpolateclay(ByRef Pzd As Double, ByRef Icn As Double, ByVal Rda As Double) As Double
            Interpolateclay = BinaryResources.GetDouble(9)
            Dim h As Double = Rda
            Dim PRzL As Double = Math.Log10(Pzd)
            ' A ratio above GetDouble(155) returns the GetDouble(9) default without reading any
            ' chart.
            If h > BinaryResources.GetDouble(155) Then Exit Function

            ' Raising h to GetDouble(111) means small ratios read the first moment-ratio curve.
            ' Rda is ByVal, so the caller's value is not changed.
            If h < BinaryResources.GetDouble(111) Then h = BinaryResources.GetDouble(111)
            If PRzL <= BinaryResources.GetDouble(189) Then
                Interpolateclay = ROWE_Reduction_StiffWallsClay(Icn, h)
            ElseIf PRzL > BinaryResources.GetDouble(189) And PRzL <= BinaryResources.GetDouble(191) Then
                Dim DRclayStiff As Double = ROWE_Reduction_StiffWallsClay(Icn, h)
                Dim DRclaysec As Double = ROWE_Reduction_WorkingStressClay(Icn, h)
                ' Between GetDouble(189) and GetDouble(191), the result runs linearly from the
                ' stiff-wall value to the working-stress value. Both are read at the same Icn and
                ' h.
                Interpolateclay = Find_VALinBetweenX(PRzL, BinaryResources.GetDouble(189), DRclayStiff, BinaryResources.GetDouble(191), DRclaysec)
            ElseIf PRzL > BinaryResources.GetDouble(191) And PRzL <= BinaryResources.GetDouble(192) Then
                Dim DrClaysec As Double = ROWE_Reduction_WorkingStressClay(Icn, h)
                Dim DRpileClay As Double = ROWE_Reduction_YieldPointOfPilingClay(Icn, h)
                ' Between GetDouble(191) and GetDouble(192), the result blends the working-stress
                ' and yield-point values in the same way.
                Interpolateclay = Find_VALinBetweenX(PRzL, BinaryResources.GetDouble(191), DrClaysec, BinaryResources.GetDouble(192), DRpileClay)
            ElseIf PRzL > BinaryResources.GetDouble(192) Then
                Interpolateclay = ROWE_Reduction_YieldPointOfPilingClay(Icn, h)
            End If
        End Function

        Private Function SoilSpringIsSandOrSilt(ByRef Spring As SoilMath.SoilData2, ByRef SoilData As List(Of EarthPressure.SoilLayer2), ByRef i As Integer) As Boolean
            ' AndAlso keeps a negative SoilIndex from indexing SoilData; such a spring counts as
            ' not sand. Layers of type 0 or of type GetInt(3) both count as sand or silt.
            If Spring.SoilIndex(i) >= 0 AndAlso (SoilData(Spring.SoilIndex(i)).SoilType = BinaryResources.GetInt(3) Or SoilData(Spring.SoilIndex(i)).SoilType = 0) Then
                SoilSpringIsSandOrSilt = True
            End If
        End Function

        Private Function SoilSpringIsClay(ByRef Spring As SoilMath.SoilData2, ByRef SoilData As List(Of EarthPressure.SoilLayer2), ByRef i As Integer) As Boolean
            ' Only SoilType 1 counts as clay. A negative SoilIndex returns the Boolean default,
            ' False.
            If Spring.SoilIndex(i) >= 0 AndAlso SoilData(Spring.SoilIndex(i)).SoilType = 1 Then
                SoilSpringIsClay = True
            End If
        End Function

        Function StabilityNumber(ByRef cpm As Double, ByRef Cp As Double) As Double
            ' A Cp of zero makes the quotient infinite, or NaN when cpm is also zero. A positive
            ' infinity sends each clay curve to its fixed value above GetDouble(138).
            StabilityNumber = BinaryResources.GetDouble(50) * cpm / Cp
        End Function

    End Class

End Module
