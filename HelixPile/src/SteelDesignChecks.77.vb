' Computes a bending resistance about the Y axis for a steel section and returns it scaled by
' Stiff.Height, writing each intermediate value as a text line into sb and leaving a label of the
' governing case in ATTENSION. Three independent If blocks select the formulas by Section.Type: 0,
' 3 or custom; 1 or 9; and 2. Because they are not chained with ElseIf, a custom section whose
' Type is 1, 9 or 2 runs two blocks, and the later one overwrites Mu. Within each block a
' slenderness ratio is compared against two or three limits, and the candidate moments are
' combined by taking minimums. If no block matches, Mu keeps the Double default of zero and the
' result is zero.
Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ''' <summary>
        ''' Hàm tính sức kháng uốn quanh trục Y theo AISC 360-16
        ''' </summary>
        Public Function MuY_AISC_360_16(ByRef Section As SteelBeamSection,
                                        ByRef Standard As BeamCheckData,
                                        ByRef Stiff As SteelCode,
                                        ByRef ATTENSION As String,
                                        ByRef sb As List(Of String)) As Double
            Dim Mu As Double
            Dim CONDITION As Integer
            Dim CONDITION_WEAK As Integer
            Dim Mu1 As Double
            Dim Mu2 As Double
            ' Fyr comes from a resource table and is used only to form the reduced Fy below, which
            ' feeds the second slenderness limit of the first block.
            Dim Fyr As Double = BinaryResources.GetDouble(85)
            Dim Fy As Double
            Dim Mu3 As Double
            Dim Fcr As Double
            Dim lamda As Double
            Dim lamdaMu2 As Double
            Dim lamdaMu1 As Double
            ' Initial section-header text, logged before any branch runs. Later branches reassign
            ' it with their own header.
            Dim CONDITION2 As String = TextDecoder.Decode("", 61546)
            sb.Add("*************** Tính sức kháng uốn cho cánh: " & CONDITION2 & " ***************")
            If Section.Type = 0 Or Section.Type = 3 Or Section.IsCustom Then
                Mu1 = Math.Max(Section.Zyy, Section.Syy) * Section.Fy
                sb.Add("- Tính theo điều kiện chảy (F2.4.a): Mu1 = Max(Zyy, Syy)xFy = " & Math.Round(Mu1, 2) & " (kG.cm)")
                Mu2 = BinaryResources.GetDouble(9) * Section.Fy * Section.Syy
                sb.Add("- Tính theo điều kiện chthứ 1 của oằn xoắn (F2.4.b.1): Mu2 = 0.9xFyxSyy = " & Math.Round(Mu2, 2) & " (kG.cm)")
                ' This local Fy differs from Section.Fy. Only lamdaMu2 uses it, while every moment
                ' formula keeps Section.Fy.
                Fy = Section.Fy - Fyr
                sb.Add("+ Fyr = " & Math.Round(Fyr, 2) & " (MPa)")
                sb.Add("+ Fy = " & Math.Round(Fy, 2) & " (MPa)")
                lamda = Section.bf / Section.tf
                lamdaMu1 = BinaryResources.GetDouble(968) * ((Section.E / Section.Fy) ^ BinaryResources.GetDouble(17))
                lamdaMu2 = BinaryResources.GetDouble(9) * ((Section.E / Fy) ^ BinaryResources.GetDouble(17))
                ' Mu starts as the smaller of Mu1 and a multiple of Syy·Fy. The branches below can
                ' only lower it, because each one replaces Mu only when its candidate Mu3 is
                ' smaller.
                Mu = Math.Min(Mu1, BinaryResources.GetDouble(230) * Section.Syy * Section.Fy)
                sb.Add("+ Mu (F2.4.b.2a.3) = " & Math.Round(Mu, 2) & " (kG.cm)")
                ATTENSION = TextDecoder.Decode("", 62979) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58673) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61542)
                ' When lamda is at or below lamdaMu1, neither reduction applies, and only the
                ' header at the Else branch is logged.
                If lamdaMu1 < lamda Then
                    If lamda <= lamdaMu2 Then
                        ' In this range ATTENSION is set to "1" whether or not Mu3 later governs.
                        ATTENSION = "1"
                        sb.Add("*************** Tính sức kháng uốn cho cánh: " & ATTENSION & " ***************")
                        CONDITION2 = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60779) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58673) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63381)
                        sb.Add("*************** Tính sức kháng uốn cho cánh: " & CONDITION2 & " ***************")
                        ' This is linear interpolation between Mu1 at lamdaMu1 and a scaled Syy·Fy
                        ' at lamdaMu2. For example, with lamdaMu1=10, lamdaMu2=20, lamda=15,
                        ' Mu1=100 and the scaled term 70, Mu3 = 100 − 30·5/10 = 85.
                        Mu3 = Mu1 - (Mu1 - BinaryResources.GetDouble(2) * Section.Syy * Section.Fy) * (lamda - lamdaMu1) / (lamdaMu2 - lamdaMu1)
                        sb.Add(TextDecoder.Decode("", 63563) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62749) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59452) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59188) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63050) & Math.Round(Mu3, 2) & TextDecoder.Decode("", 58899))
                        If Mu3 < Mu Then
                            Mu = Mu3
                            sb.Add("Kết luận: Mu < Mu3: Giá trị Mu = " & Math.Round(Mu, 2) & " (kG.cm)")
                        End If
                    End If
                    ' This test is the complement of the one nested above it, so exactly one of
                    ' the two reductions runs once lamda exceeds lamdaMu1.
                    If lamda > lamdaMu2 Then
                        CONDITION2 = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57889) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63381)
                        sb.Add("*************** Tính sức kháng uốn cho cánh: " & CONDITION2 & " ***************")
                        ' The critical stress falls as lamda grows. Mu3 then becomes a
                        ' stress-times-Syy moment.
                        Fcr = BinaryResources.GetDouble(972) * Section.E / lamda ^ BinaryResources.GetDouble(11)
                        Mu3 = Fcr * Section.Syy
                        sb.Add(TextDecoder.Decode("", 58652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61413) & Math.Round(Fcr, 3) & TextDecoder.Decode("", 63279))
                        sb.Add(TextDecoder.Decode("", 59853) & Math.Round(Mu3, 3) & TextDecoder.Decode("", 58571))
                        If Mu3 < Mu Then
                            ATTENSION = TextDecoder.Decode("", 60417)
                            Mu = Mu3
                            sb.Add("Kết luận: Mu < Mu3: Giá trị Mu = " & Math.Round(Mu, 2) & " (kG.cm)")
                        End If
                    End If
                Else
                    sb.Add("*************** Tính sức kháng uốn cho cánh: " & ATTENSION & " ***************")
                End If

            End If
            If Section.Type = 1 Or Section.Type = 9 Then
                ' For types 1 and 9 the ratio is D/tP, and all three limits scale with E/Fy
                ' directly rather than with its square root.
                lamda = Section.D / Section.tP
                lamdaMu1 = BinaryResources.GetDouble(827) * Section.E / Section.Fy
                lamdaMu2 = BinaryResources.GetDouble(146) * Section.E / Section.Fy
                ' Mu3 is reused here as a third, upper slenderness limit, not as a moment.
                Mu3 = BinaryResources.GetDouble(23) * Section.E / Section.Fy
                ' Beyond the upper limit, Mu becomes a fixed resource value and the remaining
                ' checks are skipped. A zero tP with positive D gives an infinite lamda and lands
                ' here.
                If lamda > Mu3 Then
                    Mu = BinaryResources.GetDouble(8)
                    ATTENSION = TextDecoder.Decode("", 57574) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63652)
                    sb.Add("*************** Tính sức kháng uốn cho cánh: " & ATTENSION & " ***************")
                    GoTo Final
                Else
                    ' These ranges cover every lamda up to the upper limit. Only a NaN ratio (D
                    ' and tP both zero) matches none of them and leaves Mu at zero.
                    If lamda <= lamdaMu1 Then
                        ATTENSION = TextDecoder.Decode("", 59749) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58673) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59525)
                        sb.Add("*************** Tính sức kháng uốn cho cánh: " & ATTENSION & " ***************")
                        Mu = Section.Fy * Section.Zyy
                        sb.Add("Tính theo điều kiện chảy F7.2.1.(a): Mu = Fy * Zyy = " & Math.Round(Mu, 2) & " (kG.cm)")
                    ElseIf lamda > lamdaMu1 And lamda <= lamdaMu2 Then
                        ATTENSION = TextDecoder.Decode("", 59749) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58673) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57432) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63021)
                        sb.Add("*************** Tính sức kháng uốn cho cánh: " & ATTENSION & " ***************")
                        ' D/tP is recomputed here and equals lamda. The moment is a stress term
                        ' that decreases with slenderness, added to Fy and multiplied by Syy.
                        Mu = ((BinaryResources.GetDouble(980) * Section.E / (Section.D / Section.tP) + Section.Fy) * Section.Syy)
                        sb.Add(TextDecoder.Decode("", 63466) & Math.Round(Mu, 3) & TextDecoder.Decode("", 62966))
                    ElseIf lamda > lamdaMu2 And lamda <= Mu3 Then
                        Mu = BinaryResources.GetDouble(429) * Section.E * Section.Syy / (Section.D / Section.tP)
                        ATTENSION = TextDecoder.Decode("", 57894) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62657) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58638)
                        sb.Add(TextDecoder.Decode("", 60869) & Math.Round(Mu, 3) & TextDecoder.Decode("", 60553))
                    End If
                End If
            End If
            If Section.Type = 2 Then
                ' Mu1 keeps this plastic value as the upper bound for both interpolations that
                ' follow.
                Mu = Section.Fy * Section.Zxx
                Mu1 = Mu
                ATTENSION = "Tính uốn quanh trục mạnh"
                ' Mu3 is reused as a clear depth, D minus a multiple of tf, and becomes the
                ' numerator of the first ratio.
                Mu3 = Section.D - BinaryResources.GetDouble(11) * Section.tf
                lamdaMu1 = BinaryResources.GetDouble(974) * Math.Sqrt(Section.E / Section.Fy)
                lamdaMu2 = BinaryResources.GetDouble(52) * Math.Sqrt(Section.E / Section.Fy)
                lamda = Mu3 / Section.tf
                ' CONDITION stays at its default of 0 if lamda is NaN, so Case 0 leaves Mu
                ' unchanged.
                If lamda <= lamdaMu1 Then
                    CONDITION = 0
                ElseIf lamda > lamdaMu1 And lamda <= lamdaMu2 Then
                    CONDITION = 1
                ElseIf lamda > lamdaMu2 Then
                    CONDITION = 2
                End If
                Dim Mu1_1 As Double
                Dim Mu2_1 As Double
                Dim Myield As Double = Section.Fy * Section.Syy
                Select Case CONDITION
                    Case 1
                        ' Reduces from Mu1 toward Fy·Syy as lamda rises, then is capped at Mu1 so
                        ' the reduction can never raise the moment.
                        Mu1_1 = Mu1 - (Mu1 - Section.Fy * Section.Syy) * (BinaryResources.GetDouble(981) * lamda * Math.Sqrt(Section.Fy / Section.E) - BinaryResources.GetDouble(15))
                        Mu1_1 = Math.Min(Mu1, Mu1_1)
                        If Mu1_1 < Mu Then
                            ATTENSION = TextDecoder.Decode("", 63662)
                        End If
                        Mu = Math.Min(Mu1_1, Mu)
                    Case 2
                        Dim Seff As Double
                        Dim Crl As Double = BinaryResources.GetDouble(107) * Section.tw * Math.Sqrt(Section.E / Section.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / lamda * Math.Sqrt(BinaryResources.GetDouble(193) / Section.Fy))
                        ' The effective width cannot exceed the clear depth held in Mu3.
                        Crl = Math.Min(Crl, Mu3)
                        Dim I As Double = BinaryResources.GetDouble(11) * (Crl * Section.tw ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + Crl * Section.tw * (BinaryResources.GetDouble(17) * Section.D - BinaryResources.GetDouble(17) * Section.tw) ^ BinaryResources.GetDouble(11))
                        ' Seff is the reduced inertia divided by a multiple of D. The next two
                        ' lines turn it into a moment capped at the first-yield value Myield.
                        Seff = (Section.Iyy - I) / (BinaryResources.GetDouble(17) * Section.D)
                        Mu1_1 = Section.Fy * Seff
                        Mu1_1 = Math.Min(Mu1_1, Myield)
                        If Mu1_1 < Mu Then
                            ATTENSION = TextDecoder.Decode("", 59883)
                        End If
                        Mu = Math.Min(Mu1_1, Mu)
                    Case 0
                End Select
                ' The second check uses the flange-based width bf minus a multiple of tf, divided
                ' by tw, with its own pair of limits.
                Mu3 = Section.bf - BinaryResources.GetDouble(11) * Section.tf
                lamda = Mu3 / Section.tw
                lamdaMu1 = BinaryResources.GetDouble(975) * Math.Sqrt(Section.E / Section.Fy)
                lamdaMu2 = BinaryResources.GetDouble(445) * Math.Sqrt(Section.E / Section.Fy)
                If lamda <= lamdaMu1 Then
                    CONDITION_WEAK = 0
                ElseIf lamda > lamdaMu1 And lamda <= lamdaMu2 Then
                    CONDITION_WEAK = 1
                ElseIf lamda > lamdaMu2 Then
                    CONDITION_WEAK = 2
                End If
                Select Case CONDITION_WEAK
                    Case 0
                    Case 1
                        ' Same interpolation form as the first check, between Mu1 and Myield, and
                        ' it replaces Mu only when smaller.
                        Mu2_1 = Mu1 - (Mu1 - Myield) * (BinaryResources.GetDouble(982) * lamda * Math.Sqrt(Section.Fy / Section.E) - BinaryResources.GetDouble(983))
                        Mu2_1 = Math.Min(Mu2_1, Mu1)
                        If Mu2_1 < Mu Then
                            ATTENSION = TextDecoder.Decode("", 63249)
                            Mu = Mu2_1
                        End If
                    Case 2
                        ' In this range Mu is set to a fixed resource value, whatever the first
                        ' check produced.
                        Mu = BinaryResources.GetDouble(8)
                        ATTENSION = TextDecoder.Decode("", 60804)
                End Select
            End If
' Reached both by falling through the blocks and by the GoTo from the type 1/9 upper-limit case.
Final:
            sb.Add("*************** Tính sức kháng uốn cho cánh: " & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60569) & Math.Round(Stiff.Height, 3) & TextDecoder.Decode("", 59303) & Math.Round(Mu, 2) & TextDecoder.Decode("", 60209) & Math.Round(Stiff.Height * Mu / BinaryResources.GetDouble(95), 2) & TextDecoder.Decode("", 62598))
            ' The returned value uses the same expression as the logged one, Stiff.Height·Mu
            ' divided by resource value 95, so the log and the result agree.
            Return Stiff.Height * Mu / BinaryResources.GetDouble(95)
        End Function

    End Class

End Module
