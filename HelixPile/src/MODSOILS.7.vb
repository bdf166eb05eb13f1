' Serializes one soil layer as a single Soil element on a caller-supplied XmlWriter, with the
' layer's properties as child text elements in a fixed order. The caller owns the writer and the
' surrounding document, so the writer must already be positioned where an element may start.
' Besides the layer itself, the only shared state read is the unit system in the 3D project's
' general info, so that value must be set before this runs.
Imports DeepExCloud
Imports System.Xml

Partial Module MODsoils
    ''' <summary>
    ''' The ID is passed in rather than read from the layer, so the caller decides how layers are
    ''' keyed; nothing here checks it for uniqueness. The arguments are ByRef, but none is
    ''' reassigned.
    ''' </summary>
    Public Sub SoilToXML(ByRef x As Xml.XmlWriter, ByRef s As EarthPressure.SoilLayer2, ByRef ID As String)
        x.WriteStartElement("Soil")
        ' Attributes must come before any child content of an element, so this call has to stay
        ' directly after WriteStartElement; placed after a WriteElementString call, it would make
        ' the writer throw.
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("Name", s.Name)
        x.WriteElementString("Description", s.Description)
        ' The unit system comes from the current project, not from the layer, so every soil
        ' written in one session gets the same tag, and the values below are stored as they are,
        ' without unit conversion.
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)

        ' Values that are not strings are turned into text by Visual Basic's implicit conversion
        ' at each call, so numbers and booleans appear in whatever form that conversion produces.
        x.WriteElementString("SoilType", s.SoilType)
        x.WriteElementString("PYmodel", s.PYmodel)
        x.WriteElementString("FR", s.FrictionAngle)
        x.WriteElementString("yAngle", s.yAngle)
        x.WriteElementString("c", s.Cohesion)
        x.WriteElementString("Su", s.UndrainedShearStrength)
        x.WriteElementString("gt", s.UnitWeightTotal)
        x.WriteElementString("gd", s.UnitWeightDry)
        x.WriteElementString("UseInVariation", s.UseInVariation)
        ' ToArgb packs alpha, red, green and blue into one signed Integer, so opaque colours come
        ' out negative: opaque red is &HFFFF0000, written as -65536, and it is rebuilt with
        ' Color.FromArgb.
        x.WriteElementString("Color", s.Color.ToArgb)
        x.WriteElementString("Kx", s.ShearStiffnessX)
        x.WriteElementString("Kz", s.ShearStiffnessZ)
        x.WriteElementString("RockQu", s.RockQu)
        x.WriteElementString("RockDoNotUseQu", s.RockDoNotUseQu)
        x.WriteElementString("RQD", s.RQD)
        x.WriteElementString("Krm", s.Krm)
        x.WriteElementString("Rock_JointsOpen", s.Rock_JointsOpen)

        ' Tags do not always match property names, for example FR for FrictionAngle and e0 for
        ' InitialVoidRatio, so any reader of this XML must work from these tags.
        x.WriteElementString("Model", s.Model)

        x.WriteElementString("IsDrained", s.IsDrained)
        x.WriteElementString("IsUndrained", s.IsUndrained)
        x.WriteElementString("E", s.ElasticModulus)
        x.WriteElementString("Eu", s.Eu)
        x.WriteElementString("m", s.ModulusExponent)
        x.WriteElementString("v", s.PoissonRatio)
        x.WriteElementString("vur", s.PoissonRatioUnload)
        x.WriteElementString("Pref", s.Pref)
        x.WriteElementString("Eoed", s.Eoed)
        x.WriteElementString("Cv", s.Cv)
        x.WriteElementString("Ch", s.Ch)
        x.WriteElementString("Cc", s.Cc)
        x.WriteElementString("Cr", s.Cr)
        x.WriteElementString("e0", s.InitialVoidRatio)
        x.WriteElementString("kReese", s.kReese)
        x.WriteElementString("e50", s.e50)
        x.WriteElementString("f", s.InterfaceFriction)


        x.WriteElementString("SpringType", s.SpringType)
        x.WriteElementString("nOCR", s.NormalisedOcr)
        x.WriteElementString("KoNC", s.KoNormallyConsolidated)
        x.WriteElementString("KaCV", s.ActiveCoefficientCv)
        x.WriteElementString("KpCV", s.PassiveCoefficientCv)
        x.WriteElementString("KaP", s.RankineActiveCoefficient)
        x.WriteElementString("KpP", s.RankinePassiveCoefficient)
        x.WriteElementString("Kwu", s.Kwu)
        x.WriteElementString("rEur", s.EurRatio)
        x.WriteElementString("SimpleClayType", s.SimpleClayType)
        x.WriteElementString("Coefv", s.Coefv)
        x.WriteElementString("Coefh", s.Coefh)
        x.WriteElementString("Pa", s.Pa)
        x.WriteElementString("rkur", s.rkur)

        x.WriteElementString("nSPT", s.nSPT)
        x.WriteElementString("qC", s.qC)
        x.WriteElementString("qS", s.qS)
        x.WriteElementString("qNK", s.qNK)

        ' The STD_, LIMm and VAR_ groups cover the same parameters (Fr, c, Su, E, mE, K, Rur), so
        ' a parameter added to one group has no counterpart in the others unless it is also
        ' written there.
        x.WriteElementString("MinSh", s.MinSh)
        x.WriteElementString("MinK", s.MinK)
        x.WriteElementString("STD_Fr", s.STD_Fr)
        x.WriteElementString("STD_c", s.STD_c)
        x.WriteElementString("STD_Su", s.STD_Su)
        x.WriteElementString("STD_E", s.STD_E)
        x.WriteElementString("STD_mE", s.STD_mE)
        x.WriteElementString("STD_K", s.STD_K)
        x.WriteElementString("STD_Rur", s.STD_Rur)

        'new limit for FR per soil
        x.WriteElementString("LIMmD_Fr", s.LIMmD_Fr)
        x.WriteElementString("LIMmU_Fr", s.LIMmU_Fr)
        x.WriteElementString("LIMmD_c", s.LIMmD_c)
        x.WriteElementString("LIMmU_c", s.LIMmU_c)
        x.WriteElementString("LIMmD_Su", s.LIMmD_Su)
        x.WriteElementString("LIMmU_Su", s.LIMmU_Su)
        x.WriteElementString("LIMmD_E", s.LIMmD_E)
        x.WriteElementString("LIMmU_E", s.LIMmU_E)
        x.WriteElementString("LIMmD_K", s.LIMmD_K)
        x.WriteElementString("LIMmU_K", s.LIMmU_K)
        x.WriteElementString("LIMmD_mE", s.LIMmD_mE)
        x.WriteElementString("LIMmU_mE", s.LIMmU_mE)
        ' Rur is the only parameter with a third limit tag, LIMmL_Rur, in addition to its D and U
        ' pair.
        x.WriteElementString("LIMmL_Rur", s.LIMmL_Rur)
        x.WriteElementString("LIMmD_Rur", s.LIMmD_Rur)
        x.WriteElementString("LIMmU_Rur", s.LIMmU_Rur)

        x.WriteElementString("VAR_FR", s.VAR_FR)
        x.WriteElementString("VAR_C", s.VAR_C)
        x.WriteElementString("VAR_Su", s.VAR_Su)
        x.WriteElementString("VAR_E", s.VAR_E)
        x.WriteElementString("VAR_K", s.VAR_K)
        x.WriteElementString("VAR_mE", s.VAR_mE)
        x.WriteElementString("VAR_Rur", s.VAR_Rur)
        x.WriteElementString("Use_Percentages", s.Use_Percentages)

        x.WriteElementString("Bond", s.Bond)
        x.WriteElementString("UseParatieResistance", s.UseParatieResistance)
        x.WriteElementString("N60", s.N60)
        x.WriteElementString("D50", s.D50)
        x.WriteElementString("DR", s.DR)
        x.WriteElementString("SVeff", s.SVeff)
        x.WriteElementString("SVtot", s.SVtot)
        x.WriteElementString("PIindex", s.PIindex)
        ' The tag FRcv stores ConstantVolumeFrictionAngle, while FRpeak keeps its property name.
        x.WriteElementString("FRcv", s.ConstantVolumeFrictionAngle)
        x.WriteElementString("FRpeak", s.FRpeak)
        x.WriteElementString("OCR", s.OCR)
        x.WriteElementString("nHammer", s.nHammer)
        x.WriteElementString("UseClaySVEslope", s.UseClaySVEslope)
        x.WriteElementString("SuStart", s.SuStart)
        x.WriteElementString("fClaySVEslope", s.fClaySVEslope)

        x.WriteElementString("PL", s.PL)
        x.WriteElementString("Ks_Nails", s.Ks_Nails)
        x.WriteElementString("BondNails", s.BondNails)

        x.WriteElementString("D10", s.D10)
        x.WriteElementString("D30", s.D30)
        x.WriteElementString("D60", s.D60)
        x.WriteElementString("Cu", s.Cu)
        x.WriteElementString("Ccc", s.Ccc)
        x.WriteElementString("eVoid", s.eVoid)
        x.WriteElementString("gSolids", s.gSolids)
        x.WriteElementString("LLlimit", s.LLlimit)
        x.WriteElementString("PLlimit", s.PLlimit)
        x.WriteElementString("eRF", s.eRF)
        x.WriteElementString("rF", s.rF)
        x.WriteElementString("qBearingULT", s.qBearingULT)
        x.WriteElementString("PercentFines", s.PercentFines)
        x.WriteElementString("WellGradedPercent", s.WellGradedPercent)
        x.WriteElementString("RatioErock_Side", s.RatioErock_Side)
        x.WriteElementString("UseStrainSoftening", s.UseStrainSoftening)
        x.WriteElementString("RatioResidualReduce", s.RatioResidualReduce)
        x.WriteElementString("ePeak", s.ePeak)
        x.WriteElementString("eResidual", s.eResidual)

        x.WriteElementString("RockQuality", s.RockQuality)
        x.WriteElementString("RockType", s.RockType)
        x.WriteElementString("RockJoint_Thickness", s.RockJoint_Thickness)
        x.WriteElementString("RockJoint_Spacing", s.RockJoint_Spacing)
        x.WriteElementString("PercentGravel", s.PercentGravel)
        x.WriteElementString("RockExactType", s.RockExactType)
        x.WriteElementString("REC", s.REC)
        x.WriteElementString("MC", s.MC)

        ' The description texts are written as given; the short, _FULL and _Secondary forms are
        ' separate elements, and nothing here keeps them consistent.
        x.WriteElementString("SoilDescriptionFHWADFLT2", s.SoilDescriptionFHWADFLT2)
        x.WriteElementString("SoilPlasticityDescribe", s.SoilPlasticityDescribe)
        x.WriteElementString("SoilDescriptionFHWADFLT2_FULL", s.SoilDescriptionFHWADFLT2_FULL)
        x.WriteElementString("SoilDescriptionFHWADFLT2_Secondary", s.SoilDescriptionFHWADFLT2_Secondary)

        x.WriteElementString("USCS_Code", s.USCS_Code)
        ' Closes the Soil element opened at the top. Every child must be written before this call,
        ' and without it the caller's next element would nest inside this soil.
        x.WriteEndElement()

    End Sub

End Module
