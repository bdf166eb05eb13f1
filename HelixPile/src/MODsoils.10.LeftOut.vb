Partial Module MODsoils
    Partial Class Soil

        ' will the rock fail or will the joints fail  ...  default setting is to use joint strength
        '-------------------------------------------------------------------
        'Start of UD parameters for time independent deformations
        '-------------------------------------------------------------------
        '   the above 28 parameters are used to determine if a soil should vary from minimum to maximum values that 
        '       (a) are from literature
        '       (b) that within a file they exhibit more than minimum variation (not all soils showing up decent at the site; and
        '       (c) we have reduced the total number of soils showing up decent down to a maximum of 25
        'Next few integers are used by HPS -> but made local to speed up LPILE computation
        'parameters used for slope stability (GLO)

        'HS model for rocks

        'Constants for SoilDescriptionFHWADFLT2  (FHWA Design Tables 2-1, 2-2, 2-3a, 2-3b)

        ''' <summary>
        ''' Writes into the existing sl2 object field by field. sl2 is never reassigned and must not
        ''' be Nothing. DatabaseID and ProjectID are copied only when CopyDatabaseIDS is True.
        ''' </summary>
        Public Sub Copy(ByRef sl2 As Soil, Optional ByVal CopyDatabaseIDS As Boolean = False)
            'copies variables from sl from the cursl system
            If CopyDatabaseIDS Then
                sl2.DatabaseID = Me.DatabaseID
                sl2.ProjectID = Me.ProjectID
            End If

            ' The STD_ and LIM values, the VAR_ flags, Use_Percentages, rkur, qC, qS, qNK, MinSh
            ' and MinK are not assigned below, so sl2 keeps its own values for them.
            sl2.Name = Me.Name
            sl2.Description = Me.Description
            sl2.SoilType = Me.SoilType
            sl2.PYmodel = Me.PYmodel
            sl2.FR = Me.FR
            sl2.yAngle = Me.yAngle
            sl2.c = Me.c
            sl2.Su = Me.Su
            sl2.gt = Me.gt
            sl2.gd = Me.gd
            sl2.UseInVariation = Me.UseInVariation
            sl2.Color = Me.Color
            sl2.Kx = Me.Kx
            sl2.Kz = Me.Kz
            sl2.RockQu = Me.RockQu
            sl2.RockDoNotUseQu = Me.RockDoNotUseQu
            sl2.RQD = Me.RQD
            sl2.Krm = Me.Krm
            sl2.Rock_JointsOpen = Me.Rock_JointsOpen
            sl2.Model = Me.Model
            sl2.SpringType = Me.SpringType
            sl2.IsDrained = Me.IsDrained
            sl2.IsUndrained = Me.IsUndrained
            sl2.E = Me.E
            sl2.Eu = Me.Eu
            sl2.m = Me.m
            sl2.v = Me.v
            sl2.vur = Me.vur
            sl2.Pref = Me.Pref
            sl2.Eoed = Me.Eoed
            sl2.Cv = Me.Cv
            sl2.Ch = Me.Ch
            sl2.Cc = Me.Cc
            sl2.Cr = Me.Cr
            sl2.e0 = Me.e0
            sl2.kReese = Me.kReese
            sl2.e50 = Me.e50
            sl2.f = Me.f
            sl2.SpringType = Me.SpringType
            sl2.nOCR = Me.nOCR
            sl2.KoNC = Me.KoNC
            sl2.KaCV = Me.KaCV
            sl2.KpCV = Me.KpCV
            sl2.KaP = Me.KaP
            sl2.KpP = Me.KpP
            sl2.Kwu = Me.Kwu
            sl2.rEur = Me.rEur
            sl2.SimpleClayType = Me.SimpleClayType
            sl2.Coefv = Me.Coefv
            sl2.Coefh = Me.Coefh
            sl2.Pa = Me.Pa
            sl2.Bond = Me.Bond
            sl2.UseParatieResistance = Me.UseParatieResistance
            sl2.N60 = Me.N60
            sl2.nSPT = Me.nSPT
            sl2.D50 = Me.D50
            sl2.DR = Me.DR
            sl2.SVeff = Me.SVeff
            sl2.SVtot = Me.SVtot
            sl2.PIindex = Me.PIindex
            sl2.FRcv = Me.FRcv
            sl2.FRpeak = Me.FRpeak
            sl2.OCR = Me.OCR
            sl2.nHammer = Me.nHammer
            sl2.PL = Me.PL
            sl2.Ks_Nails = Me.Ks_Nails
            sl2.BondNails = Me.BondNails
            sl2.D10 = Me.D10
            sl2.D30 = Me.D30
            sl2.D60 = Me.D60
            sl2.Cu = Me.Cu
            sl2.Ccc = Me.Ccc
            sl2.eVoid = Me.eVoid
            sl2.gSolids = Me.gSolids
            sl2.LLlimit = Me.LLlimit
            sl2.PLlimit = Me.PLlimit
            sl2.rF = Me.rF
            sl2.eRF = Me.eRF
            sl2.qBearingULT = Me.qBearingULT
            sl2.UseClaySVEslope = Me.UseClaySVEslope
            sl2.SuStart = Me.SuStart
            sl2.fClaySVEslope = Me.fClaySVEslope
            sl2.PercentFines = Me.PercentFines
            sl2.WellGradedPercent = Me.WellGradedPercent
            sl2.RatioErock_Side = Me.RatioErock_Side
            sl2.UseStrainSoftening = Me.UseStrainSoftening
            sl2.RatioResidualReduce = Me.RatioResidualReduce
            sl2.ePeak = Me.ePeak
            sl2.eResidual = Me.eResidual
            sl2.RockQuality = Me.RockQuality
            sl2.RockType = Me.RockType
            sl2.RockJoint_Thickness = Me.RockJoint_Thickness
            sl2.RockJoint_Spacing = Me.RockJoint_Spacing
            sl2.RockExactType = Me.RockExactType
            sl2.PercentGravel = Me.PercentGravel
            sl2.MC = Me.MC
            sl2.REC = Me.REC
            sl2.RockStrengthModel = Me.RockStrengthModel
            sl2.FRu = Me.FRu
            sl2.GSI = Me.GSI
            sl2.Dhb = Me.Dhb
            sl2.sci = Me.sci
            sl2.mi = Me.mi
            sl2.m_HB = Me.m_HB
            sl2.s_HB = Me.s_HB
            sl2.userDefinedFEMmodel = Me.userDefinedFEMmodel
            sl2.FEMmodel = Me.FEMmodel
            sl2.UnDrainedType = Me.UnDrainedType
            sl2.BondConcreteWalls = Me.BondConcreteWalls
            sl2.pPRES_DRY = Me.pPRES_DRY
            sl2.pPRES_WET = Me.pPRES_WET
            sl2.RFhs = Me.RFhs
            sl2.Go = Me.Go
            sl2.g70 = Me.g70
            sl2.SandCharacter = Me.SandCharacter
            sl2.KnownSoilType = Me.KnownSoilType
            sl2.SoilDescriptionFHWADFLT2 = Me.SoilDescriptionFHWADFLT2
            sl2.SoilPlasticityDescribe = Me.SoilPlasticityDescribe
            sl2.SoilDescriptionFHWADFLT2_FULL = Me.SoilDescriptionFHWADFLT2_FULL
            sl2.SoilDescriptionFHWADFLT2_Secondary = Me.SoilDescriptionFHWADFLT2_Secondary
            sl2.USCS_Code = Me.USCS_Code
            sl2.ASTMcode = Me.ASTMcode
        End Sub

        Public Sub SetNextDBIDNegative()
            ' Only a soil still holding -1 gets a new number. Any other ID, positive or negative,
            ' is left unchanged. The counter is shared by all soils and only counts down here, so
            ' each call hands out a lower number than the one before.
            If DatabaseID = -1 Then
                NextSoilCounter -= 1
                DatabaseID = NextSoilCounter
            End If
        End Sub

        Public Shared Sub RedimPreserve(ByRef s As List(Of Soil), ByRef n As Integer)
            'this is a fundtion to make redimensioning the array of pile types slightly faster since I don't have to loop through multiple spaces
            '   everytime I want to remove just one pile type or if I'd like to add multiple piles at one
            Dim i As Integer
            i = s.Count - 1
            ' n is the last index wanted, not a count. With 5 soils (i = 4) and n = 2, indexes 4
            ' and 3 are removed, leaving 3 soils. n = -1 empties the list. s must not be Nothing.
            If i > n Then
                'the array is being sized DOWN (therfore remove the last items in the array)
                For j As Integer = i To n + 1 Step -1
                    s.RemoveAt(j)
                Next j
            ElseIf i < n Then
                'the array is being sized UP (therfore add more new items)
                For j As Integer = i + 1 To n Step 1
                    ' New entries are default Soil objects, not copies of existing ones.
                    s.Add(New Soil)
                Next j
            End If
        End Sub

        Public Sub CopyTo(ByRef S As Soil, Optional CopyDatabaseIDS As Boolean = False)
            If S Is Nothing Then S = New Soil
            ' The caller's variable is reassigned to what Clone returns, so the object passed in
            ' is not written to and other references to it keep their old values. The Soil created
            ' on the line above is discarded.
            S = Clone(CopyDatabaseIDS)
        End Sub

        Public Shared Sub CopyArray(ByRef s1 As List(Of Soil), ByRef S2 As List(Of Soil))
            Dim n1 As Integer
            Dim i As Integer

            n1 = s1.Count - 1

            If S2 Is Nothing Then S2 = New List(Of Soil)
            ' Whatever S2 held is dropped first. s1 and S2 must be different lists, and s1 must
            ' hold no Nothing entries, since every entry is cloned.
            S2.Clear()
            'loop over all lines in s1
            For i = 0 To n1
                ' False is passed for the same flag that CopyTo forwards as CopyDatabaseIDS.
                S2.Add(s1(i).Clone(False))
            Next i
        End Sub

        Public Function MatchesSoil(ByRef S As Soil) As Boolean
            ' Because S is ByRef, a Nothing argument leaves the caller's variable pointing at a
            ' new default Soil, and this soil is then compared against those defaults.
            If S Is Nothing Then S = New Soil
            ' Every field is tested with exact equality, so Double values that differ only by
            ' rounding, for example after a unit conversion, make the soils differ. Fields not
            ' tested below do not affect the result: DatabaseID, ProjectID, USCS_Code, ASTMcode,
            ' RockType, RockQuality, the joint values, MC, REC and the FHWA description codes.
            If S.Name <> Me.Name Then Return False
            If S.Description <> Me.Description Then Return False
            If S.SoilType <> Me.SoilType Then Return False
            If S.FR <> Me.FR Then Return False
            If S.FRu <> Me.FRu Then Return False
            If S.yAngle <> Me.yAngle Then Return False
            If S.c <> Me.c Then Return False
            If S.Su <> Me.Su Then Return False
            If S.gt <> Me.gt Then Return False
            If S.gd <> Me.gd Then Return False
            If S.UseInVariation <> Me.UseInVariation Then Return False
            ' Color equality also compares how the Color was made, so a named color such as
            ' LightSalmon and a color built from the same ARGB value count as different.
            If S.Color <> Me.Color Then Return False
            If S.Kx <> Me.Kx Then Return False
            If S.Kz <> Me.Kz Then Return False
            If S.Model <> Me.Model Then Return False
            If S.userDefinedFEMmodel <> Me.userDefinedFEMmodel Then Return False
            If S.FEMmodel <> Me.FEMmodel Then Return False
            If S.IsDrained <> Me.IsDrained Then Return False
            If S.IsUndrained <> Me.IsUndrained Then Return False
            If S.UnDrainedType <> Me.UnDrainedType Then Return False
            If S.E <> Me.E Then Return False
            If S.Eu <> Me.Eu Then Return False
            If S.m <> Me.m Then Return False
            If S.v <> Me.v Then Return False
            If S.vur <> Me.vur Then Return False
            If S.Pref <> Me.Pref Then Return False
            If S.Eoed <> Me.Eoed Then Return False
            If S.Cv <> Me.Cv Then Return False
            If S.Ch <> Me.Ch Then Return False
            If S.Cc <> Me.Cc Then Return False
            If S.Cr <> Me.Cr Then Return False
            If S.e0 <> Me.e0 Then Return False
            If S.RFhs <> Me.RFhs Then Return False
            If S.GSI <> Me.GSI Then Return False
            If S.Dhb <> Me.Dhb Then Return False
            If S.sci <> Me.sci Then Return False
            If S.mi <> Me.mi Then Return False
            If S.kReese <> Me.kReese Then Return False
            If S.e50 <> Me.e50 Then Return False
            If S.f <> Me.f Then Return False
            If S.SpringType <> Me.SpringType Then Return False
            If S.nOCR <> Me.nOCR Then Return False
            If S.KoNC <> Me.KoNC Then Return False
            If S.KaCV <> Me.KaCV Then Return False
            If S.KpCV <> Me.KpCV Then Return False
            If S.KaP <> Me.KaP Then Return False
            If S.KpP <> Me.KpP Then Return False
            If S.Kwu <> Me.Kwu Then Return False
            If S.rEur <> Me.rEur Then Return False
            If S.SimpleClayType <> Me.SimpleClayType Then Return False
            If S.Coefv <> Me.Coefv Then Return False
            If S.Coefh <> Me.Coefh Then Return False
            If S.Pa <> Me.Pa Then Return False
            If S.rkur <> Me.rkur Then Return False
            If S.nSPT <> Me.nSPT Then Return False
            If S.qC <> Me.qC Then Return False
            If S.qS <> Me.qS Then Return False
            If S.qNK <> Me.qNK Then Return False
            If S.MinSh <> Me.MinSh Then Return False
            If S.MinK <> Me.MinK Then Return False
            If S.STD_Fr <> Me.STD_Fr Then Return False
            If S.STD_c <> Me.STD_c Then Return False
            If S.STD_Su <> Me.STD_Su Then Return False
            If S.STD_E <> Me.STD_E Then Return False
            If S.STD_mE <> Me.STD_mE Then Return False
            If S.STD_K <> Me.STD_K Then Return False
            If S.STD_Rur <> Me.STD_Rur Then Return False
            If S.LIMmD_Fr <> Me.LIMmD_Fr Then Return False
            If S.LIMmU_Fr <> Me.LIMmU_Fr Then Return False
            If S.LIMmD_c <> Me.LIMmD_c Then Return False
            If S.LIMmU_c <> Me.LIMmU_c Then Return False
            If S.LIMmD_Su <> Me.LIMmD_Su Then Return False
            If S.LIMmU_Su <> Me.LIMmU_Su Then Return False
            If S.LIMmD_E <> Me.LIMmD_E Then Return False
            If S.LIMmU_E <> Me.LIMmU_E Then Return False
            If S.LIMmD_K <> Me.LIMmD_K Then Return False
            If S.LIMmU_K <> Me.LIMmU_K Then Return False
            If S.LIMmD_mE <> Me.LIMmD_mE Then Return False
            If S.LIMmU_mE <> Me.LIMmU_mE Then Return False
            If S.LIMmL_Rur <> Me.LIMmL_Rur Then Return False
            If S.LIMmD_Rur <> Me.LIMmD_Rur Then Return False
            If S.LIMmU_Rur <> Me.LIMmU_Rur Then Return False
            If S.VAR_FR <> Me.VAR_FR Then Return False
            If S.VAR_C <> Me.VAR_C Then Return False
            If S.VAR_Su <> Me.VAR_Su Then Return False
            If S.VAR_E <> Me.VAR_E Then Return False
            If S.VAR_K <> Me.VAR_K Then Return False
            If S.VAR_mE <> Me.VAR_mE Then Return False
            If S.VAR_Rur <> Me.VAR_Rur Then Return False
            If S.Use_Percentages <> Me.Use_Percentages Then Return False
            If S.Bond <> Me.Bond Then Return False
            If S.UseParatieResistance <> UseParatieResistance Then Return False
            If S.N60 <> Me.N60 Then Return False
            If S.D50 <> Me.D50 Then Return False
            If S.DR <> Me.DR Then Return False
            If S.SVeff <> Me.SVeff Then Return False
            If S.SVtot <> Me.SVtot Then Return False
            If S.PIindex <> Me.PIindex Then Return False
            If S.FRcv <> Me.FRcv Then Return False
            If S.FRpeak <> Me.FRpeak Then Return False
            If S.OCR <> Me.OCR Then Return False
            If S.nHammer <> Me.nHammer Then Return False
            If S.PL <> Me.PL Then Return False
            If S.Ks_Nails <> Me.Ks_Nails Then Return False
            If S.BondNails <> Me.BondNails Then Return False
            If S.D10 <> Me.D10 Then Return False
            If S.D30 <> Me.D30 Then Return False
            If S.D60 <> Me.D60 Then Return False
            If S.Cu <> Me.Cu Then Return False
            If S.Ccc <> Me.Ccc Then Return False
            If S.eVoid <> Me.eVoid Then Return False
            If S.gSolids <> Me.gSolids Then Return False
            If S.LLlimit <> Me.LLlimit Then Return False
            If S.PLlimit <> Me.PLlimit Then Return False

            If S.BondConcreteWalls <> Me.BondConcreteWalls Then Return False
            If S.pPRES_DRY <> Me.pPRES_DRY Then Return False
            If S.pPRES_WET <> Me.pPRES_WET Then Return False

            If S.UseClaySVEslope <> Me.UseClaySVEslope Then Return False
            If S.SuStart <> Me.SuStart Then Return False
            If S.fClaySVEslope <> Me.fClaySVEslope Then Return False

            If S.Go <> Me.Go Then Return False
            If S.g70 <> Me.g70 Then Return False
            If S.PYmodel <> Me.PYmodel Then Return False
            If S.PercentFines <> Me.PercentFines Then Return False
            If S.WellGradedPercent <> Me.WellGradedPercent Then Return False
            If S.RatioErock_Side <> Me.RatioErock_Side Then Return False

            If S.RockQu <> Me.RockQu Then Return False
            If S.RQD <> Me.RQD Then Return False
            If S.Rock_JointsOpen <> Me.Rock_JointsOpen Then Return False
            If S.UseStrainSoftening <> Me.UseStrainSoftening Then Return False
            If S.RatioResidualReduce <> Me.RatioResidualReduce Then Return False
            If S.ePeak <> Me.ePeak Then Return False
            If S.eResidual <> Me.eResidual Then Return False

            If S.qBearingULT <> Me.qBearingULT Then Return False
            If S.eRF <> Me.eRF Then Return False
            If S.rF <> Me.rF Then Return False
            If S.Krm <> Me.Krm Then Return False

            If S.SandCharacter <> Me.SandCharacter Then Return False
            If S.KnownSoilType <> Me.KnownSoilType Then Return False

            If S.RockStrengthModel <> Me.RockStrengthModel Then Return False
            If S.m_HB <> Me.m_HB Then Return False
            If S.s_HB <> Me.s_HB Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Fills the soil with relief-prism defaults written in the units of UnitConvert(0), then
        ''' converts them for the project's unit system. Fields not assigned here, such as Su, Eu,
        ''' RockQu and the STD_, LIM and VAR_ values, keep whatever they held.
        ''' </summary>
        Public Sub SetDefaultReliefSoil(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            SoilType = 3 ' medium clay
            Name = "RF" 'defined by tradition (relief)
            Description = "Relief prism soil"
            c = 0.0
            FR = 40.0
            yAngle = 0.0 'reasonable angle for alluvium ...in degrees
            gt = 120.0
            gd = 120.0
            ' UseInVariation is set again to True further down, and that later value is the one
            ' kept.
            UseInVariation = False
            Color = Color.LightSalmon
            Kx = 0.1
            Kz = 0.1
            Model = 0 ' uses E and v
            IsDrained = True
            IsUndrained = False
            E = 900.0
            m = 0.4
            v = 0.35
            vur = 0.2
            Pref = 2.0
            Eoed = 300.0
            Cv = 100.0
            Ch = 300.0
            Cc = 0.5
            Cr = 0.05
            e0 = 0.5
            kReese = 30.0
            e50 = 0.0
            f = 20.0
            Bond = 20.0
            OCR = 1.0
            ' FR and yAngle must be set before these lines. With yAngle = 0 the CV coefficients
            ' equal the parallel Rankine ones.
            KaP = Rankine_Ka(FR)
            KpP = Rankine_Kp(FR)
            KaCV = Rankine_Ka(FR - yAngle)
            KpCV = Rankine_Kp(FR - yAngle)
            Coefh = 0.5 '(this is the Coulomb, but... AASHTO uses 0.66  AASHTO 2012 Section 11.10.4.1b
            Coefv = 0.5 '(this is the Coulomb, but... AASHTO uses 1/3 AASHTO 2012 Section 11.10.4.1b
            ' Kwu, and Ks_Nails further down, take f = 20 and must come after it.
            Kwu = f
            nOCR = 0.5
            ' This is Jaky's at-rest coefficient with FR in degrees. FR = 40 gives 1 - sin(40°) =
            ' 1 - 0.643 = 0.357.
            KoNC = 1.0 - Math.Sin(FR * Math.PI / 180.0)
            UseInVariation = True
            qNK = 15 'cone factor  Lunne 1997 p. 210 ... clay
            nSPT = 0 'NO DEFAULT SO FAR
            qS = -1 'NO DEFAULT SO FAR
            qC = -1 'NO DEFAULT SO FAR
            MinK = 0
            MinSh = 0
            UseParatieResistance = False
            FRcv = FR
            FRpeak = FR
            SVeff = -1
            SVtot = -1
            PIindex = -1
            N60 = -1
            nHammer = 65
            PL = -1
            Ks_Nails = f
            SimpleClayType = 0 'Not used in this cass
            ' Derived from Bond = 20, giving 13.33, so Bond must be set first.
            BondNails = Bond / 1.5
            D10 = -1
            D30 = -1
            D60 = -1
            Cu = 4.0
            Ccc = -1
            eVoid = -1
            gSolids = 2.7
            LLlimit = -1
            PLlimit = -1
            pPRES_DRY = 0.026
            pPRES_WET = 0.014
            rEur = 3.0
            rkur = 3.0
            UseClaySVEslope = False
            fClaySVEslope = 0
            SuStart = 0
            ' Computed from E and v above, so it must follow them: 4 * 900 / (2 * 1.35) = 1333.3.
            Go = 4.0 * E / (2.0 * (1.0 + v))
            g70 = 0.0005

            ' UnitSystem is one-based here. System 1 selects UnitConvert(0), the same set the
            ' literals above are written in, so only higher systems go through the conversion.
            If MyI.UnitSystem > 1 Then
                ' gt and gd are assigned again after ModifyUnits_Soil, so the soil does not end up
                ' with these values.
                gt = 19.0 * 224.809 / 35.0
                gd = 18.0 * 224.809 / 35.0
                ' This local c is the unit converter and hides the cohesion field c until End If,
                ' so an assignment to c inside this block would not change the soil's cohesion.
                Dim c As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                ModifyUnits_Soil(Me, c, True)
                ' These lines set the final unit weights. They replace both the values assigned
                ' before ModifyUnits_Soil and whatever the conversion left in gt and gd. With
                ' UnitSystem 2 the ratio of g values is 1, giving gt = 19.0 and gd = 18.5.
                gt = 19.0 * UnitConvert(1).Gravity / UnitConvert(MyI.UnitSystem - 1).Gravity
                gd = 18.5 * UnitConvert(1).Gravity / UnitConvert(MyI.UnitSystem - 1).Gravity
            End If

            'AASHTO 2012 Table C3.11.4-1 Back of the envelope values coefficient of lateral earth pressure
            ' Taylor, D. W. (1948). "Foundation Engineering Soil Mechanics", John Wiley and Sons, NY.
            ' Sound structured natural clay granular soil modulus of subgrade reaction (lb/in^3)
            ' ...soft dry preconsolidated to 4%...................................100 to 230 
            ' ...stiff dry precastoed to 8%.......................................230 to 290 
            ' ...very stiff preconsolidated to 10%....................................290 to 575
            '   
            ' Medium to dense sand.....................................................40 to 110 
            ' Medium to dense sand-silt..................................................60 to 180 
            ' Loose sand and loose sand-silt.............................................10 to 40 
            ' Compacted sand..........................................................25 to 150

            ' for clay the evLOWER bound should be used for desigN As AASHTO recommends 
            ' for SAND STYLE evUPPER bound be used for design as AASHTO recommends
        End Sub

        ''' <summary>
        ''' Same layout and order rules as the relief soil, with denser values. Fields not assigned
        ''' here keep whatever they held.
        ''' </summary>
        Public Sub SetDefaultDenseBaseSoil(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            SoilType = 3 ' medium clay
            Name = "GR"
            Description = "Dense Base Soil"
            c = 0.0
            FR = 42.5
            yAngle = 0.0 'reasonable angle for alluvium ...in degrees
            gt = 135.0
            gd = 125.0
            UseInVariation = False
            Color = Color.BurlyWood
            Kx = 0.1
            Kz = 0.1
            Model = 0 ' uses E and v
            IsDrained = True
            IsUndrained = False
            E = 1200.0
            m = 0.35
            v = 0.35
            vur = 0.2
            Pref = 2.0
            Eoed = 300.0
            Cv = 100.0
            Ch = 300.0
            Cc = 0.5
            Cr = 0.05
            e0 = 0.5
            kReese = 30.0
            e50 = 0.0
            f = 20.0
            Bond = 20.0
            OCR = 1.0
            KaP = Rankine_Ka(FR)
            KpP = Rankine_Kp(FR)
            KaCV = Rankine_Ka(FR - yAngle)
            KpCV = Rankine_Kp(FR - yAngle)
            Coefh = 0.5 '(this is the Coulomb, but... AASHTO uses 0.66  AASHTO 2012 Section 11.10.4.1b
            Coefv = 0.5 '(this is the Coulomb, but... AASHTO uses 1/3 AASHTO 2012 Section 11.10.4.1b
            Kwu = f
            nOCR = 0.5
            ' FR = 42.5 gives 1 - sin(42.5°) = 1 - 0.676 = 0.324.
            KoNC = 1.0 - Math.Sin(FR * Math.PI / 180.0)
            ' This later value replaces the False set above.
            UseInVariation = True
            qNK = 15 'cone factor  Lunne 1997 p. 210 ... clay
            nSPT = 0 'NO DEFAULT SO FAR
            qS = -1 'NO DEFAULT SO FAR
            qC = -1 'NO DEFAULT SO FAR
            MinK = 0
            MinSh = 0
            UseParatieResistance = False
            FRcv = FR
            FRpeak = FR
            SVeff = -1
            SVtot = -1
            PIindex = -1
            N60 = -1
            nHammer = 65
            PL = -1
            Ks_Nails = f
            SimpleClayType = 0 'Not used in this cass
            ' Bond = 20 gives 13.33.
            BondNails = Bond / 1.5
            D10 = -1
            D30 = -1
            D60 = -1
            Cu = 4.0
            Ccc = -1
            eVoid = -1
            gSolids = 2.7
            LLlimit = -1
            PLlimit = -1
            pPRES_DRY = 0.026
            pPRES_WET = 0.014
            rEur = 3.0
            rkur = 3.0
            UseClaySVEslope = False
            fClaySVEslope = 0
            SuStart = 0
            ' 4 * 1200 / (2 * 1.35) = 1777.8, taken from E and v above.
            Go = 4.0 * E / (2.0 * (1.0 + v))
            g70 = 0.0005

            If MyI.UnitSystem > 1 Then
                gt = 21.0 * 224.809 / 35.0
                gd = 20.0 * 224.809 / 35.0
                ' As in the relief soil, this local c hides the cohesion field c until End If.
                Dim c As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                ModifyUnits_Soil(Me, c, True)
                ' With UnitSystem 2 the g ratio is 1, giving gt = 21.0 and gd = 20.0. These
                ' replace the values set before and during the conversion.
                gt = 21.0 * UnitConvert(1).Gravity / UnitConvert(MyI.UnitSystem - 1).Gravity
                gd = 20.0 * UnitConvert(1).Gravity / UnitConvert(MyI.UnitSystem - 1).Gravity
            End If

        End Sub

        ''' <summary>
        ''' Same layout and order rules as the relief soil, with granular backfill values. Fields
        ''' not assigned here keep whatever they held.
        ''' </summary>
        Public Sub SetDefaultMSEbackFillSoil(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'sets default MSE backfill soil for MSE walls
            SoilType = 0 ' Granular backfill soil
            Name = "BF" 'defined by tradition (relief)
            Description = "Backfill structural"
            c = 0.0
            FR = 34.0
            yAngle = 0.0 'reasonable angle for alluvium ...in degrees
            gt = 125.0
            gd = 125.0
            UseInVariation = False
            Color = Color.LightSalmon
            Kx = 0.1
            Kz = 0.1
            Model = 0 ' uses E and v
            IsDrained = True
            IsUndrained = False
            E = 600.0
            m = 0.4
            v = 0.35
            vur = 0.2
            Pref = 2.0
            Eoed = 300.0
            Cv = 100.0
            Ch = 300.0
            Cc = 0.5
            Cr = 0.05
            e0 = 0.5
            kReese = 30.0
            e50 = 0.0
            f = 20.0
            Bond = 20.0
            OCR = 1.0
            KaP = Rankine_Ka(FR)
            KpP = Rankine_Kp(FR)
            KaCV = Rankine_Ka(FR - yAngle)
            KpCV = Rankine_Kp(FR - yAngle)
            Coefh = 0.5 '(this is the Coulomb, but... AASHTO uses 0.66  AASHTO 2012 Section 11.10.4.1b
            Coefv = 0.5 '(this is the Coulomb, but... AASHTO uses 1/3 AASHTO 2012 Section 11.10.4.1b
            Kwu = f
            nOCR = 0.5
            ' FR = 34 gives 1 - sin(34°) = 1 - 0.559 = 0.441.
            KoNC = 1.0 - Math.Sin(FR * Math.PI / 180.0)
            ' This later value replaces the False set above.
            UseInVariation = True
            qNK = 15 'cone factor  Lunne 1997 p. 210 ... clay
            nSPT = 0 'NO DEFAULT SO FAR
            qS = -1 'NO DEFAULT SO FAR
            qC = -1 'NO DEFAULT SO FAR
            MinK = 0
            MinSh = 0
            UseParatieResistance = False
            FRcv = FR
            FRpeak = FR
            SVeff = -1
            SVtot = -1
            PIindex = -1
            N60 = -1
            nHammer = 65
            PL = -1
            Ks_Nails = f
            SimpleClayType = 0 'Not used in this cass
            ' Bond = 20 gives 13.33.
            BondNails = Bond / 1.5
            D10 = -1
            D30 = -1
            D60 = -1
            Cu = 4.0
            Ccc = -1
            eVoid = -1
            gSolids = 2.7
            LLlimit = -1
            PLlimit = -1
            pPRES_DRY = 0.026
            pPRES_WET = 0.014
            rEur = 3.0
            rkur = 3.0
            UseClaySVEslope = False
            fClaySVEslope = 0
            SuStart = 0
            ' 4 * 600 / (2 * 1.35) = 888.9, taken from E and v above.
            Go = 4.0 * E / (2.0 * (1.0 + v))
            g70 = 0.0005

            If MyI.UnitSystem > 1 Then
                gt = 19.0 * 224.809 / 35.0
                gd = 18.0 * 224.809 / 35.0
                ' As in the relief soil, this local c hides the cohesion field c until End If.
                Dim c As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                ModifyUnits_Soil(Me, c, True)
                ' With UnitSystem 2 the g ratio is 1, giving gt = 19.0 and gd = 18.5. These
                ' replace the values set before and during the conversion.
                gt = 19.0 * UnitConvert(1).Gravity / UnitConvert(MyI.UnitSystem - 1).Gravity
                gd = 18.5 * UnitConvert(1).Gravity / UnitConvert(MyI.UnitSystem - 1).Gravity
            End If

        End Sub

        Public Shared Sub WriteXMLarray(ByRef w As XmlWriter, ByRef GENNAME As String, ByRef S As List(Of Soil))
            Dim i As Integer
            Dim n As Integer = -1

            w.WriteStartElement(GENNAME) 'starts the file
            w.WriteAttributeString("ID", "array")

            'get the total number of soils
            If Not S Is Nothing Then n = S.Count - 1
            ' nSoils holds the last index, not the count. Three soils write 2, and a Nothing list
            ' writes -1 with no soil elements, so a reader must add one to get the count.
            w.WriteElementString("nSoils", n)
            'save all of the soils in the array
            For i = 0 To n
                ' A Nothing entry is replaced in the caller's list by a default soil before it is
                ' written, so writing can change the list.
                If S(i) Is Nothing Then S(i) = New Soil
                ' The index is passed on, so each soil is written with its position in the list.
                S(i).WriteToXML(w, i)
            Next i

            ' This closes the GENNAME element opened at the top. Every write between the two must
            ' stay inside it.
            w.WriteEndElement() 'ends the SOIL1
        End Sub

    End Class 'end Class Soil
End Module
