Partial Module SteelDesignChecks

    Partial Public Class BeamChecker



        'Rutina de Revision para perfiles laminados de Acero---------
        Public Function Fa_Comp_ASD(ByRef P As SteelBeamXml.SteelBeamSection, ByRef Ss As SteelBeamXml.BeamCheckData, ByRef m As SteelCodes.SteelCode, ByRef Fom As String, ByRef TxtR As List(Of String)) As Object

            ' AuxFa holds the second Fcr candidate in the non-compact branches. It comes from the
            ' slenderness formula, and the smaller of it and the plate-buckling value becomes the
            ' returned Fcr.
            Dim AuxFa As Double
            ' Pandg is the governing (largest) of the three slenderness ratios. Every Fcr
            ' expression below reads it, so it must be set before the type branches run.
            Dim Pandg As Double
            ' LambdaRpa depends only on P.E and P.Fy. Comparing Pandg with it picks which of the
            ' two compact Fcr formulas applies.
            Dim LambdaRpa As Double
            ' Fcr is the returned value and starts at zero. A section that enters neither type
            ' block below returns 0, with no Fcr line added to TxtR.
            Dim Fcr As Double

            'Para el calculo de Fcr en secciones no compactas
            Dim Kc As Double
            ' Nu and factor are fixed resource constants. Together with Kc they feed only the
            ' plate-buckling expression of the non-compact branches.
            Dim Nu As Double
            Dim factor As Double

            Dim Lmax As Double

            Lmax = Math.Max(Math.Max(Ss.Lx, Ss.Ly), Ss.Lb)

            Dim leyendo As String

            ' TxtR is the caller's list and this method only appends to it. Every report line is
            ' wrapped in an element named by ClassOne, so the caller reads the lines in the order
            ' the checks ran.
            leyendo = "Revisión mediante análisis directo según NSR-10, se suponen las condiciones de apoyo que proporciona la rutina"
            TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")

            ' Each ratio is an effective-length factor times an unbraced length times a shared
            ' resource factor, divided by the radius of gyration about the matching axis. These
            ' are Double divisions, so a zero rX or rY yields an infinite ratio instead of
            ' throwing.
            Dim PPcrx, PPcry As Double
            Dim PPpx As Double
            Dim Pp2 As Double

            PPcrx = Ss.Kx * Ss.Lb * BinaryResources.GetDouble(95) / P.rX
            PPcry = Ss.Ky * Ss.Ly * BinaryResources.GetDouble(95) / P.rY

            PPpx = Ss.Kx * Ss.Lx * BinaryResources.GetDouble(95) / P.rX

            ' The rounding to resource integer 2 digits is for display only. The unrounded ratios
            ' go on to the Max below.
            leyendo = "Relación de esbelteces:</br> Relación de esbelteces segun la condición de apoyos en Lx: " & Math.Round(PPcrx, BinaryResources.GetInt(2))
            TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
            leyendo = "Relación de esbelteces segun la condición de apoyos en Ly: " & Math.Round(PPcry, BinaryResources.GetInt(2))
            TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
            leyendo = "Relación de esbelteces segun la condición de apoyos en Lb: " & Math.Round(PPpx, BinaryResources.GetInt(2))
            TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")

            ' The largest ratio governs. For example, ratios 80, 120 and 95 give Pandg = 120.
            Pp2 = Math.Max(PPcrx, PPcry)
            Pp2 = Math.Max(Pp2, PPpx)

            leyendo = "Relación de esbelteces mayor: " & Math.Round(Pp2, BinaryResources.GetInt(2))
            TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")

            Pandg = Pp2

            'Calculo de Fcr
            If P.Type = BinaryResources.GetInt(1) Or P.Type = BinaryResources.GetInt(2) Or P.IsCustom Or P.Type = BinaryResources.GetInt(21) Then '------------------------------------------

                ' Each flag is collapsed to 1 when it is greater than resource integer 0 and to 0
                ' otherwise, and that result is compared with resource integer 1. The compact
                ' formulas run only when both the web and the flange comparisons hold. If either
                ' fails, the plate-buckling path in the Else part runs instead.
                If If(P.WebIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) And If(P.FlangeIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                    LambdaRpa = (BinaryResources.GetDouble(951) * P.E / P.Fy) ^ BinaryResources.GetDouble(17)
                    leyendo = "Para el caso de perfiles compactos se toma " & GeometryHelpers.SecondaryLabel & "<i>λcr</i> como: " & Math.Round(LambdaRpa, BinaryResources.GetInt(2))
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    ' The test is strict. A Pandg exactly equal to LambdaRpa takes the Else
                    ' formula.
                    If Pandg < LambdaRpa Then
                        leyendo = "La fórmula equivale a <i>λc < λcr</i>"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        ' The numerator scales Fy by one minus a multiple of a power of
                        ' Pandg/LambdaRpa. The denominator is a factor built from the same ratio.
                        ' Here Fcr depends on Fy directly and on E only through LambdaRpa.
                        Fcr = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * (Pandg / LambdaRpa) ^ BinaryResources.GetDouble(11)) * P.Fy / (BinaryResources.GetDouble(952) + BinaryResources.GetDouble(43) * Pandg / (BinaryResources.GetDouble(93) * LambdaRpa) - Pandg ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(93) * LambdaRpa ^ BinaryResources.GetDouble(43)))
                        leyendo = "Se determina <i>Fcr</i> mediante: <i>Fcr</i> = " & Math.Round(Fcr, BinaryResources.GetInt(3)) & " ksi"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        ' Fom is passed ByRef, so the caller receives a label for the branch
                        ' taken. Each branch overwrites it.
                        Fom = "Compacto <i>λc<</i> <i>λcr</i>"
                    Else
                        leyendo = "La fórmula equivale a <i>λc ≥ λcr</i>"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        ' This formula is proportional to P.E and inversely proportional to a
                        ' power of Pandg, so it does not use Fy.
                        Fcr = BinaryResources.GetDouble(933) * P.E / (BinaryResources.GetDouble(113) * Pandg ^ BinaryResources.GetDouble(11))
                        leyendo = "Se determina <i>Fcr</i> mediante " & GeometryHelpers.SecondaryLabel & "<i>Fcr</i>= " & Math.Round(Fcr, BinaryResources.GetInt(3)) & " ksi"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        Fom = "Compacto <i>λc</i> ≥  <i>λcr</i>"
                    End If
                Else
                    ' Non-compact path: Fcr is first computed as a plate-buckling stress. It uses
                    ' the web slenderness (D minus a multiple of k) over tw.
                    Kc = BinaryResources.GetDouble(9)
                    Nu = BinaryResources.GetDouble(5)
                    factor = BinaryResources.GetDouble(895)
                    leyendo = TextDecoder.Decode("", 59105)
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    Fcr = factor * (BinaryResources.GetDouble(953) * P.E * Kc ^ BinaryResources.GetDouble(17) / (BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) - Nu ^ BinaryResources.GetDouble(11)) * ((P.D - BinaryResources.GetDouble(11) * P.k) / P.tw) ^ BinaryResources.GetDouble(11)))
                    ' AuxFa uses the same slenderness formula as the compact Else branch, so both
                    ' limits are available for comparison.
                    AuxFa = BinaryResources.GetDouble(933) * P.E / (BinaryResources.GetDouble(113) * Pandg ^ BinaryResources.GetDouble(11))
                    leyendo = TextDecoder.Decode("", 63586) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58549) & Math.Round(Fcr, BinaryResources.GetInt(3)) & " ksi"
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    leyendo = TextDecoder.Decode("", 61403) & GeometryHelpers.SecondaryLabel & "<i>Fcr</i>= " & Math.Round(AuxFa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61824)
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    ' The lower of the plate-buckling stress and the slenderness stress governs.
                    Fcr = Math.Min(Fcr, AuxFa)
                    leyendo = TextDecoder.Decode("", 58765) & Math.Round(Fcr, BinaryResources.GetInt(2)) & " ksi"
                    Fom = TextDecoder.Decode("", 58279)
                End If
            End If
            '---------------------------------------------------------------------------------------------------------

            If P.Type = BinaryResources.GetInt(0) Or P.Type = BinaryResources.GetInt(3) Then

                ' This second type block is a separate If, so a custom section whose Type also
                ' matches resource integer 0 or 3 runs both blocks, and this one's Fcr and Fom
                ' win. Unlike the first block, a WebIsCompact value at or below resource integer 0
                ' selects the compact formulas here, and the flange flag is not read.
                If P.WebIsCompact <= BinaryResources.GetInt(0) Then
                    LambdaRpa = (BinaryResources.GetDouble(951) * P.E / P.Fy) ^ BinaryResources.GetDouble(17)
                    leyendo = "Para el caso de perfiles compactos se toma " & GeometryHelpers.SecondaryLabel & "<i>λcr</i> como: " & Math.Round(LambdaRpa, BinaryResources.GetInt(2))
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")

                    If Pandg < LambdaRpa Then
                        leyendo = "La fórmula equivale a <i>λc < λcr</i>"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        Fcr = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * (Pandg / LambdaRpa) ^ BinaryResources.GetDouble(11)) * P.Fy / (BinaryResources.GetDouble(952) + BinaryResources.GetDouble(43) * Pandg / (BinaryResources.GetDouble(93) * LambdaRpa) - Pandg ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(93) * LambdaRpa ^ BinaryResources.GetDouble(43)))
                        leyendo = "Se determina <i>Fcr</i> mediante: <i>Fcr</i> = " & Math.Round(Fcr, BinaryResources.GetInt(3)) & " ksi"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        Fom = "Compacto <i>λc<</i> <i>λcr</i>"
                    Else
                        leyendo = "La fórmula equivale a <i>λc ≥ λcr</i>"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        Fcr = BinaryResources.GetDouble(933) * P.E / (BinaryResources.GetDouble(113) * Pandg ^ BinaryResources.GetDouble(11))
                        leyendo = "Se determina <i>Fcr</i> mediante " & GeometryHelpers.SecondaryLabel & "<i>Fcr</i>= " & Math.Round(Fcr, BinaryResources.GetInt(3)) & " ksi"
                        TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                        Fom = "Compacto <i>λc</i> ≥  <i>λcr</i>"
                    End If
                Else
                    Kc = BinaryResources.GetDouble(9)
                    Nu = BinaryResources.GetDouble(5)
                    factor = BinaryResources.GetDouble(895)
                    leyendo = TextDecoder.Decode("", 59105)
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    ' For these types the clear-depth subtraction and the divisor both use the
                    ' wall thickness tP, rather than k and tw.
                    Fcr = factor * (BinaryResources.GetDouble(953) * P.E * Kc ^ BinaryResources.GetDouble(17) / (BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) - Nu ^ BinaryResources.GetDouble(11)) * ((P.D - BinaryResources.GetDouble(11) * P.tP) / P.tP) ^ BinaryResources.GetDouble(11)))
                    AuxFa = BinaryResources.GetDouble(933) * P.E / (BinaryResources.GetDouble(113) * Pandg ^ BinaryResources.GetDouble(11))
                    leyendo = TextDecoder.Decode("", 63586) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59184) & Math.Round(Fcr, BinaryResources.GetInt(3)) & " ksi"
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    leyendo = TextDecoder.Decode("", 61403) & GeometryHelpers.SecondaryLabel & "<i>Fcr</i>= " & Math.Round(AuxFa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61824)
                    TxtR.Add("<" & ClassOne & ">" & leyendo & "</" & ClassOne & ">")
                    ' As in the first block, the smaller candidate governs.
                    Fcr = Math.Min(Fcr, AuxFa)
                    leyendo = TextDecoder.Decode("", 62440) & Math.Round(Fcr, BinaryResources.GetInt(2)) & " ksi"
                    Fom = TextDecoder.Decode("", 58279)
                End If
            End If

            ' The function is declared As Object, so the Double is boxed and callers must convert
            ' it back.
            Return Fcr

        End Function

    End Class


End Module
