Module MOD_SoilsFromDescriptionDetailed
    ''' <summary>
    ''' Builds a Soil from a free-text description in four steps: defaults, type-specific values,
    ''' text modifiers, then derived values and bounds.
    ''' </summary>
    Public Class SoilDescriptionClassifier

        ' ENHANCED SOIL-FROM-DESCRIPTION CREATION - Now split by soil type so each can be updated independently as we get more details

        Public Shared Function CreateSoilFromDatasetDescription(ByVal description As String, ByVal Optional depth As Double = 5.0, ByVal Optional gwtDepth As Double = 3.0, ByVal Optional ForceSoilType As Integer = -1) As Soil
            ' All matching below is a case-sensitive Contains on this lowercased copy, so every
            ' pattern must be lowercase. An empty description matches nothing and becomes default
            ' sand.
            Dim desc As String = description.ToLower().Trim()
            Dim s As New Soil() With {.Name = TruncateDescription(description, 50), .Description = description}

            InitializeDefaultProperties(s, depth, gwtDepth)
            ClassifyFromDatasetDescriptions(s, desc, ForceSoilType)
            ApplyDatasetModifiers(s, desc)

            FinalizeProperties(s)
            Return s
        End Function

        Private Shared Sub InitializeDefaultProperties(ByRef s As Soil, ByVal depth As Double, ByVal gwtDepth As Double)
            s.Pref = 100 : s.rEur = 3 : s.v = 0.3 : s.m = 0.5 : s.nHammer = 70 : s.OCR = 1.0
            s.Model = 1 : s.FR = 28 : s.KoNC = 1 - Math.Sin(RAD(s.FR))
            s.nOCR = 0.5 : s.RQD = 50 : s.kReese = 7.0 * 1000.0 : s.e50 = 0.02
            ' In VB, "/" always divides as Double, so 1 / 2 is 0.5 and Krm is 0.00005.
            s.Krm = 1 / 2 * 0.0001 : s.UseInVariation = True
            ' The stress point is taken 2.5 below depth, with unit weights 19 and 10. For example,
            ' depth 5 and gwtDepth 3 give z = 7.5, SVtot = 142.5 and SVeff = 142.5 − 45 = 97.5.
            ' With the water table below z, SVeff equals SVtot.
            Dim z = depth + 2.5 : Dim SVtot = 19 * z : Dim SVeff = SVtot - 10 * Math.Max(0, z - gwtDepth)
            s.SVeff = SVeff : s.SVtot = SVtot
        End Sub

        Private Shared Sub ClassifyFromDatasetDescriptions(ByRef s As Soil, ByVal desc As String, Optional ForceSoilType As Integer = -1)

            ' A forced type of 0 skips all detection. Forced types 1, 2 and 3 only apply if the
            ' earlier checks fail, so a description with "shale" stays rock even with
            ' ForceSoilType = 1.
            If ForceSoilType = 0 Then SetSandPropertiesFromDataset(s, desc) : Exit Sub

            ' Rock is checked first so phrases like "very hard" are taken as rock before the clay
            ' pattern "hard" can match them.
            If IsRockFromDataset(desc) = True Or ForceSoilType = 5 Then
                SetRockPropertiesFromDataset(s, desc)

            ElseIf IsClayFromDataset(desc) = True Or ForceSoilType = 1 Then
                SetClayPropertiesFromDataset(s, desc)

            ElseIf IsGravelFromDataset(desc) = True Or ForceSoilType = 3 Then
                SetGravelPropertiesFromDataset(s, desc)

            ElseIf IsSiltFromDataset(desc) = True Or ForceSoilType = 2 Then
                SetSiltPropertiesFromDataset(s, desc)

            Else
                SetSandPropertiesFromDataset(s, desc)

            End If
        End Sub

        Private Shared Function IsRockFromDataset(ByVal desc As String) As Boolean
            Dim rockPatterns As String() = {"limestone", "sandstone", "mudstone", "shale", "bedrock", "rock", "granite", "basalt",
                "serpentine", "serpentinite", "chert", "hard rock", "fresh rock", "sound rock", "solid rock",
                "recovery =", "% recovery", "rqd", "rock quality designation", "unconfined compressive strength",
                "fractured", "jointed", "interbedded sandstone", "weathered shale", "fresh granite",
                "moderately hard", "very hard", "extremely hard", "crystalline", "massive", "blocky", "argillite"}

            ' Don't classify sandstone aggregate as rock
            If desc.ToLower.Contains("sandstone aggregate") Then Return False
            Return ContainsAnyPattern(desc, rockPatterns)
        End Function

        Private Shared Function IsClayFromDataset(ByVal desc As String) As Boolean
            Dim clayPatterns As String() = {"clay", "clayey", "lean clay", "fat clay", "silty clay", "sandy clay",
                "organic clay", "plastic clay", "cohesive", "very soft", "soft", "firm", "stiff", "very stiff",
                "hard", "plasticity", "cohesion", "undrained", "bay mud", "marine clay", "glacial clay", "overconsolidated"}

            ' Don't classify "firm to very sandy gravel" as clay
            If (desc.Contains("sand") Or desc.Contains("gravel")) And Not (desc.Contains("clayey sand") Or desc.Contains("sandy clay") Or desc.Contains("clayey gravel") Or desc.Contains("gravelly clay")) Then Return False
            ' Any description containing "sand" or "gravel" is never clay unless one of the four
            ' mixed phrases is present. For example, "stiff clay with sand" returns False here.
            Return ContainsAnyPattern(desc, clayPatterns)
        End Function

        Private Shared Function IsGravelFromDataset(ByVal desc As String) As Boolean
            Dim gravelPatterns As String() = {"gravel", "gravelly", "cobble", "cobbles", "boulder", "boulders",
                "coarse gravel", "fine gravel", "pebble", "pebbles", "ballast", "angular gravel", "rounded gravel",
                "sub-rounded", "sand and gravel", "gravel and sand", "sandy gravel", "clayey gravel", "silty gravel",
                "granule", "granules", "coarse aggregate", "stone", "stones"}
            ' "stone" also matches "sandstone" and "limestone". Because rock is tested first, this
            ' only matters for text like "sandstone aggregate" that the rock check rejects.
            Return ContainsAnyPattern(desc, gravelPatterns)
        End Function

        Private Shared Function IsSiltFromDataset(ByVal desc As String) As Boolean
            Dim siltPatterns As String() = {"silt", "silty", "micaceous", "mica", "very fine", "laminated", "varved",
                "organic silt", "plastic silt", "non-plastic silt", "sandy silt", "clayey silt"}

            ' Be more selective - only classify as silt if "silt" is prominent
            If desc.Contains("silt") And Not desc.Contains("silty clay") And Not desc.Contains("silty sand") Then Return True
            If desc.Contains("micaceous") And Not desc.Contains("clay") And Not desc.Contains("sand") Then Return True
            Return False
        End Function

        Private Shared Sub SetRockPropertiesFromDataset(ByRef s As Soil, ByVal desc As String)
            s.SoilType = 5 : s.Model = 0 : s.PYmodel = 5 : s.FR = 35 : s.c = 500
            s.gt = 22 : s.E = 300000 : s.RockQu = 1000 : s.Bond = 200 : s.BondNails = 200 : s.BondConcreteWalls = 200
            s.RQD = 60

            ' Only the first rock name found applies, so "limestone and shale" takes the limestone
            ' values.
            If desc.Contains("limestone") Then
                s.RockExactType = 1 : s.c = 800 : s.RockQu = 1600 : s.Bond = 300 : s.E = 400000
            ElseIf desc.Contains("sandstone") Then
                s.RockExactType = 7 : s.c = 600 : s.RockQu = 1200 : s.Bond = 250 : s.E = 350000
            ElseIf desc.Contains("mudstone") Then
                s.RockExactType = 3 : s.c = 400 : s.RockQu = 800 : s.Bond = 150 : s.FR = 28 : s.E = 250000
            ElseIf desc.Contains("shale") Then
                s.RockExactType = 5 : s.c = 350 : s.RockQu = 700 : s.Bond = 120 : s.FR = 26 : s.E = 200000
            ElseIf desc.Contains("granite") Then
                s.RockExactType = 16 : s.c = 2000 : s.RockQu = 4000 : s.Bond = 500 : s.E = 600000 : s.FR = 40
            ElseIf desc.Contains("basalt") Then
                s.RockExactType = 27 : s.c = 1500 : s.RockQu = 3000 : s.Bond = 400 : s.E = 500000 : s.FR = 38
            ElseIf desc.Contains("serpentine") Or desc.Contains("serpentinite") Then
                s.RockExactType = 13 : s.c = 1200 : s.RockQu = 2400 : s.Bond = 350 : s.E = 450000
            End If

            ' KoNC is recomputed because the rock type may have changed FR. For example, FR 35
            ' gives about 0.426.
            s.nOCR = 1 : s.KoNC = 1 - Math.Sin(RAD(s.FR)) : s.FRpeak = s.FR : s.FRcv = s.FR
        End Sub

        Private Shared Sub SetClayPropertiesFromDataset(ByRef s As Soil, ByVal desc As String)
            s.SoilType = 1 : s.Model = 1 : s.IsUndrained = True : s.IsDrained = False : s.PYmodel = 6
            s.FR = 25 : s.c = 0 : s.Su = 80 : s.gt = 18 : s.E = 20000 : s.e50 = 0.02 : s.m = 0.8 : s.OCR = 1

            ' Only one branch runs, so fat and lean clay factors act on the base values: fat clay
            ' gives Su 96 and E 22000.
            If desc.Contains("organic clay") Or desc.Contains("peat") Then
                s.Su = 15 : s.E = 5000 : s.gt = 14 : s.e50 = 0.06 : s.FR = 20
            ElseIf desc.Contains("marine clay") Or desc.Contains("bay mud") Then
                s.Su = 25 : s.E = 8000 : s.gt = 16 : s.e50 = 0.04 : s.FR = 22
            ElseIf desc.Contains("glacial") Or desc.Contains("till") Then
                s.Su = 120 : s.E = 40000 : s.c = 15 : s.FR = 35 : s.gt = 21 : s.OCR = 2.5
            ElseIf desc.Contains("fat clay") Then
                s.Su *= 1.2 : s.E *= 1.1 : s.PIindex = 50 : s.e50 = 0.02 : s.FR = 22
            ElseIf desc.Contains("lean clay") Then
                s.Su *= 0.9 : s.PIindex = 25 : s.e50 = 0.02
            End If

            s.FRcv = s.FR : s.FRpeak = s.FR : s.KoNC = MODsoils.Ko_nOCR(s, s.OCR)
        End Sub

        Private Shared Sub SetGravelPropertiesFromDataset(ByRef s As Soil, ByVal desc As String)
            s.SoilType = 3 : s.Model = 1 : s.PYmodel = 1 : s.FR = 38 : s.c = 0 : s.gt = 20
            s.E = 50000 : s.kReese = 25000 : s.m = 0.5

            If desc.Contains("clayey gravel") Then
                s.c = 10 : s.FR = 36 : s.E = 45000
            ElseIf desc.Contains("silty gravel") Then
                s.c = 5 : s.FR = 37 : s.E = 48000
            ElseIf desc.Contains("sandy gravel") Or desc.Contains("gravelly sand") Then
                s.c = 0 : s.FR = 39 : s.E = 52000
            End If

            s.nOCR = 0.5 : s.KoNC = 1 - Math.Sin(RAD(s.FR)) : s.FRpeak = s.FR : s.FRcv = s.FR
        End Sub

        Private Shared Sub SetSiltPropertiesFromDataset(ByRef s As Soil, ByVal desc As String)
            s.SoilType = 2 : s.Model = 1 : s.PYmodel = 2 : s.FR = 28 : s.c = 5 : s.gt = 17
            s.E = 15000 : s.kReese = 8000 : s.m = 0.7

            If desc.Contains("organic silt") Then
                s.c = 2 : s.FR = 24 : s.gt = 15 : s.E = 8000
            ElseIf desc.Contains("micaceous") Then
                s.FR = 26 : s.E = 12000
            ElseIf desc.Contains("plastic silt") Then
                s.c = 8 : s.FR = 26 : s.E = 18000
            End If

            s.nOCR = 0.5 : s.KoNC = 1 - Math.Sin(RAD(s.FR)) : s.FRpeak = s.FR : s.FRcv = s.FR
        End Sub

        Private Shared Sub SetSandPropertiesFromDataset(ByRef s As Soil, ByVal desc As String)
            s.SoilType = 0 : s.Model = 1 : s.PYmodel = 1 : s.FR = 32 : s.c = 0 : s.gt = 19
            s.E = 30000 : s.kReese = 10000 : s.m = 0.5

            ' Size-based properties
            If desc.Contains("fine sand") Then
                s.FR = 30 : s.E = 25000 : s.SandCharacter = 0
            ElseIf desc.Contains("medium sand") Then
                s.FR = 32 : s.E = 30000 : s.SandCharacter = 1
            ElseIf desc.Contains("coarse sand") Then
                s.FR = 34 : s.E = 35000 : s.SandCharacter = 2
            End If

            ' Composition-based adjustments
            If desc.Contains("silty sand") Then
                s.c = 2 : s.FR = 30 : s.E = 25000
            ElseIf desc.Contains("clayey sand") Then
                s.c = 5 : s.FR = 28 : s.E = 22000
            ElseIf desc.Contains("clean sand") Then
                s.c = 0 : s.FR = 34 : s.E = 32000
            End If

            s.nOCR = 0.5 : s.KoNC = 1 - Math.Sin(RAD(s.FR)) : s.FRpeak = s.FR : s.FRcv = s.FR
        End Sub

        Private Shared Sub ApplyDatasetModifiers(ByRef s As Soil, ByVal desc As String)
            ' The order matters. Consistency runs first and branches on the type set during
            ' classification. Weathering runs next and may change rock (5) to type 4. Rock
            ' strength factors stack: "very weak completely weathered limestone" gives c = 800 ×
            ' 0.1 × 0.05 = 4.
            ApplyConsistencyModifiers(s, desc)
            ApplySpecialConditions(s, desc)
            ApplyWeatheringConditions(s, desc)
            ApplyEnvironmentalConditions(s, desc)
        End Sub

        Private Shared Sub ApplyConsistencyModifiers(ByRef s As Soil, ByVal desc As String)
            ' "very soft" must be tested before "soft", and "firm" before "stiff", because
            ' Contains matches substrings. "firm to stiff" takes the firm branch. For example,
            ' very soft base clay has Su = max(80 × 0.15, 8) = 12.
            If s.SoilType = 1 Then ' Clay
                If desc.Contains("very soft") Then
                    s.Su = Math.Max(s.Su * 0.15, 8)
                    s.E = Math.Max(s.E * 0.25, 2000)
                    s.e50 = 0.08
                    s.gt = Math.Max(s.gt - 2, 14)
                ElseIf desc.Contains("soft") And Not desc.Contains("very soft") Then
                    s.Su = Math.Max(s.Su * 0.3, 15)
                    s.E = Math.Max(s.E * 0.4, 4000)
                    s.e50 = 0.06
                    s.gt = Math.Max(s.gt - 1, 15)
                ElseIf desc.Contains("firm") Then
                    s.Su = s.Su * 0.7
                    s.E = s.E * 0.7
                    s.e50 = 0.03
                ElseIf desc.Contains("stiff") And Not desc.Contains("very stiff") Then
                    s.Su = s.Su * 1.8
                    s.E = s.E * 1.5
                    s.PYmodel = 4
                    s.e50 = 0.015
                    s.OCR = Math.Max(s.OCR, 1.5)
                ElseIf desc.Contains("very stiff") Then
                    s.Su = s.Su * 2.5
                    s.E = s.E * 2
                    s.PYmodel = 4
                    s.e50 = 0.008
                    s.OCR = Math.Max(s.OCR, 2.0)
                ElseIf desc.Contains("hard") Then
                    s.Su = s.Su * 3.5
                    s.E = s.E * 2.5
                    s.PYmodel = 4
                    s.e50 = 0.005
                    s.OCR = Math.Max(s.OCR, 3.0)
                End If

            ElseIf s.SoilType = 0 Or s.SoilType = 3 Then ' Sand or Gravel
                ' Only sand and gravel are adjusted here, and silt gets no density change. "medium
                ' dense" is tested before "dense" so it keeps the defaults. For example, dense
                ' sand goes from FR 32 to 36, E 48000, gt 19.95.
                If desc.Contains("very loose") Then
                    s.FR = Math.Max(s.FR - 8, 24) : s.E = s.E * 0.25 : s.gt = s.gt * 0.85
                ElseIf desc.Contains("loose") And Not desc.Contains("very loose") Then
                    s.FR = Math.Max(s.FR - 4, 27) : s.E = s.E * 0.5 : s.gt = s.gt * 0.9
                ElseIf desc.Contains("medium dense") Or desc.Contains("compact") Then
                    ' Use defaults
                ElseIf desc.Contains("dense") And Not desc.Contains("very dense") Then
                    s.FR = s.FR + 4 : s.E = s.E * 1.6 : s.gt = s.gt * 1.05
                ElseIf desc.Contains("very dense") Then
                    s.FR = s.FR + 8 : s.E = s.E * 2.2 : s.gt = s.gt * 1.12
                End If

            ElseIf s.SoilType = 5 Then ' Rock
                ' "very weak" is tested before "weak" because "weak" also matches it. The RQD
                ' limits only tighten the value toward the stated bound.
                If desc.Contains("very weak") Then
                    s.c = s.c * 0.1 : s.RockQu = s.RockQu * 0.2 : s.E = s.E * 0.1 : s.Bond = s.Bond * 0.1
                    s.RQD = Math.Min(s.RQD, 20)
                ElseIf desc.Contains("weak") Then
                    s.c = s.c * 0.3 : s.RockQu = s.RockQu * 0.4 : s.E = s.E * 0.3 : s.Bond = s.Bond * 0.3
                    s.RQD = Math.Min(s.RQD, 40)
                ElseIf desc.Contains("strong") And Not desc.Contains("very strong") Then
                    s.c = s.c * 1.5 : s.RockQu = s.RockQu * 1.5 : s.E = s.E * 1.5 : s.Bond = s.Bond * 1.5
                    s.RQD = Math.Max(s.RQD, 80)
                ElseIf desc.Contains("very strong") Then
                    s.c = s.c * 2.0 : s.RockQu = s.RockQu * 2.0 : s.E = s.E * 2.0 : s.Bond = s.Bond * 2.0
                    s.RQD = Math.Max(s.RQD, 95)
                End If
            End If
        End Sub

        Private Shared Sub ApplySpecialConditions(ByRef s As Soil, ByVal desc As String)
            ' Organic content
            If desc.Contains("organic") Or desc.Contains("peat") Then
                If desc.Contains("with organic") Then ' Organic inclusions vs organic soil
                    s.gt = Math.Min(s.gt, 18) : s.E *= 0.8
                    If s.SoilType = 1 Then
                        s.Su *= 0.8 : s.e50 = Math.Max(s.e50, 0.02)
                    Else
                        s.FR = Math.Min(s.FR, 25) : s.c = Math.Min(s.c, 10)
                    End If
                Else ' Organic soils
                    s.gt = Math.Min(s.gt, 16) : s.E = Math.Min(s.E, 8000)
                    If s.SoilType = 1 Then
                        s.Su = Math.Min(s.Su, 30) : s.e50 = Math.Max(s.e50, 0.04)
                    Else
                        s.FR = Math.Min(s.FR, 25) : s.c = Math.Min(s.c, 10)
                    End If
                End If
            End If

            ' Fill material
            If desc.Contains("fill") Or desc.Contains("made ground") Or desc.Contains("artificial") Then
                s.E = s.E * 0.7 : s.OCR = 1.0
                If s.SoilType = 0 Then s.c = Math.Max(s.c, 5)
            End If

            ' Cemented soils
            If desc.Contains("cemented") Or desc.Contains("indurated") Then
                ' Cemented sand is set to exactly c = 100, over the 50 floor. For clay, the
                ' factors multiply, so "moderately lime cemented" gives Su × 1.5 × 1.4 = 2.1 × Su.
                s.c = Math.Max(s.c, 50) : s.E = s.E * 1.5
                If s.SoilType = 0 Then s.c = 100
                If s.SoilType = 1 Then
                    If desc.Contains("moderately cemented") Then s.Su *= 1.5
                    If desc.Contains("strongly lime cemented") Then
                        s.Su *= 2.25
                    ElseIf desc.Contains("lime cemented") Then
                        s.Su *= 1.4
                    End If
                End If
            End If

            ' Additional terms that can affect properties
            If desc.Contains("shell") Or desc.Contains("shells") Then s.FR = s.FR + 2 : s.E = s.E * 1.2
            If desc.Contains("mica") Or desc.Contains("micaceous") Then s.FR = s.FR - 2 : s.E = s.E * 0.9
        End Sub

        Private Shared Sub ApplyWeatheringConditions(ByRef s As Soil, ByVal desc As String)
            If s.SoilType = 5 Then ' Rock weathering
                ' After conversion to type 4, the type-5 steps in FinalizeProperties (PYmodel 5,
                ' RockQu fallback) no longer apply. For example, limestone c goes from 800 to 40.
                If desc.Contains("completely weathered") Or desc.Contains("extremely weathered") Then
                    s.SoilType = 4 ' Convert to weak rock
                    s.Model = 1
                    s.c = s.c * 0.05 : s.E = s.E * 0.1 : s.RockQu = s.RockQu * 0.1 : s.Bond = s.Bond * 0.05
                    s.RQD = 0
                ElseIf desc.Contains("highly weathered") Then
                    s.c = s.c * 0.1 : s.E = s.E * 0.2 : s.RockQu = s.RockQu * 0.15 : s.Bond = s.Bond * 0.1
                    s.RQD = 15
                ElseIf desc.Contains("moderately weathered") Then
                    s.c = s.c * 0.4 : s.E = s.E * 0.5 : s.RockQu = s.RockQu * 0.5 : s.Bond = s.Bond * 0.4
                    s.RQD = 40
                ElseIf desc.Contains("slightly weathered") Then
                    s.c = s.c * 0.8 : s.E = s.E * 0.8 : s.RockQu = s.RockQu * 0.8 : s.Bond = s.Bond * 0.8
                    s.RQD = 70
                ElseIf desc.Contains("fresh") Or desc.Contains("sound") Then
                    s.RQD = 90
                End If
            End If
        End Sub

        Private Shared Sub ApplyEnvironmentalConditions(ByRef s As Soil, ByVal desc As String)
            ' Water content effects (subtle adjustments)
            If desc.Contains("saturated") Or desc.Contains("wet") Then
                If s.SoilType = 0 Or s.SoilType = 3 Then s.gt = s.gt + 1.0 ' Granular soils
            ElseIf desc.Contains("dry") Then
                s.gt = s.gt - 1.0
            End If

            ' Marine/estuarine origin
            If desc.Contains("marine") Or desc.Contains("bay mud") Or desc.Contains("estuarine") Then
                ' The cap runs after the consistency factors, so "stiff marine clay" reaches 25 ×
                ' 1.8 = 45 and is then held to 40.
                If s.SoilType = 1 Then s.Su = Math.Min(s.Su, 40) : s.E = Math.Min(s.E, 10000) : s.gt = Math.Min(s.gt, 16)
            End If

            ' Glacial origin
            If desc.Contains("glacial") Or desc.Contains("till") Then
                ' This applies to every soil type, including rock. For glacial clay, c goes from
                ' 15 to 20.
                s.c = Math.Max(s.c, 20) : s.E = s.E * 1.3 : s.OCR = Math.Max(s.OCR, 2.0)
            End If
        End Sub

        Private Shared Sub FinalizeProperties(ByRef s As Soil)
            ' Calculate derived properties
            s.KoNC = 1 - Math.Sin(RAD(s.FR)) : s.gd = s.gt - 1.0 : s.nOCR = 0.8
            If s.SoilType = 1 AndAlso s.FR = 0 Then s.FR = 24
            ' Calculate critical state friction angle
            If s.FRcv = 0 Then s.FRcv = s.FR
            If s.SoilType = 1 And s.FRpeak = 0 Then s.FRpeak = Math.Round(DEG(Math.Atan(Math.Tan(RAD(s.FRcv)) / 1.5)), 1)

            ' Set hydraulic conductivity based on soil type
            s.Krm = 1 / 2 * 0.0001
            Select Case s.SoilType
                ' Kz is always 0.3 × Kx, so for sand it is 0.00003.
                Case 1 : s.Kx = 0.00000001 ' Clay
                Case 2 : s.Kx = 0.000001 ' Silt
                Case 0 : s.Kx = 0.0001 ' Sand
                Case 3 : s.Kx = 0.001 ' Gravel
                Case 4, 5 : s.Kx = 0.000000001 ' Rock
                Case Else : s.Kx = 0.00001
            End Select
            s.Kz = s.Kx * 0.3

            ' Ensure reasonable bounds
            s.E = Math.Max(s.E, 1000) : s.gt = Math.Max(s.gt, 12) : s.FR = Math.Max(s.FR, 15)

            ' Clay-specific: undrained shear strength
            If s.SoilType = 1 Then s.Su = Math.Max(s.Su, 5)

            If s.SoilType = 0 Then s.Color = Color.FromArgb(255, 229, 204)
            If s.SoilType = 1 Then s.Color = Color.FromArgb(243, 223, 241)
            If s.SoilType = 2 Then s.Color = Color.FromArgb(234, 209, 220)
            If s.SoilType = 3 Then s.Color = Color.FromArgb(217, 210, 233)
            If s.SoilType = 4 Then s.Color = Color.FromArgb(251, 214, 211)
            If s.SoilType = 5 Then s.Color = Color.FromArgb(204, 229, 255)
            ' FRcv is reset to the bounded FR, so it reflects every modifier.
            s.gd = s.gt : s.FRcv = s.FR

            s.Krm = (1 / 2) * 0.0001

            If s.SoilType = 1 Then
                If s.FRpeak = 0 Then s.FRpeak = Math.Round(DEG(Math.Atan(RAD(s.FRcv) / 1.5)), 1)
                s.IsUndrained = True : s.IsDrained = False
                If s.e50 = 0 Then s.e50 = 0.02
            End If

            If s.SoilType = 0 Then
                If s.kReese = 0 Then s.kReese = 10000
                If s.m = 0 Then s.m = 0.5
            End If

            If s.SoilType = 4 Then
                If s.kReese = 0 Then s.kReese = 15000
                If s.m = 0 Then s.m = 0.5
            End If

            If s.SoilType = 3 Then
                If s.kReese = 0 Then s.kReese = 25000
                If s.m = 0 Then s.m = 0.5
            End If

            If s.SoilType = 2 Then
                If s.kReese = 0 Then s.kReese = 8000
                ' Silt and rock always end with these PYmodel values, whatever earlier steps set.
                s.PYmodel = 2
                If s.m = 0 Then s.m = 0.7
            End If

            If s.SoilType = 5 Then
                ' RockQu falls back to twice the cohesion only when it is zero.
                If s.RockQu = 0 Then s.RockQu = 2 * s.c
                s.PYmodel = 5
            End If

        End Sub

        ' Utility methods
        Private Shared Function ContainsAnyPattern(ByVal text As String, ByVal patterns As String()) As Boolean
            ' Returns on the first match, and an empty pattern list gives False.
            For Each pattern As String In patterns
                If text.Contains(pattern) Then Return True
            Next
            Return False
        End Function

        Private Shared Function TruncateDescription(ByVal description As String, ByVal maxLength As Integer) As String
            If description.Length <= maxLength Then Return description
            ' When the last space is past 80% of maxLength (past 40 for 50), the cut is made there
            ' with no ellipsis. Otherwise the text is cut to maxLength − 3 characters and "..." is
            ' added, for 50 characters in total.
            Dim truncated = description.Substring(0, maxLength).LastIndexOf(" ")
            If truncated > maxLength * 0.8 Then Return description.Substring(0, truncated)
            Return description.Substring(0, maxLength - 3) & "..."
        End Function

        Private Shared Function RAD(ByVal degrees As Double) As Double
            Return degrees * Math.PI / 180.0
        End Function

        Private Shared Function DEG(ByVal radians As Double) As Double
            Return radians * 180.0 / Math.PI
        End Function

        Public Shared Function ProcessSoilDescriptions(ByVal descriptions As String(),
                                               ByVal Optional startDepth As Double = 0.0,
                                               ByVal Optional layerThickness As Double = 2.0,
                                               ByVal Optional gwtDepth As Double = 3.0) As List(Of Soil)
            Dim soils As New List(Of Soil)

            For i As Integer = 0 To descriptions.Length - 1
                ' Each layer's depth is the middle of its slice. With start 0 and thickness 2, the
                ' layers sit at 1, 3, 5 and so on. Each layer's stress is computed on its own,
                ' with no sum over the layers above.
                Dim depth As Double = startDepth + (i * layerThickness) + (layerThickness / 2.0)
                Dim layerSoil As Soil = CreateSoilFromDatasetDescription(descriptions(i), depth, gwtDepth)
                ' The "L" prefix is added after truncation, so names can exceed 50 characters.
                layerSoil.Name = "L" & (i + 1).ToString & "_" & layerSoil.Name ' Enhance soil name with layer info
                soils.Add(layerSoil)
            Next

            Return soils
        End Function

        Public Shared Function ProcessSingleDescription(ByVal description As String,
                                                ByVal Optional depth As Double = 5.0,
                                                ByVal Optional gwtDepth As Double = 3.0) As Soil
            ' No forced type is passed here, so the soil type always comes from the text.
            Return CreateSoilFromDatasetDescription(description, depth, gwtDepth)
        End Function


    End Class

End Module
