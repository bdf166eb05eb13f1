' Builds an EarthPressure.SoilLayer2 from a geology code, an optional free-text secondary
' description and a groundwater depth, then lets matching formation-parameter rows in a DingoFile
' refine it. CreateSoilFromCode runs in strict stages: generic defaults, an overburden stress
' estimate from the layer depths, and a per-formation Select Case that sets base values and
' refines them from keywords. After that come exact suffix codes, type-dependent derived values
' and finally the parameter rows. Each stage overwrites what earlier stages set, so moving a step
' changes results. ApplyParametersToSoil repackages a Dingo parameter row, the file's geology
' layers, groundwater level and piles into the borehole-import types and hands them, with the
' soil, to BoreholeRowExtractor.ApplyParametersToSoil.
Imports HelixPile.MODsoils
Imports System.Text.RegularExpressions
Imports System.Text.Json
Partial Module MOD_ImportDingo
    Partial Public Class DingoImporter
        ''' <summary>
        ''' Create soil from geology code based on formation_parameters.csv
        ''' </summary>
        Public Shared Function CreateSoilFromCode(ByRef d As DingoFile, ByVal mainCode As String, ByRef geo As GeologyLayer, ByVal gwtDepth As Double, Optional ByVal secondaryCode As String = "", Optional ByVal locationId As String = "") As EarthPressure.SoilLayer2
            ' mainCode must not be Nothing, because it is searched for an underscore a few steps
            ' later. nm keeps the whole code, including any suffix after an underscore. The LMBE
            ' sub-cases, the HEHI_NTL and HEHI_OSB checks, the colour lookup and the parameter
            ' lookup by geology code all compare against this full form, not the shortened one.
            Dim nm As String = mainCode

            Dim newSoil As New EarthPressure.SoilLayer2()
            ' The layer name joins the main code and the description with an underscore, e.g.
            ' "MMG" and "weak mudstone" give "MMG_weak mudstone"; with an empty description the
            ' name is just the code. Several keyword tests below read this name, so descriptive
            ' words count whether they come from the code or from the description. secondaryCode
            ' must not be Nothing, since many branches call ToLower or Contains on it directly.
            newSoil.Name = nm & If(String.IsNullOrEmpty(secondaryCode), "", $"_{secondaryCode}")

            ' Initialize all values with defaults
            newSoil.Pref = 100
            ' These generic defaults are written before the formation branch so that any branch
            ' may overwrite them. Values a branch leaves alone, such as the hammer setting and
            ' Poisson's ratio, keep these numbers for every code.
            newSoil.EurRatio = 3 ' Default eref/pref ratio
            newSoil.PoissonRatio = 0.3 ' Default Poisson's ratio
            newSoil.PYmodel = 1 ' Default PY model
            newSoil.ModulusExponent = 0.5 ' Default power for modulus
            newSoil.nHammer = 70 ' Default SPT hammer type
            newSoil.OCR = 1.0

            ' Set density parameters
            Dim nmSoil As String = nm
            ' nmSoil is the main code cut at its first underscore, so "HEHI_NTL" and "LMBE_C" are
            ' classified by the part before it ("HEHI", "LMBE"). A code without an underscore is
            ' used unchanged.
            If nmSoil.Contains("_") Then nmSoil = nmSoil.Substring(0, nmSoil.IndexOf("_"))

            ' nmSoilLower is the lower-cased combined name (code plus description), not the
            ' lower-cased nmSoil. The weathering and strength keyword tests below therefore match
            ' words from the description case-insensitively.
            Dim nmSoilLower As String = newSoil.Name.ToLower()

            ' The stress estimate runs only for a layer with a known top depth greater than zero;
            ' otherwise SVeff and SVtot are left as the new SoilLayer2 holds them.
            If geo IsNot Nothing AndAlso geo.TopDepth.HasValue AndAlso (geo.TopDepth > 0) Then
                ' Worked example with top 2, base 6 and groundwater at 3: ztop = 7, zbase = 6,
                ' avgDepth = 6.5, depth_wrt_existingGL = 8.5 and zStress = 4.25. Total stress is
                ' then 19 × 4.25 = 80.75, and effective stress is 80.75 − 10 × (4.25 − 3) = 68.25.
                Dim ztop As Double = geo.TopDepth.Value + 5
                Dim zbase As Double = geo.TopDepth.Value

                ' Without a base depth, zbase stays equal to the top depth, so avgDepth becomes
                ' top + 2.5 (e.g. top 4 gives avgDepth 6.5 and depth 10.5).
                If geo.BaseDepth.HasValue Then zbase = geo.BaseDepth.Value

                Dim avgDepth As Double = (ztop + zbase) / 2
                Dim depth_wrt_existingGL As Double = geo.TopDepth.Value + avgDepth
                Dim zStress As Double = 0.5 * (depth_wrt_existingGL)
                ' A fixed 19 is used here, not the formation-specific UnitWeightTotal, because
                ' this block runs before the formation branch has chosen one.
                Dim gtVal As Double = 19 * (zStress)
                ' Math.Max keeps the water term from going negative. When zStress is at or above
                ' gwtDepth, the effective value equals the total one.
                Dim gdVal As Double = gtVal - 10 * Math.Max(0, zStress - gwtDepth)

                newSoil.SVeff = gdVal
                newSoil.SVtot = gtVal

            End If

            ' Set before the branch so the lookup serves every code. Branches such as WHCK, CRAG,
            ' TAB and the MMG rock variants replace it with their own number.
            newSoil.KnownSoilType = GetGeologyKnownSoil(nmSoil)

            ' Map geology codes to soil parameters
            Select Case nmSoil
                ' Each branch writes its base values, may call AdjustSoilForSecondaryCode with
                ' nine per-formation numbers, and then applies keyword rules. Later assignments in
                ' a branch win, so the order of the keyword tests decides which values survive.
                ' Matching on nmSoil is exact and case-sensitive; anything unlisted falls to Case
                ' Else.
                Case "TOP" ' Topsoil, Typically 0.3 m thick loose brown silty SAND and gravel
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 28
                    newSoil.Cohesion = 0
                    newSoil.UnitWeightTotal = 16
                    newSoil.ElasticModulus = 10000

                Case "MGR" ' Made ground
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 30
                    newSoil.Cohesion = 1
                    newSoil.UnitWeightTotal = 18
                    newSoil.ElasticModulus = 20000
                    newSoil.ModulusExponent = 0.5
                    ' The description alone decides this: made ground described as clay or
                    ' cohesive gets cohesion 5 instead of 1.
                    If secondaryCode.ToLower.Contains("clay") Or secondaryCode.ToLower.Contains("cohesive") Then newSoil.Cohesion = 5
                    If nmSoil.Contains("soft") And nmSoil.Contains("clay") Then
                        newSoil.UndrainedShearStrength = 20
                        newSoil.FrictionAngle = 20
                        newSoil.SoilType = 1
                        newSoil.Cohesion = 0
                        newSoil.UnitWeightTotal = 16
                        newSoil.ElasticModulus = 10000
                        newSoil.ModulusExponent = 6
                    End If

                Case "HEAD" ' Head Deposits or ALV
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 32
                    newSoil.Cohesion = 1
                    newSoil.UnitWeightTotal = 18
                    newSoil.ElasticModulus = 15000
                    newSoil.ModulusExponent = 0.6
                    ' The kReese set here is replaced by the type default at the end of the method
                    ' (10000 for type 0). It survives only if the layer ends up as type 1 or 5,
                    ' which receive no kReese default.
                    newSoil.kReese = 15000
                    ' AdjustSoilForSecondaryCode receives the layer and the description together
                    ' with nine formation-specific numbers. Every SoilType test after such a call
                    ' sees the type it leaves, so code placed after the call refines its outcome.
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 32, 25, 24, 40, 50, 40, 40000, 25000, 60000)
                Case "TRD", "ITDU", "SUPD" ' triassic sand
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 32
                    newSoil.Cohesion = 0
                    newSoil.UnitWeightTotal = 19
                    newSoil.ElasticModulus = 30000
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 32, 26, 22, 40, 40, 35, 30000, 20000, 60000)
                    If newSoil.ToString.Contains("loam") Then newSoil.FrictionAngle = 28 : newSoil.UnitWeightTotal = 16

                Case "ALV" ' ALV - Alluvial (sand, gravel, clay, silt)
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 32
                    newSoil.Cohesion = 0
                    newSoil.UnitWeightTotal = 19
                    newSoil.ElasticModulus = 30000
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 32, 26, 22, 40, 40, 25, 30000, 20000, 50000)
                    If nmSoil.Contains("loam") Then newSoil.FrictionAngle = 28 : newSoil.UnitWeightTotal = 16


                    ' This refinement runs only if AdjustSoilForSecondaryCode has made the layer
                    ' type 3. Unit weight is reset to 18 first. "fine" takes precedence over
                    ' "loose" because of the ElseIf; e.g. if phi and E are 32 and 30000 after the
                    ' adjustment, a fine sand ends at 30 and 20000.
                    If newSoil.SoilType = 3 Then ' for sand.  adjust a bit for fines and loose
                        newSoil.UnitWeightTotal = 18
                        If secondaryCode.ToLower.Contains("fine") Then
                            newSoil.FrictionAngle -= 2
                            newSoil.ElasticModulus -= 10000
                        ElseIf secondaryCode.ToLower.Contains("loose") Then
                            newSoil.FrictionAngle -= 2
                            newSoil.UnitWeightTotal = 17
                            newSoil.ElasticModulus -= 15000
                        End If
                    ElseIf newSoil.SoilType = 0 Then
                    End If

                Case "RTD" ' Bunter sand and gravel (Triassic)
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 32
                    newSoil.Cohesion = 0
                    newSoil.UnitWeightTotal = 19
                    newSoil.ElasticModulus = 30000
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 30, 26, 22, 38, 40, 35, 30000, 20000, 45000)
                    ' This compares the whole lower-cased description against three exact phrases.
                    ' Any other wording, even one containing "sand and gravel" among other words,
                    ' keeps the values from the adjustment.
                    Select Case secondaryCode.ToLower
                        Case "sand and gravel", "gravel and sand", "very dense brown fine to coarse gravel with medium to coarse sand"
                            ' A matching phrase turns the layer into type 3 with Model 2, a 39
                            ' degree angle and E 60000, replacing whatever the adjustment chose.
                            newSoil.FrictionAngle = 39
                            newSoil.eRF = 6
                            newSoil.rF = 0.4
                            newSoil.SoilType = 3
                            newSoil.Model = 2
                            newSoil.ElasticModulus = 60000
                            newSoil.PYmodel = 1
                            ' "very dense" is tested before "dense" because the longer phrase also
                            ' contains the shorter. The long phrase in the list takes this path
                            ' and ends with phi 42, E 80000 and a unit weight 2 higher than
                            ' before.
                            If secondaryCode.ToLower.Contains("very dense") Then
                                newSoil.FrictionAngle += 3
                                newSoil.UnitWeightTotal += 2
                                newSoil.ElasticModulus = 80000
                            ElseIf secondaryCode.ToLower.Contains("dense") Then
                                newSoil.FrictionAngle += 3
                                newSoil.UnitWeightTotal += 2
                                newSoil.ElasticModulus = 70000
                            End If
                    End Select

                Case "BOC" ' Biogenic origin clay - typically peaty or organic
                    newSoil.SoilType = 1

                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 32
                    newSoil.Cohesion = 5
                    newSoil.UndrainedShearStrength = 50
                    newSoil.UnitWeightTotal = 21
                    newSoil.ElasticModulus = 25000
                    newSoil.ModulusExponent = 0.8

                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 30, 26, 22, 38, 40, 35, 30000, 20000, 45000)
                    ' This runs after the adjustment and only while the layer is still clay. An
                    ' undrained strength of exactly 150 is moved to 120; any other value is kept.
                    If newSoil.SoilType = 1 Then
                        If newSoil.UndrainedShearStrength = 150 Then newSoil.UndrainedShearStrength = 120 ' we dont have 150 in bore logs.  There are two 120's and 170's so change

                        If nmSoil.Contains("firm to very stiff") Then newSoil.UndrainedShearStrength = 140 : newSoil.ElasticModulus = 30000

                    End If

                Case "LTILL", "TILL" ' Glacial till
                    newSoil.SoilType = 0 ' Sand
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 35
                    newSoil.Cohesion = 15
                    newSoil.UnitWeightTotal = 21
                    newSoil.ElasticModulus = 40000
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 38, 28, 24, 40, 120, 80, 45000, 30000, 60000)

                Case "GLT" ' Gault Clay
                    ' Gault clay is set as type 4 with Model 0. Cohesion, angle and undrained
                    ' strength are written again further down, so 20, 25 and 100 are the effective
                    ' base values.
                    newSoil.SoilType = 4
                    newSoil.Model = 0
                    newSoil.FrictionAngle = 25
                    newSoil.UndrainedShearStrength = 50
                    newSoil.UnitWeightTotal = 19.5
                    ' This dry unit weight does not last, because after the branch UnitWeightDry
                    ' is set equal to UnitWeightTotal (19.5 here) for every layer.
                    newSoil.UnitWeightDry = 16
                    newSoil.ElasticModulus = 250000
                    newSoil.MC = 28
                    newSoil.PIindex = 45 ' High plasticity
                    newSoil.InitialVoidRatio = 0.8
                    newSoil.Cc = 0.15
                    newSoil.OCR = 1.6

                    newSoil.Cohesion = 20
                    newSoil.FrictionAngle = 25
                    newSoil.UndrainedShearStrength = 100
                    ' Both keyword tests can fire, and "weathered" runs last, so it wins on
                    ' cohesion and angle. Intact gives c 75, phi 25/1.3 ≈ 19.2 and su 250/1.36 ≈
                    ' 183.8. Weathered gives c 10, phi 30/1.3 ≈ 23.1, Model 1, E 50000 and
                    ' exponent 0.8.
                    If nmSoilLower.Contains("intact") Then newSoil.Cohesion = 75 : newSoil.FrictionAngle = 25 / 1.3 : newSoil.UndrainedShearStrength = 250 / 1.36
                    If nmSoilLower.Contains("weathered") Then newSoil.Cohesion = 10 : newSoil.FrictionAngle = 30 / 1.3 : newSoil.Model = 1 : newSoil.ElasticModulus = 50000 : newSoil.ModulusExponent = 0.8


                    ' FRpeak copies the final angle. The FRpeak derivation at the end of the
                    ' method fires only when FRpeak is 0, so it is skipped for this code.
                    newSoil.FRpeak = newSoil.FrictionAngle


                Case "WHCK" ' White hassock (Weald Clay)
                    ' This fixed KnownSoilType replaces the value looked up from the code before
                    ' the branch.
                    newSoil.KnownSoilType = 22
                    newSoil.SoilType = 4
                    newSoil.Model = 2
                    newSoil.FrictionAngle = 40
                    newSoil.Cohesion = 300
                    newSoil.UnitWeightTotal = 20
                    newSoil.ElasticModulus = 60000
                    newSoil.ModulusExponent = 0.9 'changed from 0.5 0ct 2022
                    newSoil.RatioErock_Side = 0.1
                    newSoil.rF = 0.25
                    newSoil.eRF = 3

                    ' "slightly weathered" and "moderately weathered" are tested before plain
                    ' "weathered" because both contain it. Without that order, every weathered
                    ' description would fall into the weakest case (c 50, E 30000).
                    If nmSoilLower.Contains("slightly weathered") Then
                        newSoil.Cohesion = 100
                        newSoil.FrictionAngle = 40
                        newSoil.ElasticModulus = 50000
                        newSoil.rF = 0.8
                        newSoil.eRF = 6
                        newSoil.ModulusExponent = 0.7 ' changed from 0.5 0ct 2022
                    ElseIf nmSoilLower.Contains("moderately weathered") Then
                        newSoil.Cohesion = 70
                        newSoil.FrictionAngle = 40
                        newSoil.ElasticModulus = 40000
                        newSoil.rF = 0.8
                        newSoil.eRF = 6
                        newSoil.ModulusExponent = 0.66 ' changed from 0.5 0ct 2022
                    ElseIf nmSoilLower.Contains("weathered") Then
                        newSoil.Cohesion = 50
                        newSoil.FrictionAngle = 40
                        newSoil.ElasticModulus = 30000
                        newSoil.rF = 0.8
                        newSoil.eRF = 6
                        newSoil.ModulusExponent = 0.5
                    End If
                    ' The lower-cased text is upper-cased again, so this is a case-insensitive
                    ' match. It runs after the weathering chain, overrides its cohesion, angle and
                    ' modulus, and switches to Model 1.
                    If nmSoilLower.ToUpper.Contains("SOLIFLUCTED") Then
                        newSoil.Cohesion = 10
                        newSoil.FrictionAngle = 23
                        newSoil.ElasticModulus = 20000
                        newSoil.Model = 1
                    End If

                Case "CRAG" ' Crag - weak rock type
                    newSoil.SoilType = 0
                    newSoil.Model = 1
                    newSoil.FrictionAngle = 36
                    newSoil.Cohesion = 5
                    newSoil.UnitWeightTotal = 19
                    newSoil.ElasticModulus = 35000
                    newSoil.KnownSoilType = 23

                Case "HOM" ' HOMEGROUND - rock
                    ' This rock type sets no RockQu of its own, so the rock rule at the end
                    ' derives RockQu = 2 × 45 = 90 if the field is still zero.
                    newSoil.SoilType = 5
                    newSoil.Model = 0
                    newSoil.FrictionAngle = 26
                    newSoil.UnitWeightTotal = 20
                    newSoil.ElasticModulus = 120000
                    newSoil.FrictionAngle = 26
                    newSoil.Cohesion = 45
                    newSoil.ModulusExponent = 0.8


                ' The base values describe a weak rock (type 4, Model 2). The rock word in the
                ' combined name then picks mudstone, siltstone or gypsum values, and one strength
                ' and weathering chain scales or replaces them.
                Case "MMG", "BAN" ' Mercia mudstone group, Branscombe mudstone and Sandstone
                    newSoil.SoilType = 4
                    newSoil.Model = 2
                    newSoil.FrictionAngle = 40
                    newSoil.UnitWeightTotal = 20
                    newSoil.ElasticModulus = 30000
                    newSoil.Cohesion = 200
                    newSoil.ModulusExponent = 0.5
                    newSoil.eRF = 6
                    newSoil.rF = 0.7

                    ' Mudstone is tested before siltstone and gypsum, so a description naming
                    ' several rocks takes the first in this order. The RockExactType 3 set here
                    ' routes the strength cases below.
                    If nmSoilLower.Contains("mudstone") Then
                        newSoil.Cohesion = 2500
                        newSoil.UnitWeightTotal = 22
                        newSoil.ElasticModulus = 500000
                        newSoil.ModulusExponent = 0.8
                        newSoil.SoilType = 5
                        newSoil.FrictionAngle = 25
                        newSoil.RockQu = 3000
                        newSoil.Bond = 500
                        newSoil.BondNails = 500
                        newSoil.BondConcreteWalls = 500
                        newSoil.RockExactType = 3
                        newSoil.RQD = 75
                        newSoil.KnownSoilType = 25
                        ' Mercia wording lowers bond, RockQu and cohesion (2500 to 500) but keeps
                        ' the other mudstone values.
                        If nmSoilLower.Contains("mercia") Then
                            newSoil.RockQu = 2000
                            newSoil.Bond = 300
                            newSoil.BondNails = 300
                            newSoil.BondConcreteWalls = 300
                            newSoil.Cohesion = 500
                        End If
                    ElseIf nmSoilLower.Contains("siltstone") Then
                        ' RockExactType 4 has no case in the strength Select Case blocks below, so
                        ' siltstone only receives the plain multipliers of whichever chain step
                        ' matches.
                        newSoil.Cohesion = 2500
                        newSoil.UnitWeightTotal = 22
                        newSoil.ElasticModulus = 500000
                        newSoil.ModulusExponent = 0.8
                        newSoil.SoilType = 5

                        newSoil.FrictionAngle = 35
                        newSoil.RockQu = 3000
                        newSoil.Bond = 500
                        newSoil.BondNails = 500
                        newSoil.BondConcreteWalls = 500
                        newSoil.RockExactType = 4
                        newSoil.RQD = 75

                        newSoil.KnownSoilType = 27
                        ' This is a case-sensitive test on the original name: upper-case CLAY
                        ' anywhere turns the siltstone into a type 1 clay with su 80, E 50000 and
                        ' bond 80.
                        If newSoil.Name.Contains("CLAY") Then
                            newSoil.SoilType = 1
                            newSoil.UndrainedShearStrength = 80
                            newSoil.ModulusExponent = 0.8

                            newSoil.Cohesion = 20
                            newSoil.FrictionAngle = 20
                            newSoil.ElasticModulus = 50000
                            newSoil.ModulusExponent = 0.8
                            newSoil.Bond = 80

                        ElseIf nmSoilLower.Contains("clay") Then
                            ' now find the position of the word clay
                            Dim posClay As Integer = nmSoilLower.IndexOf("clay")
                            Dim possiltstone As Integer = nmSoilLower.IndexOf("siltstone")

                            ' Lower-case clay only wins when it comes before siltstone in the
                            ' text. For example, "clay with siltstone bands" becomes clay, while
                            ' "siltstone with clay" stays rock.
                            If posClay < possiltstone Then
                                newSoil.SoilType = 1
                                newSoil.UndrainedShearStrength = 80
                                newSoil.ModulusExponent = 0.8

                                newSoil.Cohesion = 20
                                newSoil.FrictionAngle = 20
                                newSoil.ElasticModulus = 50000
                                newSoil.ModulusExponent = 0.8
                                newSoil.Bond = 80
                            End If

                        End If

                    ElseIf nmSoilLower.Contains("gypsum") Then
                        ' Gypsum sets RockExactType 36, the second code the strength cases handle.
                        ' Cohesion is assigned twice and ends at 2500. SoilType is not changed
                        ' here, so the layer keeps type 4 from the base values until a later rule
                        ' changes it.
                        newSoil.KnownSoilType = 28
                        newSoil.Cohesion = 1000
                        newSoil.UnitWeightTotal = 23
                        newSoil.FrictionAngle = 25
                        newSoil.Cohesion = 2500
                        newSoil.RockQu = 3000
                        newSoil.Bond = 600
                        newSoil.BondNails = 600
                        newSoil.ElasticModulus = 600000 ' according to the report on the cliftonville collapse
                        newSoil.BondConcreteWalls = 600
                        newSoil.RockExactType = 36
                        newSoil.RQD = 75
                    End If

                    ' "very weak" must be tested before "weak", which it contains. The multipliers
                    ' act on whatever rock values were chosen above; e.g. mudstone goes from c
                    ' 2500 to 250, phi 25 to 17.5, E 500000 to 50000 and RockQu 3000 to 300.
                    If nmSoilLower.Contains("very weak") Then
                        newSoil.Cohesion *= 0.1
                        newSoil.FrictionAngle *= 0.7
                        newSoil.ElasticModulus *= 0.1
                        newSoil.RockQu *= 0.1

                        newSoil.RQD = 20

                        ' After the multipliers, the rock type selects finer rules. Types other
                        ' than 3 and 36 keep just the multiplied values.
                        Select Case newSoil.RockExactType


                            Case 3 ' "brkn dark reddish brown very weak mudstone BGS MMG"
                                ' Mudstone cohesion is multiplied again by 0.25, e.g. 2500 × 0.1 ×
                                ' 0.25 = 62.5, or 500 × 0.1 × 0.25 = 12.5 for Mercia wording.
                                newSoil.Cohesion *= 0.25
                                If nmSoilLower.Contains("completely weathered") Then
                                    newSoil.SoilType = 4
                                    newSoil.Cohesion = 50
                                    newSoil.FrictionAngle = 30 / 1.7
                                    newSoil.ElasticModulus = 50000
                                    newSoil.ModulusExponent = 0.8 'changed 0ct 20202 from 0.5
                                    newSoil.Bond = 80
                                ElseIf nmSoilLower.Contains("highly weathered") Or nmSoilLower.Contains("extremely weathered") Then
                                    newSoil.SoilType = 4
                                    ' Math.Min keeps the lower of the cap and the already reduced
                                    ' value. For very weak mudstone, 62.5 stays 62.5, and phi 17.5
                                    ' stays 17.5 because 30/1.5 = 20.
                                    newSoil.Cohesion = Math.Min(150, newSoil.Cohesion)
                                    newSoil.FrictionAngle = Math.Min(30 / 1.5, newSoil.FrictionAngle)
                                    newSoil.Bond = 100
                                    newSoil.ElasticModulus = 50000
                                    newSoil.ModulusExponent = 0.8 'changed 0ct 20202 from 0.5
                                    newSoil.Model = 1 'ADDED OCT 20202
                                ElseIf nmSoilLower.Contains("highly to moderately weathered") Then
                                    ' The "highly to moderately weathered" phrase is tested before
                                    ' plain "moderately weathered", which the longer phrase also
                                    ' contains.
                                    newSoil.Cohesion = 375
                                    newSoil.FrictionAngle = 30
                                    newSoil.ElasticModulus = 80000
                                    newSoil.ModulusExponent = 0.5
                                    newSoil.Model = 1 'ADDED OCT 20202

                                    newSoil.Bond = 120
                                ElseIf nmSoilLower.Contains("moderately weathered") Then
                                    newSoil.ElasticModulus = 50000
                                    newSoil.SoilType = 4
                                    newSoil.ModulusExponent = 0.5
                                End If

                                ' Brecciation is checked after the weathering chain and overrides
                                ' its cohesion, angle and bond. "highly brecciated" comes first
                                ' because it contains "brecciated".
                                If nmSoilLower.Contains("highly brecciated") Then
                                    newSoil.Cohesion = 60
                                    newSoil.FrictionAngle = 30
                                    newSoil.SoilType = 4
                                    newSoil.Bond = 100

                                ElseIf nmSoilLower.Contains("brecciated") Then
                                    newSoil.SoilType = 4
                                    newSoil.Cohesion = 80
                                    newSoil.FrictionAngle = 30
                                    newSoil.Bond = 120
                                End If

                            Case 36 'SiltstoneAndMudstone VERY WEAK (the only papers that say this only gives curretn csg with err 2/3 pref 1/2 short london clay. just make it 50% more than could find locally in maj curt.
                                If nmSoilLower.Contains("completely weathered") Then
                                    newSoil.SoilType = 4
                                    newSoil.Cohesion = 20
                                    newSoil.FrictionAngle = 20
                                    newSoil.ElasticModulus = 50000
                                    newSoil.ModulusExponent = 0.8 'changed 0ct 20202 from 0.5
                                    newSoil.Bond = 80

                                ElseIf nmSoilLower.Contains("highly weathered") Then
                                    newSoil.SoilType = 4
                                    ' This caps cohesion at 120 and the angle at 30/1.3 ≈ 23.1
                                    ' while keeping any lower value the multipliers gave. For very
                                    ' weak gypsum, c 2500 × 0.1 = 250 drops to 120, and phi 25 ×
                                    ' 0.7 = 17.5 stays.
                                    newSoil.Cohesion = Math.Min(120, newSoil.Cohesion) '120 'quite il;; defined referring to the below...see GSL-GRE-0000-1004690
                                    newSoil.FrictionAngle = Math.Min(30 / 1.3, newSoil.FrictionAngle)
                                    newSoil.ElasticModulus = 50000
                                    newSoil.ModulusExponent = 0.8 'changed 0ct 20202 from 0.5
                                    newSoil.Model = 1

                                ElseIf nmSoilLower.Contains("highly to moderately weathered") Then
                                    ' 30 × 12.5 gives a cohesion of 375.
                                    newSoil.Cohesion = 30 * 12.5
                                    newSoil.FrictionAngle = 30
                                    newSoil.ElasticModulus = 80000
                                    newSoil.ModulusExponent = 0.5
                                    newSoil.Model = 1 'ADDED OCT 20202

                                    newSoil.Bond = 120
                                ElseIf nmSoilLower.Contains("slightly to moderately weathered") Then
                                    newSoil.ElasticModulus = 50000
                                    newSoil.Cohesion = 600
                                    newSoil.Bond = 400
                                    newSoil.RockQu = 3000
                                    newSoil.SoilType = 5
                                    newSoil.ModulusExponent = 0.5 'ADDED OCT 20202
                                    newSoil.RQD = 70

                                ElseIf nmSoilLower.Contains("moderately weathered") Then
                                    newSoil.ElasticModulus = 50000
                                    newSoil.Cohesion = 400
                                    newSoil.Bond = 300
                                    newSoil.RockQu = 2000
                                    newSoil.SoilType = 5
                                    newSoil.ModulusExponent = 0.5 'ADDED OCT 20202

                                End If


                        End Select

                    ElseIf nmSoilLower.Contains("weak") Then

                        ' Reached only when "very weak" did not match. The multipliers are milder;
                        ' e.g. mudstone goes from c 2500 to 500, phi 25 to 20, E 500000 to 100000
                        ' and RockQu 3000 to 600, with RQD 30.
                        newSoil.Cohesion *= 0.2
                        newSoil.FrictionAngle *= 0.8
                        newSoil.ElasticModulus *= 0.2 ' apr 21 05
                        newSoil.RockQu *= 0.2

                        newSoil.RQD = 30

                        Select Case newSoil.RockExactType


                            Case 3 ' brkn pink and purple layered and mottled slightly weathered to fresh weak mudstone BGS MMG
                                newSoil.KnownSoilType = 25

                                ' Inside the completely-weathered branch, the description is
                                ' tested again for highly and highly-to-moderately wording. The
                                ' Else case gives c 50, phi 30/1.7 ≈ 17.6 and Bond 80.
                                If nmSoilLower.Contains("completely weathered") Then

                                    If nmSoilLower.Contains("highly to moderately weathered") Then
                                        newSoil.SoilType = 4
                                        newSoil.Cohesion = 30 * 12.5
                                        newSoil.FrictionAngle = 30
                                        newSoil.ElasticModulus = 80000
                                        newSoil.ModulusExponent = 0.5
                                        newSoil.Model = 1 'ADDED OCT 20202

                                        newSoil.Bond = 120

                                    ElseIf nmSoilLower.Contains("highly weathered") Then
                                        newSoil.SoilType = 4
                                        ' Cap example for weak mudstone: c = min(180, 500) = 180,
                                        ' and phi = min(25, 20) = 20 because 30/1.2 = 25 and the
                                        ' weak multiplier already gave 20.
                                        newSoil.Cohesion = Math.Min(180, newSoil.Cohesion)
                                        newSoil.FrictionAngle = Math.Min(30 / 1.2, newSoil.FrictionAngle)
                                        newSoil.ElasticModulus = 50000
                                        newSoil.Model = 1
                                        newSoil.ModulusExponent = 0.5 'changed 0ct 20202 from 0.5
                                        newSoil.Bond = 100

                                    Else
                                        newSoil.SoilType = 4
                                        newSoil.Cohesion = 50
                                        newSoil.FrictionAngle = 30 / 1.7
                                        newSoil.ElasticModulus = 50000
                                        newSoil.ModulusExponent = 0.5 'changed 0ct 20202 from 0.5
                                        newSoil.Bond = 80
                                    End If


                                ElseIf nmSoilLower.Contains("highly weathered") Then
                                    newSoil.SoilType = 4
                                    newSoil.Cohesion = Math.Min(180, newSoil.Cohesion)
                                    newSoil.FrictionAngle = Math.Min(30 / 1.2, newSoil.FrictionAngle)
                                    newSoil.ElasticModulus = 50000
                                    newSoil.Model = 1
                                    newSoil.ModulusExponent = 0.5 'changed 0ct 20202 from 0.5
                                    newSoil.Bond = 100


                                ElseIf nmSoilLower.Contains("highly to moderately weathered") Then
                                    newSoil.SoilType = 4 'brown or grey or brn/grey lower lias clay
                                    newSoil.Cohesion = 30 * 12.5
                                    newSoil.FrictionAngle = 30
                                    newSoil.ElasticModulus = 80000
                                    newSoil.ModulusExponent = 0.5
                                    newSoil.Model = 1 'ADDED OCT 20202
                                    newSoil.Bond = 120
                                End If

                                ' As in the very weak case, brecciation overrides the weathering
                                ' result. 30/9 × 12 gives cohesion 40, and 30/1.5 gives phi 20.
                                If nmSoilLower.Contains("highly brecciated") Then
                                    newSoil.Cohesion = 65
                                    newSoil.SoilType = 4
                                    newSoil.Bond = 100
                                    newSoil.FrictionAngle = 30 / 1.5
                                ElseIf nmSoilLower.Contains("brecciated") Then
                                    newSoil.SoilType = 4
                                    newSoil.Cohesion = 30 / 9 * 12
                                    newSoil.FrictionAngle = 30 / 1.5
                                    newSoil.Bond = 120
                                End If

                            Case 36 'SiltstoneAndMudstone WEAK  (the only papers that say this only gives curretn csg with err 2/3 pref 1/2 short london clay. just make it 50% more than could find locally in maj curt.
                                If nmSoilLower.Contains("completely weathered") Then
                                    newSoil.SoilType = 4 'sandy silty clay superficial deposit
                                    newSoil.Cohesion = 20
                                    newSoil.FrictionAngle = 200
                                    newSoil.ElasticModulus = 50000
                                    newSoil.ModulusExponent = 0.8
                                    newSoil.Bond = 80

                                ElseIf nmSoilLower.Contains("highly weathered") Then
                                    newSoil.SoilType = 4
                                    newSoil.Cohesion = Math.Min(120, newSoil.Cohesion) '120 'quite il;; defined referring to the below...see GSL-GRE-0000-1004690
                                    newSoil.FrictionAngle = Math.Min(30 / 1.3, newSoil.FrictionAngle)
                                    newSoil.ElasticModulus = 50000
                                    newSoil.ModulusExponent = 0.8 'changed 0ct 20202 from 0.5
                                    newSoil.Model = 1

                                ElseIf nmSoilLower.Contains("highly to moderately weathered") Then
                                    newSoil.Cohesion = 30 * 12.5
                                    newSoil.FrictionAngle = 30
                                    newSoil.ElasticModulus = 80000
                                    newSoil.ModulusExponent = 0.5
                                    newSoil.Model = 1 'ADDED OCT 20202

                                    newSoil.Bond = 200
                                ElseIf nmSoilLower.Contains("slightly to moderately weathered") Then
                                    newSoil.ElasticModulus = 50000
                                    newSoil.Cohesion = 600
                                    newSoil.Bond = 400
                                    newSoil.RockQu = 3000
                                    newSoil.SoilType = 5
                                    newSoil.ModulusExponent = 0.5 'ADDED OCT 20202
                                    newSoil.RQD = 70

                                ElseIf nmSoilLower.Contains("slightly weathered moderately weak") Then
                                    ' This phrase is tested between the slightly-to-moderately and
                                    ' plain moderately weathered cases. It sets a low RockQu of
                                    ' 600 and RQD 50 with Model 1.
                                    newSoil.ElasticModulus = 45000
                                    newSoil.Cohesion = 400
                                    newSoil.Bond = 300
                                    newSoil.RockQu = 600
                                    newSoil.SoilType = 5
                                    newSoil.ModulusExponent = 0.7 'ADDED OCT 20202
                                    newSoil.Model = 1
                                    newSoil.RQD = 50

                                ElseIf nmSoilLower.Contains("moderately weathered") Then
                                    newSoil.ElasticModulus = 50000
                                    newSoil.Cohesion = 400
                                    newSoil.Bond = 300
                                    newSoil.RockQu = 2000
                                    newSoil.SoilType = 5
                                    newSoil.ModulusExponent = 0.5 'ADDED OCT 20202
                                    newSoil.RQD = 50
                                End If

                        End Select

                    ElseIf nmSoilLower.Contains("completely weathered") Then
                        ' From here on the chain covers descriptions without weak or very weak
                        ' wording. Completely weathered always sets RQD 0 and replaces mudstone or
                        ' gypsum values outright, e.g. mudstone gets c 50 and phi ≈ 17.6.
                        newSoil.RQD = 0
                        Select Case newSoil.RockExactType
                            Case 3
                                newSoil.SoilType = 4
                                newSoil.Cohesion = 50
                                newSoil.FrictionAngle = 30 / 1.7
                                newSoil.ElasticModulus = 50000
                                newSoil.ModulusExponent = 0.5
                                newSoil.Bond = 80

                            Case 36
                                newSoil.SoilType = 4
                                newSoil.Cohesion = 20
                                ' 30/1.2 gives 25 degrees.
                                newSoil.FrictionAngle = 30 / 1.2
                                newSoil.ElasticModulus = 50000
                                newSoil.ModulusExponent = 0.5
                                newSoil.Bond = 20
                        End Select

                    ElseIf nmSoilLower.Contains("highly weathered") Then
                        ' Highly weathered mudstone becomes type 4 with c 250, phi 30/1.4 ≈ 21.4,
                        ' E 60000 and RockQu 700. Other rock types are left untouched by this
                        ' branch.
                        Select Case newSoil.RockExactType
                            Case 3 'brkn grey or dark red weak mudstone BGS MMG
                                newSoil.SoilType = 4
                                newSoil.Cohesion = 250
                                newSoil.FrictionAngle = 30 / 1.4
                                newSoil.ModulusExponent = 0.5
                                newSoil.ElasticModulus = 60000
                                newSoil.Bond = 330
                                newSoil.RockQu = 700
                        End Select
                    ElseIf nmSoilLower.Contains("highly to moderately weathered") Then
                        Select Case newSoil.RockExactType
                            Case 3 ' (widely accepted value - brown or grrey or brn or grey lower lias clay highly to moderately weathered
                                newSoil.SoilType = 4
                                newSoil.Cohesion = 350
                                newSoil.FrictionAngle = 30
                                newSoil.ElasticModulus = 80000
                                newSoil.ModulusExponent = 0.5
                                newSoil.Bond = 150
                        End Select
                    ElseIf nmSoilLower.Contains("slightly to moderately weathered") Or nmSoilLower.Contains("fragmented") Then
                        ' This halves strength, stiffness, RockQu and bond for any rock type; e.g.
                        ' mudstone cohesion 2500 becomes 1250. "fragmented" descriptions take the
                        ' same path.
                        newSoil.Cohesion *= 0.5
                        newSoil.FrictionAngle *= 0.9
                        newSoil.ElasticModulus *= 0.5
                        newSoil.RockQu *= 0.5
                        newSoil.Bond *= 0.5
                        newSoil.RQD = 50
                    ElseIf nmSoilLower.Contains("slightly weathered") Then
                        ' This scales by 0.7, so slightly weathered mudstone keeps c 1750, E
                        ' 350000, RockQu 2100 and Bond 350.
                        newSoil.Cohesion *= 0.7
                        newSoil.FrictionAngle *= 0.9
                        newSoil.ElasticModulus *= 0.7
                        newSoil.RockQu *= 0.7
                        newSoil.Bond *= 0.7
                        newSoil.RQD = 75

                    ElseIf nmSoilLower.Contains("weathered") Then
                        ' This is the catch-all for remaining weathered wording after the more
                        ' specific phrases. The angle is halved and cohesion cut to a tenth; Bond
                        ' is not scaled here.
                        newSoil.Cohesion *= 0.1
                        newSoil.FrictionAngle *= 0.5
                        newSoil.ElasticModulus *= 0.3
                        newSoil.RockQu *= 0.3
                        newSoil.RQD = 20

                    Else

                        ' With no strength or weathering word, hardness words scale the values
                        ' slightly. "very hard" is tested first because it contains "hard"; with
                        ' neither word, the rock values stay as set.
                        If nmSoilLower.Contains("very hard") Then
                            newSoil.Cohesion *= 0.9
                            newSoil.FrictionAngle *= 1
                            newSoil.ElasticModulus *= 0.9
                            newSoil.RockQu *= 0.9
                            newSoil.RQD = 90

                        Else
                            If nmSoilLower.Contains("hard") Then
                                newSoil.Cohesion *= 0.8
                                newSoil.FrictionAngle *= 0.9
                                newSoil.ElasticModulus *= 0.8
                                newSoil.RockQu *= 0.8
                                newSoil.RQD = 80

                            End If
                        End If
                    End If


                Case "BA" ' Brick Earth
                    ' FrictionAngle is assigned twice in this branch, and the second value, 28, is
                    ' the one that holds. PYmodel 6 survives only while the layer stays type 1,
                    ' because rock and type 2 layers get their PYmodel replaced at the end.
                    newSoil.SoilType = 1
                    newSoil.Model = 1
                    newSoil.FrictionAngle = 20
                    newSoil.UndrainedShearStrength = 40
                    newSoil.UnitWeightTotal = 18
                    newSoil.ElasticModulus = 18000
                    newSoil.FrictionAngle = 28
                    newSoil.Cohesion = 1
                    newSoil.PYmodel = 6
                    newSoil.ModulusExponent = 0.8

                Case "KC" ' Kimmeridge Clay
                    newSoil.SoilType = 1
                    newSoil.Model = 1
                    newSoil.FrictionAngle = 30
                    newSoil.UndrainedShearStrength = 200
                    newSoil.UnitWeightTotal = 19.5
                    newSoil.ElasticModulus = 60000

                    newSoil.Cohesion = 1
                    newSoil.PYmodel = 4
                    ' Setting e50 to 0.01 here prevents the end-of-method default of 0.02 for
                    ' clays, which applies only when e50 is still 0.
                    newSoil.e50 = 0.01
                    newSoil.ModulusExponent = 0.8
                    newSoil.InitialVoidRatio = 0.46
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 30, 28, 26, 40, 180, 60, 35000, 35000, 60000)
                    ' These weathering overrides run after the adjustment, so they replace its
                    ' cohesion, su and E. "slightly" and "moderately" are tested before plain
                    ' "weathered", which they contain.
                    If nmSoilLower.Contains("slightly weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 5
                        newSoil.UndrainedShearStrength = 100
                        newSoil.ElasticModulus = 45000
                    ElseIf nmSoilLower.Contains("moderately weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 4
                        newSoil.UndrainedShearStrength = 80
                        newSoil.ElasticModulus = 35000
                    ElseIf nmSoilLower.Contains("weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 3
                        newSoil.UndrainedShearStrength = 70
                        newSoil.ElasticModulus = 20000

                    End If


                Case "OXC" ' Oxford Clay - typically stiff with some sand layers
                    newSoil.SoilType = 1
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 27.5 ' BGS Min.  See TB05 for details
                    ' The ConstantVolumeFrictionAngle of 33 set here is replaced after the branch
                    ' by the final FrictionAngle, as for every code.
                    newSoil.ConstantVolumeFrictionAngle = 33
                    newSoil.FRpeak = 27.5
                    newSoil.UndrainedShearStrength = 250
                    newSoil.UnitWeightTotal = 19.9
                    newSoil.ElasticModulus = 65000
                    newSoil.Cohesion = 15
                    newSoil.PYmodel = 4
                    newSoil.e50 = 0.01
                    newSoil.ModulusExponent = 0.8
                    newSoil.InitialVoidRatio = 0.6
                    newSoil.OCR = 2

                    newSoil.LLlimit = 57
                    newSoil.MC = 20
                    newSoil.PLlimit = 27
                    newSoil.PIindex = 30


                    newSoil.OCR = 2 ' puts it into somethign like stiff clay like tower hill but diff sect - softish marl

                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 30, 28, 26, 40, 220, 60, 35000, 40000, 60000)
                    ' For example, slightly weathered gives c 10, su 150 and E 30000; moderately
                    ' weathered gives c 7.5, su 80 and E 25000; other weathered wording gives c 5,
                    ' su 100 and E 30000.
                    If nmSoilLower.Contains("slightly weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 5 * 2
                        newSoil.UndrainedShearStrength = 100 * 1.5
                        newSoil.ElasticModulus = 15000 * 2
                    ElseIf nmSoilLower.Contains("moderately weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 3.75 * 2
                        newSoil.UndrainedShearStrength = 80
                        newSoil.ElasticModulus = 12500 * 2
                    ElseIf nmSoilLower.Contains("weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 2.5 * 2
                        newSoil.UndrainedShearStrength = 100
                        newSoil.ElasticModulus = 15000 * 2

                    End If
                    If newSoil.SoilType = 1 Then
                        ' This adds 200 to whatever su is current. If the adjustment left those
                        ' values, a slightly weathered lower clay ends at 150 + 200 = 350, and an
                        ' unweathered one at 250 + 200 = 450.
                        If nmSoilLower.Contains("lower") Or nmSoilLower.Contains("very stiff") Or nmSoilLower.Contains("hard") Then newSoil.UndrainedShearStrength += 200

                    End If

                Case "AMC" ' Amble clay has an undrained strength during SPT close to bedding plane of 220-280 kPa.
                    newSoil.SoilType = 1
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 30
                    newSoil.UndrainedShearStrength = 220
                    newSoil.UnitWeightTotal = 19.5
                    newSoil.ElasticModulus = 45000
                    newSoil.Cohesion = 15
                    newSoil.PYmodel = 4
                    newSoil.e50 = 0.01
                    newSoil.ModulusExponent = 0.8 'changed 0ct 20202 from 0.5 0.9
                    newSoil.InitialVoidRatio = 0.6
                    newSoil.OCR = 2

                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 30, 28, 26, 40, 220, 60, 35000, 40000, 60000)
                    ' This uses the same weathering overrides and numbers as the Oxford Clay
                    ' branch, but without the extra 200 for lower, very stiff or hard wording.
                    If nmSoilLower.Contains("slightly weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 5 * 2
                        newSoil.UndrainedShearStrength = 100 * 1.5
                        newSoil.ElasticModulus = 15000 * 2
                    ElseIf nmSoilLower.Contains("moderately weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 3.75 * 2
                        newSoil.UndrainedShearStrength = 80
                        newSoil.ElasticModulus = 12500 * 2
                    ElseIf nmSoilLower.Contains("weathered") Then 'Bunter (Det 1.8.2).
                        newSoil.Cohesion = 2.5 * 2
                        newSoil.UndrainedShearStrength = 100
                        newSoil.ElasticModulus = 15000 * 2

                    End If

                Case "LC" ' London Clay
                    newSoil.SoilType = 1
                    newSoil.Model = 1 ' HSS (Generic drained)
                    ' The angle is set to 22 and then to 20, and 20 is what the branch leaves. The
                    ' ConstantVolumeFrictionAngle of 22.5 is replaced after the branch by the
                    ' final FrictionAngle.
                    newSoil.FrictionAngle = 22 ' or  933 / 2000 less from 0-5 m; higher at gfreater depth(baMpton)
                    newSoil.UndrainedShearStrength = 150 'or 0.8sigmav - -dresdner- index properties- vertical firm
                    newSoil.UnitWeightTotal = 20
                    newSoil.ElasticModulus = 45000 'or higher with depth


                    newSoil.FrictionAngle = 20
                    newSoil.FRpeak = 20
                    newSoil.ConstantVolumeFrictionAngle = 22.5 'ORIG 27*1.2=32 then 22 = 27 *2.5/3 = 22.5   27(2 finger)
                    newSoil.Cohesion = 10
                    newSoil.PYmodel = 3
                    newSoil.e50 = 0.01
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 28, 30, 26, 40, 150, 60, 45000, 45000, 60000)

                    If newSoil.SoilType = 1 Then ' if they say not brown then increase sv(may be other colours like blue/grey/dark grey/) why after 16 un stress and brittle?

                        newSoil.KnownSoilType = 8
                        ' Contains is case-sensitive here, so only a description with capital-W
                        ' "Weathered" caps su at 70.
                        If secondaryCode.Contains("Weathered") Then newSoil.UndrainedShearStrength = Math.Min(newSoil.UndrainedShearStrength, 70)

                        ' The brown test runs after the cap and sets su to 160 outright, so brown
                        ' weathered clay ends at 160, not 70.
                        If nmSoilLower.Contains("brown") Then 'stiff desicc can be bimodal or unimodal
                            newSoil.UnitWeightTotal = 18.8
                            'NOTE apr20  BH M WBT-BH03 "chocolate brown plastic silty clay (stiff) Sand seemed sandy london clay - can hte waer used to find gt and hence 6em / su from other physprop> - guages the sv correctly
                            newSoil.MC = 31
                            newSoil.LLlimit = 91
                            newSoil.PLlimit = 30
                            newSoil.PIindex = 55
                            newSoil.UndrainedShearStrength = 160
                            newSoil.UseClaySVEslope = True
                            newSoil.SuStart = 50
                            newSoil.fClaySVEslope = 0.5
                            newSoil.FRpeak = 20
                            newSoil.Cohesion = 5
                        End If
                    End If
                Case "UEXG"
                    ' The angle is 30/0.7 ≈ 42.9. As type 5, the layer gets RockQu = 2 × 300 = 600
                    ' at the end if RockQu is still 0.
                    newSoil.SoilType = 5
                    newSoil.Model = 0
                    newSoil.FrictionAngle = 30 / 0.7
                    newSoil.Cohesion = 300
                    newSoil.UnitWeightTotal = 24
                    newSoil.ElasticModulus = 250000
                Case "TAB" ' Thanet Sand or granular limestone (Tab.-> Wick. WORM)
                    'A.K.A TANET SAND - MEDIUM DENSE LIGHT BROWN SAND
                    newSoil.SoilType = 0
                    newSoil.Model = 1

                    newSoil.FrictionAngle = 35
                    newSoil.Cohesion = 2
                    newSoil.UnitWeightTotal = 21
                    newSoil.ElasticModulus = 45000
                    newSoil.ModulusExponent = 0.5
                    newSoil.KnownSoilType = 19
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 30, 28, 42, 250, 120, 45000, 45000, 60000)

                    ' If the adjustment produced rock, cohesion is capped at 250 and the layer
                    ' becomes Model 0 with E 250000.
                    If newSoil.SoilType = 5 Then newSoil.Cohesion = Math.Min(newSoil.Cohesion, 250) : newSoil.Model = 0 : newSoil.ElasticModulus = 250000 'Danian
                    ' This test is case-sensitive: only upper-case SAND in the name forces type 0,
                    ' which then enables the sand refinements below.
                    If newSoil.Name.Contains("SAND") Then newSoil.SoilType = 0
                    If newSoil.SoilType = 0 Then
                        ' "very dense" is checked on the description before the thanet sand
                        ' wording. A description with both phrases therefore takes phi 31/0.8 =
                        ' 38.75 and E 30000 from this branch.
                        If secondaryCode.ToLower.Contains("very dense") Then
                            newSoil.Cohesion = 0
                            newSoil.FrictionAngle = 31 / 0.8
                            newSoil.ElasticModulus = 30000
                            newSoil.ModulusExponent = 0.5
                            newSoil.EurRatio = 4
                            newSoil.OCR = 1.8
                            If secondaryCode.ToLower.Contains("silty") Then newSoil.Cohesion = 1

                        ElseIf secondaryCode.ToLower.Contains("thanet sand") Then
                            newSoil.FrictionAngle = 36
                            newSoil.ElasticModulus = 45000
                            newSoil.ModulusExponent = 0.5
                            newSoil.Cohesion = 0
                            newSoil.EurRatio = 4
                            newSoil.OCR = 1.8

                            If secondaryCode.ToLower.Contains("very dense") Then
                                newSoil.FrictionAngle = 42
                                newSoil.ElasticModulus = 95000

                            ElseIf secondaryCode.ToLower.Contains("dense") Then
                                ' 33/0.8 gives phi 41.25.
                                newSoil.FrictionAngle = 33 / 0.8
                                newSoil.ElasticModulus = 65000

                            End If

                        End If
                        ' Lower-case "cemented" in the name (case-sensitive) sets cohesion 30 and
                        ' phi 34/0.8 = 42.5. This runs after the density rules, so it overrides
                        ' their angle.
                        If newSoil.Name.Contains("cemented") Then newSoil.Cohesion = 30 : newSoil.FrictionAngle = 34 / 0.8
                    End If

                Case "ULGS" 'ulgs
                    ' The sandstone and mudstone tests that follow look only at nmSoil, the code
                    ' before any underscore, not at the description. If both matched, the mudstone
                    ' values would win because they come second.
                    newSoil.SoilType = 5
                    newSoil.Model = 0
                    newSoil.FrictionAngle = 38
                    newSoil.Cohesion = 250

                    newSoil.UnitWeightTotal = 21
                    newSoil.ElasticModulus = 500000
                    If nmSoil.Contains("sandstone") Then
                        newSoil.Cohesion = 1050
                        newSoil.Bond = 250
                        newSoil.RockQu = 2100
                        newSoil.ElasticModulus = 580000
                        newSoil.FrictionAngle = 30
                    End If
                    If nmSoil.Contains("mudstone") Then
                        newSoil.Cohesion = 100
                        newSoil.Bond = 250
                        newSoil.RockQu = 500
                        newSoil.ElasticModulus = 120000
                        newSoil.FrictionAngle = 26
                    End If


                    ' The strength and weathering multipliers for this code also scale Bond, and
                    ' for weak rock the angle is set to a fixed 28 rather than scaled. For
                    ' example, sandstone values of c 1050, Bond 250, RockQu 2100 and E 580000
                    ' become 105, 25, 420 and 58000 when very weak.
                    If nmSoilLower.Contains("very weak") Then
                        newSoil.Cohesion *= 0.1
                        newSoil.Bond *= 0.1
                        newSoil.FrictionAngle = 28
                        newSoil.ElasticModulus *= 0.1
                        newSoil.RockQu *= 0.2
                    ElseIf nmSoilLower.Contains("weak") Then
                        newSoil.Cohesion *= 0.2
                        newSoil.RockQu *= 0.3
                        newSoil.FrictionAngle = 28

                        newSoil.Bond *= 0.2
                        newSoil.ElasticModulus *= 0.2 ' apr 21 05
                    ElseIf nmSoilLower.Contains("slightly weathered") Then
                        ' "slightly weathered" precedes plain "weathered". Bond is scaled by 0.2
                        ' here, against 0.35 in the general weathered case.
                        newSoil.Cohesion *= 0.7
                        newSoil.FrictionAngle *= 0.8
                        newSoil.Bond *= 0.2 ' apr 21 05
                        newSoil.RockQu *= 0.7
                        newSoil.ElasticModulus *= 0.7 ' apr 21 05

                    ElseIf nmSoilLower.Contains("weathered") Then

                        newSoil.Cohesion *= 0.3
                        newSoil.RockQu *= 0.3
                        newSoil.FrictionAngle *= 0.7
                        newSoil.ElasticModulus *= 0.3
                        newSoil.Bond *= 0.35
                    End If
                    ' Nail and concrete-wall bond copy the scaled Bond, so both follow every
                    ' multiplier above.
                    newSoil.BondConcreteWalls = newSoil.Bond
                    newSoil.BondNails = newSoil.Bond

                Case "HEHI", "HEHI_FIS", "HEHI_CLF", "HEHI_NTL", "HEHI_OSB"
                    ' The layer starts as strong rock (type 5, Model 0, E 500000), and the
                    ' description then decides whether it becomes clay.
                    newSoil.Model = 0
                    newSoil.SoilType = 5

                    newSoil.FrictionAngle = 38
                    newSoil.Cohesion = 300

                    newSoil.UnitWeightTotal = 21
                    newSoil.ElasticModulus = 500000 ' if go down t oo low  cracks everywhere, deep roots found
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 33, 28, 42, 400, 120, 45000, 45000, 60000) 'very stiff clay paper suggests lower figures
                    ' Clay wording in either the description or the full main code switches the
                    ' layer to a type 1 clay. The two "if still default" tests keep anything the
                    ' adjustment set: su becomes 400/3 ≈ 133.3 only if it is 0, and E becomes
                    ' 250000/11.4 ≈ 21930 only if it is still exactly 500000.
                    If secondaryCode.ToLower.Contains("clay") Or nm.ToLower.Contains("clay") Then 'This is the same as the clays of weybourne and sheppard below GSL-GRE-0000-1004114
                        newSoil.SoilType = 1
                        newSoil.Model = 1
                        If newSoil.UndrainedShearStrength = 0.0 Then newSoil.UndrainedShearStrength = 400 / 3
                        If newSoil.ElasticModulus = 500000 Then newSoil.ElasticModulus = 250000 / 11.4
                        newSoil.Model = 1
                        newSoil.ModulusExponent = 1.0
                        newSoil.FrictionAngle = 100 / 3
                        newSoil.KnownSoilType = 49
                    End If

                    ' These exact tests on the full main code run after the clay rule and override
                    ' it: HEHI_NTL is forced back to rock, and HEHI_OSB to a softer clay with su
                    ' 100 and E 35000.
                    If nm = "HEHI_NTL" Then
                        newSoil.SoilType = 5
                        newSoil.Model = 0

                        newSoil.Cohesion = 350
                        newSoil.FrictionAngle = 40
                        newSoil.KnownSoilType = 52
                    End If
                    If nm = "HEHI_OSB" Then
                        newSoil.SoilType = 1
                        newSoil.UndrainedShearStrength = 100
                        newSoil.ElasticModulus = 35000 ' if go down t oo low  cracks everywhere, deep roots found

                        newSoil.Model = 1
                        newSoil.ModulusExponent = 0.8
                        newSoil.KnownSoilType = 53
                    End If

                Case "LMBE"
                    ' The sub-case comes from the full main code nm, because nmSoil is just "LMBE"
                    ' for all of them.
                    Select Case nm
                        Case "LMBE_WRB" 'From the cliftonville collapse.
                            newSoil.SoilType = 1
                            newSoil.Model = 1
                            newSoil.Cohesion = 10 'left as 10 mar 2021 after colapse
                            newSoil.UndrainedShearStrength = 200
                            ' 30/1.15 gives about 26.1 degrees, while FRpeak is set to 30
                            ' separately; E is 65000/1.5 ≈ 43333.
                            newSoil.FrictionAngle = 30 / 1.15
                            'Peak: c!=12 kpa, phi = 35deg, su=370 kpa,  residual: c'=7 kpa, phi=31deg, su=230 kpa'
                            newSoil.ConstantVolumeFrictionAngle = 34
                            newSoil.FRpeak = 30
                            newSoil.UnitWeightTotal = 21
                            newSoil.ElasticModulus = 65000 / 1.5
                            newSoil.ModulusExponent = 0.8
                            AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 30, 28, 42, 230, 170, 45000, 45000, 60000) 'from above desc
                            newSoil.KnownSoilType = 29
                        Case "LMBE_UPR"
                            newSoil.SoilType = 1
                            newSoil.KnownSoilType = 30

                            newSoil.Model = 1

                            newSoil.Cohesion = 10
                            newSoil.UndrainedShearStrength = 250
                            newSoil.FrictionAngle = 30
                            newSoil.FRpeak = 30
                            newSoil.UnitWeightTotal = 21
                            newSoil.ElasticModulus = 65000 / 1.5
                            newSoil.ModulusExponent = 0.8
                            AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 30, 28, 42, 330, 280, 45000, 45000, 60000)
                        Case "LMBE_C"
                            newSoil.SoilType = 1
                            newSoil.KnownSoilType = 31

                            newSoil.Model = 1

                            newSoil.Cohesion = 20
                            newSoil.UndrainedShearStrength = 300
                            newSoil.FrictionAngle = 24 ' higher than Gt by table 7.2 then I have adjusted the fr just slightly downwards maybe only due to seasonal moisture content fluctuations  which would change slightly.
                            newSoil.FRpeak = 24
                            newSoil.ConstantVolumeFrictionAngle = 32
                            newSoil.UnitWeightTotal = 21
                            newSoil.ElasticModulus = 65000 / 1.5
                            newSoil.ModulusExponent = 0.8
                            AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 30, 28, 42, 250, 120, 45000, 45000, 60000)
                            ' Very stiff wording in the description, checked after the adjustment,
                            ' lifts su to 400 and E to 55000 only while the layer is still clay.
                            If newSoil.SoilType = 1 Then
                                If secondaryCode.ToLower.Contains("very stiff") Then
                                    newSoil.UndrainedShearStrength = 400 '(see laguna test site for streathamlogod and su 40 0 from Gsl-gre-0000-1004114
                                    newSoil.ElasticModulus = 55000
                                    newSoil.ModulusExponent = 0.8
                                    newSoil.OCR = 1.8

                                End If
                            End If


                        Case Else
                            ' Any other LMBE code starts with the same base rock values as ULGS.
                            newSoil.SoilType = 5
                            newSoil.Model = 0
                            newSoil.FrictionAngle = 38
                            newSoil.Cohesion = 250

                            newSoil.UnitWeightTotal = 21
                            newSoil.ElasticModulus = 500000 ' if go down t oo low  cracks everywhere, deep roots found

                            ' Upper-case SAND in the description (case-sensitive) turns the layer
                            ' into sand before the adjustment runs, so the adjustment sees type 0
                            ' rather than rock.
                            If secondaryCode.Contains("SAND") Then newSoil.KnownSoilType = 32 : newSoil.SoilType = 0 : newSoil.Model = 1 : newSoil.FrictionAngle = 38 : newSoil.Cohesion = 20 : newSoil.UnitWeightTotal = 20 : newSoil.ElasticModulus = 55000 : newSoil.ModulusExponent = 0.5


                            AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 30, 28, 42, 250, 120, 45000, 45000, 60000)
                            ' The checks that follow react to the type the adjustment leaves. Type
                            ' 3 ends with Model 2, cohesion 1, phi 40, E 40000 and exponent 0.9;
                            ' the 0.6 assigned first is overwritten two lines later.
                            If newSoil.SoilType = 3 Then
                                newSoil.Model = 2
                                newSoil.Cohesion = 1
                                ' in gsl-gre-0000-1004077 dense to very dense fine sand from 74.5m to 86m..  froim th ebore logs :-48-57 degree internal frn ang
                                newSoil.FrictionAngle = 40 '48 for loose to 55 for vry dense - foundations and earth struct part 1.m 67.  I also saw that 34-41 degs from  bre serviceable hs piled foundations.
                                newSoil.ModulusExponent = 0.6
                                newSoil.eRF = 6
                                newSoil.ElasticModulus = 40000
                                newSoil.ModulusExponent = 0.9
                                newSoil.rF = 0.9 ' VERY DENSE SAND TO LOOSE (which I have given quite a good FR and E for sand)
                            End If
                            If newSoil.SoilType = 0 Then
                                ' could be loose with sands and clays in cyclic rythms
                                ' or could be 2/3 clay and less than 1/3 sand as in GSL-GRE-0000-1004114 which didnt desiccate the clay though (concluded as stiffening of the clay)
                                newSoil.Cohesion = 1
                                newSoil.Model = 1
                                newSoil.OCR = 1.8
                            End If
                            ' Types 0 and 1 both end with Model 1 and OCR 1.8, which repeats what
                            ' the sand block just set for type 0.
                            If newSoil.SoilType = 1 Or newSoil.SoilType = 0 Then
                                'NOTE from above same paper is CLAY and 40 degs internal angle of res of froiton....They took it down to 72.7 m and they used Herle Gudener for cryotical depth also.
                                ' logs say difference sands and silt also.
                                ' thought mixed so i said cohesive so soil atlas fits.  But it is categorised by the geol map as 97.7% sand and the archaelogical investigation in GSL-GRE-0000-1004077 found the lowest 1% slit and 0% clay.
                                newSoil.Model = 1
                                newSoil.OCR = 1.8
                            End If
                            If newSoil.SoilType = 1 Then
                                If secondaryCode.ToLower.Contains("very stiff") Then
                                    newSoil.UndrainedShearStrength = 400 '(see laguna test site for streathamlogod and su 40 0 from Gsl-gre-0000-1004114
                                    newSoil.ElasticModulus = 55000
                                    newSoil.ModulusExponent = 0.8
                                    newSoil.OCR = 1.8

                                End If
                            End If

                    End Select

                Case "LMBE_C"
                    newSoil.SoilType = 1
                    newSoil.Model = 1

                    newSoil.Cohesion = 20
                    newSoil.UndrainedShearStrength = 300
                    newSoil.FrictionAngle = 30
                    newSoil.FRpeak = 30
                    newSoil.UnitWeightTotal = 21
                    newSoil.ElasticModulus = 65000 / 1.5
                    newSoil.ModulusExponent = 0.8
                    newSoil.KnownSoilType = 31
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 35, 30, 28, 42, 250, 120, 45000, 45000, 60000)

                Case "LMBE_G"
                    newSoil.KnownSoilType = 32
                    newSoil.SoilType = 3
                    newSoil.Model = 1
                    newSoil.FrictionAngle = 42
                    newSoil.Cohesion = 5
                    newSoil.UndrainedShearStrength = 150
                    newSoil.UnitWeightTotal = 19.5
                    newSoil.ElasticModulus = 65000 / 1.5
                    newSoil.ModulusExponent = 0.8

                Case "COLV", "COD"
                    newSoil.SoilType = 0
                    newSoil.Model = 1
                    newSoil.FrictionAngle = 30
                    newSoil.Cohesion = 1
                    newSoil.UnitWeightTotal = 18
                    newSoil.ElasticModulus = 15000
                    newSoil.ModulusExponent = 0.5

                Case "COM"
                    newSoil.SoilType = 0
                    newSoil.Model = 1

                    newSoil.FrictionAngle = 28 / 1.15
                    newSoil.Cohesion = 0
                    newSoil.UnitWeightTotal = 18
                    newSoil.FrictionAngle = 28
                    newSoil.ElasticModulus = 20000
                    newSoil.Model = 1
                    newSoil.ModulusExponent = 0.5

                Case "TPGR", "TFD" ' This is a dense triassic sand with shells and fossils. from hamm
                    ' As a dense sand (type 3), this layer gets kReese 25000 at the end unless the
                    ' adjustment changes its type.
                    newSoil.SoilType = 3
                    newSoil.Model = 1
                    newSoil.FrictionAngle = 38
                    newSoil.Cohesion = 0
                    newSoil.UnitWeightTotal = 20
                    newSoil.ElasticModulus = 40000
                    newSoil.ModulusExponent = 0.5
                    AdjustSoilForSecondaryCode(newSoil, secondaryCode, 32, 26, 22, 40, 40, 35, 30000, 20000, 60000)


                Case "PUCM"
                    newSoil.SoilType = 4
                    newSoil.Model = 2
                    newSoil.FrictionAngle = 40

                    newSoil.UnitWeightTotal = 20
                    newSoil.ElasticModulus = 30000
                    newSoil.Cohesion = 200
                    newSoil.ModulusExponent = 0.5
                    newSoil.eRF = 6
                    newSoil.rF = 0.7

                    ' Mudstone values apply only when the description is longer than 12
                    ' characters. Shorter descriptions keep the base weak-rock values but still
                    ' get KnownSoilType 47.
                    If nmSoilLower.Contains("mudstone") Then
                        newSoil.KnownSoilType = 47
                        If secondaryCode.Length > 12 Then
                            newSoil.Cohesion = 2000
                            newSoil.UnitWeightTotal = 20
                            newSoil.ElasticModulus = 400000
                            newSoil.ModulusExponent = 0.8

                            newSoil.SoilType = 5
                            newSoil.FrictionAngle = 25
                            newSoil.RockQu = 3000
                            newSoil.Bond = 500
                            newSoil.BondNails = 500
                            newSoil.BondConcreteWalls = 500
                            newSoil.RockExactType = 3
                            newSoil.RQD = 75
                            If nmSoilLower.Contains("mercia") Then
                                newSoil.RockQu = 2000
                                newSoil.Bond = 300
                                newSoil.BondNails = 300
                                newSoil.BondConcreteWalls = 300
                                newSoil.Cohesion = 500
                            End If
                        End If
                    ElseIf nmSoilLower.Contains("siltstone") Then


                        ' Siltstone here sets no angle or RQD, so the base 40 degrees remains
                        ' until the strength chain below replaces it.
                        newSoil.KnownSoilType = 48
                        newSoil.Cohesion = 2500
                        newSoil.UnitWeightTotal = 22
                        newSoil.ElasticModulus = 500000
                        newSoil.ModulusExponent = 0.8

                        newSoil.SoilType = 5
                        newSoil.RockQu = 3000
                        newSoil.Bond = 500
                        newSoil.BondNails = 500
                        newSoil.BondConcreteWalls = 500
                        newSoil.RockExactType = 4

                    End If

                    ' Unlike MMG, the angle is set to a fixed value rather than scaled: 30/1.2 =
                    ' 25 for weak or very weak rock, and 30/0.75 = 40 for any weathering. Cohesion
                    ' and E are still multiplied. "very weak" and "slightly weathered" precede the
                    ' shorter phrases they contain.
                    If nmSoilLower.Contains("very weak") Then
                        newSoil.Cohesion *= 0.1
                        newSoil.FrictionAngle = 30 / 1.2
                        newSoil.ElasticModulus *= 0.1

                    ElseIf nmSoilLower.Contains("weak") Then

                        newSoil.Cohesion *= 0.2
                        newSoil.FrictionAngle = 30 / 1.2
                        newSoil.ElasticModulus *= 0.2
                    ElseIf nmSoilLower.Contains("slightly weathered") Then
                        newSoil.Cohesion *= 0.7
                        newSoil.FrictionAngle = 30 / 0.75
                        newSoil.ElasticModulus *= 0.7
                    ElseIf nmSoilLower.Contains("weathered") Then
                        newSoil.Cohesion *= 0.3
                        newSoil.FrictionAngle = 30 / 0.75
                        newSoil.ElasticModulus *= 0.3
                    End If
                Case "WWYM" 'THIS IS APPROXIMATELY WILDTROUlGH CAUSEWAY Dry limestone and modern scree gully
                    ' Strength and weathering words are read from the description only, not from
                    ' the main code. Very weak gives c 100 and E 110000 × 0.35 = 38500; weak gives
                    ' c 150 and E 55000.
                    newSoil.SoilType = 4
                    newSoil.Model = 1

                    newSoil.FrictionAngle = 26
                    newSoil.UnitWeightTotal = 22
                    newSoil.ElasticModulus = 110000
                    newSoil.Cohesion = 625
                    newSoil.ModulusExponent = 0.8
                    newSoil.eRF = 3
                    newSoil.rF = 0.9
                    ' lowest 4.5 Recent gully/scree deposits - Moderately to Very strong (SEV 2)
                    If secondaryCode.ToLower.Contains("very weak") Then
                        newSoil.Cohesion = 100
                        newSoil.ElasticModulus *= 0.35

                    ElseIf secondaryCode.ToLower.Contains("weak") Then
                        newSoil.Cohesion = 150
                        newSoil.ElasticModulus *= 0.5
                    ElseIf secondaryCode.ToLower.Contains("completely weathered") Then
                        ' Weathering wording is checked only when no strength word matched;
                        ' completely weathered gives c 50 and E 27500.
                        newSoil.Cohesion = 50
                        newSoil.ElasticModulus *= 0.25
                    ElseIf secondaryCode.ToLower.Contains("slightly weathered") Then
                        newSoil.Cohesion *= 0.75
                        newSoil.ElasticModulus *= 0.75
                    End If


                Case Else ' defaults to a london alluvium soil
                    ' Any code not listed, including an empty one, gets these clay values. The
                    ' bitumen and sleeve words only lower su, and sleeve is tested last, so it
                    ' wins with 10.
                    newSoil.SoilType = 1 ' Clay
                    newSoil.Model = 1 ' HSS (Generic drained)
                    newSoil.FrictionAngle = 30
                    newSoil.Cohesion = 1
                    newSoil.UndrainedShearStrength = 100
                    newSoil.UnitWeightTotal = 19
                    newSoil.ElasticModulus = 25000
                    newSoil.Pref = 100
                    newSoil.ModulusExponent = 0.8
                    If nmSoilLower.ToLower.Contains("bitumen") Or nmSoilLower.ToLower.Contains("bitumin") Then newSoil.UndrainedShearStrength = 40
                    If nmSoilLower.ToLower.Contains("sleeved") Or nmSoilLower.ToLower.Contains("sleeve") Then newSoil.UndrainedShearStrength = 10
            End Select
            ' See GSL-GRE-0000-1004674
            If Not String.IsNullOrEmpty(secondaryCode) Then
                ' This is an exact, case-sensitive match on the whole description. It is applied
                ' after every formation rule, so it modifies their final values rather than the
                ' base ones.
                Select Case secondaryCode


                    ' Weathered
                    Case "_W"
                        ' Example on made ground with "_W": phi 30 becomes 27, cohesion 1 becomes
                        ' 0.6, E 20000 becomes 10000 and unit weight 18 becomes 17.
                        newSoil.FrictionAngle -= 3
                        newSoil.Cohesion *= 0.6
                        newSoil.ElasticModulus *= 0.5
                        newSoil.UnitWeightTotal -= 1

                    ' Cohesive soils (we have the Brecks which are generally lower strength)
                    Case "_C"
                        ' These are caps only; an angle already below 30 or a cohesion below 20 is
                        ' kept.
                        newSoil.FrictionAngle = Math.Min(newSoil.FrictionAngle, 30)
                        newSoil.Cohesion = Math.Min(newSoil.Cohesion, 20)

                    ' Gault clay or Weald clay
                    Case "_G"
                        newSoil.Cohesion = 0 ' there is no reason to infer whether slickensided or not, as there is considerable scatter in limited data

                    ' "_P" replaces the formation's angle, cohesion, unit weight and modulus
                    ' outright, whatever the code.
                    Case "_P"
                        newSoil.FrictionAngle = 20 ' these values from the site geotechnic report.
                        newSoil.Cohesion = 0
                        newSoil.UnitWeightTotal = 15
                        newSoil.ElasticModulus = 5000
                End Select
            End If

            ' Default values for other parameters
            newSoil.KoNormallyConsolidated = 1 - Math.Sin(ToRadians(newSoil.FrictionAngle))
            ' The Ko computed just above is 1 − sin of the final angle, so 30 degrees gives 0.5.
            ' NormalisedOcr and Krm below are the same fixed values for every code.
            newSoil.NormalisedOcr = 0.8
            ' Dry unit weight is always made equal to the total unit weight, replacing any branch
            ' value such as GLT's 16.
            newSoil.UnitWeightDry = newSoil.UnitWeightTotal
            ' ConstantVolumeFrictionAngle is reset to the final FrictionAngle for every code.
            ' Values set in branches (OXC 33, LC 22.5, LMBE 34 or 32) therefore do not reach the
            ' FRpeak derivation or the caller.
            newSoil.ConstantVolumeFrictionAngle = newSoil.FrictionAngle
            newSoil.Krm = 0.00005

            ' Add derived parameters based on soil type
            If newSoil.SoilType = 1 Then ' Clay
                ' FRpeak is derived only when no branch set it. The input is
                ' ConstantVolumeFrictionAngle, which now equals FrictionAngle; it is passed
                ' through ToRadians, divided by 1.5, then through Atan and DEG, and rounded to one
                ' decimal.
                If newSoil.FRpeak = 0 Then newSoil.FRpeak = Math.Round(DEG(Math.Atan(ToRadians(newSoil.ConstantVolumeFrictionAngle) / 1.5)), 1)
                ' Clay layers are always flagged undrained and not drained; this method does not
                ' touch the flags for other types.
                newSoil.IsUndrained = True
                newSoil.IsDrained = False

                ' 0.02 fills e50 only when the branch left it at 0; KC, OXC, AMC and LC set 0.01.
                If newSoil.e50 = 0.0 Then newSoil.e50 = 0.02
            End If

            If newSoil.SoilType = 0 Then ' Sand
                ' These type defaults overwrite kReese values set in the branches, e.g. HEAD's
                ' 15000 becomes 10000 if the layer is still sand. ModulusExponent falls back to a
                ' default only when it is exactly 0.
                newSoil.kReese = 10000
                If newSoil.ModulusExponent = 0 Then newSoil.ModulusExponent = 0.5
            End If

            If newSoil.SoilType = 4 Then ' Cohesionless
                newSoil.kReese = 15000 ' Default for stiff clay below water table (kN/m3)
                If newSoil.ModulusExponent = 0 Then newSoil.ModulusExponent = 0.5
            End If

            If newSoil.SoilType = 3 Then ' Dense Sand
                newSoil.kReese = 25000
                If newSoil.ModulusExponent = 0 Then newSoil.ModulusExponent = 0.5
            End If

            ' No branch in this method assigns type 2 directly, so this path depends on the type
            ' AdjustSoilForSecondaryCode leaves. It also forces PYmodel 2.
            If newSoil.SoilType = 2 Then ' Soft Clay
                newSoil.kReese = 8000
                newSoil.PYmodel = 2
                If newSoil.ModulusExponent = 0 Then newSoil.ModulusExponent = 0.7
            End If

            If newSoil.SoilType = 5 Then ' Rock
                ' A rock layer without a RockQu gets twice its cohesion, e.g. UEXG with c 300 gets
                ' 600. PYmodel 5 replaces any branch choice.
                If newSoil.RockQu = 0 Then newSoil.RockQu = 2 * newSoil.Cohesion
                newSoil.PYmodel = 5
            End If


            ' This raises Model 0 to 1 for the plain MMG code only. BAN and codes with an
            ' underscore suffix are unaffected because nm is compared exactly.
            If nm = "MMG" Then newSoil.Model = Math.Max(1, newSoil.Model) 'so it changes once the name has the sec code in rather than conflict as it goes 1 2 1 2 etc

            ' Clay (type 1) gets 1e-8 and every other type 1e-5. The Z value is 30% of X, e.g.
            ' 3e-6 for a non-clay layer.
            newSoil.ShearStiffnessX = If(newSoil.SoilType = 1, 0.00000001, 0.00001)
            newSoil.ShearStiffnessZ = newSoil.ShearStiffnessX * 0.3
            ' The colour lookup uses the full main code, suffix included.
            newSoil.Color = BoreholeImport.BoreholeRowExtractor.GetGeologyColor(nm)
            ' Handle parameter basedd formation
            If d IsNot Nothing AndAlso d.Parameters IsNot Nothing AndAlso d.Parameters.Count > 0 Then
                ' Parameter rows are applied last, on top of all hard-coded values. With no file,
                ' a Nothing Parameters list or an empty one, the soil is returned as built above.
                Dim formationParam As DingoParameter

                ' Try to find formation parameters by BH number first
                If Not String.IsNullOrEmpty(locationId) Then
                    ' A row whose Location equals the borehole id is applied first. FirstOrDefault
                    ' takes only the first such row and yields Nothing when there is none, in
                    ' which case nothing is applied.
                    formationParam = d.Parameters.Where(Function(p) p.Location = locationId).FirstOrDefault()
                    If formationParam IsNot Nothing Then
                        ApplyParametersToSoil(newSoil, formationParam, d.GeologyLayers, d)
                    End If
                End If

                ' If no BH-specific formation found, try to find formation parameters by geology code
                If String.IsNullOrEmpty(nm) = False Then
                    ' The geology-code lookup runs even when a location row was found, and because
                    ' it runs second, whatever it writes replaces what the location row wrote. It
                    ' matches the full main code, so a suffixed code such as HEHI_NTL needs a row
                    ' with exactly that code.
                    formationParam = d.Parameters.Where(Function(p) p.GeologyCode = nm).FirstOrDefault()
                    If formationParam IsNot Nothing Then
                        ApplyParametersToSoil(newSoil, formationParam, d.GeologyLayers, d)
                    End If

                End If
            End If


            Return newSoil
        End Function

        ''' <summary>
        ''' Applies a formation parameter row to a soil through the borehole import's twin routine
        ''' (BoreholeImport.BoreholeRowExtractor.ApplyParametersToSoil): its records are filled from the
        ''' Dingo ones member by member, in the order both classes hold them.
        ''' </summary>
        Public Shared Sub ApplyParametersToSoil(ByRef soilLayer As EarthPressure.SoilLayer2, ByRef paramLayer As DingoParameter, ByRef parameters As List(Of GeologyLayer), ByRef d As DingoFile)
            ' The target field names do not describe the values they carry (e.g. BulkDensity goes
            ' into Operator and SPTValue into Porosity). The pairing is purely positional, so any
            ' change to either class has to be mirrored here field by field.
            Dim row As New BoreholeImport.BoreholeData With {
                .Test = paramLayer.GeologyCode, .Batch = paramLayer.GeologyDescription, .[Operator] = paramLayer.BulkDensity,
                .Machine = paramLayer.Undrained, .Sieve = paramLayer.CriticalState, .Moisture = paramLayer.EffectiveAngle,
                .Density = paramLayer.Consolidation, .Porosity = paramLayer.SPTValue, .Saturation = paramLayer.MoistureContent,
                .VoidRatio = paramLayer.LiquidLimit, .Plasticity = paramLayer.PlasticityIndex, .Organic = paramLayer.UnconfinedCompression,
                .Remarks = paramLayer.Remarks}
            ' Every geology layer of the file becomes one record, whichever borehole it belongs
            ' to. Location id, top and base depth, legend code, geology code and description go
            ' into Label, Stress, Strain, Method, Notes and Description.
            Dim records As New List(Of BoreholeImport.GeologyRecord)
            For Each g As GeologyLayer In parameters
                records.Add(New BoreholeImport.GeologyRecord With {.Label = g.LocationId, .Stress = g.TopDepth, .Strain = g.BaseDepth,
                                                                  .Method = g.LegendCode, .Notes = g.GeologyCode, .Description = g.Description})
            Next
            ' The new ProjectData2 carries only what this routine copies in: the groundwater level
            ' in the Elevation slot, and one PileRecord per pile (id and length) in ShearBoxTests.
            ' d.ProjectInfo and d.Piles must therefore not be Nothing.
            Dim setting As New BoreholeImport.ProjectData2
            setting.ProjectInfo.Elevation = d.ProjectInfo.GroundWaterLevel
            For Each pile As DingoPile In d.Piles
                setting.ShearBoxTests.Add(New BoreholeImport.PileRecord With {.Id = pile.Id, .Length = pile.Length})
            Next
            ' The soil layer is handed on ByRef together with the repackaged row, records and
            ' project data, so any change the borehole routine makes to it reaches the SoilLayer2
            ' that CreateSoilFromCode returns.
            BoreholeImport.BoreholeRowExtractor.ApplyParametersToSoil(soilLayer, row, records, setting)
        End Sub
    End Class


End Module
