Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer
        ''' <summary>
        ''' Fills the three shaft-resistance arrays of stressPoint for every index from 0 to the
        ''' upper bound of Z, writing the matching formula text to report first. Because stressPoint
        ''' is ByRef, the caller's c, fr and q arrays can also change. Steps run in a fixed order:
        ''' report text, then the per-point loop, then zeroing inside the free length, then an
        ''' optional cap, so each later step overrides the earlier ones.
        ''' </summary>
        Public Sub SetStressPointDesignShearNH(ByRef Index As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef SaveStressProfileV2 As Boolean, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef OE As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef StepKeeper As String, ByRef Anchor As MOD_Helical.Helical_Anchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef Dpile As MOD_Helical.Helical_Pile)
            Dim DFRMultiplier, FrictionFactor, InitialZets As Double
            Dim CovA, CovB, TanDFr, TanDFrTanWFr, OneDimStressPtDistancefromStart, SurfaceY As Double
            Dim IsSteel As Boolean
            ' InitialZets depends on the unit system. UnitSystem 1 takes a resource constant.
            ' Other systems take Offset, and the system equal to resource int 16 scales Offset by
            ' a second constant. It is read only in the soil-bond branch, where it multiplies
            ' Bond.
            If designSection.ProjectInfo.UnitSystem = 1 Then
                InitialZets = BinaryResources.GetDouble(235)
            Else
                InitialZets = designSection.ProjectInfo.Offset
                If designSection.ProjectInfo.UnitSystem = BinaryResources.GetInt(16) Then
                    InitialZets = designSection.ProjectInfo.Offset * BinaryResources.GetDouble(236)
                End If
            End If
            ' FrictionFactor is capped at resource value 9 by Math.Min, so it can only equal or
            ' fall below that value. A note is added to StepKeeper only when it ends up below.
            FrictionFactor = OE.Return_Friction_Factor
            FrictionFactor = Math.Min(FrictionFactor, BinaryResources.GetDouble(9))
            If FrictionFactor <> BinaryResources.GetDouble(9) Then
                StepKeeper = StepKeeper & TextDecoder.Decode("", 58976) & Math.Round(FrictionFactor, 2) & TextDecoder.Decode("", 62967)
            End If
            ' Every per-point loop runs to loa, so X, SVeff, SHeff, c, fr, SL and D_Shaft must
            ' each have at least loa + 1 entries.
            Dim loa As Integer = stressPoint.Z.GetUpperBound(0)
            Dim AlphaArr(loa) As Double
            ' Dpile.Angle is scaled by the ratio of resources 10 and 90 and then used directly in
            ' Cos and Sin. The report line before the formulas multiplies by the inverse ratio, so
            ' it prints Angle again, rounded to 3 digits.
            Dim VerticalWallFr = Dpile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' These three factors start at resource value 9 and change only through the two
            ' options below. They enter only tf_shaft, never tf_cylinder.
            Dim CohFA = BinaryResources.GetDouble(9)
            Dim FrFA = BinaryResources.GetDouble(9)
            Dim CohMult = BinaryResources.GetDouble(9)
            report.Add_SimpleText(TextDecoder.Decode("", 60036) & CStr(Index))
            ' With extra shaft multipliers on, CohMult and FrFA take the settings' values, and
            ' IsSteel makes the report write three-factor products instead of two-factor ones.
            If OE.Use_AdditionalMultipliersOnShaft Then
                CohMult = OE.MULT_Shaft_Cohesion
                FrFA = OE.MULT_Shaft_Friction
                report.Add_SimpleText(TextDecoder.Decode("", 62182))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61014), TextDecoder.Decode("", 58694), Math.Round(CohMult, 2), TextDecoder.Decode("", 59529))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61014), TextDecoder.Decode("", 60005) & GeometryHelpers.ConfigTextTwo, Math.Round(CohMult, 2), TextDecoder.Decode("", 58439))
                IsSteel = True
            End If
            ' The disturbance factor is floored at resource value 8 with Math.Max. It then scales
            ' only the cohesion term of tf_shaft.
            If OE.UseShaftDisturbanceFactor Then
                CohFA = Math.Max(OE.ShaftDistrurbanceFactor, BinaryResources.GetDouble(8))
                report.Add_SimpleText(TextDecoder.Decode("", 62848))
                report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60639), Math.Round(CohFA, 2), TextDecoder.Decode("", 58968))
            End If
            ' This Select and the Adhesion_Mode Select below only add text to report. The actual
            ' method choice applies later, in the per-point loop.
            Select Case OE.Shaft_Friction_Method
                Case 0
                    report.Add_SimpleText(TextDecoder.Decode("", 61838))
                    report.Add_TwoParameterSubtract(TextDecoder.Decode("", 60961), TextDecoder.Decode("", 58085), TextDecoder.Decode("", 61558), "", TextDecoder.Decode("", 60618) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62967), "", TextDecoder.Decode("", 57345), "")
                Case 1
                    report.Add_SimpleText(TextDecoder.Decode("", 60332))
                    report.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 60961), TextDecoder.Decode("", 58085), TextDecoder.Decode("", 59295), "", TextDecoder.Decode("", 63673), "", TextDecoder.Decode("", 63228) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 63120), TextDecoder.Decode("", 62109))
                Case BinaryResources.GetInt(20)
                    report.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 60961), TextDecoder.Decode("", 58085), TextDecoder.Decode("", 60839) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62760), "", TextDecoder.Decode("", 63673), "", TextDecoder.Decode("", 57897) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 63120), TextDecoder.Decode("", 62109))
            End Select
            report.Add_SimpleText(TextDecoder.Decode("", 62158))
            Select Case OE.MyTB.Adhesion_Mode
                Case 0
                    report.Add_SimpleText(TextDecoder.Decode("", 62918))
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60334), Math.Round(OE.MyTB.AdhesionAtLimit1, 2), TextDecoder.Decode("", 57379) & Math.Round(OE.MyTB.Clim1, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Grade)
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59406), Math.Round(OE.MyTB.AdhesionAtLimit2, 2), TextDecoder.Decode("", 63708) & Math.Round(OE.MyTB.Clim2, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Grade)
                    report.Add_SimpleText(TextDecoder.Decode("", 58324))
                Case 1
                    report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59941), Math.Round(OE.MyTB.Cmult, 2), TextDecoder.Decode("", 57863))
                Case 2
                    ' CmultM is used only for display. UnitSystem 3 swaps in a second constant.
                    ' Higher systems rescale that constant by the SectionModulus of
                    ' MaterialTable(1) over the entry for the current system, rounded to one more
                    ' digit than RoundingDigits.
                    Dim CmultM As Double = BinaryResources.GetDouble(974)
                    If CountryLookup.GeneralInfo().UnitSystem = 3 Then CmultM = BinaryResources.GetDouble(2733)
                    If CountryLookup.GeneralInfo().UnitSystem > 3 Then CmultM = Math.Round(BinaryResources.GetDouble(2733) * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).SectionModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1)
                    report.Add_SimpleText(TextDecoder.Decode("", 62834))
                    report.Add_TwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59609), CStr(CmultM) & CountryLookup.GeneralInfo().Grade, "", TextDecoder.Decode("", 61429), TextDecoder.Decode("", 62358), TextDecoder.Decode("", 61793), TextDecoder.Decode("", 62109))
                    report.Add_SimpleText(TextDecoder.Decode("", 60785))
                Case 3
                    report.Add_SimpleText(TextDecoder.Decode("", 60213))
                Case 4
                    report.Add_SimpleText(TextDecoder.Decode("", 61234))
                Case 12
                    report.Add_SimpleText(TextDecoder.Decode("", 63317))
                Case 5
                    report.Add_SimpleText(TextDecoder.Decode("", 58603))
                Case 8
                    report.Add_SimpleText(TextDecoder.Decode("", 62838))
                Case 10
                    report.Add_SimpleText(TextDecoder.Decode("", 61523))
                Case 6
                    report.Add_SimpleText(TextDecoder.Decode("", 61870))
                Case 7
                    report.Add_SimpleText(TextDecoder.Decode("", 59951))
                Case 9
                    report.Add_FractionTwoByOne(TextDecoder.Decode("", 61071) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62109), TextDecoder.Decode("", 61490), TextDecoder.Decode("", 61558), "", TextDecoder.Decode("", 57697), TextDecoder.Decode("", 62358), TextDecoder.Decode("", 60725), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59288), TextDecoder.Decode("", 60725), TextDecoder.Decode("", 59985), TextDecoder.Decode("", 62109))
                    report.Add_SimpleText(TextDecoder.Decode("", 61208))
                Case 11
                    report.Add_SimpleText(TextDecoder.Decode("", 60542))
                Case 13
                    report.Add_SimpleText(TextDecoder.Decode("", 59871))
            End Select
            report.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(VerticalWallFr * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3), TextDecoder.Decode("", 62999))
            report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61604), TextDecoder.Decode("", 62234), TextDecoder.Decode("", 58085), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59379), TextDecoder.Decode("", 57668), TextDecoder.Decode("", 62109))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59379), TextDecoder.Decode("", 60064), TextDecoder.Decode("", 60707))
            report.Add_ThreeParameterAdd(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57505), TextDecoder.Decode("", 60429) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 62366) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59379), "", TextDecoder.Decode("", 63251), TextDecoder.Decode("", 57568) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 62366) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61604), "", TextDecoder.Decode("", 63251), TextDecoder.Decode("", 62274) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61604), "", TextDecoder.Decode("", 57936), TextDecoder.Decode("", 62109))
            report.Add_SimpleText(TextDecoder.Decode("", 61936))
            ' IsSteel is True only when the additional shaft multipliers are on, and then both
            ' terms print the extra factor.
            If IsSteel Then
                report.Add_ThreeParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60922) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61014), TextDecoder.Decode("", 60005) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57505), TextDecoder.Decode("", 62617) & GeometryHelpers.ConfigTextTen & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62993) & TextDecoder.Decode("", 62967), "", TextDecoder.Decode("", 60041), TextDecoder.Decode("", 62109))
                report.Add_ThreeParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60368), TextDecoder.Decode("", 61014), TextDecoder.Decode("", 58694), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62855), TextDecoder.Decode("", 62250), "", TextDecoder.Decode("", 60272), TextDecoder.Decode("", 62109))
            Else
                report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60922) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57505), TextDecoder.Decode("", 62617) & GeometryHelpers.ConfigTextTen & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62993) & TextDecoder.Decode("", 62967), "", TextDecoder.Decode("", 60041), TextDecoder.Decode("", 62109))
                report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60368), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62855), TextDecoder.Decode("", 62250), "", TextDecoder.Decode("", 60272), TextDecoder.Decode("", 62109))
            End If
            report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63565), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60922) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 60368), TextDecoder.Decode("", 61457), TextDecoder.Decode("", 62109))
            ' Helical piles get an extra block of formula text. The calculation below does not
            ' depend on IsHelical.
            If Dpile.IsHelical Then
                report.Add_SimpleText(TextDecoder.Decode("", 60158))
                report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57793) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57505), TextDecoder.Decode("", 62617) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62967), "", TextDecoder.Decode("", 60041), TextDecoder.Decode("", 62109))
                report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 62966), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62855), TextDecoder.Decode("", 62250), "", TextDecoder.Decode("", 60272), TextDecoder.Decode("", 62109))
                report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63565), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57793) & GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 62966), TextDecoder.Decode("", 59898), TextDecoder.Decode("", 62109))
            End If
            ' The loop scans points in index order and stops at the first one whose Z is at or
            ' below the surface Y at its X, taking that point's distance from start. If no point
            ' qualifies, the distance keeps its default of 0.
            For i1 = 0 To loa
                SurfaceY = SurfaceCalculations.Y_SurfaceGeneral(Index, stressPoint.X(i1), designSection)
                If stressPoint.Z(i1) <= SurfaceY Then
                    OneDimStressPtDistancefromStart = PileAnalysisModule4.StressPointDistanceFromStart(i1, stressPoint)
                    Exit For
                End If
            Next
            ' The distance becomes the length left below that point. For example, GetLength = 20
            ' with a first point below the surface at 5 gives 15. Every point then uses this same
            ' value in LayerIDist.
            OneDimStressPtDistancefromStart = Dpile.GetLength - OneDimStressPtDistancefromStart
            For i = 0 To loa
                ' AlphaArr combines the absolute SVeff and SHeff parts resolved by the wall angle,
                ' plus the absolute SHeff alone, each divided by resource value 11. Both friction
                ' terms are multiplied by this value.
                AlphaArr(i) = (Math.Abs(stressPoint.SVeff(i) * Math.Cos(VerticalWallFr)) + Math.Abs(stressPoint.SHeff(i) * Math.Sin(VerticalWallFr))) / BinaryResources.GetDouble(11) + Math.Abs(stressPoint.SHeff(i)) / BinaryResources.GetDouble(11)
                ' CovA and CovB are reset for each point, so adhesion and cover overrides from one
                ' point do not carry over to the next.
                CovA = BinaryResources.GetDouble(9)
                CovB = BinaryResources.GetDouble(9)
                Dim NewI As Integer
                Dim Layer1 As Integer
                Dim StressIDist, LayerIDist As Double
                Dim CoreMod As Boolean
                StressIDist = PileAnalysisModule4.StressPointDistanceFromStart(i, stressPoint)
                ' Li is searched from the start. The first entry whose isWithIn accepts the
                ' distance gives NewI, converted to a zero-based index.
                For Nl = 1 To Dpile.Li.Count
                    If Dpile.Li.Item(Nl - 1).isWithIn(StressIDist) Then
                        NewI = Nl - 1
                        Exit For
                    End If
                Next
                ' The numerator is the same for every point, and only D_Shaft(i) times Span
                ' changes. A zero product makes the Double result infinite rather than raising an
                ' error.
                LayerIDist = OneDimStressPtDistancefromStart / (stressPoint.D_Shaft(i) * designSection.ProjectInfo.Span)
                ' The section property fetched late-bound by CallByName maps 0 to Layer1 = 3, 1 to
                ' 0, and 3 to resource int 20. Any other value leaves Layer1 unchanged. The same
                ' property picks the DFRMultiplier branch below.
                If CallByName(CountryLookup.NonHelicalSections(Dpile.Li.Item(NewI).NonHelicalIndex), TextDecoder.Decode("", 58177), CallType.Get) = 0 Then
                    Layer1 = 3
                ElseIf CallByName(CountryLookup.NonHelicalSections(Dpile.Li.Item(NewI).NonHelicalIndex), TextDecoder.Decode("", 58177), CallType.Get) = 1 Then
                    Layer1 = 0
                ElseIf CallByName(CountryLookup.NonHelicalSections(Dpile.Li.Item(NewI).NonHelicalIndex), TextDecoder.Decode("", 58177), CallType.Get) = 3 Then
                    Layer1 = BinaryResources.GetInt(20)
                End If
                Dim ExpOut As Boolean = False
                ' Adhesion is computed only when c(i) exceeds resource value 8 or the soil type
                ' equals resource int 15. Otherwise CovA keeps its reset value.
                If stressPoint.c(i) > BinaryResources.GetDouble(8) Or stressPoint.SL(i).SoilType = BinaryResources.GetInt(15) Then
                    CovA = Calculations.Tieback.TB_AdhesionTB(OE.MyTB, stressPoint.c(i), Layer1, LayerIDist, stressPoint.SL(i), StressIDist, stressPoint.SVeff(i), Dpile.PileInstallMethod, ExpOut)
                    ' When TB_AdhesionTB sets ExpOut, c takes RockQu and fr drops to resource
                    ' value 8. This happens before the tangents are taken, so both resistances use
                    ' the new values.
                    If ExpOut Then
                        stressPoint.c(i) = stressPoint.SL(i).RockQu
                        stressPoint.fr(i) = BinaryResources.GetDouble(8)
                    End If
                End If
                ' CoreMod is considered only for install methods 1, 2 or resource int 16, on soil
                ' type resource int 16. DrilledPile_MethodSideRock 1 or 2 always sets it. Method 5
                ' sets it only for RockExactType 1 with RockQt, RockQu and REC all above resource
                ' value 8.
                If (Dpile.PileInstallMethod = 2 Or Dpile.PileInstallMethod = 1 Or Dpile.PileInstallMethod = BinaryResources.GetInt(16)) AndAlso stressPoint.SL(i).SoilType = BinaryResources.GetInt(16) Then
                    Select Case OE.DrilledPile_MethodSideRock
                        Case 1, 2
                            CoreMod = True
                        Case 5
                            If stressPoint.SL(i).RockExactType = 1 AndAlso (stressPoint.SL(i).RockQt > BinaryResources.GetDouble(8) And stressPoint.SL(i).RockQu > BinaryResources.GetDouble(8) And stressPoint.SL(i).REC > BinaryResources.GetDouble(8)) Then
                                CoreMod = True
                            End If
                    End Select
                End If
                ' For property 0, CovA is scaled by DrilledPile_SteelADH first. CoreMod then
                ' overwrites both CovA and CovB, so the core override wins over that scaling.
                If CallByName(CountryLookup.NonHelicalSections(Dpile.Li.Item(NewI).NonHelicalIndex), TextDecoder.Decode("", 58177), CallType.Get) = 0 Then
                    DFRMultiplier = OE.DFRP / BinaryResources.GetDouble(88)
                    If OE.MyTB.Adhesion_Mode = BinaryResources.GetInt(15) Or OE.MyTB.Adhesion_Mode = BinaryResources.GetInt(23) Then
                        CovA = CovA * OE.DrilledPile_SteelADH
                    End If
                    If CoreMod Then
                        CovB = BinaryResources.GetDouble(8)
                        CovA = BinaryResources.GetDouble(8)
                    End If
                ElseIf CallByName(CountryLookup.NonHelicalSections(Dpile.Li.Item(NewI).NonHelicalIndex), TextDecoder.Decode("", 58177), CallType.Get) = 1 Then
                    DFRMultiplier = OE.DFRC / BinaryResources.GetDouble(88)
                    If CoreMod Then
                        CovB = BinaryResources.GetDouble(8)
                        CovA = BinaryResources.GetDouble(9)
                    End If
                    If OE.UseSoilBonds Then
                        CovB = BinaryResources.GetDouble(8)
                        CovA = BinaryResources.GetDouble(9)
                        stressPoint.c(i) = Math.Max(stressPoint.SL(i).Bond * InitialZets, BinaryResources.GetDouble(8))
                    End If
                ElseIf CallByName(CountryLookup.NonHelicalSections(Dpile.Li.Item(NewI).NonHelicalIndex), TextDecoder.Decode("", 58177), CallType.Get) = 3 Then
                    DFRMultiplier = OE.DFRC / BinaryResources.GetDouble(88)
                End If
                ' TanDFr uses fr with the same scaling as the wall angle. TanDFrTanWFr multiplies
                ' that angle by DFRMultiplier before the tangent, so it carries the reduced
                ' interface angle that appears only in tf_shaft.
                TanDFr = Math.Tan(stressPoint.fr(i) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                TanDFrTanWFr = Math.Tan(stressPoint.fr(i) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * DFRMultiplier)
                ' For method resource int 15, layers with a positive friction angle that are
                ' neither soil type resource int 16 nor 15 get both tangents replaced by resource
                ' value 9. For method resource int 18 this happens only when SPTindex >= 0 and the
                ' soil type is 0, 2 or 3. Other methods keep the computed tangents.
                Select Case OE.Shaft_Friction_Method
                    Case BinaryResources.GetInt(15)
                        If stressPoint.SL(i).FrictionAngle > BinaryResources.GetDouble(8) And Not (stressPoint.SL(i).SoilType = BinaryResources.GetInt(16)) And Not (stressPoint.SL(i).SoilType = BinaryResources.GetInt(15)) And Not (stressPoint.SL(i).SoilType = BinaryResources.GetInt(16)) Then
                            TanDFr = BinaryResources.GetDouble(9)
                            TanDFrTanWFr = BinaryResources.GetDouble(9)
                        End If
                    Case BinaryResources.GetInt(18)
                        If designSection.SPTindex >= 0 Then
                            If stressPoint.SL(i).FrictionAngle > BinaryResources.GetDouble(8) Then
                                If stressPoint.SL(i).SoilType = 0 Or stressPoint.SL(i).SoilType = 3 Or stressPoint.SL(i).SoilType = 2 Then
                                    TanDFr = BinaryResources.GetDouble(9)
                                    TanDFrTanWFr = BinaryResources.GetDouble(9)
                                End If
                            End If
                        End If
                End Select
                ' tf_cylinder uses the plain tangent and no multipliers. tf_shaft adds
                ' FrictionFactor, CovB and FrFA on the friction term, and CohFA and CohMult on the
                ' cohesion term. For example, AlphaArr = 100, reduced tangent 0.5, FrictionFactor
                ' 0.8 and other factors 1, with c = 10 and CovA = 0.5, give 40 + 5 = 45.
                stressPoint.tf_cylinder(i) = AlphaArr(i) * TanDFr + stressPoint.c(i) * CovA
                stressPoint.tf_shaft(i) = FrictionFactor * CovB * FrFA * AlphaArr(i) * TanDFrTanWFr + stressPoint.c(i) * CovA * CohFA * CohMult
                ' The copy is zeroed in the free length like tf_shaft, but the mode 1 cap below
                ' skips it. So it differs from tf_shaft only where that cap applies.
                stressPoint.tf_shaftForTorque(i) = stressPoint.tf_shaft(i)
            Next
            ' This runs after all resistances are computed, so points closer to the pile start
            ' than Lfree end with q and all three resistances at resource value 8, whatever the
            ' loop produced. The distance here comes from StressPointDistanceFromPileStart, not
            ' from the function used in the loop.
            For iii = 0 To loa
                If PileAnalysisModule4.StressPointDistanceFromPileStart(Dpile, stressPoint, iii) < Dpile.Lfree Then
                    stressPoint.q(iii) = BinaryResources.GetDouble(8)
                    stressPoint.tf_shaft(iii) = BinaryResources.GetDouble(8)
                    stressPoint.tf_shaftForTorque(iii) = BinaryResources.GetDouble(8)
                    stressPoint.tf_cylinder(iii) = BinaryResources.GetDouble(8)
                    stressPoint.q(iii) = BinaryResources.GetDouble(8)
                End If
            Next
            ' Mode 1 caps tf_shaft and tf_cylinder at the FHWA 1999 sand maximum for every point
            ' whose soil type is not resource int 16. Any other mode leaves the values uncapped.
            Select Case OE.LimitShaftResistanceMode
                Case 1
                    Dim Qs_max As Double = PileCapacityMethods.PileCapacity.FHWA_1999_qsMaxSands(CountryLookup.GeneralInfo())
                    ' This loop is bounded by tf_shaft rather than loa, so SL needs at least as
                    ' many entries as tf_shaft.
                    For i = 0 To stressPoint.tf_shaft.GetUpperBound(0)
                        If Not stressPoint.SL(i).SoilType = BinaryResources.GetInt(16) Then
                            stressPoint.tf_shaft(i) = Math.Min(stressPoint.tf_shaft(i), Qs_max)
                            stressPoint.tf_cylinder(i) = Math.Min(stressPoint.tf_cylinder(i), Qs_max)
                        End If
                    Next
            End Select
        End Sub
    End Class
End Module
