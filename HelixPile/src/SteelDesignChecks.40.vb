Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes a nominal flexural capacity for a rectangular bar. A branch first chooses the
        ''' slenderness lamda_f, the dimensions Lp and Lr, and the moment Mp_f. lamda_f is then
        ''' compared with two limits built from E / Fy, and the matching regime gives Fcr. Fcr is
        ''' capped by MnPy and scaled by a resource factor. Every step is also written to Report,
        ''' whose rounded figures are for display only; the returned value is unrounded. None of the
        ''' ByRef arguments is reassigned.
        ''' </summary>
        Public Function AASHTO_9TH_RECT_BARS_Mnx(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef Mem As SteelBeamXml.BeamCheckData, ByRef Load As ProjectInfoHelper.ProjectInfo2, ByRef Report As FormulaFormatting.FractionBuilder, ByRef MajorAxes As Boolean) As Double

            Dim lamda_f As Double
            Dim Fcr As Double
            ' Effective unbraced length used by every slenderness formula below; for example, Lb
            ' 120, Kx 1 and Scale 1 give 120.
            Dim Lp_in As Double = Mem.Lb * Mem.Kx * Load.Scale
            Dim Lp, Lr As Double
            Dim Mp_f As Double
            Dim LTB As Double
            Dim MnPy As Double

            'F2-Y MEMBER WITH COMPACT SYMMETRIX
            If Sec.Type = BinaryResources.GetInt(16) Then
                ' This branch is taken when Sec.Type equals resource integer 16, before the axis
                ' flag is read, so it applies to both axes. Here lamda_f is simply length over
                ' depth (for example, 120 / 2 = 60), and Lp and Lr both take the depth.
                lamda_f = Lp_in / Sec.D
                Lp = Sec.D
                Lr = Sec.D

                Report.Add_SimpleText("Lateral Torsional Buckling (AISC Manual Table B5.1)")

                Report.Add_FractionTwoByOne(TextDecoder.Decode("", 63481), "", TextDecoder.Decode("", 63133), TextDecoder.Decode("", 59274), "", TextDecoder.Decode("", 57825), "", "", TextDecoder.Decode("", 62973), "", "", CStr(Math.Round(lamda_f, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58571))
                Mp_f = Sec.Fy * Sec.Sxx
            ElseIf MajorAxes = True Then
                Report.Add_SimpleText("Lateral Torsional Buckling (AISC F2-2)") 'f2-2

                ' For major-axis bending, depth sits in the numerator and width, raised to
                ' resource power 11, in the denominator. Lp and Lr are set to the same pair so
                ' that the transition formula further down reuses this geometry.
                lamda_f = Lp_in * Sec.D / Math.Pow(Sec.bf, BinaryResources.GetDouble(11))
                Lp = Sec.D
                Lr = Sec.bf

                Report.Add_FractionTwoByOne(TextDecoder.Decode("", 63481), "", TextDecoder.Decode("", 63133), TextDecoder.Decode("", 59274), "", TextDecoder.Decode("", 57825), "", "", TextDecoder.Decode("", 59274), TextDecoder.Decode("", 58080), TextDecoder.Decode("", 61474), CStr(Math.Round(lamda_f, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58571))
                Mp_f = Sec.Fy * Sec.Sxx
            Else
                Report.Add_SimpleText("Lateral Torsional Buckling (AISC F6)") 'f6

                ' Minor-axis bending swaps the roles of depth and width and takes Mp_f from Syy
                ' instead of Sxx.
                Lp = Sec.bf
                Lr = Sec.D
                lamda_f = Lp_in * Sec.bf / Math.Pow(Sec.D, BinaryResources.GetDouble(11))

                Report.Add_FractionTwoByOne(TextDecoder.Decode("", 63481), "", TextDecoder.Decode("", 63133), TextDecoder.Decode("", 59274), "", TextDecoder.Decode("", 59274), TextDecoder.Decode("", 58080), "", TextDecoder.Decode("", 57825), "", TextDecoder.Decode("", 61474), CStr(Math.Round(lamda_f, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58571))
                Mp_f = Sec.Fy * Sec.Syy
            End If

            'lateral torsional buckling
            LTB = BinaryResources.GetDouble(828) * Sec.E / Sec.Fy

            ' LTB, set on the line above, is the first slenderness limit: a resource factor times
            ' E / Fy. A stiffer or lower-yield material raises it, so more lengths stay in the
            ' first regime.
            Report.Add_FractionSimple(TextDecoder.Decode("", 59029), TextDecoder.Decode("", 62570), "", TextDecoder.Decode("", 57730), TextDecoder.Decode("", 58941), "", "", TextDecoder.Decode("", 58080), TextDecoder.Decode("", 63695), "", "", CStr(Math.Round(LTB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61108))

            ' The initial cap MnPy uses Zxx. Only the first regime below recomputes it per axis,
            ' so in the other two regimes this Zxx-based value is the one the final Math.Min cap
            ' uses.
            MnPy = Sec.Fy * Sec.Zxx
            Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 60477), TextDecoder.Decode("", 58080), TextDecoder.Decode("", 63695), TextDecoder.Decode("", 60222), TextDecoder.Decode("", 63026), CStr(Math.Round(MnPy, BinaryResources.GetInt(16))), TextDecoder.Decode("", 59184))

            ' There are three regimes by lamda_f: up to LTB, between LTB and LTB_E, and beyond
            ' LTB_E. Each ends with Fcr holding a moment, not a stress.
            If lamda_f <= LTB Then 'for lamda_f below check
                Dim Mpz_f As Double
                If MajorAxes Then
                    Mpz_f = BinaryResources.GetDouble(230) * Sec.Sxx * Sec.Fy
                    MnPy = Sec.Zxx * Sec.Fy
                Else
                    Mpz_f = BinaryResources.GetDouble(230) * Sec.Syy * Sec.Fy
                    MnPy = Sec.Zyy * Sec.Fy
                End If

                Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 58842), TextDecoder.Decode("", 60075), TextDecoder.Decode("", 59698), TextDecoder.Decode("", 58080), TextDecoder.Decode("", 63695), CStr(Math.Round(Mpz_f, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59423))

                ' The first regime takes the smaller of the plastic value and the factored elastic
                ' value; for example, MnPy 300 and Mpz_f 280 give 280.
                Fcr = Math.Min(MnPy, Mpz_f)

                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 63605), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 63605), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 57610), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60602))
            Else
                ' LTB_E, the second limit, has the same E / Fy form with resource factor 1014.
                ' That same factor scales the elastic buckling stress in the last regime.
                Dim LTB_E As Double = BinaryResources.GetDouble(1014) * Sec.E / Sec.Fy
                Report.Add_FractionSimple(TextDecoder.Decode("", 59029), TextDecoder.Decode("", 61474), "", TextDecoder.Decode("", 57620), TextDecoder.Decode("", 58941), "", "", TextDecoder.Decode("", 58080), TextDecoder.Decode("", 63695), "", "", CStr(Math.Round(LTB_E, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61108))
                If lamda_f <= LTB_E Then
                    Report.Add_SimpleText("Compression Flange is yeilded")
                    ' In the transition regime, the bracketed term falls linearly as Lp_in grows,
                    ' using Lp and Lr from the chosen branch. It is multiplied by Mem.Eccentricity
                    ' and Mp_f, so the result is already a moment.
                    Fcr = Mem.Eccentricity * (BinaryResources.GetDouble(1015) - BinaryResources.GetDouble(1016) * Lp_in * Lp * Sec.Fy / (Math.Pow(Lr, BinaryResources.GetDouble(11)) * Sec.E)) * Mp_f
                    Report.Add_SimpleEqual(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61997), TextDecoder.Decode("", 57557), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59677))
                Else
                    Report.Add_SimpleText("Lateral Torsional Buckling, LTB, Failure (AISC F6-3)") 'AISC F6-3
                    ' Beyond LTB_E, the critical stress is inversely proportional to lamda_f, so
                    ' doubling lamda_f halves Fcr_ltb. It is then turned into a moment with the
                    ' section modulus of the bending axis.
                    Dim Fcr_ltb As Double = BinaryResources.GetDouble(1014) * Sec.E * Mem.Eccentricity / lamda_f
                    Report.Add_FractionTwoByOne(TextDecoder.Decode("", 60947), TextDecoder.Decode("", 61634), TextDecoder.Decode("", 57620), TextDecoder.Decode("", 58941), "", TextDecoder.Decode("", 62967), TextDecoder.Decode("", 59274), "", TextDecoder.Decode("", 63481), "", "", CStr(Math.Round(Fcr_ltb, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58235))
                    If MajorAxes Then
                        Fcr = Fcr_ltb * Sec.Sxx
                        Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61997), TextDecoder.Decode("", 60947), TextDecoder.Decode("", 61634), TextDecoder.Decode("", 58024), TextDecoder.Decode("", 63026), CStr(Math.Round(Fcr, BinaryResources.GetInt(16))), TextDecoder.Decode("", 58168))
                    Else
                        Fcr = Fcr_ltb * Sec.Syy
                        Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61997), TextDecoder.Decode("", 60947), TextDecoder.Decode("", 61634), TextDecoder.Decode("", 58024), TextDecoder.Decode("", 59698), CStr(Math.Round(Fcr, BinaryResources.GetInt(16))), TextDecoder.Decode("", 58168))
                    End If
                End If
            End If
            ' This cap applies after every regime; for example, Fcr 500 against MnPy 450 leaves
            ' 450 before scaling.
            Fcr = Math.Min(Fcr, MnPy)

            If MajorAxes Then
                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61694), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61997), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 60477), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59184))
            Else
                Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 63605), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61997), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 60477), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59184))
            End If

            ' The capped value is scaled by resource factor 304, and both the reported and the
            ' returned figures are this scaled value.
            Fcr *= BinaryResources.GetDouble(304)
            If MajorAxes Then
                Report.Add_SimpleEqual(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 61694), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60474))
            Else
                Report.Add_SimpleEqual(TextDecoder.Decode("", 61624), TextDecoder.Decode("", 63605), CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60474))
            End If
            Return Fcr 'in kips-in

        End Function
    End Class
End Module
