Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Returns a stirrup spacing: the smaller of a demand-based S1 and a unit-converted cap S2.
        ''' Each intermediate value is written to points, rounded to IOS.Alignment decimals with
        ''' IOS.Finish as the unit. Avds_bw is used only as an upper bound on the depth d_max. VC
        ''' enters twice: as a factor in S1 and, divided by the DepthDivisor resource, as a second
        ''' cap on S1.
        ''' </summary>
        Function ACI_ShearReinforcementSpacing(ByRef Vs As Double, ByRef VC As Double, ByRef bw As Double, ByRef Avds_bw As Double, ByRef points As FormulaFormatting.FractionBuilder, ByRef IOS As ProjectInfoHelper.ProjectInfo2) As Double
            Dim S2 As Double = BinaryResources.GetDouble(306)
            ' The cap is converted only when UnitSystem differs from resource integer 0. The
            ' conversion multiplies by the Dx ratio between table row "resource 1" and row
            ' "UnitSystem minus resource 0". That subtraction must give a valid MaterialTable
            ' index.
            If IOS.UnitSystem <> BinaryResources.GetInt(0) Then S2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(IOS.UnitSystem - BinaryResources.GetInt(0)).Dx
            points.Add_SimpleEqual("S_2", "24", Math.Round(S2, IOS.Alignment), IOS.Finish)
            ' The ρ_w line prints VC divided by DepthDivisor, which is exactly the value that
            ' later caps S1.
            points.Add_SimpleEqual("ρ_w", "Avds/bw", Math.Round(VC / BinaryResources.GetDouble(DepthDivisor), IOS.Alignment), IOS.Finish)

            Dim d2 As Double = BinaryResources.GetDouble(98)
            ' d2 uses the same conversion pattern as S2 but with the table's d entries instead of
            ' Dx.
            If IOS.UnitSystem <> BinaryResources.GetInt(0) Then d2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d / UnitConversions.MaterialTable(IOS.UnitSystem - BinaryResources.GetInt(0)).d
            ' d_max is whichever is smaller, the caller's Avds_bw or the converted d2. That keeps
            ' the depth used in S1 from exceeding d2.
            Dim d_max As Double = Math.Min(Avds_bw, d2)
            points.Add_SimpleEqual("d_H", "min(dH,24.0)", Math.Round(d2, IOS.Style), IOS.Solvent)
            points.Add_SimpleEqual("d_{H_max}", "min(Avds/bw,dH)", Math.Round(d_max, IOS.Style), IOS.Solvent)

            Dim S1 As Double
            ' Division by |Vs| happens only when it exceeds the resource-8 value. Otherwise S1
            ' falls straight back to VC / DepthDivisor, so a zero shear never reaches the
            ' division.
            If Math.Abs(Vs) > BinaryResources.GetDouble(8) Then
                ' The sign of Vs is discarded. Example: bw = 12, d_max = 20, VC = 0.5, Ratio = 1
                ' and Vs = -40 give S1 = 12·20·0.5/40 = 3.
                S1 = bw * d_max * VC * IOS.Ratio / Math.Abs(Vs)
                points.Add_ThreeParameterMerge("S_1", "Vc.dH.Avds.ρ/|Vs|", "=", TextDecoder.Decode("", 62440), "", "", "", TextDecoder.Decode("", 60412), TextDecoder.Decode("", 63299), "", TextDecoder.Decode("", 57646), "=", TextDecoder.Decode("", 61986), "", "", Math.Round(S1, IOS.Alignment), IOS.Finish)
                ' The S_1 line was printed before this cap, so the report's S_1 may be larger than
                ' the S1 carried forward.
                S1 = Math.Min(S1, VC / BinaryResources.GetDouble(DepthDivisor))
            Else
                S1 = VC / BinaryResources.GetDouble(DepthDivisor)
            End If
            ' The S2 cap applies on both branches, and the printed S equals the returned value
            ' apart from rounding.
            S1 = Math.Min(S1, S2)
            points.Add_SimpleText("S=min(S1,S2)")
            points.Add_SimpleEqual("S", "min(S1,S2)", Math.Round(S1, IOS.Alignment), IOS.Finish)

            ACI_ShearReinforcementSpacing = S1
        End Function

        ''' <summary>
        ''' A simpler spacing with no demand term. S1 is Vs / DepthDivisor, capped by the same
        ''' converted S2. The ρ_w line prints the uncapped S1. Vs keeps its sign here, so a negative
        ''' Vs gives a negative S1, which Math.Min keeps.
        ''' </summary>
        Function ACI_ShearReinforcementSpacingMinReinf(ByRef Vs As Double, ByRef points As FormulaFormatting.FractionBuilder, ByRef IOS As ProjectInfoHelper.ProjectInfo2) As Double
            Dim S2 As Double = BinaryResources.GetDouble(306)
            If IOS.UnitSystem <> BinaryResources.GetInt(0) Then S2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(IOS.UnitSystem - BinaryResources.GetInt(0)).Dx
            points.Add_SimpleEqual("S_2", "24.0", Math.Round(S2, IOS.Alignment), IOS.Finish)
            points.Add_SimpleEqual("ρ_w", "Avds/bw", Math.Round(Vs / BinaryResources.GetDouble(DepthDivisor), IOS.Alignment), IOS.Finish)
            Dim S1 As Double = Vs / BinaryResources.GetDouble(DepthDivisor)
            S1 = Math.Min(S1, S2)
            points.Add_SimpleText("S=min(S1,S2)")
            points.Add_SimpleEqual("S", "min(S1,S2)", Math.Round(S1, IOS.Alignment), IOS.Finish)
            ACI_ShearReinforcementSpacingMinReinf = S1
        End Function

        ''' <summary>
        ''' Returns the smallest of three tie spacings. The first is the tie bar diameter times
        ''' factor 307. The second is the diameter of the top longitudinal bar at RStop index
        ''' "resource 1" times factor 487. The third is a section dimension chosen by type. Each
        ''' limit is printed before the minimum.
        ''' </summary>
        Function ACI_Column_ShearTies_MaxSpacing(ByRef sec As SectionModule.ConcreteSection, ByRef ReinfMat As SlabDesign.Rebar, ByRef points As FormulaFormatting.FractionBuilder, ByRef IOS As ProjectInfoHelper.ProjectInfo2) As Double
            points.Add_SimpleText("Maximum spacing of hoops")
            Dim p2 As Double = ReinfMat.Diameter * BinaryResources.GetDouble(307)
            points.Add_TwoParameterMultiply("s_2", TextDecoder.Decode("", 62272), "db.zAb", "", ReinfMat.Name & TextDecoder.Decode("", 59875), "", Math.Round(p2, IOS.Alignment), IOS.Finish)
            Dim p3 As Double = sec.RStop(BinaryResources.GetInt(1)).Bar.Diameter * BinaryResources.GetDouble(487)
            points.Add_TwoParameterMultiply("s_3", TextDecoder.Decode("", 62886), "dvb.zAb", "", sec.RStop(BinaryResources.GetInt(1)).Bar.Name & TextDecoder.Decode("", 59875), "", Math.Round(p3, IOS.Alignment), IOS.Finish)
            Dim p4 As Double
            ' Type 0, and every type that does not match the resource-driven case, uses
            ' min(Height, WebThickness). Only the type equal to resource IndexFifteen uses Height
            ' alone. Case 0 is tested first.
            Select Case sec.Type
                Case 0
                    p4 = Math.Min(sec.Height, sec.WebThickness)
                Case BinaryResources.GetInt(IndexFifteen)
                    p4 = sec.Height
                Case Else
                    p4 = Math.Min(sec.Height, sec.WebThickness)
            End Select
            points.Add_SimpleEqual("s_4", "min(h2,bw2)", Math.Round(p4, IOS.Alignment), IOS.Finish)
            ' The returned S is unrounded. Only the printed value is rounded to IOS.Alignment.
            Dim S As Double = Math.Min(p2, p3)
            S = Math.Min(S, p4)
            points.Add_SimpleEqual("s", "min(s1,s2,s2)", Math.Round(S, IOS.Alignment), IOS.Finish)

            ACI_Column_ShearTies_MaxSpacing = S

        End Function

        ''' <summary>
        ''' Evaluates the shear value at the position Length / DepthDivisor. It passes that position
        ''' to Find_VALinBetweenX together with two end pairs: (resource 8, BottomLoads c at index
        ''' "resource 1") and (Length, BottomLoads c at index "resource 3").
        ''' </summary>
        Function Beam_ShearForce_AtCenter(ByRef BE As SectionXmlHelper.ConcreteElement) As Double
            Dim xCenter As Double = BE.Length / BinaryResources.GetDouble(DepthDivisor)
            Dim yCenter As Double = BinaryResources.GetDouble(8)
            Return GeometryHelpers.Find_VALinBetweenX(xCenter, yCenter, BE.BottomLoads(BinaryResources.GetInt(1)).c, BE.Length, BE.BottomLoads(BinaryResources.GetInt(3)).c)
        End Function

        ''' <summary>
        ''' The results come back through ByRef Lc1 and Lc2, and the function's own return value is
        ''' never assigned. Both start at Length / DepthDivisor. If the end zone Lh reaches that
        ''' value, both stay there. Otherwise each side is recomputed independently from its end
        ''' shear (V2 left, V3 right) and the mid shear V1, against the threshold L0 taken from
        ''' section 0's StirrupFreeShear.
        ''' </summary>
        Function ACI_ShearBeam_ReturnCriticalCenterLengths(ByRef BE As SectionXmlHelper.ConcreteElement, ByRef Lc1 As Double, ByRef Lc2 As Double, ByRef points As FormulaFormatting.FractionBuilder, ByRef IOS As ProjectInfoHelper.ProjectInfo2)
            Lc1 = BE.Length / BinaryResources.GetDouble(DepthDivisor)
            Lc2 = BE.Length / BinaryResources.GetDouble(DepthDivisor)

            ' Lh is the effective depth of section "resource 1", scaled by IOS.Span and by the
            ' factor at IndexSeventeen.
            Dim Lh As Double = Return_D(BE, BinaryResources.GetInt(1)) * IOS.Span * BinaryResources.GetDouble(IndexSeventeen)
            ' Early exit leaves both lengths at their initial mid-span value.
            If Lh >= Lc1 Then Return Nothing
            Dim V2, V3, V1 As Double
            V2 = Return_VE2(BE, BinaryResources.GetInt(1))
            V3 = Return_VE2(BE, BinaryResources.GetInt(3))
            V1 = Return_VE2(BE, BinaryResources.GetInt(0))
            Dim L0 As Double = BE.ConcreteSections(BinaryResources.GetInt(0)).StirrupFreeShear


            ' sign starts at resource integer 0 and becomes -1 when V2 is below the resource-8
            ' value. sign·L0 is then compared against shears of that side's sign.
            Dim sign As Integer = BinaryResources.GetInt(0)
            If V2 < BinaryResources.GetDouble(8) Then sign = -1
            ' If |V2| does not exceed L0, the whole left side needs only the end zone, so Lc1 =
            ' Lh.
            If L0 < Math.Abs(V2) Then
                points.Add_SimpleText("Part 1:")
                ' Each inline If maps a true comparison to 0 and a false one to 1, and the result
                ' is compared with resource integer 1. The interpolation runs only when both
                ' mapped results match that value. Otherwise Lc1 keeps its mid-span start.
                If If(Math.Min(V2, V1) <= (sign * L0), 0, 1) = BinaryResources.GetInt(1) And If((sign * L0) <= Math.Max(V2, V1), 0, 1) = BinaryResources.GetInt(1) Then
                    ' Find_VALinBetweenX gets the threshold together with the end pair (V2, Lh)
                    ' and the inner pair (V1, IndexSeventeen fraction of Length).
                    Lc1 = GeometryHelpers.Find_VALinBetweenX((sign * L0), V2, Lh, V1, BinaryResources.GetDouble(IndexSeventeen) * BE.Length)
                End If
            Else
                Lc1 = Lh
            End If

            ' The right end repeats the same steps with V3. Its interval runs from the
            ' IndexSeventeen fraction of Length to Length − Lh, and its fallback is Length − Lh.
            sign = BinaryResources.GetInt(0)
            If V3 < BinaryResources.GetDouble(8) Then sign = -1
            If L0 < Math.Abs(V3) Then
                points.Add_SimpleText("Part 2:")
                If If(Math.Min(V3, V1) <= (sign * L0), 0, 1) = BinaryResources.GetInt(1) And If((sign * L0) <= Math.Max(V3, V1), 0, 1) = BinaryResources.GetInt(1) Then
                    Lc2 = GeometryHelpers.Find_VALinBetweenX((sign * L0), V1, BinaryResources.GetDouble(IndexSeventeen) * BE.Length, V3, BE.Length - Lh)
                End If
            Else
                Lc2 = BE.Length - Lh
            End If


        End Function


        ''' <summary>
        ''' Returns a minimum flexural steel area. If Ag exceeds factor 1869 × bw, the result is
        ''' simply factor 1869 × bw. Otherwise a tension-zone area is derived from the section type
        ''' and the side in tension. Two candidates are then computed and the larger is returned.
        ''' deff is passed only to ACI_318_square_root_fc. All areas are printed to IOS.Precision
        ''' plus resource 0 decimals, in IOS.Texture.
        ''' </summary>
        Function ACI_BeamMinReinforcement(ByRef Ag As Double, ByRef bw As Double, ByRef deff As Double, ByRef fy As Double, ByRef sec As SectionModule.ConcreteSection, ByRef points As FormulaFormatting.FractionBuilder, ByRef TopTension As Boolean, ByRef CheckShearOrTorsionalForceSign As ConcreteCodeDefaults.ConcreteCode, ByRef IOS As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Asmin1 As Double
            If Ag > BinaryResources.GetDouble(1869) * bw Then
                Asmin1 = BinaryResources.GetDouble(1869) * bw
                points.Add_SimpleEqual("A_g", TextDecoder.Decode("", 59603), Math.Round(Ag, IOS.Precision + BinaryResources.GetInt(0)), IOS.Texture)
                points.Add_TwoParameterMultiply("A_{s_min}", TextDecoder.Decode("", 59129), "0.0018.bw.d", "", TextDecoder.Decode("", 63195), TextDecoder.Decode("", 59129), Math.Round(Asmin1, IOS.Precision + BinaryResources.GetInt(0)), IOS.Texture & TextDecoder.Decode("", 62792))
                points.Add_SimpleText(TextDecoder.Decode("", 61596))
            Else
                ' Atension starts as the full section area. It keeps that value for any type other
                ' than 0, 1, 2, 3 and 6.
                Dim Atension As Double = sec.Area
                Dim dtension As Double
                Select Case sec.Type
                    Case 0
                        ' HH is height minus the centre coordinate of the first bottom bar, or of
                        ' the first top bar when TopTension is set. It is a depth measured from
                        ' the bar row.
                        Dim HH = sec.Height - sec.RSbot(BinaryResources.GetInt(1)).CentreCoord
                        If TopTension Then HH = sec.Height - sec.RStop(BinaryResources.GetInt(1)).CentreCoord
                        Atension = HH * sec.FlangeWidth
                    ' Types 3 and 1 use WebThickness for bottom tension and min(FlangeWidth,
                    ' DepthDivisor × WebThickness) for top tension. Types 6 and 2 swap these two
                    ' widths. Example: flange 60 and web 20 give min(60, 20 × DepthDivisor) on the
                    ' flanged side.
                    Case 3
                        Dim HH = sec.Height - sec.RSbot(BinaryResources.GetInt(1)).CentreCoord
                        dtension = sec.WebThickness
                        If TopTension Then
                            dtension = Math.Min(sec.FlangeWidth, BinaryResources.GetDouble(DepthDivisor) * sec.WebThickness)
                            HH = sec.Height - sec.RStop(BinaryResources.GetInt(1)).CentreCoord
                        End If
                        Atension = HH * dtension
                    Case 6
                        Dim HH = sec.Height - sec.RSbot(BinaryResources.GetInt(1)).CentreCoord
                        dtension = Math.Min(sec.FlangeWidth, BinaryResources.GetDouble(DepthDivisor) * sec.WebThickness)
                        If TopTension Then
                            dtension = sec.WebThickness
                            HH = sec.Height - sec.RStop(BinaryResources.GetInt(1)).CentreCoord
                        End If
                        Atension = HH * dtension
                    Case 1
                        Dim HH = sec.Height - sec.RSbot(BinaryResources.GetInt(1)).CentreCoord
                        dtension = sec.WebThickness
                        If TopTension Then
                            dtension = Math.Min(sec.FlangeWidth, BinaryResources.GetDouble(DepthDivisor) * sec.WebThickness)
                            HH = sec.Height - sec.RStop(BinaryResources.GetInt(1)).CentreCoord
                        End If
                        Atension = HH * dtension
                    Case 2
                        Dim HH = sec.Height - sec.RSbot(BinaryResources.GetInt(1)).CentreCoord
                        dtension = Math.Min(sec.FlangeWidth, BinaryResources.GetDouble(DepthDivisor) * sec.WebThickness)
                        If TopTension Then
                            dtension = sec.WebThickness
                            HH = sec.Height - sec.RStop(BinaryResources.GetInt(1)).CentreCoord
                        End If
                        Atension = HH * dtension
                End Select
                Dim S As Double
                Dim Fc2 As Double
                Fc2 = ACI_318_square_root_fc(deff, IOS)

                ' The first candidate is factor 43 × Fc2 × Atension / fy.
                Asmin1 = BinaryResources.GetDouble(43) * Fc2 * Atension / fy
                Dim Asmin1p As String = TextDecoder.Decode("", 60052)
                ' The unit suffix for the final line changes only when the code object's Index
                ' equals resource integer 71.
                If CheckShearOrTorsionalForceSign.Index = BinaryResources.GetInt(71) Then Asmin1p = TextDecoder.Decode("", 62631)

                points.Add_ThreeParameterMerge("A_{s_min}", "3.√f'c.Atensile", "=", "=", "", TextDecoder.Decode("", 62181), "", "=", TextDecoder.Decode("", 59174), TextDecoder.Decode("", 61365), TextDecoder.Decode("", 57421), TextDecoder.Decode("", 59171), TextDecoder.Decode("", 63388), "", "", Math.Round(Asmin1, IOS.Precision + BinaryResources.GetInt(0)), IOS.Texture & TextDecoder.Decode("", 62181))
                ' S is fy converted with the d ratio, in the opposite direction from the length
                ' conversions above. A1 is the matching area-conversion ratio.
                S = fy * UnitConversions.MaterialTable(IOS.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d
                Dim A1 = UnitConversions.MaterialTable(IOS.UnitSystem - BinaryResources.GetInt(0)).CrossSectionArea / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea
                ' Asmin2 is computed in the converted units and printed there with resource
                ' integer 2 decimals and "mm". It is then multiplied by factor 9 / A1 to return to
                ' project units.
                Dim Asmin2 As Double = BinaryResources.GetDouble(137) * Atension * A1 / (S * BinaryResources.GetDouble(86))
                points.Add_TwoParameterFractionExtended("d_{ref}", "2.Atensile.bc", "bc.N.dbl", "", "", TextDecoder.Decode("", 59171), TextDecoder.Decode("", 61799), "", Math.Round(Asmin2, BinaryResources.GetInt(2)), "mm")
                Asmin2 *= BinaryResources.GetDouble(9) / A1
                points.Add_SimpleEqual("A_{s_min}", "Asmin2/N", Math.Round(Asmin2, IOS.Precision + BinaryResources.GetInt(0)), IOS.Texture & TextDecoder.Decode("", 59941))

                ' The larger candidate wins, so the second formula can only raise the result.
                Asmin1 = Math.Max(Asmin1, Asmin2)
                points.Add_TwoParameterMaxComma("A_{s_min}", "Asmin1", "Asmin2", TextDecoder.Decode("", 57646), TextDecoder.Decode("", 63195), TextDecoder.Decode("", 63377), Math.Round(Asmin1, IOS.Precision + BinaryResources.GetInt(0)), IOS.Texture & TextDecoder.Decode("", 62181) & Asmin1p)
            End If

            Return Asmin1
        End Function
    End Class

End Module
