' Fills this soil layer with a complete parameter set for a soil chosen by a code. Known codes
' read from a fixed table of built-in soils, and a code range builds a soil from the borehole
' database and copies it across. Each built-in branch builds a unit converter for pr's unit
' system, reads stored values through GetDouble and GetInt, and scales and rounds the dimensional
' ones. Fields such as Eoed are computed inside the branch after their inputs, so statement order
' within a branch matters. After the chain, shared fallbacks fill shear stiffness and Eu, and two
' local flags decide the drainage settings and the call to ResetSoilsToRankine.
Imports BinaryResources

Partial Module EarthPressure
    Partial Public Class SoilLayer2
        ''' <summary>
        ''' Overwrites this layer's fields in place. knownsoil is only compared and never written,
        ''' and pr is read only for its UnitSystem. When knownsoil matches no branch, the chain sets
        ''' nothing, and only the closing fallbacks and flag block run, using the flags' starting
        ''' values.
        ''' </summary>
        Public Sub SetParametersFromKnownSoil(ByRef pr As ProjectInfoHelper.ProjectInfo2, ByRef knownsoil As Integer)
            ' Both flags start from CBool(GetInt(1)); CBool maps any nonzero integer to True.
            ' Every built-in branch overwrites both of them, but the database branch does not. For
            ' database soils and unmatched codes, these starting values therefore decide the
            ' closing drainage block.
            Dim Consider_ParameterClass As Boolean = CBool(GetInt(1))
            Dim Consider_DistributionClass As Boolean = CBool(GetInt(1))

            ' The branches form one ElseIf chain tested in order, so the first code equal to
            ' knownsoil wins. The database range test comes last and only sees codes that no
            ' equality test caught.
            If knownsoil = GetInt(2) Then
                ' The first argument is a unit-system code of the same kind as pr.UnitSystem,
                ' since the database branch compares them directly. This branch and the dredged
                ' clay branch pass GetInt(3), and the others pass GetInt(0). uc is declared inside
                ' each branch, so every branch builds its own converter.
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(3), pr.UnitSystem)
                ' Set near the start of every built-in branch, so once a built-in soil matches,
                ' the closing block never sees the starting value.
                Consider_DistributionClass = CBool(GetInt(0))
                ' Both friction angles read the same index, so they are equal for this soil; most
                ' built-in branches do the same.
                FrictionAngle = GetDouble(645)
                ConstantVolumeFrictionAngle = GetDouble(645)

                FRpeak = GetDouble(1034)

                ' This flag chooses which inner path of the closing block runs. It is GetInt(0)
                ' here and GetInt(1) only in the clayey sand, well graded sand, lateritic soils
                ' and following laterite branches.
                Consider_ParameterClass = CBool(GetInt(0))
                ' OCR must be set before Eoed further down, which multiplies ElasticModulus by OCR
                ' raised to a power. ParamIndexStiffness is used here purely as a resource index.
                OCR = GetDouble(SoilLayer2.ParamIndexStiffness)
                NormalisedOcr = GetDouble(234)



                PoissonRatio = GetDouble(103)
                EurRatio = GetDouble(503)

                ' Unit weights are a stored value times uc.Gravity, rounded to uc.k digits.
                ' Math.Round defaults to banker's rounding, so a product of 18.25 rounded to one
                ' digit becomes 18.2, not 18.3.
                UnitWeightDry = Math.Round(GetDouble(368) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(487) * uc.Gravity, uc.k)

                ' Stress-type values use different factors. Undrained strength scales by
                ' uc.CohesionCoefficient to uc.p digits, while Pref and the moduli scale by
                ' uc.SectionModulus to uc.ModulusDigits digits.
                UndrainedShearStrength = Math.Round(GetDouble(97) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(88) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(1882) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(3375) * uc.SectionModulus, uc.ModulusDigits)
                ' Eoed is the already scaled and rounded ElasticModulus times OCR^x. For example,
                ' 10000 with OCR 4 and an exponent of 0.5 gives 10000 * 2 = 20000 before rounding.
                ' An OCR of zero with a negative exponent gives infinity, and a negative OCR with
                ' a fractional exponent gives NaN.
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)

                ' SoilType is GetInt(0) here and in most branches. It is GetInt(1) in the clayey
                ' sand, well graded sand, lateritic soils and second laterite branches.
                SoilType = GetInt(0)
                ' Model is set from GetInt(0) in every branch of the chain, so all built-in soils
                ' share one model code.
                Model = GetInt(0) 'Mohr-Coulomb

                ' Written from the same GetInt index that selected this branch, so KnownSoilType
                ' ends up equal to knownsoil.
                KnownSoilType = GetInt(2)

                ' PIindex, LLlimit, PLlimit, InitialVoidRatio, Cc and Cr are read without any uc
                ' factor in every branch, so the project unit system does not change them.
                PIindex = GetDouble(87)
                LLlimit = GetDouble(198)
                PLlimit = GetDouble(195)

                InitialVoidRatio = GetDouble(239)
                Cc = GetDouble(103)
                Cr = GetDouble(69)


                ' Shear stiffness is scaled by uc.L and rounded to GetInt(21) digits. Math.Round
                ' throws ArgumentOutOfRangeException for digit counts outside 0 to 15, so
                ' GetInt(21) and GetInt(15) must stay in that range.
                ShearStiffnessX = Math.Round(GetDouble(4002) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4003) * uc.L, GetInt(21))
                ' VB gives ^ higher precedence than *, so Cv is the stored value times (uc.L
                ' raised to GetDouble(11)), not the whole product raised. With a stored 2, uc.L of
                ' 3 and an exponent of 2, Cv is 2 * 9 = 18 before rounding.
                Cv = Math.Round(GetDouble(4004) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(2738)
                ' Branches that set PYmodel to GetInt(17) or GetInt(15) fill e50. Those that set
                ' it to GetInt(0) fill kReese instead and leave e50 as it was.
                PYmodel = GetInt(17)
                e50 = GetDouble(1043)
                ' Bond follows the same pattern in every branch: a stored value times
                ' uc.PressureRatio, rounded to uc.n digits.
                Bond = Math.Round(GetDouble(SoilLayer2.BondParameterId) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(3) Then
                ' This converter starts from the GetInt(0) unit system rather than GetInt(3), so
                ' these stored values are scaled from a different source system than the first
                ' branch's.
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(288)
                ConstantVolumeFrictionAngle = GetDouble(288)

                FRpeak = GetDouble(97)

                Consider_ParameterClass = CBool(GetInt(0))
                OCR = GetDouble(SoilLayer2.ParamIndexStiffness)
                NormalisedOcr = GetDouble(234)

                PoissonRatio = GetDouble(103)
                EurRatio = GetDouble(15)

                UnitWeightDry = Math.Round(GetDouble(201) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(88) * uc.Gravity, uc.k)

                UndrainedShearStrength = Math.Round(GetDouble(674) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(619) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(898) * uc.SectionModulus, uc.ModulusDigits)

                ' Computed only after both ElasticModulus and OCR are set in this branch. Moving
                ' it earlier would mix in values left from whatever soil the layer held before.
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)

                SoilType = GetInt(0)
                Model = GetInt(0) 'Mohr-Coulomb; 0 is mohr-coulomb; 1 is tresca
                KnownSoilType = GetInt(3)

                PIindex = GetDouble(89)
                LLlimit = GetDouble(2873)
                PLlimit = GetDouble(359)
                InitialVoidRatio = GetDouble(11)
                Cc = GetDouble(17)
                Cr = GetDouble(827)

                ShearStiffnessX = Math.Round(GetDouble(4005) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4006) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4007) * uc.L ^ GetDouble(11), GetInt(15))

                ' Gamma70 and e50 are read as plain numbers with no uc factor, in this and every
                ' other branch.
                Gamma70 = GetDouble(1845)
                PYmodel = GetInt(17)
                e50 = GetDouble(1043)
                Bond = Math.Round(GetDouble(9) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(0) Then 'very soft clay -> VSC
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(450)
                ConstantVolumeFrictionAngle = GetDouble(450)

                FRpeak = GetDouble(4008)

                Consider_ParameterClass = CBool(GetInt(0))
                ' Cohesion is stored here without unit scaling. The branches that set Cohesion
                ' after this one multiply it by uc.CohesionCoefficient and round it.
                Cohesion = GetDouble(8)
                ' OCR is read here and again further down in this branch. Eoed is computed after
                ' the second read, so only the later value reaches Eoed and the field.
                OCR = GetDouble(9)
                NormalisedOcr = GetDouble(155)

                UnitWeightDry = Math.Round(GetDouble(4009) * uc.Gravity, uc.k)
                ' Total unit weight copies the already rounded dry weight, so the two are equal.
                ' The same holds wherever UnitWeightTotal is assigned from UnitWeightDry.
                UnitWeightTotal = UnitWeightDry

                ' Index 86 feeds undrained strength here but moduli in other branches. Indexes are
                ' shared across unrelated fields, so changing one stored entry can affect several
                ' soils and fields at once.
                UndrainedShearStrength = Math.Round(GetDouble(86) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(4010) * uc.SectionModulus, uc.ModulusDigits)
                ' This raw, unscaled read is replaced further down in the branch by a value scaled
                ' with uc.SectionModulus, so it does not survive the method.
                ShearModulusG0 = GetDouble(653)

                SoilType = GetInt(0)
                Model = GetInt(0) 'Mohr-Coulomb; 0 is mohr-coulomb; 1 is tresca
                KnownSoilType = GetInt(0) 'Very soft clay

                OCR = GetDouble(102)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                ' ModulusExponent is not set in the first two branches, loose sand, glacial till
                ' or calcareous soil; those leave the field's previous value in place.
                ModulusExponent = GetDouble(155)
                PoissonRatio = GetDouble(82)
                EurRatio = GetDouble(SoilLayer2.BondParameterId)

                PIindex = GetDouble(195)
                LLlimit = GetDouble(87)
                PLlimit = GetDouble(97)
                ' fClaySVEslope is assigned only in this branch; every other soil leaves the field
                ' unchanged.
                fClaySVEslope = GetDouble(7)
                InitialVoidRatio = GetDouble(682)
                Cc = GetDouble(82)
                Cr = GetDouble(134)

                ' This branch and the next share Cv index 4013 but read different shear stiffness
                ' indexes.
                ShearStiffnessX = Math.Round(GetDouble(4011) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4012) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4013) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(240)
                ShearModulusG0 = Math.Round(GetDouble(510) * uc.SectionModulus, uc.ModulusDigits)
                PYmodel = GetInt(17)
                e50 = GetDouble(456)
                Bond = Math.Round(GetDouble(SoilLayer2.BondParameterId) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(18) Then
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(450)
                ConstantVolumeFrictionAngle = GetDouble(450)

                FRpeak = GetDouble(4008)

                Consider_ParameterClass = CBool(GetInt(0))

                ' OCR is not read at this point in this branch. It is set further down from the
                ' EurCode index, just before Eoed needs it.
                NormalisedOcr = GetDouble(155)

                UnitWeightDry = Math.Round(GetDouble(99) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry

                Cohesion = Math.Round(GetDouble(137) * uc.CohesionCoefficient, uc.p)
                UndrainedShearStrength = Math.Round(GetDouble(871) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(4010) * uc.SectionModulus, uc.ModulusDigits)

                SoilType = GetInt(0)
                Model = GetInt(0) 'Mohr-Coulomb; 0 is mohr-coulomb; 1 is tresca
                KnownSoilType = GetInt(18)

                ' EurCode serves as the OCR index here and in both laterite-type branches that
                ' read OCR from it. In the well graded sand and second laterite branches, it is
                ' the EurRatio index.
                OCR = GetDouble(SoilLayer2.EurCode)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                ModulusExponent = GetDouble(155)
                PoissonRatio = GetDouble(82)
                EurRatio = GetDouble(SoilLayer2.BondParameterId)

                PIindex = GetDouble(195)
                LLlimit = GetDouble(87)
                PLlimit = GetDouble(97)

                InitialVoidRatio = GetDouble(682)
                Cc = GetDouble(82)
                Cr = GetDouble(134)

                ShearStiffnessX = Math.Round(GetDouble(4014) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4015) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4013) * uc.L ^ GetDouble(11), GetInt(15))

                ' Unlike the very soft clay branch, G0 is read once here, already scaled and
                ' rounded.
                ShearModulusG0 = Math.Round(GetDouble(86) * uc.SectionModulus, uc.ModulusDigits)
                Gamma70 = GetDouble(3215)
                ' PYmodel is GetInt(15) here, and e50 is still filled, since only GetInt(0)
                ' branches switch to kReese.
                PYmodel = GetInt(15)
                e50 = GetDouble(240)
                Bond = Math.Round(GetDouble(85) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(19) Then 'dredged clay
                ' Like the first branch, this converter starts from the GetInt(3) unit system.
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(3), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(1048)
                ConstantVolumeFrictionAngle = GetDouble(1048)

                FRpeak = GetDouble(97)

                Consider_ParameterClass = CBool(GetInt(0))
                ' BondParameterId is only a resource index. It feeds OCR here, and EurRatio,
                ' Cohesion or Bond in other branches.
                OCR = GetDouble(SoilLayer2.BondParameterId)
                NormalisedOcr = GetDouble(2)
                PoissonRatio = GetDouble(1)
                EurRatio = GetDouble(94)

                UnitWeightDry = Math.Round(GetDouble(97) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry

                ' Cohesion reads the same stored entry as OCR above, but is then scaled and
                ' rounded. The two fields start from one number yet can differ afterwards.
                Cohesion = Math.Round(GetDouble(SoilLayer2.BondParameterId) * uc.CohesionCoefficient, uc.p)

                UndrainedShearStrength = Math.Round(GetDouble(91) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(88) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(3272) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(2742) * uc.SectionModulus, uc.ModulusDigits)

                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                ModulusExponent = GetDouble(155)

                SoilType = GetInt(0)
                Model = GetInt(0) 'Mohr-Coulomb; 0 is mohr-coulomb; 1 is tresca
                KnownSoilType = GetInt(19) 'dredged soils

                PIindex = GetDouble(359)
                LLlimit = GetDouble(89)
                PLlimit = GetDouble(195)
                InitialVoidRatio = GetDouble(247)
                Cc = GetDouble(1)
                Cr = GetDouble(134)

                ShearStiffnessX = Math.Round(GetDouble(807) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4016) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4017) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(2759)
                PYmodel = GetInt(15)
                e50 = GetDouble(240)
                Bond = Math.Round(GetDouble(324) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(20) Then 'sensitive clay
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(306)
                ConstantVolumeFrictionAngle = GetDouble(306)

                FRpeak = GetDouble(377)

                Consider_ParameterClass = CBool(GetInt(0))

                OCR = GetDouble(SoilLayer2.ParamIndexStiffness)
                NormalisedOcr = GetDouble(234)
                PoissonRatio = GetDouble(1)
                EurRatio = GetDouble(503)

                UnitWeightDry = Math.Round(GetDouble(4018) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry

                UndrainedShearStrength = Math.Round(GetDouble(898) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(4019) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(476) * uc.SectionModulus, uc.ModulusDigits)

                ' ModulusExponent is set before Eoed here, but Eoed does not use it; its exponent
                ' comes from GetDouble(111).
                ModulusExponent = GetDouble(9)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0) '0 is mohr-coulomb; 1 is tresca
                KnownSoilType = GetInt(20) 'sensitive clay

                PIindex = GetDouble(87)
                LLlimit = GetDouble(198)
                PLlimit = GetDouble(316)
                InitialVoidRatio = GetDouble(83)
                Cc = GetDouble(5)
                Cr = GetDouble(1043)

                ' Calcareous soil and the sensitive lowground clays branch reuse these three
                ' indexes, so editing those entries changes all three soils.
                ShearStiffnessX = Math.Round(GetDouble(4020) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4021) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4022) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(2738)
                PYmodel = GetInt(17)
                e50 = GetDouble(134)
                Bond = Math.Round(GetDouble(9) * uc.PressureRatio, uc.n)
            ElseIf knownsoil = GetInt(22) Then 'Loamy soil
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)

                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(645)
                ConstantVolumeFrictionAngle = GetDouble(645)
                FRpeak = GetDouble(1034)
                Consider_ParameterClass = CBool(GetInt(0))
                OCR = GetDouble(SoilLayer2.BondParameterId)
                NormalisedOcr = GetDouble(2)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(92)

                UnitWeightDry = Math.Round(GetDouble(2873) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                UndrainedShearStrength = Math.Round(GetDouble(653) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(675) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(1882) * uc.SectionModulus, uc.ModulusDigits)
                ' OCR is raised to GetDouble(17) here, as in clayey sand, glacial till and
                ' lateritic soils. Most other branches use GetDouble(111), and calcareous soil
                ' uses GetDouble(177).
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(17)), uc.ModulusDigits)
                ModulusExponent = GetDouble(2)
                SoilType = GetInt(0)
                Model = GetInt(0) 'Mohr-Coulomb
                KnownSoilType = GetInt(22)

                PIindex = GetDouble(359)
                LLlimit = GetDouble(89)
                PLlimit = GetDouble(195)
                InitialVoidRatio = GetDouble(102)
                Cc = GetDouble(7)
                Cr = GetDouble(134)

                ShearStiffnessX = Math.Round(GetDouble(4023) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4024) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4025) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(4026)
                PYmodel = GetInt(15)
                e50 = GetDouble(240)
                Bond = Math.Round(GetDouble(94) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(23) Then 'laterite
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(327)
                ConstantVolumeFrictionAngle = GetDouble(327)
                FRpeak = GetDouble(288)
                Consider_ParameterClass = CBool(GetInt(0))
                ' OCR comes from the EurCode index, while EurRatio reads BondParameterId. The
                ' constant names do not restrict which field they feed.
                OCR = GetDouble(SoilLayer2.EurCode)
                NormalisedOcr = GetDouble(234)
                PoissonRatio = GetDouble(1)
                EurRatio = GetDouble(SoilLayer2.BondParameterId)

                UnitWeightDry = Math.Round(GetDouble(1036) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                UndrainedShearStrength = Math.Round(GetDouble(510) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(898) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(653) * uc.SectionModulus, uc.ModulusDigits)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                ModulusExponent = GetDouble(2)
                SoilType = GetInt(0)
                Model = GetInt(0)
                KnownSoilType = GetInt(23)

                PIindex = GetDouble(316)
                LLlimit = GetDouble(98)
                PLlimit = GetDouble(288)
                InitialVoidRatio = GetDouble(9)
                Cc = GetDouble(82)
                Cr = GetDouble(134)

                ShearStiffnessX = Math.Round(GetDouble(4027) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4028) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4029) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(2759)
                PYmodel = GetInt(15)
                e50 = GetDouble(1841)
                Bond = Math.Round(GetDouble(11) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(24) Then 'clayey sand
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(135)
                ConstantVolumeFrictionAngle = GetDouble(135)
                FRpeak = GetDouble(367)
                ' GetInt(1) here, as in well graded sand, lateritic soils and the laterite branch
                ' after it. This picks the first inner path of the closing block, when that block
                ' runs at all.
                Consider_ParameterClass = CBool(GetInt(1))
                OCR = GetDouble(SoilLayer2.BondParameterId)
                NormalisedOcr = GetDouble(2)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(92)

                UnitWeightDry = Math.Round(GetDouble(3132) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                Cohesion = Math.Round(GetDouble(443) * uc.CohesionCoefficient, uc.p)
                UndrainedShearStrength = Math.Round(GetDouble(871) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(510) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(2712) * uc.SectionModulus, uc.ModulusDigits)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(17)), uc.ModulusDigits)
                ModulusExponent = GetDouble(22)
                SoilType = GetInt(1)
                Model = GetInt(0)
                KnownSoilType = GetInt(24)

                PIindex = GetDouble(288)
                LLlimit = GetDouble(87)
                PLlimit = GetDouble(97)
                InitialVoidRatio = GetDouble(155)
                Cc = GetDouble(286)
                Cr = GetDouble(456)

                ShearStiffnessX = Math.Round(GetDouble(4030) * uc.L, GetInt(21))
                ' Index 4005 also supplies ShearStiffnessX in the second branch of the chain.
                ShearStiffnessZ = Math.Round(GetDouble(4005) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4031) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(3215)
                PYmodel = GetInt(0)
                ' kReese is scaled by uc.FrictionFactor and rounded to uc.ModulusDigits. Branches
                ' that fill it leave e50 with its previous value.
                kReese = Math.Round(GetDouble(324) * uc.FrictionFactor, uc.ModulusDigits)
                Bond = Math.Round(GetDouble(98) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(21) Then 'well graded sand
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(359)
                ConstantVolumeFrictionAngle = GetDouble(359)
                FRpeak = GetDouble(359)
                Consider_ParameterClass = CBool(GetInt(1))
                OCR = GetDouble(9)
                NormalisedOcr = GetDouble(9)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(SoilLayer2.EurCode)
                ' Bond is assigned again at the end of this branch from the same index and factor,
                ' so both assignments give the same result.
                Bond = Math.Round(GetDouble(359) * uc.PressureRatio, uc.n)

                UnitWeightDry = Math.Round(GetDouble(691) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(2717) * uc.Gravity, uc.k)
                ' Undrained strength, the index properties and Cv read GetDouble(8) unscaled. The
                ' closing fallbacks compare shear stiffness and Eu with that same GetDouble(8)
                ' value.
                UndrainedShearStrength = GetDouble(8)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(4032) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(1690) * uc.SectionModulus, uc.ModulusDigits)
                ' Eoed here is ElasticModulus times a fixed stored factor with no OCR term, so
                ' changing OCR does not move it; the second laterite branch does the same.
                Eoed = Math.Round(ElasticModulus * GetDouble(155), uc.ModulusDigits)
                ModulusExponent = GetDouble(17)
                SoilType = GetInt(1)
                Model = GetInt(0)
                KnownSoilType = GetInt(21)

                PIindex = GetDouble(8)
                LLlimit = GetDouble(8)
                PLlimit = GetDouble(8)
                InitialVoidRatio = GetDouble(SoilLayer2.RatioParamIndex)
                Cc = GetDouble(8)
                Cr = GetDouble(8)

                ShearStiffnessX = Math.Round(GetDouble(4033) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4034) * uc.L, GetInt(21))
                Cv = GetDouble(8)

                Gamma70 = GetDouble(454)
                PYmodel = GetInt(0)
                kReese = Math.Round(GetDouble(87) * uc.FrictionFactor, uc.ModulusDigits)
                Bond = Math.Round(GetDouble(359) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(15) Then 'loose sand
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(367)
                ConstantVolumeFrictionAngle = GetDouble(367)
                FRpeak = GetDouble(306)
                Consider_ParameterClass = CBool(GetInt(0))
                ' As in the first branch, OCR comes from ParamIndexStiffness and feeds Eoed
                ' further down with exponent GetDouble(111).
                OCR = GetDouble(SoilLayer2.ParamIndexStiffness)
                NormalisedOcr = GetDouble(2)
                PoissonRatio = GetDouble(103)
                EurRatio = GetDouble(503)

                UnitWeightDry = Math.Round(GetDouble(88) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(2873) * uc.Gravity, uc.k)
                UndrainedShearStrength = Math.Round(GetDouble(476) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(443) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(675) * uc.SectionModulus, uc.ModulusDigits)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0) 'Mohr-Coulomb
                KnownSoilType = GetInt(15)

                PIindex = GetDouble(359)
                LLlimit = GetDouble(89)
                PLlimit = GetDouble(288)
                InitialVoidRatio = GetDouble(83)
                Cc = GetDouble(68)
                Cr = GetDouble(1043)

                ShearStiffnessX = Math.Round(GetDouble(4035) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4036) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4037) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(240)
                PYmodel = GetInt(17)
                e50 = GetDouble(456)
                Bond = Math.Round(GetDouble(11) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(16) Then 'glacial till
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(1048)
                ConstantVolumeFrictionAngle = GetDouble(1048)
                FRpeak = GetDouble(1034)
                Consider_ParameterClass = CBool(GetInt(0))
                OCR = GetDouble(15)
                ' RatioParamIndex feeds NormalisedOcr here but InitialVoidRatio in well graded
                ' sand, and InitialVoidRatio below reads ParamIndexStiffness. These named
                ' constants are shared indexes.
                NormalisedOcr = GetDouble(SoilLayer2.RatioParamIndex)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(1602)

                UnitWeightDry = Math.Round(GetDouble(88) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(99) * uc.Gravity, uc.k)
                UndrainedShearStrength = Math.Round(GetDouble(653) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(86) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(871) * uc.SectionModulus, uc.ModulusDigits)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(17)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0)
                KnownSoilType = GetInt(16)

                PIindex = GetDouble(309)
                LLlimit = GetDouble(324)
                PLlimit = GetDouble(195)
                InitialVoidRatio = GetDouble(SoilLayer2.ParamIndexStiffness)
                Cc = GetDouble(709)
                Cr = GetDouble(133)

                ShearStiffnessX = Math.Round(GetDouble(4038) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4039) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4040) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(2759)
                PYmodel = GetInt(15)
                e50 = GetDouble(240)
                Bond = Math.Round(GetDouble(94) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(17) Then 'calcareous soil
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(195)
                ConstantVolumeFrictionAngle = GetDouble(195)
                FRpeak = GetDouble(367)
                Consider_ParameterClass = CBool(GetInt(0))
                OCR = GetDouble(315)
                NormalisedOcr = GetDouble(2)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(SoilLayer2.BondParameterId)

                UnitWeightDry = Math.Round(GetDouble(2873) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(3132) * uc.Gravity, uc.k)
                UndrainedShearStrength = Math.Round(GetDouble(1685) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(675) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(4000) * uc.SectionModulus, uc.ModulusDigits)
                ' Calcareous soil alone raises OCR to GetDouble(177) when deriving Eoed.
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(177)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0)
                KnownSoilType = GetInt(17)

                PIindex = GetDouble(316)
                LLlimit = GetDouble(317)
                PLlimit = GetDouble(288)
                InitialVoidRatio = GetDouble(9)
                Cc = GetDouble(1012)
                Cr = GetDouble(134)

                ShearStiffnessX = Math.Round(GetDouble(4020) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4021) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4022) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(3256)
                PYmodel = GetInt(15)
                e50 = GetDouble(240)
                Bond = Math.Round(GetDouble(92) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(25) Then 'lateritic soils
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(359)
                ConstantVolumeFrictionAngle = GetDouble(359)
                FRpeak = GetDouble(195)
                Consider_ParameterClass = CBool(GetInt(1))
                OCR = GetDouble(SoilLayer2.EurCode)
                NormalisedOcr = GetDouble(2)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(92)

                UnitWeightDry = Math.Round(GetDouble(2717) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                ' This branch sets Cohesion but never assigns UndrainedShearStrength, so that
                ' field keeps whatever value the layer held before.
                Cohesion = Math.Round(GetDouble(476) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(510) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(2712) * uc.SectionModulus, uc.ModulusDigits)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(17)), uc.ModulusDigits)
                ModulusExponent = GetDouble(22)
                SoilType = GetInt(1)
                Model = GetInt(0)
                KnownSoilType = GetInt(25)

                PIindex = GetDouble(288)
                LLlimit = GetDouble(87)
                PLlimit = GetDouble(97)
                InitialVoidRatio = GetDouble(155)
                Cc = GetDouble(286)
                Cr = GetDouble(456)

                ShearStiffnessX = Math.Round(GetDouble(4041) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4042) * uc.L, GetInt(21))
                ' Cv shares index 4031 with the clayey sand branch.
                Cv = Math.Round(GetDouble(4031) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(3215)
                PYmodel = GetInt(0)
                kReese = Math.Round(GetDouble(324) * uc.FrictionFactor, uc.ModulusDigits)
                Bond = Math.Round(GetDouble(98) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(26) Then 'laterite
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(195)
                ConstantVolumeFrictionAngle = GetDouble(195)
                FRpeak = GetDouble(195)
                Consider_ParameterClass = CBool(GetInt(1))
                OCR = GetDouble(9)
                NormalisedOcr = GetDouble(9)
                PoissonRatio = GetDouble(5)
                EurRatio = GetDouble(SoilLayer2.EurCode)
                ' Bond is first set from index 94 here, then reassigned from index 359 at the end
                ' of the branch, so only the later value survives.
                Bond = Math.Round(GetDouble(94) * uc.PressureRatio, uc.n)

                UnitWeightDry = Math.Round(GetDouble(1036) * uc.Gravity, uc.k)
                UnitWeightTotal = Math.Round(GetDouble(99) * uc.Gravity, uc.k)
                UndrainedShearStrength = GetDouble(8)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(476) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(86) * uc.SectionModulus, uc.ModulusDigits)
                Eoed = Math.Round(ElasticModulus * GetDouble(155), uc.ModulusDigits)
                ModulusExponent = GetDouble(17)
                SoilType = GetInt(1)
                Model = GetInt(0)
                KnownSoilType = GetInt(26)

                PIindex = GetDouble(8)
                LLlimit = GetDouble(8)
                PLlimit = GetDouble(8)
                ' InitialVoidRatio is the only index property in this branch not read from
                ' GetDouble(8).
                InitialVoidRatio = GetDouble(155)
                Cc = GetDouble(8)
                Cr = GetDouble(8)

                ' These stiffness indexes, the GetDouble(8) reads and the kReese entry are the
                ' same as in the well graded sand branch.
                ShearStiffnessX = Math.Round(GetDouble(4033) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4034) * uc.L, GetInt(21))
                Cv = GetDouble(8)

                Gamma70 = GetDouble(454)
                PYmodel = GetInt(0)
                kReese = Math.Round(GetDouble(87) * uc.FrictionFactor, uc.ModulusDigits)
                Bond = Math.Round(GetDouble(359) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(27) Then 'Sensitive lowground clays
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(306)
                ConstantVolumeFrictionAngle = GetDouble(306)
                FRpeak = GetDouble(377)
                Consider_ParameterClass = CBool(GetInt(0))
                OCR = GetDouble(SoilLayer2.ParamIndexStiffness)
                NormalisedOcr = GetDouble(234)
                PoissonRatio = GetDouble(1)
                EurRatio = GetDouble(503)

                UnitWeightDry = Math.Round(GetDouble(1036) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                ' This branch repeats the sensitive clay branch's reads except for dry unit
                ' weight, undrained strength and elastic modulus.
                UndrainedShearStrength = Math.Round(GetDouble(2920) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(443) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(476) * uc.SectionModulus, uc.ModulusDigits)
                ModulusExponent = GetDouble(9)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0)
                KnownSoilType = GetInt(27)

                PIindex = GetDouble(87)
                LLlimit = GetDouble(198)
                PLlimit = GetDouble(316)
                InitialVoidRatio = GetDouble(83)
                Cc = GetDouble(5)
                Cr = GetDouble(1043)

                ShearStiffnessX = Math.Round(GetDouble(4020) * uc.L, GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4021) * uc.L, GetInt(21))
                Cv = Math.Round(GetDouble(4022) * uc.L ^ GetDouble(11), GetInt(15))

                Gamma70 = GetDouble(2738)
                PYmodel = GetInt(17)
                e50 = GetDouble(134)
                Bond = Math.Round(GetDouble(9) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(28) Then 'Varved clay
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(306)
                ConstantVolumeFrictionAngle = GetDouble(306)
                FRpeak = GetDouble(97)
                Consider_ParameterClass = CBool(GetInt(0))
                OCR = GetDouble(121)
                NormalisedOcr = GetDouble(70)
                PoissonRatio = GetDouble(1)
                EurRatio = GetDouble(3152)

                UnitWeightDry = Math.Round(GetDouble(1036) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                UndrainedShearStrength = Math.Round(GetDouble(2712) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(4043) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(4044) * uc.SectionModulus, uc.ModulusDigits)
                ModulusExponent = GetDouble(9)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0)
                KnownSoilType = GetInt(28)

                PIindex = GetDouble(115)
                LLlimit = GetDouble(317)
                PLlimit = GetDouble(645)
                InitialVoidRatio = GetDouble(9)
                Cc = GetDouble(234)
                Cr = GetDouble(16)

                ' Shear stiffness here is rounded without the uc.L factor, so the stored value is
                ' used whatever the project unit system. The Varve clay branch does the same.
                ShearStiffnessX = Math.Round(GetDouble(4045), GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4046), GetInt(21))
                ' Cv is a raw read with neither the uc.L factor nor rounding.
                Cv = GetDouble(69)

                Gamma70 = GetDouble(2738)
                PYmodel = GetInt(15)
                e50 = GetDouble(249)
                Bond = Math.Round(GetDouble(9) * uc.PressureRatio, uc.n)

            ElseIf knownsoil = GetInt(14) Then 'Varve clay
                Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(0), pr.UnitSystem)
                Consider_DistributionClass = CBool(GetInt(0))
                FrictionAngle = GetDouble(306)
                ConstantVolumeFrictionAngle = GetDouble(306)
                FRpeak = GetDouble(97)
                Consider_ParameterClass = CBool(GetInt(0))
                ' This branch differs from the Varved clay branch only in OCR, undrained strength,
                ' initial void ratio and Cv.
                OCR = GetDouble(100)
                NormalisedOcr = GetDouble(70)
                PoissonRatio = GetDouble(1)
                EurRatio = GetDouble(3152)

                UnitWeightDry = Math.Round(GetDouble(1036) * uc.Gravity, uc.k)
                UnitWeightTotal = UnitWeightDry
                UndrainedShearStrength = Math.Round(GetDouble(1882) * uc.CohesionCoefficient, uc.p)
                Pref = Math.Round(GetDouble(11) * uc.SectionModulus, uc.ModulusDigits)
                ElasticModulus = Math.Round(GetDouble(4043) * uc.SectionModulus, uc.ModulusDigits)
                ShearModulusG0 = Math.Round(GetDouble(4044) * uc.SectionModulus, uc.ModulusDigits)
                ModulusExponent = GetDouble(9)
                Eoed = Math.Round(ElasticModulus * (OCR ^ GetDouble(111)), uc.ModulusDigits)
                SoilType = GetInt(0)
                Model = GetInt(0) '0 is mohr-coulomb; 1 is tresca
                KnownSoilType = GetInt(14)

                PIindex = GetDouble(115)
                LLlimit = GetDouble(317)
                PLlimit = GetDouble(645)
                InitialVoidRatio = GetDouble(102)
                Cc = GetDouble(234)
                Cr = GetDouble(16)

                ShearStiffnessX = Math.Round(GetDouble(4045), GetInt(21))
                ShearStiffnessZ = Math.Round(GetDouble(4046), GetInt(21))
                Cv = GetDouble(16)

                Gamma70 = GetDouble(2738)
                PYmodel = GetInt(15)
                e50 = GetDouble(249)
                Bond = Math.Round(GetDouble(9) * uc.PressureRatio, uc.n)
            ElseIf knownsoil >= GetInt(SoilLayer2.ParamIndexCohesionOffset) AndAlso knownsoil <= GetInt(304) Then 'soil in the database
                Dim ucs_new As SoilLayer2
                ' The main code is derived from knownsoil, and the layer's current Description is
                ' passed as the new soil's name.
                Dim maincode As String = BoreholeImport.BoreholeRowExtractor.GetMainCodeFromKnownSoil(knownsoil)
                Dim name As String = Me.Description
                ' CreateSoilFromCode may return Nothing. Both following blocks test for that, and
                ' in that case this branch changes no field of this layer.
                ucs_new = BoreholeImport.BoreholeRowExtractor.CreateSoilFromCode(Nothing, maincode, Nothing, GetDouble(SoilLayer2.EurCode), name, "")
                ' Units are converted only when the project system differs from GetInt(3). When
                ' they match, the created values are used as produced.
                If Not ucs_new Is Nothing AndAlso Not pr.UnitSystem = GetInt(3) Then
                    Dim uc = UnitConversions.DetermineUnitConvertor(GetInt(3), pr.UnitSystem)
                    ModifyUnits_Soil(ucs_new, uc, CBool(GetInt(0)))
                    ' Name becomes the main code only in this converted case. Otherwise the
                    ' created soil keeps the name passed to CreateSoilFromCode.
                    ucs_new.Name = maincode
                End If
                If Not ucs_new Is Nothing Then
                    ' The created soil gets the requested code before its Copy is called with this
                    ' layer. The two local flags are not touched here, so they keep their starting
                    ' values.
                    ucs_new.KnownSoilType = knownsoil
                    ucs_new.Copy(Me, CBool(GetInt(1)))
                End If

            End If

            ' These fallbacks run after whichever branch ran, or none. A shear stiffness equal to
            ' the GetDouble(8) value is replaced by a default, with X and Z taking different
            ' indexes.
            If ShearStiffnessX = GetDouble(8) Then
                ShearStiffnessX = GetDouble(811)
            End If
            If ShearStiffnessZ = GetDouble(8) Then
                ShearStiffnessZ = GetDouble(455)
            End If
            ' Eu is never set by the chain, so it keeps its earlier value unless that equals
            ' GetDouble(8). In that case it takes the ElasticModulus just set, already scaled and
            ' rounded.
            If Eu = GetDouble(8) Then
                Eu = ElasticModulus
            End If
            ' The outcome depends only on the two local flags, fixed by the matched built-in
            ' branch or, otherwise, by their starting values.
            If Consider_DistributionClass Then
                If Consider_ParameterClass Then
                    ' IsUndrained and IsDrained take opposite codes, and the two paths swap these
                    ' codes and the Coefh and Coefv values.
                    IsUndrained = CBool(GetInt(0))
                    IsDrained = CBool(GetInt(1))
                    ' FemModelIndex is set only on this path; the other path leaves it unchanged.
                    FemModelIndex = GetInt(1)
                    Coefh = GetDouble(8)
                    Coefv = GetDouble(9)
                    ' Called last on either path, after the drainage flags and coefficients have
                    ' been written on this layer.
                    ResetSoilsToRankine(Me)

                Else
                    IsUndrained = CBool(GetInt(1))
                    IsDrained = CBool(GetInt(0))
                    Coefh = GetDouble(9)
                    Coefv = GetDouble(8)

                    ResetSoilsToRankine(Me)
                End If
            End If
        End Sub

    End Class

End Module
