''' <summary>
''' Turns a free-text soil or rock log description into a populated EarthPressure.SoilLayer2 by
''' keyword matching on a lowercased copy of the text. CreateSoilFromDatasetDescription runs a fixed
''' pipeline on one layer object: depth-based defaults and stresses, then a single classification
''' that picks one type-specific property setter. Consistency, special, weathering and environmental
''' modifiers then scale or clamp those values, and a final pass sets derived values, bounds and
''' per-type fallbacks. Every stage after classification branches on the SoilType it set, so the
''' stages must run in that order. ProcessSoilDescriptions and ProcessSingleDescription feed
''' descriptions into the same pipeline.
''' </summary>
Module MOD_SoilsFromDescriptionDetailed
    ''' <summary>
    ''' All members are Shared, so no state is kept between calls; the working state lives only in
    ''' the SoilLayer2 passed from step to step.
    ''' </summary>
    Public Class SoilDescriptionClassifier

        ' ENHANCED SOIL-FROM-DESCRIPTION CREATION - Now split by soil type so each can be updated independently as we get more details

        Public Shared Function CreateSoilFromDatasetDescription(ByVal description As String, ByVal Optional depth As Double = 5.0, ByVal Optional gwtDepth As Double = 3.0, ByVal Optional ForceSoilType As Integer = -1) As EarthPressure.SoilLayer2
            ' String.Contains is case-sensitive, so every keyword test below relies on this
            ' lowercased, trimmed copy, while Name and Description keep the caller's original
            ' text.
            Dim desc As String = description.ToLower().Trim()
            Dim s As New EarthPressure.SoilLayer2() With {.Name = TruncateDescription(description, 50), .Description = description}

            ' Defaults go first so the setters and modifiers only overwrite what they know about;
            ' anything they never touch keeps these values.
            InitializeDefaultProperties(s, depth, gwtDepth)
            ClassifyFromDatasetDescriptions(s, desc, ForceSoilType)
            ApplyDatasetModifiers(s, desc)

            ' Runs last so that derived values, bounds and colour reflect the final SoilType and
            ' the friction angle after every modifier.
            FinalizeProperties(s)
            Return s
        End Function

        Private Shared Sub InitializeDefaultProperties(ByRef s As EarthPressure.SoilLayer2, ByVal depth As Double, ByVal gwtDepth As Double)
            s.Pref = 100 : s.EurRatio = 3 : s.PoissonRatio = 0.3 : s.ModulusExponent = 0.5 : s.nHammer = 70 : s.OCR = 1.0
            ' With the default 28 degrees this gives about 1 - 0.469 = 0.531.
            s.Model = 1 : s.FrictionAngle = 28 : s.KoNormallyConsolidated = 1 - Math.Sin(RAD(s.FrictionAngle))
            s.NormalisedOcr = 0.5 : s.RQD = 50 : s.kReese = 7.0 * 1000.0 : s.e50 = 0.02
            ' VB's / is floating-point division, so 1 / 2 is 0.5 and Krm becomes 0.00005.
            s.Krm = 1 / 2 * 0.0001 : s.UseInVariation = True
            ' Stresses are taken 2.5 below the given depth with 19 for total unit weight and 10
            ' for water. Example with depth 5 and gwtDepth 3: z = 7.5, SVtot = 142.5, SVeff =
            ' 142.5 - 10 × 4.5 = 97.5; above the water table the Max keeps SVeff equal to SVtot.
            Dim z = depth + 2.5 : Dim SVtot = 19 * z : Dim SVeff = SVtot - 10 * Math.Max(0, z - gwtDepth)
            s.SVeff = SVeff : s.SVtot = SVtot
        End Sub

        ''' <summary>
        ''' Tests run in the fixed order rock, clay, gravel, silt, with sand as the fallback, and
        ''' the first match wins. ForceSoilType 0 jumps straight to sand, but other forced codes are
        ''' only Or-ed into their own branch, so text matching an earlier branch still wins: forcing
        ''' 2 on "weathered shale" gives rock. Codes other than 0, 1, 2, 3 and 5 leave the choice to
        ''' the text.
        ''' </summary>
        Private Shared Sub ClassifyFromDatasetDescriptions(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String, Optional ForceSoilType As Integer = -1)

            If ForceSoilType = 0 Then SetSandPropertiesFromDataset(s, desc) : Exit Sub

            If IsRockFromDataset(desc) = True Or ForceSoilType = 5 Then
                SetRockPropertiesFromDataset(s, desc)

            ElseIf IsClayFromDataset(desc) = True Or ForceSoilType = 1 Then
                SetClayPropertiesFromDataset(s, desc)

            ElseIf IsGravelFromDataset(desc) = True Or ForceSoilType = 3 Then
                SetGravelPropertiesFromDataset(s, desc)

            ElseIf IsSiltFromDataset(desc) = True Or ForceSoilType = 2 Then
                SetSiltPropertiesFromDataset(s, desc)

            Else
                ' "silty sand" lands here: the clay test rejects it because it names sand without
                ' a mixed clay phrase, no gravel pattern matches, and the silt test excludes
                ' "silty sand".
                SetSandPropertiesFromDataset(s, desc)

            End If
        End Sub

        ''' <summary>
        ''' Checked first, so rock words win over the broader "hard" in the clay list and "stone" in
        ''' the gravel list; "very hard limestone" becomes rock.
        ''' </summary>
        Private Shared Function IsRockFromDataset(ByVal desc As String) As Boolean
            Dim rockPatterns As String() = {"limestone", "sandstone", "mudstone", "shale", "bedrock", "rock", "granite", "basalt",
                "serpentine", "serpentinite", "chert", "hard rock", "fresh rock", "sound rock", "solid rock",
                "recovery =", "% recovery", "rqd", "rock quality designation", "unconfined compressive strength",
                "fractured", "jointed", "interbedded sandstone", "weathered shale", "fresh granite",
                "moderately hard", "very hard", "extremely hard", "crystalline", "massive", "blocky", "argillite"}

            ' Don't classify sandstone aggregate as rock
            If desc.ToLower.Contains("sandstone aggregate") Then Return False
            ' Patterns match as substrings, so "rock" also hits "bedrock". "sandstone aggregate"
            ' is rejected above, then fails the clay test because it names sand, and finally
            ' matches "stone" in the gravel list.
            Return ContainsAnyPattern(desc, rockPatterns)
        End Function

        Private Shared Function IsClayFromDataset(ByVal desc As String) As Boolean
            Dim clayPatterns As String() = {"clay", "clayey", "lean clay", "fat clay", "silty clay", "sandy clay",
                "organic clay", "plastic clay", "cohesive", "very soft", "soft", "firm", "stiff", "very stiff",
                "hard", "plasticity", "cohesion", "undrained", "bay mud", "marine clay", "glacial clay", "overconsolidated"}

            ' Don't classify "firm to very sandy gravel" as clay
            If (desc.Contains("sand") Or desc.Contains("gravel")) And Not (desc.Contains("clayey sand") Or desc.Contains("sandy clay") Or desc.Contains("clayey gravel") Or desc.Contains("gravelly clay")) Then Return False
            ' Reached only when the text names neither sand nor gravel, or names one of the four
            ' mixed phrases. "stiff sandy clay" passes and matches "clay"; "clayey gravel" also
            ' passes and becomes clay here; "firm sandy gravel" was rejected even though it
            ' contains "firm". A consistency word such as "soft" on its own is enough to return
            ' True.
            Return ContainsAnyPattern(desc, clayPatterns)
        End Function

        Private Shared Function IsGravelFromDataset(ByVal desc As String) As Boolean
            Dim gravelPatterns As String() = {"gravel", "gravelly", "cobble", "cobbles", "boulder", "boulders",
                "coarse gravel", "fine gravel", "pebble", "pebbles", "ballast", "angular gravel", "rounded gravel",
                "sub-rounded", "sand and gravel", "gravel and sand", "sandy gravel", "clayey gravel", "silty gravel",
                "granule", "granules", "coarse aggregate", "stone", "stones"}
            ' Only reached after the rock and clay tests fail, so "sandstone" or "limestone" never
            ' reach the "stone" pattern here unless excluded above.
            Return ContainsAnyPattern(desc, gravelPatterns)
        End Function

        ''' <summary>
        ''' "sandy silt" returns True by the first rule below; text with "silt" only inside "silty
        ''' clay" or "silty sand" returns False.
        ''' </summary>
        Private Shared Function IsSiltFromDataset(ByVal desc As String) As Boolean
            Dim siltPatterns As String() = {"silt", "silty", "micaceous", "mica", "very fine", "laminated", "varved",
                "organic silt", "plastic silt", "non-plastic silt", "sandy silt", "clayey silt"}

            ' Be more selective - only classify as silt if "silt" is prominent
            If desc.Contains("silt") And Not desc.Contains("silty clay") And Not desc.Contains("silty sand") Then Return True
            ' Micaceous text counts as silt only when it mentions neither clay nor sand.
            If desc.Contains("micaceous") And Not desc.Contains("clay") And Not desc.Contains("sand") Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Generic rock values first, then at most one named-rock override; the first name in the
        ''' chain wins, so "sandstone with shale bands" takes the sandstone values.
        ''' </summary>
        Private Shared Sub SetRockPropertiesFromDataset(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            s.SoilType = 5 : s.Model = 0 : s.PYmodel = 5 : s.FrictionAngle = 35 : s.Cohesion = 500
            s.UnitWeightTotal = 22 : s.ElasticModulus = 300000 : s.RockQu = 1000 : s.Bond = 200 : s.BondNails = 200 : s.BondConcreteWalls = 200
            s.RQD = 60

            If desc.Contains("limestone") Then
                s.RockExactType = 1 : s.Cohesion = 800 : s.RockQu = 1600 : s.Bond = 300 : s.ElasticModulus = 400000
            ElseIf desc.Contains("sandstone") Then
                s.RockExactType = 7 : s.Cohesion = 600 : s.RockQu = 1200 : s.Bond = 250 : s.ElasticModulus = 350000
            ElseIf desc.Contains("mudstone") Then
                s.RockExactType = 3 : s.Cohesion = 400 : s.RockQu = 800 : s.Bond = 150 : s.FrictionAngle = 28 : s.ElasticModulus = 250000
            ElseIf desc.Contains("shale") Then
                s.RockExactType = 5 : s.Cohesion = 350 : s.RockQu = 700 : s.Bond = 120 : s.FrictionAngle = 26 : s.ElasticModulus = 200000
            ElseIf desc.Contains("granite") Then
                s.RockExactType = 16 : s.Cohesion = 2000 : s.RockQu = 4000 : s.Bond = 500 : s.ElasticModulus = 600000 : s.FrictionAngle = 40
            ElseIf desc.Contains("basalt") Then
                s.RockExactType = 27 : s.Cohesion = 1500 : s.RockQu = 3000 : s.Bond = 400 : s.ElasticModulus = 500000 : s.FrictionAngle = 38
            ElseIf desc.Contains("serpentine") Or desc.Contains("serpentinite") Then
                s.RockExactType = 13 : s.Cohesion = 1200 : s.RockQu = 2400 : s.Bond = 350 : s.ElasticModulus = 450000
            End If

            ' Recomputed here because mudstone, shale, granite and basalt change the friction
            ' angle from the base 35.
            s.NormalisedOcr = 1 : s.KoNormallyConsolidated = 1 - Math.Sin(RAD(s.FrictionAngle)) : s.FRpeak = s.FrictionAngle : s.ConstantVolumeFrictionAngle = s.FrictionAngle
        End Sub

        ''' <summary>
        ''' Base clay has Su 80 and E 20000. Only the first matching subtype applies: "fat clay"
        ''' scales these to 96 and 22000, "lean clay" to 72 Su, and glacial or till sets Su 120 with
        ''' OCR 2.5.
        ''' </summary>
        Private Shared Sub SetClayPropertiesFromDataset(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            s.SoilType = 1 : s.Model = 1 : s.IsUndrained = True : s.IsDrained = False : s.PYmodel = 6
            s.FrictionAngle = 25 : s.Cohesion = 0 : s.UndrainedShearStrength = 80 : s.UnitWeightTotal = 18 : s.ElasticModulus = 20000 : s.e50 = 0.02 : s.ModulusExponent = 0.8 : s.OCR = 1

            If desc.Contains("organic clay") Or desc.Contains("peat") Then
                s.UndrainedShearStrength = 15 : s.ElasticModulus = 5000 : s.UnitWeightTotal = 14 : s.e50 = 0.06 : s.FrictionAngle = 20
            ElseIf desc.Contains("marine clay") Or desc.Contains("bay mud") Then
                s.UndrainedShearStrength = 25 : s.ElasticModulus = 8000 : s.UnitWeightTotal = 16 : s.e50 = 0.04 : s.FrictionAngle = 22
            ElseIf desc.Contains("glacial") Or desc.Contains("till") Then
                s.UndrainedShearStrength = 120 : s.ElasticModulus = 40000 : s.Cohesion = 15 : s.FrictionAngle = 35 : s.UnitWeightTotal = 21 : s.OCR = 2.5
            ElseIf desc.Contains("fat clay") Then
                s.UndrainedShearStrength *= 1.2 : s.ElasticModulus *= 1.1 : s.PIindex = 50 : s.e50 = 0.02 : s.FrictionAngle = 22
            ElseIf desc.Contains("lean clay") Then
                s.UndrainedShearStrength *= 0.9 : s.PIindex = 25 : s.e50 = 0.02
            End If

            ' Ko here comes from MODsoils.Ko_nOCR using the subtype's OCR; FinalizeProperties
            ' later recomputes KoNormallyConsolidated from the friction angle alone.
            s.ConstantVolumeFrictionAngle = s.FrictionAngle : s.FRpeak = s.FrictionAngle : s.KoNormallyConsolidated = MODsoils.Ko_nOCR(s, s.OCR)
        End Sub

        ''' <summary>
        ''' Base gravel is 38 degrees with E 50000; the subtype chain then sets cohesion, friction
        ''' and stiffness for the first mixed phrase found.
        ''' </summary>
        Private Shared Sub SetGravelPropertiesFromDataset(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            s.SoilType = 3 : s.Model = 1 : s.PYmodel = 1 : s.FrictionAngle = 38 : s.Cohesion = 0 : s.UnitWeightTotal = 20
            s.ElasticModulus = 50000 : s.kReese = 25000 : s.ModulusExponent = 0.5

            If desc.Contains("clayey gravel") Then
                s.Cohesion = 10 : s.FrictionAngle = 36 : s.ElasticModulus = 45000
            ElseIf desc.Contains("silty gravel") Then
                s.Cohesion = 5 : s.FrictionAngle = 37 : s.ElasticModulus = 48000
            ElseIf desc.Contains("sandy gravel") Or desc.Contains("gravelly sand") Then
                s.Cohesion = 0 : s.FrictionAngle = 39 : s.ElasticModulus = 52000
            End If

            s.NormalisedOcr = 0.5 : s.KoNormallyConsolidated = 1 - Math.Sin(RAD(s.FrictionAngle)) : s.FRpeak = s.FrictionAngle : s.ConstantVolumeFrictionAngle = s.FrictionAngle
        End Sub

        ''' <summary>
        ''' Base silt carries a small cohesion of 5; the organic, micaceous and plastic variants are
        ''' tested in that order and only the first match applies.
        ''' </summary>
        Private Shared Sub SetSiltPropertiesFromDataset(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            s.SoilType = 2 : s.Model = 1 : s.PYmodel = 2 : s.FrictionAngle = 28 : s.Cohesion = 5 : s.UnitWeightTotal = 17
            s.ElasticModulus = 15000 : s.kReese = 8000 : s.ModulusExponent = 0.7

            If desc.Contains("organic silt") Then
                s.Cohesion = 2 : s.FrictionAngle = 24 : s.UnitWeightTotal = 15 : s.ElasticModulus = 8000
            ElseIf desc.Contains("micaceous") Then
                s.FrictionAngle = 26 : s.ElasticModulus = 12000
            ElseIf desc.Contains("plastic silt") Then
                s.Cohesion = 8 : s.FrictionAngle = 26 : s.ElasticModulus = 18000
            End If

            s.NormalisedOcr = 0.5 : s.KoNormallyConsolidated = 1 - Math.Sin(RAD(s.FrictionAngle)) : s.FRpeak = s.FrictionAngle : s.ConstantVolumeFrictionAngle = s.FrictionAngle
        End Sub

        ''' <summary>
        ''' Two independent chains: size sets SandCharacter, friction and stiffness, then a
        ''' composition phrase, if present, overrides friction and stiffness while SandCharacter
        ''' stays from the size chain.
        ''' </summary>
        Private Shared Sub SetSandPropertiesFromDataset(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            s.SoilType = 0 : s.Model = 1 : s.PYmodel = 1 : s.FrictionAngle = 32 : s.Cohesion = 0 : s.UnitWeightTotal = 19
            s.ElasticModulus = 30000 : s.kReese = 10000 : s.ModulusExponent = 0.5

            ' Size-based properties
            If desc.Contains("fine sand") Then
                s.FrictionAngle = 30 : s.ElasticModulus = 25000 : s.SandCharacter = 0
            ElseIf desc.Contains("medium sand") Then
                s.FrictionAngle = 32 : s.ElasticModulus = 30000 : s.SandCharacter = 1
            ElseIf desc.Contains("coarse sand") Then
                s.FrictionAngle = 34 : s.ElasticModulus = 35000 : s.SandCharacter = 2
            End If

            ' Composition-based adjustments
            If desc.Contains("silty sand") Then
                s.Cohesion = 2 : s.FrictionAngle = 30 : s.ElasticModulus = 25000
            ElseIf desc.Contains("clayey sand") Then
                s.Cohesion = 5 : s.FrictionAngle = 28 : s.ElasticModulus = 22000
            ElseIf desc.Contains("clean sand") Then
                s.Cohesion = 0 : s.FrictionAngle = 34 : s.ElasticModulus = 32000
            End If

            s.NormalisedOcr = 0.5 : s.KoNormallyConsolidated = 1 - Math.Sin(RAD(s.FrictionAngle)) : s.FRpeak = s.FrictionAngle : s.ConstantVolumeFrictionAngle = s.FrictionAngle
        End Sub

        ''' <summary>
        ''' Several modifiers multiply ElasticModulus, so their effects compound: loose fill sand
        ''' gets 30000 × 0.5 × 0.7 = 10500 before the final bounds.
        ''' </summary>
        Private Shared Sub ApplyDatasetModifiers(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            ApplyConsistencyModifiers(s, desc)
            ApplySpecialConditions(s, desc)
            ApplyWeatheringConditions(s, desc)
            ApplyEnvironmentalConditions(s, desc)
        End Sub

        ''' <summary>
        ''' Each branch applies at most one consistency term per soil family. Phrases that contain
        ''' shorter ones are tested first or excluded, since "very soft" contains "soft". "firm to
        ''' stiff" takes the firm branch because firm is tested first.
        ''' </summary>
        Private Shared Sub ApplyConsistencyModifiers(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            If s.SoilType = 1 Then ' Clay
                If desc.Contains("very soft") Then
                    ' Base clay Su 80 becomes Max(12, 8) = 12; organic clay at 15 would give 2.25
                    ' and is floored to 8.
                    s.UndrainedShearStrength = Math.Max(s.UndrainedShearStrength * 0.15, 8)
                    s.ElasticModulus = Math.Max(s.ElasticModulus * 0.25, 2000)
                    s.e50 = 0.08
                    s.UnitWeightTotal = Math.Max(s.UnitWeightTotal - 2, 14)
                ElseIf desc.Contains("soft") And Not desc.Contains("very soft") Then
                    s.UndrainedShearStrength = Math.Max(s.UndrainedShearStrength * 0.3, 15)
                    s.ElasticModulus = Math.Max(s.ElasticModulus * 0.4, 4000)
                    s.e50 = 0.06
                    s.UnitWeightTotal = Math.Max(s.UnitWeightTotal - 1, 15)
                ElseIf desc.Contains("firm") Then
                    s.UndrainedShearStrength = s.UndrainedShearStrength * 0.7
                    s.ElasticModulus = s.ElasticModulus * 0.7
                    s.e50 = 0.03
                ElseIf desc.Contains("stiff") And Not desc.Contains("very stiff") Then
                    ' Base clay Su 80 becomes 144 and E 20000 becomes 30000, with OCR raised to at
                    ' least 1.5.
                    s.UndrainedShearStrength = s.UndrainedShearStrength * 1.8
                    s.ElasticModulus = s.ElasticModulus * 1.5
                    s.PYmodel = 4
                    s.e50 = 0.015
                    s.OCR = Math.Max(s.OCR, 1.5)
                ElseIf desc.Contains("very stiff") Then
                    s.UndrainedShearStrength = s.UndrainedShearStrength * 2.5
                    s.ElasticModulus = s.ElasticModulus * 2
                    s.PYmodel = 4
                    s.e50 = 0.008
                    s.OCR = Math.Max(s.OCR, 2.0)
                ElseIf desc.Contains("hard") Then
                    s.UndrainedShearStrength = s.UndrainedShearStrength * 3.5
                    s.ElasticModulus = s.ElasticModulus * 2.5
                    s.PYmodel = 4
                    s.e50 = 0.005
                    s.OCR = Math.Max(s.OCR, 3.0)
                End If

            ElseIf s.SoilType = 0 Or s.SoilType = 3 Then ' Sand or Gravel
                ' "medium dense" is tested before "dense" because it contains that word, and it
                ' keeps the type defaults.
                If desc.Contains("very loose") Then
                    s.FrictionAngle = Math.Max(s.FrictionAngle - 8, 24) : s.ElasticModulus = s.ElasticModulus * 0.25 : s.UnitWeightTotal = s.UnitWeightTotal * 0.85
                ElseIf desc.Contains("loose") And Not desc.Contains("very loose") Then
                    s.FrictionAngle = Math.Max(s.FrictionAngle - 4, 27) : s.ElasticModulus = s.ElasticModulus * 0.5 : s.UnitWeightTotal = s.UnitWeightTotal * 0.9
                ElseIf desc.Contains("medium dense") Or desc.Contains("compact") Then
                    ' Use defaults
                ElseIf desc.Contains("dense") And Not desc.Contains("very dense") Then
                    ' Base sand 32 degrees, E 30000 and unit weight 19 become 36, 48000 and 19.95.
                    s.FrictionAngle = s.FrictionAngle + 4 : s.ElasticModulus = s.ElasticModulus * 1.6 : s.UnitWeightTotal = s.UnitWeightTotal * 1.05
                ElseIf desc.Contains("very dense") Then
                    s.FrictionAngle = s.FrictionAngle + 8 : s.ElasticModulus = s.ElasticModulus * 2.2 : s.UnitWeightTotal = s.UnitWeightTotal * 1.12
                End If

            ElseIf s.SoilType = 5 Then ' Rock
                ' "very weak" is tested first because it contains "weak"; "strong" excludes "very
                ' strong" for the same reason.
                If desc.Contains("very weak") Then
                    s.Cohesion = s.Cohesion * 0.1 : s.RockQu = s.RockQu * 0.2 : s.ElasticModulus = s.ElasticModulus * 0.1 : s.Bond = s.Bond * 0.1
                    s.RQD = Math.Min(s.RQD, 20)
                ElseIf desc.Contains("weak") Then
                    s.Cohesion = s.Cohesion * 0.3 : s.RockQu = s.RockQu * 0.4 : s.ElasticModulus = s.ElasticModulus * 0.3 : s.Bond = s.Bond * 0.3
                    s.RQD = Math.Min(s.RQD, 40)
                ElseIf desc.Contains("strong") And Not desc.Contains("very strong") Then
                    s.Cohesion = s.Cohesion * 1.5 : s.RockQu = s.RockQu * 1.5 : s.ElasticModulus = s.ElasticModulus * 1.5 : s.Bond = s.Bond * 1.5
                    s.RQD = Math.Max(s.RQD, 80)
                ElseIf desc.Contains("very strong") Then
                    s.Cohesion = s.Cohesion * 2.0 : s.RockQu = s.RockQu * 2.0 : s.ElasticModulus = s.ElasticModulus * 2.0 : s.Bond = s.Bond * 2.0
                    s.RQD = Math.Max(s.RQD, 95)
                End If
            End If
        End Sub

        Private Shared Sub ApplySpecialConditions(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            ' Organic content
            If desc.Contains("organic") Or desc.Contains("peat") Then
                ' "with organic" means inclusions and gets milder scaling; any other organic or
                ' peat mention applies the hard caps below.
                If desc.Contains("with organic") Then ' Organic inclusions vs organic soil
                    ' Example: base sand at 19 and 30000 ends at 18 and 24000, with friction
                    ' capped at 25.
                    s.UnitWeightTotal = Math.Min(s.UnitWeightTotal, 18) : s.ElasticModulus *= 0.8
                    If s.SoilType = 1 Then
                        s.UndrainedShearStrength *= 0.8 : s.e50 = Math.Max(s.e50, 0.02)
                    Else
                        s.FrictionAngle = Math.Min(s.FrictionAngle, 25) : s.Cohesion = Math.Min(s.Cohesion, 10)
                    End If
                Else ' Organic soils
                    ' Caps rather than factors, so organic soil never exceeds 16 unit weight or
                    ' 8000 modulus at this stage.
                    s.UnitWeightTotal = Math.Min(s.UnitWeightTotal, 16) : s.ElasticModulus = Math.Min(s.ElasticModulus, 8000)
                    If s.SoilType = 1 Then
                        s.UndrainedShearStrength = Math.Min(s.UndrainedShearStrength, 30) : s.e50 = Math.Max(s.e50, 0.04)
                    Else
                        s.FrictionAngle = Math.Min(s.FrictionAngle, 25) : s.Cohesion = Math.Min(s.Cohesion, 10)
                    End If
                End If
            End If

            ' Fill material
            If desc.Contains("fill") Or desc.Contains("made ground") Or desc.Contains("artificial") Then
                ' OCR goes back to 1, though a glacial term in ApplyEnvironmentalConditions later
                ' raises it to at least 2.
                s.ElasticModulus = s.ElasticModulus * 0.7 : s.OCR = 1.0
                If s.SoilType = 0 Then s.Cohesion = Math.Max(s.Cohesion, 5)
            End If

            ' Cemented soils
            If desc.Contains("cemented") Or desc.Contains("indurated") Then
                ' Sets a cohesion floor of 50 for any type; sand then gets a flat 100.
                s.Cohesion = Math.Max(s.Cohesion, 50) : s.ElasticModulus = s.ElasticModulus * 1.5
                If s.SoilType = 0 Then s.Cohesion = 100
                If s.SoilType = 1 Then
                    If desc.Contains("moderately cemented") Then s.UndrainedShearStrength *= 1.5
                    ' "strongly lime cemented" is tested first because it also contains "lime
                    ' cemented"; the two are exclusive, but "moderately cemented" can stack with
                    ' either.
                    If desc.Contains("strongly lime cemented") Then
                        s.UndrainedShearStrength *= 2.25
                    ElseIf desc.Contains("lime cemented") Then
                        s.UndrainedShearStrength *= 1.4
                    End If
                End If
            End If

            ' Additional terms that can affect properties
            If desc.Contains("shell") Or desc.Contains("shells") Then s.FrictionAngle = s.FrictionAngle + 2 : s.ElasticModulus = s.ElasticModulus * 1.2
            ' In a single-line If every colon-separated statement is conditional, so both the
            ' friction cut and the modulus factor apply only when mica is mentioned.
            If desc.Contains("mica") Or desc.Contains("micaceous") Then s.FrictionAngle = s.FrictionAngle - 2 : s.ElasticModulus = s.ElasticModulus * 0.9
        End Sub

        ''' <summary>
        ''' Acts only on rock and compounds with the strength factors already applied: granite
        ''' RockQu 4000, "weak" gives 1600, then "highly weathered" gives 240.
        ''' </summary>
        Private Shared Sub ApplyWeatheringConditions(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            If s.SoilType = 5 Then ' Rock weathering
                If desc.Contains("completely weathered") Or desc.Contains("extremely weathered") Then
                    ' SoilType 4 changes the final pass: it shares the rock stiffness case but
                    ' gets its own colour and kReese fallback, and skips the rock PYmodel and
                    ' RockQu fallback.
                    s.SoilType = 4 ' Convert to weak rock
                    s.Model = 1
                    s.Cohesion = s.Cohesion * 0.05 : s.ElasticModulus = s.ElasticModulus * 0.1 : s.RockQu = s.RockQu * 0.1 : s.Bond = s.Bond * 0.05
                    s.RQD = 0
                ElseIf desc.Contains("highly weathered") Then
                    s.Cohesion = s.Cohesion * 0.1 : s.ElasticModulus = s.ElasticModulus * 0.2 : s.RockQu = s.RockQu * 0.15 : s.Bond = s.Bond * 0.1
                    s.RQD = 15
                ElseIf desc.Contains("moderately weathered") Then
                    s.Cohesion = s.Cohesion * 0.4 : s.ElasticModulus = s.ElasticModulus * 0.5 : s.RockQu = s.RockQu * 0.5 : s.Bond = s.Bond * 0.4
                    s.RQD = 40
                ElseIf desc.Contains("slightly weathered") Then
                    s.Cohesion = s.Cohesion * 0.8 : s.ElasticModulus = s.ElasticModulus * 0.8 : s.RockQu = s.RockQu * 0.8 : s.Bond = s.Bond * 0.8
                    s.RQD = 70
                ElseIf desc.Contains("fresh") Or desc.Contains("sound") Then
                    ' Reached only when no weathering grade is named.
                    s.RQD = 90
                End If
            End If
        End Sub

        Private Shared Sub ApplyEnvironmentalConditions(ByRef s As EarthPressure.SoilLayer2, ByVal desc As String)
            ' Water content effects (subtle adjustments)
            If desc.Contains("saturated") Or desc.Contains("wet") Then
                ' Only granular soils get heavier; "dry" below lowers every type, including rock,
                ' and only when neither "saturated" nor "wet" appears.
                If s.SoilType = 0 Or s.SoilType = 3 Then s.UnitWeightTotal = s.UnitWeightTotal + 1.0 ' Granular soils
            ElseIf desc.Contains("dry") Then
                s.UnitWeightTotal = s.UnitWeightTotal - 1.0
            End If

            ' Marine/estuarine origin
            If desc.Contains("marine") Or desc.Contains("bay mud") Or desc.Contains("estuarine") Then
                ' Single-line If: all three caps apply only to clay, so marine sand or silt is
                ' unchanged.
                If s.SoilType = 1 Then s.UndrainedShearStrength = Math.Min(s.UndrainedShearStrength, 40) : s.ElasticModulus = Math.Min(s.ElasticModulus, 10000) : s.UnitWeightTotal = Math.Min(s.UnitWeightTotal, 16)
            End If

            ' Glacial origin
            If desc.Contains("glacial") Or desc.Contains("till") Then
                ' Applies to every soil type, not only clay, and stacks with the clay subtype's
                ' own glacial values: glacial clay E 40000 becomes 52000.
                s.Cohesion = Math.Max(s.Cohesion, 20) : s.ElasticModulus = s.ElasticModulus * 1.3 : s.OCR = Math.Max(s.OCR, 2.0)
            End If
        End Sub

        ''' <summary>
        ''' Sets derived values, bounds, colour and per-type fallbacks from the final state; it must
        ''' run after all modifiers.
        ''' </summary>
        Private Shared Sub FinalizeProperties(ByRef s As EarthPressure.SoilLayer2)
            ' Calculate derived properties
            s.KoNormallyConsolidated = 1 - Math.Sin(RAD(s.FrictionAngle)) : s.UnitWeightDry = s.UnitWeightTotal - 1.0 : s.NormalisedOcr = 0.8
            If s.SoilType = 1 AndAlso s.FrictionAngle = 0 Then s.FrictionAngle = 24
            ' Calculate critical state friction angle
            If s.ConstantVolumeFrictionAngle = 0 Then s.ConstantVolumeFrictionAngle = s.FrictionAngle
            ' Only fires when FRpeak is still zero. Example: a 25 degree angle gives atan(tan 25°
            ' / 1.5) = atan(0.311), about 17.3 degrees.
            If s.SoilType = 1 And s.FRpeak = 0 Then s.FRpeak = Math.Round(DEG(Math.Atan(Math.Tan(RAD(s.ConstantVolumeFrictionAngle)) / 1.5)), 1)

            ' Set hydraulic conductivity based on soil type
            s.Krm = 1 / 2 * 0.0001
            ' One value per type code, from 1e-9 for both rock codes up to 1e-3 for gravel; codes
            ' outside 0 to 5 get 1e-5.
            Select Case s.SoilType
                Case 1 : s.ShearStiffnessX = 0.00000001 ' Clay
                Case 2 : s.ShearStiffnessX = 0.000001 ' Silt
                Case 0 : s.ShearStiffnessX = 0.0001 ' Sand
                Case 3 : s.ShearStiffnessX = 0.001 ' Gravel
                Case 4, 5 : s.ShearStiffnessX = 0.000000001 ' Rock
                Case Else : s.ShearStiffnessX = 0.00001
            End Select
            ' The Z value is always 0.3 times X: gravel gives 0.001 and 0.0003.
            s.ShearStiffnessZ = s.ShearStiffnessX * 0.3

            ' Ensure reasonable bounds
            s.ElasticModulus = Math.Max(s.ElasticModulus, 1000) : s.UnitWeightTotal = Math.Max(s.UnitWeightTotal, 12) : s.FrictionAngle = Math.Max(s.FrictionAngle, 15)

            ' Clay-specific: undrained shear strength
            If s.SoilType = 1 Then s.UndrainedShearStrength = Math.Max(s.UndrainedShearStrength, 5)

            ' Each type code 0 to 5 gets a fixed display colour; other codes keep whatever colour
            ' the layer already had.
            If s.SoilType = 0 Then s.Color = Color.FromArgb(255, 229, 204)
            If s.SoilType = 1 Then s.Color = Color.FromArgb(243, 223, 241)
            If s.SoilType = 2 Then s.Color = Color.FromArgb(234, 209, 220)
            If s.SoilType = 3 Then s.Color = Color.FromArgb(217, 210, 233)
            If s.SoilType = 4 Then s.Color = Color.FromArgb(251, 214, 211)
            If s.SoilType = 5 Then s.Color = Color.FromArgb(204, 229, 255)
            ' The final dry unit weight equals the total, and the constant-volume angle follows
            ' the friction angle after the floor above.
            s.UnitWeightDry = s.UnitWeightTotal : s.ConstantVolumeFrictionAngle = s.FrictionAngle

            s.Krm = (1 / 2) * 0.0001

            ' Clay is always left in undrained mode here, whatever the modifiers did.
            If s.SoilType = 1 Then
                If s.FRpeak = 0 Then s.FRpeak = Math.Round(DEG(Math.Atan(RAD(s.ConstantVolumeFrictionAngle) / 1.5)), 1)
                s.IsUndrained = True : s.IsDrained = False
                If s.e50 = 0 Then s.e50 = 0.02
            End If

            ' The fallbacks in this and the following blocks replace only values that are exactly
            ' zero; nonzero values from the setters stay.
            If s.SoilType = 0 Then
                If s.kReese = 0 Then s.kReese = 10000
                If s.ModulusExponent = 0 Then s.ModulusExponent = 0.5
            End If

            If s.SoilType = 4 Then
                If s.kReese = 0 Then s.kReese = 15000
                If s.ModulusExponent = 0 Then s.ModulusExponent = 0.5
            End If

            If s.SoilType = 3 Then
                If s.kReese = 0 Then s.kReese = 25000
                If s.ModulusExponent = 0 Then s.ModulusExponent = 0.5
            End If

            If s.SoilType = 2 Then
                If s.kReese = 0 Then s.kReese = 8000
                ' Silt is forced back to PYmodel 2 regardless of earlier changes.
                s.PYmodel = 2
                If s.ModulusExponent = 0 Then s.ModulusExponent = 0.7
            End If

            If s.SoilType = 5 Then
                ' A rock layer with no compressive strength gets twice its cohesion; PYmodel is
                ' forced to 5.
                If s.RockQu = 0 Then s.RockQu = 2 * s.Cohesion
                s.PYmodel = 5
            End If

        End Sub

        ' Utility methods
        Private Shared Function ContainsAnyPattern(ByVal text As String, ByVal patterns As String()) As Boolean
            ' Stops at the first pattern found; an empty pattern list returns False.
            For Each pattern As String In patterns
                If text.Contains(pattern) Then Return True
            Next
            Return False
        End Function

        Private Shared Function TruncateDescription(ByVal description As String, ByVal maxLength As Integer) As String
            ' With maxLength 50, a longer text is cut at its last space within the first 50
            ' characters if that space lies past index 40; a last space at index 44 gives 44
            ' characters. Otherwise, including text with no space (index -1), it returns the first
            ' 47 characters plus "...".
            If description.Length <= maxLength Then Return description
            Dim truncated = description.Substring(0, maxLength).LastIndexOf(" ")
            If truncated > maxLength * 0.8 Then Return description.Substring(0, truncated)
            Return description.Substring(0, maxLength - 3) & "..."
        End Function

        ''' <summary>
        ''' Degree and radian conversions used by the Ko and peak-angle formulas.
        ''' </summary>
        Private Shared Function RAD(ByVal degrees As Double) As Double
            Return degrees * Math.PI / 180.0
        End Function

        Private Shared Function DEG(ByVal radians As Double) As Double
            Return radians * 180.0 / Math.PI
        End Function

        Public Shared Function ProcessSoilDescriptions(ByVal descriptions As String(),
                                               ByVal Optional startDepth As Double = 0.0,
                                               ByVal Optional layerThickness As Double = 2.0,
                                               ByVal Optional gwtDepth As Double = 3.0) As List(Of EarthPressure.SoilLayer2)
            Dim soils As New List(Of EarthPressure.SoilLayer2)

            ' Each description becomes one layer in input order; an empty array returns an empty
            ' list.
            For i As Integer = 0 To descriptions.Length - 1
                ' Each layer is evaluated at its mid-thickness: with start 0 and thickness 2, the
                ' third layer (i = 2) uses depth 5.
                Dim depth As Double = startDepth + (i * layerThickness) + (layerThickness / 2.0)
                Dim layerSoil As EarthPressure.SoilLayer2 = CreateSoilFromDatasetDescription(descriptions(i), depth, gwtDepth)
                ' Prefixes the possibly truncated name with a 1-based layer index, for example
                ' "L3_".
                layerSoil.Name = "L" & (i + 1).ToString & "_" & layerSoil.Name ' Enhance soil name with layer info
                soils.Add(layerSoil)
            Next

            Return soils
        End Function

        Public Shared Function ProcessSingleDescription(ByVal description As String,
                                                ByVal Optional depth As Double = 5.0,
                                                ByVal Optional gwtDepth As Double = 3.0) As EarthPressure.SoilLayer2
            ' Passes no ForceSoilType, so the type comes from the text alone.
            Return CreateSoilFromDatasetDescription(description, depth, gwtDepth)
        End Function


    End Class

End Module
