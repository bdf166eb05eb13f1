Imports System.Math

Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Computes the factored shear resistance of a circular column for one load combination and
        ''' logs each step to Report. Results also leave through ByRef arguments. WasLoad and
        ''' Potential_Crit_Sec are set as flags, string_data receives message text, and Vr_comb
        ''' receives Avmin. The branch is chosen first by comparing Vs_ with VMax, then by comparing
        ''' Abs(Mu) with Vc_ divided by the DepthDivisor resource.
        ''' </summary>
        Public Function CSA_Vu_CIRCOL(ByRef Conc As SectionModule.ConcreteSection, Pu As Double, Mu As Double, ByRef Ev As Boolean, ByRef WasLoad As Boolean, ByRef string_data As String, Comb As Integer, ByRef Vr_comb As Double, ByRef Potential_Crit_Sec As Boolean, ByRef ReinforcementStirups As ConcreteCodeDefaults.ConcreteCode, d As Double, ByRef NotSeismic As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, ByRef UnitType As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Vs_ As Double, Vr As Double

            Dim Vc_ As Double
            ' Av is read from ShearSpacingVertical. It becomes the first argument of CSA_Vs_COL
            ' and is compared with Avmin in the later limit checks.
            Dim Av As Double = Conc.ShearSpacingVertical
            Dim Avmin As Double
            Dim PhiC As Double
            Dim Vc_aux As Double
            Dim ds As Double

            ' Conc_new is filled through Conc.Copy and then supplies the strength, yield stress,
            ' height, bar layers and area used below. Conc itself is still read for ShearRebar and
            ' HasFlangeLayer.
            Dim Conc_new As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Conc.Copy(Conc_new)
            ' As_vconf scales the area of one shear bar by the DepthDivisor resource. It feeds
            ' both the vc routine and the steel resistance.
            Dim As_vconf As Double = Conc.ShearRebar.SteelArea * BinaryResources.GetDouble(DepthDivisor)

            Dim dvy As Double = Conc_new.ConcreteStrength
            Dim dvz As Double = ReinforcementStirups.AllowShear
            ' PhiC and dvz both hold the code's AllowShear factor. PhiC scales Vs_, while dvz is
            ' only printed.
            PhiC = ReinforcementStirups.AllowShear
            Dim fy As Double = Conc_new.SteelYieldStrength

            Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59903), TextDecoder.Decode("", 59562), TextDecoder.Decode("", 57489), "", Conc.ShearRebar.Name, "", CStr(Round(As_vconf, UnitType.Precision)), UnitType.Texture)

            Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 57848), CStr(Round(dvz, BinaryResources.GetInt(2))), "")

            Report.Add_SimpleEqual(TextDecoder.Decode("", 58008), TextDecoder.Decode("", 60611), CStr(Round(fy, BinaryResources.GetInt(2))), UnitType.Solvent)

            Dim dvc As Double

            ' The depth is the height minus the DepthDivisor multiple of the top-layer centroid.
            ' The next step raises it to at least the resource-155 fraction of the height, so the
            ' lower bound wins whenever the first result falls below it.
            dvc = Conc_new.Height - BinaryResources.GetDouble(DepthDivisor) * Conc_new.RStop(BinaryResources.GetInt(1)).CentreCoord

            Report.Add_TwoParameterSubtract(TextDecoder.Decode("", 62985), TextDecoder.Decode("", 57848), TextDecoder.Decode("", 58429), "", TextDecoder.Decode("", 61671), "", CStr(Round(dvc, BinaryResources.GetInt(2))), UnitType.Finish)

            dvc = Max(dvc, BinaryResources.GetDouble(155) * Conc_new.Height)

            Report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 62985), TextDecoder.Decode("", 57848), TextDecoder.Decode("", 59902), "", TextDecoder.Decode("", 60617), "", CStr(Round(dvc, BinaryResources.GetInt(2))), UnitType.Finish)

            ' Av_dvc depends only on dvc: it is dvc raised to the DepthDivisor power and scaled by
            ' resources 10 and IndexFifteen. It serves as the shear area for PhiVc and VMax and as
            ' the basis of the Vur floor.
            Dim Av_dvc As Double = BinaryResources.GetDouble(10) * Pow(dvc, BinaryResources.GetDouble(DepthDivisor)) / BinaryResources.GetDouble(IndexFifteen)

            If Conc.HasFlangeLayer Then Report.Add_SimpleText(TextDecoder.Decode("", 60827))

            Report.Add_SimpleEqual(TextDecoder.Decode("", 63408), TextDecoder.Decode("", 58346), CStr(Round(Av_dvc, BinaryResources.GetInt(3))), UnitType.Finish & TextDecoder.Decode("", 57489))

            ' Besides returning Vc_, this call is the only place ds and Vc_aux receive values in
            ' this method. The ds it leaves behind therefore alone decides whether stirrup
            ' resistance is counted.
            Vc_ = CSA_23_2019_Shear_stress_vc(dvy, Report, As_vconf, Vc_aux, d, Conc_new.Area, ds, dvc, UnitType)

            Dim PhiVc As Double = ACI_Return_PHI_Vc(Av_dvc, ReinforcementStirups.AllowShear, Vc_, Report, UnitType)

            Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61882), CStr(Round(dvz, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 63366), TextDecoder.Decode("", 61882), CStr(Round(PhiVc, BinaryResources.GetInt(2))), UnitType.Material)

            ' If this test fails, Vs_ keeps the Double default of zero, and both the report line
            ' and the comparison with VMax use zero.
            If ds > BinaryResources.GetDouble(8) Then

                Vs_ = PhiC * CSA_Vs_COL(Av, As_vconf, fy, dvc, Ev, Report, UnitType)

            End If

            Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63554), CStr(Round(PhiC, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63554), CStr(Round(Vs_, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61577))

            Return_FcToKsi(Conc_new.ConcreteStrength, UnitType)

            Dim VMax As Double

            ' VMax grows with the square root of concrete strength times the resource-86 factor
            ' and is proportional to Av_dvc. For unit systems above the GetInt(0) value, it is
            ' then rescaled by the ratio of two MaterialTable SectionModulus entries.
            VMax = BinaryResources.GetDouble(IndexFifteen) * Sqrt(Conc_new.ConcreteStrength * BinaryResources.GetDouble(86)) * Av_dvc / BinaryResources.GetDouble(86)

            If UnitType.UnitSystem > BinaryResources.GetInt(0) Then
                VMax = VMax * UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(UnitType.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If

            ACI_318_Shear_stress_MaxSteelForce(Conc_new.ConcreteStrength, Av_dvc, Report, UnitType)

            Report.Add_SimpleText(TextDecoder.Decode("", 62476))

            ' When the steel share exceeds the DepthDivisor multiple of VMax, the section is
            ' flagged and a message is appended. Vr is never assigned on this path, so the method
            ' returns zero.
            If Vs_ > BinaryResources.GetDouble(DepthDivisor) * VMax Then
                WasLoad = CBool(BinaryResources.GetInt(1))
                Report.Add_SimpleEqual(TextDecoder.Decode("", 58342) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63554), CStr(Round(Vs_, BinaryResources.GetInt(2))), UnitType.Material & TextDecoder.Decode("", 58471))

                Report.Add_SimpleText(TextDecoder.Decode("", 59476))

                string_data &= TextDecoder.Decode("", 61798)
            Else

                ' This provisional sum is replaced in every branch below by Vs_ + Vc_ /
                ' DepthDivisor.
                Vr = Vs_ + Vc_
                If Abs(Mu) > Vc_ / BinaryResources.GetDouble(DepthDivisor) Then

                    Report.Add_SimpleText(TextDecoder.Decode("", 58357) & CStr(Round(Mu, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59892))

                    ' Temp and Temp2 are the spacing caps for the two Vur cases. In non-base unit
                    ' systems they are converted by the ratio of the D entries in MaterialTable.
                    Dim Temp As Double = BinaryResources.GetDouble(306)
                    Dim Temp2 As Double = BinaryResources.GetDouble(95)
                    If UnitType.UnitSystem > BinaryResources.GetInt(0) Then
                        Temp *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D / UnitConversions.MaterialTable(UnitType.UnitSystem - BinaryResources.GetInt(0)).D
                        Temp2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D / UnitConversions.MaterialTable(UnitType.UnitSystem - BinaryResources.GetInt(0)).D
                    End If

                    ' Vur is the amount by which Abs(Mu) exceeds the reduced concrete share. It is
                    ' then floored at the resource-69 multiple of Av_dvc, so it never drops below
                    ' that value even when the excess is small.
                    Dim Vur As Double = Abs(Mu) - Vc_ / BinaryResources.GetDouble(DepthDivisor)

                    Report.Add_TwoParameterSubtract(TextDecoder.Decode("", 62535), TextDecoder.Decode("", 59122), TextDecoder.Decode("", 58226), TextDecoder.Decode("", 58400), TextDecoder.Decode("", 60148) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61882), CStr(Round(Vur, BinaryResources.GetInt(2))), UnitType.Material)

                    Vur = Max(Vur, BinaryResources.GetDouble(69) * Av_dvc)

                    Report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63508), TextDecoder.Decode("", 58226), TextDecoder.Decode("", 59122), TextDecoder.Decode("", 58235), TextDecoder.Decode("", 61882), CStr(Round(Vur, BinaryResources.GetInt(2))), UnitType.Material)

                    ' A Vur below VMax allows the larger limit of dvc / DepthDivisor or Temp.
                    ' Otherwise the tighter limit of dvc / IndexFifteen or Temp2 applies.
                    If Vur < VMax Then

                        Avmin = Min(dvc / BinaryResources.GetDouble(DepthDivisor), Temp)
                        Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 57904), TextDecoder.Decode("", 59841), TextDecoder.Decode("", 58878), "", TextDecoder.Decode("", 63232), "", CStr(Round(Avmin, BinaryResources.GetInt(2))), UnitType.Finish)
                        ' When Av exceeds the limit, the combination is flagged and
                        ' Potential_Crit_Sec is set. Here string_data is appended to, whereas the
                        ' matching branch for the higher Vur overwrites it.
                        If Av > Avmin Then
                            WasLoad = CBool(BinaryResources.GetInt(1))
                            Potential_Crit_Sec = CBool(BinaryResources.GetInt(1))
                            Vr = Vs_ + Vc_ / BinaryResources.GetDouble(DepthDivisor)
                            string_data &= TextDecoder.Decode("", 61355)
                            Report.Add_SimpleText(TextDecoder.Decode("", 62465))
                            Report.Add_SimpleText(TextDecoder.Decode("", 59476))
                        Else
                            WasLoad = CBool(BinaryResources.GetInt(0))
                            Vr = Vs_ + Vc_ / BinaryResources.GetDouble(DepthDivisor)
                            Report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61107), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63554), TextDecoder.Decode("", 60148) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61882), CStr(Round(Vr, BinaryResources.GetInt(2))), UnitType.Material)
                        End If

                    Else
                        ' Same test as above but with the tighter limit. Avmin is the smaller of
                        ' dvc / IndexFifteen and Temp2.
                        Avmin = Min(dvc / BinaryResources.GetDouble(IndexFifteen), Temp2)
                        Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 57904), TextDecoder.Decode("", 59841), TextDecoder.Decode("", 61479), "", TextDecoder.Decode("", 63418), "", CStr(Round(Avmin, BinaryResources.GetInt(2))), UnitType.Finish)

                        If Av > Avmin Then
                            WasLoad = CBool(BinaryResources.GetInt(1))
                            Potential_Crit_Sec = CBool(BinaryResources.GetInt(1))
                            Vr = Vs_ + Vc_ / BinaryResources.GetDouble(DepthDivisor)
                            string_data = TextDecoder.Decode("", 62280)
                            Report.Add_SimpleText(TextDecoder.Decode("", 61418))
                            Report.Add_SimpleText(TextDecoder.Decode("", 59476))
                        Else
                            WasLoad = CBool(BinaryResources.GetInt(0))
                            Vr = Vs_ + Vc_ / BinaryResources.GetDouble(DepthDivisor)
                            Report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61107), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63554), TextDecoder.Decode("", 60148) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61882), CStr(Round(Vr, BinaryResources.GetInt(2))), UnitType.Material)
                        End If
                    End If

                Else
                    ' When Abs(Mu) stays within the reduced concrete share, no spacing limit is
                    ' computed and Avmin stays zero.
                    Report.Add_SimpleText(TextDecoder.Decode("", 58357) & CStr(Round(Mu, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58024))

                    Vr = Vs_ + Vc_ / BinaryResources.GetDouble(DepthDivisor)
                    WasLoad = CBool(BinaryResources.GetInt(0))
                    Report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58226), TextDecoder.Decode("", 61107), TextDecoder.Decode("", 58226), TextDecoder.Decode("", 63554), TextDecoder.Decode("", 58590), TextDecoder.Decode("", 61882), CStr(Round(Vr, BinaryResources.GetInt(2))), UnitType.Material)
                End If

            End If

            ' Vr_comb receives Avmin, which is zero on the VMax-exceeded path and on the low-Mu
            ' path because no limit is computed there.
            Vr_comb = Avmin

            Return Vr

        End Function


        ''' <summary>
        ''' Returns the stirrup shear force Ratio * Fc * fy * dvc / Av__dvc. When E_n differs from
        ''' the resource value at index 8, the result is multiplied by sin θ + cos θ. As called from
        ''' CSA_Vu_CIRCOL, Av__dvc receives the spacing Av and Fc receives the bar area As_vconf, so
        ''' the parameter names do not describe those inputs.
        ''' </summary>
        Public Function CSA_Vs_COL(ByRef Av__dvc As Double, ByRef Fc As Double, ByRef fy As Double, ByRef dvc As Double, ByRef E_n As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef UnitType As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Theta As Double
            Dim Vc__Vs__ As Double

            If E_n = BinaryResources.GetDouble(8) Then

                Vc__Vs__ = UnitType.Ratio * Fc * fy * dvc / Av__dvc

                Report.Add_FractionTwoByOne(TextDecoder.Decode("", 60607), TextDecoder.Decode("", 62433), TextDecoder.Decode("", 59322), TextDecoder.Decode("", 57427), "", TextDecoder.Decode("", 59341), TextDecoder.Decode("", 61852), "", TextDecoder.Decode("", 60937), "", "", CStr(Round(Vc__Vs__, BinaryResources.GetInt(2))), UnitType.Material & TextDecoder.Decode("", 58688))
            Else
                ' θ is in radians. Because the arctangent is taken of a positive ratio, θ lies
                ' between 0 and π/2.
                Theta = Atan(BinaryResources.GetDouble(IndexSeventeen) * Av__dvc / dvc)
                Report.Add_TwoParameterFraction(TextDecoder.Decode("", 60747), "", TextDecoder.Decode("", 58457), TextDecoder.Decode("", 57427), TextDecoder.Decode("", 62178), "", CStr(Round(BinaryResources.GetDouble(IndexSeventeen) * Av__dvc / dvc)), TextDecoder.Decode("", 63717))

                ' The angle is printed after scaling by the ratio of resources 90 and 10.
                Report.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, "", TextDecoder.Decode("", 62370), CStr(Round(Theta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 57951))

                ' For θ between 0 and π/2, the sum sin θ + cos θ lies between 1 and about 1.414,
                ' reaching the top value at θ = π/4. The inclined result can therefore be up to
                ' about 41 percent higher.
                Vc__Vs__ = UnitType.Ratio * Fc * fy * (Sin(Theta) + Cos(Theta)) * dvc / Av__dvc

                Report.Add_FractionTwoByOne(TextDecoder.Decode("", 60607), TextDecoder.Decode("", 62433), TextDecoder.Decode("", 59322), TextDecoder.Decode("", 60463), "", TextDecoder.Decode("", 59341), TextDecoder.Decode("", 61852), "", TextDecoder.Decode("", 60937), TextDecoder.Decode("", 57427), "", CStr(Round(Vc__Vs__, BinaryResources.GetInt(2))), UnitType.Material)
            End If

            Return Vc__Vs__

        End Function

    End Class

End Module
