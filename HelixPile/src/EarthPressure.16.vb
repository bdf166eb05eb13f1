' Fills a SoilLayer2 from the child elements of one XML node. It first gives a group of fields
' starting values from BinaryResources, then walks the children and parses each element's text
' into the field whose case matches the element's local name. After the loop it adjusts values for
' older saved files: flags read during the walk can replace the soil type, and the resulting type
' decides whether e50 or kReese gets a value when it still equals BinaryResources.GetDouble(8).
' The kReese value depends on the unit system reported by CountryLookup.GeneralInfo(), so that
' must be usable whenever this runs.
Imports System.Xml

Partial Module EarthPressure

    ''' <summary>
    ''' Because soil is ByRef, every assignment reaches the caller's variable even if SoilLayer2 is
    ''' a structure. Fields with no matching child element keep whatever they held on entry, except
    ''' those given starting values below. Conversion failures from CInt, CDbl or CBool are not
    ''' caught here. They propagate to the caller, leaving soil filled only up to the failing
    ''' element.
    ''' </summary>
    Public Sub ReadSoilFromXML(ByRef xmlNode As XmlNode, ByRef soil As SoilLayer2)
        ' Starting values are set before the loop so that a file lacking the matching element
        ' still yields a defined value. When the element is present, the loop overwrites it. Every
        ' field set in this block except EurRatio has a case in the loop below.
        soil.eRF = BinaryResources.GetDouble(Fifteen)
        soil.rF = BinaryResources.GetDouble(247)
        soil.PYmodel = BinaryResources.GetInt(1)
        soil.RockQu = BinaryResources.GetDouble(8)
        ' Stored as a Boolean by comparing the integer with zero, so any nonzero result gives
        ' True.
        soil.RockDoNotUseQu = BinaryResources.GetInt(1) <> 0
        soil.RQD = BinaryResources.GetDouble(8)
        soil.Krm = BinaryResources.GetDouble(454)
        soil.PercentFines = BinaryResources.GetDouble(3)
        soil.WellGradedPercent = BinaryResources.GetDouble(3)
        ' No case in the loop writes EurRatio, so the check after the loop always sees this value.
        soil.EurRatio = BinaryResources.GetDouble(3)
        soil.RatioErock_Side = BinaryResources.GetDouble(1)
        soil.ePeak = BinaryResources.GetDouble(83)
        soil.eResidual = BinaryResources.GetDouble(Fifteen)
        soil.RatioResidualReduce = BinaryResources.GetDouble(97)
        soil.REC = BinaryResources.GetDouble(3)
        soil.MC = BinaryResources.GetDouble(3)

        ' These flags only record what the file says and default to False when their elements are
        ' absent. They are applied to SoilType after the loop, so their effect does not depend on
        ' where those elements appear relative to the SoilType element.
        Dim OldVersionClay As Boolean
        Dim OldVersionClayNoCohesion As Boolean
        Dim OldVersionNonCohesive As Boolean
        Dim OldVersionOtherSoil As Boolean
        ' Only direct children are visited; nested elements are not read. A child whose LocalName
        ' matches no case is skipped, since the Select has no Case Else. LocalName excludes any
        ' namespace prefix, so prefixed and unprefixed elements match alike.
        For Each Node As XmlNode In xmlNode.ChildNodes
            ' Case expressions are evaluated top to bottom until one equals the name, so one node
            ' can cost many TextDecoder.Decode calls. If two cases produce the same string, only
            ' the first one's assignment ever runs.
            Select Case Node.LocalName
                Case TextDecoder.Decode("j[i", 61892)
                    ' InnerText joins the text of all descendant nodes, so markup inside this
                    ' element is flattened into the stored string.
                    soil.Name = Node.InnerText
                Case TextDecoder.Decode("j[f[", 61295)
                    soil.Description = Node.InnerText
                Case TextDecoder.Decode("j[p", 61057)
                    Dim unusedValue As Integer = CInt(Node.InnerText)
                Case TextDecoder.Decode("j[m[", 60962)
                    ' CInt rounds fractional text to the nearest integer with ties to even, so
                    ' "2.5" gives 2. It throws on text that is not numeric or lies outside the
                    ' Integer range.
                    soil.SoilType = CInt(Node.InnerText)
                Case TextDecoder.Decode("j[i[", 63733)
                    ' Overwrites the starting PYmodel value assigned before the loop.
                    soil.PYmodel = CInt(Node.InnerText)
                Case TextDecoder.Decode("j[q", 57394)
                    ' CBool accepts "True" or "False" in any letter case, and also numeric text,
                    ' where zero gives False and any other number gives True.
                    OldVersionClayNoCohesion = CBool(Node.InnerText)
                Case TextDecoder.Decode("j[n", 60138)
                    OldVersionClay = CBool(Node.InnerText)
                Case TextDecoder.Decode("j[o", 60237)
                    OldVersionNonCohesive = CBool(Node.InnerText)
                Case TextDecoder.Decode("", 61970)
                    OldVersionOtherSoil = CBool(Node.InnerText)


                Case TextDecoder.Decode("mi[F", 57756)
                    ' CDbl parses using the current culture, so a decimal separator in the file
                    ' that differs from the culture's may be rejected or read as a different
                    ' number.
                    soil.FrictionAngle = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[t", 62466)
                    soil.yAngle = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[E", 61727)
                    soil.Cohesion = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gu", 62365)
                    soil.UndrainedShearStrength = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[v", 61450)
                    soil.UnitWeightTotal = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[w", 61323)
                    soil.UnitWeightDry = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gi", 58153)
                    ' Overwrites the starting RockQu value; RockDoNotUseQu, RQD and Krm below
                    ' follow the same pattern.
                    soil.RockQu = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gj", 59988)
                    soil.RockDoNotUseQu = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[GR", 59310)
                    soil.RQD = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GQ", 57369)
                    soil.Krm = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[GJ", 60929)
                    soil.Rock_JointsOpen = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[k", 63466)
                    soil.UseInVariation = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[G{", 61796)
                    ' The integer is a packed 32-bit ARGB value with alpha in the top byte. For
                    ' example, -16777216 is &HFF000000, which is opaque black. Any colour with
                    ' alpha of 128 or more is therefore stored as a negative number, and text
                    ' beyond the Integer range makes CInt throw.
                    Dim argb As Integer = CInt(Node.InnerText)
                    soil.Color = System.Drawing.Color.FromArgb(argb)

                Case TextDecoder.Decode("mi[GO", 61741)
                    soil.ShearStiffnessX = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GP", 60676)
                    soil.ShearStiffnessZ = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[u", 62950)
                    soil.Model = CInt(Node.InnerText)
                Case TextDecoder.Decode("mi[GH", 57466)
                    soil.IsDrained = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[GI", 59463)
                    soil.IsUndrained = CBool(Node.InnerText)


                Case TextDecoder.Decode("mi[GD", 58094)
                    soil.ElasticModulus = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GE", 59716)
                    soil.Eu = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[l", 61426)
                    soil.ModulusExponent = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[m", 61531)
                    soil.PoissonRatio = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hl", 63271)
                    soil.PoissonRatioUnload = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GK", 62264)
                    soil.Pref = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gg", 60451)
                    soil.Eoed = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[y", 59198)
                    soil.Cv = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[z", 63274)
                    soil.Ch = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GA", 62695)
                    soil.Cc = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GB", 57511)
                    soil.Cr = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GF", 60578)
                    soil.InitialVoidRatio = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Go", 60112)
                    ' A kReese still equal to BinaryResources.GetDouble(8) after the loop may be
                    ' replaced below, depending on the final SoilType.
                    soil.kReese = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GC", 59128)
                    ' An e50 still equal to BinaryResources.GetDouble(8) after the loop may be
                    ' replaced below when SoilType equals BinaryResources.GetInt(0).
                    soil.e50 = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[q", 62317)
                    soil.InterfaceFriction = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[D", 57577)
                    soil.SpringType = CInt(Node.InnerText)
                Case TextDecoder.Decode("mi[Hv", 62135)
                    soil.NormalisedOcr = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hw", 62131)
                    soil.KoNormallyConsolidated = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gs", 57623)
                    soil.ActiveCoefficientCv = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gt", 62854)
                    soil.PassiveCoefficientCv = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gu", 62058)
                    soil.RankineActiveCoefficient = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gv", 57432)
                    soil.RankinePassiveCoefficient = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gw", 63356)
                    soil.Kwu = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HE", 63533)
                    soil.SimpleClayType = CInt(Node.InnerText)
                Case TextDecoder.Decode("mi[Hf", 61371)
                    soil.Coefv = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hg", 62832)
                    soil.Coefh = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hc", 63672)
                    soil.Pa = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gy", 63647)
                    soil.rkur = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Hk", 59498)
                    soil.nSPT = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Gl", 58303)
                    soil.qC = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Gm", 59261)
                    soil.qS = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hn", 63293)
                    soil.qNK = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hp", 61224)
                    soil.MinSh = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hr", 57761)
                    soil.MinK = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[Hs", 58424)
                    soil.STD_Fr = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Ht", 57851)
                    soil.STD_c = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hu", 62016)
                    soil.STD_Su = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hx", 59696)
                    soil.STD_E = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hy", 60014)
                    soil.STD_mE = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hw", 58015)
                    soil.STD_K = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hz", 61340)
                    soil.STD_Rur = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[HF", 60723)
                    soil.LIMmD_Fr = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HG", 57981)
                    soil.LIMmU_Fr = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HH", 60241)
                    soil.LIMmD_c = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HI", 62455)
                    soil.LIMmU_c = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HJ", 58747)
                    soil.LIMmD_Su = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HK", 63582)
                    soil.LIMmU_Su = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HL", 60386)
                    soil.LIMmD_E = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HM", 57593)
                    soil.LIMmU_E = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GX", 62116)
                    soil.LIMmD_K = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GY", 58150)
                    soil.LIMmU_K = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HN", 61284)
                    soil.LIMmD_mE = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HO", 59062)
                    soil.LIMmU_mE = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HP", 63637)
                    soil.LIMmL_Rur = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HQ", 60688)
                    soil.LIMmD_Rur = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HR", 62875)
                    soil.LIMmU_Rur = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[HV", 59986)
                    soil.VAR_FR = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[HS", 58787)
                    soil.VAR_C = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[HT", 61328)
                    soil.VAR_Su = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[HW", 62743)
                    soil.VAR_E = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[HX", 58984)
                    soil.VAR_K = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[HY", 59325)
                    soil.VAR_mE = CBool(Node.InnerText)
                Case TextDecoder.Decode("mi[HZ", 59596)
                    soil.VAR_Rur = CBool(Node.InnerText)

                Case TextDecoder.Decode("mi[d", 60282)
                    soil.Use_Percentages = CBool(Node.InnerText)

                Case TextDecoder.Decode("mi[GG", 62125)
                    soil.Bond = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[v ", 63100)
                    soil.UseParatieResistance = CBool(Node.InnerText)

                Case TextDecoder.Decode("mi[Fx", 61185)
                    soil.N60 = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Fy", 61103)
                    soil.D50 = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[GN", 61446)
                    soil.DR = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[FA", 57986)
                    soil.SVeff = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[FB", 58192)
                    soil.SVtot = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Gx", 58095)
                    soil.PIindex = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[Gz", 58944)
                    soil.ConstantVolumeFrictionAngle = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[Hb", 58252)
                    soil.FRpeak = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[HB", 61619)
                    soil.OCR = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[GL", 57835)
                    soil.nHammer = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[w ", 60719)
                    soil.UseClaySVEslope = CBool(Node.InnerText)

                Case TextDecoder.Decode("mi[FY", 63335)
                    soil.SuStart = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[FZ", 59177)
                    soil.fClaySVEslope = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[GV", 60511)
                    soil.PL = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[exuGI", 62941)
                    soil.Ks_Nails = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[exxGG", 57918)
                    soil.BondNails = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[FE", 60672)
                    soil.D10 = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[FF", 58707)
                    soil.D30 = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[FG", 63729)
                    soil.D60 = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Fm", 62996)
                    soil.Cu = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Fi", 62091)
                    soil.Ccc = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[FI", 57919)
                    soil.eVoid = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Gf", 63393)
                    soil.gSolids = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[FT", 61195)
                    soil.LLlimit = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[FU", 63278)
                    soil.PLlimit = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[y ", 59499)
                    ' Overwrites the starting eRF value; rF on the next case does the same for its
                    ' own starting value.
                    soil.eRF = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[f ", 60595)
                    soil.rF = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[HA", 63202)
                    soil.qBearingULT = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[HM ", 60364)
                    ' PercentFines, WellGradedPercent and RatioErock_Side also have starting
                    ' values from before the loop, which these cases replace.
                    soil.PercentFines = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[HH ", 62359)
                    soil.WellGradedPercent = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[wv", 58961)
                    soil.RatioErock_Side = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[wx", 59182)
                    soil.UseStrainSoftening = CBool(Node.InnerText)

                Case TextDecoder.Decode("mi[wKj", 58193)
                    soil.RatioResidualReduce = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[ZjKwx", 62695)
                    ' ePeak and eResidual overwrite their starting values, and the starting value
                    ' of eResidual comes from the same call as eRF.
                    soil.ePeak = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[ZjKvx", 61117)
                    soil.eResidual = CDbl(Node.InnerText)


                Case TextDecoder.Decode("mi[Hh ", 62249)
                    soil.RockQuality = CInt(Node.InnerText)
                Case TextDecoder.Decode("mi[ExLM", 60362)
                    soil.RockType = CInt(Node.InnerText)


                Case TextDecoder.Decode("mi[ZjKAx", 58915)
                    soil.RockJoint_Thickness = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[ZjKBx", 62295)
                    soil.RockJoint_Spacing = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[Hh G", 61004)
                    soil.PercentGravel = CDbl(Node.InnerText)
                Case TextDecoder.Decode("mi[GmK", 57851)
                    soil.RockExactType = CInt(Node.InnerText)


                Case TextDecoder.Decode("mi[m{", 62925)
                    soil.REC = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[{", 63679)
                    soil.MC = CDbl(Node.InnerText)

                Case TextDecoder.Decode("mi[uv", 61622)
                    ' Integer codes such as this one are stored exactly as read, with no check
                    ' against any set of allowed values.
                    soil.SoilDescriptionFHWADFLT2 = CInt(Node.InnerText)

                Case TextDecoder.Decode("mi[uq", 60109)
                    soil.SoilPlasticityDescribe = CInt(Node.InnerText)


                Case TextDecoder.Decode("mi[w{", 62105)
                    soil.SoilDescriptionFHWADFLT2_FULL = CInt(Node.InnerText)

                Case TextDecoder.Decode("mi[w{p ", 60829)

                    soil.SoilDescriptionFHWADFLT2_Secondary = CInt(Node.InnerText)

                Case TextDecoder.Decode("mi[uh ", 61239)
                    ' The last recognised element; a child after it with an unknown name is
                    ' ignored like any other.
                    soil.USCS_Code = CInt(Node.InnerText)


            End Select
        Next
        'for older program versions
        If soil.EurRatio <= BinaryResources.GetDouble(8) Then
            ' EurRatio is replaced by BinaryResources.GetDouble(43) whenever it is at or below
            ' BinaryResources.GetDouble(8). Because the test is <=, values below that threshold
            ' are replaced as well as an equal one.
            soil.EurRatio = BinaryResources.GetDouble(43)
        End If

        ' The four checks run in this order, so when several flags are true the last true one
        ' wins. For example, with OldVersionClay and OldVersionClayNoCohesion both true, SoilType
        ' ends as BinaryResources.GetInt(1). Any true flag replaces a SoilType read from the file.
        If OldVersionClay Then
            soil.SoilType = BinaryResources.GetInt(0)
        End If
        If OldVersionOtherSoil Then
            soil.SoilType = BinaryResources.GetInt(Sixteen)
        End If
        If OldVersionNonCohesive Then
            soil.SoilType = BinaryResources.GetInt(3)
        End If
        If OldVersionClayNoCohesion Then
            soil.SoilType = BinaryResources.GetInt(1)
        End If

        ' This test uses SoilType after the old-version adjustments. The GetInt(0) type gets only
        ' an e50 default. Types other than GetInt(0) and GetInt(Sixteen) get only a kReese
        ' default, and the GetInt(Sixteen) type gets neither.
        If soil.SoilType = BinaryResources.GetInt(0) Then
            ' This is exact floating-point equality, so an e50 that differs even slightly from
            ' BinaryResources.GetDouble(8) is kept as read.
            If soil.e50 = BinaryResources.GetDouble(8) Then
                soil.e50 = BinaryResources.GetDouble(134)
            End If
        Else
            ' Reached only when SoilType is not GetInt(0); this inner test then excludes the
            ' GetInt(Sixteen) type from the kReese default.
            If soil.SoilType <> BinaryResources.GetInt(Sixteen) Then
                If soil.kReese = BinaryResources.GetDouble(8) Then
                    ' The default depends on the unit system: GetDouble(97) when UnitSystem equals
                    ' GetInt(0), otherwise GetDouble(1690). A file without a kReese value can
                    ' therefore load with a different kReese under a different unit setting.
                    If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(0) Then
                        soil.kReese = BinaryResources.GetDouble(97)
                    Else
                        soil.kReese = BinaryResources.GetDouble(1690)
                    End If
                End If
            End If
        End If


    End Sub

End Module
