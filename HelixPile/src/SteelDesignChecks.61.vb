Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Works out the slenderness reduction factor from the moment L and the elastic buckling
        ''' moment Moc, and writes each step to the report builder fy. Moc comes from two terms,
        ''' Mocy from Iyy and Mocz from Cw. Both divide by the square of the same effective length
        ''' Lel. The result is capped by BinaryResources.GetDouble(9). The report shows the value
        ''' before that cap.
        ''' </summary>
        Public Function AS4100_alpha_s(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef Membr As SteelBeamXml.BeamCheckData, ByRef bs As ProjectInfoHelper.ProjectInfo2, ByRef L As Double, ByRef fy As FormulaFormatting.FractionBuilder, Optional Lam As Double = -1) As Double


            ' The effective length is the smaller of Kx * Lx and the unbraced length Lb, in
            ' project units. It is multiplied by bs.Scale so that it matches the units of sec.E
            ' and the section properties.
            Dim Lel As Double = Min(Membr.Kx * Membr.Lx, Membr.Lb) * bs.Scale
            ' A caller-supplied Lam replaces the computed length only when it is above
            ' BinaryResources.GetDouble(8). The default of -1 therefore leaves Lel as computed
            ' from the member data.
            If Lam > BinaryResources.GetDouble(8) Then Lel = Lam * bs.Scale
            Dim LamE As Double = sec.E / BinaryResources.GetDouble(1044)

            ' The report shows LamE before the bs.Ratio scaling on the next line, so the printed
            ' figure and the one used in Moc differ by that factor.
            fy.Add_FractionSimple(TextDecoder.Decode("", 58375), "", "", TextDecoder.Decode("", 58383), "", "", "", TextDecoder.Decode("", 58200), "", "", "", Math.Round(LamE, bs.Style), bs.Solvent)

            ' Scaling LamE here means the LamE * J term in Moc uses the same bs.Ratio factor that
            ' Mocy and Mocz carry.
            LamE *= bs.Ratio
            Dim Cw = sec.Cw
            ' For this section type and the one tested below, the warping constant is replaced by
            ' BinaryResources.GetDouble(8) before Mocz is formed. A line is also added to the
            ' report saying so.
            If sec.Type = BinaryResources.GetInt(18) Then
                fy.Add_SimpleEqual(TextDecoder.Decode("", 63613), TextDecoder.Decode("", 61705), TextDecoder.Decode("", 59262), TextDecoder.Decode("", 60733))
                Cw = BinaryResources.GetDouble(8)
            End If

            If sec.Type = BinaryResources.GetInt(3) Then
                Cw = BinaryResources.GetDouble(8)
                fy.Add_SimpleEqual(TextDecoder.Decode("", 63613), TextDecoder.Decode("", 61705), TextDecoder.Decode("", 59262), TextDecoder.Decode("", 60880))
            End If

            fy.Add_SimpleEqual(TextDecoder.Decode("", 57451), TextDecoder.Decode("", 59897), Math.Round(L, bs.Flags), bs.Packaging & TextDecoder.Decode("", 58810))

            ' Has the form c^n * E * Ratio * Iyy / Lel^n, with c and n taken from BinaryResources.
            ' Because Lel is raised to the same power n, doubling Lel scales Mocy by 1 / 2^n.
            Dim Mocy = BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * sec.E * bs.Ratio * sec.Iyy / Lel ^ BinaryResources.GetDouble(11)

            fy.Add_FractionTwoByOne(TextDecoder.Decode("", 63213), TextDecoder.Decode("", 57951), GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 59556), TextDecoder.Decode("", 60656), TextDecoder.Decode("", 60019), "", TextDecoder.Decode("", 61695), TextDecoder.Decode("", 61933), TextDecoder.Decode("", 59556), Math.Round(Mocy, BinaryResources.GetInt(15)), TextDecoder.Decode("", 58569))
            ' Same form as Mocy, but with the warping constant Cw in place of Iyy. For the section
            ' types handled above, Cw is the substituted value.
            Dim Mocz = BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * sec.E * bs.Ratio * Cw / Lel ^ BinaryResources.GetDouble(11)

            fy.Add_FractionTwoByOne(TextDecoder.Decode("", 63213), TextDecoder.Decode("", 59556), GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 59556), TextDecoder.Decode("", 60656), TextDecoder.Decode("", 61705), "", TextDecoder.Decode("", 61695), TextDecoder.Decode("", 61933), TextDecoder.Decode("", 59556), Math.Round(Mocz, BinaryResources.GetInt(15)), TextDecoder.Decode("", 58569))
            ' Moc = sqrt(Mocy * (LamE * J + Mocz)), divided by bs.Scale to return to the units of
            ' L. A zero Moc makes L / Moc below Infinity or NaN, by Double division rules.
            Dim Moc = Sqrt(Mocy * (LamE * sec.J + Mocz)) / bs.Scale


            fy.Add_SimpleEqual(TextDecoder.Decode("", 57451), TextDecoder.Decode("", 60983), TextDecoder.Decode("", 57568) & Math.Round(Moc, bs.Flags), bs.Packaging & TextDecoder.Decode("", 59526))

            ' The factor has the form k * (sqrt((L / Moc)^n + c) - L / Moc). It falls as L / Moc
            ' grows, so a member with a low buckling moment relative to L gets a smaller factor.
            AS4100_alpha_s = BinaryResources.GetDouble(111) * (Sqrt((L / Moc) ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(43)) - L / Moc)

            fy.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59897), TextDecoder.Decode("", 60451) & Math.Round(AS4100_alpha_s, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59791))

            ' The cap is applied after the report line above, so a report can show a figure above
            ' the value actually returned.
            AS4100_alpha_s = Min(AS4100_alpha_s, BinaryResources.GetDouble(9))
        End Function

        ''' <summary>
        ''' Runs the BS 5950 member check. In order, it classifies the section, checks shear in both
        ''' directions, and reduces the bending strength for shear. It then finds the moment
        ''' capacities, the axial capacity and the combined interaction ratios, writing results to
        ''' Membr, the summary string Bsx and the report fy. Several exits end the run early, and
        ''' only the general path reaches the Bsx summary at SkipPcCalc.
        ''' </summary>
        Private Sub BS5950_Analyze(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef Membr As SteelBeamXml.BeamCheckData, ByRef Load As BeamLoadFunctions.BeamLoad, ByRef bs As ProjectInfoHelper.ProjectInfo2, ByRef R As SteelCodes.SteelCode, ByRef fy As FormulaFormatting.FractionBuilder, ByRef Bsx As String, ByRef EC3_1_5 As Boolean, ByRef print As Boolean)
            Dim i, j, cls As Integer
            Dim Fc, Pcx, Pcy, Moa, Mob, py, PyY, PbX, PbY, Mx, My, Croz, NplRd, Vrd, Mdvyy, AspV, AspY, Mcx, Mcy As Double
            Dim ChkX, ChkY, Res1x, Res1y, Res1P, Res2x, Res2y, Res2P, Ratio1, Ratio2 As Double
            Dim Tu As String



            ' py stays at the section yield strength and is used for the section moduli and axial
            ' capacity. PyY starts equal to it but is later reduced for shear and used for the
            ' bending capacities.
            py = sec.Fy
            PyY = sec.Fy
            Dim Modul As Double
            Modul = sec.E / BinaryResources.GetDouble(104)
            Bsx &= TextDecoder.Decode("", 59057)
            ' Classification sets j, which every later branch compares against
            ' BinaryResources.GetInt values to choose the capacity route.
            BS5950_Classify_Section(sec, Load, bs, cls, j, i, fy, EC3_1_5, print)
            Bsx &= TextDecoder.Decode("", 63265) & j & TextDecoder.Decode("", 62684)

            ' Returning here leaves Membr.StressCheck and the other results as they were before
            ' the call.
            If j = BinaryResources.GetInt(15) Then 'slender section
                Bsx &= TextDecoder.Decode("", 59836)
                fy.Add_SimpleText(TextDecoder.Decode("", 60730))
                Exit Sub
            End If

            fy.Add_TwoParameterFraction(TextDecoder.Decode("", 62157), "", TextDecoder.Decode("", 63574), "", TextDecoder.Decode("", 58287), "", Math.Round(Modul, bs.Style), bs.Solvent)


            ' Load.Offset and Load.Spacing are added to the two moments before the absolute values
            ' are taken. A negative moment plus a positive addition can therefore shrink in
            ' magnitude before Abs.
            Mx = Load.MomentX + Load.Offset
            My = Load.MomentY + Load.Spacing

            Mx = Abs(Mx)
            My = Abs(My)


            Fc = Load.AxialForce


            AspV = BS5950_ShearArea_Avx(sec, fy, bs)
            AspY = BS5950_ShearArea_Avy(sec, fy, bs)

            ' The same shear-capacity routine serves both directions, with the shear area of that
            ' direction. Mdvyy here holds the capacity for ShearY.
            Vrd = BS5950_Shear_VplRD(AspV, py, R, bs, fy, TextDecoder.Decode("", 58197))
            Mdvyy = BS5950_Shear_VplRD(AspY, py, R, bs, fy, TextDecoder.Decode("", 59163))
            Dim VxNcheck, VyCheck As Double
            ' A zero capacity makes these ratios Infinity, or NaN when the shear is also zero, by
            ' Double division rules.
            VxNcheck = Load.ShearX / Vrd
            VyCheck = Load.ShearY / Mdvyy

            fy.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60828), TextDecoder.Decode("", 60059), TextDecoder.Decode("", 61259), TextDecoder.Decode("", 60947), "", TextDecoder.Decode("", 61259), TextDecoder.Decode("", 59124), "", Math.Round(VxNcheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59549))
            fy.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60828), TextDecoder.Decode("", 62273), TextDecoder.Decode("", 61259), TextDecoder.Decode("", 62253), "", TextDecoder.Decode("", 61259), TextDecoder.Decode("", 59236), "", Math.Round(VyCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59549))

            ' The shear result stored is the governing one of the two directions, e.g. 0.4 and 0.7
            ' give 0.7.
            Membr.StressCheckV = Math.Max(VxNcheck, VyCheck)
            fy.Add_TwoParameterMaxComma(TextDecoder.Decode("", 62069), TextDecoder.Decode("", 61259), TextDecoder.Decode("", 59714), TextDecoder.Decode("", 60059), TextDecoder.Decode("", 59714), TextDecoder.Decode("", 62273), Math.Round(Membr.StressCheckV, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59549))


            Dim RhoX, RhoY, Rho As Double
            RhoX = BS5950_ReductionInMomentCap_DueToShear(Load.ShearX, Vrd, fy, TextDecoder.Decode("", 58197))
            RhoY = BS5950_ReductionInMomentCap_DueToShear(Load.ShearY, Mdvyy, fy, TextDecoder.Decode("", 59163))

            ' One reduction factor, the larger of the two directions, is applied to the single
            ' strength PyY used for bending about both axes.
            Rho = Math.Max(RhoX, RhoY)


            If Rho > BinaryResources.GetDouble(8) Then 'reduce yield strength due to transverse shear
                fy.Add_SimpleEqual(TextDecoder.Decode("", 59957), TextDecoder.Decode("", 63091), Math.Round(Rho, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59549))
            End If
            ' The strength becomes PyY * (GetDouble(9) - Rho), floored at GetDouble(8). A large
            ' Rho can therefore drive it to the floor, which the test below treats as no bending
            ' capacity.
            PyY = PyY * (BinaryResources.GetDouble(9) - Rho)
            PyY = Math.Max(PyY, BinaryResources.GetDouble(8))


            If Rho > BinaryResources.GetDouble(8) Then fy.Add_ThreeParameterMerge(TextDecoder.Decode("", 59419), TextDecoder.Decode("", 61246), TextDecoder.Decode("", 61816), TextDecoder.Decode("", 58197), "", "", TextDecoder.Decode("", 60170), TextDecoder.Decode("", 59006), "", "", TextDecoder.Decode("", 62382), TextDecoder.Decode("", 59214), TextDecoder.Decode("", 63091), "", TextDecoder.Decode("", 61358), Math.Round(py, bs.Style), BinaryResources.GetDouble(9), Math.Round(Rho, BinaryResources.GetInt(2)), Math.Round(PyY, bs.Style), bs.Solvent)


            Membr.Utilization = Vrd
            Membr.Deflection = Mdvyy

            ' When the reduced strength is at or below the floor, a fixed utilisation from
            ' BinaryResources.GetDouble(88) is stored. The bending and axial checks are then
            ' skipped without a Bsx summary.
            If PyY <= BinaryResources.GetDouble(8) Then
                Membr.StressCheck = BinaryResources.GetDouble(88)
                Exit Sub
            End If

            ' The effective moduli are formed with the unreduced py, while the buckling moment
            ' capacities below use the shear-reduced PyY.
            Moa = GetEffectiveZxx(sec, py, bs.UnitSystem, fy, bs, j, BinaryResources.GetInt(1) <> 0, EC3_1_5)
            Mob = GetEffectiveZyy(sec, py, bs.UnitSystem, fy, bs, j, BinaryResources.GetInt(1) <> 0, EC3_1_5)

            PbX = BS5950_Moment_Mb_XX(sec, PyY, R, bs, j, BinaryResources.GetDouble(9), fy, TextDecoder.Decode("", 57926), "", Moa)
            PbY = BS5950_Moment_Mb_YY(sec, PyY, R, bs, j, BinaryResources.GetDouble(9), fy, TextDecoder.Decode("", 57926), "", Mob)


            ' Squash load from the gross area and unreduced py, scaled by bs.Ratio into force
            ' units.
            NplRd = sec.A * py * bs.Ratio

            fy.Add_TwoParameterMultiply(TextDecoder.Decode("", 59681), TextDecoder.Decode("", 63067), TextDecoder.Decode("", 58073), TextDecoder.Decode("", 63248), TextDecoder.Decode("", 61816), TextDecoder.Decode("", 58197), Math.Round(NplRd, bs.Style), bs.Material & TextDecoder.Decode("", 60799))


            If j <= BinaryResources.GetInt(3) Then
                BS5950_Moment_Class_1_2_MnyRD_XX(sec, PyY, R, bs, PbX, PbY, Load.AxialForce, NplRd, Mcx, Mcy, fy)
            End If


            ' SlendernessRatio and TorsionalDemand temporarily hold the section moment capacities.
            ' Every path that reaches the summary either keeps or overwrites them.
            Membr.SlendernessRatio = Mcx
            Membr.TorsionalDemand = Mcy
            Dim Ag As Double = sec.A
            Dim Pt As Double

            ' Axial force at or below GetDouble(8) takes the tension route. NplRd is replaced by
            ' the tension resistance.
            If Fc <= BinaryResources.GetDouble(8) Then
                NplRd = EC7_Tension_NplRD(sec, py, R, bs, fy)
                If j <= BinaryResources.GetInt(3) Then
                    ' This route ends the check with the cross-section interaction and stores its
                    ' capacities. It returns before the Bsx summary lines.
                    Membr.StressCheck = BS5950_Combined_Check_Class_1_2(sec, Fc, NplRd, Abs(Mx), Mcx, Abs(My), Mcy, fy, bs, ChkX, ChkY)
                    Membr.Pa = NplRd
                    Membr.SlendernessRatio = ChkX
                    Membr.TorsionalDemand = ChkY
                    Exit Sub
                ElseIf j <> BinaryResources.GetInt(2) Then
                    Membr.Pa = NplRd
                    GoTo SkipPcCalc
                End If
            End If



            Dim b1, b2 As Integer

            ' The boolean flag selects the axis, so b1 and b2 are the strut curves for the two
            ' axes. They are passed together to the compressive strength calculation.
            b1 = BS5950_ReturnBucklingCurve(sec, py, BinaryResources.GetInt(1) <> 0, bs, fy, EC3_1_5, print)
            b2 = BS5950_ReturnBucklingCurve(sec, py, BinaryResources.GetInt(0) <> 0, bs, fy, EC3_1_5, print)

            ' Pt is the compressive resistance used in the first interaction check. Pcx and Pcy
            ' are passed along, and Pcy feeds the second check below.
            Pt = BS5950_Pc_Force(sec, Ag, py, j, b1, b2, bs, fy, Membr, Pcx, Pcy)

            ' The buckling moment capacities replace any class 1/2 values set above, so the
            ' interaction checks below use PbX and PbY.
            Mcx = PbX
            Mcy = PbY
            ' The first check uses GetDouble(9) as the x-axis factor with Abs(Mx) as the moment.
            ' Its allowable moments and force become the stored capacities by default.
            Ratio1 = BS5950_CombinedCheck_General_1(Fc, Pt, BinaryResources.GetDouble(9), Abs(Mx), Mcx, BinaryResources.GetDouble(9), Abs(My), Mcy, fy, bs, Res1x, Res1y, Res1P, PyY, sec.Sxx, sec.Syy)
            ' Setting Ratio2 to Ratio1 makes the final maximum equal Ratio1 whenever the second
            ' check below does not run.
            Ratio2 = Ratio1
            Membr.Pa = Res1P
            Membr.SlendernessRatio = Res1x
            Membr.TorsionalDemand = Res1y

            ' Sections of the listed types, or with sec.T equal to GetDouble(11), also get the
            ' check against the lateral torsional buckling moment Croz.
            If sec.Type = BinaryResources.GetInt(1) Or sec.Type = BinaryResources.GetInt(2) Or sec.T = BinaryResources.GetDouble(11) Or sec.Type = BinaryResources.GetInt(21) Then
                Croz = BS5950_Mbx_Buckling(sec, j, PyY, Membr.Lb, Moa, bs)
                Ratio2 = BS5950_CombinedCheck_General_2(Fc, Pcy, Abs(Mx), BinaryResources.GetDouble(248), Croz, BinaryResources.GetDouble(9), Abs(My), Mcy, fy, bs, Res2x, Res2y, Res2P, PyY, sec.Sxx, sec.Syy)
                ' The second check's capacities replace the first set only when it gives the
                ' higher ratio, so the stored capacities always belong to the governing check.
                If Ratio2 > Ratio1 Then
                    Membr.Pa = Res2P
                    Membr.SlendernessRatio = Res2x
                    Membr.TorsionalDemand = Res2y
                End If
            End If

            ' On this path the result is the larger of the two ratios, e.g. 0.82 and 0.91 give
            ' 0.91.
            Membr.StressCheck = Math.Max(Ratio1, Ratio2)

SkipPcCalc:
            Bsx &= TextDecoder.Decode("", 61275) & Math.Round(Membr.SlendernessRatio, bs.Flags) & bs.Packaging & TextDecoder.Decode("", 62684)
            Bsx &= TextDecoder.Decode("", 57377) & Math.Round(Membr.TorsionalDemand, bs.Flags) & bs.Packaging & TextDecoder.Decode("", 62684)

            Bsx &= TextDecoder.Decode("", 58551) & Math.Round(Membr.StressCheck, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62684)
            Tu = TextDecoder.Decode("", 61150)
            ' The verdict text switches when the rounded-off utilisation passes GetDouble(9). The
            ' comparison uses the unrounded value.
            If Membr.StressCheck > BinaryResources.GetDouble(9) Then Tu = TextDecoder.Decode("", 61217)
            Bsx &= TextDecoder.Decode("", 58157) & Math.Round(Membr.StressCheck, BinaryResources.GetInt(2)) & Tu & TextDecoder.Decode("", 62684)
            fy.Add_SimpleEqual(TextDecoder.Decode("", 59349), "", Math.Round(Membr.StressCheck, BinaryResources.GetInt(2)), Tu)
        End Sub


    End Class

End Module

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ' The combined axial and bending checks that the BS 5950, HK 2021 and IS 800 analyses call:
        ' each returns the utilisation (1 at the limit) and gives back, in the last ByRef arguments,
        ' the capacities that the analyses store with the check.

        ''' <summary>
        ''' Linear interaction N / Nc + m1 M1 / Mc1 + m2 M2 / Mc2 (BS 5950-1 4.8.3.3.1, the
        ''' simplified method: the cross-section and member checks, and with the lateral torsional
        ''' moment and Mb the second one). A1 and A2 are the moment and its equivalent uniform
        ''' moment factor, in either order. ResX and ResY are the largest moments, ResP the largest
        ''' axial force, that meet the check with the other actions as they are.
        ''' </summary>
        Private Function CombinedCheck_Linear(ByVal N As Double, ByVal Nc As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mc1 As Double,
                                              ByVal B1 As Double, ByVal B2 As Double, ByVal Mc2 As Double,
                                              ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double) As Double
            ' Each term guards its capacity, so a zero or negative capacity contributes 0 rather
            ' than dividing by zero.
            Dim TermP As Double = If(Nc > 0, Math.Abs(N) / Nc, 0)
            Dim TermX As Double = If(Mc1 > 0, Math.Abs(A1 * A2) / Mc1, 0)
            Dim TermY As Double = If(Mc2 > 0, Math.Abs(B1 * B2) / Mc2, 0)
            ' The smaller magnitude of each pair is taken as the factor that a returned moment
            ' must be divided by. If either entry of a pair is zero, mx or my is 0 and the
            ' matching result is 0.
            Dim mx As Double = If(Math.Abs(A1) <= Math.Abs(A2), Math.Abs(A1), Math.Abs(A2))
            Dim my As Double = If(Math.Abs(B1) <= Math.Abs(B2), Math.Abs(B1), Math.Abs(B2))
            ' Example: N = 100, Nc = 400, A1 = 1, A2 = 50, Mc1 = 200, B2 = 0. This gives TermP =
            ' 0.25, TermX = 0.25 and TermY = 0. So ResP = 400 * (1 - 0.25) = 300, ResX = 0.75 *
            ' 200 / 1 = 150, ResY = 0, and the function returns 0.5.
            ResP = Math.Max(Nc * (1 - TermX - TermY), 0)
            ' Results are floored at 0, so when the other terms already exceed 1 the remaining
            ' capacity is reported as 0, not as a negative value.
            ResX = If(mx > 0, Math.Max((1 - TermP - TermY) * Mc1 / mx, 0), 0)
            ResY = If(my > 0, Math.Max((1 - TermP - TermX) * Mc2 / my, 0), 0)
            Return TermP + TermX + TermY
        End Function

        Private Function BS5950_CombinedCheck_General_1(ByVal Fc As Double, ByVal Pc As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mcx As Double,
                                                        ByVal B1 As Double, ByVal B2 As Double, ByVal Mcy As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double,
                                                        ByVal py As Double, ByVal Zx As Double, ByVal Zy As Double) As Double
            ' Only the compressive resistance and moment capacities enter the result. The report,
            ' project data, py and moduli are passed but not read here.
            Return CombinedCheck_Linear(Fc, Pc, A1, A2, Mcx, B1, B2, Mcy, ResX, ResY, ResP)
        End Function

        Private Function BS5950_CombinedCheck_General_2(ByVal Fc As Double, ByVal Pcy As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mb As Double,
                                                        ByVal B1 As Double, ByVal B2 As Double, ByVal Mcy As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double,
                                                        ByVal py As Double, ByVal Zx As Double, ByVal Zy As Double) As Double
            ' Identical to the first general check except that the x-axis capacity is the buckling
            ' moment Mb and the axial capacity is Pcy.
            Return CombinedCheck_Linear(Fc, Pcy, A1, A2, Mb, B1, B2, Mcy, ResX, ResY, ResP)
        End Function

        Private Function HK2021_CombinedCheck_General_1(ByVal Fc As Double, ByVal Pc As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mcx As Double,
                                                        ByVal B1 As Double, ByVal B2 As Double, ByVal Mcy As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double,
                                                        ByVal py As Double, ByVal Zx As Double, ByVal Zy As Double) As Double
            ' Gives the same result as BS5950_CombinedCheck_General_1 for the same inputs.
            Return CombinedCheck_Linear(Fc, Pc, A1, A2, Mcx, B1, B2, Mcy, ResX, ResY, ResP)
        End Function

        ''' <summary>
        ''' IS 800 9.3.1.1: N / Nd + My / Mdy + Mz / Mdz; MzRes, MyRes and NRes as in
        ''' CombinedCheck_Linear.
        ''' </summary>
        Private Function IS800_CombinedCheck_Simplified(ByVal N As Double, ByVal Nd As Double, ByVal M1 As Double, ByVal Md1 As Double, ByVal M2 As Double, ByVal Md2 As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef MzRes As Double, ByRef MyRes As Double, ByRef NRes As Double) As Double
            ' Passes 1 as the factor in both pairs, so each moment term is |M| / Md.
            Return CombinedCheck_Linear(N, Nd, 1, M1, Md1, 1, M2, Md2, MzRes, MyRes, NRes)
        End Function

        ''' <summary>
        ''' IS 800 9.3.2.2, member buckling under compression and bending: the larger of
        ''' P / Pdy + Ky My / Mdy + Mz / Mdz and P / Pdz + 0.6 Ky My / Mdy + Kz Mz / Mdz, with the
        ''' design compressive strengths Pd = chi A fy / 1.10 of the two axes (chiZ, chiY) and the
        ''' upper bounds of the interaction factors, K = 1 + 0.8 P / Pd; the equivalent moment
        ''' factors are 1. MzRd, MyRd and NRd are the moment strengths and the smaller compressive
        ''' strength.
        ''' </summary>
        Private Function IS800_CombinedCheck_CompressionBucklingAndBending_9322(ByRef Section As SteelBeamXml.SteelBeamSection, ByVal fy As Double, ByVal SectionClass As Integer,
                                                                                ByVal P As Double, ByVal chiZ As Double, ByVal chiY As Double,
                                                                                ByVal Mz As Double, ByVal Mdz As Double, ByVal My As Double, ByVal Mdy As Double,
                                                                                ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                                                ByRef MzRd As Double, ByRef MyRd As Double, ByRef NRd As Double,
                                                                                ByRef Check As SteelBeamXml.BeamCheckData, ByVal LtbEndFactor As Double, ByVal ChiLT As Double) As Double
            Const GammaM0 As Double = 1.1
            ' Example: chiZ = 0.5, chiY = 0.8, A = 5000, fy = 250, Info.Ratio = 0.001. This gives
            ' Pdz = 625 / 1.1 ≈ 568.2 and Pdy = 1000 / 1.1 ≈ 909.1.
            Dim Pdz As Double = chiZ * Section.A * fy * Info.Ratio / GammaM0
            Dim Pdy As Double = chiY * Section.A * fy * Info.Ratio / GammaM0
            Dim TermMz As Double = If(Mdz > 0, Math.Abs(Mz) / Mdz, 0)
            Dim TermMy As Double = If(Mdy > 0, Math.Abs(My) / Mdy, 0)
            ' Continuing with P = 500: ny ≈ 0.55 and nz ≈ 0.88, so Ky = 1.44 and Kz ≈ 1.704. Zero
            ' strengths give zero terms.
            Dim ny As Double = If(Pdy > 0, Math.Abs(P) / Pdy, 0)
            Dim nz As Double = If(Pdz > 0, Math.Abs(P) / Pdz, 0)
            Dim Ky As Double = 1 + 0.8 * ny
            Dim Kz As Double = 1 + 0.8 * nz
            MzRd = Mdz
            MyRd = Mdy
            ' The axial strength reported is the smaller of the two axes, i.e. the one about which
            ' the member buckles first.
            NRd = Math.Min(Pdy, Pdz)
            ' With TermMy = 0.2 and TermMz = 0.1, the first expression is 0.55 + 0.288 + 0.1 =
            ' 0.938. The second is 0.88 + 0.173 + 0.170 ≈ 1.223, which is returned.
            Return Math.Max(ny + Ky * TermMy + TermMz, nz + 0.6 * Ky * TermMy + Kz * TermMz)
        End Function

        ''' <summary>
        ''' Compressive strength pc at slenderness Lamda for a steel of design strength py, from the
        ''' strut curve chosen (BS 5950-1 Table 24), numbered as BS5950_ReturnBucklingCurve gives
        ''' them; its interpolation between curves b and c takes the mean of the two.
        ''' </summary>
        Private Function BS5950_Return_pc(ByVal Lamda As Double, ByVal py As Double, ByVal BucklingCurve As Integer, ByRef Info As ProjectInfoHelper.ProjectInfo2) As Double
            ' Cases are tested in order, so if two of these keys coincide the earlier case wins.
            Select Case BucklingCurve
                Case BinaryResources.GetInt(1)
                    Return BS5950_Return_pc_from_Lamda_Curve_A(py, Lamda)
                Case BinaryResources.GetInt(0)
                    Return BS5950_Return_pc_from_Lamda_Curve_B(py, Lamda)
                Case BinaryResources.GetInt(3)
                    Return BS5950_Return_pc_from_Lamda_Curve_C(py, Lamda)
                Case BinaryResources.GetInt(2)
                    Return BS5950_Return_pc_from_Lamda_Curve_D(py, Lamda)
                Case BinaryResources.GetInt(15)
                    ' Takes the mean of curves B and C, e.g. 180 and 160 give 170.
                    Return (BS5950_Return_pc_from_Lamda_Curve_B(py, Lamda) + BS5950_Return_pc_from_Lamda_Curve_C(py, Lamda)) / 2
            End Select
            ' Any curve number not listed falls back to curve D.
            Return BS5950_Return_pc_from_Lamda_Curve_D(py, Lamda)
        End Function
    End Class
End Module
