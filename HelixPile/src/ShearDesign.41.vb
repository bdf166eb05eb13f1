Option Strict Off

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Computes col.Area × factor 828 and reports it as one equation. The unit text is
        ''' assembled from a String array whose upper bound is IndexSixteen − 1. Five slots are
        ''' filled at resource-chosen positions, and String.Concat treats unfilled (Nothing) slots
        ''' as empty. The slot order, not the assignment order, fixes the text order.
        ''' </summary>
        Public Function ACI_Column_MaximumReinforcement(ByRef col As SectionModule.ConcreteSection, ByRef A As FormulaFormatting.FractionBuilder, ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Amax = col.Area * BinaryResources.GetDouble(828)
            Dim text(BinaryResources.GetInt(IndexSixteen) - 1) As String
            text(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59350)
            text(BinaryResources.GetInt(0)) = CStr(Math.Round(Amax, unit.Precision + BinaryResources.GetInt(0)))
            text(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61388)
            text(BinaryResources.GetInt(2)) = unit.Texture
            text(BinaryResources.GetInt(IndexFifteen)) = TextDecoder.Decode("", 61061)
            A.Add_SimpleEqual(TextDecoder.Decode("", 61866), TextDecoder.Decode("", 62394), TextDecoder.Decode("", 60098), String.Concat(text))

            Return Amax
        End Function
        ''' <summary>
        ''' Same construction as the maximum, with factor 241 and its own label strings.
        ''' </summary>
        Public Function ACI_Column_MinimumReinforcement(ByRef col As SectionModule.ConcreteSection, ByRef A As FormulaFormatting.FractionBuilder, ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Amin = col.Area * BinaryResources.GetDouble(241)
            Dim text(BinaryResources.GetInt(IndexSixteen) - 1) As String
            text(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63325)
            text(BinaryResources.GetInt(0)) = CStr(Math.Round(Amin, unit.Precision + BinaryResources.GetInt(0)))
            text(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57652)
            text(BinaryResources.GetInt(2)) = unit.Texture
            text(BinaryResources.GetInt(IndexFifteen)) = TextDecoder.Decode("", 63319)
            A.Add_SimpleEqual(TextDecoder.Decode("", 57996), TextDecoder.Decode("", 62150), TextDecoder.Decode("", 58637), String.Concat(text))

            Return Amin
        End Function
        ''' <summary>
        ''' Returns a maximum tensile bar spacing. Max_Spacing is DepthDivisor × BarDiam / factor
        ''' 43. Max_Spacing2 is ConcreteCover minus TenBar.Diameter / DepthDivisor, floored at the
        ''' resource-8 value. The spacing is factor 898 / Max_Spacing − factor 101 × Max_Spacing2,
        ''' raised to at least factor 1880 / Max_Spacing.
        ''' </summary>
        Public Function ACI_MaxTensileBarSpacing(ByRef BarDiam As Double, ByRef ConcreteCover As Double, ByRef TenBar As SlabDesign.Rebar, ByRef A As FormulaFormatting.FractionBuilder, ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Max_Spacing = BinaryResources.GetDouble(DepthDivisor) * BarDiam / BinaryResources.GetDouble(43)
            Dim Max_Spacing2 = System.Math.Max(ConcreteCover - TenBar.Diameter / BinaryResources.GetDouble(DepthDivisor), BinaryResources.GetDouble(8))

            ' Here the conversion runs only when UnitSystem is greater than resource 0, not merely
            ' different from it. VB member names are case-insensitive, so .d and .D read the same
            ' MaterialTable field.
            If unit.UnitSystem > BinaryResources.GetInt(0) Then
                Max_Spacing *= UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d
                Max_Spacing2 *= UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D
            End If

            Dim Max_Spacing3 = BinaryResources.GetDouble(898) / Max_Spacing - BinaryResources.GetDouble(101) * Max_Spacing2
            A.Add_TwoParameterFractionMergeOneParameter(TextDecoder.Decode("", 58773), "", TextDecoder.Decode("", 59109), "", TextDecoder.Decode("", 58310), TextDecoder.Decode("", 63009), TextDecoder.Decode("", 63096), TextDecoder.Decode("", 57447), TextDecoder.Decode("", 58918), Math.Round(Max_Spacing3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63136), TextDecoder.Decode("", 60521))
            ' The lower bound applies after the first report line, so that line can show a smaller
            ' value than the one returned.
            Max_Spacing3 = System.Math.Max(Max_Spacing3, BinaryResources.GetDouble(1880) / Max_Spacing)

            A.Add_TwoParameterFraction(TextDecoder.Decode("", 58868), "", TextDecoder.Decode("", 62567), "", TextDecoder.Decode("", 58310), TextDecoder.Decode("", 63009), Math.Round(Max_Spacing3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63136), TextDecoder.Decode("", 60521))
            ' The result is converted back with the inverse ratio, and an extra line shows it in
            ' project units only in that case.
            If unit.UnitSystem > BinaryResources.GetInt(0) Then
                Max_Spacing3 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D / UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).D
                A.Add_SimpleEqual(TextDecoder.Decode("", 58868), "", CStr(Math.Round(Max_Spacing3, BinaryResources.GetInt(2))), unit.Finish)
            End If

            Return Max_Spacing3
        End Function

        ''' <summary>
        ''' Returns a shrinkage steel area for width AverageB and thickness Averageh. Fc is first
        ''' converted with the d ratio when the unit system differs. Above threshold 613 the area is
        ''' factor 1881 / Fc × B × h. At or below it the area is factor 679 × B × h. A NaN Fc fails
        ''' both tests, so nothing is printed and 0 is returned.
        ''' </summary>
        Public Function ACI_Slab_ShrinkageReinforcement(ByRef Fc As Double, ByRef AverageB As Double, ByRef Averageh As Double, ByRef A As FormulaFormatting.FractionBuilder, ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Min_Flexure_Area As Double

            Dim FcinPSI = Fc
            If unit.UnitSystem <> BinaryResources.GetInt(0) Then
                FcinPSI *= UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d
            End If

            If FcinPSI > BinaryResources.GetDouble(613) Then
                Min_Flexure_Area = BinaryResources.GetDouble(1881) / FcinPSI * AverageB * Averageh
                A.Add_FractionTwoByOne(TextDecoder.Decode("", 60169), TextDecoder.Decode("", 61559), TextDecoder.Decode("", 59321), "", "", TextDecoder.Decode("", 60183), "", "", TextDecoder.Decode("", 62873), TextDecoder.Decode("", 58957), "", CStr(Math.Round(Min_Flexure_Area, unit.Precision)), unit.Texture)

            ElseIf FcinPSI <= BinaryResources.GetDouble(613) Then
                Min_Flexure_Area = BinaryResources.GetDouble(679) * AverageB * Averageh
                A.Add_TwoParameterMultiply(TextDecoder.Decode("", 60169), TextDecoder.Decode("", 61559), TextDecoder.Decode("", 57853), "", TextDecoder.Decode("", 59452), "", CStr(Math.Round(Min_Flexure_Area, unit.Precision)), unit.Texture)
            End If

            Return Min_Flexure_Area
        End Function

        ''' <summary>
        ''' Returns min(converted constant 377, Height × DepthDivisor). Only the constant is
        ''' converted. fSect.Height is used as given.
        ''' </summary>
        Public Function ACI_Slab_MaxReinforcementSpacing(ByRef fSect As SlabReinforcement.Slab, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef A As FormulaFormatting.FractionBuilder) As Double

            Dim MaxSpacing_ACI_318_14_8_7_2_2, MaxSpacing_ACI_318_14_24_8_1_1a As Double

            MaxSpacing_ACI_318_14_8_7_2_2 = BinaryResources.GetDouble(377)
            MaxSpacing_ACI_318_14_24_8_1_1a = fSect.Height * BinaryResources.GetDouble(DepthDivisor)
            If unit.UnitSystem <> BinaryResources.GetInt(0) Then
                MaxSpacing_ACI_318_14_8_7_2_2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).Dx
            End If
            Dim MaxSpacing = System.Math.Min(MaxSpacing_ACI_318_14_8_7_2_2, MaxSpacing_ACI_318_14_24_8_1_1a)
            A.Add_TwoParameterMaxComma(TextDecoder.Decode("", 63500), TextDecoder.Decode("", 59857), TextDecoder.Decode("", 60098), "", TextDecoder.Decode("", 59861), "", CStr(Math.Round(MaxSpacing, unit.Alignment)), unit.Finish)
            Return MaxSpacing
        End Function

        ''' <summary>
        ''' Converts FC with the d ratio for non-base unit systems, then scales by factor 86.
        ''' ACI_ReturnB1 builds on this value.
        ''' </summary>
        Public Function ACI_ReturnFCinPSI(ByRef FC As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FcinPSI = FC
            If unit.UnitSystem <> BinaryResources.GetInt(0) Then
                FcinPSI *= UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d
            End If
            FcinPSI *= BinaryResources.GetDouble(86)
            Return FcinPSI
        End Function

        ''' <summary>
        ''' β1 = f251 − f69 × (converted Fc − f1843) / f86, clamped to [f58, f251]. Nothing is
        ''' written to A.
        ''' </summary>
        Public Function ACI_ReturnB1(ByRef FC As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef A As FormulaFormatting.FractionBuilder) As Double
            Dim FcinPSI = ACI_ReturnFCinPSI(FC, unit)
            Dim b1 = System.Math.Min(System.Math.Max(BinaryResources.GetDouble(251) - BinaryResources.GetDouble(69) * (FcinPSI - BinaryResources.GetDouble(1843)) / BinaryResources.GetDouble(86), BinaryResources.GetDouble(58)), BinaryResources.GetDouble(251))
            Return b1
        End Function

        ''' <summary>
        ''' Each overload reads Rebar_E from Rbr at the member's RebarMatIndex, which must be a
        ''' valid index. The column overload passes WebThickness as width, Return_D as depth and the
        ''' first top bar's centre as DP. The slab overload passes unit.Scale as width, Height −
        ''' Cover as depth and Cover as DP.
        ''' </summary>
        Public Function ACI_RECT_TensileArea(ByVal Col As SectionModule.ConcreteSection, ByRef FC As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef fyB As ConcreteCodeDefaults.ConcreteCode, ByRef A As FormulaFormatting.FractionBuilder, ByRef Rstrength As Double, ByRef Rbr() As MaterialRoutines.Material) As Double
            Dim D = Return_D(Col)
            Dim Rebar_E As Double = Rbr(Col.RebarMatIndex).ElasticModulus
            Return ACI_RECT_TensileArea(Col.WebThickness, D, Col.RStop(BinaryResources.GetInt(1)).CentreCoord, Col.ConcreteStrength, Col.SteelYieldStrength, FC, fyB, unit, A, Rstrength, Rebar_E)
        End Function
        Public Function ACI_RECT_TensileArea(ByVal Beam As SlabReinforcement.Slab, ByRef FC As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef fyB As ConcreteCodeDefaults.ConcreteCode, ByRef A As FormulaFormatting.FractionBuilder, ByRef Rstrength As Double, ByRef Rbr() As MaterialRoutines.Material) As Double
            Dim D = Beam.Height - Beam.Cover
            Dim Rebar_E As Double = Rbr(Beam.RebarMatIndex).ElasticModulus
            Return ACI_RECT_TensileArea(unit.Scale, D, Beam.Cover, Beam.ConcreteStrength, Beam.SteelYield, FC, fyB, unit, A, Rstrength, Rebar_E)
        End Function

        ''' <summary>
        ''' Same as the slab overload except that Pstrength is passed as the effective depth instead
        ''' of Height − Cover.
        ''' </summary>
        Public Function ACI_RECT_TensileArea_Slab(ByVal Beam As SlabReinforcement.Slab, ByRef FC As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef fyB As ConcreteCodeDefaults.ConcreteCode, ByRef A As FormulaFormatting.FractionBuilder, ByRef Rstrength As Double, ByRef Pstrength As Double, ByRef Rbr() As MaterialRoutines.Material) As Double
            Dim Rebar_E As Double = Rbr(Beam.RebarMatIndex).ElasticModulus
            Return ACI_RECT_TensileArea(unit.Scale, Pstrength, Beam.Cover, Beam.ConcreteStrength, Beam.SteelYield, FC, fyB, unit, A, Rstrength, Rebar_E)
        End Function

        ''' <summary>
        ''' Returns the tension steel area for moment FC_Ret, and MU is an output. MU is reset first
        ''' and is set again only when C1 exceeds a0. When FC_Ret is exactly the resource-8 value,
        ''' only a note is printed and Ast returns its default 0.
        ''' </summary>
        Public Function ACI_RECT_TensileArea(ByRef Bw As Double, ByRef D As Double, ByRef DP As Double, ByRef Fc As Double, ByRef Fy As Double, ByRef FC_Ret As Double, ByRef fyB As ConcreteCodeDefaults.ConcreteCode, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef A As FormulaFormatting.FractionBuilder, ByRef MU As Double, ByRef Rebar_E As Double) As Double

            MU = BinaryResources.GetDouble(8)
            Dim Ast As Double
            If FC_Ret = BinaryResources.GetDouble(8) Then
                A.Add_SimpleEqual(TextDecoder.Decode("", 59468), TextDecoder.Decode("", 57576), TextDecoder.Decode("", 63728), unit.Texture & TextDecoder.Decode("", 58672) & unit.Packaging)
            Else
                A.Add_SimpleEqual(TextDecoder.Decode("", 60183), TextDecoder.Decode("", 63002), CStr(Math.Round(FC_Ret, unit.Flags)), unit.Packaging)

                ' C1 solves the stress-block depth from D − √(D^k − k·|M·Scale| /
                ' (f251·Fc·AllowBending·Bw·Ratio)), with k = DepthDivisor. The Max floors the
                ' root's argument, so a moment too large for the section gives C1 = D instead of
                ' NaN.
                Dim C1 = D - System.Math.Sqrt(System.Math.Max(D ^ BinaryResources.GetDouble(DepthDivisor) - BinaryResources.GetDouble(DepthDivisor) * System.Math.Abs(FC_Ret * unit.Scale) / (BinaryResources.GetDouble(251) * Fc * fyB.AllowBending * Bw * unit.Ratio), BinaryResources.GetDouble(8)))
                A.Add_ParameterParenthesesParamMergeParameterFractionExponent(TextDecoder.Decode("", 62566) & GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 60366), "", TextDecoder.Decode("", 62846), TextDecoder.Decode("", 60366), "", TextDecoder.Decode("", 62147), TextDecoder.Decode("", 62846), TextDecoder.Decode("", 59561), "", "", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57424), TextDecoder.Decode("", 63126), TextDecoder.Decode("", 60888), CStr(Math.Round(C1, unit.Alignment + BinaryResources.GetInt(0))), unit.Finish & TextDecoder.Decode("", 58264))

                Dim e = BinaryResources.GetDouble(1841)
                Dim Es = BinaryResources.GetDouble(249)
                A.Add_SimpleEqual(GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 61085), e, TextDecoder.Decode("", 62548))
                A.Add_SimpleEqual(GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 62575), Es, TextDecoder.Decode("", 62459))
                Dim Beta1 = ACI_ReturnB1(Fc, unit, A)
                ' Cb = e·D / (e + Es) splits D by the two resource constants. For example, if e
                ' equals Es, Cb is D/2. a0 = β1·Cb is the stress-block limit compared against C1.
                Dim Cb = e * D / (e + Es)
                A.Add_FractionTwoByTwo(TextDecoder.Decode("", 63126), TextDecoder.Decode("", 63144), GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 61085), "", TextDecoder.Decode("", 60366), "", "", GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 61085), "", GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 62575), "", CStr(Math.Round(Cb, unit.Alignment + BinaryResources.GetInt(0))), unit.Finish & TextDecoder.Decode("", 63306), TextDecoder.Decode("", 61771), TextDecoder.Decode("", 57593))
                Dim a0 = Beta1 * Cb
                A.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63144), GeometryHelpers.CaptionText, TextDecoder.Decode("", 62480), TextDecoder.Decode("", 63126), TextDecoder.Decode("", 63144), CStr(Math.Round(a0, unit.Alignment + BinaryResources.GetInt(0))), unit.Finish & TextDecoder.Decode("", 63354))

                ' When C1 is within the limit, a single layer is enough: Ast = |M|·Scale /
                ' (Ratio·AllowBending·Fy·(D − C1/k)).
                If C1 <= a0 Then
                    A.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61911) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58443))
                    Ast = System.Math.Abs(FC_Ret) * unit.Scale / (unit.Ratio * fyB.AllowBending * Fy * (D - C1 / BinaryResources.GetDouble(DepthDivisor)))
                    A.Add_FractionOneByTwo(TextDecoder.Decode("", 59468), TextDecoder.Decode("", 57875), TextDecoder.Decode("", 62459), TextDecoder.Decode("", 63002), "", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58943), TextDecoder.Decode("", 59483), "", TextDecoder.Decode("", 62144) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63631), "", "", CStr(Math.Round(Ast, unit.Precision)), unit.Texture)
                Else
                    A.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58413) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63732))

                    Dim Tc As Double
                    ' Past the limit, the concrete force at depth a0 is f251·Fc·Bw·a0·Ratio. Tc is
                    ' the moment it carries over lever arm D − a0/k, and T is the moment left for
                    ' steel.
                    Dim ACI318T10_7_2_1 = BinaryResources.GetDouble(251) * Fc * Bw * a0 * unit.Ratio
                    A.Add_TwoParameterMultiply(TextDecoder.Decode("", 62762), TextDecoder.Decode("", 58943), TextDecoder.Decode("", 61059), TextDecoder.Decode("", 63126), TextDecoder.Decode("", 57707) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63144), CStr(Math.Round(ACI318T10_7_2_1, unit.Style)), unit.Material & TextDecoder.Decode("", 58357))
                    Tc = ACI318T10_7_2_1 * (D - a0 / BinaryResources.GetDouble(DepthDivisor)) * fyB.AllowBending

                    A.Add_ThreeParameterMerge(TextDecoder.Decode("", 61900), TextDecoder.Decode("", 59697), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61657), TextDecoder.Decode("", 58943), "", "", TextDecoder.Decode("", 58439), TextDecoder.Decode("", 60366), "", "", TextDecoder.Decode("", 62846), TextDecoder.Decode("", 60888) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 63631), CStr(Math.Round(Tc, unit.Alignment)), unit.Material & TextDecoder.Decode("", 62846) & unit.Finish)

                    Dim T = System.Math.Abs(FC_Ret) * unit.Scale - Tc
                    A.Add_TwoParameterSubtract(TextDecoder.Decode("", 58957), TextDecoder.Decode("", 62659), TextDecoder.Decode("", 62459), TextDecoder.Decode("", 63002), TextDecoder.Decode("", 62459), TextDecoder.Decode("", 59697), CStr(Math.Round(T, unit.Alignment)), unit.Material & TextDecoder.Decode("", 62846) & unit.Finish)
                    Dim ds = DP

                    ' The stress fs comes from strain compatibility over Cb and the bar position
                    ' DP. It is clamped between the resource-8 floor and Fy.
                    Dim fs = Rebar_E * e * (Cb - ds) / Cb
                    fs = System.Math.Max(System.Math.Min(fs, Fy), BinaryResources.GetDouble(8))

                    ' MUx uses fs net of the concrete term over lever D − DP, and it is what MU
                    ' receives. Ast is the sum of two Fy-based terms that share T but use lever
                    ' arms D − a0/k and D − DP.
                    Dim MUx = T * unit.Scale / (unit.Ratio * (fs - BinaryResources.GetDouble(251) * Fc) * (D - ds) * fyB.AllowBending)
                    Dim MU1 = T * unit.Scale / (Fy * unit.Ratio * (D - a0 / BinaryResources.GetDouble(DepthDivisor)) * fyB.AllowBending)
                    Dim MU2 = T * unit.Scale / (Fy * unit.Ratio * (D - ds) * fyB.AllowBending)
                    Ast = MU1 + MU2
                    MU = MUx
                End If
            End If
            Return Ast
        End Function

    End Class
End Module
