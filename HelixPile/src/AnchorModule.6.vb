Partial Module AnchorModule
    Partial Public Class SoilReinforcement
        'Tieback Length
        Shared Function Fstar_Calc(ByRef strip As ReinforcementLists.SteelStrip, ByRef topDepth As Double, ByVal phi As Double, ByRef depth As Double, ByRef uniformity As Double, Optional ByVal inRadians As Boolean = False) As Double

            ' Computes the pull-out factor F* for one strip from its type, the depth below
            ' topDepth, the angle phi and, for type 2, the uniformity value. When inRadians is
            ' False, phi is rescaled by a ratio of two resource constants before use, because
            ' Math.Tan below expects radians. Pass True only if phi is already in radians, or it
            ' is scaled a second time.
            If inRadians = False Then phi = phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Dim fstar As Double
            ' L is the depth measured from topDepth. It alone decides between the shallow branch
            ' (L below minval) and the deep branch, so a negative L also takes the shallow branch.
            Dim L As Double = depth - topDepth

            ' minval is the depth from which F* no longer depends on L. It is scaled by a further
            ' resource factor when the project unit system is above GetInt(0), so L must be in the
            ' project's units.
            Dim minval As Double = BinaryResources.GetDouble(97)
            If CountryLookup.Project3D.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then minval = minval * BinaryResources.GetDouble(448)
            ' Only SteelStripType 0, 1 and 2 are handled. Any other value leaves fstar at its
            ' Double default of 0, and that 0 is returned.
            Select Case strip.SteelStripType
                Case 0
                    ' Type 0: both end values are a resource coefficient times Diameter / St, so
                    ' St must be nonzero. At or beyond minval the deep value is returned directly,
                    ' without the helper.
                    If L < minval Then
                        fstar = BinaryResources.GetDouble(97) * (strip.Rebar.Diameter / strip.St)
                        Dim B_STRIP_85 As Double = BinaryResources.GetDouble(85) * (strip.Rebar.Diameter / strip.St)
                        Dim pct8 As Double = BinaryResources.GetDouble(8)
                        ' Find_VALinBetweenX receives L together with the points (pct8, shallow
                        ' value) and (minval, deep value), and its result becomes F*. Only this
                        ' branch depends on L.
                        fstar = GeometryHelpers.Find_VALinBetweenX(L, pct8, fstar, minval, B_STRIP_85)
                    Else
                        fstar = BinaryResources.GetDouble(85) * (strip.Rebar.Diameter / strip.St)
                    End If
                ' Type 1 ignores depth, phi and uniformity and returns one resource constant.
                Case 1
                    fstar = BinaryResources.GetDouble(22)
                Case 2
                    If L < minval Then
                        ' Type 2 shallow value: a resource constant plus Log10(uniformity), capped
                        ' at GetDouble(11). uniformity must be positive: Log10 gives negative
                        ' infinity for 0 and NaN for a negative value, and Math.Min passes NaN
                        ' through.
                        fstar = System.Math.Min(BinaryResources.GetDouble(51) + System.Math.Log10(uniformity), BinaryResources.GetDouble(11))
                        fstar = System.Math.Min(fstar, BinaryResources.GetDouble(11))
                        Dim tanPHI As Double = System.Math.Tan(phi)
                        Dim pct8 As Double = BinaryResources.GetDouble(8)
                        ' The deep end point is tan(phi), the same value the Else branch returns
                        ' on its own.
                        fstar = GeometryHelpers.Find_VALinBetweenX(L, pct8, fstar, minval, tanPHI)
                    Else
                        fstar = Math.Tan(phi)
                    End If
            End Select

            Return fstar

        End Function
        Shared Function Fstar_CalcWithCalc(ByRef strip As ReinforcementLists.SteelStrip, ByRef topDepth As Double, ByVal phi As Double, ByRef depth As Double, ByRef uniformity As Double, ByVal inRadians As Boolean, ByRef calc As FormulaFormatting.FractionBuilder) As Double

            ' Returns the same F* as the matching Fstar_Calc overload and also appends each
            ' intermediate step to calc. Values written to calc are rounded to GetInt(2) decimals
            ' with Math.Round. The returned fstar, and every value fed into later steps, stay
            ' unrounded. phi follows the same inRadians rule.
            If inRadians = False Then phi = phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Dim fstar As Double
            Dim L As Double = depth - topDepth

            ' L is logged before any branching, so it appears for every strip type, including
            ' types outside 0 to 2.
            calc.Add_TwoParameterSubtract(TextDecoder.Decode("", 58248), "", TextDecoder.Decode("", 58721), TextDecoder.Decode("", 59899), TextDecoder.Decode("", 58721), TextDecoder.Decode("", 62118), Math.Round(L, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57371))

            ' AngleSymbol is only appended to the displayed minval text in the interpolation
            ' lines. It changes with the unit system but never enters a calculation.
            Dim AngleSymbol As String = TextDecoder.Decode("", 58248)
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then AngleSymbol = TextDecoder.Decode("", 57795)

            ' minval must be derived exactly as in Fstar_Calc. Otherwise the two overloads could
            ' choose different branches for the same L.
            Dim minval As Double = BinaryResources.GetDouble(97)
            If CountryLookup.Project3D.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then minval = minval * BinaryResources.GetDouble(448)
            Select Case strip.SteelStripType
                Case 0
                    If L < minval Then
                        ' The shallow and deep coefficients are logged separately before the
                        ' interpolation line, so a report shows both end points handed to
                        ' Find_VALinBetweenX.
                        fstar = BinaryResources.GetDouble(97) * (strip.Rebar.Diameter / strip.St)
                        calc.Add_FractionSimple(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 59407), TextDecoder.Decode("", 60353), TextDecoder.Decode("", 63575), "", "", "", TextDecoder.Decode("", 61831), TextDecoder.Decode("", 63462), "", "", Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63630))

                        Dim B_STRIP_85 As Double = BinaryResources.GetDouble(85) * (strip.Rebar.Diameter / strip.St)
                        calc.Add_FractionSimple(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 61453), TextDecoder.Decode("", 59198), TextDecoder.Decode("", 63575), "", "", "", TextDecoder.Decode("", 61831), TextDecoder.Decode("", 63462), "", "", Math.Round(B_STRIP_85, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63249))

                        Dim pct8 As Double = BinaryResources.GetDouble(8)
                        fstar = GeometryHelpers.Find_VALinBetweenX(L, pct8, fstar, minval, B_STRIP_85)
                        calc.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 60286), TextDecoder.Decode("", 58780), TextDecoder.Decode("", 59407), TextDecoder.Decode("", 57530), TextDecoder.Decode("", 62967), "", Math.Round(minval, BinaryResources.GetInt(2)) & AngleSymbol, "", Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57833))

                    Else
                        fstar = BinaryResources.GetDouble(85) * (strip.Rebar.Diameter / strip.St)
                        calc.Add_FractionSimple(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 60286), TextDecoder.Decode("", 59198), TextDecoder.Decode("", 63575), "", "", "", TextDecoder.Decode("", 61831), TextDecoder.Decode("", 63462), "", "", Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63054))
                    End If
                Case 1
                    fstar = BinaryResources.GetDouble(22)
                    calc.Add_SimpleEqual(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 60286), TextDecoder.Decode("", 60485), TextDecoder.Decode("", 59044))
                Case 2

                    If L < minval Then
                        ' The cap is applied with an explicit comparison instead of Math.Min, so
                        ' the capping line is written only when the cap changes the value. The
                        ' number produced matches Fstar_Calc, including the NaN case, because NaN
                        ' > cap is False.
                        fstar = BinaryResources.GetDouble(51) + System.Math.Log10(uniformity) 'logarithm on base 10.

                        calc.Add_SimpleText(TextDecoder.Decode("", 60110))
                        calc.Add_SimpleEqual(TextDecoder.Decode("", 59840), TextDecoder.Decode("", 60495), Math.Round(uniformity, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61521))

                        calc.Add_ThreeParameterAdd(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 59407), TextDecoder.Decode("", 63536), "", "", TextDecoder.Decode("", 57939), TextDecoder.Decode("", 57802), TextDecoder.Decode("", 60495), "", "", TextDecoder.Decode("", 58878), "", "", Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61732))
                        If fstar > BinaryResources.GetDouble(11) Then
                            fstar = BinaryResources.GetDouble(11)
                            calc.Add_SimpleEqual(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 59407), TextDecoder.Decode("", 60005), TextDecoder.Decode("", 60291))
                        End If
                        ' tan(phi) serves as the deep end point here and is the whole result of
                        ' the Else branch below.
                        Dim tanPHI As Double = System.Math.Tan(phi)
                        calc.Add_SimpleEqual(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 61453), TextDecoder.Decode("", 58343) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57387) & Math.Round(tanPHI, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59090))

                        Dim pct8 As Double = BinaryResources.GetDouble(8)
                        fstar = GeometryHelpers.Find_VALinBetweenX(L, pct8, fstar, minval, tanPHI)
                        calc.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 60286), TextDecoder.Decode("", 58780), TextDecoder.Decode("", 59407), TextDecoder.Decode("", 57530), TextDecoder.Decode("", 62967), "", Math.Round(minval, BinaryResources.GetInt(2)) & AngleSymbol, "", Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57833))
                    Else
                        fstar = Math.Tan(phi)
                        calc.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58297), Math.Round(GeometryHelpers.DEG(phi), BinaryResources.GetInt(2)), TextDecoder.Decode("", 62260))
                        calc.Add_SimpleEqual(TextDecoder.Decode("", 58780), TextDecoder.Decode("", 60286), TextDecoder.Decode("", 58343) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57387) & Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59090))
                    End If

            End Select

            Return fstar

        End Function
        Shared Function Fstar_Calc(ByVal phi As Double, Optional ByVal inRadians As Boolean = False) As Double

            ' A depth-independent variant: GetDouble(11) times tan(phi) divided by GetDouble(43).
            ' The strip, depth and uniformity play no part, and GetDouble(43) must be nonzero.
            If inRadians = False Then phi = phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Return BinaryResources.GetDouble(11) * System.Math.Tan(phi) / BinaryResources.GetDouble(43)

        End Function
        Shared Function Fstar_CalcWithCalc(ByVal phi As Double, ByVal inRadians As Boolean, ByRef calc As FormulaFormatting.FractionBuilder) As Double

            ' Same value as the phi-only Fstar_Calc, with one fraction line appended to calc. Only
            ' the displayed result is rounded.
            If inRadians = False Then phi = phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim fstar As Double = BinaryResources.GetDouble(11) * System.Math.Tan(phi) / BinaryResources.GetDouble(43)
            calc.Add_FractionSimple(TextDecoder.Decode("", 57832), TextDecoder.Decode("", 61147), "", TextDecoder.Decode("", 58305) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60779), "", "", "", TextDecoder.Decode("", 60890), "", "", "", Math.Round(fstar, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59797))

            Return fstar

        End Function
        Public Function CalculateSTR_OneStage_OneSoilReinf(ByRef stage As Integer, ByRef reinf As SoilReinforcement, ByRef section As SummaryTableBuilder.DesignSection, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel) As Double

            ' Capacity of one reinforcement in one stage. PHI comes from reinf.Return_PHI_STR, so
            ' it reflects reinf's Type and Index and the single case in codes, not the instance
            ' this method is called on.
            Dim b_Geo As Double = Return_b_Geo(reinf, section, project)
            Dim PHI As Double = reinf.Return_PHI_STR(section, codes, stage, project)
            Dim ResSTR As Double

            Dim Rf_C As Double
            ' Each reduction factor at or below the threshold GetDouble(8) is replaced by
            ' GetDouble(9); otherwise the stage value is used. The three factors multiply together
            ' as the divisor for types 1 and 2.
            If reinf.ReinforcementForceC(stage) <= BinaryResources.GetDouble(8) Then Rf_C = BinaryResources.GetDouble(9) Else Rf_C = reinf.ReinforcementForceC(stage)
            Dim Rf_D As Double
            If reinf.ReinforcementForceD(stage) <= BinaryResources.GetDouble(8) Then Rf_D = BinaryResources.GetDouble(9) Else Rf_D = reinf.ReinforcementForceD(stage)
            Dim Rf_I As Double
            If reinf.ReinforcementForceI(stage) <= BinaryResources.GetDouble(8) Then Rf_I = BinaryResources.GetDouble(9) Else Rf_I = reinf.ReinforcementForceI(stage)
            Dim CAP_LOSS As Double
            ' CapLoss above the threshold is divided by GetDouble(88) before it serves as a
            ' multiplier. It only affects the result when UseCapacityLoss is set for the stage.
            If reinf.CapLoss(stage) <= BinaryResources.GetDouble(8) Then CAP_LOSS = BinaryResources.GetDouble(9) Else CAP_LOSS = reinf.CapLoss(stage) / BinaryResources.GetDouble(88)

            ' Types other than 0, 1 and 2 leave ResSTR at 0, and capacity loss cannot change that.
            Select Case reinf.Type
                Case 0
                    ' Type 0 capacity is PHI times Fy times the strip area times the project's s
                    ' and t. When corrosion is examined for the stage, the area comes from
                    ' GetAreaWithLoss. The rate passed to it uses the soil corrosion rate and,
                    ' when UseZincProtection is set in the stage's LoadSettings, ZincDesignLife.
                    If section.Walls(BinaryResources.GetInt(1)).Stages(stage).ShearSettings.ExamineCorrosion = True Then

                        Dim zincSettings As ReinforcementParameters = section.Walls(BinaryResources.GetInt(1)).Stages(stage).LoadSettings
                        Dim _zz1 As Double = BinaryResources.GetDouble(8)
                        If zincSettings.UseZincProtection Then _zz1 = zincSettings.ZincDesignLife
                        Dim _CorrosionRate As Double
                        _CorrosionRate = (0 - (BinaryResources.GetInt(1) And (section.Walls(BinaryResources.GetInt(1)).Stages(stage).ShearSettings.ExamineCorrosion = True))) - _zz1 * section.Walls(BinaryResources.GetInt(1)).Stages(stage).ShearSettings.CorrosionRateSoil

                        ' reinf.Index must be a valid index into project.SteelStrips for type 0,
                        ' both here and in Return_b_Geo.
                        Dim tempFinalArea As Double = project.SteelStrips(reinf.Index).GetAreaWithLoss(_CorrosionRate)
                        ResSTR = PHI * project.SteelStrips(reinf.Index).Fy * tempFinalArea * section.ProjectInfo.s * section.ProjectInfo.t
                    Else
                        ResSTR = PHI * project.SteelStrips(reinf.Index).Fy * project.SteelStrips(reinf.Index).GetArea * section.ProjectInfo.s * section.ProjectInfo.t
                    End If
                Case 1
                    ' Types 1 and 2 divide PHI times the connection ULS (type 1) or geotextile LTS
                    ' (type 2) times b_Geo by Rf_C × Rf_D × Rf_I. Example: PHI 0.9, LTS 50, b_Geo
                    ' 1, factors 1.1, 1.2 and 1.0 give 0.9 × 50 / 1.32 = 34.09.
                    ResSTR = PHI * project.Connections(reinf.Index).ULS * b_Geo / (Rf_C * Rf_D * Rf_I)
                Case 2
                    ResSTR = PHI * project.GeoTextiles(reinf.Index).LTS * b_Geo / (Rf_C * Rf_D * Rf_I)
            End Select

            ' Capacity loss is applied last, so it scales every handled type the same way.
            If (reinf.UseCapacityLoss(stage) = True) Then ResSTR = ResSTR * CAP_LOSS
            Return ResSTR

        End Function
        Public Sub CalculateSTR_AllStages_OneSoilReinf(ByRef section As SummaryTableBuilder.DesignSection, reinf As SoilReinforcement, codes As SoilCodeDefaults.SoilCodeSet, ByRef userCode As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim stage As Integer
            Dim stageCodes As SoilCodeDefaults.SoilCodeSet
            Dim found As Boolean
            ' stageCodes is created once. Its case GetInt(1) is overwritten for each stage, so the
            ' per-stage calculation only ever sees the case chosen for that stage.
            stageCodes = New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))
            ' codes is reset before the loop. Keep the order inside the loop: Return_TempUserCode
            ' runs for the stage before ReturnSlopeCodeCase reads codes and userCode.
            codes.ResetCases(BinaryResources.GetInt(1))
            For stage = BinaryResources.GetInt(1) To section.GetNumberOfStages
                section.Return_TempUserCode(stage, userCode, codes)
                stageCodes.Cases(BinaryResources.GetInt(1)) = SlopeStability2.ReturnSlopeCodeCase(stage, codes, userCode, section, section.Supports(BinaryResources.GetInt(1)), found)
                ' reinf is a class instance, so the PultSTR and PallSTR writes reach the caller's
                ' object even though it is passed ByVal. The allowable value is simply set equal
                ' to the ultimate one.
                reinf.PultSTR(stage) = CalculateSTR_OneStage_OneSoilReinf(stage, reinf, section, stageCodes, project)
                reinf.PallSTR(stage) = reinf.PultSTR(stage)
            Next
        End Sub

        Public Sub CalculateSTR_AllStages_AllSoilReinfs(ByRef section As SummaryTableBuilder.DesignSection, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef userCode As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim r, lastIndex As Integer
            lastIndex = section.ControlPoints.Count - BinaryResources.GetInt(0)
            ' Each entry of section.ControlPoints from GetInt(1) to lastIndex is passed as the
            ' reinforcement, with the same codes and userCode shared across all entries.
            For r = BinaryResources.GetInt(1) To lastIndex
                CalculateSTR_AllStages_OneSoilReinf(section, section.ControlPoints(r), codes, userCode, project)
            Next
        End Sub
        ''' <summary>
        ''' Effective width used by types 1 and 2: the smaller of GeoFactor and Spacing, or Spacing
        ''' when that minimum equals GetDouble(8). Continuous types 1 and 2 always use Spacing, and
        ''' other types return 0. Example: GeoFactor 0.8 and Spacing 1.5 give 0.8.
        ''' </summary>
        Public Function Return_b_Geo(ByRef reinf As SoilReinforcement, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Double
            Dim Bo As Double
            Select Case reinf.Type
                Case 0
                    Bo = project.SteelStrips(reinf.Index).Width * section.ProjectInfo.x
                    ' This assignment determines the type 0 result, which follows the same minimum
                    ' rule as discontinuous types 1 and 2.
                    Bo = System.Math.Min(reinf.GeoFactor, reinf.Spacing)
                    If Bo = BinaryResources.GetDouble(8) Then Bo = reinf.Spacing
                Case 1, 2
                    If reinf.IsContinuous = False Then
                        Bo = System.Math.Min(reinf.GeoFactor, reinf.Spacing)
                        If Bo = BinaryResources.GetDouble(8) Then Bo = reinf.Spacing
                    Else
                        Bo = reinf.Spacing
                    End If
            End Select
            Return Bo
        End Function
        ''' <summary>
        ''' Converts units in place. Coordinates, Lfree, Lfix, DesignLoad and Spacing are multiplied
        ''' by U.L; FacingStrength and each CustomCap entry are multiplied by U.PoissonRatio. A
        ''' second call applies the factors again.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            HeadX *= U.L
            HeadZ *= U.L
            FirstPointX *= U.L
            FirstPointZ *= U.L
            EndPointX *= U.L
            EndPointZ *= U.L
            Lfree *= U.L
            Lfix *= U.L
            DesignLoad *= U.L
            Spacing *= U.L
            FacingStrength *= U.PoissonRatio
            Dim q As Integer
            ' q is IsActive's upper bound and also bounds both CustomCap loops, so CustomCap needs
            ' at least that many entries. Any exception in either Try is swallowed, for example
            ' when IsActive is Nothing. Entries not yet reached stay unscaled, while the fields
            ' above remain converted.
            Try
                q = IsActive.GetUpperBound(BinaryResources.GetInt(1))
                For a As Integer = BinaryResources.GetInt(1) To q
                    CustomCap(a) *= U.PoissonRatio
                Next
            Catch
            End Try
            ' With DoRound False the converted values keep full precision. Otherwise lengths are
            ' rounded to U.h decimals and CustomCap to U.rF decimals.
            If DoRound = False Then Exit Sub
            HeadX = System.Math.Round(HeadX, U.h)
            HeadZ = System.Math.Round(HeadZ, U.h)
            FirstPointX = System.Math.Round(FirstPointX, U.h)
            FirstPointZ = System.Math.Round(FirstPointZ, U.h)
            EndPointX = System.Math.Round(EndPointX, U.h)
            EndPointZ = System.Math.Round(EndPointZ, U.h)
            Lfree = System.Math.Round(Lfree, U.h)
            Lfix = System.Math.Round(Lfix, U.h)
            DesignLoad = System.Math.Round(DesignLoad, U.h)
            Spacing = System.Math.Round(Spacing, U.h)
            Try
                For a As Integer = BinaryResources.GetInt(1) To q
                    CustomCap(a) = System.Math.Round(CustomCap(a), U.rF)
                Next
            Catch
            End Try
        End Sub
#Region "Supported Functions"
        ''' <summary>
        ''' Resistance factor for this instance's Type and Index in a stage. With UseSoilReinf_FS
        ''' set, it comes from the single case in codes, chosen by strip or grid for type 0 and by
        ''' the stage's EQ_Use flag for static or Eq values. Otherwise type 0 uses the stage's
        ''' ReturnTiebackSTRfactor and types 1 and 2 the stage's ez. Any other Type returns
        ''' GetDouble(9).
        ''' </summary>
        Public Function Return_PHI_STR(ByRef section As SummaryTableBuilder.DesignSection, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef stage As Integer, ByRef project As CountryLookup.ProjectModel) As Double
            Dim ResPhi As Double = BinaryResources.GetDouble(9)
            If codes.Cases(BinaryResources.GetInt(1)).UseSoilReinf_FS = True Then
                Select Case Type
                    Case 0
                        If project.SteelStrips(Index).Is_SteelGrid() = False Then
                            If section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_Use = False Then
                                ResPhi = codes.Cases(BinaryResources.GetInt(1)).FS_SteelStrip_Static
                            Else
                                ResPhi = codes.Cases(BinaryResources.GetInt(1)).FS_SteelStrip_Eq
                            End If
                        Else
                            If section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_Use = False Then
                                ResPhi = codes.Cases(BinaryResources.GetInt(1)).FS_SteelGrid_Static
                            Else
                                ResPhi = codes.Cases(BinaryResources.GetInt(1)).FS_SteelGrid_Eq
                            End If
                        End If
                    Case 1, 2
                        If section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_Use = False Then
                            ResPhi = codes.Cases(BinaryResources.GetInt(1)).FS_Geosynthetics_Static
                        Else
                            ResPhi = codes.Cases(BinaryResources.GetInt(1)).FS_Geosynthetics_Eq
                        End If
                End Select
            Else
                Select Case Type
                    Case 0
                        ResPhi = SteelCodes.CodeRecords(section.MySupportSteelCodeULT).Yield
                        ResPhi = section.Walls(BinaryResources.GetInt(1)).Stages(stage).ReturnTiebackSTRfactor(IsPermanent, SteelCodes.CodeRecords(section.SteelCodeIndex), BinaryResources.GetInt(0), project.SteelStrips(Index).Fy, section.ProjectInfo)
                    Case 1, 2
                        ResPhi = section.Walls(BinaryResources.GetInt(1)).Stages(stage).ez
                End Select
            End If
            Return ResPhi
        End Function

#End Region
    End Class
#Region "BaseClass"
    Partial Public Class ReinforcementParameters
        Public Mode As Integer = BinaryResources.GetInt(1)
        Public Const ModeDefault As Integer = 0
        Public Const nri As Integer = 1
        Public nDIV As Double = BinaryResources.GetDouble(85)
        Public DesignLoad As Double = BinaryResources.GetDouble(9)
        Public Area As Double = BinaryResources.GetDouble(11)
        Public IsPermanent As Boolean
        Public IncludeCohesion As Boolean
        Public AdhesionF As Double = BinaryResources.GetDouble(8)
        Public Cohesion As Double = BinaryResources.GetDouble(11)
        Public CustomCap As Double
        Public CapLoss As Double
        Public ReductionFactorI As Double = BinaryResources.GetDouble(52)
        Public ReductionFactorC As Double = BinaryResources.GetDouble(52)
        Public ReductionFactorD As Double = BinaryResources.GetDouble(475)
        Public UseCapacityLoss As Boolean
        Public UseCustomCap As Boolean
        Public GeosyntheticFactorOfSafety As Double = BinaryResources.GetDouble(11)
        Public UseForceFromSimplifiedAnalysis As Boolean
        ''' <summary>
        ''' UseZincProtection and ZincDesignLife are read from a stage's LoadSettings when capacity
        ''' is calculated; the design life only counts when the flag is set.
        ''' </summary>
        Public UseZincProtection As Boolean
        Public ZincDesignLife As Double = BinaryResources.GetDouble(487)
        'OPTIONS
        Public STIFFNESS_PRESS_OPTION As Integer = BinaryResources.GetInt(1)
        Public Const ModeSimple As Integer = 0
        Public Const STIFFNESS_PRESS_NRI As Integer = 1
        ''' <summary>
        ''' Returns an independent copy: every field declared in this part is copied, and all are
        ''' value types, so editing the copy leaves the source unchanged. A new field must be added
        ''' here and to WriteToXML and ReadXML, or it falls back to its default on copy and load.
        ''' </summary>
        Public Function Clone() As ReinforcementParameters
            Dim aa As New ReinforcementParameters
            With aa
                .Mode = Mode
                .nDIV = nDIV
                .DesignLoad = DesignLoad
                .Area = Area
                .IsPermanent = IsPermanent
                .IncludeCohesion = IncludeCohesion
                .AdhesionF = AdhesionF
                .Cohesion = Cohesion
                .CustomCap = CustomCap
                .CapLoss = CapLoss
                .ReductionFactorI = ReductionFactorI
                .ReductionFactorC = ReductionFactorC
                .ReductionFactorD = ReductionFactorD
                .UseCapacityLoss = UseCapacityLoss
                .UseCustomCap = UseCustomCap
                .GeosyntheticFactorOfSafety = GeosyntheticFactorOfSafety
                .UseForceFromSimplifiedAnalysis = UseForceFromSimplifiedAnalysis
                .UseZincProtection = UseZincProtection
                .ZincDesignLife = ZincDesignLife

                .STIFFNESS_PRESS_OPTION = STIFFNESS_PRESS_OPTION
            End With
            Return aa
        End Function
    End Class
#End Region

End Module
