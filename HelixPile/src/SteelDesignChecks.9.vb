Imports BinaryResources

Partial Friend Module SteelDesignChecks

    Partial Public Class BeamChecker


        ''' <summary>
        ''' Computes the strong-axis moment capacity and puts a limit-state label in msg.
        ''' Section.Type picks the path. Types GetInt(1), GetInt(2), GetInt(21) and custom sections
        ''' use length-based interpolation between Mp and Mrf, followed by flange/web and
        ''' eccentricity checks. Types GetInt(0) and GetInt(3) use the allowable-stress routine and
        ''' the D/tP slenderness bands. The result is Fy.Width times Mr. Mr is a Double that starts
        ''' at 0, so any case that no branch catches returns 0. The final msg is the text from the
        ''' last branch that ran.
        ''' </summary>
        Public Function StrongAxisMomentCapacity2(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Member As SteelBeamXml.BeamCheckData, ByRef Fy As SteelCodes.SteelCode, ByRef msg As String) As Double
            Dim Mr, Lr, X2, Xrb, Xcr, Xpt As Double
            ' f and sl are read once from BinaryResources and shared by every formula below. Fy −
            ' f is the reduced stress used for Mrf and inside the Lr root, so f must stay below
            ' Section.Fy for those terms to stay positive.
            Dim f As Double = GetDouble(85)
            Dim sl As Double = GetDouble(962)
            Dim Mp, Mrf, Mww As Double
            Dim Lpbs As Double
            Dim Lrbf As Double
            Dim Lpb As Double
            Dim LrbCheck As Double
            Dim Mnbf As Double
            Dim MuWeb As Double
            Dim MuFlange As Double
            Dim LpChecka As Double
            Dim LpCheckb As Double
            Dim LrcCheck As Double
            ' This If and the later GetInt(0)/GetInt(3) blocks are separate tests. A custom
            ' section whose Type is GetInt(0) or GetInt(3) runs both, and the later block's Mr and
            ' msg win.
            If Section.Type = GetInt(1) Or Section.Type = GetInt(2) Or Section.IsCustom Or Section.Type = GetInt(21) Then 'LRFD
                'F2
                Lpbs = GetDouble(443) * Section.rY / Math.Pow(Section.Fy, GetDouble(17)) / GetDouble(95) 'EQ F2-5
                ' X2 and Xcr only feed Lr. Here Lr holds the nested-root factor, not a length.
                ' Lrbf = rY·X2·Lr/(Fy − f), and it is then divided by GetDouble(95) like Lpbs, so
                ' both limits are on the same scale as Member.Lb.
                X2 = GetDouble(10) / Section.Sxx * Math.Pow(Section.E * sl * Section.J * Section.A / GetDouble(11), GetDouble(17))

                Xcr = GetDouble(15) * Section.Cw * Math.Pow(Section.Sxx / (sl * Section.J), GetDouble(11)) / Section.Iyy

                Lr = Math.Pow(GetDouble(9) + Math.Pow(GetDouble(9) + Xcr * Math.Pow(Section.Fy - f, GetDouble(11)), GetDouble(17)), GetDouble(17))
                Lrbf = Section.rY * X2 * Lr / (Section.Fy - f)

                Lrbf /= GetDouble(95)
                ' Mp and Mrf are divided by the same GetDouble(95) as the limit lengths. Mrf is
                ' recomputed unchanged in several branches below, so its value does not depend on
                ' which branch runs.
                Mp = Section.Zxx * Section.Fy / GetDouble(95)
                Mrf = Section.Sxx * (Section.Fy - f) / GetDouble(95)
                ' Runs only when both compactness codes equal GetInt(1). The three Lb bands are
                ' separate Ifs. If Lrbf ≤ Lpbs, a short Lb can pass both the first and the third
                ' test, and the third result then replaces the first.
                If (Section.WebIsCompact = GetInt(1) And Section.FlangeIsCompactB = GetInt(1)) Then  'F2-1
                    If Member.Lb <= Lpbs Then
                        Mr = Mp
                        msg = "LTB Limit State (AISC F2-1): " & Math.Round(Lpbs, GetInt(3)) & " < Lb(ft): NA"
                    End If
                    If Member.Lb > Lpbs And Member.Lb < Lrbf Then
                        Mrf = Section.Sxx * (Section.Fy - f) / GetDouble(95)
                        ' Straight-line drop from Mp at Lpbs to Mrf at Lrbf. For example, with Mp
                        ' = 100, Mrf = 70, Lpbs = 5, Lrbf = 15 and Lb = 10, Mr = 100 − 30·5/10 =
                        ' 85.
                        Mr = Mp - (Mp - Mrf) * (Member.Lb - Lpbs) / (Lrbf - Lpbs)
                        Mr = Math.Min(Mr, Mp)
                        msg = "LTB Limit State (AISC F2-2): " & Math.Round(Lpbs, GetInt(3)) & " < Lb(ft): " & Math.Round(Lrbf, GetInt(3)) & " < Lb(ft): NA"
                    End If
                    If Member.Lb >= Lrbf Then
                        msg = "LTB Limit State (AISC F2-3): " & Math.Round(Lrbf, GetInt(3)) & " < Lb(ft): NA"
                        Mrf = Section.Sxx * (Section.Fy - f) / GetDouble(95)
                        ' Elastic buckling moment from Lb, converted by GetDouble(95) inside the
                        ' root and again on the result, then capped at Mrf. Lb here is at least
                        ' Lrbf, so the division by Lb only fails if Lrbf is 0 or less.
                        Mr = Math.Min(GetDouble(10) / (Member.Lb * GetDouble(95)) * Math.Pow(Section.E * Section.Iyy * sl * Section.J + Section.Iyy * Section.Cw * Math.Pow(GetDouble(10) * Section.E / (Member.Lb * GetDouble(95)), GetDouble(11)), GetDouble(17)) / GetDouble(95), Mrf) 'F2-3
                    End If
                End If


                If Section.Type = GetInt(1) Or Section.Type = GetInt(2) Or Section.IsCustom Or Section.Type = GetInt(21) Then 'LRFD 
                    ' Runs when either compactness code is above GetInt(1), so it never runs
                    ' together with the compact branch. Codes below GetInt(1) enter neither branch
                    ' and leave Mr at 0.
                    If (Section.WebIsCompact > GetInt(1) Or Section.FlangeIsCompactB > GetInt(1)) Then   'F3-1
                        Mrf = Section.Sxx * (Section.Fy - f) / GetDouble(95)
                        ' The flange check comes first. The ratio bf/(GetDouble(11)·tf) is
                        ' compared with the lower limit LpCheckb and the upper limit LrcCheck. A
                        ' ratio beyond LrcCheck sends the flange to the allowable-stress route,
                        ' and the method returns right away.
                        LpChecka = Section.bf / (GetDouble(11) * Section.tf)
                        LpCheckb = GetDouble(317) / Section.Fy
                        LrcCheck = GetDouble(954) / Math.Pow(Section.Fy - GetDouble(85), GetDouble(17))
                        If LpChecka > LrcCheck Then
                            ' ComputeStrongAxisAllowableStress gets msg ByRef, but msg is replaced
                            ' straight after. The stress becomes a moment via Sxx/GetDouble(58),
                            ' capped at Sxx·Fy, and is then scaled by GetDouble(95) like every
                            ' other moment here.
                            MuWeb = ComputeStrongAxisAllowableStress(Section, Member, Fy, msg)
                            Mr = Math.Min(MuWeb * Section.Sxx / GetDouble(58), Section.Sxx * Section.Fy) / GetDouble(95)
                            msg = TextDecoder.Decode("", 63573)
                            Return Fy.Width * Mr
                        End If
                        ' Interpolates between Mp and Mrf by where the flange ratio lies between
                        ' LpCheckb and LrcCheck. A ratio below LpCheckb would give more than Mp,
                        ' which the Min prevents. For example, with Mp = 100, Mrf = 70, ratio 8
                        ' and limits 6 and 10, the result is 100 − 30·2/4 = 85.
                        MuFlange = Mp - (Mp - Mrf) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                        MuFlange = Math.Min(Mp, MuFlange)
                        ' LpChecka, LpCheckb and LrcCheck are reused for the web ratio (D −
                        ' GetDouble(11)·k)/tw. After this line they no longer hold flange values,
                        ' and the Lb bands below read the web values.
                        LpChecka = (Section.D - GetDouble(11) * Section.k) / Section.tw
                        LpCheckb = GetDouble(935) / Math.Pow(Section.Fy, GetDouble(17))
                        LrcCheck = GetDouble(925) / Math.Pow(Section.Fy, GetDouble(17))
                        If LpChecka > LrcCheck Then
                            MuWeb = ComputeStrongAxisAllowableStress(Section, Member, Fy, msg)
                            Mr = Math.Min(MuWeb * Section.Sxx / GetDouble(58), Section.Sxx * Section.Fy) / GetDouble(95)
                            msg = TextDecoder.Decode("", 63573)
                            Return Fy.Width * Mr
                        End If
                        MuWeb = Mp - (Mp - Mrf) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                        MuWeb = Math.Min(MuWeb, Mp)
                        ' Maps each local capacity back onto the Lpbs–Lrbf line: the length at
                        ' which the interpolated buckling moment would fall to that capacity. The
                        ' larger of the two lengths is kept. For example, with Lpbs = 5, Lrbf =
                        ' 15, Mp = 100, Mrf = 70 and MuWeb = 85, the length is 5 + 10·15/30 = 10.
                        Xpt = Math.Max(Lpbs + (Lrbf - Lpbs) * (Mp - MuWeb) / (Mp - Mrf), Lpbs + (Lrbf - Lpbs) * (Mp - MuFlange) / (Mp - Mrf))
                        ' Up to Xpt the smaller local capacity governs, and the label records
                        ' which one was smaller. Lb beyond Lrbf matches neither branch, so Mr
                        ' keeps its earlier value.
                        If Member.Lb <= Xpt Then
                            Mr = Math.Min(MuFlange, MuWeb)
                            If MuFlange <= MuWeb Then
                                msg = "LFB Limit State (AISC F3-1): "
                            Else
                                msg = "LFB Limit State (AISC F3-2): "
                            End If
                        ElseIf Member.Lb > Xpt And Member.Lb <= Lrbf = True Then
                            ' In the Xpt–Lrbf band, both local capacities are recomputed from the
                            ' ratios now held in LpChecka, LpCheckb and LrcCheck. Mr ends as the
                            ' smaller result, capped at Mp.
                            MuFlange = Mp - (Mp - Mrf) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                            MuWeb = Mp - (Mp - Mrf) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                            Mww = Mp - (Mp - Mrf) * (Member.Lb - Lpbs) / (Lrbf - Lpbs)
                            Mww = Math.Min(MuFlange, MuWeb)
                            Mww = Math.Min(MuFlange, Mww)
                            Mr = Math.Min(Mww, Mp)
                            msg = "LFB Limit State (AISC F3-3): "
                        End If
                    End If
                    ' Runs only when Member.Eccentricity exceeds GetDouble(9). Lpbs, Lrbf, Mp and
                    ' Mrf are recomputed from Section, replacing what the flange/web checks left.
                    ' Mr and Xpt carry over from those checks.
                    If Member.Eccentricity > GetDouble(9) Then
                        Lpbs = GetDouble(443) * Section.rY / Math.Pow(Section.Fy, GetDouble(17)) / GetDouble(95) 'EQ F2-5
                        X2 = GetDouble(10) / Section.Sxx * Math.Pow(Section.E * sl * Section.J * Section.A / GetDouble(11), GetDouble(17))

                        Xcr = GetDouble(15) * Section.Cw / Section.Iyy * Math.Pow(Section.Sxx / (sl * Section.J), GetDouble(11))
                        Lrbf = Section.rY * X2 / (Section.Fy - f) _
                            * Math.Pow(GetDouble(9) + Math.Pow(GetDouble(9) + Xcr * Math.Pow(Section.Fy - f, GetDouble(11)), GetDouble(17)), GetDouble(17))
                        Lrbf /= GetDouble(95)
                        Mp = Section.Zxx * Section.Fy / GetDouble(95)
                        Mrf = Section.Sxx * (Section.Fy - f) / GetDouble(95)
                        ' Shifts Lpbs by (e·Mp − Mp)·(Lrbf − Lpbs)/(e·(Mp − Mrf)). For example,
                        ' with e = 2, Mp = 100, Mrf = 70, Lpbs = 5 and Lrbf = 15, Xrb = 5 +
                        ' 100·10/60 ≈ 21.7.
                        Xrb = Lpbs + (Member.Eccentricity * Mp - Mp) * (Lrbf - Lpbs) / (Member.Eccentricity * (Mp - Mrf))
                        Lr = Math.Pow(Section.E * Section.Iyy * sl * Section.J / GetDouble(11), GetDouble(17))
                        LrbCheck = Math.Pow(GetDouble(9) + Math.Pow(GetDouble(9) + GetDouble(15) * Section.Cw * Mp * Mp / (Section.Iyy * Member.Eccentricity * Member.Eccentricity * sl * sl * Lpb * Lpb), GetDouble(17)), GetDouble(17))
                        LrcCheck = Member.Eccentricity * GetDouble(10) / Mp * Lr * LrbCheck
                        ' The governing limit length is the smaller of Xrb and the length LrcCheck
                        ' built from e, Mp, Lr and LrbCheck.
                        LpChecka = Math.Min(Xrb, LrcCheck)
                        If Member.Lb = LpChecka Then
                            ' Only on an exact match of Lb with the limit is Member.Eccentricity
                            ' overwritten with a ratio of Fy·Zxx to (Fy − GetDouble(85))·Sxx.
                            ' Member is ByRef, so the caller sees the new value, and the branches
                            ' below multiply by it.
                            Member.Eccentricity = Section.Fy * Section.Zxx / ((Section.Fy - GetDouble(85)) * Section.Sxx) / GetDouble(95)
                        End If
                        ' For compact codes, Lb at or below the limit gives Mp. Above the limit,
                        ' the Mr left by earlier branches is scaled by the eccentricity and capped
                        ' at Mp.
                        If Section.FlangeIsCompactB = GetInt(1) And Section.WebIsCompact = GetInt(1) Then
                            If Member.Lb <= LpChecka = True Then
                                Mr = Mp
                                msg = "LFB Limit State (AISC F3-4): " & Math.Round(LpChecka, GetInt(3)) & " < Lb(ft): NA"
                            ElseIf Member.Lb > LpChecka Then
                                Mr = Math.Min(Member.Eccentricity * Mr, Mp)
                                msg = "LFB Limit State (AISC F3-5): " & Math.Round(LpChecka, GetInt(3)) & " < Lb(ft): NA"
                            End If
                        End If
                        ' Codes equal to GetInt(0) use an elastic buckling moment Mnbf capped at
                        ' Mrf, and a limit built from Xpt. Xpt is still 0 if the flange/web branch
                        ' did not run.
                        If Section.FlangeIsCompactB = GetInt(0) Or Section.WebIsCompact = GetInt(0) Then
                            Mnbf = GetDouble(10) / Member.Lb * Math.Pow(Section.E * Section.Iyy * sl * Section.J + Section.Iyy * Section.Cw * Math.Pow(GetDouble(10) * Section.E / (Member.Lb * GetDouble(95)), GetDouble(11)), GetDouble(17))
                            Mnbf = Math.Min(Mnbf, Mrf)
                            LpCheckb = Xpt + (Member.Eccentricity * Mnbf - Mnbf) * (Lrbf - Lpbs) / (Member.Eccentricity * (Mp - Mrf))
                            If Member.Lb <= LpCheckb Then
                                Mr = Math.Min(Mr, Mp)
                                msg = "LFB Limit State (AISC F3-6): " & Math.Round(LpChecka, GetInt(3)) & " < Lb(ft): NA"
                            ElseIf Member.Lb > LpCheckb Then
                                Mr = Math.Min(Member.Eccentricity * Mr, Mnbf)
                                msg = "LFB Limit State (AISC F3-7): " & Math.Round(LpChecka, GetInt(3)) & " < Lb(ft): NA"
                            End If
                        End If
                    End If
                End If

            End If

            ' First takes the allowable-stress moment, divided by GetDouble(199) rather than
            ' GetDouble(58). The next block, under the same condition, replaces Mr and msg
            ' whenever Lambda lands in one of its bands.
            If Section.Type = GetInt(0) Or Section.Type = GetInt(3) Then
                MuWeb = ComputeStrongAxisAllowableStress(Section, Member, Fy, msg)
                Mr = Math.Min(MuWeb * Section.Sxx / GetDouble(199), Section.Sxx * Section.Fy) / GetDouble(95)
                msg = "LFB Limit State (AISC F3-4):"
            End If

            If Section.Type = GetInt(0) Or Section.Type = GetInt(3) Then
                Dim Lambda As Double 'Slenderness Ration for Bending
                Dim lambdap As Double 'Limiting Slendernes Ratio for a compact element
                Dim lambdar As Double 'Limiting Slenderess Ratio for a noncompact element
                ' Lambda = D/tP, and all three limits scale as E/Fy. The code tests the bands in
                ' the order lambdar, lambdap, Lrbf: up to lambdar is compact, up to lambdap is not
                ' compact, and up to Lrbf is slender.
                Lambda = Section.D / Section.tP
                lambdap = GetDouble(963) * Section.E / Section.Fy
                lambdar = GetDouble(964) * Section.E / Section.Fy
                Lrbf = GetDouble(965) * Section.E / Section.Fy
                ' Past Lrbf the method returns early with Mr = GetDouble(8) and skips the final
                ' assignment.
                If Lambda > Lrbf Then
                    Mr = GetDouble(8)
                    msg = "The Member is CrossSection Slender"
                    Return Fy.Width * Mr
                End If
                If Lambda <= lambdar Then
                    Mr = Section.Fy * Section.Zxx / GetDouble(95)
                    msg = "The Member is Compact"
                ElseIf Lambda > lambdar And Lambda <= lambdap = True Then
                    ' Fy·Sxx times (GetDouble(966)·E/(D·Fy/tP) + GetDouble(9)), so the moment
                    ' falls as D/tP grows.
                    Mr = (GetDouble(966) * Section.E / (Section.D * Section.Fy / Section.tP) + GetDouble(9)) * Section.Fy * Section.Sxx / GetDouble(95)
                    msg = "The Member is not Compact"
                ElseIf Lambda > lambdap And Lambda <= Lrbf Then
                    Mr = GetDouble(429) * Section.E * Section.Sxx / (Section.D / Section.tP) / GetDouble(95)
                    msg = "The Member is Slender"
                End If
            End If
            ' Assigning to the function name sets the return value. Fy.Width scales whichever Mr
            ' the last branch set.
            StrongAxisMomentCapacity2 = Fy.Width * Mr
        End Function


        ''' <summary>
        ''' Follows the same two-path structure as the strong-axis method, but with Syy/Zyy moments,
        ''' and returns Fy.Height·Mr. Compactness comes from the WebIsCompact and FlangeIs
        ''' arguments, not from Section. With no As clause, the Double result is returned as Object.
        ''' </summary>
        Public Function WeakAxisMomentCapacity(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Member As SteelBeamXml.BeamCheckData, ByRef Fy As SteelCodes.SteelCode, ByRef msg As String, WebIsCompact As Integer, FlangeIs As Integer)
            Dim Mry, Lry, X1, X2, Mpy, Mr As Double
            Dim f As Double = GetDouble(85)
            Dim sl As Double = GetDouble(962)
            Dim Lpbs As Double
            Dim Lbpf As Double
            Dim Mry2 As Double
            Dim Lpbs2 As Double
            Dim LrbCheck As Double
            Dim Xcr As Double
            If Section.Type = GetInt(1) Or Section.Type = GetInt(2) Or Section.IsCustom Or Section.Type = GetInt(21) Then 'LRFD
                'F6
                If WebIsCompact = GetInt(1) And FlangeIs = GetInt(1) Then
                    Mpy = Section.Zyy * Section.Fy / GetDouble(95)
                    msg = "The Lateral-Torsional Buckling Cannot Occur"
                    Return Fy.Height * Mpy
                End If
                ' Lpbs and Lry are built exactly like the strong-axis limits, from rY, Sxx, Cw, J
                ' and A. Only the moments Mry and Mpy use the weak-axis moduli.
                Lpbs = GetDouble(443) * Section.rY / Math.Pow(Section.Fy, GetDouble(17)) / GetDouble(95) 'EQ F2-5
                X2 = GetDouble(10) / Section.Sxx * Math.Pow(Section.E * sl * Section.J * Section.A / GetDouble(11), GetDouble(17))

                X1 = GetDouble(15) * Section.Cw * Math.Pow(Section.Sxx / (sl * Section.J), GetDouble(11)) / Section.Iyy

                LrbCheck = Math.Pow(GetDouble(9) + Math.Pow(GetDouble(9) + X1 * Math.Pow(Section.Fy - f, GetDouble(11)), GetDouble(17)), GetDouble(17))
                Lry = Section.rY * X2 * LrbCheck / (Section.Fy - f)
                Lry /= GetDouble(95)
                Mry = Section.Syy * (Section.Fy - f) / GetDouble(95)
                Mpy = Section.Zyy * Section.Fy / GetDouble(95)
                Dim LpChecka As Double = Section.bf / (GetDouble(11) * Section.tf)
                Dim LpCheckb As Double = GetDouble(317) / Section.Fy
                Dim LrcCheck As Double = GetDouble(954) / Math.Pow(Section.Fy - GetDouble(85), GetDouble(17))
                ' Despite its name, Lbpf holds a moment: the flange capacity interpolated between
                ' Mpy and Mry by the flange ratio, capped at Mpy.
                Lbpf = Mpy - (Mpy - Mry) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                Lbpf = Math.Min(Lbpf, Mpy)
                ' A flange ratio above LrcCheck skips this block and falls through to the
                ' allowable-stress path below. Otherwise, every path inside returns.
                If Not (LpChecka > LrcCheck) Then
                    LpChecka = (Section.D - GetDouble(11) * Section.k) / Section.tw
                    LpCheckb = GetDouble(935) / Math.Pow(Section.Fy, GetDouble(17))
                    LrcCheck = GetDouble(925) / Math.Pow(Section.Fy, GetDouble(17))
                    Lpbs2 = Mpy - (Mpy - Mry) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                    Lpbs2 = Math.Min(Lpbs2, Mpy)
                    ' Here Xcr is a length, not the strong-axis Xcr factor: the larger of the
                    ' lengths at which the interpolated capacity equals the web and flange
                    ' capacities.
                    Xcr = Math.Max(Lpbs + (Lry - Lpbs) * (Mpy - Lpbs2) / (Mpy - Mry), Lpbs + (Lry - Lpbs) * (Mpy - Lbpf) / (Mpy - Mry))
                    If Member.Lb <= Xcr Then
                        Mr = Math.Min(Lbpf, Lpbs2)
                        If Lbpf <= Lpbs2 Then
                            msg = "Compression Flange Yielding (F6-1):"
                        Else
                            msg = "Compression Flange Yielding (F6-2):"
                        End If
                    ElseIf Member.Lb > Xcr And Member.Lb <= Lry = True Then
                        Lbpf = Mpy - (Mpy - Mry) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                        Lpbs2 = Mpy - (Mpy - Mry) * (LpChecka - LpCheckb) / (LrcCheck - LpCheckb)
                        Mry2 = Mpy - (Mpy - Mry) * (Member.Lb - Lpbs) / (Lry - Lpbs)
                        Mry2 = Math.Min(Lbpf, Lpbs2)
                        Mry2 = Math.Min(Lbpf, Mry2)
                        Mr = Mry2
                        msg = "Compression Flange Yielding (F6-3):"
                    End If
                    Return Fy.Height * Mr
                End If
            End If

            ' Reached by non-LRFD types and by LRFD sections with a slender flange. Lbpf is reused
            ' to hold a stress, which becomes a moment via Syy/GetDouble(58), capped at Syy·Fy.
            Lbpf = ComputeStrongAxisAllowableStress(Section, Member, Fy, msg)
            Mr = Math.Min(Lbpf * Section.Syy / GetDouble(58), Section.Syy * Section.Fy) / GetDouble(95)
            msg = "Compression Flange Yielding (F6-1):"

            ' Types GetInt(0) and GetInt(3) then replace Mr using the D/tP bands. Unlike the
            ' strong-axis method, the cross-section-slender case does not return early. It sets Mr
            ' = GetDouble(8) and reaches the common return.
            If Section.Type = GetInt(0) Or Section.Type = GetInt(3) Then
                Dim Lambda As Double
                Dim lambdap As Double
                Dim lambdar As Double
                Dim Lambdaf As Double
                Lambda = Section.D / Section.tP
                lambdap = GetDouble(963) * Section.E / Section.Fy
                lambdar = GetDouble(964) * Section.E / Section.Fy
                Lambdaf = GetDouble(965) * Section.E / Section.Fy
                If Lambda > Lambdaf Then
                    Mr = GetDouble(8)
                    msg = ("The Member is Cross-section Slender")
                ElseIf Lambda <= lambdar Then
                    Mr = Section.Fy * Section.Zyy / GetDouble(95)
                    msg = ("The Member is Compact")
                ElseIf Lambda > lambdar And Lambda <= lambdap Then
                    ' The same not-compact expression as the strong axis, with Syy in place of
                    ' Sxx.
                    Mr = (GetDouble(966) * Section.E / (Section.D * Section.Fy / Section.tP) + GetDouble(9)) * Section.Fy * Section.Syy / GetDouble(95)
                    msg = ("The Member is not Compact")
                ElseIf Lambda > lambdap And Lambda <= Lambdaf Then
                    Mr = GetDouble(429) * Section.E * Section.Syy / (Section.D / Section.tP) / GetDouble(95)
                    msg = ("The Member is Slender")
                End If
            End If
            Return Fy.Height * Mr
        End Function

        ''' <summary>
        ''' Returns Fy times GetDouble(247). With no As clause, the result is returned as Object.
        ''' </summary>
        Public Function Fu_Tens_LRFD_2(ByRef Section As SteelBeamXml.SteelBeamSection)
            Return Section.Fy * GetDouble(247)
        End Function

    End Class

End Module
