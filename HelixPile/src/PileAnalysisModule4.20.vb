Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Fills the per-layer shear arrays of stressPoint in place (tf_cylinder, tf_shaft,
        ''' tf_shaftForTorque and, in grouted or pressured cases, q) and writes the matching
        ''' design-shear derivation to Report_1. It also appends one friction note to sReport. The
        ''' stages run in a fixed order: report text, per-layer soil shear, grout and external-RC
        ''' overrides of tf_shaft, the free-length reset, then the optional FHWA cap. Each later
        ''' stage overwrites what earlier ones wrote, so reordering them changes results.
        ''' </summary>
        Public Sub SetStressPointDesignShear(ByRef pileIndex As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef applyGroutBond As Boolean, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef pileSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef sReport As String, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef Report_1 As FormulaFormatting.FractionBuilder, ByRef ShaftInfo As MOD_Helical.Helical_Pile)
            Dim PilePerim As Double
            Dim StartDistance As Double
            Dim DepthRatio As Double
            Dim UseExternalPipe As Boolean
            Dim muShaftMultiply As Boolean
            Dim StressPointDistanceFromTop As Double
            Dim LayerIndex As Integer
            Dim UpperIndex As Integer

            ' PilePerim is the value later multiplied by q or the tieback pressure to turn bond
            ' into tf_shaft. It is a resource constant for one unit system; otherwise it is
            ' ProjectInfo.w, rescaled for the unit system matching resource index 16. It never
            ' depends on the pile or grout diameter.
            PilePerim = BinaryResources.GetDouble(9)
            If designSection.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                DepthRatio = BinaryResources.GetDouble(9) / designSection.ProjectInfo.w
                PilePerim = BinaryResources.GetDouble(235)
            Else
                DepthRatio = BinaryResources.GetDouble(9) / designSection.ProjectInfo.w
                PilePerim = designSection.ProjectInfo.w
                If designSection.ProjectInfo.UnitSystem = BinaryResources.GetInt(16) Then PilePerim = PilePerim * BinaryResources.GetDouble(236)
            End If
            Dim DistanceFromPileStart As Double
            Dim ShaftFriction As Double
            Dim AngleRad As Double

            ' The configured friction factor is capped at the resource constant at index 9 by
            ' Math.Min, so a larger setting cannot raise shaft friction. The rounded factor is
            ' noted in sReport, which the caller passes ByRef, only when the capped value differs
            ' from that constant.
            ShaftFriction = pileSettings.Return_Friction_Factor()
            ShaftFriction = Math.Min(ShaftFriction, BinaryResources.GetDouble(9))
            If ShaftFriction <> BinaryResources.GetDouble(9) Then sReport = sReport & TextDecoder.Decode("", 58986) & Math.Round(ShaftFriction, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63605)
            ' UpperIndex comes from stressPoint.Z and bounds every per-layer loop except the FHWA
            ' cap. The other arrays indexed with it (X, SVeff, SHeff, c, fr, q, D_Shaft and the tf
            ' arrays) must be at least this long, or the loops throw IndexOutOfRangeException.
            UpperIndex = stressPoint.Z.GetUpperBound(BinaryResources.GetInt(1))
            Dim StressPointShearDisturbanceCoefficient As Double
            Dim NormalStress(UpperIndex) As Double
            AngleRad = ShaftInfo.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim FrictionMultiply As Double
            Dim ShaftDisturbanceFactor As Double = BinaryResources.GetDouble(9)
            Dim Shaft_Cohesion_Multiply As Double = BinaryResources.GetDouble(9)
            Dim Shaft_FrictionMultipy As Double = BinaryResources.GetDouble(9)
            Report_1.Add_SimpleText(TextDecoder.Decode("", 63469) & CStr(pileIndex))
            If ShaftInfo.ShaftIsGrouted Then
                Report_1.Add_SimpleEqual(TextDecoder.Decode("", 61330), TextDecoder.Decode("", 62493), Math.Round(ShaftInfo.ShaftGroutDiameter, CountryLookup.Project3D.GeneralInfo.ah), CountryLookup.Project3D.GeneralInfo.d)
                If ShaftInfo.ShaftGroutDiameter > anchor.Dp Then
                    Report_1.Add_SimpleEqual(TextDecoder.Decode("", 63237), TextDecoder.Decode("", 60285), Math.Round(anchor.Dp, CountryLookup.Project3D.GeneralInfo.ah), CountryLookup.Project3D.GeneralInfo.d)
                    If ShaftInfo.ShaftGroutLimitLength Then Report_1.Add_SimpleEqual(TextDecoder.Decode("", 57517), TextDecoder.Decode("", 62877), Math.Round(ShaftInfo.ShaftGrout_Offset, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.pan & TextDecoder.Decode("", 61383))
                    UseExternalPipe = BinaryResources.GetInt(0)
                End If
            End If
            If pileSettings.Use_AdditionalMultipliersOnShaft Then
                Shaft_Cohesion_Multiply = pileSettings.MULT_Shaft_Cohesion
                Shaft_FrictionMultipy = pileSettings.MULT_Shaft_Friction

                Report_1.Add_SimpleText(TextDecoder.Decode("", 61867))
                Report_1.Add_SimpleEqual(TextDecoder.Decode("", 57653), TextDecoder.Decode("", 62639), Math.Round(Shaft_Cohesion_Multiply, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62343))
                Report_1.Add_SimpleEqual(TextDecoder.Decode("", 57653), TextDecoder.Decode("", 62528) & GeometryHelpers.ConfigTextTwo, Math.Round(Shaft_FrictionMultipy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60126))
                muShaftMultiply = CBool(BinaryResources.GetInt(0))
            End If
            ' The disturbance factor is floored at the resource constant at index 8 by Math.Max,
            ' so a lower configured value cannot go below it. It scales only the cohesion term of
            ' tf_shaft, not tf_cylinder.
            If pileSettings.UseShaftDisturbanceFactor Then
                ShaftDisturbanceFactor = Math.Max(pileSettings.ShaftDistrurbanceFactor, BinaryResources.GetDouble(8))

                Report_1.Add_SimpleText(TextDecoder.Decode("", 61127))
                Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61798), Math.Round(ShaftDisturbanceFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62275))
            End If
            ' DFRC is reported only when the grouting branch set UseExternalPipe, while DFRP is
            ' always reported. The layer loop chooses between them point by point.
            If UseExternalPipe Then Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 62493), Math.Round(pileSettings.DFRC, BinaryResources.GetInt(3)), TextDecoder.Decode("", 59510))
            Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 63306), Math.Round(pileSettings.DFRP, BinaryResources.GetInt(3)), TextDecoder.Decode("", 59141))
            ' The non-short-circuit And evaluates both flags, and the branch only adds a report
            ' line.
            If pileSettings.UseSoilBonds And UseExternalPipe Then

                Report_1.Add_SimpleText(TextDecoder.Decode("", 61942))
            End If
            ' The friction method only chooses which formula text is reported. A value with no
            ' matching Case adds no formula line, and the computation below is the same for every
            ' method.
            Select Case pileSettings.Shaft_Friction_Method

                Case 0
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 59007))
                    Report_1.Add_TwoParameterSubtract(TextDecoder.Decode("", 63160), TextDecoder.Decode("", 58669), TextDecoder.Decode("", 60113), "", TextDecoder.Decode("", 57958) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63605), "", TextDecoder.Decode("", 59768), "")

                Case BinaryResources.GetInt(0)
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 57374))
                    Report_1.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 63160), TextDecoder.Decode("", 58669), TextDecoder.Decode("", 61450), "", TextDecoder.Decode("", 61491), "", TextDecoder.Decode("", 60536) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60356), TextDecoder.Decode("", 62571))

                Case BinaryResources.GetInt(20)
                    Report_1.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 63160), TextDecoder.Decode("", 58669), TextDecoder.Decode("", 61878) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62662), "", TextDecoder.Decode("", 61491), "", TextDecoder.Decode("", 60460) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60356), TextDecoder.Decode("", 62571))

            End Select
            Report_1.Add_SimpleText(TextDecoder.Decode("", 63055))

            Select Case pileSettings.MyTB.Adhesion_Mode

                Case 0
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 57464))
                    Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62747), Math.Round(pileSettings.MyTB.AdhesionAtLimit1, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62341) & Math.Round(pileSettings.MyTB.Clim1, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Grade)
                    Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60953), Math.Round(pileSettings.MyTB.AdhesionAtLimit2, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61086) & Math.Round(pileSettings.MyTB.Clim2, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Grade)
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 60662))

                Case 1
                    Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60327), Math.Round(pileSettings.MyTB.Cmult, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62662))

                Case 2
                    ' KsatmMPa is reported only. It starts from one resource constant and switches
                    ' to another for the unit system matching resource index 3. For higher
                    ' unit-system numbers it is scaled by the base MaterialTable SectionModulus
                    ' over the current system's entry, then rounded to RoundingDigits plus a
                    ' resource offset.
                    Dim KsatmMPa As Double = BinaryResources.GetDouble(974)

                    If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(3) Then KsatmMPa = BinaryResources.GetDouble(2733)
                    If CountryLookup.GeneralInfo().UnitSystem > BinaryResources.GetInt(3) Then KsatmMPa = Math.Round(BinaryResources.GetDouble(2733) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - BinaryResources.GetInt(0)).SectionModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0))
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 62613))
                    Report_1.Add_TwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60049), CStr(KsatmMPa) & CountryLookup.GeneralInfo().Grade, "", TextDecoder.Decode("", 63488), TextDecoder.Decode("", 57885), TextDecoder.Decode("", 63094), TextDecoder.Decode("", 62571))
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 59477))

                Case 8
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 58666))

                Case 10
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 63100))

                Case 6
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 62850))

                Case 7
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 63342))

                Case 9
                    Report_1.Add_FractionTwoByOne(TextDecoder.Decode("", 60978) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62571), TextDecoder.Decode("", 63059), TextDecoder.Decode("", 60113), "", TextDecoder.Decode("", 60435), TextDecoder.Decode("", 57885), TextDecoder.Decode("", 61814), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58677), TextDecoder.Decode("", 61814), TextDecoder.Decode("", 59280), TextDecoder.Decode("", 62571))
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 61664))

                Case 11
                    Report_1.Add_SimpleText(TextDecoder.Decode("", 60019))

            End Select

            ' Converting AngleRad back with the inverse of the line-35 ratio prints the angle in
            ' its input unit, so the value matches ShaftInfo.Angle up to rounding.
            Report_1.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(AngleRad * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)), TextDecoder.Decode("", 60304))
            Report_1.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60682), TextDecoder.Decode("", 63171), TextDecoder.Decode("", 58669), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59530), TextDecoder.Decode("", 62622), TextDecoder.Decode("", 62571))
            Report_1.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59530), TextDecoder.Decode("", 59663), TextDecoder.Decode("", 61843))

            Report_1.Add_ThreeParameterAdd(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60491), TextDecoder.Decode("", 59821) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59064) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59530), "", TextDecoder.Decode("", 61583), TextDecoder.Decode("", 60490) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59064) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60682), "", TextDecoder.Decode("", 61583), TextDecoder.Decode("", 59170) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60682), "", TextDecoder.Decode("", 59863), TextDecoder.Decode("", 62571))

            Report_1.Add_SimpleText(TextDecoder.Decode("", 57855))
            If muShaftMultiply Then
                Report_1.Add_ThreeParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60441) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 57653), TextDecoder.Decode("", 62528) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60491), TextDecoder.Decode("", 57486) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 57959) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63605), "", TextDecoder.Decode("", 62101), TextDecoder.Decode("", 62571))

                Report_1.Add_ThreeParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 61385), TextDecoder.Decode("", 57653), TextDecoder.Decode("", 62639), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59158), TextDecoder.Decode("", 58716), "", TextDecoder.Decode("", 61331), TextDecoder.Decode("", 62571))
            Else
                Report_1.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60441) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60491), TextDecoder.Decode("", 57486) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 57959) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63605), "", TextDecoder.Decode("", 62101), TextDecoder.Decode("", 62571))

                Report_1.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 61385), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59158), TextDecoder.Decode("", 58716), "", TextDecoder.Decode("", 61331), TextDecoder.Decode("", 62571))
            End If

            Report_1.Add_TwoParameterAdd(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 58093), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60441) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 61385), TextDecoder.Decode("", 59442), TextDecoder.Decode("", 62571))

            Report_1.Add_SimpleText(TextDecoder.Decode("", 58195))
            Report_1.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60932) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60491), TextDecoder.Decode("", 57486) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63605), "", TextDecoder.Decode("", 62101), TextDecoder.Decode("", 62571))

            Report_1.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63077), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59158), TextDecoder.Decode("", 58716), "", TextDecoder.Decode("", 61331), TextDecoder.Decode("", 62571))

            Report_1.Add_TwoParameterAdd(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 58093), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60932) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63077), TextDecoder.Decode("", 62983), TextDecoder.Decode("", 62571))

            ' Scans from the start index for the first point whose Z does not exceed the value
            ' Y_SurfaceGeneral returns at that point's X. It takes that point's
            ' StressPointDistanceFromStart as StartDistance and stops. If no point qualifies,
            ' StartDistance keeps its default of 0.
            For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                StressPointDistanceFromTop = SurfaceCalculations.Y_SurfaceGeneral(pileIndex, stressPoint.X(LayerIndex), designSection)
                If stressPoint.Z(LayerIndex) <= StressPointDistanceFromTop Then
                    StartDistance = StressPointDistanceFromStart(LayerIndex, stressPoint)
                    Exit For
                End If
            Next LayerIndex
            ' For each layer this computes normal stress, the adhesion coefficient, then two shear
            ' strengths. tf_cylinder uses only soil friction and adhesion. tf_shaft adds the
            ' friction factor, multipliers, disturbance factor and the interface ratio
            ' FrictionMultiply.
            For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                ' The effective vertical and horizontal stress magnitudes are projected with the
                ' shaft angle, the horizontal magnitude is added, and each part is divided by the
                ' resource constant at index 11. Math.Abs keeps the result non-negative whatever
                ' the sign of SVeff or SHeff.
                NormalStress(LayerIndex) = (Math.Abs(stressPoint.SVeff(LayerIndex) * Math.Cos(AngleRad)) + Math.Abs(stressPoint.SHeff(LayerIndex) * Math.Sin(AngleRad))) / BinaryResources.GetDouble(11) + Math.Abs(stressPoint.SHeff(LayerIndex)) / BinaryResources.GetDouble(11)
                StressPointShearDisturbanceCoefficient = BinaryResources.GetDouble(9)
                ' Every layer uses the same StartDistance, so DepthRatio varies only with each
                ' layer's D_Shaft. A zero D_Shaft gives Infinity, or NaN when StartDistance is
                ' also 0, under Double division instead of an exception.
                DepthRatio = StartDistance / stressPoint.D_Shaft(LayerIndex)
                ' The adhesion coefficient is requested only for layers whose cohesion exceeds the
                ' resource constant at index 8. Other layers keep the default coefficient set just
                ' above.
                If stressPoint.c(LayerIndex) > BinaryResources.GetDouble(8) Then StressPointShearDisturbanceCoefficient = Calculations.Tieback.TB_AdhesionTB(pileSettings.MyTB, stressPoint.c(LayerIndex), stressPoint.SVeff(LayerIndex), DepthRatio, ShaftInfo.PileInstallMethod)
                stressPoint.tf_cylinder(LayerIndex) = NormalStress(LayerIndex) * Math.Tan(stressPoint.fr(LayerIndex) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + stressPoint.c(LayerIndex) * StressPointShearDisturbanceCoefficient
                If ShaftInfo.ShaftIsGrouted = False Then 'if pile shaft is not grouted use pipe DFRcoefficient
                    FrictionMultiply = pileSettings.DFRP / BinaryResources.GetDouble(88)
                Else
                    ' A grout column wider than anchor.Dp takes DFRC; otherwise the ratio is DFRP,
                    ' as for an ungrouted shaft.
                    If ShaftInfo.ShaftGroutDiameter > anchor.Dp Then
                        FrictionMultiply = pileSettings.DFRC / BinaryResources.GetDouble(88)
                    Else
                        FrictionMultiply = pileSettings.DFRP / BinaryResources.GetDouble(88)
                    End If
                    If ShaftInfo.ShaftGroutLimitLength Then
                        DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                        If DistanceFromPileStart > ShaftInfo.Lfix + ShaftInfo.Lfree - ShaftInfo.ShaftGrout_Offset Then FrictionMultiply = pileSettings.DFRP / BinaryResources.GetDouble(88)
                    End If
                    ' For an external pipe, a point qualifies only if its distance is at most
                    ' Lexternal and strictly less than Lfix + Lfree - ShaftGrout_Offset. The
                    ' offset is subtracted here even when ShaftGroutLimitLength is off. Qualifying
                    ' points take DFRP when the grout is narrower than the external pipe's Dp, and
                    ' DFRC otherwise.
                    If anchor.HasExternalPipe Then
                        DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                        If (DistanceFromPileStart > ShaftInfo.Lexternal) = False Then
                            If DistanceFromPileStart < ShaftInfo.Lfix + ShaftInfo.Lfree - ShaftInfo.ShaftGrout_Offset Then
                                If ShaftInfo.ShaftGroutDiameter < anchor.ExternalPipe.Dp Then
                                    FrictionMultiply = pileSettings.DFRP / BinaryResources.GetDouble(88)
                                Else
                                    FrictionMultiply = pileSettings.DFRC / BinaryResources.GetDouble(88)
                                End If
                            End If
                        End If
                    End If
                    ' For an external RC, points strictly closer than Lexternal take DFRC. This
                    ' check runs last, so it overrides the grout-limit and external-pipe choices
                    ' for those points.
                    If anchor.HasExternalRC Then
                        DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                        If (DistanceFromPileStart > ShaftInfo.Lexternal) = False Then
                            If DistanceFromPileStart < ShaftInfo.Lexternal Then FrictionMultiply = pileSettings.DFRC / BinaryResources.GetDouble(88)
                        End If
                    End If
                End If
                ' The friction angle is scaled by the same ratio as AngleRad and then by
                ' FrictionMultiply before Math.Tan, so the interface ratio scales the angle rather
                ' than the tangent. The cohesion term carries the adhesion coefficient,
                ' disturbance factor and cohesion multiplier.
                stressPoint.tf_shaft(LayerIndex) = ShaftFriction * Shaft_FrictionMultipy * NormalStress(LayerIndex) * Math.Tan(stressPoint.fr(LayerIndex) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * FrictionMultiply) + stressPoint.c(LayerIndex) * StressPointShearDisturbanceCoefficient * ShaftDisturbanceFactor * Shaft_Cohesion_Multiply
                ' The torque copy is taken before the grout, pressure and external-RC overrides,
                ' so tf_shaftForTorque keeps this soil-based value. Only the free-length reset
                ' below changes it afterwards, and the FHWA cap never touches it.
                stressPoint.tf_shaftForTorque(LayerIndex) = stressPoint.tf_shaft(LayerIndex)
            Next LayerIndex
            'accounts for grouted piles
            Dim HeightOfGrout As Double
            ' Grout overrides replace tf_shaft with q times PilePerim (bond) or with the tieback
            ' pressure times PilePerim. They apply only when the grout diameter is not smaller
            ' than anchor.Dp. The pressure loops run after the bond loops, so when both apply the
            ' pressure value wins and q is overwritten with the pressure too.
            If ShaftInfo.ShaftIsGrouted Then
                If (anchor.HasExternalPipe = False) Then
                    ' Without a grout length limit, every layer is overridden whatever its
                    ' distance from the pile start.
                    If ShaftInfo.ShaftGroutLimitLength = False Then
                        If anchor.Dp > ShaftInfo.ShaftGroutDiameter Then
                            ' do nothing (no munipulation base on assigned values in RVS)
                        Else
                            If applyGroutBond Then
                                For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                                    stressPoint.tf_shaft(LayerIndex) = stressPoint.q(LayerIndex) * PilePerim
                                Next LayerIndex
                            End If
                            If pileSettings.MyTB.IsPressured Then
                                For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                                    stressPoint.q(LayerIndex) = pileSettings.MyTB.Pressure
                                    stressPoint.tf_shaft(LayerIndex) = pileSettings.MyTB.Pressure * PilePerim
                                Next LayerIndex
                            End If
                        End If
                    Else 'If grt is limited
                        If anchor.Dp > ShaftInfo.ShaftGroutDiameter Then
                            ' do nothing (no munipulation base on assigned values in RVS)
                        Else
                            If applyGroutBond Then
                                For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                                    DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                                    If DistanceFromPileStart <= ShaftInfo.Lfix + ShaftInfo.Lfree - ShaftInfo.ShaftGrout_Offset Then stressPoint.tf_shaft(LayerIndex) = stressPoint.q(LayerIndex) * PilePerim
                                Next LayerIndex
                            End If
                            If pileSettings.MyTB.IsPressured Then
                                For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                                    DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                                    If DistanceFromPileStart <= ShaftInfo.Lfix + ShaftInfo.Lfree - ShaftInfo.ShaftGrout_Offset Then
                                        stressPoint.q(LayerIndex) = pileSettings.MyTB.Pressure
                                        stressPoint.tf_shaft(LayerIndex) = pileSettings.MyTB.Pressure * PilePerim
                                    End If
                                Next LayerIndex
                            End If
                        End If
                    End If
                Else 'if pile shaft is grouted but has external pipe
                    If anchor.Dp > ShaftInfo.ShaftGroutDiameter Then
                    Else
                        ' HeightOfGrout is the grouted length, reduced by the offset when the
                        ' limit is on; for example 8 + 4 - 2 = 10. Points within it and beyond
                        ' Lexternal always get the grout value. Points within Lexternal get it
                        ' only when the grout diameter exceeds the external pipe's Dp.
                        HeightOfGrout = ShaftInfo.Lfix + ShaftInfo.Lfree
                        If ShaftInfo.ShaftGroutLimitLength Then HeightOfGrout = HeightOfGrout - ShaftInfo.ShaftGrout_Offset
                        If applyGroutBond Then
                            For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                                DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                                If DistanceFromPileStart <= HeightOfGrout Then
                                    If DistanceFromPileStart > ShaftInfo.Lexternal Then
                                        'means isnide the grouted pile
                                        stressPoint.tf_shaft(LayerIndex) = stressPoint.q(LayerIndex) * PilePerim
                                    Else
                                        ' if grout diameter is greater than external diameter use pile diameter
                                        If ShaftInfo.ShaftGroutDiameter > anchor.ExternalPipe.Dp Then
                                            stressPoint.tf_shaft(LayerIndex) = stressPoint.q(LayerIndex) * PilePerim
                                        End If
                                    End If
                                End If
                            Next LayerIndex
                        End If
                        If pileSettings.MyTB.IsPressured Then
                            For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                                DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                                If DistanceFromPileStart <= HeightOfGrout Then
                                    If DistanceFromPileStart > ShaftInfo.Lexternal Then
                                        'means isnide the grouted pile
                                        stressPoint.q(LayerIndex) = pileSettings.MyTB.Pressure
                                        stressPoint.tf_shaft(LayerIndex) = pileSettings.MyTB.Pressure * PilePerim
                                    Else
                                        ' if grout diameter is greater than external diameter use pile diameter
                                        If ShaftInfo.ShaftGroutDiameter > anchor.ExternalPipe.Dp Then
                                            stressPoint.q(LayerIndex) = pileSettings.MyTB.Pressure
                                            stressPoint.tf_shaft(LayerIndex) = pileSettings.MyTB.Pressure * PilePerim
                                        End If
                                    End If
                                End If
                            Next LayerIndex
                        End If

                    End If
                End If
            End If
            'for pile with external pipe. Calculates interaction with pipe
            If anchor.HasExternalRC And applyGroutBond Then
                For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                    DistanceFromPileStart = StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex)
                    If DistanceFromPileStart < ShaftInfo.Lexternal Then
                        stressPoint.tf_shaft(LayerIndex) = stressPoint.q(LayerIndex) * PilePerim
                    Else

                        ' The loop stops at the first point not closer than Lexternal, so it
                        ' assumes points are ordered by increasing distance from the pile start. A
                        ' later point that is closer would not be updated.
                        Exit For 'since no more here for stress point
                    End If
                Next LayerIndex
            End If
            ' Every point closer to the pile start than Lfree has q and all three shear values
            ' reset to the resource constant at index 8. This runs after all overrides, so nothing
            ' computed above survives in the free length. With Lfree 4, a point at 3.9 is reset
            ' and a point at 4 keeps its values.
            For LayerIndex = BinaryResources.GetInt(1) To UpperIndex
                If StressPointDistanceFromPileStart(ShaftInfo, stressPoint, LayerIndex) < ShaftInfo.Lfree Then
                    stressPoint.q(LayerIndex) = BinaryResources.GetDouble(8)
                    stressPoint.tf_shaft(LayerIndex) = BinaryResources.GetDouble(8)
                    stressPoint.tf_shaftForTorque(LayerIndex) = BinaryResources.GetDouble(8)
                    stressPoint.tf_cylinder(LayerIndex) = BinaryResources.GetDouble(8)
                    stressPoint.q(LayerIndex) = BinaryResources.GetDouble(8)
                End If
            Next LayerIndex
            'here uses the DeepFoundation capacity to find max limiting value
            Select Case pileSettings.LimitShaftResistanceMode
                ' When the mode matches resource index 0, the value from FHWA_1999_qsMaxSands caps
                ' tf_shaft and tf_cylinder for every layer whose SoilType differs from resource
                ' index 16. tf_shaftForTorque is not capped, and other modes apply no cap.
                Case BinaryResources.GetInt(0) 'uses FHWA to find limit qsShaft max
                    Dim qsmaxFHWA As Double = PileCapacityMethods.PileCapacity.FHWA_1999_qsMaxSands(CountryLookup.GeneralInfo())
                    ' This loop is bounded by tf_shaft's own upper bound rather than UpperIndex
                    ' and also indexes stressPoint.SL, so SL must be at least as long as tf_shaft.
                    For LayerIndex = BinaryResources.GetInt(1) To stressPoint.tf_shaft.GetUpperBound(BinaryResources.GetInt(1))
                        If stressPoint.SL(LayerIndex).SoilType <> BinaryResources.GetInt(16) Then
                            stressPoint.tf_shaft(LayerIndex) = Math.Min(stressPoint.tf_shaft(LayerIndex), qsmaxFHWA)
                            stressPoint.tf_cylinder(LayerIndex) = Math.Min(stressPoint.tf_cylinder(LayerIndex), qsmaxFHWA)
                        End If
                    Next LayerIndex
            End Select

        End Sub

    End Class

End Module
