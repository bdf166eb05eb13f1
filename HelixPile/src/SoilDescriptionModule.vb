''' <summary>
''' Processing of lithology descriptions and configuration of soil properties
''' </summary>
Module SoilDescriptionModule
    ' the codes the soil records hold (soil type, strength model, p-y model as MODsoils names them,
    ' rock type as EarthPressure_Rock_Properties names them, sand grain shape)
    Public Enum ClassificationType
        ''' <summary>
        ''' ClassificationType numbers are what SoilType holds and what the factory's sval argument
        ''' is compared with. A value of 0 (Sand) is tested first and forces sand whatever the
        ''' description says.
        ''' </summary>
        Sand = 0
        Clay = 1
        Silt = 2
        Gravel = 3
        ''' <summary>
        ''' In this factory VeryStiffClay is never chosen by classification. It is assigned only
        ''' when the weathering modifiers downgrade a rock layer described as highly weathered or
        ''' highly altered.
        ''' </summary>
        VeryStiffClay = 4
        rock = 5
    End Enum
    ''' <summary>
    ''' Rock layers get Cylindrical. Every other classified layer, including highly weathered rock,
    ''' is set to Undrained in this factory.
    ''' </summary>
    Public Enum ShearStrengthModel
        Cylindrical = 0
        Undrained = 1
    End Enum
    ''' <summary>
    ''' The values are not contiguous: there is no 0 and no 4. Code that indexes or loops over these
    ''' numbers must not assume a dense range.
    ''' </summary>
    Public Enum PYModelType
        Sand = 1
        Silt = 2
        StiffClay = 3
        Rock = 5
        SoftClay = 6
    End Enum
    Public Enum RockClassificationType
        ''' <summary>
        ''' Two names share the value 3, so a stored RockExactType of 3 cannot tell which of the two
        ''' branches set it.
        ''' </summary>
        UpperCretaceousChalk = 3
        CretaceousSenonian = 3
        Clay = 4
        ''' <summary>
        ''' Querciolo and Calcarenite also share one value (8), so once stored they are
        ''' indistinguishable.
        ''' </summary>
        Querciolo = 8
        Calcarenite = 8
        Mudstone = 11
        CarbonateCrystallineSchist = 15
    End Enum
    ''' <summary>
    ''' SandCharacter is assigned only in the sand setter's grain-shape branch. Descriptions with no
    ''' recognised grain shape leave it untouched here.
    ''' </summary>
    Public Enum SandCharacterType
        Rounded = 0
        Subangular = 1
        Angular = 2
    End Enum
    ''' <summary>
    ''' Every member is Shared and the class keeps no fields. Each public call builds a new
    ''' SoilLayer2 and passes it through the private stages, so results never share state.
    ''' </summary>
    Public Class SoilFactory

        ''' <summary>
        ''' Creates a complete soil object from a dataset-style lithology description
        ''' </summary>
        ''' <param name="lithologyDescription">The dataset lithology description</param>
        ''' <param name="defaultSVeff">Default effective stress (will be overridden)</param>
        ''' <param name="defaultSVtot">Default total stress (will be overridden)</param>
        ''' <returns>Configured soil object</returns>
        Public Shared Function CreateSoilFromDatasetDescription(lithologyDescription As String,
                                                            Optional defaultSVeff As Double = 5.0,
                                                            Optional defaultSVtot As Double = 3.0,
                                                            Optional sval As Integer = -1) As EarthPressure.SoilLayer2
            ' Classification and modifiers see only this lowercased, trimmed copy; Name and
            ' Description keep the caller's text. A Nothing description throws here, before any
            ' soil is built.
            Dim desc = lithologyDescription.ToLower.Trim
            Dim soil As New EarthPressure.SoilLayer2(False)

            ' Set basic description
            soil.Name = TruncateDescription(lithologyDescription, BinaryResources.GetInt(54))
            ' Description keeps the full original text. The Name assigned just above is shortened
            ' by TruncateDescription to a length read from BinaryResources.
            soil.Description = lithologyDescription

            ' Initialize with default properties
            InitializeDefaultProperties(soil, defaultSVeff, defaultSVtot)

            ' Analyze the description and classify the soil
            ClassifyFromDatasetDescriptions(soil, desc, sval)

            'Read qualifiers/modifiers from the description
            ApplyDatasetModifiers(soil, desc)

            ' Finalize must run after all modifiers. It recomputes Ko, fills zero defaults,
            ' applies minimum values and sets the colour, so running it earlier would let later
            ' multipliers push values below those minimums.
            FinalizeProperties(soil)

            ' Each stage overwrites what the earlier ones set: defaults, then the per-type setter,
            ' then the qualifier modifiers, then finalization. The returned layer reflects the
            ' last writer for every property.
            Return soil
        End Function

#Region "Default Property Initialization"

        ''' <summary>
        ''' Initialize a soil with default properties, plus any other required properties set to arbitrary values
        ''' </summary>
        ''' <param name="SOIL"></param>
        ''' <param name="defaultSVeff"></param>
        ''' <param name="defaultSVtot"></param>
        Private Shared Sub InitializeDefaultProperties(ByRef SOIL As EarthPressure.SoilLayer2, defaultSVeff As Double, defaultSVtot As Double)
            ' These resource-backed defaults apply to every layer. The per-type setters later
            ' overwrite many of them, for example FrictionAngle and Model.
            SOIL.Pref = BinaryResources.GetDouble(88)
            SOIL.EurRatio = BinaryResources.GetDouble(43)
            SOIL.PoissonRatio = BinaryResources.GetDouble(5)
            SOIL.ModulusExponent = BinaryResources.GetDouble(17)
            SOIL.nHammer = BinaryResources.GetDouble(89)
            ' OCR starts at 1. Only the clay setter, a few clay consistency branches, the
            ' soft-soil rule and the fissured rule move it.
            SOIL.OCR = 1
            ' Undrained is the starting model. Only the rock setter switches to Cylindrical.
            SOIL.Model = ShearStrengthModel.Undrained
            SOIL.FrictionAngle = BinaryResources.GetDouble(367)
            ' Ko here uses 1 - sin(phi) on the default angle; for example, phi = 30 gives 1 - 0.5
            ' = 0.5. FinalizeProperties recomputes it from the final angle, so this value is
            ' provisional.
            SOIL.KoNormallyConsolidated = 1 - Math.Sin(RAD(SOIL.FrictionAngle))
            SOIL.NormalisedOcr = BinaryResources.GetDouble(17)
            SOIL.RQD = BinaryResources.GetDouble(87)
            SOIL.kReese = BinaryResources.GetDouble(1695)
            SOIL.e50 = BinaryResources.GetDouble(456)
            SOIL.Krm = BinaryResources.GetDouble(817)
            ' Every factory-built layer is flagged for use in variation; nothing in this file
            ' clears the flag.
            SOIL.UseInVariation = True

            'Create quasi-realistic values for sig'v using soil's unit weight:
            Dim StartDepth = defaultSVeff + BinaryResources.GetDouble(101)
            ' StartDepth is the defaultSVeff argument used as a depth plus a fixed resource
            ' offset. Total stress is that depth times a resource factor, the same entry the sand
            ' setter uses as UnitWeightTotal.
            Dim defSVTot = BinaryResources.GetDouble(318) * StartDepth
            ' defaultSVtot acts as the water-table depth. Only the depth below it is multiplied by
            ' the resource factor and subtracted. For example, StartDepth 6 and defaultSVtot 3
            ' subtract the factor times 3, while StartDepth 2 subtracts nothing, so SVeff equals
            ' SVtot.
            Dim defSVeff = defSVTot - BinaryResources.GetDouble(85) * Math.Max(0, StartDepth - defaultSVtot)

            ' Both stresses are fixed before classification, so they do not follow the unit weight
            ' the soil type later receives.
            SOIL.SVeff = defSVeff
            SOIL.SVtot = defSVTot
        End Sub

#End Region

#Region "Soil Classification"

        ''' <summary>
        ''' Classifies soil type and sets basic properties based on description
        ''' </summary>
        ''' <param name="descr">lowercase description</param>
        Private Shared Sub ClassifyFromDatasetDescriptions(ByRef SOIL As EarthPressure.SoilLayer2, descr As String, Optional sval As Integer = -1)

            ' Classify soil type and set basic properties
            If sval = 0 Then
                ' An sval of 0 bypasses every text test and forces sand. The other branches
                ' combine a text test with an sval check.
                SetSandPropertiesFromDataset(SOIL, descr)
            ElseIf IsRockFromDataset(descr) Or sval = ClassificationType.rock Then
                ' The tests run in a fixed order: rock, clay, gravel, silt, then sand by default.
                ' A description matching several lists takes the first, so rock words outrank clay
                ' words. VB's Or evaluates both sides, so the text test always runs.
                SetRockPropertiesFromDataset(SOIL, descr)
            ElseIf IsClayFromDataset(descr) Or sval = ClassificationType.Clay Then
                SetClayPropertiesFromDataset(SOIL, descr)
            ElseIf IsGravelFromDataset(descr) Or sval = ClassificationType.Sand Then
                SetGravelPropertiesFromDataset(SOIL, descr)
            ElseIf IsSiltFromDataset(descr) Or sval = ClassificationType.Silt Then
                ' Silt is the last explicit test. Text matching none of the detectors, with sval
                ' -1, ends up as sand.
                SetSiltPropertiesFromDataset(SOIL, descr)
            Else
                ' Default to sand
                SetSandPropertiesFromDataset(SOIL, descr)
            End If

        End Sub

        ''' <summary>
        ''' Rock soil indicators from description
        ''' </summary>
        ''' <param name="description"></param>
        ''' <returns></returns>
        Private Shared Function IsRockFromDataset(description As String) As Boolean
            ' Matching is by plain substring. Patterns with a leading space cannot match at the
            ' very start of the trimmed description, and " rock" also matches words such as "
            ' rocky".
            Dim rockPatterns As String() = {
            "travertine", "carbonatic pebbly sand overlays", " rock", " petra",
            "travertino", "marmo", "safhat", "ass, ben", " malm", " melm", " fill",
            "fill,", ",fill", ", fill", ", fill,", " roma rocka", " cementitious",
            " m.c.s.", " scm",
             " tical", " tufo", " ptp", " jonika", " jonikum", " colcarenite",
              "biocalcarenite", " dcrt", " dcz", " tf ", " stf", " m.c.m.", " mcm"
            }
            ' This check lowercases again, so it fires for calcarenite in any casing.
            ' "calcarenite" also contains "calcar", which later selects the Calcarenite rock
            ' branch.
            If description.ToLower.Contains("calcarenite") Then
                Return True
            End If
            ' ContainsAnyPattern compares ordinally and case-sensitively, so these lowercase
            ' patterns rely on the caller having lowercased the text.
            Return ContainsAnyPattern(description, rockPatterns)
        End Function

        ''' <summary>
        ''' Clay soil indicators from description
        ''' </summary>
        ''' <param name="description"></param>
        ''' <returns></returns>
        Private Shared Function IsClayFromDataset(description As String) As Boolean
            ' Generic words such as "clay", "grigia" and "consistente" make this list broad. The
            ' rock test runs earlier, though, so a description with rock words never reaches it.
            Dim clayPatterns As String() = {
            "riser, grigia", "risen", "top soil", "clay", "argilla", "grigia", "argilleso",
            "haute compresibilita", "compresibile", "consistente", "medium chalk", "chalk rock",
            "loomy", "argilose", TextDecoder.Decode("", 61848), TextDecoder.Decode("", 58871),
            TextDecoder.Decode("", 60685), TextDecoder.Decode("", 59573), TextDecoder.Decode("", 62235),
            TextDecoder.Decode("", 59966), TextDecoder.Decode("", 59989), TextDecoder.Decode("", 58498)
        }

            ' Special case for clay with overlays
            If (description.Contains("overlays") Or description.Contains("overlys")) And
               (description.Contains("riser") Or
                description.Contains("grigia") Or
                description.Contains("ruser") Or
                description.Contains("consistente")) = False Then
                ' Text containing "overlays" or "overlys" is clay only when none of riser, grigia,
                ' ruser or consistente appears. VB gives '=' priority over And, so the four-way Or
                ' is negated before the And. Otherwise the pattern list decides. The phrase
                ' "carbonatic pebbly sand overlays" never gets here because it is a rock pattern.
                Return True
            End If

            Return ContainsAnyPattern(description, clayPatterns)
        End Function

        ''' <summary>
        ''' Gravel soil indicators from description
        ''' </summary>
        ''' <param name="description"></param>
        ''' <returns></returns>
        Private Shared Function IsGravelFromDataset(description As String) As Boolean
            ' Short codes such as "gh", "gp" and "gw" match inside ordinary words. For example,
            ' any description containing "high" that reaches this test is taken as gravel.
            Dim patterns As String() = {
            "ghiaioso", "white gravel", "blackish gravels", "black gravels", "schutt", "t.v.p.", " tvp", " bd ", " g ", "gw", "gp", "gc",
            "gh", "gms", "boulder", " gravely", "gw-gp", "glacial deposits", "t.v.c.", TextDecoder.Decode("", 60641),
            TextDecoder.Decode("", 60994), TextDecoder.Decode("", 62826), TextDecoder.Decode("", 62605), TextDecoder.Decode("", 59506)
        }
            ' This is reached only when neither the rock nor the clay test matched.
            Return ContainsAnyPattern(description, patterns)
        End Function

        ''' <summary>
        ''' Silt soil indicators from description
        ''' </summary>
        ''' <param name="description"></param>
        ''' <returns></returns>
        Private Shared Function IsSiltFromDataset(description As String) As Boolean
            Dim patterns As String() = {
            "silt ", "limo", "medium molto fine", "medium silty", "argille sabbiose", "agile sabbiose", "m.eo", "eolian",
            TextDecoder.Decode("", 60196), TextDecoder.Decode("", 58831), TextDecoder.Decode("", 61763), TextDecoder.Decode("", 63475)
        }

            ' Special cases for silt
            If description.Contains("silt ") And description.Contains("extremely") = False And description.Contains("fine") = False Then
                ' Returns True only for "silt " (with its trailing space) when neither "extremely"
                ' nor "fine" appears. The space means "silty" does not count.
                Return True
            ElseIf description.Contains("medium molto fine") And description.Contains("low") = False And description.Contains(TextDecoder.Decode("", 58410)) = False Then
                ' The second accepted case is "medium molto fine" without "low" and without a
                ' further decoded token. Anything else returns False.
                Return True
            End If

            Return False
        End Function

#End Region

#Region "Soil Type Determination and Property Setting"

        ''' <summary>
        ''' Sets properties specifically for rock soils from datasets
        ''' </summary>
        Private Shared Sub SetRockPropertiesFromDataset(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Every rock starts from these base values. The branches below override some of them
            ' for recognised rock names, and the first matching substring wins.
            SOIL.SoilType = ClassificationType.rock
            SOIL.Model = ShearStrengthModel.Cylindrical
            SOIL.PYmodel = PYModelType.Rock
            SOIL.FrictionAngle = BinaryResources.GetDouble(316)
            SOIL.Cohesion = BinaryResources.GetDouble(476)
            SOIL.UnitWeightTotal = BinaryResources.GetDouble(1034)
            SOIL.ElasticModulus = BinaryResources.GetDouble(3036)
            SOIL.RockQu = BinaryResources.GetDouble(86)
            ' All three bond values read the same resource entry, so they start equal. Later
            ' modifiers scale only Bond.
            SOIL.Bond = BinaryResources.GetDouble(137)
            SOIL.BondNails = BinaryResources.GetDouble(137)
            SOIL.BondConcreteWalls = BinaryResources.GetDouble(137)
            SOIL.RQD = BinaryResources.GetDouble(98)

            ' Set specific rock cohesion values based on type
            If description.Contains("cret") Then  'Cretaceous / Upper Cretaceous
                ' "cret" is tested first, so a description containing both "cret" and "senoniano"
                ' gets the UpperCretaceousChalk values. This branch keeps the base friction angle.
                SOIL.RockExactType = RockClassificationType.UpperCretaceousChalk
                SOIL.Cohesion = BinaryResources.GetDouble(675)
                SOIL.RockQu = BinaryResources.GetDouble(875)
                SOIL.Bond = BinaryResources.GetDouble(443)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3293)

            ElseIf description.Contains("senoniano") Then 'Senonian
                ' This branch also keeps the base friction angle; only cohesion, strength, bond
                ' and modulus change.
                SOIL.RockExactType = RockClassificationType.CretaceousSenonian
                SOIL.Cohesion = BinaryResources.GetDouble(898)
                SOIL.RockQu = BinaryResources.GetDouble(510)
                SOIL.Bond = BinaryResources.GetDouble(619)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3383)

            ElseIf description.Contains("marne") Then
                ' Marne is stored under the rock code named Clay, and it also resets the friction
                ' angle to the default angle.
                SOIL.RockExactType = RockClassificationType.Clay     'Marne
                SOIL.Cohesion = BinaryResources.GetDouble(674)
                SOIL.RockQu = BinaryResources.GetDouble(675)
                SOIL.Bond = BinaryResources.GetDouble(91)
                SOIL.FrictionAngle = BinaryResources.GetDouble(367)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3276)

            ElseIf description.Contains("querc") Then
                ' "querc" is a prefix, so any word starting with it selects this branch.
                SOIL.RockExactType = RockClassificationType.Querciolo     'Querciolo
                SOIL.Cohesion = BinaryResources.GetDouble(2117)
                SOIL.RockQu = BinaryResources.GetDouble(874)
                SOIL.Bond = BinaryResources.GetDouble(99)
                SOIL.FrictionAngle = BinaryResources.GetDouble(1048)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3332)

            ElseIf description.Contains("calcar") Then
                ' This is reached for calcarenite descriptions unless "cret", "senoniano", "marne"
                ' or "querc" appear earlier in the chain.
                SOIL.RockExactType = RockClassificationType.Calcarenite
                SOIL.Cohesion = BinaryResources.GetDouble(653)
                SOIL.RockQu = BinaryResources.GetDouble(1843)
                SOIL.Bond = BinaryResources.GetDouble(476)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3281)
                SOIL.FrictionAngle = BinaryResources.GetDouble(359)

            ElseIf description.Contains("or") Then
                ' "or" occurs inside many words (for example "porous" or "orange"), so most rock
                ' descriptions not caught above land on the Mudstone values.
                SOIL.RockExactType = RockClassificationType.Mudstone
                SOIL.Cohesion = BinaryResources.GetDouble(1685)
                SOIL.RockQu = BinaryResources.GetDouble(871)
                SOIL.Bond = BinaryResources.GetDouble(674)
                SOIL.ElasticModulus = BinaryResources.GetDouble(2745)
                SOIL.FrictionAngle = BinaryResources.GetDouble(115)

            ElseIf description.Contains("ex ") Or description.Contains(TextDecoder.Decode("", 59765)) Then  'Carbonate crystalline schist
                ' This is reached only if none of the earlier substrings match. It keeps the base
                ' friction angle. Text matching no branch keeps the base rock values.
                SOIL.RockExactType = RockClassificationType.CarbonateCrystallineSchist
                SOIL.Cohesion = BinaryResources.GetDouble(510)
                SOIL.RockQu = BinaryResources.GetDouble(3200)
                SOIL.Bond = BinaryResources.GetDouble(2117)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3384)
            End If

            ' General rock parameters
            SOIL.NormalisedOcr = 1
            ' Ko, peak and constant-volume angles are derived from the angle left by the branch.
            ' NormalisedOcr here is overwritten in FinalizeProperties.
            SOIL.KoNormallyConsolidated = 1 - Math.Sin(RAD(SOIL.FrictionAngle))
            SOIL.FRpeak = SOIL.FrictionAngle
            SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle
        End Sub

#End Region

#Region "Soil Parameter Setting Methods"

        ''' <summary>
        ''' Sets properties specifically for clay soils from datasets
        ''' </summary>
        Private Shared Sub SetClayPropertiesFromDataset(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Clay is the only type whose setter flags the layer undrained and not drained.
            ' FinalizeProperties re-asserts both flags.
            SOIL.SoilType = ClassificationType.Clay
            SOIL.Model = ShearStrengthModel.Undrained
            SOIL.IsUndrained = True
            SOIL.IsDrained = False
            SOIL.PYmodel = PYModelType.SoftClay

            SOIL.FrictionAngle = BinaryResources.GetDouble(288)
            ' Cohesion starts at zero because clay strength is carried by UndrainedShearStrength;
            ' only the dense branch gives clay cohesion.
            SOIL.Cohesion = 0
            SOIL.UndrainedShearStrength = BinaryResources.GetDouble(324)
            SOIL.UnitWeightTotal = BinaryResources.GetDouble(377)
            SOIL.ElasticModulus = BinaryResources.GetDouble(942)
            SOIL.e50 = BinaryResources.GetDouble(456)
            SOIL.ModulusExponent = BinaryResources.GetDouble(155)
            SOIL.OCR = 1

            ' Adjust parameters based on clay type listed in dataset.
            If description.Contains("argilloso") Or description.Contains("Argilloso") Then
                ' The first matching clay branch replaces the base strength, modulus, unit weight
                ' and angle outright. The grigia and riser branches scale instead.
                SOIL.UndrainedShearStrength = BinaryResources.GetDouble(96)
                SOIL.ElasticModulus = BinaryResources.GetDouble(1690)
                SOIL.UnitWeightTotal = BinaryResources.GetDouble(368)
                SOIL.e50 = BinaryResources.GetDouble(434)
                SOIL.FrictionAngle = BinaryResources.GetDouble(97)
            ElseIf description.Contains("haute compressibilit") Or description.Contains(TextDecoder.Decode("", 63399)) Then
                SOIL.UndrainedShearStrength = BinaryResources.GetDouble(288)
                SOIL.ElasticModulus = BinaryResources.GetDouble(1673)
                SOIL.UnitWeightTotal = BinaryResources.GetDouble(487)
                SOIL.e50 = BinaryResources.GetDouble(1043)
                SOIL.FrictionAngle = BinaryResources.GetDouble(1034)
            ElseIf description.Contains("dense") Or description.Contains(TextDecoder.Decode("", 61756)) Then
                ' Only this branch sets a nonzero cohesion and an OCR other than 1. That OCR feeds
                ' Ko_nOCR below and the consistency modifiers' Max checks.
                SOIL.UndrainedShearStrength = BinaryResources.GetDouble(99)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3087)
                SOIL.Cohesion = BinaryResources.GetDouble(96)
                SOIL.FrictionAngle = BinaryResources.GetDouble(316)
                SOIL.UnitWeightTotal = BinaryResources.GetDouble(326)
                SOIL.OCR = BinaryResources.GetDouble(101)
            ElseIf description.Contains("grigia") Then 'Blue clay
                ' Unlike the earlier branches, this one multiplies the base undrained strength and
                ' modulus. "grigia" is tested before "riser", so text with both follows this
                ' branch.
                SOIL.UndrainedShearStrength = SOIL.UndrainedShearStrength * BinaryResources.GetDouble(51) 'Fig. 23 - Undrained shear strength increases with overconsolidation
                SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(102)
                SOIL.PIindex = BinaryResources.GetDouble(87)
                SOIL.e50 = BinaryResources.GetDouble(456)
                SOIL.FrictionAngle = BinaryResources.GetDouble(1034)
            ElseIf description.Contains("riser") Then
                ' Scales the base undrained strength; modulus and angle keep their base values.
                SOIL.UndrainedShearStrength = SOIL.UndrainedShearStrength * BinaryResources.GetDouble(247) 'Stiff cracked clay behviour
                SOIL.PIindex = BinaryResources.GetDouble(288)
                SOIL.e50 = BinaryResources.GetDouble(456)
            End If
            ' Peak and constant-volume angles follow the angle chosen above. FinalizeProperties
            ' later resets the constant-volume angle to the final friction angle.
            SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle
            SOIL.FRpeak = SOIL.FrictionAngle

            ' Ko comes from EarthPressure.Ko_nOCR using this layer and its OCR. FinalizeProperties
            ' replaces it with 1 - sin(phi).
            SOIL.KoNormallyConsolidated = EarthPressure.Ko_nOCR(SOIL, SOIL.OCR)
        End Sub

        ''' <summary>
        ''' Sets properties specifically for gravel soils from datasets
        ''' </summary>
        Private Shared Sub SetGravelPropertiesFromDataset(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Gravel keeps its own SoilType but uses the sand p-y model. Later sand/gravel
            ' modifiers treat the two types alike.
            SOIL.SoilType = ClassificationType.Gravel
            SOIL.Model = ShearStrengthModel.Undrained
            SOIL.PYmodel = PYModelType.Sand

            SOIL.FrictionAngle = BinaryResources.GetDouble(115)
            SOIL.Cohesion = 0
            SOIL.UnitWeightTotal = BinaryResources.GetDouble(97)
            SOIL.ElasticModulus = BinaryResources.GetDouble(2742)
            SOIL.kReese = BinaryResources.GetDouble(3270)
            SOIL.ModulusExponent = BinaryResources.GetDouble(17)


            ' "gh" also matches inside words like "high" or "rough", so those descriptions take
            ' these values.
            If description.Contains("gh") Then  'gh deposits, heterogeneous
                SOIL.Cohesion = BinaryResources.GetDouble(85)
                SOIL.FrictionAngle = BinaryResources.GetDouble(325)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3272)

            ElseIf description.Contains("elcu ") Then
                SOIL.Cohesion = BinaryResources.GetDouble(60)
                SOIL.FrictionAngle = BinaryResources.GetDouble(878)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3385)

            ElseIf description.Contains("ii si") Or description.Contains("ohi") Then
                ' Sets cohesion back to zero, which is already the base value, and replaces angle
                ' and modulus.
                SOIL.Cohesion = 0
                SOIL.FrictionAngle = BinaryResources.GetDouble(3273)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3386)
            End If

            ' Ko and both derived angles are recomputed from whichever friction angle the branch
            ' left.
            SOIL.NormalisedOcr = BinaryResources.GetDouble(17)
            SOIL.KoNormallyConsolidated = 1 - Math.Sin(RAD(SOIL.FrictionAngle))
            SOIL.FRpeak = SOIL.FrictionAngle
            SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle
        End Sub

        ''' <summary>
        ''' Sets properties specifically for silt soils from datasets
        ''' </summary>
        Private Shared Sub SetSiltPropertiesFromDataset(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Silt gets a nonzero starting cohesion, unlike sand and gravel.
            SOIL.SoilType = ClassificationType.Silt
            SOIL.Model = ShearStrengthModel.Undrained
            SOIL.PYmodel = PYModelType.Silt

            SOIL.FrictionAngle = BinaryResources.GetDouble(367)
            SOIL.Cohesion = BinaryResources.GetDouble(60)
            SOIL.UnitWeightTotal = BinaryResources.GetDouble(831)
            SOIL.ElasticModulus = BinaryResources.GetDouble(1691)
            SOIL.kReese = BinaryResources.GetDouble(1673)
            SOIL.ModulusExponent = BinaryResources.GetDouble(2)

            ' Adjust parameters based on silt type
            If description.Contains("limo") Then
                ' "limo" is tested first, so text containing both "limo" and "wet" gets these
                ' values.
                SOIL.Cohesion = BinaryResources.GetDouble(11)
                SOIL.FrictionAngle = BinaryResources.GetDouble(306)
                SOIL.UnitWeightTotal = BinaryResources.GetDouble(96)
                SOIL.ElasticModulus = BinaryResources.GetDouble(1673)
            ElseIf description.Contains("wet") Then
                ' Only angle and modulus change; cohesion and unit weight keep the silt base
                ' values.
                SOIL.FrictionAngle = BinaryResources.GetDouble(1048)
                SOIL.ElasticModulus = BinaryResources.GetDouble(949)
            ElseIf description.Contains("altered condition,") Then
                ' This needs the trailing comma as written, so "altered condition" without a comma
                ' does not match.
                SOIL.Cohesion = BinaryResources.GetDouble(93)
                SOIL.FrictionAngle = BinaryResources.GetDouble(1048)
                SOIL.ElasticModulus = BinaryResources.GetDouble(1612)
            End If

            SOIL.NormalisedOcr = BinaryResources.GetDouble(17)
            SOIL.KoNormallyConsolidated = 1 - Math.Sin(RAD(SOIL.FrictionAngle))
            SOIL.FRpeak = SOIL.FrictionAngle
            SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle
        End Sub

        ''' <summary>
        ''' Sets properties specifically for sand soils from datasets
        ''' </summary>
        Private Shared Sub SetSandPropertiesFromDataset(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Sand is also the fallback for unclassified text, so these base values are what an
            ' unrecognised description gets.
            SOIL.SoilType = ClassificationType.Sand
            SOIL.Model = ShearStrengthModel.Undrained
            SOIL.PYmodel = PYModelType.Sand

            SOIL.FrictionAngle = BinaryResources.GetDouble(135)
            SOIL.Cohesion = 0
            SOIL.UnitWeightTotal = BinaryResources.GetDouble(318)
            SOIL.ElasticModulus = BinaryResources.GetDouble(3174)
            SOIL.kReese = BinaryResources.GetDouble(236)
            SOIL.ModulusExponent = BinaryResources.GetDouble(17)

            ' Adjust parameters based on sand type
            If description.Contains("subangular") Then
                ' Grain shape and the grading words below are two independent If chains. The
                ' second can overwrite the angle and modulus chosen here, while SandCharacter
                ' stays.
                SOIL.FrictionAngle = BinaryResources.GetDouble(195)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3270)
                SOIL.SandCharacter = SandCharacterType.Subangular
            ElseIf description.Contains(TextDecoder.Decode("", 61130)) Then
                SOIL.FrictionAngle = BinaryResources.GetDouble(135)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3174)
                SOIL.SandCharacter = SandCharacterType.Rounded
            ElseIf description.Contains(TextDecoder.Decode("", 59105)) Then
                SOIL.FrictionAngle = BinaryResources.GetDouble(880)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3280)
                SOIL.SandCharacter = SandCharacterType.Angular
            End If

            ' "fine sand" wins over the other grading words because it is tested first in this
            ' chain.
            If description.Contains("fine sand") Then
                SOIL.Cohesion = BinaryResources.GetDouble(11)
                SOIL.FrictionAngle = BinaryResources.GetDouble(195)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3270)
            ElseIf description.Contains("si") Then
                ' "si" occurs inside many words, such as "silty", "sabbiosa" or "compressible". So
                ' most sand text without "fine sand" takes this branch, and "sabbia" below is
                ' reached only when "si" is absent.
                SOIL.Cohesion = BinaryResources.GetDouble(60)
                SOIL.FrictionAngle = BinaryResources.GetDouble(367)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3269)
            ElseIf description.Contains("sabbia") Then
                ' Cohesion is reset to zero here because the grain-shape chain never sets it.
                SOIL.Cohesion = 0
                SOIL.FrictionAngle = BinaryResources.GetDouble(880)
                SOIL.ElasticModulus = BinaryResources.GetDouble(3387)
            End If

            ' Ko and the derived angles reflect the grading chain's result, or the grain-shape
            ' result if no grading word matched.
            SOIL.NormalisedOcr = BinaryResources.GetDouble(17)
            SOIL.KoNormallyConsolidated = 1 - Math.Sin(RAD(SOIL.FrictionAngle))
            SOIL.FRpeak = SOIL.FrictionAngle
            SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle
        End Sub

#End Region

#Region "Qualifier and Condition Modifiers"

        ''' <summary>
        ''' Applies modifications based on soil qualifiers and conditions mentioned in the description
        ''' </summary>
        Private Shared Sub ApplyDatasetModifiers(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' 1. Apply consistency modifiers (very soft, stiff, hard, etc.)
            ApplyConsistencyModifiers(SOIL, description)

            ' 2. Apply special condition modifiers
            ApplySpecialConditions(SOIL, description)

            ' 3. Apply weathering modifiers for rock soils
            ApplyWeatheringConditions(SOIL, description)

            ' 4. Apply environmental condition modifiers
            ApplyEnvironmentalConditions(SOIL, description)
        End Sub

        ''' <summary>
        ''' Applies consistency and strength modifiers based on soil qualifiers
        ''' </summary>
        Private Shared Sub ApplyConsistencyModifiers(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Clay consistency modifiers
            If SOIL.SoilType = ClassificationType.Clay Then
                ' Only the first matching qualifier applies to clay, so "very stiff" outranks
                ' every later test.
                If description.Contains("very stiff") Then
                    ' Very stiff modifier
                    SOIL.UndrainedShearStrength = Math.Max(SOIL.UndrainedShearStrength * BinaryResources.GetDouble(286), BinaryResources.GetDouble(93))
                    ' Math.Max turns each scaled value into "at least" a floor, so weak clays are
                    ' raised to the floor rather than merely scaled.
                    SOIL.ElasticModulus = Math.Max(SOIL.ElasticModulus * BinaryResources.GetDouble(1), BinaryResources.GetDouble(653))
                    SOIL.e50 = BinaryResources.GetDouble(828)
                    ' Lowers unit weight by a fixed amount but never below the floor from
                    ' resources.
                    SOIL.UnitWeightTotal = Math.Max(SOIL.UnitWeightTotal - BinaryResources.GetDouble(11), BinaryResources.GetDouble(368))
                ElseIf description.Contains("medium fine") And description.Contains("very stiff") = False Then
                    ' Same pattern as "very stiff" with different factors and floors.
                    SOIL.UndrainedShearStrength = Math.Max(SOIL.UndrainedShearStrength * BinaryResources.GetDouble(5), BinaryResources.GetDouble(96))
                    SOIL.ElasticModulus = Math.Max(SOIL.ElasticModulus * BinaryResources.GetDouble(22), BinaryResources.GetDouble(1843))
                    SOIL.e50 = BinaryResources.GetDouble(434)
                    ' Subtracts exactly 1 from unit weight, floored by a resource value.
                    SOIL.UnitWeightTotal = Math.Max(SOIL.UnitWeightTotal - 1, BinaryResources.GetDouble(96))
                ElseIf description.Contains("stiff") Then
                    ' Stiff modifier
                    SOIL.UndrainedShearStrength = SOIL.UndrainedShearStrength * BinaryResources.GetDouble(2)
                    ' Strength and modulus use the same multiplier; p-y model and OCR are left
                    ' unchanged.
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(2)
                    SOIL.e50 = BinaryResources.GetDouble(134)
                ElseIf description.Contains("stiff") And description.Contains("silty") = False Then
                    SOIL.UndrainedShearStrength = SOIL.UndrainedShearStrength * BinaryResources.GetDouble(239)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(83)
                    SOIL.PYmodel = PYModelType.StiffClay
                    SOIL.e50 = BinaryResources.GetDouble(626)
                    SOIL.OCR = Math.Max(SOIL.OCR, BinaryResources.GetDouble(83))
                ElseIf description.Contains("silty") Then
                    ' Silty modifier
                    SOIL.UndrainedShearStrength = SOIL.UndrainedShearStrength * BinaryResources.GetDouble(101)
                    ' "silty" clay switches to the StiffClay p-y model and raises OCR to at least
                    ' a resource value.
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(11)
                    SOIL.PYmodel = PYModelType.StiffClay
                    SOIL.e50 = BinaryResources.GetDouble(1847)
                    SOIL.OCR = Math.Max(SOIL.OCR, BinaryResources.GetDouble(11))

                ElseIf description.Contains("chalk rock") Then
                    ' "chalk rock" is also a clay detector pattern, so such descriptions reach
                    ' this branch unless an earlier qualifier matched.
                    SOIL.UndrainedShearStrength = SOIL.UndrainedShearStrength * BinaryResources.GetDouble(315)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(101)
                    SOIL.PYmodel = PYModelType.StiffClay
                    SOIL.e50 = BinaryResources.GetDouble(249)
                    SOIL.OCR = Math.Max(SOIL.OCR, BinaryResources.GetDouble(43))
                End If

            ElseIf SOIL.SoilType = ClassificationType.Sand Or SOIL.SoilType = ClassificationType.Gravel Then
                ' Sand and gravel share these modifiers; silt, rock and very stiff clay get none.
                If description.Contains("very stiff") Then
                    ' Compact modifier
                    SOIL.FrictionAngle = Math.Max(SOIL.FrictionAngle - BinaryResources.GetDouble(93), BinaryResources.GetDouble(306))
                    ' The angle is reduced but held at or above a resource floor through Math.Max.
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(1)
                    SOIL.UnitWeightTotal = SOIL.UnitWeightTotal * BinaryResources.GetDouble(251)

                ElseIf description.Contains("medium fine") And description.Contains("very stiff") = False Then
                    ' Same structure with a different reduction and floor.
                    SOIL.FrictionAngle = Math.Max(SOIL.FrictionAngle - BinaryResources.GetDouble(15), BinaryResources.GetDouble(645))
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(17)
                    SOIL.UnitWeightTotal = SOIL.UnitWeightTotal * BinaryResources.GetDouble(247)

                ElseIf Not (description.Contains(TextDecoder.Decode("", 59986)) Or description.Contains(TextDecoder.Decode("", 58988))) Then
                    ' This is reached only when neither of two decoded tokens is present. "loose"
                    ' adds to the angle and scales modulus and unit weight, unless a third decoded
                    ' token is also present, which picks the next branch.
                    If description.Contains("loose") And description.Contains(TextDecoder.Decode("", 62407)) = False Then
                        ' Loose modifier
                        SOIL.FrictionAngle = SOIL.FrictionAngle + BinaryResources.GetDouble(15)
                        SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(230)
                        SOIL.UnitWeightTotal = SOIL.UnitWeightTotal * BinaryResources.GetDouble(681)

                    ElseIf description.Contains(TextDecoder.Decode("", 62407)) Then
                        ' A different increment and different scale factors apply when the third
                        ' decoded token appears.
                        SOIL.FrictionAngle = SOIL.FrictionAngle + BinaryResources.GetDouble(93)
                        SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(843)
                        SOIL.UnitWeightTotal = SOIL.UnitWeightTotal * BinaryResources.GetDouble(974)

                    End If
                End If

            ElseIf SOIL.SoilType = ClassificationType.rock Then
                ' Rock consistency modifiers - affects cohesion, RockQu, Bond
                If description.Contains("compact") Then
                    ' Compact rock modifier
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(16)
                    ' "compact" is tested first. RQD uses Math.Min here, so it caps RQD at the
                    ' resource value rather than raising it.
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(82)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(16)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(16)
                    SOIL.RQD = Math.Min(SOIL.RQD, BinaryResources.GetDouble(97))

                ElseIf description.Contains("very stiff") Then
                    ' Very compact rock modifier
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(5)
                    ' This also caps RQD with Math.Min, at a different resource value.
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(22)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(5)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(5)
                    SOIL.RQD = Math.Min(SOIL.RQD, BinaryResources.GetDouble(359))

                ElseIf description.Contains("medium fine") And description.Contains("slightly") = False Then
                    ' The next two branches use Math.Max on RQD, so they raise it to at least the
                    ' resource value.
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(83)
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(83)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(83)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(83)
                    SOIL.RQD = Math.Max(SOIL.RQD, BinaryResources.GetDouble(324))

                ElseIf description.Contains("slightly") Then
                    ' This is reached only for "slightly" without an earlier match. Strength,
                    ' stiffness and bond share one multiplier.
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(11)
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(11)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(11)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(11)
                    SOIL.RQD = Math.Max(SOIL.RQD, BinaryResources.GetDouble(201))
                End If

            End If
        End Sub

        ''' <summary>
        ''' Applies special condition modifiers (IH, NC, OC)
        ''' </summary>
        Private Shared Sub ApplySpecialConditions(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' IH (Intact Hard Soil) or NC (Normally Consolidated) or "normally soil"
            If description.Contains("intact hard soi") Or description.Contains("normally consol") Then
                ' "intact hard soi" or "normally consol" triggers this block. The "friction angle
                ' ff" sub-case scales, while the other sub-case only caps values.
                If description.Contains("friction angle ff") Then
                    ' Unit weight is capped; modulus is scaled; clay scales undrained strength,
                    ' while other types cap angle and cohesion.
                    SOIL.UnitWeightTotal = Math.Min(SOIL.UnitWeightTotal, BinaryResources.GetDouble(377))
                    SOIL.ElasticModulus *= BinaryResources.GetDouble(155)
                    If SOIL.SoilType = ClassificationType.Clay Then
                        SOIL.UndrainedShearStrength *= BinaryResources.GetDouble(155)
                        SOIL.e50 = Math.Max(SOIL.e50, BinaryResources.GetDouble(456))
                    Else
                        SOIL.FrictionAngle = Math.Min(SOIL.FrictionAngle, BinaryResources.GetDouble(288))
                        SOIL.Cohesion = Math.Min(SOIL.Cohesion, BinaryResources.GetDouble(85))
                    End If
                Else
                    ' Without "friction angle ff", every change is a cap through Math.Min, except
                    ' e50 for clay, which is raised to at least a resource value.
                    SOIL.UnitWeightTotal = Math.Min(SOIL.UnitWeightTotal, BinaryResources.GetDouble(487))
                    SOIL.ElasticModulus = Math.Min(SOIL.ElasticModulus, BinaryResources.GetDouble(1673))
                    If SOIL.SoilType = ClassificationType.Clay Then
                        SOIL.UndrainedShearStrength = Math.Min(SOIL.UndrainedShearStrength, BinaryResources.GetDouble(195))
                        SOIL.e50 = Math.Max(SOIL.e50, BinaryResources.GetDouble(1043))
                    Else
                        SOIL.FrictionAngle = Math.Min(SOIL.FrictionAngle, BinaryResources.GetDouble(288))
                        SOIL.Cohesion = Math.Min(SOIL.Cohesion, BinaryResources.GetDouble(85))
                    End If
                End If
            End If

            ' IH +soft soil modifier
            If description.Contains("intact hard soil") Or description.Contains("intact hard soils") Or description.Contains("soft soil") Then
                ' "intact hard soil" also satisfies the first block's "intact hard soi", so both
                ' blocks apply one after the other. OCR returns to 1 for any type.
                SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(2)
                SOIL.OCR = 1

                If SOIL.SoilType = ClassificationType.Sand Then
                    ' Only sand gets a cohesion floor here; gravel and silt do not.
                    SOIL.Cohesion = Math.Max(SOIL.Cohesion, BinaryResources.GetDouble(60))
                End If

            End If

            ' Hard or Strong Soil Medium Conditions
            If description.Contains("hard soil medium condition") Or description.Contains("strong soil medium condition") Then
                ' Cohesion is raised to a floor and modulus scaled for every type.
                SOIL.Cohesion = Math.Max(SOIL.Cohesion, BinaryResources.GetDouble(87))
                SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(83)

                If SOIL.SoilType = ClassificationType.Sand Then
                    ' For sand the floor just set is replaced by a fixed resource value.
                    SOIL.Cohesion = BinaryResources.GetDouble(88)
                End If
                If SOIL.SoilType = ClassificationType.Clay Then
                    ' Both inner tests sit inside the "medium condition" block. "friable rock
                    ' medium condition" also contains "rock medium condition", so friable text
                    ' multiplies undrained strength twice.
                    If description.Contains("rock medium condition") Then
                        SOIL.UndrainedShearStrength *= BinaryResources.GetDouble(83)
                    End If

                    If description.Contains("friable rock medium condition") Then
                        SOIL.UndrainedShearStrength *= BinaryResources.GetDouble(138)
                    ElseIf description.Contains("hard or strong rock medium condition") Then
                        SOIL.UndrainedShearStrength *= BinaryResources.GetDouble(52)
                    End If
                End If

            End If

            ' friable rock 
            If description.Contains("friable rock") Or description.Contains("hard or strong rock") Then
                ' Adds to the angle for any type, including rock. FinalizeProperties later derives
                ' Ko from the result.
                SOIL.FrictionAngle = SOIL.FrictionAngle + BinaryResources.GetDouble(11)
                SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(51)
            End If

            ' "hard or strong soil n" contains "strong soil n", so the second test alone decides
            ' whether angle and modulus change.
            If description.Contains("hard or strong soil n") Or description.Contains("strong soil n") Then
                SOIL.FrictionAngle = SOIL.FrictionAngle - BinaryResources.GetDouble(11)
                SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(247)
            End If
        End Sub

        ''' <summary>
        ''' Applies weathering modifiers specific to rock soils
        ''' </summary>
        Private Shared Sub ApplyWeatheringConditions(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Apply rock-specific weathering effects
            If SOIL.SoilType = ClassificationType.rock Then
                ' Weathering applies only to layers still typed as rock. Later branches are
                ' skipped once "highly weathered" or "highly altered" matches.
                If description.Contains("highly weathered") Or
                   description.Contains("highly altered") Then
                    ' Retyping to VeryStiffClay changes what later stages do. Environmental
                    ' modifiers no longer treat the layer as rock, and FinalizeProperties gives it
                    ' the VeryStiffClay stiffness, colour and kReese default. PYmodel stays Rock
                    ' from the rock setter.
                    SOIL.SoilType = ClassificationType.VeryStiffClay
                    SOIL.Model = ShearStrengthModel.Undrained
                    ' Extremely weathered rock modifier
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(69)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(16)
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(16)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(69)
                    ' RQD is set to zero outright, not scaled.
                    SOIL.RQD = 0

                ElseIf description.Contains("Marly overlays") Then
                    ' Marly overlays 
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(16)
                    ' Sets RQD to a fixed value after scaling strength, stiffness and bond.
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(82)
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(286)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(16)
                    SOIL.RQD = BinaryResources.GetDouble(96)

                ElseIf description.Contains("intensively") Then
                    ' Intensively weathered rock modifier
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(22)
                    ' Intensively weathered rock uses one multiplier for cohesion and bond and
                    ' another for modulus and strength.
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(17)
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(17)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(22)
                    SOIL.RQD = BinaryResources.GetDouble(359)

                ElseIf description.Contains("scaglia") Then
                    ' "scaglia" applies a single multiplier to cohesion, modulus, strength and
                    ' bond.
                    SOIL.Cohesion = SOIL.Cohesion * BinaryResources.GetDouble(155)
                    SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(155)
                    SOIL.RockQu = SOIL.RockQu * BinaryResources.GetDouble(155)
                    SOIL.Bond = SOIL.Bond * BinaryResources.GetDouble(155)
                    SOIL.RQD = BinaryResources.GetDouble(89)

                ElseIf description.Contains("very fine") Or description.Contains(TextDecoder.Decode("", 59609)) Then
                    ' Only RQD changes for "very fine" or the decoded token; strength values stay
                    ' as set.
                    SOIL.RQD = BinaryResources.GetDouble(198)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies modifications based on environmental or loading conditions
        ''' </summary>
        Private Shared Sub ApplyEnvironmentalConditions(ByRef SOIL As EarthPressure.SoilLayer2, description As String)
            ' Water content modifiers
            If description.Contains("submerged") Or description.Contains("Below groundwater level") Then
                ' Submergence adds 1 to unit weight only for sand and gravel. "dry" subtracts 1
                ' for any type, and the two are exclusive because of ElseIf.
                If SOIL.SoilType = ClassificationType.Sand Or SOIL.SoilType = ClassificationType.Gravel Then
                    ' Saturated sand modifier
                    SOIL.UnitWeightTotal = SOIL.UnitWeightTotal + 1
                End If

            ElseIf description.Contains("dry") Then
                ' Dry soil modifier
                SOIL.UnitWeightTotal = SOIL.UnitWeightTotal - 1

            End If

            ' fatigued / damaged / Deteriorated / heavily damaged by traffic or construction load etc..
            If (description.Contains("heavily damaged") Or
                description.Contains("damaged") Or
                description.Contains("Heavily")) AndAlso
                SOIL.SoilType = ClassificationType.Clay Then
                ' "damaged" already covers "heavily damaged". Only clay is capped, and only when
                ' its values exceed the resource limits.
                SOIL.UndrainedShearStrength = Math.Min(SOIL.UndrainedShearStrength, BinaryResources.GetDouble(359))
                SOIL.ElasticModulus = Math.Min(SOIL.ElasticModulus, BinaryResources.GetDouble(236))
                SOIL.UnitWeightTotal = Math.Min(SOIL.UnitWeightTotal, BinaryResources.GetDouble(487))
            End If

            ' Slightly fissured or heavy weathering modifier
            If description.Contains("slightly fissured") Or description.Contains("layer scaglia rossa") Then
                ' Applies to any type: cohesion is raised to a floor, modulus scaled, OCR raised
                ' to at least a resource value.
                SOIL.Cohesion = Math.Max(SOIL.Cohesion, BinaryResources.GetDouble(97))
                SOIL.ElasticModulus = SOIL.ElasticModulus * BinaryResources.GetDouble(4)
                SOIL.OCR = Math.Max(SOIL.OCR, BinaryResources.GetDouble(11))
            End If
        End Sub

#End Region

#Region "Final Property Calculation"

        ''' <summary>
        ''' Finalizes soil properties and ensures consistency
        ''' </summary>
        Private Shared Sub FinalizeProperties(ByRef SOIL As EarthPressure.SoilLayer2)
            ' Ko is computed here from the angle before the clay zero-angle default and the
            ' minimum-angle clamp below, so those later changes do not reach Ko. This replaces the
            ' Ko_nOCR value clay layers received.
            SOIL.KoNormallyConsolidated = 1 - Math.Sin(RAD(SOIL.FrictionAngle))
            ' This dry unit weight is provisional; a later step sets UnitWeightDry equal to
            ' UnitWeightTotal.
            SOIL.UnitWeightDry = SOIL.UnitWeightTotal - 1

            ' Replaces any NormalisedOcr set by the per-type setters, so every layer leaves with
            ' the same value.
            SOIL.NormalisedOcr = BinaryResources.GetDouble(155)

            ' A clay angle of exactly zero is replaced before the derived angles are filled in.
            If SOIL.SoilType = ClassificationType.Clay AndAlso SOIL.FrictionAngle = 0 Then
                SOIL.FrictionAngle = BinaryResources.GetDouble(306)
            End If

            If SOIL.ConstantVolumeFrictionAngle = 0 Then SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle
            ' For clay with no peak angle, it is derived as atan(tan(phi_cv) / d) in degrees,
            ' rounded to one decimal. For example, phi_cv = 30 gives atan(0.5774 / d).
            If SOIL.SoilType = ClassificationType.Clay And SOIL.FRpeak = 0 Then SOIL.FRpeak = Math.Round(DEG(Math.Atan(Math.Tan(RAD(SOIL.ConstantVolumeFrictionAngle)) / BinaryResources.GetDouble(83))), 1)
            ' Krm is reset to the same resource value again further down, so changes made between
            ' the two assignments do not survive.
            SOIL.Krm = BinaryResources.GetDouble(817)

            ' Horizontal shear stiffness is chosen per final soil type. VeryStiffClay and rock
            ' share one value, and the Else value covers any other number.
            Select Case SOIL.SoilType
                Case ClassificationType.Clay
                    SOIL.ShearStiffnessX = BinaryResources.GetDouble(455)
                Case ClassificationType.Silt
                    SOIL.ShearStiffnessX = BinaryResources.GetDouble(677)
                Case ClassificationType.Sand
                    SOIL.ShearStiffnessX = BinaryResources.GetDouble(426)
                Case ClassificationType.Gravel
                    SOIL.ShearStiffnessX = BinaryResources.GetDouble(240)
                Case ClassificationType.VeryStiffClay, ClassificationType.rock
                    SOIL.ShearStiffnessX = BinaryResources.GetDouble(807)
                Case Else
                    SOIL.ShearStiffnessX = BinaryResources.GetDouble(480)
            End Select

            ' Vertical shear stiffness is always the horizontal value times the same resource
            ' factor.
            SOIL.ShearStiffnessZ = SOIL.ShearStiffnessX * BinaryResources.GetDouble(5)

            ' Ensure minimum values for key properties
            SOIL.ElasticModulus = Math.Max(SOIL.ElasticModulus, BinaryResources.GetDouble(86))
            ' Lower bounds are applied after Ko and the shear stiffnesses are set, so raising the
            ' angle here does not change Ko.
            SOIL.UnitWeightTotal = Math.Max(SOIL.UnitWeightTotal, BinaryResources.GetDouble(95))
            SOIL.FrictionAngle = Math.Max(SOIL.FrictionAngle, BinaryResources.GetDouble(96))

            If SOIL.SoilType = ClassificationType.Clay Then
                ' Only clay gets a minimum undrained strength; other types keep whatever value
                ' they carry.
                SOIL.UndrainedShearStrength = Math.Max(SOIL.UndrainedShearStrength, BinaryResources.GetDouble(60))
            End If

            ' Set color based on soil type
            Select Case SOIL.SoilType
                ' There is no Case Else, so a SoilType outside these six keeps the colour the
                ' SoilLayer2 constructor gave it.
                Case ClassificationType.Sand
                    SOIL.Color = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1533), BinaryResources.GetInt(870))
                Case ClassificationType.Clay
                    SOIL.Color = Color.FromArgb(BinaryResources.GetInt(847), BinaryResources.GetInt(407), BinaryResources.GetInt(419))
                Case ClassificationType.Silt
                    SOIL.Color = Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(408), BinaryResources.GetInt(1530))
                Case ClassificationType.Gravel
                    SOIL.Color = Color.FromArgb(BinaryResources.GetInt(1528), BinaryResources.GetInt(345), BinaryResources.GetInt(1085))
                Case ClassificationType.VeryStiffClay
                    SOIL.Color = Color.FromArgb(BinaryResources.GetInt(873), BinaryResources.GetInt(1527), BinaryResources.GetInt(314))
                Case ClassificationType.rock
                    SOIL.Color = Color.FromArgb(BinaryResources.GetInt(870), BinaryResources.GetInt(1533), BinaryResources.GetInt(444))
            End Select

            ' This replaces the dry unit weight computed near the start, so the returned layer has
            ' equal dry and total unit weights.
            SOIL.UnitWeightDry = SOIL.UnitWeightTotal
            ' The constant-volume angle is forced to the final, clamped friction angle, overriding
            ' the values set by the setters.
            SOIL.ConstantVolumeFrictionAngle = SOIL.FrictionAngle

            SOIL.Krm = BinaryResources.GetDouble(817)

            ' Clay is again flagged undrained. The peak-angle and e50 defaults apply only if those
            ' values are still zero at this point.
            If SOIL.SoilType = ClassificationType.Clay Then
                If SOIL.FRpeak = 0 Then
                    SOIL.FRpeak = Math.Round(DEG(Math.Atan(RAD(SOIL.ConstantVolumeFrictionAngle) / BinaryResources.GetDouble(83))), 1)
                End If

                SOIL.IsUndrained = True
                SOIL.IsDrained = False

                If SOIL.e50 = 0 Then
                    SOIL.e50 = BinaryResources.GetDouble(456)
                End If
            End If

            ' Sand fills kReese and ModulusExponent only when they are zero, so values set by the
            ' setter or the initializer stay.
            If SOIL.SoilType = ClassificationType.Sand Then
                If SOIL.kReese = 0 Then SOIL.kReese = BinaryResources.GetDouble(236)
                If SOIL.ModulusExponent = 0 Then SOIL.ModulusExponent = BinaryResources.GetDouble(17)
            End If

            ' VeryStiffClay, which arises only from weathered rock, gets its own kReese default if
            ' none is set.
            If SOIL.SoilType = ClassificationType.VeryStiffClay Then
                If SOIL.kReese = 0 Then SOIL.kReese = BinaryResources.GetDouble(1691)
                If SOIL.ModulusExponent = 0 Then SOIL.ModulusExponent = BinaryResources.GetDouble(17)
            End If

            ' Gravel defaults mirror the gravel setter's kReese and exponent entries.
            If SOIL.SoilType = ClassificationType.Gravel Then
                If SOIL.kReese = 0 Then SOIL.kReese = BinaryResources.GetDouble(3270)
                If SOIL.ModulusExponent = 0 Then SOIL.ModulusExponent = BinaryResources.GetDouble(17)
            End If

            ' Silt always ends with the Silt p-y model, whatever earlier stages set.
            If SOIL.SoilType = ClassificationType.Silt Then
                If SOIL.kReese = 0 Then SOIL.kReese = BinaryResources.GetDouble(1673)
                SOIL.PYmodel = PYModelType.Silt
                If SOIL.ModulusExponent = 0 Then SOIL.ModulusExponent = BinaryResources.GetDouble(2)
            End If

            ' When rock strength is zero, it is derived from cohesion times a resource factor. The
            ' p-y model is forced to Rock, but only while the type is still rock.
            If SOIL.SoilType = ClassificationType.rock Then
                If SOIL.RockQu = 0 Then SOIL.RockQu = BinaryResources.GetDouble(11) * SOIL.Cohesion
                SOIL.PYmodel = PYModelType.Rock
            End If

        End Sub

#End Region

#Region "Utility Methods"

        ''' <summary>
        ''' Helper to check if a string contains any of the patterns in the list
        ''' </summary>
        Private Shared Function ContainsAnyPattern(str As String, patterns As String()) As Boolean
            ' Returns on the first pattern found. The comparison is ordinal and case-sensitive,
            ' and an empty pattern array gives False.
            For Each pattern In patterns
                If str.Contains(pattern) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Truncate description to reasonable length if needed
        ''' </summary>
        Private Shared Function TruncateDescription(description As String, maxLength As Integer) As String
            ' Text no longer than maxLength is returned unchanged, without any marker.
            If description.Length <= maxLength Then
                Return description
            Else
                ' Looks for the last space inside the first maxLength characters. LastIndexOf
                ' returns -1 when there is none.
                Dim pos = description.Substring(0, maxLength).LastIndexOf(" ")
                ' A word break is used only if it lies beyond a resource fraction of maxLength;
                ' otherwise the text is cut mid-word.
                If pos > maxLength * BinaryResources.GetDouble(155) Then
                    Return description.Substring(0, pos)
                Else
                    ' The hard cut keeps maxLength - 3 characters and appends "..", giving
                    ' maxLength - 1 in total. For example, maxLength 10 on "abcdefghijkl" gives
                    ' "abcdefg..". A maxLength below 3 makes Substring throw.
                    Return description.Substring(0, maxLength - 3) & ".."
                End If
            End If
        End Function

        ''' <summary>
        ''' Converts degrees to radians; for example, 30 becomes pi/6, about 0.5236.
        ''' </summary>
        Private Shared Function RAD(deg As Double) As Double
            Return deg * Math.PI / 180
        End Function
        ''' <summary>
        ''' Inverse of RAD; for example, pi/4 becomes 45.
        ''' </summary>
        Private Shared Function DEG(rad As Double) As Double
            Return rad * 180 / Math.PI
        End Function

#End Region

#Region "Batch Processing"

        ''' <summary>
        ''' Process a collection of lithology descriptions to create multiple soil objects
        ''' </summary>
        ''' <param name="lithologyDescriptions">Array of lithology descriptions</param>
        ''' <param name="startDepth">Starting depth for first layer</param>
        ''' <param name="layerThickness">Thickness of each layer</param>
        ''' <param name="waterTableDepth">Depth to water table</param>
        ''' <returns>List of configured soil objects</returns>
        Public Shared Function ProcessSoilDescriptions(lithologyDescriptions() As String,
                                                   Optional startDepth As Double = 0,
                                                   Optional layerThickness As Double = 2,
                                                   Optional waterTableDepth As Double = 3) As List(Of EarthPressure.SoilLayer2)

            ' An empty description array yields an empty list.
            Dim result As New List(Of EarthPressure.SoilLayer2)

            ' Layer i has depth startDepth + i * layerThickness + layerThickness / k, where k is a
            ' resource divisor. With startDepth 0 and thickness 2, layer 2 gets 4 + 2/k. That
            ' depth goes in as defaultSVeff and waterTableDepth as defaultSVtot, the two values
            ' InitializeDefaultProperties uses as depths.
            For i = 0 To lithologyDescriptions.Length - 1
                ' Calculate depth parameters for this layer
                Dim layerDepth = startDepth + i * layerThickness + layerThickness / BinaryResources.GetDouble(11)

                ' Create soil with calculated effective stress
                Dim soil = CreateSoilFromDatasetDescription(
            lithologyDescriptions(i),
            layerDepth,
            waterTableDepth, -1
        )

                ' Apply sequential naming
                soil.Name = "#" & (i + 1).ToString() & ": " & soil.Name
                ' The "#n: " prefix is added after truncation, so the final name can exceed the
                ' truncation length.
                result.Add(soil)

            Next

            ' The list keeps input order, one layer per description.
            Return result
        End Function

        ''' <summary>
        ''' Process a single lithology description with specific depth parameters
        ''' </summary>
        Public Shared Function ProcessSingleDescription(ldescr As String,
                                                Optional defaultSVeff As Double = 5.0,
                                                Optional defaultSVtot As Double = 3.0) As EarthPressure.SoilLayer2

            ' Same as calling CreateSoilFromDatasetDescription with sval -1, so only the
            ' description text decides the soil type.
            Return CreateSoilFromDatasetDescription(ldescr, defaultSVeff, defaultSVtot, -1)
        End Function

#End Region

    End Class
End Module
