Option Explicit On

Imports System.Xml

Partial Module EarthPressure

    Partial Public Class SoilLayer2

#Region "Soil - fields"
        Public Name As String
        Public Description As String
        ''' <summary>
        ''' Each default routine below sets this from a resource integer.
        ''' </summary>
        Public SoilType As Integer
        ''' <summary>
        ''' In the default routines the Rankine coefficients, KoNormallyConsolidated,
        ''' ConstantVolumeFrictionAngle and FRpeak are all computed from this value once. Changing
        ''' it later does not update them.
        ''' </summary>
        Public FrictionAngle As Double
        ''' <summary>
        ''' Subtracted from FrictionAngle before the two Cv earth-pressure coefficients are
        ''' computed.
        ''' </summary>
        Public yAngle As Double
        Public Cohesion As Double
        Public UnitWeightTotal As Double
        Public UnitWeightDry As Double
        Public UseInVariation As Boolean
        Public Color As System.Drawing.Color
        Public ShearStiffnessX As Double
        Public ShearStiffnessZ As Double
        Public Model As Integer
        ''' <summary>
        ''' Set separately from IsUndrained from resource integers; nothing in this file keeps the
        ''' two flags consistent with each other.
        ''' </summary>
        Public IsDrained As Boolean
        Public IsUndrained As Boolean
        ''' <summary>
        ''' Together with PoissonRatio this feeds ShearModulusG0, so both must be set before G0 is
        ''' computed.
        ''' </summary>
        Public ElasticModulus As Double
        Public ModulusExponent As Double
        Public PoissonRatio As Double
        Public PoissonRatioUnload As Double
        Public Pref As Double
        Public Eoed As Double
        Public Cv As Double
        Public Ch As Double
        Public Cc As Double
        Public Cr As Double
        Public InitialVoidRatio As Double
        Public kReese As Double
        Public e50 As Double
        ''' <summary>
        ''' Copied into Kwu and Ks_Nails by the default routines. Those copies are taken once and do
        ''' not follow later edits to this field.
        ''' </summary>
        Public InterfaceFriction As Double
        Public NormalisedOcr As Double
        Public KoNormallyConsolidated As Double
        Public ActiveCoefficientCv As Double
        Public PassiveCoefficientCv As Double
        ''' <summary>
        ''' Filled through EarthPressure.Rankine_Ka and Rankine_Kp from FrictionAngle.
        ''' </summary>
        Public RankineActiveCoefficient As Double
        Public RankinePassiveCoefficient As Double
#End Region

        ''' <summary>
        ''' Each default routine assigns this from InterfaceFriction.
        ''' </summary>
        Public Kwu As Double
        ''' <summary>
        ''' EurRatio and rkur are both read from resource index EurCode, so every default routine
        ''' leaves them equal.
        ''' </summary>
        Public EurRatio As Double
        Public SimpleClayType As Integer
        Public Coefv As Double 'Coeff.K for vertical stress
        Public Coefh As Double 'Coeff.K for horizontal stress
        Public rkur As Double
        Public nSPT As Double
        Public qC As Double
        Public qS As Double
        Public qNK As Double
        Public MinSh As Double
        Public MinK As Double
        ''' <summary>
        ''' BondNails is derived from this value by dividing it by a resource constant.
        ''' </summary>
        Public Bond As Double
        Public UseParatieResistance As Boolean

        '=====================
        ' NEW FIELDS
        Public N60 As Double
        Public D50 As Double
        'they will store the average stresses in the layer,
        'to calculate geostatic coefficients of "simple clay" soil model
        Public SVeff As Double
        Public SVtot As Double
        Public PIindex As Double
        Public ConstantVolumeFrictionAngle As Double
        Public FRpeak As Double
        Public OCR As Double
        Public nHammer As Double
        Public PL As Double
        Public Ks_Nails As Double

        Public BondNails As Double
        Public D10 As Double, D30 As Double, D60 As Double, Cu As Double, Ccc As Double

        Public eVoid As Double 'void ratio calculated from other properties
        Public gSolids As Double 'g solids
        Public LLlimit As Double 'Liquid Limit
        Public PLlimit As Double
        Public UseClaySVEslope As Boolean
        Public SuStart As Double 'will be used in cycles of slope analysis
        Public fClaySVEslope As Double 'will be used in cycles of slope analysis

        ''' <summary>
        ''' Declared here but not read anywhere in this file.
        ''' </summary>
        Public Const BaseIndex As Integer = 0
        Public Const GroupKind As Integer = 3

        Public pPRES_DRY As Double
        Public pPRES_WET As Double
        ''' <summary>
        ''' Each default routine computes this from ElasticModulus and PoissonRatio through resource
        ''' constants, after both inputs are set.
        ''' </summary>
        Public ShearModulusG0 As Double
        ' Unloading-reloading shear modulus of the bounding-surface model (FEMmodel 8); drained layers get DDSP.MinGur when the FE stages are written.
        Public Gur As Double
        Public Gamma70 As Double
        ''' <summary>
        ''' Only the toe-berm and armor routines set this; the other defaults leave it at its prior
        ''' value.
        ''' </summary>
        Public ClassCode As Integer

        Public Const RoundingDigits As Integer = 2
        ''' <summary>
        ''' Used as the resource index for both EurRatio and rkur.
        ''' </summary>
        Public Const EurCode As Integer = 43
        ''' <summary>
        ''' Resource index used for the shear stiffnesses of one armor case in
        ''' SetArmorSoilParameters.
        ''' </summary>
        Public Const ParamIndexStiffness As Integer = 51


        ''' <summary>
        ''' Fills the layer with defaults read by index from BinaryResources, and reads its name and
        ''' description through TextDecoder. It then derives the coefficients that depend on the
        ''' friction angle, the modulus and the bond. For a unit system above the resource threshold
        ''' it finally converts the values and recomputes the unit weight. Fields that are not
        ''' assigned here, such as D50, Gur and ClassCode, keep whatever value they had before.
        ''' </summary>
        Sub SetDefaultDenseBaseSoil(ByRef uPI As ProjectInfoHelper.ProjectInfo2)
            'PROPERTIES OF A DENSE GRANULARSOIL

            SoilType = BinaryResources.GetInt(2)
            Name = TextDecoder.Decode("", 62307)
            Description = TextDecoder.Decode("", 59473)
            Cohesion = BinaryResources.GetDouble(8)
            FrictionAngle = BinaryResources.GetDouble(3995)
            yAngle = BinaryResources.GetDouble(8)

            UnitWeightTotal = BinaryResources.GetDouble(2717)
            UnitWeightDry = BinaryResources.GetDouble(3132)

            UseInVariation = CBool(BinaryResources.GetInt(1))
            Color = System.Drawing.Color.BurlyWood

            ShearStiffnessX = BinaryResources.GetDouble(16)
            ShearStiffnessZ = BinaryResources.GetDouble(16)

            Model = BinaryResources.GetInt(1)
            IsDrained = CBool(BinaryResources.GetInt(0))
            IsUndrained = CBool(BinaryResources.GetInt(1))

            ElasticModulus = BinaryResources.GetDouble(510)
            ModulusExponent = BinaryResources.GetDouble(103)
            PoissonRatio = BinaryResources.GetDouble(103)
            PoissonRatioUnload = BinaryResources.GetDouble(82)
            Pref = BinaryResources.GetDouble(11)
            Eoed = BinaryResources.GetDouble(443)
            Cv = BinaryResources.GetDouble(88)
            Ch = BinaryResources.GetDouble(443)
            Cc = BinaryResources.GetDouble(17)
            Cr = BinaryResources.GetDouble(69)
            InitialVoidRatio = BinaryResources.GetDouble(17)
            kReese = BinaryResources.GetDouble(195)
            e50 = BinaryResources.GetDouble(8)

            InterfaceFriction = BinaryResources.GetDouble(97)
            Bond = BinaryResources.GetDouble(97)
            OCR = BinaryResources.GetDouble(9)

            ' These must follow the assignments of FrictionAngle and yAngle; placed earlier, they
            ' would use stale angles.
            RankineActiveCoefficient = EarthPressure.Rankine_Ka(FrictionAngle)
            RankinePassiveCoefficient = EarthPressure.Rankine_Kp(FrictionAngle)
            ActiveCoefficientCv = EarthPressure.Rankine_Ka((FrictionAngle - yAngle))
            PassiveCoefficientCv = EarthPressure.Rankine_Kp((FrictionAngle - yAngle))

            Coefh = BinaryResources.GetDouble(17)
            Coefv = BinaryResources.GetDouble(17)
            ' Taken after InterfaceFriction is set, so both hold the same value.
            Kwu = InterfaceFriction 'undrained Interface friction

            NormalisedOcr = BinaryResources.GetDouble(17)
            ' Depends only on FrictionAngle, which is already set.
            KoNormallyConsolidated = BinaryResources.GetDouble(9) - System.Math.Sin(FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            'Soil properties for random generation
            UseInVariation = CBool(BinaryResources.GetInt(0))

            qNK = BinaryResources.GetDouble(96) 'cu/qc from static probe tests
            nSPT = BinaryResources.GetDouble(8) 'Nspt from static probe tests
            qS = BinaryResources.GetDouble(3)
            qC = BinaryResources.GetDouble(3)
            MinK = BinaryResources.GetDouble(8)  'minim value of Keh
            MinSh = BinaryResources.GetDouble(8)
            UseParatieResistance = CBool(BinaryResources.GetInt(1))

            ' Both are copies of the friction angle taken at this point.
            ConstantVolumeFrictionAngle = FrictionAngle
            FRpeak = FrictionAngle
            '-------------------------------------------------------------------
            ' NEW FIELDS
            SVeff = BinaryResources.GetDouble(3)
            SVtot = BinaryResources.GetDouble(3)
            PIindex = BinaryResources.GetDouble(3)
            N60 = BinaryResources.GetDouble(3)
            nHammer = BinaryResources.GetDouble(317)
            PL = BinaryResources.GetDouble(3)
            ' Same value as InterfaceFriction at this point.
            Ks_Nails = InterfaceFriction  'Default friction angle of the interface soil-nail
            SimpleClayType = BinaryResources.GetInt(1)

            ' Needs Bond, which is set above.
            BondNails = Bond / BinaryResources.GetDouble(83)

            D10 = BinaryResources.GetDouble(3)
            D30 = BinaryResources.GetDouble(3)
            D60 = BinaryResources.GetDouble(3)
            Cu = BinaryResources.GetDouble(15)
            Ccc = BinaryResources.GetDouble(3)

            eVoid = BinaryResources.GetDouble(3) 'void ratio calculated from other properties
            gSolids = BinaryResources.GetDouble(2869)  'g solids
            LLlimit = BinaryResources.GetDouble(3)  'Liquid Limit
            PLlimit = BinaryResources.GetDouble(3)

            pPRES_DRY = BinaryResources.GetDouble(3991)
            pPRES_WET = BinaryResources.GetDouble(1848)
            ' Same resource index for both, so EurRatio equals rkur.
            EurRatio = BinaryResources.GetDouble(EurCode)
            rkur = BinaryResources.GetDouble(EurCode)
            UseClaySVEslope = CBool(BinaryResources.GetInt(1))

            fClaySVEslope = BinaryResources.GetDouble(8)

            SuStart = BinaryResources.GetDouble(8)

            ' Uses the ElasticModulus and PoissonRatio assigned above; this is computed before any
            ' unit conversion.
            ShearModulusG0 = BinaryResources.GetDouble(15) * ElasticModulus / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + PoissonRatio))

            Gamma70 = BinaryResources.GetDouble(454)

            ' Runs only when the project's UnitSystem index exceeds a resource threshold;
            ' otherwise the values above stay as read.
            If uPI.UnitSystem > BinaryResources.GetInt(0) Then
                'English/SI
                UnitWeightTotal = BinaryResources.GetDouble(3996)
                UnitWeightDry = BinaryResources.GetDouble(3997)

                ' The converter maps between two MaterialTable entries. The second entry is
                ' indexed by UnitSystem minus a resource offset, so UnitSystem must give a valid
                ' table index.
                Dim uDc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)))
                ' This layer is passed in together with the converter and a resource flag.
                ModifyUnits_Soil(Me, uDc, CBool(BinaryResources.GetInt(0)))

                ' Assigned after ModifyUnits_Soil, so whatever that call did to UnitWeightTotal is
                ' replaced. The value is a resource constant scaled by the ratio of the two
                ' tables' Gravity values.
                UnitWeightTotal = BinaryResources.GetDouble(326) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                UnitWeightTotal = BinaryResources.GetDouble(97) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
            End If
        End Sub


        ''' <summary>
        ''' Follows the same order of steps as SetDefaultDenseBaseSoil. It differs in the resource
        ''' indices read for the soil type, name, friction angle, unit weights, modulus and
        ''' exponent, and in the color.
        ''' </summary>
        Sub SetDefaultMSEbackFillSoil(ByRef uPI As ProjectInfoHelper.ProjectInfo2)
            'PROPERTIES OF A DENSE GRANULARSOIL

            SoilType = BinaryResources.GetInt(1)
            Name = TextDecoder.Decode("", 58847)
            Description = TextDecoder.Decode("", 59377)
            Cohesion = BinaryResources.GetDouble(8)
            FrictionAngle = BinaryResources.GetDouble(880)
            yAngle = BinaryResources.GetDouble(8)

            ' Both weights are read from the same resource index, so they start out equal.
            UnitWeightTotal = BinaryResources.GetDouble(3132)
            UnitWeightDry = BinaryResources.GetDouble(3132)

            UseInVariation = CBool(BinaryResources.GetInt(1))
            Color = System.Drawing.Color.LightSalmon

            ShearStiffnessX = BinaryResources.GetDouble(16)
            ShearStiffnessZ = BinaryResources.GetDouble(16)

            Model = BinaryResources.GetInt(1)
            IsDrained = CBool(BinaryResources.GetInt(0))
            IsUndrained = CBool(BinaryResources.GetInt(1))

            ' A different resource index from the dense base soil's modulus. ShearModulusG0 below
            ' follows from it.
            ElasticModulus = BinaryResources.GetDouble(898)
            ModulusExponent = BinaryResources.GetDouble(22)
            PoissonRatio = BinaryResources.GetDouble(103)
            PoissonRatioUnload = BinaryResources.GetDouble(82)
            Pref = BinaryResources.GetDouble(11)
            Eoed = BinaryResources.GetDouble(443)
            Cv = BinaryResources.GetDouble(88)
            Ch = BinaryResources.GetDouble(443)
            Cc = BinaryResources.GetDouble(17)
            Cr = BinaryResources.GetDouble(69)
            InitialVoidRatio = BinaryResources.GetDouble(17)
            kReese = BinaryResources.GetDouble(195)
            e50 = BinaryResources.GetDouble(8)

            InterfaceFriction = BinaryResources.GetDouble(97)
            Bond = BinaryResources.GetDouble(97)
            OCR = BinaryResources.GetDouble(9)

            ' These are computed after FrictionAngle and yAngle for the same ordering reason as in
            ' SetDefaultDenseBaseSoil.
            RankineActiveCoefficient = EarthPressure.Rankine_Ka(FrictionAngle)
            RankinePassiveCoefficient = EarthPressure.Rankine_Kp(FrictionAngle)
            ActiveCoefficientCv = EarthPressure.Rankine_Ka((FrictionAngle - yAngle))
            PassiveCoefficientCv = EarthPressure.Rankine_Kp((FrictionAngle - yAngle))

            Coefh = BinaryResources.GetDouble(17)
            Coefv = BinaryResources.GetDouble(17)

            Kwu = InterfaceFriction 'undrained Interface friction

            NormalisedOcr = BinaryResources.GetDouble(17)
            ' Depends on the FrictionAngle read above for this soil.
            KoNormallyConsolidated = BinaryResources.GetDouble(9) - System.Math.Sin(FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            'Soil properties for random generation
            UseInVariation = CBool(BinaryResources.GetInt(0))

            qNK = BinaryResources.GetDouble(96) 'cu/qc from static probe tests
            nSPT = BinaryResources.GetDouble(8) 'Nspt from static probe tests
            qS = BinaryResources.GetDouble(3)
            qC = BinaryResources.GetDouble(3)
            MinK = BinaryResources.GetDouble(8)  'minim value of Keh
            MinSh = BinaryResources.GetDouble(8)
            UseParatieResistance = CBool(BinaryResources.GetInt(1))

            ConstantVolumeFrictionAngle = FrictionAngle
            FRpeak = FrictionAngle
            '-------------------------------------------------------------------
            ' NEW FIELDS
            SVeff = BinaryResources.GetDouble(3)
            SVtot = BinaryResources.GetDouble(3)
            PIindex = BinaryResources.GetDouble(3)
            N60 = BinaryResources.GetDouble(3)
            nHammer = BinaryResources.GetDouble(317)
            PL = BinaryResources.GetDouble(3)
            Ks_Nails = InterfaceFriction  'Default friction angle of the interface soil-nail
            SimpleClayType = BinaryResources.GetInt(1)

            ' Same derivation from Bond as in the dense base routine.
            BondNails = Bond / BinaryResources.GetDouble(83)

            D10 = BinaryResources.GetDouble(3)
            D30 = BinaryResources.GetDouble(3)
            D60 = BinaryResources.GetDouble(3)
            Cu = BinaryResources.GetDouble(15)
            Ccc = BinaryResources.GetDouble(3)

            eVoid = BinaryResources.GetDouble(3) 'void ratio calculated from other properties
            gSolids = BinaryResources.GetDouble(2869)  'g solids
            LLlimit = BinaryResources.GetDouble(3)  'Liquid Limit
            PLlimit = BinaryResources.GetDouble(3)

            pPRES_DRY = BinaryResources.GetDouble(3991)
            pPRES_WET = BinaryResources.GetDouble(1848)
            EurRatio = BinaryResources.GetDouble(EurCode)
            rkur = BinaryResources.GetDouble(EurCode)
            UseClaySVEslope = CBool(BinaryResources.GetInt(1))

            fClaySVEslope = BinaryResources.GetDouble(8)

            SuStart = BinaryResources.GetDouble(8)

            ' Uses this routine's ElasticModulus, so G0 differs from the dense base soil's.
            ShearModulusG0 = BinaryResources.GetDouble(15) * ElasticModulus / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + PoissonRatio))

            Gamma70 = BinaryResources.GetDouble(454)

            ' The unit-system branch has the same structure as in SetDefaultDenseBaseSoil, with
            ' its own resource values.
            If uPI.UnitSystem > BinaryResources.GetInt(0) Then
                'English/SI
                UnitWeightTotal = BinaryResources.GetDouble(3992)
                UnitWeightDry = BinaryResources.GetDouble(3993)


                Dim uDc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)))
                ModifyUnits_Soil(Me, uDc, CBool(BinaryResources.GetInt(0)))

                ' Set after ModifyUnits_Soil and scaled by the ratio of the gravities of the two
                ' MaterialTable entries.
                UnitWeightTotal = BinaryResources.GetDouble(318) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                UnitWeightTotal = BinaryResources.GetDouble(3994) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity

            End If
        End Sub
        ''' <summary>
        ''' Follows the same sequence as the other default routines, with its own indices. It also
        ''' sets D50 and ClassCode, and it reads UseInVariation and the shear stiffnesses from
        ''' indices different from the dense base soil's.
        ''' </summary>
        Sub SetDefaultToeBermBreakWaterSoil(ByRef uPI As ProjectInfoHelper.ProjectInfo2)
            'An underwater soil
            SoilType = BinaryResources.GetInt(2)
            Name = TextDecoder.Decode("", 62596)
            Description = TextDecoder.Decode("", 61371)
            Cohesion = BinaryResources.GetDouble(8)
            FrictionAngle = BinaryResources.GetDouble(98)
            yAngle = BinaryResources.GetDouble(8)

            UnitWeightTotal = BinaryResources.GetDouble(1047)
            UnitWeightDry = BinaryResources.GetDouble(89)

            ' Read from a different resource integer than in the two routines above.
            UseInVariation = CBool(BinaryResources.GetInt(0))
            Color = System.Drawing.Color.DarkGray
            ShearStiffnessX = BinaryResources.GetDouble(9)
            ShearStiffnessZ = BinaryResources.GetDouble(9)

            Model = BinaryResources.GetInt(1)
            IsDrained = CBool(BinaryResources.GetInt(0))
            IsUndrained = CBool(BinaryResources.GetInt(1))

            ElasticModulus = BinaryResources.GetDouble(1882)
            ModulusExponent = BinaryResources.GetDouble(22)
            PoissonRatio = BinaryResources.GetDouble(103)
            PoissonRatioUnload = BinaryResources.GetDouble(82)
            Pref = BinaryResources.GetDouble(11)
            Eoed = BinaryResources.GetDouble(443)
            Cv = BinaryResources.GetDouble(88)
            Ch = BinaryResources.GetDouble(443)
            Cc = BinaryResources.GetDouble(17)
            Cr = BinaryResources.GetDouble(69)
            InitialVoidRatio = BinaryResources.GetDouble(17)
            ' eVoid is assigned again further down in this routine.
            eVoid = InitialVoidRatio
            kReese = BinaryResources.GetDouble(195)
            e50 = BinaryResources.GetDouble(8)

            InterfaceFriction = BinaryResources.GetDouble(97)
            Bond = BinaryResources.GetDouble(97)
            OCR = BinaryResources.GetDouble(9)

            RankineActiveCoefficient = EarthPressure.Rankine_Ka(FrictionAngle)
            RankinePassiveCoefficient = EarthPressure.Rankine_Kp(FrictionAngle)
            ActiveCoefficientCv = EarthPressure.Rankine_Ka((FrictionAngle - yAngle))
            PassiveCoefficientCv = EarthPressure.Rankine_Kp((FrictionAngle - yAngle))

            Coefh = BinaryResources.GetDouble(17)
            Coefv = BinaryResources.GetDouble(17)

            Kwu = InterfaceFriction 'undrained Interface friction

            NormalisedOcr = BinaryResources.GetDouble(17)
            ' Computed from this routine's FrictionAngle.
            KoNormallyConsolidated = BinaryResources.GetDouble(9) - System.Math.Sin(FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            'Soil properties for random generation
            UseInVariation = CBool(BinaryResources.GetInt(0))

            qNK = BinaryResources.GetDouble(96) 'cu/qc from static probe tests
            nSPT = BinaryResources.GetDouble(8) 'Nspt from static probe tests
            qS = BinaryResources.GetDouble(3)
            qC = BinaryResources.GetDouble(3)
            MinK = BinaryResources.GetDouble(8)  'minim value of Keh
            MinSh = BinaryResources.GetDouble(8)
            UseParatieResistance = CBool(BinaryResources.GetInt(1))
            ConstantVolumeFrictionAngle = FrictionAngle
            FRpeak = FrictionAngle
            'NEW FIELDS
            SVeff = BinaryResources.GetDouble(3)
            SVtot = BinaryResources.GetDouble(3)
            PIindex = BinaryResources.GetDouble(3)
            N60 = BinaryResources.GetDouble(3)
            nHammer = BinaryResources.GetDouble(317)
            PL = BinaryResources.GetDouble(3)
            Ks_Nails = InterfaceFriction
            SimpleClayType = BinaryResources.GetInt(1)

            ' Needs Bond, which is set above.
            BondNails = Bond / BinaryResources.GetDouble(83)

            D10 = BinaryResources.GetDouble(3)
            D30 = BinaryResources.GetDouble(3)
            D60 = BinaryResources.GetDouble(3)
            Cu = BinaryResources.GetDouble(15)
            Ccc = BinaryResources.GetDouble(3)

            eVoid = BinaryResources.GetDouble(23) 'void ratio calculated from other properties
            gSolids = BinaryResources.GetDouble(2869)  'g solids
            LLlimit = BinaryResources.GetDouble(3)  'Liquid Limit
            PLlimit = BinaryResources.GetDouble(3)

            pPRES_DRY = BinaryResources.GetDouble(3991)
            pPRES_WET = BinaryResources.GetDouble(1848)
            EurRatio = BinaryResources.GetDouble(EurCode)
            rkur = BinaryResources.GetDouble(EurCode)
            UseClaySVEslope = CBool(BinaryResources.GetInt(1))
            fClaySVEslope = BinaryResources.GetDouble(8)
            SuStart = BinaryResources.GetDouble(8)

            ' Uses this routine's ElasticModulus and PoissonRatio.
            ShearModulusG0 = BinaryResources.GetDouble(15) * ElasticModulus / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + PoissonRatio))

            Gamma70 = BinaryResources.GetDouble(454)
            ' D50 is set only by this routine and SetArmorSoilParameters.
            D50 = BinaryResources.GetDouble(2117)

            ' The weights are reset to the same resource indices used at the start of the routine,
            ' then converted.
            If uPI.UnitSystem > BinaryResources.GetInt(0) Then
                'English/SI
                UnitWeightTotal = BinaryResources.GetDouble(1047)
                UnitWeightDry = BinaryResources.GetDouble(89)

                Dim uDc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)))
                ModifyUnits_Soil(Me, uDc, CBool(BinaryResources.GetInt(0)))
                ' Overwrites the value ModifyUnits_Soil left in UnitWeightTotal, scaling it by the
                ' gravity ratio.
                UnitWeightTotal = BinaryResources.GetDouble(831) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                UnitWeightTotal = BinaryResources.GetDouble(127) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
            End If
            ' Set after the unit branch, so the conversion never touches it.
            ClassCode = BinaryResources.GetInt(1)
        End Sub

        ''' <summary>
        ''' Sets the fields shared by every armor soil first. The Select then fills the fields that
        ''' differ by uArmorSoilIndex. Derived coefficients are computed only after the Select,
        ''' because they need that case's friction angle, modulus and interface friction.
        ''' </summary>
        Sub SetArmorSoilParameters(ByRef uPI As ProjectInfoHelper.ProjectInfo2, ByVal uArmorSoilIndex As Integer)
            SoilType = BinaryResources.GetInt(2)
            Cohesion = BinaryResources.GetDouble(8)
            yAngle = BinaryResources.GetDouble(8)

            UseInVariation = CBool(BinaryResources.GetInt(0))
            ' The first case keeps this color; the other cases, including Case Else, override it.
            Color = System.Drawing.Color.Gray

            Model = BinaryResources.GetInt(1)
            IsDrained = CBool(BinaryResources.GetInt(0))
            IsUndrained = CBool(BinaryResources.GetInt(1))

            ModulusExponent = BinaryResources.GetDouble(22)
            PoissonRatioUnload = BinaryResources.GetDouble(82)
            Pref = BinaryResources.GetDouble(11)
            Eoed = BinaryResources.GetDouble(443)
            Cv = BinaryResources.GetDouble(88)
            Ch = BinaryResources.GetDouble(443)
            Cc = BinaryResources.GetDouble(17)
            Cr = BinaryResources.GetDouble(69)

            e50 = BinaryResources.GetDouble(8)

            Bond = BinaryResources.GetDouble(97)
            OCR = BinaryResources.GetDouble(9)

            Coefh = BinaryResources.GetDouble(17)
            Coefv = BinaryResources.GetDouble(17)
            NormalisedOcr = BinaryResources.GetDouble(17)

            'Soil properties for random generation
            UseInVariation = CBool(BinaryResources.GetInt(0))

            qNK = BinaryResources.GetDouble(96) 'cu/qc from static probe tests
            nSPT = BinaryResources.GetDouble(8) 'Nspt from static probe tests
            qS = BinaryResources.GetDouble(3)
            qC = BinaryResources.GetDouble(3)

            MinK = BinaryResources.GetDouble(8)  'minim value of Keh
            MinSh = BinaryResources.GetDouble(8)
            UseParatieResistance = CBool(BinaryResources.GetInt(1))

            '-------------------------------------------------------------------
            ' NEW FIELDS
            SVeff = BinaryResources.GetDouble(3)
            SVtot = BinaryResources.GetDouble(3)
            PIindex = BinaryResources.GetDouble(3)
            N60 = BinaryResources.GetDouble(3)
            nHammer = BinaryResources.GetDouble(317)

            PL = BinaryResources.GetDouble(3)

            SimpleClayType = BinaryResources.GetInt(1)

            BondNails = Bond / BinaryResources.GetDouble(83)

            D10 = BinaryResources.GetDouble(3)
            D30 = BinaryResources.GetDouble(3)
            D60 = BinaryResources.GetDouble(3)
            Cu = BinaryResources.GetDouble(15)
            Ccc = BinaryResources.GetDouble(3)

            gSolids = BinaryResources.GetDouble(2869)  'g solids
            LLlimit = BinaryResources.GetDouble(3)  'Liquid Limit
            PLlimit = BinaryResources.GetDouble(3)

            pPRES_DRY = BinaryResources.GetDouble(3991)
            pPRES_WET = BinaryResources.GetDouble(1848)
            EurRatio = BinaryResources.GetDouble(EurCode)
            rkur = BinaryResources.GetDouble(EurCode)
            UseClaySVEslope = CBool(BinaryResources.GetInt(1))
            fClaySVEslope = BinaryResources.GetDouble(8)
            SuStart = BinaryResources.GetDouble(8)
            Gamma70 = BinaryResources.GetDouble(454)

            ClassCode = BinaryResources.GetInt(1)

            ' 소일타입별로 별도의 파라메타 설정
            D50 = BinaryResources.GetDouble(619)

            ' Cases are resource integers tested in order, and the first match wins. An index that
            ' matches none falls to Case Else.
            Select Case uArmorSoilIndex
                Case BinaryResources.GetInt(0)
                    Name = TextDecoder.Decode("", 60526)
                    Description = TextDecoder.Decode("", 63416)
                    FrictionAngle = BinaryResources.GetDouble(87)
                    UnitWeightTotal = BinaryResources.GetDouble(1603)
                    UnitWeightDry = BinaryResources.GetDouble(1047)
                    ' Reads the shear stiffness from a different resource index in each case.
                    ShearStiffnessX = BinaryResources.GetDouble(2)
                    ShearStiffnessZ = BinaryResources.GetDouble(2)
                    ElasticModulus = BinaryResources.GetDouble(3998)
                    PoissonRatio = BinaryResources.GetDouble(1)
                    eVoid = BinaryResources.GetDouble(103) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(103)
                    kReese = BinaryResources.GetDouble(359)
                    InterfaceFriction = BinaryResources.GetDouble(288)

                    D50 = BinaryResources.GetDouble(1685)
                Case BinaryResources.GetInt(3)
                    Name = TextDecoder.Decode("", 61304)
                    Description = TextDecoder.Decode("", 61824)
                    FrictionAngle = BinaryResources.GetDouble(317)
                    UnitWeightTotal = BinaryResources.GetDouble(1603)
                    UnitWeightDry = BinaryResources.GetDouble(1047)
                    ShearStiffnessX = BinaryResources.GetDouble(247)
                    ShearStiffnessZ = BinaryResources.GetDouble(247)
                    ElasticModulus = BinaryResources.GetDouble(871)
                    PoissonRatio = BinaryResources.GetDouble(5)
                    eVoid = BinaryResources.GetDouble(2780) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(2780)
                    kReese = BinaryResources.GetDouble(316)
                    InterfaceFriction = BinaryResources.GetDouble(113)
                    Color = System.Drawing.Color.LightGray
                    D50 = BinaryResources.GetDouble(1685)
                Case BinaryResources.GetInt(2)
                    Name = TextDecoder.Decode("", 59775)
                    Description = TextDecoder.Decode("", 62444)
                    FrictionAngle = BinaryResources.GetDouble(98)
                    UnitWeightTotal = BinaryResources.GetDouble(1036)
                    UnitWeightDry = BinaryResources.GetDouble(198)
                    ShearStiffnessX = BinaryResources.GetDouble(9)
                    ShearStiffnessZ = BinaryResources.GetDouble(9)
                    ElasticModulus = BinaryResources.GetDouble(1882)
                    PoissonRatio = BinaryResources.GetDouble(103)
                    eVoid = BinaryResources.GetDouble(23) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(17)
                    kReese = BinaryResources.GetDouble(195)
                    InterfaceFriction = BinaryResources.GetDouble(97)
                    Color = System.Drawing.Color.LightGray
                    D50 = BinaryResources.GetDouble(3264)

                Case BinaryResources.GetInt(15)
                    Name = TextDecoder.Decode("", 62047)
                    Description = TextDecoder.Decode("", 61188)

                    FrictionAngle = BinaryResources.GetDouble(309)
                    UnitWeightTotal = BinaryResources.GetDouble(1036)
                    UnitWeightDry = BinaryResources.GetDouble(198)
                    ShearStiffnessX = BinaryResources.GetDouble(22)
                    ShearStiffnessZ = BinaryResources.GetDouble(22)
                    ElasticModulus = BinaryResources.GetDouble(3999)
                    PoissonRatio = BinaryResources.GetDouble(103)
                    eVoid = BinaryResources.GetDouble(968) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(968)
                    kReese = BinaryResources.GetDouble(288)
                    InterfaceFriction = BinaryResources.GetDouble(377)
                    Color = System.Drawing.Color.DarkGoldenrod
                    D50 = BinaryResources.GetDouble(476)
                Case BinaryResources.GetInt(16)
                    Name = TextDecoder.Decode("", 61646)
                    Description = TextDecoder.Decode("", 57864)

                    FrictionAngle = BinaryResources.GetDouble(376)
                    UnitWeightTotal = BinaryResources.GetDouble(2873)
                    UnitWeightDry = BinaryResources.GetDouble(198)
                    ShearStiffnessX = BinaryResources.GetDouble(9)
                    ShearStiffnessZ = BinaryResources.GetDouble(9)
                    ElasticModulus = BinaryResources.GetDouble(871)
                    PoissonRatio = BinaryResources.GetDouble(103)
                    eVoid = BinaryResources.GetDouble(185) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(185)
                    kReese = BinaryResources.GetDouble(316)
                    InterfaceFriction = BinaryResources.GetDouble(1034)
                    Color = System.Drawing.Color.DarkKhaki
                    D50 = BinaryResources.GetDouble(2117)
                Case BinaryResources.GetInt(17)
                    Name = TextDecoder.Decode("", 63061)
                    Description = TextDecoder.Decode("", 63084)
                    FrictionAngle = BinaryResources.GetDouble(89)
                    UnitWeightTotal = BinaryResources.GetDouble(1603)
                    UnitWeightDry = BinaryResources.GetDouble(1047)
                    ' Uses the named constant ParamIndexStiffness as the resource index.
                    ShearStiffnessX = BinaryResources.GetDouble(ParamIndexStiffness)
                    ShearStiffnessZ = BinaryResources.GetDouble(ParamIndexStiffness)
                    ElasticModulus = BinaryResources.GetDouble(4000)
                    PoissonRatio = BinaryResources.GetDouble(1)
                    eVoid = BinaryResources.GetDouble(147) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(147)
                    kReese = BinaryResources.GetDouble(359)
                    InterfaceFriction = BinaryResources.GetDouble(113)
                    Color = System.Drawing.Color.SlateGray
                    D50 = BinaryResources.GetDouble(1685)
                Case Else
                    'default
                    Name = TextDecoder.Decode("", 62786)
                    Description = TextDecoder.Decode("", 63088)
                    FrictionAngle = BinaryResources.GetDouble(98)
                    UnitWeightTotal = BinaryResources.GetDouble(1047)
                    UnitWeightDry = BinaryResources.GetDouble(201)

                    ShearStiffnessX = BinaryResources.GetDouble(9)
                    ShearStiffnessZ = BinaryResources.GetDouble(9)
                    ElasticModulus = BinaryResources.GetDouble(1882)
                    PoissonRatio = BinaryResources.GetDouble(103)
                    eVoid = BinaryResources.GetDouble(23) 'void ratio calculated from other properties
                    InitialVoidRatio = BinaryResources.GetDouble(17)
                    kReese = BinaryResources.GetDouble(195)
                    InterfaceFriction = BinaryResources.GetDouble(97)
                    Color = System.Drawing.Color.DarkTurquoise
                    D50 = BinaryResources.GetDouble(3264)
            End Select

            ' Computed after the Select so that they use the friction angle of the chosen case.
            ConstantVolumeFrictionAngle = FrictionAngle
            FRpeak = FrictionAngle
            RankineActiveCoefficient = EarthPressure.Rankine_Ka(FrictionAngle)
            RankinePassiveCoefficient = EarthPressure.Rankine_Kp(FrictionAngle)
            ActiveCoefficientCv = EarthPressure.Rankine_Ka((FrictionAngle - yAngle))
            PassiveCoefficientCv = EarthPressure.Rankine_Kp((FrictionAngle - yAngle))

            ' Kwu and Ks_Nails copy the InterfaceFriction set by the chosen case.
            Kwu = InterfaceFriction 'undrained Interface friction
            KoNormallyConsolidated = BinaryResources.GetDouble(9) - System.Math.Sin(FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            Ks_Nails = InterfaceFriction
            ' Uses the ElasticModulus and PoissonRatio chosen in the Select.
            ShearModulusG0 = BinaryResources.GetDouble(15) * ElasticModulus / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + PoissonRatio))


            ' Unlike the other routines, this branch does not reset the unit weights before
            ' calling ModifyUnits_Soil.
            If uPI.UnitSystem > BinaryResources.GetInt(0) Then
                'English/SI
                Dim uDc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)))
                ModifyUnits_Soil(Me, uDc, CBool(BinaryResources.GetInt(0)))
                ' The total weight comes from one resource value for three index groups and from
                ' another for every other index. The dry weight is the total minus a term in eVoid
                ' / (constant + eVoid), scaled by the gravity ratio. With eVoid = 0 that term is 0
                ' (provided the constant is nonzero), so the dry weight equals the total.
                Select Case uArmorSoilIndex
                    Case BinaryResources.GetInt(0), BinaryResources.GetInt(3), BinaryResources.GetInt(17)
                        UnitWeightTotal = BinaryResources.GetDouble(113) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                        UnitWeightDry = UnitWeightTotal - (eVoid / (BinaryResources.GetDouble(9) + eVoid)) * BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                    Case Else
                        UnitWeightTotal = BinaryResources.GetDouble(377) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                        UnitWeightDry = UnitWeightTotal - (eVoid / (BinaryResources.GetDouble(9) + eVoid)) * BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(uPI.UnitSystem - BinaryResources.GetInt(0)).Gravity
                End Select
                ' Math.Round takes uPI.Style as the number of decimal places. A value outside 0 to
                ' 15 throws ArgumentOutOfRangeException.
                UnitWeightDry = Math.Round(UnitWeightDry, uPI.Style)
            End If
        End Sub


        ''' <summary>
        ''' Writes the list inside an element named uName: first an attribute, then a count element,
        ''' then each layer visited by the loop. A Nothing entry is replaced in the caller's list by
        ''' a new layer before it is written, so the export changes the list it is given.
        ''' </summary>
        Shared Sub WriteXMLarray(ByRef uFw As XmlWriter, ByRef uName As String, ByRef uArray As List(Of SoilLayer2))
            'this subroutine scans an array of soil objects whether is not nothing, then it exports the array 

            uFw.WriteStartElement(uName)
            uFw.WriteAttributeString(TextDecoder.Decode("", 57934), TextDecoder.Decode("", 61914))
            Dim i, uNumb As Integer
            ' -1 is written as the count when the list itself is Nothing.
            uNumb = -1
            If uArray IsNot Nothing Then uNumb = uArray.Count - BinaryResources.GetInt(0)
            ' The count is converted to text implicitly and written before the items.
            uFw.WriteElementString(TextDecoder.Decode("", 60731), uNumb)

            ' Both the start and the step of the loop come from resource integers, while the end
            ' is the count computed above.
            For i = BinaryResources.GetInt(1) To uNumb Step BinaryResources.GetInt(0)
                ' The new layer is stored back into the list, so every slot the loop visits ends
                ' up non-Nothing.
                If uArray(i) Is Nothing Then uArray(i) = New SoilLayer2(CBool(BinaryResources.GetInt(1)))
                uArray(i).WriteToXML(uFw, i)
            Next
            ' Closes the uName element opened at the start.
            uFw.WriteEndElement()
        End Sub


    End Class

End Module
