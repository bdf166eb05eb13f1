' Fills a soil layer record from the child elements of one XML node. It first gives a set of
' fields fixed defaults, several of them -1 or 0. It then walks the children once and copies each
' recognised element's text, converted to a number, integer or Boolean, into its matching field.
' After the loop it applies fallbacks: a default unload ratio, the soil-type flags overriding
' SoilType, and default e50 or kReese values chosen by the final SoilType. The caller's record is
' changed in place.
Option Strict Off
Option Explicit On

Partial Module MODsoils

    ''' <summary>
    ''' Only the fields set at the top are reset. Every other field, including Name, FrictionAngle
    ''' and SoilType itself, keeps whatever the caller's record already held when its element is
    ''' missing from the XML.
    ''' </summary>
    Public Sub ReadSoilFromXML(ByRef xL As XML.XmlNode, ByRef s As EarthPressure.SoilLayer2)

        ' These defaults are written before the loop, so a matching element read later replaces
        ' them; without the element the default stands.
        s.eRF = 4.0
        s.rF = 0.9
        ' PYmodel is reset to 0 so that a value left from an earlier read does not carry over when
        ' the XML omits the element.
        s.PYmodel = 0

        s.RockQu = 0
        s.RockDoNotUseQu = False

        s.RQD = 0.0
        s.Krm = 0.0005

        ' The four type flags are local and start False. They are set only by their elements and
        ' are applied to SoilType after the loop.
        Dim IsSand As Boolean = False
        Dim IsSilt As Boolean = False
        Dim IsRock As Boolean = False
        Dim IsClay As Boolean = False

        ' These two stay at -1 when their elements are absent, because only the PercentFines and
        ' WellGradedPercent cases below write them.
        s.PercentFines = -1
        s.WellGradedPercent = -1

        ' Starting at -1 makes sure the fallback after the loop fires unless the XML gives a
        ' positive rEur.
        s.EurRatio = -1  ' Eur = E50 * rEur

        s.RatioErock_Side = 0.25 ' коэффициент снижения E в основании 25% от Emod по умолчанию в database

        s.ePeak = 1.5  ' -1.5 percent
        s.eResidual = 4.0 ' -4 percent
        s.RatioResidualReduce = 20.0 ' residual reduce by 20

        ' REC and MC likewise stay -1 unless their elements are present.
        s.REC = -1
        s.MC = -1

        ' ChildNodes also returns text and comment nodes, whose LocalName does not match any case,
        ' so they fall to Case Else. If an element appears twice, the later one wins. CDbl, CInt
        ' and CBool parse the text with the current culture and throw on text they cannot convert.
        ' That leaves the record partly filled, with no later fallbacks applied.
        For Each nd As XML.XmlNode In xL.ChildNodes ' go nodes
            Select Case nd.LocalName
                Case "Name" : s.Name = nd.InnerText
                Case "Description" : s.Description = nd.InnerText

                Case "UnitSystem" : Dim unitSys As Integer = CInt(nd.InnerText)

                ' A SoilType read here can still be replaced after the loop when any of the Is*
                ' flags is True.
                Case "SoilType" : s.SoilType = CInt(nd.InnerText)
                Case "PYmodel" : s.PYmodel = CInt(nd.InnerText)

                Case "IsSand" : IsSand = CBool(nd.InnerText)
                Case "IsClay" : IsClay = CBool(nd.InnerText)
                Case "IsSilt" : IsSilt = CBool(nd.InnerText)
                Case "IsRock" : IsRock = CBool(nd.InnerText)


                Case "FR" : s.FrictionAngle = CDbl(nd.InnerText)
                Case "yAngle" : s.yAngle = CDbl(nd.InnerText)
                Case "c" : s.Cohesion = CDbl(nd.InnerText)
                Case "Su" : s.UndrainedShearStrength = CDbl(nd.InnerText)
                Case "gt" : s.UnitWeightTotal = CDbl(nd.InnerText)
                Case "gd" : s.UnitWeightDry = CDbl(nd.InnerText)
                ' RockQu, RockDoNotUseQu, RQD and Krm overwrite the rock defaults set before the
                ' loop.
                Case "RockQu" : s.RockQu = CDbl(nd.InnerText)
                Case "RockDoNotUseQu" : s.RockDoNotUseQu = CBool(nd.InnerText)
                Case "RQD" : s.RQD = CDbl(nd.InnerText)
                Case "Krm" : s.Krm = CDbl(nd.InnerText)
                Case "Rock_JointsOpen" : s.Rock_JointsOpen = CBool(nd.InnerText)

                Case "UseInVariation" : s.UseInVariation = CBool(nd.InnerText)
                Case "Color"
                    Dim CC As Integer = CInt(nd.InnerText)
                    ' Color.FromArgb with one Integer treats the value as packed alpha, red, green
                    ' and blue bytes.
                    s.Color = Color.FromArgb(CC)
                Case "Kx" : s.ShearStiffnessX = CDbl(nd.InnerText)
                Case "Kz" : s.ShearStiffnessZ = CDbl(nd.InnerText)
                Case "Model" : s.Model = CInt(nd.InnerText)
                Case "IsDrained" : s.IsDrained = CBool(nd.InnerText)
                Case "IsUndrained" : s.IsUndrained = CBool(nd.InnerText)

                Case "E" : s.ElasticModulus = CDbl(nd.InnerText)
                Case "Eu" : s.Eu = CDbl(nd.InnerText)
                Case "m" : s.ModulusExponent = CDbl(nd.InnerText)
                Case "v" : s.PoissonRatio = CDbl(nd.InnerText)
                Case "vur" : s.PoissonRatioUnload = CDbl(nd.InnerText)

                Case "Pref" : s.Pref = CDbl(nd.InnerText)
                Case "Eoed" : s.Eoed = CDbl(nd.InnerText)

                Case "Cv" : s.Cv = CDbl(nd.InnerText)
                Case "Ch" : s.Ch = CDbl(nd.InnerText)

                Case "Cc" : s.Cc = CDbl(nd.InnerText)
                Case "Cr" : s.Cr = CDbl(nd.InnerText)
                Case "e0" : s.InitialVoidRatio = CDbl(nd.InnerText)

                Case "kReese" : s.kReese = CDbl(nd.InnerText)
                Case "e50" : s.e50 = CDbl(nd.InnerText)
                Case "f" : s.InterfaceFriction = CDbl(nd.InnerText)

                Case "SpringType" : s.SpringType = CInt(nd.InnerText)
                Case "nOCR" : s.NormalisedOcr = CDbl(nd.InnerText)
                Case "KoNC" : s.KoNormallyConsolidated = CDbl(nd.InnerText)
                Case "KaCV" : s.ActiveCoefficientCv = CDbl(nd.InnerText)
                Case "KpCV" : s.PassiveCoefficientCv = CDbl(nd.InnerText)
                Case "KaP" : s.RankineActiveCoefficient = CDbl(nd.InnerText)
                Case "KpP" : s.RankinePassiveCoefficient = CDbl(nd.InnerText)
                Case "Kwu" : s.Kwu = CDbl(nd.InnerText)

                Case "SimpleClayType" : s.SimpleClayType = CInt(nd.InnerText)
                Case "Coefv" : s.Coefv = CDbl(nd.InnerText)
                Case "Coefh" : s.Coefh = CDbl(nd.InnerText)
                Case "Pa" : s.Pa = CDbl(nd.InnerText)
                Case "rkur" : s.rkur = CDbl(nd.InnerText)
                ' The rEur element fills EurRatio; a value of zero or less here is replaced by 3
                ' after the loop.
                Case "rEur" : s.EurRatio = CDbl(nd.InnerText)

                Case "nSPT" : s.nSPT = CDbl(nd.InnerText)
                Case "qC" : s.qC = CDbl(nd.InnerText)

                Case "qS" : s.qS = CDbl(nd.InnerText)
                Case "qNK" : s.qNK = CDbl(nd.InnerText)

                Case "MinSh" : s.MinSh = CDbl(nd.InnerText)
                Case "MinK" : s.MinK = CDbl(nd.InnerText)

                    ' statistics for monte-carlo values
                Case "STD_Fr" : s.STD_Fr = CDbl(nd.InnerText)
                Case "STD_c" : s.STD_c = CDbl(nd.InnerText)
                Case "STD_Su" : s.STD_Su = CDbl(nd.InnerText)
                Case "STD_E" : s.STD_E = CDbl(nd.InnerText)
                Case "STD_mE" : s.STD_mE = CDbl(nd.InnerText)
                Case "STD_K" : s.STD_K = CDbl(nd.InnerText)
                Case "STD_Rur" : s.STD_Rur = CDbl(nd.InnerText)
                    ' new limiting ranges
                Case "LIMmD_Fr" : s.LIMmD_Fr = CDbl(nd.InnerText)
                Case "LIMmU_Fr" : s.LIMmU_Fr = CDbl(nd.InnerText)
                Case "LIMmD_c" : s.LIMmD_c = CDbl(nd.InnerText)
                Case "LIMmU_c" : s.LIMmU_c = CDbl(nd.InnerText)
                Case "LIMmD_Su" : s.LIMmD_Su = CDbl(nd.InnerText)
                Case "LIMmU_Su" : s.LIMmU_Su = CDbl(nd.InnerText)
                Case "LIMmD_E" : s.LIMmD_E = CDbl(nd.InnerText)
                Case "LIMmU_E" : s.LIMmU_E = CDbl(nd.InnerText)
                Case "LIMmD_K" : s.LIMmD_K = CDbl(nd.InnerText)
                Case "LIMmU_K" : s.LIMmU_K = CDbl(nd.InnerText)
                Case "LIMmD_mE" : s.LIMmD_mE = CDbl(nd.InnerText)
                Case "LIMmU_mE" : s.LIMmU_mE = CDbl(nd.InnerText)
                ' The Rur limits read three elements (L, D and U), unlike the other parameters,
                ' which read only D and U.
                Case "LIMmL_Rur" : s.LIMmL_Rur = CDbl(nd.InnerText)
                Case "LIMmD_Rur" : s.LIMmD_Rur = CDbl(nd.InnerText)
                Case "LIMmU_Rur" : s.LIMmU_Rur = CDbl(nd.InnerText)

                    ' is variable soil?
                Case "VAR_FR" : s.VAR_FR = CBool(nd.InnerText)
                Case "VAR_C" : s.VAR_C = CBool(nd.InnerText)
                Case "VAR_Su" : s.VAR_Su = CBool(nd.InnerText)
                Case "VAR_E" : s.VAR_E = CBool(nd.InnerText)
                Case "VAR_K" : s.VAR_K = CBool(nd.InnerText)
                Case "VAR_mE" : s.VAR_mE = CBool(nd.InnerText)
                Case "VAR_Rur" : s.VAR_Rur = CBool(nd.InnerText)

                Case "Use_Percentages" : s.Use_Percentages = CBool(nd.InnerText)

                Case "Bond" : s.Bond = CDbl(nd.InnerText)
                Case "UseParatieResistance" : s.UseParatieResistance = CBool(nd.InnerText)
                Case "N60" : s.N60 = CDbl(nd.InnerText)
                Case "D50" : s.D50 = CDbl(nd.InnerText)

                Case "DR" : s.DR = CDbl(nd.InnerText)

                Case "SVeff" : s.SVeff = CDbl(nd.InnerText)
                Case "SVtot" : s.SVtot = CDbl(nd.InnerText)

                    ' PLAXIS SOILS ALL FOR SOILS
                Case "PIindex" : s.PIindex = CDbl(nd.InnerText)

                Case "FRcv" : s.ConstantVolumeFrictionAngle = CDbl(nd.InnerText)
                Case "FRpeak" : s.FRpeak = CDbl(nd.InnerText)

                Case "OCR" : s.OCR = CDbl(nd.InnerText)

                Case "nHammer" : s.nHammer = CDbl(nd.InnerText)

                    ' NEW SVEslope
                Case "UseClaySVEslope" : s.UseClaySVEslope = CBool(nd.InnerText)
                Case "SuStart" : s.SuStart = CDbl(nd.InnerText)
                Case "fClaySVEslope" : s.fClaySVEslope = CDbl(nd.InnerText)

                Case "PL" : s.PL = CDbl(nd.InnerText)

                Case "Ks_Nails" : s.Ks_Nails = CDbl(nd.InnerText)
                Case "BondNails" : s.BondNails = CDbl(nd.InnerText)

                    ' new percent passing for gradation
                Case "D10" : s.D10 = CDbl(nd.InnerText)
                Case "D30" : s.D30 = CDbl(nd.InnerText)
                Case "D60" : s.D60 = CDbl(nd.InnerText)

                Case "Cu" : s.Cu = CDbl(nd.InnerText)  ' u=uniform, w=with variable Cc
                ' Ccc is a different element and field from Cc read above, so the two values never
                ' overwrite each other.
                Case "Ccc" : s.Ccc = CDbl(nd.InnerText)

                    ' limit liquid and plastic values for exact soil
                Case "eVoid" : s.eVoid = CDbl(nd.InnerText)
                Case "gSolids" : s.gSolids = CDbl(nd.InnerText)

                Case "LLlimit" : s.LLlimit = CDbl(nd.InnerText)
                Case "PLlimit" : s.PLlimit = CDbl(nd.InnerText)

                ' eRF and rF replace the 4.0 and 0.9 defaults set before the loop.
                Case "eRF" : s.eRF = CDbl(nd.InnerText)
                Case "rF" : s.rF = CDbl(nd.InnerText)

                Case "qBearingULT" : s.qBearingULT = CDbl(nd.InnerText)
                ' Supplying either element replaces the -1 set before the loop.
                Case "PercentFines" : s.PercentFines = CDbl(nd.InnerText)
                Case "WellGradedPercent" : s.WellGradedPercent = CDbl(nd.InnerText)

                ' These five replace the defaults set before the loop.
                Case "RatioErock_Side" : s.RatioErock_Side = CDbl(nd.InnerText)
                Case "UseStrainSoftening" : s.UseStrainSoftening = CBool(nd.InnerText)
                Case "RatioResidualReduce" : s.RatioResidualReduce = CDbl(nd.InnerText)
                Case "ePeak" : s.ePeak = CDbl(nd.InnerText)
                Case "eResidual" : s.eResidual = CDbl(nd.InnerText)

                Case "RockQuality" : s.RockQuality = CInt(nd.InnerText)
                Case "RockType" : s.RockType = CInt(nd.InnerText)
                Case "RockJoint_Thickness" : s.RockJoint_Thickness = CDbl(nd.InnerText)
                Case "RockJoint_Spacing" : s.RockJoint_Spacing = CDbl(nd.InnerText)

                Case "PercentGravel" : s.PercentGravel = CDbl(nd.InnerText)

                Case "RockExactType" : s.RockExactType = CInt(nd.InnerText)

                ' REC and MC replace their -1 starting values only when present.
                Case "REC" : s.REC = CDbl(nd.InnerText)
                Case "MC" : s.MC = CDbl(nd.InnerText)

                Case "SoilDescriptionFHWADFLT2" : s.SoilDescriptionFHWADFLT2 = CInt(nd.InnerText)
                Case "SoilPlasticityDescribe" : s.SoilPlasticityDescribe = CInt(nd.InnerText)
                Case "SoilDescriptionFHWADFLT2_FULL" : s.SoilDescriptionFHWADFLT2_FULL = CInt(nd.InnerText)
                Case "SoilDescriptionFHWADFLT2_Secondary" : s.SoilDescriptionFHWADFLT2_Secondary = CInt(nd.InnerText)

                Case "USCS_Code" : s.USCS_Code = CInt(nd.InnerText)

                ' Unrecognised element names are ignored rather than rejected.
                Case Else
            End Select
        Next


        ' Example: with no rEur element, EurRatio is still -1 and becomes 3; rEur of 2.5 is kept,
        ' while 0 or a negative value becomes 3.
        If s.EurRatio <= 0 Then ' if не определенно - то нет рефлекшн обновления материала (ОСТОРОЖНО)
            s.EurRatio = 3 ' если не определено Eur отношенеи к E50 - то ставим дефолт в 3, чтобы были круче разгрузки (в лесах OK)
        End If

        ' The flags are applied in order, so a later True flag overrides an earlier one. If both
        ' IsClay and IsSand are True, SoilType ends as 0, because the sand check runs last. With
        ' no flag True, SoilType keeps the parsed or prior value.
        If IsClay Then s.SoilType = 1
        If IsRock Then s.SoilType = 5
        If IsSilt Then s.SoilType = 2
        If IsSand Then s.SoilType = 0


        ' The defaults below test the final SoilType, so they must come after the flag mapping.
        ' Type 1 gets e50 = 0.03 only when e50 is exactly 0.0, whether it was missing or
        ' explicitly written as 0. Type 5 gets neither default.
        If s.SoilType = 1 Then
            If s.e50 = 0.0 Then s.e50 = 0.03
        ElseIf s.SoilType <> 5 Then
            ' An explicit 0 in the XML is treated the same as a missing value and replaced.
            If s.kReese = 0.0 Then ' если не определено ставим дефолт и ниже из-за базы данных

                ' The choice between 20 and 5000 is made from the project-wide
                ' MOD_3D_Project.GeneralInfo.UnitSystem. The UnitSystem element parsed in the loop
                ' does not affect it.
                If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
                    s.kReese = 20
                Else
                    s.kReese = 5000
                End If
            End If
        End If

    End Sub

End Module
