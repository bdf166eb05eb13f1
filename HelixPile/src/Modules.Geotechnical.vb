' Computes a basal factor of safety for one wall stage from the ground-level difference across the
' wall. It samples soil at fixed depth steps below the active wall bottom and keeps running means
' of cohesion, friction angle and unit weight. It then takes a vertical stress and a divisor from
' SetVerticalStressesForBasal and keeps the smallest strength-to-stress ratio over all sampled
' depths. Results leave through ByRef arguments: maxDepth gets the last sampled elevation and
' strReport gets one line appended. When ShowOut is set, rpt also receives the worked steps.
Partial Module BasalFootingCalculator

    Public Function Calculate_BasalFSIndex_Prandtl(ByRef i_wall As Integer, ByRef wW As WallAnalysis.WallSolver, _
                                                   ByVal boringData As BoringHelpers.Boring, _
                                                   ByRef Cb1 As StageListHelpers.StageSettings, ByRef Cb2 As StageListHelpers.StageSettings, _
                                                   ByRef oOpt As FlowBoundaryHelpers.AnalysisOptions, _
                                                   ByRef gu As ProjectInfoHelper.ProjectInfo2, _
                                                   ByRef Lusers As List(Of EarthPressure.SoilLayer2), _
                                                   ByRef oCodes As SoilCodeDefaults.SoilCodeSet, _
                                                   ByRef SL As SummaryTableBuilder.DesignSection, _
                                                   ByRef maxDepth As Double, _
                                                   ByRef UseEquivBoring As Boolean, _
                                                   ByRef strReport As String, _
                                                   ByRef strBotSigv As String, _
                                                   ByRef ShowOut As Boolean, _
                                                   ByRef rpt As FormulaFormatting.FractionBuilder, _
                                                   ByRef oWall As WallAnalysis.RetainingWall, _
                                                   ByRef project As CountryLookup.ProjectModel) As Double

        ' Runs before any sampling, because every SoilAt_XYZ call below reads the same SL,
        ' boringData and Lusers that this call is given.
        If UseEquivBoring Then
            SL.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_wall, wW.RES.x, SL, boringData, Lusers, project)
        End If

        Dim i_dc As Integer, i_dAA As Integer
        Dim z_d_s As Double, z_d_b As Double, DporA As Double
        ' This starting value is returned only when no depth's ratio in the minimum search further
        ' down beats that search's starting bound.
        Dim fs_KeX As Double = BinaryResources.GetDouble(3)
        Dim cZ() As Double, phiZ() As Double, gammaZ() As Double
        Dim i_d As Integer = -1
        Dim cAtMin As Double
        Dim dicb As Integer
        Dim d_a As Double, d_b As Double

        ' Fills d_a and d_b with the left and right water elevations at the wall's X; the higher
        ' of the two is the water test used in both sampling loops.
        Cb1.GetLeftRightWaterElev(d_a, d_b, oWall.X)
        i_dAA = Cb1.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))

        ' The left surface point at index i_dAA is compared with the right surface point at index
        ' GetInt(1), so z_d_s is the higher ground level and z_d_b the lower one.
        z_d_s = Math.Max(Cb1.LeftSurface(i_dAA).Y, Cb1.RightSurface(BinaryResources.GetInt(1)).Y)
        z_d_b = Math.Min(Cb1.LeftSurface(i_dAA).Y, Cb1.RightSurface(BinaryResources.GetInt(1)).Y)

        ' DporA is never negative; for example, left ground at 10 and right ground at 4 give 6.
        DporA = z_d_s - z_d_b

        Dim d_coord As EarthPressure.SoilLayer2
        Dim Zqu() As Double

        'int depth increment depending on consistency of units
        Dim di As Double = BinaryResources.GetDouble(17)
        If SL.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
            di = BinaryResources.GetDouble(1)
        End If

        ' Sampling stops at the shallower of the project bottom and a depth DporA below the wall
        ' bottom. For example, with WallBottomActive -5, Bottom -30, DporA 6 and di 0.5: Max(-30,
        ' -11) is -11, the span is 6 and i_d is 12. CInt rounds, so a span that is not a whole
        ' number of steps is rounded.
        i_d = CInt((Cb1.WallBottomActive - Math.Max(SL.ProjectInfo.Bottom, Cb1.WallBottomActive - DporA)) / di)

        ' The four per-depth arrays and the three mean arrays below share one upper bound derived
        ' from i_d, so each loop index i_dc addresses matching entries in all of them.
        ReDim Preserve cZ(i_d + BinaryResources.GetInt(0) - 1)
        ReDim Preserve phiZ(i_d + BinaryResources.GetInt(0) - 1)
        ReDim Preserve Zqu(i_d + BinaryResources.GetInt(0) - 1)
        ReDim Preserve gammaZ(i_d + BinaryResources.GetInt(0) - 1)

        Dim cMean(i_d + BinaryResources.GetInt(0) - 1) As Double
        Dim phiMean(i_d + BinaryResources.GetInt(0) - 1) As Double
        Dim gammaMean(i_d + BinaryResources.GetInt(0) - 1) As Double

        Dim d_ko As Double, KhKo As Double, sssAKi2 As Double, d_sigv As Double, d_gapwater As Double

        ' The basal check runs only when the level difference exceeds GetDouble(8); otherwise the
        ' fallback at the end supplies the result.
        If DporA > BinaryResources.GetDouble(8) Then
            ' dicb records which side stands higher and is passed on to
            ' SetVerticalStressesForBasal. If neither branch matches, it keeps its default of
            ' zero.
            If Cb1.LeftSurface(i_dAA).Y > Cb1.RightSurface(BinaryResources.GetInt(1)).Y Then
                dicb = -1
            ElseIf Cb1.LeftSurface(i_dAA).Y < Cb1.RightSurface(BinaryResources.GetInt(1)).Y Then
                dicb = BinaryResources.GetInt(0)
            End If

            If ShowOut Then
                rpt.Add_SimpleText(TextDecoder.Decode("", 59337))
                rpt.Add_SimpleText("id = " & Cb1.Name)

                rpt.Add_SimpleEqual("DplusA", TextDecoder.Decode("", 63298), CStr(Math.Round(DporA, BinaryResources.GetInt(2))), gu.Panel & TextDecoder.Decode("", 63327))
                rpt.Add_SimpleText(TextDecoder.Decode("", 59277))
            End If

            ' With no soil zones, properties come from one lookup at the wall's X. Otherwise each
            ' property is the sum of lookups at the wall's X and at the right surface point's X,
            ' scaled by GetDouble(17).
            If SL.SoilZones.Count = 0 Then
                For i_dc = BinaryResources.GetInt(1) To i_d Step BinaryResources.GetInt(0)

                    ' z_d_s is reused here as the sample elevation, so after the loop it holds the
                    ' deepest sampled elevation.
                    z_d_s = Cb1.WallBottomActive - i_dc * di
                    Zqu(i_dc) = z_d_s

                    d_coord = UnitConversions.SoilAt_XYZ(i_wall, wW.RES.x, z_d_s, Cb1, boringData, oWall, Lusers, oCodes, BinaryResources.GetInt(1) <> 0, SL, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))

                    cZ(i_dc) = d_coord.Cohesion
                    phiZ(i_dc) = d_coord.FrictionAngle
                    gammaZ(i_dc) = d_coord.UnitWeightDry

                    'for z above water table
                    If z_d_s <= Math.Max(d_a, d_b) Then
                        ' At or below the higher water elevation, the dry unit weight is replaced
                        ' by the total unit weight minus the groundwater Height of
                        ' SL.Walls(GetInt(1)), scaled by ProjectInfo.v.
                        gammaZ(i_dc) = (d_coord.UnitWeightTotal - SL.Walls(BinaryResources.GetInt(1)).GroundWater.Height) * SL.ProjectInfo.v
                    End If

                    ' The means are refreshed at every step from the filled arrays and the current
                    ' index. This lets the minimum search later read one mean per depth.
                    cMean(i_dc) = GeometryHelpers.Array_FindAverage(cZ, i_dc)
                    phiMean(i_dc) = GeometryHelpers.Array_FindAverage(phiZ, i_dc)
                    gammaMean(i_dc) = GeometryHelpers.Array_FindAverage(gammaZ, i_dc)

                Next i_dc
            Else
                Dim d_coord_1 As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

                For i_dc = BinaryResources.GetInt(1) To i_d Step BinaryResources.GetInt(0)

                    z_d_s = Cb1.WallBottomActive - i_dc * di
                    Zqu(i_dc) = z_d_s

                    d_coord = UnitConversions.SoilAt_XYZ(i_wall, wW.RES.x, z_d_s, Cb1, boringData, oWall, Lusers, oCodes, BinaryResources.GetInt(1) <> 0, SL, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))
                    ' The same depth is sampled at the right surface point's X, so the two columns
                    ' are combined level by level.
                    d_coord_1 = UnitConversions.SoilAt_XYZ(i_wall, Cb1.RightSurface(BinaryResources.GetInt(1)).X, z_d_s, Cb1, boringData, oWall, Lusers, oCodes, BinaryResources.GetInt(1) <> 0, SL, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))

                    cZ(i_dc) = BinaryResources.GetDouble(17) * (d_coord.Cohesion + d_coord_1.Cohesion)
                    phiZ(i_dc) = BinaryResources.GetDouble(17) * (d_coord.FrictionAngle + d_coord_1.FrictionAngle)
                    gammaZ(i_dc) = BinaryResources.GetDouble(17) * (d_coord.UnitWeightDry + d_coord_1.UnitWeightDry)

                    'for z above water table
                    If z_d_s <= Math.Max(d_a, d_b) Then
                        gammaZ(i_dc) = (BinaryResources.GetDouble(17) * (d_coord.UnitWeightTotal + d_coord_1.UnitWeightTotal) - SL.Walls(BinaryResources.GetInt(1)).GroundWater.Height) * SL.ProjectInfo.v
                    End If

                    cMean(i_dc) = GeometryHelpers.Array_FindAverage(cZ, i_dc)
                    phiMean(i_dc) = GeometryHelpers.Array_FindAverage(phiZ, i_dc)
                    gammaMean(i_dc) = GeometryHelpers.Array_FindAverage(gammaZ, i_dc)

                Next i_dc
            End If

            maxDepth = z_d_s
            ' With no depth steps, the default GetDouble(86) is returned and the vertical stress
            ' routine is not called.
            If i_d = -1 Then
                fs_KeX = BinaryResources.GetDouble(86)
            Else
                ' d_sigv and d_gapwater start at zero and are read immediately afterwards, so this
                ' call is where they get their values.
                SetVerticalStressesForBasal(dicb, Cb1.WallBottomActive, i_wall, Cb1, SL, wW, DporA, boringData, Lusers, gu, oCodes, d_a, d_b, rpt, ShowOut, d_sigv, d_gapwater, d_ko, KhKo, oWall, project)

                ' When the vertical stress equals GetDouble(8), the result is set to that same
                ' value and the depth search is skipped.
                If d_sigv = BinaryResources.GetDouble(8) Then
                    fs_KeX = BinaryResources.GetDouble(8)
                    If ShowOut Then
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 60553), "q<sub>c</sub> H", TextDecoder.Decode("", 59399), TextDecoder.Decode("", 58541))
                    End If
                Else
                    Dim Nq As Double, Nc As Double, Ng As Double
                    Dim CriticalSigma(i_d + BinaryResources.GetInt(0) - 1) As Double
                    Dim sbKi3 As Double = BinaryResources.GetDouble(86)

                    Dim i_min As Integer = -1

                    Dim cft3 As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)

                    ' The factors at each depth are taken from the mean friction angle down to
                    ' that depth, not from the point value there.
                    For i_dc = BinaryResources.GetInt(1) To i_d Step BinaryResources.GetInt(0)
                        Nq = CDbl(cft3.FOOT_Nq(phiMean(i_dc), BinaryResources.GetInt(1) <> 0))
                        Nc = cft3.FOOT_Nc(phiMean(i_dc), BinaryResources.GetInt(1) <> 0)
                        Ng = CDbl(cft3.FOOT_Ng(BinaryResources.GetInt(1), phiMean(i_dc), BinaryResources.GetInt(1) <> 0))

                        ' For example, d_sigv 100, Nq 10, w 1, cMean 20, Nc 20 and d_gapwater 50
                        ' give (1000 + 400) / 50 = 28. A zero d_gapwater yields Infinity or NaN
                        ' rather than an exception, and NaN never passes the comparison below.
                        CriticalSigma(i_dc) = (d_sigv * Nq + SL.ProjectInfo.w * cMean(i_dc) * Nc) / d_gapwater

                        ' Only ratios strictly below the running bound count, so on a tie the
                        ' shallower depth is kept. i_min remembers where the minimum was found,
                        ' for the report.
                        If CriticalSigma(i_dc) < sbKi3 Then
                            i_min = i_dc
                            fs_KeX = CriticalSigma(i_dc)
                            sbKi3 = fs_KeX
                        End If
                    Next i_dc

                    ' The block reads cMean and phiMean at i_min, so i_min must be a valid index
                    ' into those arrays whenever this test passes.
                    If ShowOut And If(i_min < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                        rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62918), CStr(Math.Round(sssAKi2, BinaryResources.GetInt(2))), gu.Grade & TextDecoder.Decode("", 60462))

                        ' These label and unit arrays are handed to Add_FractionGeneric as filled
                        ' below; entries that are not assigned stay Nothing.
                        Dim arrNoPref3(BinaryResources.GetInt(2) - 1) As String
                        Dim arrPref3(BinaryResources.GetInt(2) - 1) As String
                        Dim arrSufF3(BinaryResources.GetInt(2) - 1) As String
                        Dim arrValue3(BinaryResources.GetInt(2) - 1) As String
                        Dim arrLabelN3(BinaryResources.GetInt(3) - 1) As String
                        Dim arrUnitsN3(BinaryResources.GetInt(3) - 1) As String
                        Dim arrLabelD3(BinaryResources.GetInt(3) - 1) As String
                        Dim arrUnitsD3(BinaryResources.GetInt(3) - 1) As String

                        cAtMin = cMean(i_min)

                        rpt.Add_SimpleText(TextDecoder.Decode("", 57836))

                        rpt.Add_SimpleEqual("q<sub>c</sub>", TextDecoder.Decode("", 57633), CStr(Math.Round(cAtMin, gu.Style)), gu.Thickness)

                        rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59954), CStr(Math.Round(phiMean(i_min), BinaryResources.GetInt(3))), TextDecoder.Decode("", 63046))

                        arrPref3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62122)
                        arrSufF3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57633)
                        arrPref3(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61617) & GeometryHelpers.ConfigTextFour
                        arrSufF3(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58655)
                        arrPref3(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59716)
                        arrSufF3(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61958)
                        arrUnitsN3(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextFour
                        arrLabelD3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62477)
                        arrUnitsN3(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59587)
                        arrLabelD3(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57865)

                        ' The fraction line shows the selected minimum ratio rounded to GetInt(2)
                        ' decimals.
                        rpt.Add_FractionGeneric("N<sub> ", "q<sub>c</sub> H", _
                                                arrNoPref3, arrPref3, arrSufF3, arrValue3, _
                                                arrLabelN3, arrUnitsN3, arrLabelD3, arrUnitsD3, _
                                                CStr(Math.Round(fs_KeX, BinaryResources.GetInt(2))), "<sup>2</sup>")
                    End If
                End If
            End If
        Else
            ' This fallback line is written to rpt whether or not ShowOut is set.
            fs_KeX = BinaryResources.GetDouble(86)

            rpt.Add_SimpleEqual("N<sub> ", "q<sub>c</sub> H", TextDecoder.Decode("", 62225), TextDecoder.Decode("", 61155))
        End If

        ' Every path appends strBotSigv and the rounded result to strReport, so callers that reuse
        ' strReport across walls accumulate one line per call.
        strReport = strReport & strBotSigv & TextDecoder.Decode("", 60854) & CStr(Math.Round(fs_KeX, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62886)
        Return fs_KeX
    End Function

End Module
