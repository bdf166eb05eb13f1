' Computes a flexural capacity for a steel section from its yield stress Fy, modulus E, section
' moduli and width-to-thickness ratios, appending each intermediate value to Tagreport and setting
' strGoverns to text naming the limiting case. Three independent If blocks keyed on p.Type (or
' p.IsCustom) each set My_LRFD. Because they are not chained with ElseIf, a section matching more
' than one test ends with the value from the last block it matches. If no block matches, My_LRFD
' keeps its Double default of zero and strGoverns is left as the caller passed it. The result is
' My_LRFD multiplied by code.Height and divided by a resource constant.
Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Besides the return value, strGoverns and Tagreport are the outputs: strGoverns is
        ''' overwritten by whichever branch sets it last, and Tagreport only grows.
        ''' </summary>
        Function MinorAxisFlexuralStrength(ByRef p As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef code As SteelCodes.SteelCode, ByRef strGoverns As String, ByRef Tagreport As List(Of String)) As Double

            ' Starts at zero and stays zero when none of the section blocks below applies.
            Dim My_LRFD As Double
            Dim pc As Integer
            Dim pLamda As Integer
            Dim Mp11 As Double
            Dim Mu As Double
            ' Fr is subtracted from Fy to give FL, which in turn sets the upper slenderness limit
            ' Lr.
            Dim Fr As Double = BinaryResources.GetDouble(85)
            Dim FL As Double
            Dim tmp As Double
            Dim Fc As Double
            Dim LamdaF As Double
            Dim Lr As Double
            Dim Lp As Double
            ' point holds the current label text; each branch overwrites it before wrapping it in
            ' the same prefix and suffix pair used for strGoverns.
            Dim point As String = TextDecoder.Decode("", 60949)

            Tagreport.Add(TextDecoder.Decode("", 63031) + point + TextDecoder.Decode("", 59394))

            If p.Type = BinaryResources.GetInt(1) Or p.Type = BinaryResources.GetInt(2) Or p.IsCustom = True Or p.Type = BinaryResources.GetInt(21) Then
                ' Taking the larger of Zyy and Syy keeps Mp11 from falling below Syy*Fy; for
                ' example, Zyy=10, Syy=8 and Fy=50 give 500.
                Mp11 = Max(p.Zyy, p.Syy) * p.Fy
                Tagreport.Add(TextDecoder.Decode("", 61878) & Math.Round(Mp11, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63053))

                Mu = BinaryResources.GetDouble(9) * p.Fy * p.Syy
                Tagreport.Add(TextDecoder.Decode("", 58776) & Math.Round(Mu, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63053))
                FL = p.Fy - Fr
                Tagreport.Add(TextDecoder.Decode("", 58876) & Math.Round(Fr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59137))
                Tagreport.Add(TextDecoder.Decode("", 60015) & Math.Round(FL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59137))
                ' The flange ratio bf/tf is compared against Lp, which scales with a power of
                ' E/Fy, and Lr, which uses the same exponent on E/FL.
                LamdaF = p.bf / p.tf
                Lp = BinaryResources.GetDouble(968) * (p.E / p.Fy) ^ BinaryResources.GetDouble(17)
                Lr = BinaryResources.GetDouble(9) * (p.E / FL) ^ BinaryResources.GetDouble(17)
                ' This is the starting cap; the slenderness branches below can only lower it.
                My_LRFD = Min(Mp11, BinaryResources.GetDouble(230) * p.Syy * p.Fy)
                Tagreport.Add(TextDecoder.Decode("", 57633) & Math.Round(My_LRFD, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63053))

                ' This default label is reported in the Else case when LamdaF does not exceed Lp;
                ' the slender branches replace it.
                strGoverns = TextDecoder.Decode("", 60557) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59616) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60417)

                ' Inside this branch the two tests against Lr are complementary, so exactly one of
                ' them runs.
                If Lp < LamdaF Then
                    If LamdaF <= Lr Then
                        strGoverns = TextDecoder.Decode("", 60345)
                        Tagreport.Add(TextDecoder.Decode("", 63031) + strGoverns + TextDecoder.Decode("", 59394))
                        point = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62364) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59616) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62071)
                        Tagreport.Add(TextDecoder.Decode("", 63031) + point + TextDecoder.Decode("", 59394))
                        ' Linear interpolation: at LamdaF=Lp tmp equals Mp11, and at LamdaF=Lr it
                        ' equals the resource factor times Syy*Fy. With Lp=10, Lr=20 and
                        ' LamdaF=15, tmp lies halfway between the two. This line runs only when Lp
                        ' < LamdaF <= Lr, so Lr - Lp is positive.
                        tmp = Mp11 - (Mp11 - BinaryResources.GetDouble(2) * p.Syy * p.Fy) * (LamdaF - Lp) / (Lr - Lp)
                        Tagreport.Add(TextDecoder.Decode("", 58502) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62315) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60659) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61999) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58094) & Math.Round(tmp, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63322))
                        If tmp < My_LRFD Then
                            My_LRFD = tmp
                            Tagreport.Add(TextDecoder.Decode("", 59866) & Math.Round(My_LRFD, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63053))
                        End If
                    End If
                    If LamdaF > Lr Then
                        point = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60710) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62071)
                        Tagreport.Add(TextDecoder.Decode("", 63031) + point + TextDecoder.Decode("", 59394))
                        ' Fc is proportional to E and inversely proportional to a power of LamdaF.
                        ' Multiplied by Syy it gives a moment that replaces My_LRFD, and
                        ' strGoverns, only when smaller.
                        Fc = BinaryResources.GetDouble(972) * p.E / LamdaF ^ BinaryResources.GetDouble(11)
                        tmp = Fc * p.Syy
                        Tagreport.Add(TextDecoder.Decode("", 59884) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57841) & Math.Round(Fc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61132))
                        Tagreport.Add(TextDecoder.Decode("", 63277) & Math.Round(tmp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63240))
                        If tmp < My_LRFD Then
                            strGoverns = TextDecoder.Decode("", 59561)
                            My_LRFD = tmp
                            Tagreport.Add(TextDecoder.Decode("", 59866) & Math.Round(My_LRFD, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63053))
                        End If
                    End If
                Else
                    Tagreport.Add(TextDecoder.Decode("", 63031) + strGoverns + TextDecoder.Decode("", 59394))
                End If
            End If

            'Tube round
            If p.Type = BinaryResources.GetInt(0) Then
                ' For round tubes the ratio is D over the wall thickness tP, and the three limits
                ' Lp, Lr and tmp are each a fixed multiple of E/Fy.
                LamdaF = p.D / p.tP
                Lp = BinaryResources.GetDouble(827) * p.E / p.Fy
                Lr = BinaryResources.GetDouble(146) * p.E / p.Fy
                tmp = BinaryResources.GetDouble(23) * p.E / p.Fy
                ' The test against tmp comes first, so a ratio above it takes the constant result
                ' even if a later range would also match. A ratio that falls in none of the ranges
                ' leaves My_LRFD unchanged.
                If LamdaF > tmp Then
                    My_LRFD = BinaryResources.GetDouble(8)
                    strGoverns = TextDecoder.Decode("", 59275) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57399)
                    Tagreport.Add(TextDecoder.Decode("", 63031) + strGoverns + TextDecoder.Decode("", 59394))
                ElseIf LamdaF <= Lp Then
                    strGoverns = TextDecoder.Decode("", 60457) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59616) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59550)
                    Tagreport.Add(TextDecoder.Decode("", 63031) + strGoverns + TextDecoder.Decode("", 59394))
                    My_LRFD = p.Fy * p.Zyy
                    Tagreport.Add(TextDecoder.Decode("", 60888) & Math.Round(My_LRFD, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59391))
                ElseIf LamdaF > Lp And LamdaF <= Lr Then
                    strGoverns = TextDecoder.Decode("", 60457) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59616) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60969) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59142)
                    Tagreport.Add(TextDecoder.Decode("", 63031) + strGoverns + TextDecoder.Decode("", 59394))
                    ' p.D / p.tP repeats LamdaF; the stress is a multiple of E over that ratio,
                    ' plus Fy, and it is multiplied by Syy.
                    My_LRFD = (BinaryResources.GetDouble(980) * p.E / (p.D / p.tP) + p.Fy) * p.Syy
                    Tagreport.Add(TextDecoder.Decode("", 61703) & Math.Round(My_LRFD, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59094))
                ElseIf LamdaF > Lr And LamdaF <= tmp Then
                    My_LRFD = BinaryResources.GetDouble(429) * p.E * p.Syy / (p.D / p.tP)
                    strGoverns = TextDecoder.Decode("", 58048) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58657) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62341)
                    Tagreport.Add(TextDecoder.Decode("", 57597) & Math.Round(My_LRFD, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58884))
                End If
            End If

            'I-shape
            If p.Type = BinaryResources.GetInt(3) Then
                ' The I-shape block starts from Fy*Zxx as both the cap and Mp11. Two independent
                ' slenderness checks then can only lower it, except the final case, which sets it
                ' outright.
                My_LRFD = p.Fy * p.Zxx
                Mp11 = My_LRFD
                strGoverns = TextDecoder.Decode("", 63625)

                'Local Buckling
                tmp = p.D - BinaryResources.GetDouble(11) * p.tf
                Lp = BinaryResources.GetDouble(974) * Sqrt(p.E / p.Fy)
                Lr = BinaryResources.GetDouble(52) * Sqrt(p.E / p.Fy)
                LamdaF = tmp / p.tf
                ' pc takes one of three resource values, which the Select matches against the
                ' literals 1, 2 and 0. If LamdaF is NaN, for example when D and tf are both zero,
                ' no comparison holds and pc keeps its default 0, so nothing is reduced.
                If LamdaF <= Lp Then
                    pc = BinaryResources.GetInt(1)
                ElseIf LamdaF > Lp And LamdaF <= Lr Then
                    pc = BinaryResources.GetInt(0)
                ElseIf LamdaF > Lr Then
                    pc = BinaryResources.GetInt(3)
                End If

                Dim Mn1 As Double
                Dim Mn2 As Double
                Dim Myield As Double = p.Fy * p.Syy
                Select Case pc
                    Case 1
                        ' The reduction from Mp11 toward Fy*Syy grows linearly with
                        ' LamdaF*Sqrt(Fy/E). The Min on the next line stops a negative reduction
                        ' from raising the value above Mp11.
                        Mn1 = Mp11 - (Mp11 - p.Fy * p.Syy) * (BinaryResources.GetDouble(981) * LamdaF * Sqrt(p.Fy / p.E) - BinaryResources.GetDouble(15))
                        Mn1 = Min(Mp11, Mn1)
                        If Mn1 < My_LRFD Then
                            strGoverns = TextDecoder.Decode("", 59366)
                        End If
                        My_LRFD = Min(Mn1, My_LRFD)
                    Case 2
                        Dim Seff As Double
                        ' be comes from tw, Sqrt(E/Fy) and the ratio, and is then capped at the
                        ' length tmp.
                        Dim be As Double = BinaryResources.GetDouble(107) * p.tw * Sqrt(p.E / p.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / LamdaF * Sqrt(BinaryResources.GetDouble(193) / p.Fy))
                        be = Min(be, tmp)
                        Dim Ilost As Double = BinaryResources.GetDouble(11) * (be * p.tw ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + be * p.tw * (BinaryResources.GetDouble(17) * p.D - BinaryResources.GetDouble(17) * p.tw) ^ BinaryResources.GetDouble(11))
                        ' Seff is Iyy less Ilost, divided by a multiple of D. Mn1 is then Fy*Seff,
                        ' capped at the yield moment Myield.
                        Seff = (p.Iyy - Ilost) / (BinaryResources.GetDouble(17) * p.D)
                        Mn1 = p.Fy * Seff
                        Mn1 = Min(Mn1, Myield)
                        If Mn1 < My_LRFD Then
                            strGoverns = TextDecoder.Decode("", 60463)
                        End If
                        My_LRFD = Min(Mn1, My_LRFD)
                    Case 0
                End Select

                ' The second ratio is bf less a multiple of tf, divided by tw, and it is
                ' classified into pLamda the same way as pc.
                tmp = p.bf - BinaryResources.GetDouble(11) * p.tf
                LamdaF = tmp / p.tw
                Lp = BinaryResources.GetDouble(975) * Sqrt(p.E / p.Fy)
                Lr = BinaryResources.GetDouble(445) * Sqrt(p.E / p.Fy)
                If LamdaF <= Lp Then
                    pLamda = BinaryResources.GetInt(1)
                ElseIf LamdaF > Lp And LamdaF <= Lr Then
                    pLamda = BinaryResources.GetInt(0)
                ElseIf LamdaF > Lr Then
                    pLamda = BinaryResources.GetInt(3)
                End If

                ' Case 1 lowers My_LRFD only when Mn2 is smaller. Case 2 replaces it with a
                ' constant regardless of the value left by the first check. Case 0 leaves it
                ' unchanged.
                Select Case pLamda
                    Case 0
                    Case 1
                        Mn2 = Mp11 - (Mp11 - Myield) * (BinaryResources.GetDouble(982) * LamdaF * Sqrt(p.Fy / p.E) - BinaryResources.GetDouble(983))
                        Mn2 = Min(Mn2, Mp11)
                        If Mn2 < My_LRFD Then
                            strGoverns = TextDecoder.Decode("", 61752)
                            My_LRFD = Mn2
                        End If
                    Case 2
                        My_LRFD = BinaryResources.GetDouble(8)
                        strGoverns = TextDecoder.Decode("", 60465)
                End Select
            End If

            ' The reported final value uses the same expression as the return statement, so the
            ' report and the result match.
            Tagreport.Add(TextDecoder.Decode("", 63031) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58723) & code.Height & TextDecoder.Decode("", 59789) & Math.Round(My_LRFD, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61209) & Math.Round(code.Height * My_LRFD / BinaryResources.GetDouble(95), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58766))

            Return code.Height * My_LRFD / BinaryResources.GetDouble(95)

        End Function
    End Class
End Module
