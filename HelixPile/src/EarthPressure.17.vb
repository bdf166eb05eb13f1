Partial Module EarthPressure

    ''' <summary>
    ''' Writes one element named RootName and repeats the name in a decoded attribute. It then
    ''' writes a count element and one child per time-history multiplier, each written by the
    ''' multiplier itself along with its index. ReadTimeHistoriesFromXML reads this layout back.
    ''' </summary>
    Public Sub WriteTimeHistoriesToXML(ByRef writer As System.Xml.XmlWriter, ByRef RootName As String)
        writer.WriteStartElement(RootName)
        writer.WriteAttributeString(TextDecoder.Decode("Ln`VL", 57845), RootName)
        Dim i As Integer
        ' Count is the list's Count minus GetInt(0) and is the inclusive upper limit of the loop
        ' below.
        Dim Count As Integer = TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - BinaryResources.GetInt(0)

        ' The integer count becomes element text through implicit conversion. The reader skips
        ' this element and rebuilds the list from the children alone.
        writer.WriteElementString(TextDecoder.Decode("Nnd", 62484), Count)

        For i = BinaryResources.GetInt(1) To Count Step BinaryResources.GetInt(0)
            ' Each multiplier gets its loop index i, but reading restores entries in document
            ' order and does not use i.
            TimeHistoryMultiplierStore.TimeHistoryMultipliers(i).WriteToXML(writer, i)
        Next i
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Replaces the global time-history list from the node's children. Each child whose local name
    ''' matches the decoded tag adds a fresh multiplier, which then reads itself. Any other child,
    ''' including the count element, is ignored.
    ''' </summary>
    Public Sub ReadTimeHistoriesFromXML(ByRef Node As System.Xml.XmlNode)
        ' Clearing first makes a read replace whatever was loaded before instead of extending it.
        TimeHistoryMultiplierStore.TimeHistoryMultipliers.Clear()
        For Each nd As System.Xml.XmlNode In Node.ChildNodes
            Select Case nd.LocalName
                Case TextDecoder.Decode("Mls\", 60375)
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers.Add(New HelixPile.timeHistoryMultiplier)
                    ' Last is the multiplier just added, so ReadFromXML fills the new entry and
                    ' never an earlier one.
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers.Last.ReadFromXML(nd)
            End Select
        Next nd
    End Sub

    Public Sub WriteSoilsToXML(ByRef writer As System.Xml.XmlWriter, ByRef Soils() As SoilLayer2, ByRef RootName As String)
        writer.WriteStartElement(RootName)
        writer.WriteAttributeString(TextDecoder.Decode("Ko`LiA", 57469), RootName)
        ' Count is the upper bound in dimension GetInt(1), which a one-dimensional array only
        ' accepts as 0. Each layer from GetInt(1) to Count goes through SoilToXML with its index,
        ' and ReadSoilsFromXML uses that index to place it.
        Dim i As Integer, Count As Integer = Soils.GetUpperBound(BinaryResources.GetInt(1))

        ' ReadSoilsFromXML sizes the array from this count element, so it has to be written before
        ' the layers.
        writer.WriteElementString(TextDecoder.Decode("Nou`m", 62535), Count)

        For i = BinaryResources.GetInt(1) To Count Step BinaryResources.GetInt(0)
            SoilToXML(writer, Soils(i), i)
        Next i
        writer.WriteEndElement()
    End Sub

    Public Sub WriteSoilsToXML(ByRef writer As System.Xml.XmlWriter, ByRef Soils As List(Of SoilLayer2), ByRef RootName As String)
        writer.WriteStartElement(RootName)
        writer.WriteAttributeString(TextDecoder.Decode("Co`yv", 63336), RootName)
        ' List form of the writer with the same layout. List indexing throws
        ' ArgumentOutOfRangeException for any index outside 0 to Count − 1.
        Dim i As Integer, Count As Integer = Soils.Count - BinaryResources.GetInt(0)

        writer.WriteElementString(TextDecoder.Decode("Nna`Ot", 63609), Count)

        For i = BinaryResources.GetInt(1) To Count Step BinaryResources.GetInt(0)
            SoilToXML(writer, Soils(i), i)
        Next i
        writer.WriteEndElement()
    End Sub


    ''' <summary>
    ''' Rebuilds a zero-based array from the node. The count element allocates it, and each soil
    ''' element is read into the slot named by its index attribute. The count therefore has to come
    ''' before every layer in document order; with no count element, Soils stays Nothing and reading
    ''' a layer fails.
    ''' </summary>
    Public Sub ReadSoilsFromXML(ByRef Node As System.Xml.XmlNode, ByRef Soils() As SoilLayer2) 'Zero Index Dimension
        Dim i As Integer, Count As Integer
        ' Starting from Nothing discards any array the caller passed in, so layers from an earlier
        ' load do not carry over.
        Soils = Nothing
        For Each nd As System.Xml.XmlNode In Node.ChildNodes
            Select Case nd.LocalName
                Case TextDecoder.Decode("Nk", 59326)
                    ' InnerText is converted to Integer implicitly, so non-numeric text throws
                    ' InvalidCastException.
                    Count = nd.InnerText
                    ' The fresh array has upper bound Count + GetInt(0) − 1. Its slots start as
                    ' Nothing until ReadSoilFromXML handles them.
                    ReDim Soils(Count + BinaryResources.GetInt(0) - 1)
                Case TextDecoder.Decode("M`", 58918)
                    ' The index attribute must lie within the allocated bounds, or
                    ' IndexOutOfRangeException is thrown. A repeated index reads into the same
                    ' slot again.
                    i = nd.Attributes.ItemOf(TextDecoder.Decode("In", 60969)).InnerText
                    ReadSoilFromXML(nd, Soils(i))
            End Select
        Next nd
    End Sub

    Public Sub ReadSoilsFromXML(ByRef Node As System.Xml.XmlNode, ByRef Soils As List(Of SoilLayer2))
        Dim i As Integer
        ' Clear requires the caller's list to exist. Loading then appends one new SoilLayer2 per
        ' soil element.
        Soils.Clear()
        For Each nd As System.Xml.XmlNode In Node.ChildNodes
            Select Case nd.LocalName
                Case TextDecoder.Decode("NkizUavoc`", 62280)
                    ' The list grows through Add, so the stored count needs no pre-sizing and is
                    ' only parsed.
                    Dim Count As Integer = nd.InnerText
                Case TextDecoder.Decode("M`hzRi", 57788)
                    i = nd.Attributes.ItemOf(TextDecoder.Decode("CA7", 62290)).InnerText
                    ' The new layer is built with a Boolean made by comparing GetInt(1) with zero.
                    Soils.Add(New SoilLayer2(BinaryResources.GetInt(1) <> 0))
                    ' Soils(i) has to be the layer just added, so index attributes must run 0, 1,
                    ' 2… in document order. Any other index either reads into an earlier layer or
                    ' raises ArgumentOutOfRangeException.
                    ReadSoilFromXML(nd, Soils(i))
            End Select
        Next nd
    End Sub

    ''' <summary>
    ''' Mayne and Kullhawy (1982) - For Sands
    ''' </summary>
    ''' <param name="OCR">Overconsolidation Ratio</param>
    ''' <param name="FrictionAngle">Friction Angle</param>
    ''' <param name="IsRadians">If set to false, then the friction angle is converted before use</param>
    ''' <returns>Ko, limited by the Rankine Passive Pressure Ratio</returns>
    Function Ko_MayneKullhawy_1982_Sands(ByRef OCR As Double, ByVal FrictionAngle As Double, ByRef IsRadians As Boolean) As Double
        If IsRadians = False Then
            ' When IsRadians is False, the angle is multiplied by resource factor 242 before
            ' Math.Sin, which expects radians. FrictionAngle is ByVal, so the caller's value is
            ' left as it was.
            FrictionAngle *= BinaryResources.GetDouble(242)
        End If
        ' The passive ratio uses the same angle as the Ko formula, after any conversion, with a
        ' flag built from GetInt(0).
        Dim Kp As Double = Rankine_Kp(FrictionAngle, BinaryResources.GetInt(0) <> 0)
        ' Ko = (GetDouble(9) − sin φ)·OCR^sin φ, capped at Kp. OCR is not floored here, so values
        ' below 1 lower Ko; the OCR estimators in this module floor their results at 1.
        Return Math.Min((BinaryResources.GetDouble(9) - Math.Sin(FrictionAngle)) * OCR ^ Math.Sin(FrictionAngle), Kp)
    End Function

    ''' <summary>
    ''' References: 
    ''' 1) On the Cyclic Lateral Behavior of Drilled Piles by Allahverdizadeh, Page 5
    ''' 2) Mayne and Kullhavy (1982) Published Work
    ''' </summary>
    ''' <param name="So">Soil</param>
    ''' <param name="OCR">Overconsolidation Ratio</param>
    ''' <returns></returns>
    Function Ko_nOCR(ByRef So As SoilLayer2, ByRef OCR As Double) As Double
        ' Power-law Ko, KoNormallyConsolidated·OCR^NormalisedOcr, with no passive cap, unlike the
        ' sands formula. OCR = 1 returns the normally consolidated value, and KoNC 0.5 with
        ' exponent 0.5 at OCR 4 gives 1.0.
        Dim Ko = So.KoNormallyConsolidated * OCR ^ So.NormalisedOcr
        Return Ko
    End Function

    ''' <summary>
    ''' Same shape as the SPT friction estimate: atan((Su / (a + b·σ/pa))^c), with a, b, c and the
    ''' reference pressure pa read from BinaryResources. The arctangent is in radians, and
    ''' IGM_IS_ROCK multiplies it by resource factor 194.
    ''' </summary>
    Function Estimate_IGM_FrictionAngle_FHWA_1999(ByRef Su As Double, ByRef ConfinementStress As Double, ByRef op As ProjectInfoHelper.ProjectInfo2, ByVal IGM_IS_ROCK As Boolean) As Double
        Dim pa As Double = BinaryResources.GetDouble(DefaultUnitWeight)
        ' pa is rescaled only for unit systems above GetInt(0), using the stress converter from
        ' that system id to the project's.
        If op.UnitSystem > BinaryResources.GetInt(0) Then
            pa *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), op.UnitSystem)
        End If
        Dim Phi As Double = (Su / (BinaryResources.GetDouble(270) + BinaryResources.GetDouble(3989) * ConfinementStress / pa)) ^ (BinaryResources.GetDouble(1028))
        Phi = Math.Atan(Phi)
        If IGM_IS_ROCK Then Phi *= BinaryResources.GetDouble(194)
        Return Phi
    End Function

    ''' <summary>
    ''' Math.Sin expects φi in radians. At or below the Cu threshold, Ko is just GetDouble(9) − sin
    ''' φi. Above it, that term is multiplied by (GetDouble(82)·pa·σh/Cu)^sin φi, so Cu divides only
    ''' once it exceeds the threshold.
    ''' </summary>
    Function Estimate_IGM_Koi_FHWA_1999(ByRef MeanHorizontalStress As Double, ByRef Cu As Double, ByVal φi As Double, ByRef op As ProjectInfoHelper.ProjectInfo2, ByVal IGM_IS_ROCK As Boolean) As Double
        Dim pa As Double = BinaryResources.GetDouble(DefaultUnitWeight)
        If op.UnitSystem > BinaryResources.GetInt(0) Then
            pa *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), op.UnitSystem)
        End If
        Dim Ko As Double
        If Cu <= BinaryResources.GetDouble(8) Then
            Ko = BinaryResources.GetDouble(9) - Math.Sin(φi)
        Else
            Ko = (BinaryResources.GetDouble(9) - Math.Sin(φi)) * (BinaryResources.GetDouble(82) * pa * MeanHorizontalStress / Cu) ^ (Math.Sin(φi))
        End If

        Return Ko
    End Function

    Partial Public Class SoilLayer2
        Public TAG As String
        Public DatabaseID As Integer
        Public ProjectID As Integer
        Public PYmodel As Integer
        ''' <summary>
        ''' ModifyUnits_Soil converts this with CohesionCoefficient, as it does Cohesion, and rounds
        ''' both to the system's o digits.
        ''' </summary>
        Public UndrainedShearStrength As Double
        ''' <summary>
        ''' RockQu and RockQt are converted with SectionModulus, but ModifyUnits_Soil does not round
        ''' them.
        ''' </summary>
        Public RockQu As Double
        Public RockDoNotUseQu As Boolean
        Public RQD As Double
        Public Krm As Double
        Public Rock_JointsOpen As Boolean
        Public RockQt As Double
        Public Eu As Double
        Public SpringType As Integer
        ''' <summary>
        ''' Converted with SectionModulus and rounded to o digits in ModifyUnits_Soil.
        ''' </summary>
        Public Pa As Double
        Public nSPTmin As Double
        Public nSPTmax As Double
        ''' <summary>
        ''' STD_ values are the figure before '±' in the statistics table, rounded to GetInt(3)
        ''' digits. Unit conversion leaves them untouched.
        ''' </summary>
        Public STD_Fr As Double
        Public STD_c As Double
        Public STD_Su As Double
        Public STD_E As Double
        Public STD_mE As Double
        Public STD_K As Double
        Public STD_Rur As Double
        ''' <summary>
        ''' LIMmD_ and LIMmU_ values follow '±' and '÷', in that order, in the same cell as the
        ''' matching STD_ value.
        ''' </summary>
        Public LIMmD_Fr As Double
        Public LIMmU_Fr As Double
        Public LIMmD_c As Double
        Public LIMmU_c As Double
        Public LIMmD_Su As Double
        Public LIMmU_Su As Double
        Public LIMmD_E As Double
        Public LIMmU_E As Double
        Public LIMmD_K As Double
        Public LIMmU_K As Double
        Public LIMmD_mE As Double
        Public LIMmU_mE As Double
        Public LIMmL_Rur As Double
        Public LIMmD_Rur As Double
        Public LIMmU_Rur As Double
        Public VAR_FR As Boolean
        Public VAR_C As Boolean
        Public VAR_Su As Boolean
        Public VAR_E As Boolean
        Public VAR_K As Boolean
        Public VAR_mE As Boolean
        Public VAR_Rur As Boolean
        ''' <summary>
        ''' Printed as Yes or No on its own row of the statistics table; the parameter cells do not
        ''' depend on it.
        ''' </summary>
        Public Use_Percentages As Boolean
        Public DR As Double
        Public rF As Double
        Public eRF As Double
        ''' <summary>
        ''' Converted with SectionModulus and rounded to o digits when rounding is requested.
        ''' </summary>
        Public qBearingULT As Double
        Public PercentFines As Double
        Public WellGradedPercent As Double
        ''' <summary>
        ''' SoilModel_ReturnE multiplies the modulus of SoilType 5 layers by this ratio when the
        ''' side flag is set. Zero or a negative value leaves E unchanged.
        ''' </summary>
        Public RatioErock_Side As Double
        Public UseStrainSoftening As Boolean
        Public RatioResidualReduce As Double
        Public ePeak As Double
        Public eResidual As Double
        Public RockQuality As Integer
        Public RockType As Integer
        ''' <summary>
        ''' Both joint dimensions are converted with the unit system's Dx factor and are never
        ''' rounded.
        ''' </summary>
        Public RockJoint_Thickness As Double
        Public RockJoint_Spacing As Double
        Public RockExactType As Integer
        Public PercentGravel As Double
        Public MC As Double
        Public REC As Double
        Public RockStrengthModel As Integer
        ''' <summary>
        ''' ClaySoilType is 1, the SoilType for which SPT_N1_60 uses exponent m = 1 and
        ''' EstimatePLfromSPT divides by 97.
        ''' </summary>
        Public Const ClaySoilType As Integer = 1
        Public Const ModelGeneralised As Integer = 2
        Public Const ModelCustom As Integer = 4
        Public FRu As Double
        Public GeologicalStrengthIndex As Double
        Public HoekBrownDisturbance As Double
        Public IntactStrength As Double
        Public HoekBrownMi As Double
        Public DilationAngle As Double
        Public FactorJ As Double
        Public userDefinedFEMmodel As Boolean
        Public FEMmodel As Integer
        Public UnDrainedType As Integer = 1 ' 0: effective c and FR, 1: undrained Su (as MODsoils.Soil)
        Public cElasticType As Integer ' elastic model kind of the soil's stiffness, set with the defaults
        Public Phi2Su As Double ' ratio that relates Su to the friction angle, set with the defaults
        Public FemModelIndex As Integer
        Public Const FemModelZero As Integer = 0
        Public Const FemModelOne As Integer = 1
        Public BondConcreteWalls As Double
        Public RelativeFactorHS As Double
        Public SandCharacter As Integer
        Public KnownSoilType As Integer
        Public AnisotropyMode As Integer
        Public Const AnisotropyModeZero As Integer = 0
        Public Const AnisotropyModeOne As Integer = 1
        Public Const AnisotropyModeTwo As Integer = 2
        Public AnisotropyRatio As Double
        Public AnisotropyAngle As Double
        Public SoilSublayers As List(Of AngleBand)
        Public SoilDescriptionFHWADFLT2 As Integer
        Public SoilPlasticityDescribe As Integer
        Public SoilDescriptionFHWADFLT2_FULL As Integer
        Public SoilDescriptionFHWADFLT2_Secondary As Integer
        Public USCS_Code As Integer
        Public ColorCode As Integer
        Public DescriptorCodeY As Integer
        Public DescriptorCodeZ As Integer
        Public DescriptorCodeAA As Integer
        Public BottomIndex As Integer
        Public DescriptorCodeAC As Integer
        Public DescriptorCodeAD As Integer
        Public DescriptorCodeAE As Integer
        Public FlagAF As Boolean
        Public Const RoundingZero As Integer = 0
        Public Const RoundingOne As Integer = 1
        Public Const DescriptorZero As Integer = 0
        Public Const DescriptorOne As Integer = 1
        Public Const DescriptorTwo As Integer = 2
        Public Const DescriptorThree As Integer = 3
        Public Const DescriptorFour As Integer = 4
        Public Const DescriptorFive As Integer = 5
        Public Const DescriptorSix As Integer = 6
        Public Const DescriptorSeven As Integer = 7
        Public Const DescriptorEight As Integer = 8
        ''' <summary>
        ''' Limit has the value 9, between DescriptorEight and DescriptorTen, so it also stands for
        ''' descriptor nine.
        ''' </summary>
        Public Const Limit As Integer = 9
        Public Const DescriptorTen As Integer = 10
        ' Id of the number look-up that gives the default void and OCR ratios (InitialVoidRatio,
        ' NormalisedOcr); its number is part of the hidden data, which the project lacks, so it
        ' stays the type's default (the stand-in reads any id alike).
        Public Shared ReadOnly RatioParamIndex As Integer
        ''' <summary>
        ''' Each ParamIndex constant equals the number in its name. The run from 41 to 66 also
        ''' includes MidChannel (41), ParamIndexLowStrength (42), ParamIndexHighStrength (49),
        ''' BondParameterId (60) and ParamIndexCohesionOffset (66), and no constant here has the
        ''' value 43 or 51.
        ''' </summary>
        Public Const ParamIndex0 As Integer = 0
        Public Const ParamIndex1 As Integer = 1
        Public Const ParamIndex2 As Integer = 2
        Public Const ParamIndex3 As Integer = 3
        Public Const ParamIndex4 As Integer = 4
        Public Const ParamIndex5 As Integer = 5
        Public Const ParamIndex6 As Integer = 6
        Public Const ParamIndex7 As Integer = 7
        Public Const ParamIndex8 As Integer = 8
        Public Const ParamIndex9 As Integer = 9
        Public Const ParamIndex10 As Integer = 10
        Public Const ParamIndex11 As Integer = 11
        Public Const ParamIndex12 As Integer = 12
        Public Const ParamIndex13 As Integer = 13
        Public Const ParamIndex14 As Integer = 14
        Public Const ParamIndex15 As Integer = 15
        Public Const ParamIndex16 As Integer = 16
        Public Const ParamIndex17 As Integer = 17
        Public Const ParamIndex18 As Integer = 18
        Public Const ParamIndex19 As Integer = 19
        Public Const ParamIndex20 As Integer = 20
        Public Const ParamIndex21 As Integer = 21
        Public Const ParamIndex22 As Integer = 22
        Public Const ParamIndex23 As Integer = 23
        Public Const ParamIndex24 As Integer = 24
        Public Const ParamIndex25 As Integer = 25
        Public Const ParamIndex26 As Integer = 26
        Public Const ParamIndex27 As Integer = 27
        Public Const ParamIndex28 As Integer = 28
        Public Const ParamIndex29 As Integer = 29
        Public Const ParamIndex30 As Integer = 30
        Public Const ParamIndex31 As Integer = 31
        Public Const ParamIndex32 As Integer = 32
        Public Const ParamIndex33 As Integer = 33
        Public Const ParamIndex34 As Integer = 34
        Public Const ParamIndex35 As Integer = 35
        Public Const ParamIndex36 As Integer = 36
        Public Const ParamIndex37 As Integer = 37
        Public Const ParamIndex38 As Integer = 38
        Public Const ParamIndex39 As Integer = 39
        Public Const ParamIndex40 As Integer = 40
        Public Const MidChannel As Integer = 41
        Public Const ParamIndexLowStrength As Integer = 42
        Public Const ParamIndex44 As Integer = 44
        Public Const ParamIndex45 As Integer = 45
        Public Const ParamIndex46 As Integer = 46
        Public Const ParamIndex47 As Integer = 47
        Public Const ParamIndex48 As Integer = 48
        Public Const ParamIndexHighStrength As Integer = 49
        Public Const ParamIndex50 As Integer = 50
        Public Const ParamIndex52 As Integer = 52
        Public Const ParamIndex53 As Integer = 53
        Public Const ParamIndex54 As Integer = 54
        Public Const ParamIndex55 As Integer = 55
        Public Const ParamIndex56 As Integer = 56
        Public Const ParamIndex57 As Integer = 57
        Public Const ParamIndex58 As Integer = 58
        Public Const ParamIndex59 As Integer = 59
        Public Const BondParameterId As Integer = 60
        Public Const ParamIndex61 As Integer = 61
        Public Const ParamIndex62 As Integer = 62
        Public Const ParamIndex63 As Integer = 63
        Public Const ParamIndex64 As Integer = 64
        Public Const ParamIndex65 As Integer = 65
        Public Const ParamIndexCohesionOffset As Integer = 66
        Public Const StateZero As Integer = 0
        Public Const StateOne As Integer = 1
        Public Const StateTwo As Integer = 2
        Public Const StateThree As Integer = 3
        Public Const StateFour As Integer = 4
        Public Const StateFive As Integer = 5
        Public Const ChoiceZero As Integer = 0
        Public Const ChoiceOne As Integer = 1
        Public Const ChoiceTwo As Integer = 2
        Public Const CategoryZero As Integer = 0
        Public Const CategoryOne As Integer = 1
        Public Const CategoryTwo As Integer = 2
        Public Const CategoryThree As Integer = 3
        Public Const CategoryFour As Integer = 4
        Public Const CategoryFive As Integer = 5
        Public Const CategorySix As Integer = 6
        Public Const DescriptionCode0 As Integer = 0
        Public Const DescriptionCode1 As Integer = 1
        Public Const DescriptionCode2 As Integer = 2
        Public Const DescriptionCode3 As Integer = 3
        Public Const DescriptionCode4 As Integer = 4
        Public Const DescriptionCode5 As Integer = 5
        Public Const DescriptionCode6 As Integer = 6
        Public Const DescriptionCode7 As Integer = 7
        Public Const DescriptionCode8 As Integer = 8
        Public Const DescriptionCode9 As Integer = 9
        Public Const DescriptionCode10 As Integer = 10
        Public Const DescriptionCode11 As Integer = 11
        Public Const DescriptionCode12 As Integer = 12
        Public Const DescriptionCode13 As Integer = 13
        Public Const DescriptionCode14 As Integer = 14
        Public Const DescriptionCode15 As Integer = 15
        Public Const DescriptionCode16 As Integer = 16
        Public Const DescriptionCode17 As Integer = 17
        Public Const DescriptionCode18 As Integer = 18
        Public Const DescriptionCode19 As Integer = 19
        Public Const DescriptionCode20 As Integer = 20
        Public Const DescriptionCode21 As Integer = 21
        Public Const DescriptionCode22 As Integer = 22
        Public Const DescriptionCode23 As Integer = 23
        Public Const DescriptionCode24 As Integer = 24
        Public Const DescriptionCode25 As Integer = 25
        Public Const DescriptionCode26 As Integer = 26
        Public Const DescriptionCode27 As Integer = 27
        Public Const DescriptionCode28 As Integer = 28
        Public Const DescriptionCode29 As Integer = 29
        Public Const DescriptionCode30 As Integer = 30
        Public Const DescriptionCode31 As Integer = 31
        Public Const DescriptionCode32 As Integer = 32
        Public Const DescriptionCode33 As Integer = 33
        Public Const DescriptionCode34 As Integer = 34
        Public Const DescriptionCode35 As Integer = 35
        Public Const DescriptionCode36 As Integer = 36
        Public Const GradeZero As Integer = 0
        Public Const GradeOne As Integer = 1
        Public Const GradeTwo As Integer = 2
        Public Const GradeThree As Integer = 3
        Public Const GradeFour As Integer = 4
        Public Const GradeFive As Integer = 5
        Public Const SpringKindZero As Integer = 0
        Public Const DefaultSpringKind As Integer = 1
        Public Const SpringKindTwo As Integer = 2
        Public Const SpringKindThree As Integer = 3
        Public Const SpringKindFour As Integer = 4
        Public Const SpringKindFive As Integer = 5
        ''' <summary>
        ''' Plasticity values 0, 1 and 2 line up, in declaration order, with the NA, LP and HP codes
        ''' and the three texts below.
        ''' </summary>
        Public Const PlasticityNotApplicable As Integer = 0
        Public Const PlasticityLow As Integer = 1
        Public Const PlasticityHigh As Integer = 2
        Public Const PlasticityCodeNA As String = "NA"
        Public Const PlasticityCodeLow As String = "LP"
        Public Const PlasticityCodeHigh As String = "HP"
        Public Const PlasticityTextNA As String = "Not Applicable"
        Public Const PlasticityTextLow As String = "Low Plasticity (LL < 50)"
        Public Const PlasticityTextHigh As String = "High Plasticity (LL > 50)"
        ''' <summary>
        ''' Soil indexes 0 to 29 are declared in the same order as the code strings and the display
        ''' texts below, so entry n of each run describes the same material. Keep all three runs
        ''' aligned when adding one.
        ''' </summary>
        Public Const UnknownIndex As Integer = 0
        Public Const AsphaltIndex As Integer = 1
        Public Const BasaltIndex As Integer = 2
        Public Const ClayIndex As Integer = 3
        Public Const ClayeyGravelIndex As Integer = 4
        Public Const ClayeySandIndex As Integer = 5
        Public Const ClayeySiltIndex As Integer = 6
        Public Const ConcreteIndex As Integer = 7
        Public Const GravelIndex As Integer = 8
        Public Const GravellyClayIndex As Integer = 9
        Public Const GravellySandIndex As Integer = 10
        Public Const GravellySiltIndex As Integer = 11
        Public Const LimestoneIndex As Integer = 12
        Public Const NoSampleIndex As Integer = 13
        Public Const OrganicClayIndex As Integer = 14
        Public Const OrganicSiltIndex As Integer = 15
        Public Const PeatIndex As Integer = 16
        Public Const RockIndex As Integer = 17
        Public Const SandIndex As Integer = 18
        Public Const SandyClayIndex As Integer = 19
        Public Const SandyGravelIndex As Integer = 20
        Public Const SandySiltIndex As Integer = 21
        Public Const SandstoneIndex As Integer = 22
        Public Const SiltIndex As Integer = 23
        Public Const SiltyClayIndex As Integer = 24
        Public Const SiltyGravelIndex As Integer = 25
        Public Const SiltySandIndex As Integer = 26
        Public Const SiltstoneIndex As Integer = 27
        Public Const DebrisIndex As Integer = 28
        Public Const WeatheredRockIndex As Integer = 29
        Public Const UnknownCode As String = "UNK"
        Public Const AsphaltCode As String = "ASPH"
        Public Const BasaltCode As String = "BAS"
        Public Const ClayCode As String = "CL"
        Public Const ClayeyGravelCode As String = "CLGR"
        Public Const ClayeySandCode As String = "CLSA"
        Public Const ClayeySiltCode As String = "CLSI"
        Public Const ConcreteCode As String = "CONC"
        Public Const GravelCode As String = "GR"
        Public Const GravellyClayCode As String = "GRCL"
        Public Const GravellySandCode As String = "GRSA"
        Public Const GravellySiltCode As String = "GRSI"
        Public Const LimestoneCode As String = "LMSTN"
        Public Const NoSampleCode As String = "NOSMP"
        Public Const OrganicClayCode As String = "ORCL"
        Public Const OrganicSiltCode As String = "ORSI"
        Public Const PeatCode As String = "PT"
        Public Const RockCode As String = "ROCK"
        Public Const SandCode As String = "SA"
        Public Const SandyClayCode As String = "SACL"
        Public Const SandyGravelCode As String = "SAGR"
        Public Const SandySiltCode As String = "SASI"
        Public Const SandstoneCode As String = "SASTN"
        Public Const SiltCode As String = "SI"
        Public Const SiltyClayCode As String = "SICL"
        Public Const SiltyGravelCode As String = "SIGR"
        Public Const SiltySandCode As String = "SISA"
        Public Const SiltstoneCode As String = "SISTN"
        Public Const DebrisCode As String = "TRASH"
        ''' <summary>
        ''' This is position 29 of the code run, between DebrisCode and the texts, so by order it
        ''' pairs with WeatheredRockIndex and WeatheredRockText whatever its name.
        ''' </summary>
        Public Const TimeHistoryStore As String = "WROCK"
        Public Const UnknownText As String = "Unknown"
        Public Const AsphaltText As String = "Asphalt"
        Public Const BasaltText As String = "Basalt"
        Public Const ClayText As String = "Clay"
        Public Const ClayeyGravelText As String = "Clayey Gravel"
        Public Const ClayeySandText As String = "Clayey Sand"
        Public Const ClayeySiltText As String = "Clayey Silt"
        Public Const ConcreteText As String = "Concrete"
        Public Const GravelText As String = "Gravel"
        Public Const GravellyClayText As String = "Gravelly Clay"
        Public Const GravellySandText As String = "Gravelly Sand"
        Public Const GravellySiltText As String = "Gravelly Silt"
        Public Const LimestoneText As String = "Limestone"
        Public Const NoSampleText As String = "No Sample"
        Public Const OrganicClayText As String = "Organic Clay"
        Public Const OrganicSiltText As String = "Organic Silt"
        Public Const PeatText As String = "Peat"
        Public Const RockText As String = "Rock"
        Public Const SandText As String = "Sand"
        Public Const SandyClayText As String = "Sandy Clay"
        Public Const SandyGravelText As String = "Sandy Gravel"
        Public Const SandySiltText As String = "Sandy Silt"
        Public Const SandstoneText As String = "Sandstone"
        Public Const SiltText As String = "Silt"
        Public Const SiltyClayText As String = "Silty Clay"
        Public Const SiltyGravelText As String = "Silty Gravel"
        Public Const SiltySandText As String = "Silty Sand"
        Public Const SiltstoneText As String = "Siltstone"
        Public Const DebrisText As String = "Debris/Trash"
        Public Const WeatheredRockText As String = "Weathered Rock"
        Public Const SimpleClassZero As Integer = 0
        Public Const SimpleClassOne As Integer = 1
        Public Const SimpleClassTwo As Integer = 2
        Public Const SimpleClassThree As Integer = 3
        Public Const SimpleClassFour As Integer = 4
        Public Const SimpleClassFive As Integer = 5
        Public Const SimpleClassSix As Integer = 6

        ''' <summary>
        ''' Shared by every SoilLayer2 instance and starting at -1, so their values are class-wide,
        ''' not per layer.
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        Public Shared InstanceCount As Integer = -1

        'typesstring, color, Number Representation
        Public Shared SecondarySoilCodes As New Dictionary(Of Integer, (Soil As String, color As String)) From {
            {BinaryResources.GetInt(0), (TextDecoder.Decode("Chi~", 59412), TextDecoder.Decode("DW_[`N", 63625))},
            {BinaryResources.GetInt(1), (TextDecoder.Decode("BaeZq", 58959), TextDecoder.Decode("EhOd~", 58035))},
            {BinaryResources.GetInt(3), (TextDecoder.Decode("Yp_~f", 58255), TextDecoder.Decode("JSIb", 59015))},
            {BinaryResources.GetInt(2), (TextDecoder.Decode("KpKf", 57485), TextDecoder.Decode("I^_b", 61782))},
            {BinaryResources.GetInt(15), (TextDecoder.Decode("HQo_[", 61853), TextDecoder.Decode("Qg`j", 58429))},
            {BinaryResources.GetInt(16), (TextDecoder.Decode("KrIh", 61839), TextDecoder.Decode("Q`oEP", 58112))},
            {BinaryResources.GetInt(17), (TextDecoder.Decode("^E`MWk", 63733), TextDecoder.Decode("C`ke", 63343))}
        }

    End Class

End Module
