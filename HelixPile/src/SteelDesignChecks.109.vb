#Region "Design check"

Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ' AREMA 2021 Section 15.6: Combined Bending and Axial Compression - Moment Requirements & 15.6.1.3: 15.6.1.5 Combined Bending About Both Axes
        ' name: AREMA_2021_SteelCheck

        Public Function AREMA_2021_SteelCheck(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef steelCode As SteelCodes.SteelCode, ByRef axialForce As Double, ByRef momentX As Double, ByRef momentY As Double, ByRef axialCapacity As Double, ByRef momentCapacityX As Double, ByRef momentCapacityY As Double, ByRef formula As FormulaFormatting.FractionBuilder, ByRef allowMomentX As Double, ByRef allowMomentY As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            ' Callers pass stresses, not forces: axialForce is the actual axial stress,
            ' axialCapacity the allowable one, and the moment pairs are actual and allowable
            ' bending stresses, so each ratio is a stress ratio. With a zero axialCapacity the
            ' ratio is infinite or NaN, and a NaN fails the test below and takes the Else branch.
            Dim axialRatio As Double = axialForce / axialCapacity
            Dim ratioX, ratioY, interaction, slendernessX, slendernessY, reductionX, reductionY, stressInteraction, stressFactor As Double
            Dim stressRatio As Double

            ' At or below the GetDouble(286) threshold the three ratios are simply added; for
            ' example 0.2 + 0.5 + 0.1 = 0.8. Above it the bending ratios are amplified and a
            ' second, yield-based check also runs.
            If axialRatio <= BinaryResources.GetDouble(286) Then
                ' Every formula line here pairs decoded labels with a value rounded to GetInt(2)
                ' digits; only that value depends on the inputs.
                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 61178), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 61178), "", "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 61178), "", "", CStr(Math.Round(axialRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63519))
                interaction = Math.Abs(axialForce / axialCapacity) + Math.Abs(momentX / momentCapacityX) + Math.Abs(momentY / momentCapacityY)
                ratioX = Math.Abs(momentX / momentCapacityX)
                ratioY = Math.Abs(momentY / momentCapacityY)

                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62232), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59220), "", "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 63224), "", "", CStr(Math.Round(ratioX, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59674))
                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62236), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59387), "", "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 60286), "", "", CStr(Math.Round(ratioY, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58111))

                ' allowMomentX and allowMomentY are ByRef and replace the caller's
                ' SlendernessRatio and TorsionalDemand. Each axis keeps the share left after the
                ' other two ratios, floored at the GetDouble(8) value, and is then turned into a
                ' moment by the section modulus and the GetDouble(95) divisor, as in the caller.
                ' With an axial ratio of 0.2 and a y ratio of 0.1, the x share is the GetDouble(9)
                ' value minus 0.3.
                allowMomentX = momentCapacityX * Math.Max(BinaryResources.GetDouble(9) - Math.Abs(axialForce / axialCapacity) - Math.Abs(momentY / momentCapacityY), BinaryResources.GetDouble(8)) * section.Sxx / BinaryResources.GetDouble(95)
                allowMomentY = momentCapacityY * Math.Max(BinaryResources.GetDouble(9) - Math.Abs(axialForce / axialCapacity) - Math.Abs(momentX / momentCapacityX), BinaryResources.GetDouble(8)) * section.Syy / BinaryResources.GetDouble(95)

                formula.Add_ThreeParameterAdd(TextDecoder.Decode("", 59743), TextDecoder.Decode("", 58684), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 61178), "", TextDecoder.Decode("", 59207), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62232), "", TextDecoder.Decode("", 59207), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62236), "", CStr(Math.Round(interaction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61619))
                ' Setup Check
                AREMA_2021_SteelCheck = interaction
            Else 'axialRatio > 0.286
                ' Slenderness about each axis, K·L·Scale/r, feeds the amplification factors.
                slendernessX = checkData.Kx * checkData.Lx * projectInfo.Scale / section.rX
                slendernessY = checkData.Ky * checkData.Ly * projectInfo.Scale / section.rY

                ' The actual axial stress goes in as axialStress; each factor shrinks the matching
                ' bending capacity.
                reductionX = AREMA_2021_BendingCapAdjustForAxial(axialForce, slendernessX, TextDecoder.Decode("", 63190), formula, section.E)
                reductionY = AREMA_2021_BendingCapAdjustForAxial(axialForce, slendernessY, TextDecoder.Decode("", 59849), formula, section.E)

                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 61178), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 61178), "", "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 61178), "", "", CStr(Math.Round(axialRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63519))
                ' Dividing by capacity × reduction raises the ratio; for example a plain ratio of
                ' 0.5 with reduction 0.8 becomes 0.625.
                ratioX = Math.Abs(momentX / (momentCapacityX * reductionX))
                ratioY = Math.Abs(momentY / (momentCapacityY * reductionY))
                interaction = Math.Abs(axialRatio) + Math.Abs(ratioX) + Math.Abs(ratioY)

                formula.Add_FractionOneByTwo(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62232), TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59220), "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 63224), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58894), "", CStr(Math.Round(ratioX, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59674))
                formula.Add_FractionOneByTwo(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62236), TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59387), "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 60286), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62840), "", CStr(Math.Round(ratioY, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58111))

                ' Same shares as in the simpler branch, but built from the amplified ratios.
                allowMomentX = momentCapacityX * Math.Max(BinaryResources.GetDouble(9) - Math.Abs(axialRatio) - Math.Abs(ratioY), BinaryResources.GetDouble(8)) * section.Sxx / BinaryResources.GetDouble(95)
                allowMomentY = momentCapacityY * Math.Max(BinaryResources.GetDouble(9) - Math.Abs(axialRatio) - Math.Abs(ratioX), BinaryResources.GetDouble(8)) * section.Syy / BinaryResources.GetDouble(95)

                formula.Add_ThreeParameterAdd(TextDecoder.Decode("", 59743), TextDecoder.Decode("", 58684), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 61178), "", TextDecoder.Decode("", 59207), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62232), "", TextDecoder.Decode("", 59207), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62236), "", CStr(Math.Round(interaction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61619))
                ' Setup Check
                ' Stress Check
                stressFactor = BinaryResources.GetDouble(177)
                ' stressFactor starts at the GetDouble(177) value and is scaled by Overstress only
                ' when HasOverstress is set; the scaled value is also shown.
                If checkData.HasOverstress Then
                    stressFactor = stressFactor * checkData.Overstress
                    formula.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60653), CStr(Math.Round(stressFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58431))
                End If
                ' The second check measures the axial stress against stressFactor × Fy; a zero Fy
                ' gives an infinite or NaN ratio.
                stressRatio = axialForce / (stressFactor * section.Fy)

                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 61359), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 61178), "", "", CStr(stressFactor) & TextDecoder.Decode("", 59584), TextDecoder.Decode("", 59849), "", "", CStr(Math.Round(stressRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58722))
                ' ratioX and ratioY are recomputed without the reduction factors and overwrite the
                ' amplified values, so the allowable moments at the comparison below use these
                ' plain ratios.
                ratioX = Math.Abs(momentX / momentCapacityX)
                ratioY = Math.Abs(momentY / momentCapacityY)

                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62682), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59220), "", "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 63224), "", "", CStr(Math.Round(ratioX, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59674))
                formula.Add_FractionSimple(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 62603), "", TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59387), "", "", TextDecoder.Decode("", 61608), TextDecoder.Decode("", 60286), "", "", CStr(Math.Round(ratioY, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58111))

                ' Yield-based sum: the axial stress ratio plus the two plain bending ratios.
                stressInteraction = Math.Abs(stressRatio) + Math.Abs(ratioX) + Math.Abs(ratioY)
                formula.Add_ThreeParameterAdd(TextDecoder.Decode("", 59743), TextDecoder.Decode("", 61953), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 61359), "", TextDecoder.Decode("", 59207), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 60855), "", TextDecoder.Decode("", 59207), TextDecoder.Decode("", 58734), TextDecoder.Decode("", 59003), "", CStr(Math.Round(stressInteraction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61619))
                ' The larger sum governs. When the yield-based check is larger, the allowable
                ' moments are recomputed from its ratios and interaction takes its value; for
                ' example 0.9 against 0.95 returns 0.95. On a tie, the amplified result and its
                ' moments stay.
                If stressInteraction > interaction Then
                    allowMomentX = momentCapacityX * Math.Max(BinaryResources.GetDouble(9) - Math.Abs(stressRatio) - Math.Abs(ratioY), BinaryResources.GetDouble(8)) * section.Sxx / BinaryResources.GetDouble(95)
                    allowMomentY = momentCapacityY * Math.Max(BinaryResources.GetDouble(9) - Math.Abs(stressRatio) - Math.Abs(ratioX), BinaryResources.GetDouble(8)) * section.Syy / BinaryResources.GetDouble(95)
                    interaction = stressInteraction
                End If
                ' Shows the governing value only.
                formula.Add_TwoParameterMinComma(TextDecoder.Decode("", 59743), TextDecoder.Decode("", 58684), TextDecoder.Decode("", 59743), TextDecoder.Decode("", 58684), TextDecoder.Decode("", 59743), TextDecoder.Decode("", 61953), CStr(Math.Round(interaction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61272))

                ' Setup Check
                AREMA_2021_SteelCheck = interaction
            End If

        End Function
        ''' <summary>
        ''' Returns the multiplier that AREMA_2021_SteelCheck applies to one axis's bending
        ''' capacity: the GetDouble(9) value minus axialStress/(GetDouble(1629)·E) times slenderness
        ''' raised to GetDouble(11). ^ binds tighter than * and /, so the power applies to
        ''' slenderness alone, and a higher stress or slenderness lowers the factor.
        ''' </summary>
        Public Function AREMA_2021_BendingCapAdjustForAxial(ByRef axialStress As Double, ByRef slenderness As Double, ByRef axisLabel As String, ByRef formula As FormulaFormatting.FractionBuilder, ByRef elasticModulus As Double) As Double
            Dim factor As Double
            ' AREMA manual 2021
            ' 15.6.1.3
            factor = BinaryResources.GetDouble(9) - axialStress / (BinaryResources.GetDouble(1629) * elasticModulus) * slenderness ^ BinaryResources.GetDouble(11)
            ' The floor stops the factor from falling below the GetDouble(677) value; a NaN factor
            ' (zero E with zero stress) passes through Math.Max unchanged.
            factor = Math.Max(factor, BinaryResources.GetDouble(677))
            ' The label is assembled by index. Slots never assigned stay Nothing, which
            ' String.Concat treats as empty, and the pieces join in index order rather than in the
            ' order of the assignments below. An index at or beyond GetInt(18) would throw.
            Dim parts As String() = New String(BinaryResources.GetInt(18) - 1) {}
            parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57791)
            parts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
            parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60849)
            parts(BinaryResources.GetInt(2)) = axisLabel
            parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60050)
            parts(BinaryResources.GetInt(16)) = axisLabel
            parts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 61511)
            ' The displayed factor is rounded to GetInt(17) digits; the returned value is not.
            formula.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61680) & axisLabel, TextDecoder.Decode("", 62973), "", TextDecoder.Decode("", 62201), TextDecoder.Decode("", 63335), TextDecoder.Decode("", 58061), String.Concat(parts), "", CStr(Math.Round(factor, BinaryResources.GetInt(17))), TextDecoder.Decode("", 61405))
            ' Setup Check
            AREMA_2021_BendingCapAdjustForAxial = factor
        End Function

    End Class

End Module

#End Region
