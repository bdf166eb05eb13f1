Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
#Region "AISC 360-16"

        ''' <summary>
        ''' Finds the critical compressive stress Fcr, writes each step to CurrentReport, and
        ''' returns Fcr times Loads.Thickness. It forms three slenderness ratios, keeps the largest,
        ''' and gets Fcr from the E3/E4 routine. For a Type other than BinaryResources.GetInt(0), it
        ''' then scales Fcr by RHOsLamda/A, where RHOsLamda is built from two AISC_360_EQ_E7_3
        ''' results. That one Type instead scales by a web-slenderness term RI. WebIsCompact and
        ''' FlangeIsCompact must already be set, since the branches read them.
        ''' </summary>
        Public Function Fu_Comp_AISC_360_16(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Member As SteelBeamXml.BeamCheckData, ByRef Loads As SteelCodes.SteelCode, ByRef FsSide As String, ByRef CurrentReport As FormulaFormatting.FractionBuilder) As Double
            Dim RX1 As Double, RY1 As Double, RT1 As Double, RZ1 As Double
            Dim Fcr As Double
            Dim Str_Cal As String

            Str_Cal = TextDecoder.Decode("", 58081)
            CurrentReport.Formulas.Add(TextDecoder.Decode("", 62936) & Str_Cal & TextDecoder.Decode("", 62916))

            ' The three ratios share one BinaryResources scale factor: RX1 uses Kx·Lb over rX, RY1
            ' uses Ky·Ly over rY, and RT1 uses Kx·Lx, also over rX.
            RX1 = Member.Kx * Member.Lb * BinaryResources.GetDouble(95) / Section.rX
            RY1 = Member.Ky * Member.Ly * BinaryResources.GetDouble(95) / Section.rY
            RT1 = Member.Kx * Member.Lx * BinaryResources.GetDouble(95) / Section.rX

            ' Copies are kept before RX1 is overwritten by the maximum. They go to the E3/E4
            ' routine in the order RT1, RY1, RX1, where a Type 3 section uses them as separate
            ' slenderness values.
            Dim RX1Used As Double = RX1, RY1Used As Double = RY1, RT1Used As Double = RT1
            CurrentReport.Formulas.Add(TextDecoder.Decode("", 63216) & Math.Round(RX1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62916))
            CurrentReport.Formulas.Add(TextDecoder.Decode("", 63540) & Math.Round(RY1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62916))
            CurrentReport.Formulas.Add(TextDecoder.Decode("", 62194) & Math.Round(RT1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62916))

            ' The governing slenderness is the largest of the three: with RX1 = 60, RY1 = 95 and
            ' RT1 = 40, both maxima leave 95, which RZ1 carries into every Fcr call.
            RX1 = Math.Max(RX1, RY1)
            RX1 = Math.Max(RX1, RT1)
            RZ1 = RX1
            Str_Cal = TextDecoder.Decode("", 59331) & Math.Round(RX1, BinaryResources.GetInt(2))
            CurrentReport.Formulas.Add(TextDecoder.Decode("", 62936) & Str_Cal & TextDecoder.Decode("", 62916))

            Str_Cal = TextDecoder.Decode("", 60537)
            CurrentReport.Formulas.Add(TextDecoder.Decode("", 62936) & Str_Cal & TextDecoder.Decode("", 62916))

            ' Each flag is first reduced to 1 when positive and 0 otherwise, then compared with
            ' BinaryResources.GetInt(1). FsSide goes in ByRef as PageNote, so the caller's string
            ' is replaced by the routine's equation note.
            If If(Section.WebIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) And If(Section.FlangeIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                CurrentReport.Formulas.Add(TextDecoder.Decode("", 62131) & Math.Round(RY1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62916))

                Fcr = AISC_360_16_Fcr_E3_E4(RZ1, Section, Member, FsSide, CurrentReport.Formulas, RT1Used, RY1Used, RX1Used, TextDecoder.Decode("", 60251))
            End If
            Dim Arm_Cox As Double, Arm_Coy As Double
            Dim Lambda_WEB As Double, Lambda_WEB_p As Double, Lambda_Flange As Double, Lambda_Flange_p As Double
            Dim RHOFLANGELamda As Double, RHOFs As Double, RHOs As Double
            Dim RHOWEBLamdaR As Double, RHOFLANGELamdaR As Double, RHO0 As Double, RHOSLamdap As Double, RHOsLamda As Double

            If Section.Type <> BinaryResources.GetInt(0) Then
                ' Either positive flag is enough here, and Fcr is recomputed, replacing any value
                ' from the call above. When neither flag is positive and Type is not GetInt(0), no
                ' call sets Fcr, so it stays 0 and the function returns 0.
                If Section.WebIsCompact > BinaryResources.GetInt(0) Or Section.FlangeIsCompact > BinaryResources.GetInt(0) Then
                    Str_Cal = TextDecoder.Decode("", 60919)
                    CurrentReport.Formulas.Add(TextDecoder.Decode("", 62936) & Str_Cal & TextDecoder.Decode("", 62916))
                    Fcr = AISC_360_16_Fcr_E3_E4(RZ1, Section, Member, FsSide, CurrentReport.Formulas, RT1Used, RY1Used, RX1Used, TextDecoder.Decode("", 60251))
                    ' Arm_Cox and Arm_Coy are BinaryResources constants picked by Type; they reach
                    ' AISC_360_EQ_E7_3 as its Qs and Lambda_rs arguments.
                    Select Case Section.Type
                        Case BinaryResources.GetInt(3)
                            Arm_Cox = BinaryResources.GetDouble(82)
                            Arm_Coy = BinaryResources.GetDouble(1006)
                        Case Else
                            Arm_Cox = BinaryResources.GetDouble(7)
                            Arm_Coy = BinaryResources.GetDouble(969)
                    End Select
                    ' Outputs are positional ByRef: Lambda_WEB receives Lamda, Lambda_WEB_p
                    ' receives Lamda_Flange, Lambda_Flange_p receives Limit_λr_Flange, and
                    ' Lambda_Flange receives Limit_Lambda_r_Web. Types that routine does not list
                    ' leave all four at 0.
                    AISC_360_16_SetLamdasAndLimits(Section, Lambda_WEB, Lambda_WEB_p, Lambda_Flange_p, Lambda_Flange)

                    ' Types GetInt(0) and GetInt(17) take no action, so Fcr stays as the E3/E4
                    ' routine returned it.
                    Select Case Section.Type
                        Case BinaryResources.GetInt(0), BinaryResources.GetInt(17)
                        Case Else
                            CurrentReport.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58794), CStr(Math.Round(Lambda_WEB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62101))

                            CurrentReport.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 63599), CStr(Math.Round(Lambda_WEB_p, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62101))

                            CurrentReport.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 63290), CStr(Math.Round(Lambda_Flange, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62101))

                            CurrentReport.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61450), CStr(Math.Round(Lambda_Flange_p, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62101))

                            ' Fcr is always set by the call above before this division. This value
                            ' is only shown in the two report lines below.
                            RHOFLANGELamda = Lambda_Flange * Math.Sqrt(Section.Fy / Fcr)
                            CurrentReport.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57472),
                                                                                                GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 63290),
                                                                                                "",
                                                                                                TextDecoder.Decode("", 59110),
                                                                                                TextDecoder.Decode("", 61095),
                                                                                                TextDecoder.Decode("", 59110),
                                                                                                TextDecoder.Decode("", 60452),
                                                                                                CStr(Math.Round(RHOFLANGELamda, BinaryResources.GetInt(2))),
                                                                                                TextDecoder.Decode("", 61155),
                                                                                                TextDecoder.Decode("", 60996))
                            CurrentReport.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58627),
                                                                                                GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61450),
                                                                                                "",
                                                                                                TextDecoder.Decode("", 59110),
                                                                                                TextDecoder.Decode("", 61095),
                                                                                                TextDecoder.Decode("", 59110),
                                                                                                TextDecoder.Decode("", 60452),
                                                                                                CStr(Math.Round(RHOFLANGELamda, BinaryResources.GetInt(2))),
                                                                                                TextDecoder.Decode("", 61155),
                                                                                                TextDecoder.Decode("", 60996))
                            ' Arguments map by position: Fn = bf, Lambda = Lambda_WEB_p, Lambda_r
                            ' = Lambda_Flange_p, Qs = Arm_Cox, Lambda_rs = Arm_Coy, Fey = Fcr and
                            ' Fez = Fy. When Lambda_WEB_p <= Lambda_Flange_p, the call returns bf
                            ' unchanged.
                            RHOFs = AISC_360_EQ_E7_3(Section.bf, Lambda_WEB_p, Lambda_Flange_p, Arm_Cox, Arm_Coy, Fcr, Section.Fy, CurrentReport, TextDecoder.Decode("", 58750))
                            ' These are default thicknesses and coefficients. Type GetInt(3) swaps
                            ' both thicknesses to tP and replaces RHOSLamdap, and Type GetInt(18)
                            ' replaces RHO0, so these overrides must follow the defaults.
                            RHOWEBLamdaR = Section.tf
                            RHOFLANGELamdaR = Section.tw
                            RHO0 = BinaryResources.GetDouble(11)
                            RHOSLamdap = BinaryResources.GetDouble(9)
                            If Section.Type = BinaryResources.GetInt(3) Then
                                RHOWEBLamdaR = Section.tP
                                RHOFLANGELamdaR = Section.tP
                                RHOSLamdap = BinaryResources.GetDouble(11)
                            End If
                            If Section.Type = BinaryResources.GetInt(18) Then
                                RHO0 = BinaryResources.GetDouble(9)
                            End If
                            CurrentReport.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59110), CStr(Math.Round(RHO0, BinaryResources.GetInt(3))), "")
                            CurrentReport.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 57674), CStr(Math.Round(RHOSLamdap, BinaryResources.GetInt(3))), "")
                            ' Fe here is D less RHO0 times RHOWEBLamdaR. It is passed as Fn, so it
                            ' comes back unchanged when Lambda_WEB <= Lambda_Flange_p.
                            Dim Fe As Double = Section.D - RHO0 * RHOWEBLamdaR
                            RHOs = AISC_360_EQ_E7_3(Fe, Lambda_WEB, Lambda_Flange_p, Arm_Cox, Arm_Coy, Fcr, Section.Fy, CurrentReport, TextDecoder.Decode("", 60504))

                            ' The combined term adds two products, each pairing an E7 result with
                            ' a thickness and a coefficient. Fcr is then scaled by its ratio to A:
                            ' if RHOsLamda comes to 0.9·A, Fcr drops by 10 percent.
                            RHOsLamda = RHOSLamdap * RHOs * RHOFLANGELamdaR + RHO0 * RHOFs * RHOWEBLamdaR
                            CurrentReport.Add_SimpleEqual(TextDecoder.Decode("", 62485),
                                                          TextDecoder.Decode("", 63557),
                                                          TextDecoder.Decode("", 59698) & Math.Round(RHOsLamda, BinaryResources.GetInt(2)),
                                                          TextDecoder.Decode("", 63335))
                            Fcr *= RHOsLamda / Section.A
                            CurrentReport.Add_FractionSimple(TextDecoder.Decode("", 57804), TextDecoder.Decode("", 60452), TextDecoder.Decode("", 62485), TextDecoder.Decode("", 63557),
                                                             TextDecoder.Decode("", 62485),
                                                             TextDecoder.Decode("", 58811), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57421))
                    End Select
                End If
            Else
                ' On the Type GetInt(0) path, the slenderness is D over tP, and both limits are
                ' linear in E/Fy rather than in its square root.
                Dim lambdaweb As Double = Section.D / Section.tP
                Dim lambdaWebP As Double = BinaryResources.GetDouble(970) * Section.E / Section.Fy
                Dim lambdaWebr As Double = BinaryResources.GetDouble(23) * Section.E / Section.Fy

                ' This path uses AISC_360_22_Fcr_E3_E4, which takes the whole FractionBuilder
                ' rather than its Formulas list.
                Fcr = AISC_360_22_Fcr_E3_E4(RZ1, Section, Member, FsSide, CurrentReport, RT1Used, RY1Used, RX1Used, TextDecoder.Decode("", 62457))
                CurrentReport.Add_FractionSimple(TextDecoder.Decode("", 59637), TextDecoder.Decode("", 58334), TextDecoder.Decode("", 60631), "",
                                                 TextDecoder.Decode("", 59110), TextDecoder.Decode("", 61095), CStr(Math.Round(lambdaWebP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58772))
                CurrentReport.Add_FractionSimple(TextDecoder.Decode("", 59637), TextDecoder.Decode("", 58631), TextDecoder.Decode("", 62555), "",
                                                 TextDecoder.Decode("", 59110), TextDecoder.Decode("", 61095), CStr(Math.Round(lambdaWebr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58772))
                CurrentReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58811), TextDecoder.Decode("", 60504), "",
                                                 TextDecoder.Decode("", 59783), TextDecoder.Decode("", 58334), CStr(Math.Round(lambdaweb, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61168))
                Dim RI As Double

                ' RI has three zones. At or below lambdaWebP it is A, so Fcr is unchanged. Above
                ' lambdaWebr it is the constant GetDouble(8). Between them it is A times a term
                ' that falls as lambdaweb rises. Fcr is then scaled by RI/A.
                If lambdaweb <= lambdaWebP Then
                    RI = Section.A
                    CurrentReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 62485), TextDecoder.Decode("", 63557), "", "",
                                                           TextDecoder.Decode("", 62485), "", CStr(Math.Round(RI, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58830))
                ElseIf lambdaweb > lambdaWebr Then
                    RI = BinaryResources.GetDouble(8)
                    CurrentReport.Add_SimpleEqual(TextDecoder.Decode("", 62485), TextDecoder.Decode("", 63557), TextDecoder.Decode("", 61626), TextDecoder.Decode("", 63424))
                Else
                    RI = (BinaryResources.GetDouble(1594) * Section.E / (Section.Fy * lambdaweb) + BinaryResources.GetDouble(431)) * Section.A

                    CurrentReport.Add_SimpleEqual(TextDecoder.Decode("", 62485), TextDecoder.Decode("", 63557),
                                                  TextDecoder.Decode("", 62701) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60114) & Math.Round(RI, BinaryResources.GetInt(2)),
                                                  TextDecoder.Decode("", 62984))

                End If
                Fcr *= RI / Section.A
                CurrentReport.Add_FractionSimple(TextDecoder.Decode("", 57804), TextDecoder.Decode("", 60452), TextDecoder.Decode("", 62485), TextDecoder.Decode("", 63557),
                                                 TextDecoder.Decode("", 62485),
                                                 TextDecoder.Decode("", 58811), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57421))
            End If

            ' The array length comes from GetInt(16), and the slots are filled out of order by
            ' index. Slots left unset stay Nothing, which String.Concat treats as empty strings.
            Dim ResultParts(BinaryResources.GetInt(16) - 1) As String
            ResultParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62235)
            ResultParts(BinaryResources.GetInt(0)) = CStr(Math.Round(Loads.Thickness, BinaryResources.GetInt(2)))
            ResultParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60346)
            ResultParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Loads.Thickness * Fcr, BinaryResources.GetInt(3)))
            ResultParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57608)
            CurrentReport.Formulas.Add(String.Concat(ResultParts))
            ' The return value is the same product shown in the report line, but unrounded.
            Fu_Comp_AISC_360_16 = Fcr * Loads.Thickness

        End Function
#End Region

    End Class
End Module
