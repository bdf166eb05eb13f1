Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Works out the shear capacity of a circular column. The concrete area is capped and the
        ''' effective depth given a lower bound; a table stress comes from the longitudinal steel
        ''' ratio, with an optional axial increase. Stirrup capacity, the maximum-stress limit, the
        ''' required stirrup force with its minimum and the spacing limits follow, plus spiral
        ''' volumetric-ratio checks when b_Vus holds. Returns the combined capacity gamma_s, and
        ''' passes out redesign flags, Remarks and the spacing limit (through Vus) by ByRef.
        ''' </summary>
        Public Function IS456_2000_Vu_CIRCOL(ByRef beam As SectionModule.ConcreteSection, p_Mu As Double, Vu As Double, ByRef b_Vus As Boolean,
                                     ByRef b_redesign_SectionUS As Boolean, ByRef Remarks As String, ByVal intUnit As Integer,
                                     ByRef Vus As Double, ByRef b_PartialSafety As Boolean, ByRef causehead As ConcreteCodeDefaults.ConcreteCode, ByVal N As Double, ByRef b_AxialCheck As Boolean,
                                     ByRef CalcSteps As FormulaFormatting.FractionBuilder, ByRef Rebar As ProjectInfoHelper.ProjectInfo2) As Double
            ' Fst is the spacing limit, assigned only when Vu_concc exceeds the threshold (and
            ' possibly capped again in the spiral branch). It leaves through Vus, keeping its
            ' default on other paths.
            Dim Fst As Double
            ' Created only when intUnit differs from the reference index; the back-conversion at
            ' the end uses the same test.
            Dim unit_con As UnitConversions.UnitConversion
            Dim dc_ As Double, Mu_user As Double
            Dim Ast As Double, tau_ck As Double
            Dim Du As Double
            Dim d As Double
            Dim InitialBeam As SectionModule.ConcreteSection
            Dim Fyd As Double, Fy_tens_comp As Double
            Dim Vus_tmp As Double, Vw As Double, gamma_s As Double, Vu_concc As Double
            Dim ReinfDesc As ProjectInfoHelper.ProjectInfo2
            Dim db As Double, Tc_tmp As Double, Taured As Double, css_conc As Double
            Dim MinVsFt As Double, AvMin As Double
            Dim AxialIncrPerc As Double, VusSis As Double, VusFlag As Double
            Dim OtherRebar As Double, d_tmp As Double, LoadValue As Double
            Dim YoungB As Double, Vsheary As Double

            ' Du is the vertical stirrup spacing; this is the spacing compared with Fst and passed
            ' to every stirrup helper here.
            Du = beam.ShearSpacingVertical
            ' Unit conversion is applied to the copy InitialBeam, not to beam. Ast, however, is
            ' read from beam's stirrup bar times a constant, and is then scaled separately.
            InitialBeam = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            beam.Copy(InitialBeam)
            Ast = beam.ShearRebar.SteelArea * BinaryResources.GetDouble(DepthDivisor)
            ' Despite its name, Fy_tens_comp holds the gross section area. It is scaled to working
            ' units here and capped by a height-based term below.
            Fy_tens_comp = InitialBeam.Area
            If intUnit <> BinaryResources.GetInt(3) Then
                unit_con = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(intUnit - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(0)))

                InitialBeam.ModifyUnits(unit_con, BinaryResources.GetInt(1) <> 0)
                Vu = Vu * unit_con.PoissonRatio
                N = N * unit_con.PoissonRatio
                p_Mu = p_Mu * unit_con.Moment
                Du = Du * unit_con.Dx
                Ast = Ast * unit_con.CrossSectionArea
                Fy_tens_comp = Fy_tens_comp * unit_con.CrossSectionArea
            End If

            ' dc_ is only reported; Mu_user multiplies the stirrup capacity in the way Ve_factor
            ' does for rectangular columns.
            dc_ = causehead.AllowShear
            Mu_user = BinaryResources.GetDouble(1884)

            Fyd = InitialBeam.SteelYieldStrength
            CalcSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 59024), "Stress Block Factor, ", TextDecoder.Decode("", 60251), "", beam.ShearRebar.Name, "", CStr(Math.Round(Ast, BinaryResources.GetInt(IndexFifteen))), TextDecoder.Decode("", 62234))
            CalcSteps.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 57462), CStr(Math.Round(dc_, BinaryResources.GetInt(2))), "")

            ' The area is capped at a constant times Height raised to a constant power, over
            ' another constant. The smaller value serves as the shear area for the concrete
            ' capacity, axial factor, maximum stress and minimum stirrup checks.
            Fy_tens_comp = Math.Min(Fy_tens_comp, BinaryResources.GetDouble(10) * InitialBeam.Height ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen))
            ' d is first the height minus a multiple of the first top bar's centre coordinate. It
            ' is then raised to at least a fraction of the height; for example, 450 against a
            ' height term of 480 gives 480.
            d = InitialBeam.Height - BinaryResources.GetDouble(DepthDivisor) * InitialBeam.RStop(BinaryResources.GetInt(1)).CentreCoord
            CalcSteps.Add_TwoParameterSubtract(TextDecoder.Decode("", 63539), TextDecoder.Decode("", 57462), TextDecoder.Decode("", 58990), "", TextDecoder.Decode("", 59130), "", CStr(Math.Round(d, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61531))

            d = Math.Max(d, BinaryResources.GetDouble(155) * InitialBeam.Height)


            CalcSteps.Add_TwoParameterMaxComma(TextDecoder.Decode("", 63539), TextDecoder.Decode("", 57462), TextDecoder.Decode("", 59633), "", TextDecoder.Decode("", 59732), "", CStr(Math.Round(d, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58812))

            ' Called with the final d; nothing here stores its result.
            InitialBeam.Return_ACI_pw(d)

            ' tau_ck uses the same expression as the area cap, but with d in place of Height. It
            ' divides the longitudinal steel area to form db and is passed to the minimum
            ' spiral-ratio helper.
            tau_ck = BinaryResources.GetDouble(10) * d ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)

            CalcSteps.Add_SimpleEqual(TextDecoder.Decode("", 61952), TextDecoder.Decode("", 57510), CStr(Math.Round(tau_ck, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62234))

            ReinfDesc = Nothing
            ProjectInfoHelper.ResetProjectInfo(ReinfDesc, BinaryResources.GetInt(3))
            ' db is the total longitudinal bar area over tau_ck; for example 3000 over 150000
            ' gives 0.02, which sets the table stress.
            db = InitialBeam.ReturnTotalLongBarArea() / tau_ck

            Tc_tmp = IS456_TcTable19_MPA(db, InitialBeam.ConcreteStrength)

            CalcSteps.Add_SimpleEqual(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63088), CStr(Math.Round(Tc_tmp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59968))

            ' The axial increase applies only when b_AxialCheck is set and N exceeds the
            ' threshold, and it uses the capped area.
            If b_AxialCheck AndAlso N > BinaryResources.GetDouble(8) Then
                AxialIncrPerc = IS456_ShearIncreaseAxial(N, Fy_tens_comp, InitialBeam.ConcreteStrength, ReinfDesc)
                CalcSteps.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, "", CStr(Math.Round(AxialIncrPerc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62033))

                Tc_tmp = Tc_tmp * AxialIncrPerc
                CalcSteps.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63088), GeometryHelpers.ConfigTextTen, "", GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63088), CStr(Math.Round(Tc_tmp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62219))

            End If

            ' Concrete capacity is stress times the capped area times ReinfDesc.Ratio.
            Vw = Tc_tmp * Fy_tens_comp * ReinfDesc.Ratio

            CalcSteps.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 63088), CStr(Math.Round(dc_, BinaryResources.GetInt(2))), "", CStr(Math.Round(Tc_tmp, BinaryResources.GetInt(2))), "", CStr(Math.Round(Vw, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61390))

            ' VusFlag is derived from comparing b_Vus with a resource constant and passed to
            ' IS456_Vs_COL. b_Vus is then overwritten from a comparison on VusFlag, and this later
            ' value decides whether the spiral checks run.
            VusFlag = -If(CUInt(If(b_Vus, 1, 0)) > CUInt(BinaryResources.GetInt(1)), 1, 0)
            VusSis = IS456_Vs_COL(Du, Ast, Fyd, d, VusFlag, CalcSteps, ReinfDesc)
            b_Vus = (If(VusFlag = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
            ' The factored stirrup capacity; for example a factor of 0.9 on 100 gives 90.
            Vus_tmp = Mu_user * VusSis

            CalcSteps.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59762), CStr(Math.Round(Mu_user, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59762), CStr(Math.Round(Vus_tmp, ReinfDesc.Style)), ReinfDesc.Material)

            ' The maximum stress times the capped area times Ratio gives css_conc, the upper limit
            ' on the combined capacity.
            Taured = IS456_TcMaxMPa(InitialBeam.ConcreteStrength)
            CalcSteps.Add_SimpleEqual(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63485), CStr(Math.Round(Taured, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59702))
            css_conc = Taured * Fy_tens_comp * ReinfDesc.Ratio
            CalcSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59829), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 63485), TextDecoder.Decode("", 58501), TextDecoder.Decode("", 57952), CStr(Math.Round(css_conc, ReinfDesc.Style)), ReinfDesc.Material & TextDecoder.Decode("", 61207))
            ' Combined capacity, for example 90 + 70 = 160, compared with css_conc next.
            gamma_s = Vus_tmp + Vw
            CalcSteps.Add_TwoParameterAdd(TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59510), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59762), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 63088), CStr(Math.Round(gamma_s, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63333))
            ' Over the limit, the section is flagged for redesign, Remarks is appended and gamma_s
            ' returns as the sum. Fst is not assigned on this path.
            If gamma_s > css_conc Then
                b_redesign_SectionUS = BinaryResources.GetInt(1) <> 0
                CalcSteps.Add_SimpleEqual(TextDecoder.Decode("", 63216) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59762), CStr(Math.Round(Vus_tmp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60407))
                CalcSteps.Add_SimpleText("Section is already over reinforced in shear")
                Remarks = Remarks & "; and Section is already over reinforced in Shear"
            Else
                ' This is a note only; the subtraction below runs whatever its outcome.
                If Math.Abs(Vu) > Vw Then
                    CalcSteps.Add_SimpleText(TextDecoder.Decode("", 63663) & CStr(Math.Round(Vu, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59696))
                End If

                ' The required stirrup force uses the absolute shear; for example Vu -150 with Vw
                ' 70 gives 80.
                Vu_concc = Math.Abs(Vu) - Vw

                CalcSteps.Add_TwoParameterSubtract(TextDecoder.Decode("", 61526), TextDecoder.Decode("", 60336), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59817), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 63088), CStr(Math.Round(Vu_concc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63333))
                ' Unlike the rectangular method, the minimum is computed on every path past the
                ' limit check, with no reduction case.
                MinVsFt = IS456_MinVsReq(Fy_tens_comp, Fyd, ReinfDesc, CalcSteps, Du)

                Vu_concc = Math.Max(Vu_concc, MinVsFt)
                CalcSteps.Add_TwoParameterMaxComma(TextDecoder.Decode("", 57937), TextDecoder.Decode("", 57950), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 60336), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59903), CStr(Math.Round(Vu_concc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63333))

                ' When the stirrup capacity is below the requirement, the redesign flag is set and
                ' gamma_s is replaced by a resource constant. Spacing and spiral checks are
                ' skipped.
                If Vus_tmp < Vu_concc Then
                    b_redesign_SectionUS = BinaryResources.GetInt(1) <> 0
                    CalcSteps.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59689), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59762), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 63088), CStr(Math.Round(gamma_s, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63333))
                    CalcSteps.Add_SimpleText(TextDecoder.Decode("", 59337))

                    gamma_s = BinaryResources.GetDouble(8)
                Else
                    ' The limit is the smaller of a multiple of d and a fixed cap, then also a
                    ' multiple of the first top bar's diameter.
                    If Vu_concc > BinaryResources.GetDouble(8) Then
                        Fst = Math.Min(BinaryResources.GetDouble(234) * d, BinaryResources.GetDouble(195))
                        CalcSteps.Add_TwoParameterMinComma(TextDecoder.Decode("", 60574), TextDecoder.Decode("", 59829),
                                                TextDecoder.Decode("", 61043), "", TextDecoder.Decode("", 62868), "", CStr(Math.Round(Fst, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58812))
                        OtherRebar = BinaryResources.GetDouble(487) * InitialBeam.RStop(BinaryResources.GetInt(1)).Bar.Diameter
                        Fst = Math.Min(Fst, OtherRebar)
                        CalcSteps.Add_TwoParameterMinComma(TextDecoder.Decode("", 60574), TextDecoder.Decode("", 59829),
                                                TextDecoder.Decode("", 59058), TextDecoder.Decode("", 59829), TextDecoder.Decode("", 63611), "", CStr(Math.Round(Fst, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58812))
                    End If
                    ' The spiral checks recompute d without the earlier height-based lower bound,
                    ' so this d can be smaller than the one used for the stress. YoungB is the
                    ' provided spiral ratio from SpiralVolumetricRatio.
                    If b_Vus Then
                        d = InitialBeam.Height - BinaryResources.GetDouble(DepthDivisor) * InitialBeam.RStop(BinaryResources.GetInt(1)).CentreCoord
                        d_tmp = d - Math.Sqrt(Ast / BinaryResources.GetDouble(DepthDivisor)) * BinaryResources.GetDouble(IndexFifteen) / BinaryResources.GetDouble(10)
                        LoadValue = Ast * BinaryResources.GetDouble(IndexSeventeen)
                        YoungB = SpiralVolumetricRatio(d_tmp, d, LoadValue, Du)
                        ' When demand exceeds a multiple of the remaining margin (css_conc - Vw),
                        ' the spacing limit is capped further at a fixed constant.
                        If Vu_concc > BinaryResources.GetDouble(IndexSeventeen) * (css_conc - Vw) Then
                            CalcSteps.Add_SimpleText("Excess Shear Stress greatly exceeds shear capacity of the Section hence Ultimate diagonal compressive strength of the section has to be checked and if found to be under capacity")
                            Fst = Math.Min(Fst, BinaryResources.GetDouble(245))
                            CalcSteps.Add_TwoParameterMinComma(TextDecoder.Decode("", 60574), TextDecoder.Decode("", 59829),
                                                    TextDecoder.Decode("", 59058), TextDecoder.Decode("", 59829), TextDecoder.Decode("", 61607), "", CStr(Math.Round(Fst, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58812))
                        End If
                        ' Vsheary, the minimum spiral ratio, comes from the capped area, tau_ck
                        ' and both strengths. If the provided ratio is below it, gamma_s becomes a
                        ' constant and the jump skips the spacing and minimum-area checks.
                        Vsheary = IS456_2000_MinSpiralVolumeRatioUSunits(Fy_tens_comp, tau_ck, InitialBeam.ConcreteStrength, InitialBeam.SteelYieldStrength)
                        CalcSteps.Add_SimpleEqual(TextDecoder.Decode("", 58007), TextDecoder.Decode("", 59903), CStr(Math.Round(Vsheary, BinaryResources.GetInt(IndexSixteen))), TextDecoder.Decode("", 61736))
                        If YoungB < Vsheary Then
                            b_redesign_SectionUS = BinaryResources.GetInt(1) <> 0
                            CalcSteps.Add_SimpleText("Column needs to be redesigned in torsion (due to low spiral area ratio")
                            gamma_s = BinaryResources.GetDouble(8)
                            GoTo performdrift
                        End If
                    End If
                    ' When the spacing exceeds Fst, both redesign and partial-safety flags are set
                    ' and gamma_s keeps the full sum. On paths where Fst was never assigned, its
                    ' default is the limit used here.
                    If Du > Fst Then
                        b_redesign_SectionUS = BinaryResources.GetInt(1) <> 0
                        b_PartialSafety = BinaryResources.GetInt(1) <> 0
                        gamma_s = Vus_tmp + Vw
                        Remarks = Remarks & TextDecoder.Decode("", 58870)
                        CalcSteps.Add_SimpleText(TextDecoder.Decode("", 58079))
                        CalcSteps.Add_SimpleText("Section is already over reinforced in shear")
                    Else
                        ' Minimum stirrup area is computed with the Rebar table passed in by the
                        ' caller, not with ReinfDesc.
                        AvMin = IS456_MinAsReq(Fy_tens_comp, Du, Fyd, Rebar, CalcSteps)

                        If Ast < AvMin Then
                            b_redesign_SectionUS = BinaryResources.GetInt(1) <> 0
                            CalcSteps.Add_SimpleText("Column Section Longitudinal Reinforcement is lower than Minimum Code Requirement" &
                                                        Chr(44) & " hence the column needs to be redesigned")

                            ' Remarks is replaced rather than appended, so earlier remark text is
                            ' lost on this path.
                            Remarks = "Minimum Column longitudinal bars criteria has not been met" &
                            "; Thus Column needs " & Chr(10) &
                            "to be redesigned"

                            b_redesign_SectionUS = BinaryResources.GetInt(1) <> 0
                        Else
                            ' The only path that clears the redesign flag and returns the full
                            ' Vus_tmp + Vw after all checks.
                            b_redesign_SectionUS = BinaryResources.GetInt(0) <> 0

                            gamma_s = Vus_tmp + Vw
                            CalcSteps.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59689), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59762), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 63088), CStr(Math.Round(gamma_s, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58285))
                        End If
                    End If
                End If
            End If
' The jump target from the spiral-ratio failure; every path continues here for output and
' conversion.
performdrift:

            ' Vus returns the spacing limit, not a force.
            Vus = Fst

            If intUnit <> BinaryResources.GetInt(3) Then
                ' Capacity and spacing are multiplied by a resource constant over the same
                ' PoissonRatio and Dx factors used on entry.
                gamma_s = gamma_s * (BinaryResources.GetDouble(9) / unit_con.PoissonRatio)
                Vus = Vus * (BinaryResources.GetDouble(9) / unit_con.Dx)
                CalcSteps.Add_SimpleEqual("But Shear Force in Column, ", TextDecoder.Decode("", 59829), CStr(Math.Round(Fst, Rebar.Alignment)), Rebar.Finish)
                CalcSteps.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57937), TextDecoder.Decode("", 59689), CStr(Math.Round(gamma_s, BinaryResources.GetInt(2))), Rebar.Material)
            End If

            ' Returns the sum on the limit-exceeded, spacing-failure and passing paths, and the
            ' resource constant on the under-capacity and spiral-failure paths.
            IS456_2000_Vu_CIRCOL = gamma_s
        End Function

    End Class
End Module
