Imports System.Math
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Works out the strong-axis moment capacity and writes a label for the governing case into
        ''' s_BendingX. The section-type tests choose one of two groups of formulas. Within each
        ''' group, every later limit state replaces Mu only when its value is smaller, so Mu ends at
        ''' the smallest value computed. The result is F.Width * Mu divided by the GetDouble(95)
        ''' constant. If S.Type matches neither group, Mu keeps its default of 0 and the function
        ''' returns 0.
        ''' </summary>
        Public Function StrongAxisMomentCapacity(ByRef S As SteelBeamXml.SteelBeamSection, ByRef L As SteelBeamXml.BeamCheckData, ByRef F As SteelCodes.SteelCode, ByRef s_BendingX As String) As Double
            Dim Mu As Double
            Dim a1 = BinaryResources.GetDouble(85)
            Dim Lp = BinaryResources.GetDouble(962)
            Dim CLF = BinaryResources.GetDouble(247)

            If S.Type = BinaryResources.GetInt(1) Or S.Type = BinaryResources.GetInt(2) Or S.IsCustom Or S.Type = BinaryResources.GetInt(21) Then
                Dim M_RY As Double
                Dim M_BF As Double
                Dim M_EAR As Double
                Dim M_EAR_RY As Double
                Dim M_FY_EAR_RY As Double
                Dim M_FY_EAR_RY_ As Double
                Dim M_Mp As Double
                Dim M_Mp_ As Double
                Dim M_Fr As Double
                Dim M_PRESENT As Double
                Dim M_FCR_CFL As Double
                Dim M_lambda_p As Double
                Dim M_lambda_r As Double
                Dim M_LTB_inelastic_min As Double
                Dim M_LTB_inelastic_max As Double
                Dim M_LTB_inelastic As Double
                Dim M_LTB_elastic As Double

                ' M_Mp is the plastic moment Zxx*Fy. M_Mp_ uses Sxx with the reduced stress M_Fr =
                ' Fy - a1. The interpolations below run linearly between these two moments, so
                ' they divide by (M_Mp - M_Mp_). If the two are equal, the Double division gives
                ' Infinity or NaN rather than an exception.
                M_Mp = S.Zxx * S.Fy
                M_Fr = S.Fy - a1
                M_Mp_ = S.Sxx * M_Fr
                ' M_BF starts as the flange ratio bf/(c*tf). Later sections reuse M_BF, M_lambda_r
                ' and M_lambda_p for other ratios, so each check must reassign all three before it
                ' uses them.
                M_BF = S.bf / (BinaryResources.GetDouble(11) * S.tf)
                M_lambda_r = BinaryResources.GetDouble(968) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                M_lambda_p = BinaryResources.GetDouble(893) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))

                ' Both branches compute the same M_RY, M_EAR, M_EAR_RY and M_FY_EAR_RY_ from the
                ' section properties. Only the else branch also sets M_PRESENT and M_FCR_CFL. In
                ' this branch M_FCR_CFL keeps its default of 0, so the non-compact interpolation
                ' below measures Lb from zero.
                If L.Eccentricity = BinaryResources.GetDouble(9) Then
                    M_RY = BinaryResources.GetDouble(971) * S.rY * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                    ' M_RY and M_FY_EAR_RY_ are both divided by the GetDouble(95) constant. This
                    ' puts them on the same scale as L.Lb, which they are compared with below.
                    M_RY = M_RY / BinaryResources.GetDouble(95)
                    M_EAR = BinaryResources.GetDouble(10) / S.Sxx * Sqrt(S.E * Lp * S.J * S.A / BinaryResources.GetDouble(11))
                    M_EAR_RY = BinaryResources.GetDouble(15) * (S.Cw / S.Iyy) * (S.Sxx / (Lp * S.J)) ^ BinaryResources.GetDouble(11)
                    M_FY_EAR_RY = Sqrt(BinaryResources.GetDouble(9) + M_EAR_RY * M_Fr ^ BinaryResources.GetDouble(11))
                    M_FY_EAR_RY_ = S.rY * M_EAR / M_Fr * Sqrt(BinaryResources.GetDouble(9) + M_FY_EAR_RY)
                    M_FY_EAR_RY_ = M_FY_EAR_RY_ / BinaryResources.GetDouble(95)
                Else
                    M_RY = BinaryResources.GetDouble(971) * S.rY * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                    M_RY = M_RY / BinaryResources.GetDouble(95)
                    M_Fr = S.Fy - a1
                    M_EAR = BinaryResources.GetDouble(10) / S.Sxx * Sqrt(S.E * Lp * S.J * S.A / BinaryResources.GetDouble(11))
                    M_EAR_RY = BinaryResources.GetDouble(15) * (S.Cw / S.Iyy) * (S.Sxx / (Lp * S.J)) ^ BinaryResources.GetDouble(11)
                    M_FY_EAR_RY = Sqrt(BinaryResources.GetDouble(9) + M_EAR_RY * M_Fr ^ BinaryResources.GetDouble(11))
                    M_FY_EAR_RY_ = S.rY * M_EAR / M_Fr * Sqrt(BinaryResources.GetDouble(9) + M_FY_EAR_RY)
                    M_FY_EAR_RY_ = M_FY_EAR_RY_ / BinaryResources.GetDouble(95)
                    ' The interpolation factor divides by L.Eccentricity and by (CLF*M_Mp -
                    ' CLF*M_Mp_). A zero eccentricity or M_Mp equal to M_Mp_ therefore gives
                    ' Infinity or NaN.
                    M_PRESENT = M_RY + (M_FY_EAR_RY_ - M_RY) * CLF * M_Mp * (L.Eccentricity - BinaryResources.GetDouble(9)) / (L.Eccentricity * (CLF * M_Mp - CLF * M_Mp_))

                    ' If the interpolated M_PRESENT passes M_FY_EAR_RY_, it is recomputed with
                    ' M_Mp/(Eccentricity*Sxx) as the stress in place of M_Fr.
                    If M_PRESENT > M_FY_EAR_RY_ Then
                        M_FY_EAR_RY = Sqrt(BinaryResources.GetDouble(9) + M_EAR_RY * (M_Mp / (L.Eccentricity * S.Sxx)) ^ BinaryResources.GetDouble(11))
                        M_PRESENT = L.Eccentricity * S.Sxx * S.rY * M_EAR / M_Mp * Sqrt(BinaryResources.GetDouble(9) + M_FY_EAR_RY)

                    End If

                    M_FCR_CFL = M_RY + (M_FY_EAR_RY_ - M_RY) * (M_Mp - M_LTB_inelastic_max) / (M_Mp - M_Mp_)
                    M_LTB_inelastic_min = M_FCR_CFL + (M_FY_EAR_RY_ - M_RY) * (M_LTB_inelastic_max * (L.Eccentricity - BinaryResources.GetDouble(9)) / (L.Eccentricity * (M_Mp - M_Mp_)))
                    ' Interpolates between M_Mp and M_Mp_ by where M_BF lies between M_lambda_r
                    ' and M_lambda_p.
                    M_LTB_inelastic_max = M_Mp - (M_Mp - M_Mp_) * (M_BF - M_lambda_r) / (M_lambda_p - M_lambda_r)

                End If

                ' The compactness flags choose between two interpolation start points, M_RY or
                ' M_FCR_CFL. The flags are compared with And/Or, which evaluate both sides. If
                ' neither flag matches either constant, no branch sets Mu. Mu then stays 0, and
                ' the positive candidates below never replace it.
                If S.WebIsCompactB = BinaryResources.GetInt(1) And S.FlangeIsCompactB = BinaryResources.GetInt(1) Then

                    ' When Lb is at most M_FY_EAR_RY_, the moment falls linearly from M_Mp at Lb =
                    ' M_RY to M_Mp_ at Lb = M_FY_EAR_RY_, then is scaled by Eccentricity. Example:
                    ' M_Mp=100, M_Mp_=70, M_RY=5, M_FY_EAR_RY_=15, Lb=10 and Eccentricity=1 give
                    ' 100 - 30*5/10 = 85. An Lb below M_RY gives more than M_Mp, so Min caps the
                    ' result at M_Mp.
                    If L.Lb <= M_FY_EAR_RY_ Then
                        M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (L.Lb - M_RY) / (M_FY_EAR_RY_ - M_RY))
                        Mu = Min(M_LTB_inelastic, M_Mp)
                        ' The label joins a decoded prefix, M_FY_EAR_RY_ rounded to GetInt(3)
                        ' digits, and a decoded suffix. This records which length limit was used.
                        s_BendingX = TextDecoder.Decode("", 58169) & Round(M_FY_EAR_RY_, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58388)
                    ElseIf L.Lb > M_FY_EAR_RY_ Then
                        ' Lb appears here only in denominators. The radicand is E*Iyy*Lp*J plus
                        ' Iyy*Cw times a power of a term in 1/Lb, and the moment is then scaled by
                        ' a further 1/Lb factor. Min still caps the result at M_Mp.
                        M_LTB_elastic = S.E * S.Iyy * Lp * S.J + S.Iyy * S.Cw * (BinaryResources.GetDouble(10) * S.E / (L.Lb * BinaryResources.GetDouble(95))) ^ BinaryResources.GetDouble(11)
                        M_LTB_inelastic = L.Eccentricity * (BinaryResources.GetDouble(10) / (L.Lb * BinaryResources.GetDouble(95))) * Sqrt(M_LTB_elastic)
                        s_BendingX = TextDecoder.Decode("", 59981) & Round(M_FY_EAR_RY_, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58388)
                        Mu = Min(M_LTB_inelastic, M_Mp)
                    End If
                ElseIf S.WebIsCompactB = BinaryResources.GetInt(0) Or S.FlangeIsCompactB = BinaryResources.GetInt(0) Then

                    If L.Lb <= M_FY_EAR_RY_ Then
                        ' This has the same shape as the compact case, but the straight line
                        ' starts at M_FCR_CFL instead of M_RY.
                        M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (L.Lb - M_FCR_CFL) / (M_FY_EAR_RY_ - M_FCR_CFL))
                        Mu = Min(M_LTB_inelastic, M_Mp)
                        s_BendingX = TextDecoder.Decode("", 61419) & Round(M_FY_EAR_RY_, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58388)
                    ElseIf L.Lb > M_FY_EAR_RY_ Then
                        M_LTB_elastic = S.E * S.Iyy * Lp * S.J + S.Iyy * S.Cw * (BinaryResources.GetDouble(10) * S.E / (L.Lb * BinaryResources.GetDouble(95))) ^ BinaryResources.GetDouble(11)
                        M_LTB_inelastic = L.Eccentricity * (BinaryResources.GetDouble(10) / (L.Lb * BinaryResources.GetDouble(95))) * Sqrt(M_LTB_elastic)
                        s_BendingX = TextDecoder.Decode("", 62572) & Round(M_FY_EAR_RY_, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58388)
                        Mu = Min(M_LTB_inelastic, M_Mp)
                    End If

                End If

                ' M_BF is reused as the member ratio Lb*c/rY. M_lambda_p is rebuilt from M_EAR,
                ' M_Fr and M_EAR_RY, so this check uses limits that differ from the flange check.
                M_BF = L.Lb * BinaryResources.GetDouble(95) / S.rY
                M_lambda_r = BinaryResources.GetDouble(971) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))

                M_lambda_p = M_EAR / M_Fr * Sqrt(BinaryResources.GetDouble(9) + Sqrt(BinaryResources.GetDouble(9) + M_EAR_RY * M_Fr ^ BinaryResources.GetDouble(11)))
                ' The second test compares the If result (0 when M_BF <= M_lambda_p, otherwise 1)
                ' with GetInt(1). And evaluates both operands.
                If M_lambda_r < M_BF And If(M_BF <= M_lambda_p, 0, 1) = BinaryResources.GetInt(1) Then

                    M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (M_BF - M_lambda_r) / (M_lambda_p - M_lambda_r))

                    ' A limit state only lowers Mu, and the label is replaced without the rounded
                    ' length. s_BendingX therefore names the last limit state that set the smaller
                    ' value.
                    If M_LTB_inelastic < Mu Then
                        s_BendingX = TextDecoder.Decode("", 62322)
                        Mu = M_LTB_inelastic
                    End If
                End If
                If M_BF > M_lambda_p Then
                    ' This is an elastic stress built from M_EAR, M_BF and M_EAR_RY. Multiplying
                    ' it by Sxx on the next line gives the moment that is compared with Mu.
                    M_LTB_elastic = L.Eccentricity * M_EAR * Sqrt(BinaryResources.GetDouble(11)) / M_BF * Sqrt(BinaryResources.GetDouble(9) + M_EAR * M_EAR * M_EAR_RY / (BinaryResources.GetDouble(11) * M_BF ^ BinaryResources.GetDouble(11)))
                    M_PRESENT = M_LTB_elastic * S.Sxx

                    If M_PRESENT < Mu = True Then
                        s_BendingX = TextDecoder.Decode("", 60322)
                        Mu = M_PRESENT
                    End If

                End If

                ' This re-runs the flange check. Here M_lambda_p uses M_Fr where the earlier
                ' flange limit used Fy, so the two limits differ.
                M_BF = S.bf / (BinaryResources.GetDouble(11) * S.tf)
                M_lambda_r = BinaryResources.GetDouble(968) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                M_lambda_p = BinaryResources.GetDouble(893) * System.Math.Pow(S.E / M_Fr, BinaryResources.GetDouble(17))

                If M_lambda_r < M_BF And If(M_BF <= M_lambda_p, 0, 1) = BinaryResources.GetInt(1) Then
                    M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (M_BF - M_lambda_r) / (M_lambda_p - M_lambda_r))

                    If M_LTB_inelastic < Mu Then
                        s_BendingX = TextDecoder.Decode("", 62667)
                        Mu = M_LTB_inelastic
                    End If

                End If
                If M_BF > M_lambda_p Then
                    ' The elastic stress falls with a power of the flange ratio M_BF. Multiplying
                    ' by Sxx gives the candidate moment.
                    M_LTB_elastic = BinaryResources.GetDouble(972) * S.E / M_BF ^ BinaryResources.GetDouble(11)
                    M_PRESENT = M_LTB_elastic * S.Sxx
                    If M_PRESENT < Mu Then
                        s_BendingX = TextDecoder.Decode("", 62261)
                        Mu = M_PRESENT
                    End If

                End If
                ' The web ratio is (D - c*k)/tw. This check has the same lower-only update as the
                ' flange check.
                M_BF = (S.D - BinaryResources.GetDouble(11) * S.k) / S.tw
                M_lambda_r = BinaryResources.GetDouble(973) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                M_lambda_p = BinaryResources.GetDouble(445) * System.Math.Pow(S.E / M_Fr, BinaryResources.GetDouble(17))
                If M_lambda_r < M_BF And If(M_BF <= M_lambda_p, 0, 1) = BinaryResources.GetInt(1) Then
                    M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (M_BF - M_lambda_r) / (M_lambda_p - M_lambda_r))

                    If M_LTB_inelastic < Mu = True Then
                        s_BendingX = TextDecoder.Decode("", 60378)
                        Mu = M_LTB_inelastic
                    End If

                End If
            End If

            ' For these types the capacity depends only on the wall ratio D/tP against three
            ' limits, each proportional to E/Fy. The branches are tested in order, and the first
            ' match sets Mu and the label. A zero tP makes M_bt Infinity when D is positive, which
            ' lands in the first branch.
            If S.Type = BinaryResources.GetInt(0) Or S.Type = BinaryResources.GetInt(3) Then

                Dim M_bt As Double
                Dim M_lambda_pH As Double
                Dim M_lambda_rH As Double
                Dim M_FcrH As Double
                M_bt = S.D / S.tP
                M_lambda_pH = BinaryResources.GetDouble(963) * S.E / S.Fy
                M_lambda_rH = BinaryResources.GetDouble(964) * S.E / S.Fy
                M_FcrH = BinaryResources.GetDouble(965) * S.E / S.Fy

                If M_bt > M_FcrH = True Then
                    Mu = BinaryResources.GetDouble(8)
                    s_BendingX = TextDecoder.Decode("", 58393)
                ElseIf M_bt <= M_lambda_rH = True Then
                    Mu = S.Fy * S.Zxx
                    s_BendingX = TextDecoder.Decode("", 61504)
                ElseIf M_bt > M_lambda_rH And If(M_bt <= M_lambda_pH, 0, 1) = BinaryResources.GetInt(1) Then
                    ' D*Fy/tP equals M_bt*Fy, so this factor shrinks as the wall ratio grows. The
                    ' factor then scales the yield moment Fy*Sxx.
                    Mu = (BinaryResources.GetDouble(966) * S.E / (S.D * S.Fy / S.tP) + BinaryResources.GetDouble(9)) * S.Fy * S.Sxx
                    s_BendingX = TextDecoder.Decode("", 59941)
                ElseIf M_bt > M_lambda_pH And If(M_bt <= M_FcrH, 0, 1) = BinaryResources.GetInt(1) Then
                    Mu = BinaryResources.GetDouble(429) * S.E * S.Sxx / (S.D / S.tP)
                    s_BendingX = TextDecoder.Decode("", 63097)
                End If

            End If

            ' The strong-axis result is scaled by F.Width, while the weak-axis function uses
            ' F.Height.
            Return F.Width * Mu / BinaryResources.GetDouble(95)

        End Function
        ''' <summary>
        ''' Works out the weak-axis moment capacity in the same way and writes the governing label
        ''' into s_BendingY. Mu and s_BendingY start at the full M_Mp, and later checks can only
        ''' lower Mu. The hollow-type branch sets Mu from its own cases instead. The result is
        ''' F.Height * Mu divided by the GetDouble(95) constant, and it is 0 when S.Type matches
        ''' neither group.
        ''' </summary>
        Public Function WeakAxisMomentCapacity(ByRef S As SteelBeamXml.SteelBeamSection, ByRef L As SteelBeamXml.BeamCheckData, ByRef F As SteelCodes.SteelCode, ByRef s_BendingY As String) As Double
            Dim Mu As Double
            Dim a1 = BinaryResources.GetDouble(85)


            If S.Type = BinaryResources.GetInt(1) Or S.Type = BinaryResources.GetInt(2) Or S.IsCustom Or S.Type = BinaryResources.GetInt(21) Then
                Dim M_BF As Double
                Dim M_Mp As Double
                Dim M_Mp_ As Double
                Dim M_Fr As Double
                Dim M_lambda_p As Double
                Dim M_lambda_r As Double
                Dim M_LTB_inelastic As Double
                Dim M_LTB_elastic As Double

                ' Max takes the larger of Zyy and Syy, so M_Mp is never below Syy*Fy. M_Mp_ is a
                ' multiple of Fy*Syy.
                M_Mp = Math.Max(S.Zyy, S.Syy) * S.Fy
                M_Mp_ = BinaryResources.GetDouble(9) * S.Fy * S.Syy
                M_Fr = S.Fy - a1
                M_BF = S.bf / (BinaryResources.GetDouble(11) * S.tf)
                M_lambda_r = BinaryResources.GetDouble(968) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                M_lambda_p = BinaryResources.GetDouble(893) * System.Math.Pow(S.E / M_Fr, BinaryResources.GetDouble(17))

                Mu = M_Mp
                s_BendingY = TextDecoder.Decode("", 62053)

                ' The inner If yields -1 or 0, and that value is compared with M_lambda_p. The
                ' block therefore runs whenever M_lambda_p is at least 0, whatever M_BF is.
                If If(M_lambda_r < M_BF And BinaryResources.GetInt(1) = 0, -1, 0) <= M_lambda_p Then
                    M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (M_BF - M_lambda_r) / (M_lambda_p - M_lambda_r))

                    If M_LTB_inelastic < Mu Then
                        s_BendingY = TextDecoder.Decode("", 57572)
                        Mu = M_LTB_inelastic
                    End If

                    ' The elastic check sits inside the outer block, so it is skipped whenever
                    ' that block is skipped.
                    If M_BF > M_lambda_p Then
                        M_LTB_elastic = BinaryResources.GetDouble(972) * S.E / M_BF ^ BinaryResources.GetDouble(11) * S.Syy

                        If M_LTB_elastic < Mu Then
                            s_BendingY = TextDecoder.Decode("", 60897)
                            Mu = M_LTB_elastic
                        End If

                    End If
                End If

                ' Takes GetInt(3) characters of S.Section from index GetInt(1), uppercases them,
                ' and compares them with a decoded string. Substring throws if Section is shorter
                ' than that. Sections that do not match get the web check and one suffix, and
                ' sections that match get a different suffix.
                If StrComp(S.Section.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(3)).ToUpper, TextDecoder.Decode("", 63661), CType(BinaryResources.GetInt(1), CompareMethod)) <> 0 Then
                    M_BF = (S.D - BinaryResources.GetDouble(11) * S.k) / S.tw
                    M_lambda_r = BinaryResources.GetDouble(973) * System.Math.Pow(S.E / S.Fy, BinaryResources.GetDouble(17))
                    M_lambda_p = BinaryResources.GetDouble(445) * System.Math.Pow(S.E / M_Fr, BinaryResources.GetDouble(17))
                    If If(M_lambda_r < M_BF And BinaryResources.GetInt(1) = 0, -1, 0) <= M_lambda_p Then
                        M_LTB_inelastic = L.Eccentricity * (M_Mp - (M_Mp - M_Mp_) * (M_BF - M_lambda_r) / (M_lambda_p - M_lambda_r))

                        If M_LTB_inelastic < Mu = True Then
                            s_BendingY = TextDecoder.Decode("", 62880)
                            Mu = M_LTB_inelastic
                        End If

                    End If
                    ' The suffix is appended to whichever label is current, including a label set
                    ' by the web check just above.
                    s_BendingY &= TextDecoder.Decode("", 61543)
                Else
                    s_BendingY &= TextDecoder.Decode("", 63238)
                End If

            End If

            ' This matches the strong-axis hollow branch, using Zyy and Syy in place of Zxx and
            ' Sxx.
            If S.Type = BinaryResources.GetInt(0) Or S.Type = BinaryResources.GetInt(3) Then
                Dim M_bt As Double
                Dim M_lambda_pH As Double
                Dim M_lambda_rH As Double
                Dim M_FcrH As Double
                M_bt = S.D / S.tP
                M_lambda_pH = BinaryResources.GetDouble(963) * S.E / S.Fy
                M_lambda_rH = BinaryResources.GetDouble(964) * S.E / S.Fy
                M_FcrH = BinaryResources.GetDouble(965) * S.E / S.Fy
                If M_bt > M_FcrH = True Then
                    Mu = BinaryResources.GetDouble(8)
                    s_BendingY = TextDecoder.Decode("", 63115)

                ElseIf M_bt <= M_lambda_rH = True Then
                    Mu = S.Fy * S.Zyy
                    s_BendingY = TextDecoder.Decode("", 59533)

                ElseIf M_bt > M_lambda_rH And If(M_bt <= M_lambda_pH, 0, 1) = BinaryResources.GetInt(1) Then
                    Mu = (BinaryResources.GetDouble(966) * S.E / (S.D * S.Fy / S.tP) + BinaryResources.GetDouble(9)) * S.Fy * S.Syy
                    s_BendingY = TextDecoder.Decode("", 61204)
                ElseIf M_bt > M_lambda_pH And If(M_bt <= M_FcrH, 0, 1) = BinaryResources.GetInt(1) Then
                    Mu = BinaryResources.GetDouble(429) * S.E * S.Syy / (S.D / S.tP)
                    s_BendingY = TextDecoder.Decode("", 63291)

                End If

            End If
            Return F.Height * Mu / BinaryResources.GetDouble(95)

        End Function
        ''' <summary>
        ''' Combines three demand-to-capacity ratios into one interaction value and writes a label
        ''' for the formula used. a4 is axial demand over L.Pa. a5 and a6 divide the X and Y demands
        ''' by L.SlendernessRatio and L.TorsionalDemand, which the beam check fills with moment
        ''' capacities. A zero capacity gives Infinity, or NaN when the demand is also zero.
        ''' </summary>
        Public Function Check_SteelBeam_LRFD_3(ByRef S As SteelBeamXml.SteelBeamSection, ByRef L As SteelBeamXml.BeamCheckData, ByRef F As SteelCodes.SteelCode, ByRef S_CheckStressAndBracing As String, A_Design As Double, X_Design As Double, Y_Design As Double) As Double
            Dim a1 = Abs(A_Design / S.A)
            Dim a2 = Abs(X_Design * BinaryResources.GetDouble(95) / S.Sxx)
            Dim a3 = Abs(Y_Design * BinaryResources.GetDouble(95) / S.Syy)
            Dim a4 = Abs(A_Design / L.Pa)
            Dim a5 = Abs(X_Design) / L.SlendernessRatio
            Dim a6 = Abs(Y_Design) / L.TorsionalDemand
            Dim ReturnValue As Double
            ' Each If yields 0 or 1, and each is compared with GetInt(1). The first branch needs
            ' a4 to fail both the >= GetDouble(82) test and the <= GetDouble(9) test. It then
            ' weights the two moment ratios by GetDouble(93)/GetDouble(690).
            If If(a4 >= BinaryResources.GetDouble(82), 0, 1) = BinaryResources.GetInt(1) And If(a4 <= BinaryResources.GetDouble(9), 0, 1) = BinaryResources.GetInt(1) Then
                ReturnValue = a4 + BinaryResources.GetDouble(93) * a5 / BinaryResources.GetDouble(690) + BinaryResources.GetDouble(93) * a6 / BinaryResources.GetDouble(690)
                S_CheckStressAndBracing = TextDecoder.Decode("", 60163)
            ElseIf a4 < BinaryResources.GetDouble(82) Then
                ' This branch divides the axial ratio by GetDouble(11) and adds the moment ratios
                ' unchanged.
                ReturnValue = a4 / BinaryResources.GetDouble(11) + a5 + a6
                S_CheckStressAndBracing = TextDecoder.Decode("", 62053)
            Else
                ' The remaining case is a plain sum. For example, a4=0.3, a5=0.4 and a6=0.2 give
                ' 0.9.
                ReturnValue = a4 + a5 + a6
                S_CheckStressAndBracing = TextDecoder.Decode("", 62897)
            End If
            Return ReturnValue
        End Function
    End Class
End Module
