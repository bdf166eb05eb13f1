Option Compare Text

Partial Friend Module EarthPressure

    ' Structure for holding rock parameters
    Partial Public Class SoilLayer2

#Region "Constants"

        ' Rock strength models

#End Region

#Region "Properties"

#End Region

#Region "Soil Description Codes"

        ''' <summary>
        ''' Trims and upper-cases the code before matching; under Option Compare Text the Select
        ''' Case comparison is case-insensitive as well. The first two codes return the literals 1
        ''' and 0, and the rest return indices from BinaryResources. An unmatched code returns 1,
        ''' the same as the first code, so the two cannot be told apart. A Nothing code throws on
        ''' Trim.
        ''' </summary>
        Public Shared Function GetSoilDescriptionPrimaryFromCode(ByVal Code As String) As Integer
            Select Case Code.Trim().ToUpper()
                Case TextDecoder.Decode("", 57574) : Return 1
                Case TextDecoder.Decode("", 62238) : Return 0
                Case TextDecoder.Decode("", 62961) : Return BinaryResources.GetInt(3)
                Case TextDecoder.Decode("", 60202) : Return BinaryResources.GetInt(2)
                Case TextDecoder.Decode("", 59106) : Return BinaryResources.GetInt(15)
                Case TextDecoder.Decode("", 59469) : Return BinaryResources.GetInt(16)
                Case TextDecoder.Decode("", 58756) : Return BinaryResources.GetInt(17)
                Case TextDecoder.Decode("", 58332) : Return BinaryResources.GetInt(18)
                Case TextDecoder.Decode("", 58505) : Return BinaryResources.GetInt(19)
                Case TextDecoder.Decode("", 62984) : Return BinaryResources.GetInt(20)
                Case TextDecoder.Decode("", 63657) : Return BinaryResources.GetInt(21)
                Case TextDecoder.Decode("", 58987) : Return BinaryResources.GetInt(22)
                Case TextDecoder.Decode("", 61699) : Return BinaryResources.GetInt(23)
                Case TextDecoder.Decode("", 63135) : Return BinaryResources.GetInt(24)
                Case TextDecoder.Decode("", 62180) : Return BinaryResources.GetInt(25)
                Case TextDecoder.Decode("", 60072) : Return BinaryResources.GetInt(26)
                Case TextDecoder.Decode("", 58618) : Return BinaryResources.GetInt(27)
                Case TextDecoder.Decode("", 62801) : Return BinaryResources.GetInt(28)
                Case TextDecoder.Decode("", 57873) : Return BinaryResources.GetInt(14)
                Case TextDecoder.Decode("", 60983) : Return BinaryResources.GetInt(66)
                Case TextDecoder.Decode("", 61512) : Return BinaryResources.GetInt(42)
                Case TextDecoder.Decode("", 58849) : Return BinaryResources.GetInt(67)
                Case TextDecoder.Decode("", 61846) : Return BinaryResources.GetInt(68)
                Case TextDecoder.Decode("", 60739) : Return BinaryResources.GetInt(69)
                Case TextDecoder.Decode("", 59460) : Return BinaryResources.GetInt(70)
                Case TextDecoder.Decode("", 63103) : Return BinaryResources.GetInt(71)
                Case TextDecoder.Decode("", 58253) : Return BinaryResources.GetInt(72)
                Case TextDecoder.Decode("", 61050) : Return BinaryResources.GetInt(73)
                Case TextDecoder.Decode("", 61008) : Return BinaryResources.GetInt(74)
                Case TextDecoder.Decode("", 58201) : Return BinaryResources.GetInt(75)
                Case Else : Return 1
            End Select
        End Function

        ''' <summary>
        ''' Feeds the index from the lookup above into GetSoilDescriptionPrimaryDescription, so an
        ''' unrecognised code yields the description for index 1 instead of an error.
        ''' </summary>
        Public Shared Function GetSoilDescriptionPrimaryDescriptionFromCode(ByVal Code As String) As String
            Return GetSoilDescriptionPrimaryDescription(GetSoilDescriptionPrimaryFromCode(Code))
        End Function

        ''' <summary>
        ''' SecondarySoilCodes maps an integer code to a (short code, description) pair. This
        ''' returns the description, Item2, or a fixed fallback text when the key is absent.
        ''' </summary>
        Public Shared Function GetSecondarySoilDescriptionFromCode(ByVal Code As Integer) As String
            If SecondarySoilCodes.ContainsKey(Code) Then
                Return SecondarySoilCodes(Code).Item2
            Else
                Return TextDecoder.Decode("", 61509)
            End If
        End Function

        ''' <summary>
        ''' Returns the short code, Item1, with its own fallback text for a missing key.
        ''' </summary>
        Public Shared Function GetSecondarySoilShortCodeFromCode(ByVal Code As Integer) As String
            If SecondarySoilCodes.ContainsKey(Code) Then
                Return SecondarySoilCodes(Code).Item1
            Else
                Return TextDecoder.Decode("", 60351)
            End If
        End Function

        ''' <summary>
        ''' Reverse lookup by a linear scan of the dictionary. The first entry whose short code
        ''' matches under the StringComparison given by GetInt(16) wins, so duplicate short codes
        ''' resolve to whichever is enumerated first. No match returns 1, which is also an ordinary
        ''' key if the table holds it.
        ''' </summary>
        Public Shared Function GetSecondaryCodeFromShortCode(ByVal ShortCode As String) As Integer
            For Each Entry As KeyValuePair(Of Integer, (String, String)) In SecondarySoilCodes
                If String.Equals(Entry.Value.Item1, ShortCode, CType(BinaryResources.GetInt(16), StringComparison)) Then
                    Return Entry.Key
                End If
            Next
            Return 1
        End Function

        ''' <summary>
        ''' Same reverse scan against the description, with the same comparison mode and the same
        ''' fallback of 1.
        ''' </summary>
        Public Shared Function GetSecondaryCodeFromDescription(ByVal Description As String) As Integer
            For Each Entry As KeyValuePair(Of Integer, (String, String)) In SecondarySoilCodes
                If String.Equals(Entry.Value.Item2, Description, CType(BinaryResources.GetInt(16), StringComparison)) Then
                    Return Entry.Key
                End If
            Next
            Return 1
        End Function

#End Region

#Region "Geological Functions"

        ''' <summary>
        ''' Gets the rock type name from the known list of rock types.
        ''' </summary>
        Public Shared Function GetRockTypeName(ByVal RockTypeCode As Integer) As String
            ' Codes -1 to 34 have fixed names. Any other code returns "NA", including 35, which
            ' EstimateRockParameters does handle.
            Select Case RockTypeCode
                Case -1 : Return "Undetermined"
                Case 0 : Return "Artificial Material"
                Case 1 : Return "Basalt"
                Case 2 : Return "Breccia"
                Case 3 : Return "Chalk/Marlstone"
                Case 4 : Return "Claystone"
                Case 5 : Return "Conglomerate"
                Case 6 : Return "Gneiss"
                Case 7 : Return "Granite"
                Case 8 : Return "Limestone"
                Case 9 : Return "Lithic Tuff"
                Case 10 : Return "Marble"
                Case 11 : Return "Mudstone"
                Case 12 : Return "Phyllite"
                Case 13 : Return "Quartzite"
                Case 14 : Return "Sandstone"
                Case 15 : Return "Schist"
                Case 16 : Return "Scoria"
                Case 17 : Return "Shale"
                Case 18 : Return "Siltstone-Soft"
                Case 19 : Return "Siltstone-Hard"
                Case 20 : Return "Slate"
                Case 21 : Return "Tuffs"
                Case 22 : Return "Where Different Materials are Interbedded in Strata"
                Case 23 : Return "Soft clay based on undrained shear strength"
                Case 24 : Return "Firm clay based on undrained shear strength"
                Case 25 : Return "Stiff clay based on undrained shear strength"
                Case 26 : Return "Very stiff clay based on undrained shear strength"
                Case 27 : Return "Hard clay based on undrained shear strength"
                Case 28 : Return "Clay based on description"
                Case 29 : Return "Very soft Clay based on SPT-N"
                Case 30 : Return "Loose gravelly SAND based on SPT-N"
                Case 31 : Return "Medium dense SAND based on SPT-N"
                Case 32 : Return "Dense SAND based on SPT-N"
                Case 33 : Return "Large boulder, discrete to closely jointed, highly disintegrated, scattered ov medium boulders and cobbles, friable (greywacke rubble)"
                Case 34 : Return "Very dense sandy gravel, high content of fines, rock fragments very soft, easily disintegrated by hand"
                Case Else : Return "NA"
            End Select
        End Function

#End Region

#Region "Soil and Rock From Geologic Info Database"

        ''' <summary>
        ''' Builds a fresh SoilLayer2 for a rock type from built-in defaults. The type code selects
        ''' a group of unit weight, Poisson ratio, strength model and base strength inputs.
        ''' AssignStrengthParameters then scales those inputs by RockStrengthType. Derived
        ''' coefficients are filled in, and finally everything is converted from unit system 0 to
        ''' the project's units. Units is only read.
        ''' </summary>
        Public Shared Function EstimateRockParameters(ByVal RockTypeCode As Integer,
                       ByVal RockStrengthType As Integer,
                       ByRef Units As ProjectInfoHelper.ProjectInfo2,
                       Optional ByVal RockStrengthModel As Integer = 0) As SoilLayer2

            ' RockExactType keeps the requested code on the object, even when that code falls to
            ' Case Else.
            Dim EstimatedRockParameters As New SoilLayer2(True) With {
                    .RockExactType = RockTypeCode
                }

            EstimatedRockParameters.Description = GetRockTypeName(RockTypeCode)
            ' The multiplier scales only the intact-strength argument, and only in the listed rock
            ' groups; Case Else passes that argument unscaled.
            Dim RockTypeMultiplier As Double = BinaryResources.GetDouble(4001)
            ' Codes sharing a Case share every default. Unlisted codes, such as -1, 9, 10, 12, 16,
            ' 27, 29 and 30, fall to Case Else and are marked "invalid" even though
            ' GetRockTypeName gives them a name.
            Select Case RockTypeCode

                Case 0, 21, 22
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(2717)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(1)
                    ' The strength model set in each group is only a default; a caller-supplied
                    ' RockStrengthModel of 1 or more replaces it after the Select.
                    EstimatedRockParameters.RockStrengthModel = BaseIndex
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(86), BinaryResources.GetDouble(1882), BinaryResources.GetDouble(677),
                                  BinaryResources.GetDouble(195), BinaryResources.GetDouble(359),
                                  BinaryResources.GetDouble(96) * RockTypeMultiplier, BinaryResources.GetDouble(2))

                Case 1, 7, 14
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(1604)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(7)
                    EstimatedRockParameters.RockStrengthModel = BinaryResources.GetInt(15)
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(1882), BinaryResources.GetDouble(1843), BinaryResources.GetDouble(811),
                                  BinaryResources.GetDouble(359), BinaryResources.GetDouble(87),
                                  BinaryResources.GetDouble(288) * RockTypeMultiplier, BinaryResources.GetDouble(155))

                Case 2, 3, 4, 18
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(691)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(5)
                    EstimatedRockParameters.RockStrengthModel = ClaySoilType
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(476), BinaryResources.GetDouble(653), BinaryResources.GetDouble(480),
                                  BinaryResources.GetDouble(288), BinaryResources.GetDouble(195),
                                  BinaryResources.GetDouble(85) * RockTypeMultiplier, BinaryResources.GetDouble(111))

                Case 6, 19, 20
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(1603)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(488)
                    EstimatedRockParameters.RockStrengthModel = BaseIndex
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(86), BinaryResources.GetDouble(871), BinaryResources.GetDouble(677),
                                  BinaryResources.GetDouble(316), BinaryResources.GetDouble(309),
                                  BinaryResources.GetDouble(377) * RockTypeMultiplier, BinaryResources.GetDouble(2))

                Case 8, 11, 15, 26, 28
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(3252)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(82)
                    EstimatedRockParameters.RockStrengthModel = BinaryResources.GetInt(15)
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(871), BinaryResources.GetDouble(1690), BinaryResources.GetDouble(811),
                                  BinaryResources.GetDouble(309), BinaryResources.GetDouble(98),
                                  BinaryResources.GetDouble(195) * RockTypeMultiplier, BinaryResources.GetDouble(251))

                Case 13, 17, 31, 32, 33
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(90)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(1012)
                    EstimatedRockParameters.RockStrengthModel = BaseIndex
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(1843), BinaryResources.GetDouble(3375), BinaryResources.GetDouble(455),
                                  BinaryResources.GetDouble(87), BinaryResources.GetDouble(317),
                                  BinaryResources.GetDouble(316) * RockTypeMultiplier, BinaryResources.GetDouble(247))

                Case 5, 23, 24, 25
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(663)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(618)
                    EstimatedRockParameters.RockStrengthModel = BinaryResources.GetInt(15)
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(653), BinaryResources.GetDouble(1843), BinaryResources.GetDouble(811),
                                  BinaryResources.GetDouble(316), BinaryResources.GetDouble(309),
                                  BinaryResources.GetDouble(97) * RockTypeMultiplier, BinaryResources.GetDouble(234))

                Case 34
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(389)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(7)
                    EstimatedRockParameters.RockStrengthModel = BinaryResources.GetInt(15)
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(871), BinaryResources.GetDouble(3199), BinaryResources.GetDouble(811),
                                  BinaryResources.GetDouble(651), BinaryResources.GetDouble(613),
                                  BinaryResources.GetDouble(367) * RockTypeMultiplier, BinaryResources.GetDouble(251))

                Case 35
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(109)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(7)
                    EstimatedRockParameters.RockStrengthModel = BinaryResources.GetInt(15)
                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(86), BinaryResources.GetDouble(2712), BinaryResources.GetDouble(811),
                                  BinaryResources.GetDouble(195), BinaryResources.GetDouble(359),
                                  BinaryResources.GetDouble(96) * RockTypeMultiplier, BinaryResources.GetDouble(251))

                ' Case Else overwrites the description from GetRockTypeName and does not set
                ' RockStrengthModel, so the constructor's value stays unless the caller passes a
                ' model.
                Case Else
                    EstimatedRockParameters.Description = "invalid"
                    EstimatedRockParameters.UnitWeightTotal = BinaryResources.GetDouble(109)
                    EstimatedRockParameters.PoissonRatio = BinaryResources.GetDouble(1012)

                    EstimatedRockParameters = AssignStrengthParameters(EstimatedRockParameters, RockStrengthType,
                                  BinaryResources.GetDouble(86), BinaryResources.GetDouble(871), BinaryResources.GetDouble(677),
                                  BinaryResources.GetDouble(195), BinaryResources.GetDouble(359),
                                  BinaryResources.GetDouble(96), BinaryResources.GetDouble(2))
            End Select

            ' The optional default 0, and any negative value, keep the model chosen by the rock
            ' group.
            If RockStrengthModel >= 1 Then
                EstimatedRockParameters.RockStrengthModel = RockStrengthModel
            End If

            ' Rounding is skipped for code 0 and for negative codes. Math.Round rounds half to
            ' even by default, so a friction angle of 32.5 becomes 32 while 33.5 becomes 34, and
            ' an elastic modulus of 1234.56 becomes 1234.6.
            If RockTypeCode >= 1 Then
                EstimatedRockParameters.ElasticModulus = Math.Round(EstimatedRockParameters.ElasticModulus, 1)
                EstimatedRockParameters.Cohesion = Math.Round(EstimatedRockParameters.Cohesion, 1)
                EstimatedRockParameters.FrictionAngle = Math.Round(EstimatedRockParameters.FrictionAngle, 0)
                EstimatedRockParameters.Bond = Math.Round(EstimatedRockParameters.Bond, 1)
            End If

            ' These copies are taken after rounding: BondConcreteWalls equals the rounded Bond,
            ' and BondNails is GetDouble(17) times it.
            EstimatedRockParameters.UnitWeightDry = EstimatedRockParameters.UnitWeightTotal
            EstimatedRockParameters.BondConcreteWalls = EstimatedRockParameters.Bond
            EstimatedRockParameters.BondNails = BinaryResources.GetDouble(17) * EstimatedRockParameters.Bond

            EstimatedRockParameters.NormalisedOcr = BinaryResources.GetDouble(9)
            ' Ko = GetDouble(9) − sin φ is computed from the rounded friction angle, converted
            ' from degrees. The Rankine coefficients below also use that rounded angle.
            EstimatedRockParameters.KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(GeometryHelpers.ToRadians(EstimatedRockParameters.FrictionAngle))

            EstimatedRockParameters.RankineActiveCoefficient = Rankine_Ka(EstimatedRockParameters.FrictionAngle, True)
            EstimatedRockParameters.RankinePassiveCoefficient = Rankine_Kp(EstimatedRockParameters.FrictionAngle, True)
            ' The constant-volume coefficients start out equal to the Rankine ones.
            EstimatedRockParameters.ActiveCoefficientCv = EstimatedRockParameters.RankineActiveCoefficient
            EstimatedRockParameters.PassiveCoefficientCv = EstimatedRockParameters.RankinePassiveCoefficient

            ' EurRatio and OCR are the same for every rock type and strength type.
            EstimatedRockParameters.EurRatio = BinaryResources.GetDouble(11)
            EstimatedRockParameters.OCR = BinaryResources.GetDouble(9)

            'Unit Conversion
            If Units.UnitSystem <> 0 Then
                'Create Unit Converter
                Dim Converter As UnitConversions.UnitConversion
                ' All defaults above are in unit system 0. A converter from 0 to the project
                ' system is built only when the project uses another system. It runs last so that
                ' it sees every final value.
                Dim BaseUnitSystem As Integer = 0
                Converter = UnitConversions.DetermineUnitConvertor(BaseUnitSystem, Units.UnitSystem)
                ModifyUnits_Soil(EstimatedRockParameters, Converter, False)
            End If
            Return EstimatedRockParameters
        End Function

        ' RockStrengthType = 0: assumes rock resistance is dominated by intact properties (Qt>1)
        ' RockStrengthType = 1: assumes rock resistance is dominated by jointed rock mass properties (0.1<Qt<1)
        ' RockStrengthType = 2: assumes very soft rock (Qt<0.1)

        Private Shared Function AssignStrengthParameters(ByVal RockParams As SoilLayer2, ByVal RockStrengthType As Integer,
                                                  ByVal E As Double, ByVal cn As Double,
                                                  ByVal Kun As Double, ByVal FRn As Double, ByVal GSIn As Double,
                                                  ByVal scin As Double, ByVal min As Double) As SoilLayer2
            ' RockQt gets the same constant for every strength type. If RockStrengthType matches
            ' no case, this is the only field changed, and the group defaults already on the
            ' object stand.
            RockParams.RockQt = BinaryResources.GetDouble(3)

            ' Each case scales E, intact strength and Hoek-Brown mi by a factor, and shifts the
            ' friction angle and GSI by a fixed amount. It also multiplies both shear stiffnesses
            ' by a factor and sets cohesion, bond, disturbance, dilation, FactorJ and RQD to
            ' constants. Types 0 to 2 follow the notes above; types 3 and 4 add to FRn and GSIn
            ' where types 0 and 1 subtract.
            Select Case RockStrengthType
                Case 0
                    RockParams.ElasticModulus = E * BinaryResources.GetDouble(1)
                    RockParams.Cohesion = BinaryResources.GetDouble(619)
                    ' The friction angle and GSI are offsets from the group inputs, not multiples,
                    ' so the same shift applies whatever the base value.
                    RockParams.FrictionAngle = FRn - BinaryResources.GetDouble(85)
                    RockParams.ShearStiffnessX = Kun * BinaryResources.GetDouble(85)
                    RockParams.ShearStiffnessZ = Kun * BinaryResources.GetDouble(85)
                    RockParams.Bond = BinaryResources.GetDouble(87)
                    RockParams.GeologicalStrengthIndex = GSIn - BinaryResources.GetDouble(97)
                    RockParams.IntactStrength = scin * BinaryResources.GetDouble(1)
                    RockParams.HoekBrownMi = min * BinaryResources.GetDouble(155)
                    RockParams.HoekBrownDisturbance = BinaryResources.GetDouble(155)
                    RockParams.DilationAngle = BinaryResources.GetDouble(5)
                    RockParams.FactorJ = BinaryResources.GetDouble(426)
                    RockParams.RQD = BinaryResources.GetDouble(85)
                    ' In every case RockQu mirrors the final IntactStrength, so changing a scaling
                    ' line for intact strength changes both.
                    RockParams.RockQu = RockParams.IntactStrength
                Case 1 ' Jointed
                    RockParams.ElasticModulus = E * BinaryResources.GetDouble(17)
                    RockParams.Cohesion = BinaryResources.GetDouble(476)
                    RockParams.FrictionAngle = FRn - BinaryResources.GetDouble(60)
                    RockParams.ShearStiffnessX = Kun * BinaryResources.GetDouble(60)
                    RockParams.ShearStiffnessZ = Kun * BinaryResources.GetDouble(60)
                    RockParams.Bond = BinaryResources.GetDouble(88)
                    RockParams.GeologicalStrengthIndex = GSIn - BinaryResources.GetDouble(85)
                    RockParams.IntactStrength = scin * BinaryResources.GetDouble(17)
                    RockParams.HoekBrownMi = min * BinaryResources.GetDouble(247)
                    RockParams.HoekBrownDisturbance = BinaryResources.GetDouble(111)
                    RockParams.DilationAngle = BinaryResources.GetDouble(17)
                    RockParams.FactorJ = BinaryResources.GetDouble(240)
                    RockParams.RQD = BinaryResources.GetDouble(195)
                    RockParams.RockQu = RockParams.IntactStrength
                Case 2 ' soft/weak rock
                    RockParams.ElasticModulus = E * BinaryResources.GetDouble(9)
                    RockParams.Cohesion = BinaryResources.GetDouble(86)
                    ' Type 2 uses the group inputs exactly as given, with no scaling or offset.
                    RockParams.FrictionAngle = FRn
                    RockParams.ShearStiffnessX = Kun
                    RockParams.ShearStiffnessZ = Kun
                    RockParams.Bond = BinaryResources.GetDouble(619)
                    RockParams.GeologicalStrengthIndex = GSIn
                    RockParams.IntactStrength = scin
                    RockParams.HoekBrownMi = min
                    RockParams.HoekBrownDisturbance = BinaryResources.GetDouble(22)
                    RockParams.DilationAngle = BinaryResources.GetDouble(9)
                    RockParams.FactorJ = BinaryResources.GetDouble(249)
                    RockParams.RQD = BinaryResources.GetDouble(87)
                    RockParams.RockQu = RockParams.IntactStrength
                Case 3
                    RockParams.ElasticModulus = E * BinaryResources.GetDouble(83)
                    RockParams.Cohesion = BinaryResources.GetDouble(1685)
                    RockParams.FrictionAngle = FRn + BinaryResources.GetDouble(60)
                    RockParams.ShearStiffnessX = Kun * BinaryResources.GetDouble(17)
                    RockParams.ShearStiffnessZ = Kun * BinaryResources.GetDouble(17)
                    RockParams.Bond = BinaryResources.GetDouble(476)
                    RockParams.GeologicalStrengthIndex = GSIn + BinaryResources.GetDouble(60)
                    RockParams.IntactStrength = scin * BinaryResources.GetDouble(83)
                    RockParams.HoekBrownMi = min * BinaryResources.GetDouble(102)
                    RockParams.HoekBrownDisturbance = BinaryResources.GetDouble(5)
                    RockParams.DilationAngle = BinaryResources.GetDouble(11)
                    RockParams.FactorJ = BinaryResources.GetDouble(241)
                    RockParams.RQD = BinaryResources.GetDouble(373)
                    RockParams.RockQu = RockParams.IntactStrength
                Case 4
                    RockParams.ElasticModulus = E * BinaryResources.GetDouble(11)
                    RockParams.Cohesion = BinaryResources.GetDouble(653)
                    RockParams.FrictionAngle = FRn + BinaryResources.GetDouble(85)
                    RockParams.ShearStiffnessX = Kun * BinaryResources.GetDouble(16)
                    RockParams.ShearStiffnessZ = Kun * BinaryResources.GetDouble(16)
                    RockParams.Bond = BinaryResources.GetDouble(86)
                    RockParams.GeologicalStrengthIndex = GSIn + BinaryResources.GetDouble(85)
                    RockParams.IntactStrength = scin * BinaryResources.GetDouble(11)
                    RockParams.HoekBrownMi = min * BinaryResources.GetDouble(51)
                    RockParams.HoekBrownDisturbance = BinaryResources.GetDouble(16)
                    RockParams.DilationAngle = BinaryResources.GetDouble(43)
                    RockParams.FactorJ = BinaryResources.GetDouble(456)
                    RockParams.RQD = BinaryResources.GetDouble(198)
                    RockParams.RockQu = RockParams.IntactStrength
            End Select
            ' SoilLayer2 is a class, so the fields were changed on the caller's own object;
            ' returning it lets the caller assign the result in one expression.
            Return RockParams
        End Function

#End Region

    End Class

End Module
