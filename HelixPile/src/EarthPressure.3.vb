' Draws randomised soil parameters for variation runs, and writes a soil layer as a versioned,
' delimited text record. SOIL_Statistical reads each mean, spread and limit from the source layer
' and writes only the sampled values into the target layer. When it resamples the friction angle,
' it also rescales the four earth-pressure coefficients to match the new angle. SoilToString
' appends one layer to a growing text: fields inside a group are joined by the caller's delimiter
' and each group is closed by a decoded terminator. Later groups appear only once the requested
' file version reaches that group's threshold, so any reader must apply the same thresholds in the
' same order.
Option Strict On
Option Explicit On

Partial Module EarthPressure

    ''' <summary>
    ''' Fills target with random draws for each parameter whose VAR_ flag is set on source.
    ''' Parameters without the flag, and every parameter when UseInVariation is False, keep whatever
    ''' value target already holds.
    ''' </summary>
    Public Sub SOIL_Statistical(ByRef source As SoilLayer2, ByRef target As SoilLayer2)
        If source.UseInVariation Then
            ' These locals are shared by every parameter block and overwritten in each one, so a
            ' block must never rely on bounds or deviation left over from an earlier block.
            Dim sampled, sampledCohesion, sampledFriction, sampledSu, lowerBound, upperBound, eurRatio, deviation, baseRatio, newRatio As Double
            ' The two branches differ only in how the spread is obtained: here each STD_ value is
            ' a proportion of the mean, divided by a stored constant; in the other branch the STD_
            ' value is the deviation itself.
            If source.Use_Percentages Then
                If source.VAR_C Then
                    ' Because the deviation scales with the mean, a zero cohesion gives a zero
                    ' deviation, and both bounds collapse onto the mean before the floor is
                    ' applied.
                    deviation = source.Cohesion * source.STD_c / BinaryResources.GetDouble(88)
                    ' LIMmD_ and LIMmU_ are signed multiples of the deviation added to the mean,
                    ' so a lower limit below the mean needs a negative LIMmD_ value.
                    lowerBound = source.Cohesion + deviation * source.LIMmD_c
                    ' The floor is applied to both bounds, so an upper bound that falls below the
                    ' floor is raised to it as well, and the two bounds can end up equal.
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(8))
                    upperBound = source.Cohesion + deviation * source.LIMmU_c
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(8))
                    ' The draw is always centred on the source value rather than the target, so
                    ' repeated calls with the same source do not drift or compound earlier draws.
                    sampledCohesion = StatisticsHelper.GetGausse(source.Cohesion, deviation, True, lowerBound, upperBound)
                    target.Cohesion = sampledCohesion
                End If
                If source.VAR_FR Then
                    deviation = source.FrictionAngle * source.STD_Fr / BinaryResources.GetDouble(88)
                    lowerBound = source.FrictionAngle + deviation * source.LIMmD_Fr
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(8))
                    upperBound = source.FrictionAngle + deviation * source.LIMmU_Fr
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(8))
                    sampledFriction = StatisticsHelper.GetGausse(source.FrictionAngle, deviation, True, lowerBound, upperBound)
                    target.FrictionAngle = sampledFriction
                    ' Evaluates the ratio (k − sin φ)/(k + sin φ), with k a stored constant and
                    ' the angle scaled by two stored constants before Math.Sin, first at the new
                    ' angle and then, on the next line, at the original angle.
                    newRatio = (BinaryResources.GetDouble(9) - Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) - Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    ' The stored coefficient is scaled by newRatio/baseRatio instead of being
                    ' recomputed, so any adjustment already built into source carries over. If the
                    ' sampled angle equals the source angle the ratio is exactly 1 and the
                    ' coefficient is unchanged.
                    target.RankineActiveCoefficient = source.RankineActiveCoefficient * newRatio / baseRatio
                    ' The Cv coefficients use the friction angle plus yAngle. Source and target
                    ' each use their own yAngle, so a target whose yAngle differs also shifts this
                    ' ratio.
                    newRatio = (BinaryResources.GetDouble(9) - Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) - Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.ActiveCoefficientCv = source.ActiveCoefficientCv * newRatio / baseRatio
                    ' The passive forms swap the signs, (k + sin φ)/(k − sin φ), so a larger
                    ' sampled angle raises the passive coefficients while lowering the active
                    ' ones.
                    newRatio = (BinaryResources.GetDouble(9) + Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) + Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.RankinePassiveCoefficient = source.RankinePassiveCoefficient * newRatio / baseRatio
                    newRatio = (BinaryResources.GetDouble(9) + Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) + Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.PassiveCoefficientCv = source.PassiveCoefficientCv * newRatio / baseRatio
                End If
                ' Undrained shear strength is resampled only for SoilType 1. And is the
                ' non-short-circuit operator, so both conditions are always evaluated.
                If source.VAR_Su And source.SoilType = 1 Then
                    deviation = source.UndrainedShearStrength * source.STD_Su / BinaryResources.GetDouble(88)
                    lowerBound = source.UndrainedShearStrength + deviation * source.LIMmD_Su
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(8))
                    upperBound = source.UndrainedShearStrength + deviation * source.LIMmU_Su
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(8))
                    sampledSu = StatisticsHelper.GetGausse(source.UndrainedShearStrength, deviation, True, lowerBound, upperBound)
                    target.UndrainedShearStrength = sampledSu
                End If
                ' The unload/reload ratio is read into a local, and its bounds and draw below are
                ' built from that local rather than from the property.
                eurRatio = source.EurRatio
                If source.VAR_E Then
                    deviation = source.ElasticModulus * source.STD_E / BinaryResources.GetDouble(88)
                    lowerBound = source.ElasticModulus + deviation * source.LIMmD_E
                    ' Elastic modulus and interface friction share a different floor constant from
                    ' the strength parameters above.
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(Sixteen))
                    upperBound = source.ElasticModulus + deviation * source.LIMmU_E
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(Sixteen))
                    sampled = StatisticsHelper.GetGausse(source.ElasticModulus, deviation, True, lowerBound, upperBound)
                    target.ElasticModulus = sampled
                End If
                If source.VAR_K Then
                    deviation = source.InterfaceFriction * source.STD_K / BinaryResources.GetDouble(88)
                    lowerBound = source.InterfaceFriction + deviation * source.LIMmD_K
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(Sixteen))
                    upperBound = source.InterfaceFriction + deviation * source.LIMmU_K
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(Sixteen))
                    sampled = StatisticsHelper.GetGausse(source.InterfaceFriction, deviation, True, lowerBound, upperBound)
                    target.InterfaceFriction = sampled
                End If
                If source.VAR_Rur Then
                    ' The spread for the ratio comes from the local copy, and both bounds are held
                    ' above their own stored floor constant.
                    deviation = eurRatio * source.STD_Rur / BinaryResources.GetDouble(88)
                    lowerBound = eurRatio + deviation * source.LIMmD_Rur
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(1689))
                    upperBound = eurRatio + deviation * source.LIMmU_Rur
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(1689))
                    sampled = StatisticsHelper.GetGausse(eurRatio, deviation, True, lowerBound, upperBound)
                End If
                If source.VAR_mE Then
                    deviation = source.ModulusExponent * source.STD_mE / BinaryResources.GetDouble(88)
                    lowerBound = source.ModulusExponent + deviation * source.LIMmD_mE
                    ' The modulus exponent has its own floor constant, applied the same way to
                    ' both bounds.
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(69))
                    upperBound = source.ModulusExponent + deviation * source.LIMmU_mE
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(69))
                    sampled = StatisticsHelper.GetGausse(source.ModulusExponent, deviation, True, lowerBound, upperBound)
                    target.ModulusExponent = sampled
                End If
            ElseIf Not source.Use_Percentages Then
                ' Absolute branch: the same structure as above, but the STD_ values are taken as
                ' deviations in the parameter's own units.
                If source.VAR_C Then
                    deviation = source.STD_c
                    ' For example, with Cohesion 10, STD_c 2, LIMmD_c −2 and LIMmU_c 2, the bounds
                    ' are 10 − 4 = 6 and 10 + 4 = 14, and each is then raised to the floor if it
                    ' lies below it.
                    lowerBound = source.Cohesion + deviation * source.LIMmD_c
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(8))
                    upperBound = source.Cohesion + deviation * source.LIMmU_c
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(8))
                    sampledCohesion = StatisticsHelper.GetGausse(source.Cohesion, deviation, True, lowerBound, upperBound)
                    target.Cohesion = sampledCohesion
                End If
                If source.VAR_FR Then
                    deviation = source.STD_Fr
                    lowerBound = source.FrictionAngle + deviation * source.LIMmD_Fr
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(8))
                    upperBound = source.FrictionAngle + deviation * source.LIMmU_Fr
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(8))
                    sampledFriction = StatisticsHelper.GetGausse(source.FrictionAngle, deviation, True, lowerBound, upperBound)
                    target.FrictionAngle = sampledFriction
                    ' The coefficient rescaling is the same as in the percentage branch; only the
                    ' spread used to draw the new angle differs.
                    newRatio = (BinaryResources.GetDouble(9) - Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) - Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.RankineActiveCoefficient = source.RankineActiveCoefficient * newRatio / baseRatio
                    newRatio = (BinaryResources.GetDouble(9) - Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) - Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) + Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.ActiveCoefficientCv = source.ActiveCoefficientCv * newRatio / baseRatio
                    newRatio = (BinaryResources.GetDouble(9) + Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin(target.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) + Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin(source.FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.RankinePassiveCoefficient = source.RankinePassiveCoefficient * newRatio / baseRatio
                    newRatio = (BinaryResources.GetDouble(9) + Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin((target.yAngle + target.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    baseRatio = (BinaryResources.GetDouble(9) + Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))) / (BinaryResources.GetDouble(9) - Math.Sin((source.yAngle + source.FrictionAngle) * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)))
                    target.PassiveCoefficientCv = source.PassiveCoefficientCv * newRatio / baseRatio
                End If
                ' Same SoilType 1 restriction as in the percentage branch.
                If source.VAR_Su And source.SoilType = 1 Then
                    deviation = source.STD_Su
                    lowerBound = source.UndrainedShearStrength + deviation * source.LIMmD_Su
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(8))
                    upperBound = source.UndrainedShearStrength + deviation * source.LIMmU_Su
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(8))
                    sampledSu = StatisticsHelper.GetGausse(source.UndrainedShearStrength, deviation, True, lowerBound, upperBound)
                    target.UndrainedShearStrength = sampledSu
                End If
                ' As before, the local copy of the ratio is the centre of its draw.
                eurRatio = source.EurRatio
                If source.VAR_E Then
                    deviation = source.STD_E
                    lowerBound = source.ElasticModulus + deviation * source.LIMmD_E
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(Sixteen))
                    upperBound = source.ElasticModulus + deviation * source.LIMmU_E
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(Sixteen))
                    sampled = StatisticsHelper.GetGausse(source.ElasticModulus, deviation, True, lowerBound, upperBound)
                    target.ElasticModulus = sampled
                End If
                If source.VAR_K Then
                    deviation = source.STD_K
                    lowerBound = source.InterfaceFriction + deviation * source.LIMmD_K
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(Sixteen))
                    upperBound = source.InterfaceFriction + deviation * source.LIMmU_K
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(Sixteen))
                    sampled = StatisticsHelper.GetGausse(source.InterfaceFriction, deviation, True, lowerBound, upperBound)
                    target.InterfaceFriction = sampled
                End If
                If source.VAR_Rur Then
                    ' STD_Rur is used directly as the deviation around the local ratio.
                    deviation = source.STD_Rur
                    lowerBound = eurRatio + deviation * source.LIMmD_Rur
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(1689))
                    upperBound = eurRatio + deviation * source.LIMmU_Rur
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(1689))
                    sampled = StatisticsHelper.GetGausse(eurRatio, deviation, True, lowerBound, upperBound)
                End If
                If source.VAR_mE Then
                    ' The exponent's deviation is STD_mE itself; the floor and limits follow the
                    ' same pattern as in the percentage branch.
                    deviation = source.STD_mE
                    lowerBound = source.ModulusExponent + deviation * source.LIMmD_mE
                    lowerBound = Math.Max(lowerBound, BinaryResources.GetDouble(69))
                    upperBound = source.ModulusExponent + deviation * source.LIMmU_mE
                    upperBound = Math.Max(upperBound, BinaryResources.GetDouble(69))
                    sampled = StatisticsHelper.GetGausse(source.ModulusExponent, deviation, True, lowerBound, upperBound)
                    target.ModulusExponent = sampled
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends rather than replaces, so text must already hold any earlier records. Every group
    ''' ends with the same decoded terminator, while fields inside a group use delimiter; a reader
    ''' therefore needs both the delimiter and the fileVersion that were used here.
    ''' </summary>
    Public Sub SoilToString(ByRef text As String, ByRef soil As SoilLayer2, ByRef delimiter As String, ByRef fileVersion As Double)
        ' An empty name or description is replaced with a decoded default and written back into
        ' soil, so calling this changes the caller's layer as well as producing text.
        If soil.Name = "" Then
            soil.Name = TextDecoder.Decode("", 60533)
        End If
        If soil.Description = "" Then
            soil.Description = TextDecoder.Decode("", 60533)
        End If
        ' The name is always the first field, whatever fileVersion is.
        text = text & soil.Name & TextDecoder.Decode("", 62025)
        ' Below this threshold the description is left out, so the colour follows the name
        ' directly.
        If fileVersion >= BinaryResources.GetDouble(254) Then
            text = text & soil.Description & TextDecoder.Decode("", 62025)
        End If
        ' The colour is stored as the signed integer returned by ToArgb, so a reader rebuilds it
        ' from that integer.
        text = text & CStr(soil.Color.ToArgb()) & TextDecoder.Decode("", 62025)
        ' CStr on Boolean and Double fields uses the current culture, so the decimal separator in
        ' the output follows the machine's settings.
        text = text & CStr(soil.UseInVariation) & TextDecoder.Decode("", 62025)
        ' The drained and undrained flags and the model number form one group, followed by the
        ' strength and unit-weight group.
        text &= CStr(soil.IsDrained) & delimiter & CStr(soil.IsUndrained) & delimiter & CStr(soil.Model) & TextDecoder.Decode("", 62025)
        text &= CStr(soil.Cohesion) & delimiter & CStr(soil.FrictionAngle) & delimiter & CStr(soil.UnitWeightDry) & delimiter &
            CStr(soil.UnitWeightTotal) & delimiter & CStr(soil.ShearStiffnessX) & delimiter & CStr(soil.ShearStiffnessZ) & TextDecoder.Decode("", 62025)
        ' Consolidation-related values are written as one group of five fields.
        text &= CStr(soil.Cc) & delimiter & CStr(soil.Ch) & delimiter & CStr(soil.Cr) & delimiter & CStr(soil.Cv) & delimiter &
            CStr(soil.InitialVoidRatio) & TextDecoder.Decode("", 62025)
        ' The stiffness group has seven fields ending with yAngle, which SOIL_Statistical adds to
        ' the friction angle for the Cv coefficients.
        text &= CStr(soil.ElasticModulus) & delimiter & CStr(soil.Eoed) & delimiter & CStr(soil.EurRatio) & delimiter &
            CStr(soil.ModulusExponent) & delimiter & CStr(soil.PoissonRatio) & delimiter & CStr(soil.PoissonRatioUnload) & delimiter &
            CStr(soil.yAngle) & TextDecoder.Decode("", 62025)
        text &= CStr(soil.e50) & delimiter & CStr(soil.InterfaceFriction) & delimiter & CStr(soil.kReese) & TextDecoder.Decode("", 62025)
        ' From this threshold the drainage flags are written a second time, in reverse order,
        ' followed by spring type, so a reader must expect both copies.
        If fileVersion >= BinaryResources.GetDouble(203) Then
            text &= CStr(soil.IsUndrained) & delimiter & CStr(soil.IsDrained) & delimiter & CStr(soil.SpringType) & TextDecoder.Decode("", 62025)
            text &= CStr(soil.Coefh) & delimiter & CStr(soil.Coefv) & TextDecoder.Decode("", 62025)
            ' The four earth-pressure coefficients adjusted by SOIL_Statistical are written here,
            ' with KoNormallyConsolidated placed between the active and passive pairs.
            text &= CStr(soil.ActiveCoefficientCv) & delimiter & CStr(soil.RankineActiveCoefficient) & delimiter &
                CStr(soil.KoNormallyConsolidated) & delimiter & CStr(soil.PassiveCoefficientCv) & delimiter &
                CStr(soil.RankinePassiveCoefficient) & TextDecoder.Decode("", 62025)
            ' The first field is the product of rkur and ElasticModulus rather than rkur itself,
            ' so it changes whenever either value changes.
            text &= CStr(soil.rkur * soil.ElasticModulus) & delimiter & CStr(soil.Kwu) & delimiter & CStr(soil.Pa) & delimiter &
                CStr(soil.Pref) & TextDecoder.Decode("", 62025)
        End If
        ' From here on, each threshold adds one group at the end of the record, so a record for a
        ' lower version is a strict prefix of the same layer's record for a higher one.
        If fileVersion >= BinaryResources.GetDouble(3434) Then
            text = text & CStr(soil.UndrainedShearStrength) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3435) Then
            ' These four fields form a single group closed by the terminator.
            text &= CStr(soil.nSPT) & delimiter & CStr(soil.qC) & delimiter & CStr(soil.qS) & delimiter & CStr(soil.qNK) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3436) Then
            text = text & CStr(soil.MinSh) & TextDecoder.Decode("", 62025)
        End If
        ' This comparison is strictly greater than, unlike the others, so a fileVersion exactly at
        ' this threshold omits the variation settings.
        If fileVersion > BinaryResources.GetDouble(3437) Then
            text = text & CStr(soil.Use_Percentages) & TextDecoder.Decode("", 62025)
            ' The seven spreads are written in the order c, E, Fr, K, mE, Rur, Su, and the seven
            ' VAR_ flags on the next line follow the same order.
            text &= CStr(soil.STD_c) & delimiter & CStr(soil.STD_E) & delimiter & CStr(soil.STD_Fr) & delimiter & CStr(soil.STD_K) & delimiter &
                CStr(soil.STD_mE) & delimiter & CStr(soil.STD_Rur) & delimiter & CStr(soil.STD_Su) & TextDecoder.Decode("", 62025)
            text &= CStr(soil.VAR_C) & delimiter & CStr(soil.VAR_E) & delimiter & CStr(soil.VAR_FR) & delimiter & CStr(soil.VAR_K) & delimiter &
                CStr(soil.VAR_mE) & delimiter & CStr(soil.VAR_Rur) & delimiter & CStr(soil.VAR_Su) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3438) Then
            text = text & CStr(soil.MinK) & TextDecoder.Decode("", 62025)
        End If
        ' Each single-value group from here is written only when fileVersion reaches its own
        ' threshold.
        If fileVersion >= BinaryResources.GetDouble(858) Then
            text = text & CStr(soil.Eu) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3439) Then
            text = text & CStr(soil.Bond) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3440) Then
            text = text & CStr(soil.UseParatieResistance) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3441) Then
            ' This group spans two statements: it ends with a delimiter rather than the
            ' terminator, and qC, qS and qNK appear again here alongside the later parameters.
            text &= CStr(soil.nHammer) & delimiter & CStr(soil.qC) & delimiter & CStr(soil.qS) & delimiter & CStr(soil.qNK) & delimiter &
                CStr(soil.OCR) & delimiter
            ' The group closes after PIindex, giving fourteen fields in total with nHammer first.
            text &= CStr(soil.DR) & delimiter & CStr(soil.D50) & delimiter & CStr(soil.ConstantVolumeFrictionAngle) & delimiter &
                CStr(soil.FRpeak) & delimiter & CStr(soil.N60) & delimiter & CStr(soil.SVeff) & delimiter & CStr(soil.SVtot) & delimiter &
                CStr(soil.PIindex) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3442) Then
            text = text & CStr(soil.PL) & TextDecoder.Decode("", 62025)
        End If
        ' The normalised OCR is written separately from the OCR in the group above.
        If fileVersion >= BinaryResources.GetDouble(495) Then
            text = text & CStr(soil.NormalisedOcr) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3443) Then
            text = text & CStr(soil.Ks_Nails) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(3444) Then
            text = text & CStr(soil.SimpleClayType) & TextDecoder.Decode("", 62025)
        End If
        If fileVersion >= BinaryResources.GetDouble(214) Then
            text = text & CStr(soil.BondNails) & TextDecoder.Decode("", 62025)
        End If
        ' The last group writes nine grading and index fields separated by the delimiter, with the
        ' terminator only after PLlimit.
        If fileVersion >= BinaryResources.GetDouble(622) Then
            text = text & CStr(soil.D10) & delimiter
            text = text & CStr(soil.D30) & delimiter
            text = text & CStr(soil.D60) & delimiter
            text = text & CStr(soil.Cu) & delimiter
            text = text & CStr(soil.Ccc) & delimiter
            text = text & CStr(soil.eVoid) & delimiter
            text = text & CStr(soil.gSolids) & delimiter
            text = text & CStr(soil.LLlimit) & delimiter
            text = text & CStr(soil.PLlimit) & TextDecoder.Decode("", 62025)
        End If
    End Sub

End Module
