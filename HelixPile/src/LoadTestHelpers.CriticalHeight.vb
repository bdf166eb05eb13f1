Partial Module LoadTestHelpers
    Partial Public Class KeywordMatcher
        '*-------------------------------------------------------------------*
        ' SOIL PROPERTY ESTIMATION FROM CLASSIFICATION
        '*-------------------------------------------------------------------*

        ''' <summary>
        ''' Soil classification result structure
        ''' </summary>
        Public Structure SoilClass
            ''' <summary>
            ''' Type code for the layer: ClassifySoil gives 0 sand, 1 clay, 2 silt or 3 gravel from
            ''' the keyword index Mod 4, or 5 when a rock name appears. It stays Unknown when no
            ''' keyword matches. EstimateSoilProperties picks its estimator from this code and sends
            ''' every other value to the default branch.
            ''' </summary>
            Public SoilType As Integer
            ''' <summary>
            ''' Type code of another soil keyword found in the description, in the same 0 to 3
            ''' scale. It stays Unknown when only one soil type is named.
            ''' </summary>
            Public SecondaryType As Integer
            ''' <summary>
            ''' ClassifySoil does not assign this, so a result from it carries the structure default
            ''' of 0 here.
            ''' </summary>
            Public Plasticity As Integer
            ''' <summary>
            ''' True only when SecondaryType is known and differs from the final SoilType.
            ''' EstimateSoilProperties calls AdjustForSecondaryComponent only when this is set.
            ''' </summary>
            Public HasSecondaryComponent As Boolean
            ''' <summary>
            ''' Consistency level from 0 to 6, in the order GetConsistencyName names them, or -1
            ''' when no consistency keyword is found. The unit-weight, strength and N60 tables
            ''' select on it, and -1 falls to their Case Else rows.
            ''' </summary>
            Public Consistency As Integer
            ''' <summary>
            ''' Each flag here is set by a separate keyword search over the whole description,
            ''' independent of the soil type found.
            ''' </summary>
            Public IsFill As Boolean
            Public IsOrganic As Boolean
            Public IsWeathered As Boolean
            ''' <summary>
            ''' Read by EstimateSoilProperties and EstimateGravelProperties. ClassifySoil does not
            ''' set it, so it is False unless a caller sets it.
            ''' </summary>
            Public IsCemented As Boolean
            ''' <summary>
            ''' Holds the description exactly as passed, untrimmed. The clay, sand and rock
            ''' estimators lowercase it and search it for their own keywords.
            ''' </summary>
            Public Description3 As String
            ''' <summary>
            ''' N60 taken from the consistency table. EstimateSoilProperties falls back to it when
            ''' no usable measured N60 is passed.
            ''' </summary>
            Public N60Reference As Double
        End Structure

        ''' <summary>
        ''' Helper: check if the text before the position names a minor component
        ''' </summary>
        ''' <param name="subStr"></param>
        ''' <param name="top"></param>
        ''' <returns></returns>
        Private Shared Function IsMinorComponent(ByVal subStr As String, ByVal top As Integer) As Boolean
            ' Position zero or less leaves no text before the keyword, so nothing can mark it as
            ' minor.
            If top <= 0 Then
                Return False
            End If
            ' The look-back window starts at most BinaryResources.GetInt(37) characters before the
            ' keyword and is clipped at the start of the string. top must not exceed
            ' subStr.Length, or Substring throws.
            Dim e As Integer = System.Math.Max(0, top - BinaryResources.GetInt(37))
            ' Only the text between the window start and the keyword is searched, so a marker
            ' after the keyword never counts.
            Dim other As String = subStr.Substring(e, top - e).Trim()

            ' Markers are checked in list order, and the first one that passes the checks below
            ' decides the result.
            For Each kw As String In MinorComponentMarkers
                If other.Contains(kw) Then
                    ' The last occurrence is used so that afterKw holds only the words between the
                    ' nearest marker and the soil keyword.
                    Dim pos As Integer = other.LastIndexOf(kw)
                    ' For example, with a marker followed by " 5% " and then the keyword, afterKw
                    ' is "5%". The "%" check below then treats this as strong evidence, and this
                    ' marker does not make the keyword minor.
                    Dim afterKw As String = other.Substring(pos + kw.Length).Trim()

                    'Check for numbers (optional)
                    Dim pattern As String = ""
                    If System.Text.RegularExpressions.Regex.IsMatch(afterKw, pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                        Dim hasStrongEvidence As Boolean = False
                        ' A percentage, "mét", "m2" or "dày" after the marker counts as strong
                        ' evidence, and that marker is skipped. The Contains calls are ordinal and
                        ' case-sensitive.
                        If afterKw.Contains("%") OrElse afterKw.Contains("mét") OrElse afterKw.Contains("m2") OrElse afterKw.Contains("dày") Then
                            hasStrongEvidence = True
                        End If
                        If Not hasStrongEvidence Then
                            ' Returns on the first marker without strong evidence, and the
                            ' remaining markers are not checked.
                            Return True
                        End If
                    End If
                End If
            Next
            ' Reached when the window holds no marker, or every marker found is followed by strong
            ' evidence.
            Return False
        End Function

        ''' <summary>
        ''' Classifies a layer description. The primary soil is the soil keyword that stands last
        ''' and is not named as a minor component; another soil keyword is the secondary component.
        ''' The soil keywords are read in groups of four, sand, clay, silt, gravel, which are the
        ''' type codes 0 to 3 that EstimateSoilProperties reads; a rock name gives type 5. An empty
        ''' keyword names nothing.
        ''' </summary>
        Public Shared Function ClassifySoil(ByVal description As String) As SoilClass
            ' Consistency starts at -1 so that an empty or unmatched description reaches the Case
            ' Else rows of the N60 and property tables.
            Dim result As New SoilClass With {.SoilType = Unknown, .SecondaryType = Unknown, .Consistency = -1, .Description3 = description}
            If String.IsNullOrWhiteSpace(description) Then
                ' Empty or whitespace input skips all keyword searches. The N60 comes from the
                ' default row, with SoilType Unknown and every flag False.
                result.N60Reference = EstimateN60FromConsistency(result)
                Return result
            End If
            Dim text As String = description.Trim()
            Dim primaryPos As Integer = -1
            ' Keywords are scanned in array order, and position ties are settled by that order. A
            ' later keyword at the same position as the current primary does not replace it, and
            ' becomes the secondary only if its type differs.
            For i As Integer = 0 To _primarySoilKeywords.Length - 1
                ' Empty slots in the keyword table are skipped, so they hold no type but still
                ' shift the Mod 4 index of the keywords after them.
                If String.IsNullOrEmpty(_primarySoilKeywords(i)) Then Continue For
                Dim pos As Integer = GetLastKeywordPosition(text, _primarySoilKeywords(i))
                ' A keyword that is absent, or that IsMinorComponent marks as minor, takes no part
                ' in choosing the primary or the secondary type.
                If pos < 0 OrElse IsMinorComponent(text, pos) Then Continue For
                ' The keyword index Mod 4 gives the type. For example, index 5 gives 1, clay, and
                ' index 4 gives 0, sand.
                Dim soilType As Integer = i Mod 4
                ' The keyword that stands furthest right in the text becomes primary. For example,
                ' with a clay keyword at 20 and a sand keyword at 5, sand found later in the scan
                ' goes to SecondaryType 0 and clay stays primary.
                If pos > primaryPos Then
                    ' When a new primary replaces an older one of a different type, the older type
                    ' is kept as the secondary.
                    If result.SoilType <> Unknown AndAlso result.SoilType <> soilType Then result.SecondaryType = result.SoilType
                    result.SoilType = soilType
                    primaryPos = pos
                ElseIf soilType <> result.SoilType Then
                    result.SecondaryType = soilType
                End If
            Next
            ' Any rock name forces type 5 whatever the keyword positions were. The secondary type
            ' found above is kept.
            If NamesAny(text, RockNames) Then result.SoilType = 5
            ' This comparison is needed because a type set as secondary earlier can later become
            ' the primary, and then the two codes are equal.
            result.HasSecondaryComponent = result.SecondaryType <> Unknown AndAlso result.SecondaryType <> result.SoilType
            result.IsFill = NamesAny(text, _fillKeywords)
            result.IsOrganic = NamesAny(text, _organicKeywords)
            result.IsWeathered = NamesAny(text, WeatheringNames)
            ' Consistency has to be set before the N60 lookup below, which selects on it and on
            ' SoilType.
            result.Consistency = DetermineConsistency(text)
            result.N60Reference = EstimateN60FromConsistency(result)
            Return result
        End Function

        ''' <summary>
        ''' Returns True on the first non-empty keyword that ContainsKeyword finds in the text. It
        ''' returns False for an empty list or a list of only empty strings.
        ''' </summary>
        Private Shared Function NamesAny(ByVal text As String, ByVal ParamArray keywords As String()) As Boolean
            For Each keyword As String In keywords
                If Not String.IsNullOrEmpty(keyword) AndAlso ContainsKeyword(text, keyword) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Determine consistency level
        ''' </summary>
        Private Shared Function DetermineConsistency(ByVal text As String) As Integer
            ' The checks run from the highest level to the lowest, so a description matching
            ' several lists gets the highest level. A text that matches both HardKeywords and
            ' SoftKeywords returns 6.
            If ContainsAnyKeyword(text, HardKeywords) Then
                Return 6       'very hard
            End If

            If ContainsAnyKeyword(text, VeryStiffKeywords) Then
                Return 5       'hard
            End If

            If ContainsAnyKeyword(text, StiffKeywords) Then
                Return 4       'very stiff
            End If

            If ContainsAnyKeyword(text, FirmKeywords) Then
                Return 3       'stiff
            End If

            If ContainsAnyKeyword(text, SoftKeywords) Then
                Return 2       'firm
            End If

            If ContainsAnyKeyword(text, VerySoftKeywords) Then
                Return 1       'soft
            End If

            ' A general consistency name with no level word gives 0, the lowest level.
            If ContainsAnyKeyword(text, ConsistencyNames) Then
                Return 0       'very soft
            End If

            ' -1 means no consistency word was found. Callers route it to their Case Else
            ' defaults.
            Return -1  'NaN
        End Function

        ''' <summary>
        ''' Estimate N60 from consistency/density description
        ''' </summary>
        Private Shared Function EstimateN60FromConsistency(ByVal a As SoilClass) As Double
            ' Clay (SoilType 1) reads its own column of values. Sand, silt, gravel, rock and
            ' Unknown all share the other column.
            Select Case a.Consistency
                Case 0    ' very soft
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(11)
                    Else
                        Return BinaryResources.GetDouble(43)
                    End If
                Case 1    ' soft
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(15)
                    Else
                        Return BinaryResources.GetDouble(93)
                    End If
                Case 2    ' firm
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(93)
                    Else
                        Return BinaryResources.GetDouble(96)
                    End If
                Case 3    ' stiff
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(95)
                    Else
                        Return BinaryResources.GetDouble(97)
                    End If
                Case 4    ' very stiff
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(377)
                    Else
                        Return BinaryResources.GetDouble(367)
                    End If
                Case 5    ' hard
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(288)
                    Else
                        Return BinaryResources.GetDouble(316)
                    End If
                Case 6    ' very hard
                    If a.SoilType = 1 Then
                        Return BinaryResources.GetDouble(359)
                    Else
                        Return BinaryResources.GetDouble(87)
                    End If
                Case Else
                    ' Reached for consistency -1, including the empty-description case, whatever
                    ' the soil type.
                    Return BinaryResources.GetDouble(96)     ' Default
            End Select
        End Function

        ''' <summary>
        ''' Estimate soil properties based on classification
        ''' </summary>
        Public Shared Sub EstimateSoilProperties(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass,
                                       ByVal N60 As Double, ByRef su_dc As Double)
            ' Use N60 parameter first, then fall back to the classification's N60
            Dim estimated_N60 As Double = If(N60 > BinaryResources.GetDouble(8), N60, classification.N60Reference)

            ' For a cemented layer the reference value acts as a floor. A lower measured N60, or
            ' the fallback itself, cannot drop below it.
            If classification.IsCemented = True Then
                estimated_N60 = System.Math.Max(estimated_N60, classification.N60Reference)
            End If

            ' Assign basic properties
            s.N60 = estimated_N60
            ' The estimator called below writes its own type code again. The default branch writes
            ' 4, not the classification value.
            s.SoilType = classification.SoilType
            ' Model 1 is the default for every layer. Only EstimateRockProperties changes it, to
            ' 0.
            s.Model = 1

            ' Set defaults that may be overridden
            s.Pref = BinaryResources.GetDouble(11)          ' Reference pressure
            ' These defaults are set before the type-specific estimators so they can override
            ' them. Clay replaces NormalisedOcr, and SetPYModel later replaces e50 for clay.
            s.e50 = BinaryResources.GetDouble(456)
            s.kReese = BinaryResources.GetDouble(195)
            s.EurRatio = BinaryResources.GetDouble(43)
            s.NormalisedOcr = BinaryResources.GetDouble(17)
            ' The branch is chosen from classification.SoilType, so a rock name that forced type 5
            ' goes to the rock estimator. Each branch then fills in a type-specific friction angle
            ' if the estimator left it NaN.
            Select Case classification.SoilType
                Case 1
                    EstimateClayProperties(s, classification, estimated_N60)
                    ' The clay estimator always writes a clamped friction angle. The NaN check is
                    ' a guard and keeps every branch in the same shape.
                    If Double.IsNaN(s.FrictionAngle) Then
                        s.FrictionAngle = BinaryResources.GetDouble(1048)
                    End If
                Case 0
                    EstimateSandProperties(s, classification, estimated_N60, su_dc)
                    If Double.IsNaN(s.FrictionAngle) Then
                        s.FrictionAngle = BinaryResources.GetDouble(195)
                    End If
                Case 2
                    EstimateSiltProperties(s, classification, estimated_N60)
                    If Double.IsNaN(s.FrictionAngle) Then
                        s.FrictionAngle = BinaryResources.GetDouble(1048)
                    End If
                Case 3
                    EstimateGravelProperties(s, classification, estimated_N60)
                    If Double.IsNaN(s.FrictionAngle) Then
                        s.FrictionAngle = BinaryResources.GetDouble(316)
                    End If
                Case 5
                    EstimateRockProperties(s, classification, estimated_N60)
                    If Double.IsNaN(s.FrictionAngle) Then
                        s.FrictionAngle = BinaryResources.GetDouble(359)
                    End If
                Case Else
                    EstimateDefaultProperties(s, estimated_N60)
                    If Double.IsNaN(s.FrictionAngle) Then
                        s.FrictionAngle = BinaryResources.GetDouble(195)
                    End If
            End Select

            ' Adjust for modifiers
            If classification.HasSecondaryComponent = True Then
                ' The adjusters run in this fixed order, and each one applies its own floors to
                ' the values left by the one before. Moving one adjuster can change the final
                ' numbers.
                AdjustForSecondaryComponent(s, classification)
            End If
            If classification.IsFill = True Then
                AdjustForFill(s)
            End If
            If classification.IsOrganic = True Then
                AdjustForOrganic(s)
            End If
            If classification.IsWeathered = True Then
                AdjustForWeathering(s)
            End If

            ' This final NaN guard comes before the at-rest coefficient computed next, which takes
            ' the sine of the friction angle. That coefficient must use the angle after all
            ' adjustments, and SetPYModel then chooses the p-y model and the clay e50.
            If Double.IsNaN(s.FrictionAngle) Then
                s.FrictionAngle = BinaryResources.GetDouble(195)
            End If

            ' Recalculate derived properties
            s.KoNormallyConsolidated = BinaryResources.GetDouble(9) - System.Math.Sin(GeometryHelpers.ToRadians(s.FrictionAngle))

            ' Determine PY model type
            SetPYModel(s, classification)
        End Sub

        ' Estimate for Clay soils
        Private Shared Sub EstimateClayProperties(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass,
                                              ByVal N60 As Double)
            ' ===== Set Drainage Condition =====
            ' ALWAYS undrained for CH structural loads
            s.SoilType = 1
            ' Clay is always treated as undrained, whatever its consistency or N60.
            s.IsDrained = False
            s.IsUndrained = True
            ' Clay gets its own modulus exponent and OCR setting, replacing the defaults from
            ' EstimateSoilProperties.
            s.ModulusExponent = BinaryResources.GetDouble(9)

            ' ===== Set OCR =====
            s.NormalisedOcr = BinaryResources.GetDouble(155)

            ' ===== UNIT WEIGHT from consistency =====
            Select Case classification.Consistency
                ' Each consistency level maps to a pair of total and dry unit weights. Consistency
                ' -1 uses the same pair as level 3.
                Case 0     ' Very soft
                    s.UnitWeightTotal = BinaryResources.GetDouble(88)
                    s.UnitWeightDry = BinaryResources.GetDouble(201)
                Case 1     ' Soft
                    s.UnitWeightTotal = BinaryResources.GetDouble(3367)
                    s.UnitWeightDry = BinaryResources.GetDouble(3368)
                Case 2     ' Firm
                    s.UnitWeightTotal = BinaryResources.GetDouble(704)
                    s.UnitWeightDry = BinaryResources.GetDouble(3367)
                Case 3     ' Stiff
                    s.UnitWeightTotal = BinaryResources.GetDouble(3369)
                    s.UnitWeightDry = BinaryResources.GetDouble(704)
                Case 4
                    s.UnitWeightTotal = BinaryResources.GetDouble(3370)
                    s.UnitWeightDry = BinaryResources.GetDouble(3369)
                Case 5
                    s.UnitWeightTotal = BinaryResources.GetDouble(3132)
                    s.UnitWeightDry = BinaryResources.GetDouble(99)
                Case 6
                    s.UnitWeightTotal = BinaryResources.GetDouble(691)
                    s.UnitWeightDry = BinaryResources.GetDouble(3132)
                Case Else
                    s.UnitWeightTotal = BinaryResources.GetDouble(3369)
                    s.UnitWeightDry = BinaryResources.GetDouble(704)
            End Select

            ' ===== FRICTION ANGLE =====
            s.FrictionAngle = BinaryResources.GetDouble(367) + (N60 - BinaryResources.GetDouble(96)) * BinaryResources.GetDouble(82)
            ' The linear N60 estimate is clamped to a fixed band after it is computed, so very low
            ' or very high N60 values give the band limits.
            If s.FrictionAngle < BinaryResources.GetDouble(288) Then s.FrictionAngle = BinaryResources.GetDouble(288)
            If s.FrictionAngle > BinaryResources.GetDouble(135) Then s.FrictionAngle = BinaryResources.GetDouble(135)

            ' ===== UNDRAINED SHEAR STRENGTH =====
            Select Case classification.Consistency
                ' For a known consistency, undrained strength comes from a table and does not
                ' depend on N60.
                Case 0     ' very soft
                    s.UndrainedShearStrength = BinaryResources.GetDouble(443)
                Case 1     ' soft
                    s.UndrainedShearStrength = BinaryResources.GetDouble(476)
                Case 2     ' firm
                    s.UndrainedShearStrength = BinaryResources.GetDouble(675)
                Case 3     ' stiff
                    s.UndrainedShearStrength = BinaryResources.GetDouble(927)
                Case 4     ' very stiff
                    s.UndrainedShearStrength = BinaryResources.GetDouble(1685)
                Case 5     ' hard
                    s.UndrainedShearStrength = BinaryResources.GetDouble(3371)
                Case 6     ' very hard
                    s.UndrainedShearStrength = BinaryResources.GetDouble(1843)
                Case Else
                    ' Without a consistency word, undrained strength is proportional to N60. It is
                    ' clamped between the same values used for very soft and very hard in the
                    ' table.
                    s.UndrainedShearStrength = BinaryResources.GetDouble(88) * N60
                    If s.UndrainedShearStrength < BinaryResources.GetDouble(443) Then s.UndrainedShearStrength = BinaryResources.GetDouble(443)
                    If s.UndrainedShearStrength > BinaryResources.GetDouble(1843) Then s.UndrainedShearStrength = BinaryResources.GetDouble(1843)
            End Select

            ' Matching is done on the lowercased description. This caps the strength from the
            ' table or the N60 estimate, and does not raise it.
            If classification.Description3.ToLower().Contains("motminamoth") Then
                s.UndrainedShearStrength = System.Math.Min(s.UndrainedShearStrength, BinaryResources.GetDouble(871))
            End If

            ' The scale applies only when "anti" appears and "giamgiam" does not. It multiplies
            ' the value left after the cap above.
            If classification.Description3.ToLower().Contains("giamgiam") = False AndAlso classification.Description3.ToLower().Contains("anti") Then
                s.UndrainedShearStrength = s.UndrainedShearStrength * BinaryResources.GetDouble(83)
            End If

            ' Cohesion
            s.Cohesion = BinaryResources.GetDouble(8)                           ' Minimal cohesion for stability
            ' Cohesion stays at the base value unless undrained strength is above the very-stiff
            ' table value. Above that it is su divided by a constant, capped at an upper limit.
            If s.UndrainedShearStrength > BinaryResources.GetDouble(1685) Then
                s.Cohesion = s.UndrainedShearStrength / BinaryResources.GetDouble(96)              ' Small cohesion
                s.Cohesion = System.Math.Min(s.Cohesion, BinaryResources.GetDouble(619))
            End If

            ' ===== ELASTIC MODULUS =====
            s.Eu = BinaryResources.GetDouble(619) * s.UndrainedShearStrength / BinaryResources.GetDouble(86)
            ' Eu is derived from the final undrained strength after the caps and scaling above, so
            ' it must be computed after them.
            s.ElasticModulus = s.Eu              ' For undrained analysis, E' = Eu

            ' ===== Overconsolidation ratio =====
            If classification.Consistency >= 4 Then
                ' Consistency 4 and above gets the higher OCR value. Levels 0 to 3 and -1 get the
                ' lower one.
                s.OCR = BinaryResources.GetDouble(11)
            Else
                s.OCR = BinaryResources.GetDouble(9)
            End If

            s.PoissonRatio = BinaryResources.GetDouble(103)
            s.PoissonRatioUnload = BinaryResources.GetDouble(82)

            ' Interface friction is proportional to the modulus, so it follows every change made
            ' to ElasticModulus up to this point.
            s.InterfaceFriction = s.ElasticModulus * BinaryResources.GetDouble(95)
        End Sub

        ' Estimate for Sand soil 
        Private Shared Sub EstimateSandProperties(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass,
                                              ByVal N60 As Double, ByRef su_dc As Double)
            ' ===== Set Drainage Condition =====
            ' Default to drained for cohesionless soil
            s.SoilType = 0
            ' Sand is treated as drained and keeps the default NormalisedOcr value.
            s.IsDrained = True
            s.IsUndrained = False
            ' ===== Overconsolidation ratio =====
            s.NormalisedOcr = BinaryResources.GetDouble(17)

            ' ===== SAND CHARACTER =====
            Dim lowerResult As String = classification.Description3.ToLower()
            ' "va" is checked before "da", so a description that matches both gets character 0.
            If (ContainsKeyword(lowerResult, "va")) Then
                s.SandCharacter = 0
            ElseIf (ContainsKeyword(lowerResult, "da")) Then
                s.SandCharacter = 2
            Else
                s.SandCharacter = 1
            End If

            ' These locals hold the second friction estimate, which replaces the first one below.
            Dim frSand, n60Corrected, paRef, frKulhawy, gammaRef As Double
            Dim fraction As FormulaFormatting.FractionBuilder
            Dim weight As Double

            ' ===== BASE UNIT WEIGHT =====
            Select Case classification.Consistency
                ' Consistency sets the unit weights and relative density DR together. -1 uses the
                ' same values as level 3.
                Case 0
                    s.UnitWeightTotal = BinaryResources.GetDouble(88)
                    s.UnitWeightDry = BinaryResources.GetDouble(201)
                    s.DR = BinaryResources.GetDouble(97)
                Case 1
                    s.UnitWeightTotal = BinaryResources.GetDouble(3367)
                    s.UnitWeightDry = BinaryResources.GetDouble(3368)
                    s.DR = BinaryResources.GetDouble(195)
                Case 2
                    s.UnitWeightTotal = BinaryResources.GetDouble(1036)
                    s.UnitWeightDry = BinaryResources.GetDouble(2873)
                    s.DR = BinaryResources.GetDouble(309)
                Case 3
                    s.UnitWeightTotal = BinaryResources.GetDouble(99)
                    s.UnitWeightDry = BinaryResources.GetDouble(1036)
                    s.DR = BinaryResources.GetDouble(613)
                Case 4
                    s.UnitWeightTotal = BinaryResources.GetDouble(1619)
                    s.UnitWeightDry = BinaryResources.GetDouble(3372)
                    s.DR = BinaryResources.GetDouble(317)
                Case 5
                    s.UnitWeightTotal = BinaryResources.GetDouble(691)
                    s.UnitWeightDry = BinaryResources.GetDouble(3132)
                    s.DR = BinaryResources.GetDouble(373)
                Case 6
                    s.UnitWeightTotal = BinaryResources.GetDouble(2717)
                    s.UnitWeightDry = BinaryResources.GetDouble(691)
                    s.DR = BinaryResources.GetDouble(198)
                Case Else
                    s.UnitWeightTotal = BinaryResources.GetDouble(99)     ' Default to medium dense
                    s.UnitWeightDry = BinaryResources.GetDouble(1036)
                    s.DR = BinaryResources.GetDouble(613)
            End Select

            ' ===== FRICTION ANGLE from N60 =====
            s.FrictionAngle = EstimateFrictionFromSPT_KullhawyChen_2007(N60, True)

            ' These bounds are the same limits that EstimateFrictionFromSPT_KullhawyChen_2007
            ' applies internally.
            If s.FrictionAngle < BinaryResources.GetDouble(367) Then
                s.FrictionAngle = BinaryResources.GetDouble(367)
            End If
            If s.FrictionAngle > BinaryResources.GetDouble(309) Then
                s.FrictionAngle = BinaryResources.GetDouble(309)
            End If

            ' frSand is an N-based estimate taken from the uncorrected N60.
            frSand = EarthPressure.Soil_EST_FR_Sand_Nspt(N60)
            If s.SoilType = 2 Then
                frSand = frSand * BinaryResources.GetDouble(251)
            End If
            ' The overburden correction works with a reference pressure and unit weight. su_dc is
            ' passed by reference to it together with the FractionBuilder.
            paRef = BinaryResources.GetDouble(11)
            gammaRef = BinaryResources.GetDouble(89)
            fraction = New FormulaFormatting.FractionBuilder()
            Dim mode As Integer = 1
            ' The corrected N60 feeds the second friction estimate below. ElasticModulus still
            ' uses the uncorrected N60.
            n60Corrected = EarthPressure.Soil_EST_N60_LiaoWhitman(N60, su_dc, gammaRef, mode, paRef, fraction)
            Dim cohesionless As Boolean = True
            frKulhawy = EarthPressure.EstimateFrictionFromSPT_KullhawyChen_2007(n60Corrected, cohesionless, fraction)
            weight = BinaryResources.GetDouble(22)
            ' The result is the smaller estimate plus weight times their gap. For example, with
            ' frSand 30, frKulhawy 34 and weight w, the angle is 30 + 4w, whichever estimate is
            ' larger.
            s.FrictionAngle = System.Math.Min(frKulhawy, frSand) + weight * System.Math.Abs(frKulhawy - frSand)
            s.Cohesion = BinaryResources.GetDouble(8)

            ' ===== ELASTIC MODULUS from N60 =====
            s.ElasticModulus = BinaryResources.GetDouble(94) * N60
            ' The modulus is linear in N60 and clamped to a band, so N60 of zero gives the lower
            ' bound.
            If s.ElasticModulus < BinaryResources.GetDouble(443) Then
                s.ElasticModulus = BinaryResources.GetDouble(443)
            End If

            If s.ElasticModulus > BinaryResources.GetDouble(871) Then
                s.ElasticModulus = BinaryResources.GetDouble(871)
            End If

            s.PoissonRatio = BinaryResources.GetDouble(5)
            s.PoissonRatioUnload = BinaryResources.GetDouble(82)

            ' Computed from the final clamped modulus, in the same way as for the other soil
            ' types.
            s.InterfaceFriction = s.ElasticModulus * BinaryResources.GetDouble(95)
        End Sub

        ' Estimate for Silt soils
        Private Shared Sub EstimateSiltProperties(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass,
                                              ByVal N60 As Double)
            ' ===== Set Drainage Condition =====
            s.SoilType = 2
            ' Silt is treated as drained even though it also gets an apparent cohesion below.
            s.IsDrained = True
            s.IsUndrained = False
            ' ===== BASE UNIT WEIGHT =====
            Select Case classification.Consistency
                ' Consistency -1 uses the same unit weights as level 3.
                Case 0
                    s.UnitWeightTotal = BinaryResources.GetDouble(201)
                    s.UnitWeightDry = BinaryResources.GetDouble(198)
                Case 1
                    s.UnitWeightTotal = BinaryResources.GetDouble(3368)
                    s.UnitWeightDry = BinaryResources.GetDouble(3373)
                Case 2
                    s.UnitWeightTotal = BinaryResources.GetDouble(2873)
                    s.UnitWeightDry = BinaryResources.GetDouble(1047)
                Case 3
                    s.UnitWeightTotal = BinaryResources.GetDouble(1036)
                    s.UnitWeightDry = BinaryResources.GetDouble(2873)
                Case 4
                    s.UnitWeightTotal = BinaryResources.GetDouble(3372)
                    s.UnitWeightDry = BinaryResources.GetDouble(3374)
                Case 5
                    s.UnitWeightTotal = BinaryResources.GetDouble(3132)
                    s.UnitWeightDry = BinaryResources.GetDouble(99)
                Case 6
                    s.UnitWeightTotal = BinaryResources.GetDouble(691)
                    s.UnitWeightDry = BinaryResources.GetDouble(3132)
                Case Else
                    s.UnitWeightTotal = BinaryResources.GetDouble(1036)
                    s.UnitWeightDry = BinaryResources.GetDouble(2873)
            End Select

            ' ===== FRICTION ANGLE =====
            s.FrictionAngle = BinaryResources.GetDouble(306) + (N60 - BinaryResources.GetDouble(85)) * BinaryResources.GetDouble(1)
            ' The linear N60 friction estimate is clamped to a band specific to silt.
            If s.FrictionAngle < BinaryResources.GetDouble(1034) Then
                s.FrictionAngle = BinaryResources.GetDouble(1034)
            End If
            If s.FrictionAngle > BinaryResources.GetDouble(880) Then
                s.FrictionAngle = BinaryResources.GetDouble(880)
            End If

            ' ===== COHESION (apparent for partially saturated silt) =====
            s.Cohesion = N60 * BinaryResources.GetDouble(101)
            ' Cohesion has only an upper cap. N60 of zero leaves zero cohesion.
            If s.Cohesion > BinaryResources.GetDouble(137) Then s.Cohesion = BinaryResources.GetDouble(137)

            ' ===== ELASTIC MODULUS from N60 =====
            s.ElasticModulus = BinaryResources.GetDouble(60) * N60

            ' The modulus is linear in N60, then floored and capped.
            If s.ElasticModulus < BinaryResources.GetDouble(619) Then s.ElasticModulus = BinaryResources.GetDouble(619)
            If s.ElasticModulus > BinaryResources.GetDouble(653) Then s.ElasticModulus = BinaryResources.GetDouble(653)

            ' ===== POISSON'S RATIO =====
            s.ModulusExponent = BinaryResources.GetDouble(17)
            ' Silt sets its own modulus exponent here along with the Poisson ratios.
            s.PoissonRatio = BinaryResources.GetDouble(169)
            s.PoissonRatioUnload = BinaryResources.GetDouble(7)

            s.InterfaceFriction = s.ElasticModulus * BinaryResources.GetDouble(95)
        End Sub

        ' Estimate for Gravels  
        Private Shared Sub EstimateGravelProperties(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass,
                                              ByVal N60 As Double)
            ' ===== Set Drainage Condition =====
            ' Gravels are free draining
            s.SoilType = 3
            ' Unit weights depend only on the cemented flag, not on consistency.
            s.IsDrained = True
            s.IsUndrained = False

            ' ===== Overconsolidation ratio =====
            s.NormalisedOcr = BinaryResources.GetDouble(17)

            ' ===== BASE UNIT WEIGHT =====
            s.UnitWeightTotal = BinaryResources.GetDouble(2717)
            s.UnitWeightDry = BinaryResources.GetDouble(691)
            ' ClassifySoil does not set IsCemented, so this branch runs only when a caller sets
            ' the flag.
            If classification.IsCemented = True Then
                s.UnitWeightTotal = BinaryResources.GetDouble(109)
                s.UnitWeightDry = BinaryResources.GetDouble(2717)
            End If

            ' ===== FRICTION ANGLE =====
            s.FrictionAngle = BinaryResources.GetDouble(316) + (N60 - BinaryResources.GetDouble(195)) * BinaryResources.GetDouble(286)
            ' The floor equals the intercept, so any negative contribution from the N60 term is
            ' cut off and the angle cannot fall below the intercept.
            If s.FrictionAngle < BinaryResources.GetDouble(316) Then s.FrictionAngle = BinaryResources.GetDouble(316)
            If s.FrictionAngle > BinaryResources.GetDouble(651) Then s.FrictionAngle = BinaryResources.GetDouble(651)

            ' ===== COHESION =====
            s.Cohesion = BinaryResources.GetDouble(8)

            ' ===== ELASTIC MODULUS =====
            s.ElasticModulus = BinaryResources.GetDouble(85) * N60
            ' The modulus is linear in N60, then clamped to a band.
            If s.ElasticModulus < BinaryResources.GetDouble(675) Then s.ElasticModulus = BinaryResources.GetDouble(675)
            If s.ElasticModulus > BinaryResources.GetDouble(1843) Then s.ElasticModulus = BinaryResources.GetDouble(1843)

            ' ===== POISSON'S RATIO =====
            s.PoissonRatio = BinaryResources.GetDouble(68)
            s.PoissonRatioUnload = BinaryResources.GetDouble(1012)

            s.InterfaceFriction = s.ElasticModulus * BinaryResources.GetDouble(95)
        End Sub

        ' ===== ROCK PROPERTIES =====
        Private Shared Sub EstimateRockProperties(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass,
                                              ByVal N60 As Double)
            ' Rock values are fixed by the weathered flag alone. N60 and consistency are not used
            ' here.
            s.SoilType = 5
            s.IsDrained = True
            s.IsUndrained = False
            ' ===== Overconsolidation ratio =====
            s.NormalisedOcr = BinaryResources.GetDouble(17)
            ' A weathered rock is set from the weathered table here and is also reduced later by
            ' AdjustForWeathering, because the same flag triggers both.
            If classification.IsWeathered = True Then
                s.UnitWeightTotal = BinaryResources.GetDouble(1603)
                s.UnitWeightDry = BinaryResources.GetDouble(109)
                s.FrictionAngle = BinaryResources.GetDouble(115)
                s.Cohesion = BinaryResources.GetDouble(1685)
                s.ElasticModulus = BinaryResources.GetDouble(1690)
                s.RockQu = BinaryResources.GetDouble(87)
                s.RQD = BinaryResources.GetDouble(195)
            Else
                s.UnitWeightTotal = BinaryResources.GetDouble(663)
                s.UnitWeightDry = BinaryResources.GetDouble(3259)
                s.FrictionAngle = BinaryResources.GetDouble(309)
                s.Cohesion = BinaryResources.GetDouble(1690)
                s.ElasticModulus = BinaryResources.GetDouble(2742)
                s.RockQu = BinaryResources.GetDouble(476)
                s.RQD = BinaryResources.GetDouble(373)
            End If
            s.PoissonRatio = BinaryResources.GetDouble(1)
            s.PoissonRatioUnload = BinaryResources.GetDouble(286)

            ' Determine specific rock type
            Dim lowerResult As String = classification.Description3.ToLower()
            ' The keywords are checked in order on the lowercased description, and the first match
            ' decides RockExactType. Only "cm" also changes RockQu.
            If ContainsKeyword(lowerResult, "ake") Then
                s.RockExactType = 1
            ElseIf ContainsKeyword(lowerResult, "cm") Then
                s.RockExactType = 5
                s.RockQu = s.RockQu * BinaryResources.GetDouble(17)
            ElseIf ContainsKeyword(lowerResult, "rsm") Then
                s.RockExactType = 7
            Else
                s.RockExactType = 0
            End If

            ' This overrides the Model 1 that EstimateSoilProperties set before calling this
            ' routine.
            s.Model = 0
        End Sub

        ''' <summary>
        ''' Handles any classification type without its own estimator, including Unknown. All values
        ''' are fixed and do not depend on N60.
        ''' </summary>
        Private Shared Sub EstimateDefaultProperties(ByRef s As EarthPressure.SoilLayer2, ByVal N60 As Double)

            ' Writes type code 4. SetPYModel still reads the classification type and gives p-y
            ' model 0.
            s.SoilType = 4
            s.UnitWeightTotal = BinaryResources.GetDouble(99)
            s.UnitWeightDry = BinaryResources.GetDouble(1036)
            s.FrictionAngle = BinaryResources.GetDouble(195)
            s.Cohesion = BinaryResources.GetDouble(137)
            s.ElasticModulus = BinaryResources.GetDouble(476)
            s.PoissonRatio = BinaryResources.GetDouble(5)
            s.PoissonRatioUnload = BinaryResources.GetDouble(82)
            s.InterfaceFriction = BinaryResources.GetDouble(3375)
        End Sub

        ''' <summary>
        ''' Only primary clay, sand and silt are adjusted here. Gravel, rock and other types with a
        ''' secondary component are left unchanged.
        ''' </summary>
        Private Shared Sub AdjustForSecondaryComponent(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass)
            ' Adjust strength for mixed soils
            If classification.SoilType = 1 Then

                ' Clay with sand raises the friction angle and scales su and the modulus. Clay
                ' with silt only raises the friction angle.
                If classification.SecondaryType = 0 Then
                    s.FrictionAngle = s.FrictionAngle + BinaryResources.GetDouble(11)
                    s.UndrainedShearStrength = s.UndrainedShearStrength * BinaryResources.GetDouble(247)
                    s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(102)

                ElseIf classification.SecondaryType = 2 Then

                    s.FrictionAngle = s.FrictionAngle + BinaryResources.GetDouble(9)
                End If

            ElseIf (classification.SoilType = 0) Then

                ' Sand adjustments depend on the secondary type: clay, silt or gravel. Each one
                ' shifts the friction angle and may replace cohesion or scale stiffness and unit
                ' weight.
                If (classification.SecondaryType = 1) Then

                    s.FrictionAngle = s.FrictionAngle - BinaryResources.GetDouble(11)
                    ' This uses s.N60, which EstimateSoilProperties set before the estimators ran,
                    ' so the cohesion follows the N60 that was actually used.
                    s.Cohesion = BinaryResources.GetDouble(87) + s.N60 * BinaryResources.GetDouble(60)
                    s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(247)

                ElseIf (classification.SecondaryType = 2) Then

                    s.FrictionAngle = s.FrictionAngle - BinaryResources.GetDouble(11)
                    s.Cohesion = BinaryResources.GetDouble(87)

                ElseIf (classification.SecondaryType = 3) Then

                    s.FrictionAngle = s.FrictionAngle + BinaryResources.GetDouble(11)
                    s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(51)
                    s.UnitWeightTotal = s.UnitWeightTotal + BinaryResources.GetDouble(60)
                    s.UnitWeightDry = s.UnitWeightDry + BinaryResources.GetDouble(60)

                End If

            ElseIf (classification.SoilType = 2) Then

                ' Silt with clay scales cohesion and lowers friction. Silt with sand raises
                ' friction and scales the modulus.
                If (classification.SecondaryType = 1) Then

                    s.Cohesion = s.Cohesion * BinaryResources.GetDouble(83)
                    s.FrictionAngle = s.FrictionAngle - BinaryResources.GetDouble(9)

                ElseIf (classification.SecondaryType = 0) Then

                    s.FrictionAngle = s.FrictionAngle + BinaryResources.GetDouble(9)
                    s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(102)

                End If
            End If

        End Sub

        ''' <summary>
        ''' Applied after the secondary-component adjustment and before the organic adjustment.
        ''' </summary>
        Private Shared Sub AdjustForFill(ByRef s As EarthPressure.SoilLayer2)
            ' Fill has various properties depending on contents
            s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(251)         ' reduced stiffness

            s.FrictionAngle = s.FrictionAngle - BinaryResources.GetDouble(11)

            ' The floor matches the lower friction bound used for clay, so fill cannot push the
            ' angle under it.
            If s.FrictionAngle < BinaryResources.GetDouble(288) Then s.FrictionAngle = BinaryResources.GetDouble(288)
        End Sub

        ''' <summary>
        ''' Each reduction here is followed by its own floor, so repeated adjustments cannot push
        ''' values below those minimums.
        ''' </summary>
        Private Shared Sub AdjustForOrganic(ByRef s As EarthPressure.SoilLayer2)
            ' Organic soil has lower unit weight
            s.UnitWeightTotal = s.UnitWeightTotal - BinaryResources.GetDouble(96)
            s.UnitWeightDry = s.UnitWeightDry - BinaryResources.GetDouble(96)

            ' The floors are applied after the subtraction. A dry weight already below its minimum
            ' is raised to it.
            If s.UnitWeightTotal < BinaryResources.GetDouble(89) Then s.UnitWeightTotal = BinaryResources.GetDouble(89)      ' Min unit weight
            If s.UnitWeightDry < BinaryResources.GetDouble(317) Then s.UnitWeightDry = BinaryResources.GetDouble(317)

            ' Reduce strength parameters
            s.FrictionAngle = s.FrictionAngle - BinaryResources.GetDouble(60)
            ' The friction reduction has a floor of its own, separate from the one used in
            ' AdjustForFill.
            If s.FrictionAngle < BinaryResources.GetDouble(97) Then s.FrictionAngle = BinaryResources.GetDouble(97)

            ' Cohesion and undrained strength are scaled without floors. A zero value stays zero.
            s.Cohesion = s.Cohesion * BinaryResources.GetDouble(17)
            s.UndrainedShearStrength = s.UndrainedShearStrength * BinaryResources.GetDouble(17)

            ' Reduce stiffness for organic soils
            s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(5)

            ' The modulus floor is applied after scaling, so a very low modulus is raised to this
            ' minimum.
            If s.ElasticModulus < BinaryResources.GetDouble(88) Then s.ElasticModulus = BinaryResources.GetDouble(88)
        End Sub

        ''' <summary>
        ''' Only layers whose SoilType is rock are changed. A weathered soil keeps its values.
        ''' </summary>
        Private Shared Sub AdjustForWeathering(ByRef s As EarthPressure.SoilLayer2)
            If s.SoilType = 5 Then         ' ===== ROCK ======

                ' Weathering reduces strength significantly
                s.RockQu = s.RockQu * BinaryResources.GetDouble(5)

                s.ElasticModulus = s.ElasticModulus * BinaryResources.GetDouble(22)

                s.RQD = s.RQD * BinaryResources.GetDouble(17)
            End If
        End Sub

        ''' <summary>
        ''' The choice is made from the classification type, not from s.SoilType. The default
        ''' branch, which wrote 4 into s.SoilType, therefore still gets model 0.
        ''' </summary>
        Private Shared Sub SetPYModel(ByRef s As EarthPressure.SoilLayer2, ByVal classification As SoilClass)
            If classification.SoilType = 0 Then
                s.PYmodel = 0
            ElseIf classification.SoilType = 2 Then
                s.PYmodel = 2
            ElseIf classification.SoilType = 1 Then
                ' Clay at consistency 4 or above gets model 3 with its own e50. Softer clay, and
                ' clay with consistency -1, gets model 6 with the same e50 as the default.
                If classification.Consistency >= 4 Then
                    s.PYmodel = 3
                    s.e50 = BinaryResources.GetDouble(241)
                Else
                    s.PYmodel = 6
                    s.e50 = BinaryResources.GetDouble(456)
                End If
            ElseIf classification.SoilType = 5 Then
                s.PYmodel = 5
            Else
                ' Gravel, Unknown and any other code get model 0, the same as sand.
                s.PYmodel = 0
            End If
        End Sub


        ''' <summary>
        ''' Estimate friction angle from SPT N60 using Kulhawy &amp; Chen
        ''' </summary>
        ''' <param name="bCohesionless"></param>
        ''' <param name="N60s"></param>
        ''' <returns></returns>
        Private Shared Function EstimateFrictionFromSPT_KullhawyChen_2007(ByVal N60s As Double, ByVal bCohesionless As Boolean) As Double
            ' The logarithmic N60 formula floors N60 before taking Log10, so zero or negative
            ' input does not give -Infinity or NaN.
            Dim phi As Double = BinaryResources.GetDouble(2875) + BinaryResources.GetDouble(127) * System.Math.Log10(System.Math.Max(BinaryResources.GetDouble(9), N60s))
            ' The result is clamped to the same band that EstimateSandProperties applies after
            ' calling this function.
            If phi < BinaryResources.GetDouble(367) Then
                phi = BinaryResources.GetDouble(367)
            End If

            If phi > BinaryResources.GetDouble(309) Then
                phi = BinaryResources.GetDouble(309)
            End If
            Return phi
        End Function

        ''' <summary>
        ''' Any code not listed, including 4 from EstimateDefaultProperties, gives "other".
        ''' </summary>
        Private Shared Function GetSoilTypeName(ByVal itype As Integer) As String
            Dim result As String
            Select Case itype
                Case 1
                    result = "Clay"
                Case 2
                    result = "gravel"
                Case 0
                    result = "Sand"
                Case 3
                    result = "silt"
                Case 5
                    result = "rock"
                Case Else
                    result = "other"
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Run soil classification on sample descriptions
        ''' </summary>
        Public Shared Sub RunClassificationTests()

            ' The list includes an empty string, which exercises the early return in ClassifySoil.
            Dim testCases() As String = {
"clay (CH) with sand layers 5%, soft, brown",
"silty sand, weathered, grey ", "clayey silt, cemented, dark",
"mud with organics, very soft", "fill sand, loose, brown", "organic silt, fibrous, dark brown",
"dense gravel with silty matrix", "cemented sand, light grey", "weathered gravelly clay, hard, reddish brown",
"plastic clay, stiff, grey", "organic clay, firm, dark brown", ""}

            ' Each case is only classified and a few fields are read back. Nothing is returned or
            ' printed.
            For Each tc As String In testCases
                Dim result As SoilClass = ClassifySoil(tc)

                Dim typeIndex As Integer = result.SecondaryType
                Dim conName As Integer = result.Plasticity
                Dim cemented As Boolean = result.IsCemented
            Next
        End Sub

        ''' <summary>
        ''' Get human-readable consistency name
        ''' </summary>
        Private Shared Function GetConsistencyName(ByVal value As Integer) As String
            ' -1, the no-keyword result of DetermineConsistency, and any other value outside 0 to
            ' 6 give "-----".
            Select Case value
                Case 0 : Return "very soft"
                Case 1 : Return "soft"
                Case 2 : Return "firm"
                Case 3 : Return "stiff"
                Case 4 : Return "very stiff"
                Case 5 : Return "hard"
                Case 6 : Return "very hard"
                Case Else : Return "-----"
            End Select

        End Function
    End Class
End Module
