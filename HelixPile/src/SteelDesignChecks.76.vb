' Computes a steel beam's major-axis bending capacity along the AISC 360-16 branches named in its
' log text, and records each intermediate value as a line in the caller's Log. The single method
' reads section properties from cSection, the unbraced length Lb and an Eccentricity multiplier
' from CBData, and a Width from Analysis. It sorts the flange and web slenderness into the flags
' FlgSec and FlgCycleConvergence, then runs the checks chosen by cSection.Type; each candidate
' capacity is combined with Math.Min, so the smallest one governs. A Do...Loop While False block
' lets Exit Do end the checks early, and the result is then scaled by Analysis.Width and divided
' by a resource constant.
Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns Analysis.Width * MuX / GetDouble(95), where MuX is the governing capacity found
        ''' below. Notes is overwritten with a label for whichever limit state last lowered or set
        ''' MuX, and Log only ever grows. The shown code only reads cSection, CBData and Analysis,
        ''' even though they are passed ByRef. Log must be a non-null list, because the method calls
        ''' Log.Add unconditionally.
        ''' </summary>
        Public Function MuX_AISC_360_16(ByRef cSection As SteelBeamXml.SteelBeamSection, ByRef CBData As SteelBeamXml.BeamCheckData,
                                        ByRef Analysis As SteelCodes.SteelCode, ByRef Notes As String, ByRef Log As List(Of String)) As Double
            ' MuX carries the running governing capacity. Mn1 and Mn2 hold candidate capacities
            ' from the lateral-torsional and flange checks, and each one is folded into MuX
            ' through Math.Min.
            Dim MuX, Mn1, Mn2 As Double
            ' Several of these are reused across branches with different meanings. lamda holds the
            ' web ratio T/tw first, then a flange ratio in the F3.2 block, and D/tP in the Type
            ' GetInt(0)/GetInt(20) block. Lp, Lr and Aux are likewise recomputed per branch, so a
            ' value is valid only inside the block that set it.
            Dim Mp, Mn, Lp, Lr, FL, Aux, lamda, lamdar, lamdaP, h_tw_limit2, h_tw_limit As Double
            Dim strHT As String
            Dim bftf, h_tw As Double
            ' FlgCycleConvergence holds the web slenderness class and FlgSec the flange class.
            ' Their values are compared against GetInt(0), GetInt(1) and GetInt(3) in the blocks
            ' below.
            Dim FlgCycleConvergence As Integer
            Dim FlgSec As Integer
            ' Both flags start at the GetInt(1) class, so a section whose ratios never pass a
            ' lower limit keeps that class. This start value also applies when no classification
            ' code runs for the section's Type.
            FlgCycleConvergence = BinaryResources.GetInt(1)
            FlgSec = BinaryResources.GetInt(1)
            ' Mp is the plastic moment Zxx*Fy and Mn is the first-yield moment Sxx*Fy. For
            ' example, Zxx = 500 and Fy = 2.4 give Mp = 1200. Later blocks use the ratio Mp/Mn =
            ' Zxx/Sxx as the upper bound for Rpc.
            Mp = cSection.Zxx * cSection.Fy
            Mn = cSection.Sxx * cSection.Fy
            strHT = "\phi =" & Math.Round(Mp, BinaryResources.GetInt(3)) & " ton.m"
            ' Every Log entry follows this pattern: a decoded prefix, the text held in strHT, then
            ' a decoded suffix. The values are rounded only for display, and the unrounded values
            ' carry on into the calculations.
            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
            strHT = "M_n=M_p=" & Math.Round(Mn, BinaryResources.GetInt(3)) & " ton.m"
            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
            ' The loop body runs exactly once. Exit Do acts as an early exit that jumps straight
            ' to the Width scaling after Loop While False, so the final scaling and log line run
            ' on every path.
            Do
                ' Type GetInt(1), Type GetInt(2) and any custom section take this I-shape path.
                ' The Type tests further down are separate If blocks rather than ElseIf, so a
                ' custom section whose Type also matches one of them can be processed by that
                ' block as well, unless an Exit Do fires first.
                If cSection.Type = BinaryResources.GetInt(1) Or cSection.Type = BinaryResources.GetInt(2) Or cSection.IsCustom = True Then
                    ' LTB_Limit scales bf/tf into the flange ratio bftf. It keeps GetDouble(17)
                    ' except for Type GetInt(2), which uses GetDouble(9). bftf is used both for
                    ' the classification below and for the flange local buckling interpolation in
                    ' the F4 and slender-web blocks.
                    Dim LTB_Limit As Double = BinaryResources.GetDouble(17)
                    If cSection.Type = BinaryResources.GetInt(2) Then
                        LTB_Limit = BinaryResources.GetDouble(9)
                    End If
                    bftf = LTB_Limit * cSection.bf / cSection.tf
                    ' Both limits raise E/Fy to the same power, so lamdar/lamdaP always equals
                    ' GetDouble(9)/GetDouble(968), whatever the material. Only the absolute size
                    ' of the limits changes with E/Fy.
                    lamdaP = BinaryResources.GetDouble(968) * (cSection.E / cSection.Fy) ^ BinaryResources.GetDouble(17)
                    lamdar = BinaryResources.GetDouble(9) * (cSection.E / cSection.Fy) ^ BinaryResources.GetDouble(17)
                    strHT = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63145) & Math.Round(LTB_Limit, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61717) & Math.Round(bftf, BinaryResources.GetInt(3))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    strHT = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61004) & Math.Round(lamdaP, BinaryResources.GetInt(3))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    strHT = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61159) & Math.Round(lamdar, BinaryResources.GetInt(3))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    ' There are three flange classes, with boundaries that matter: bftf exactly
                    ' equal to lamdaP keeps the initial class, and bftf exactly equal to lamdar
                    ' falls in the middle class GetInt(0). Only a ratio above lamdar gives
                    ' GetInt(3).
                    If bftf > lamdaP And bftf <= lamdar Then
                        FlgSec = BinaryResources.GetInt(0)
                        strHT = TextDecoder.Decode("", 60971) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62746) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61745) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63152)
                    ElseIf bftf > lamdar Then
                        FlgSec = BinaryResources.GetInt(3)
                        strHT = TextDecoder.Decode("", 58653) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59277) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63152)
                    Else
                        strHT = TextDecoder.Decode("", 60958) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60540) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58864)
                    End If
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    ' The web ratio uses the T field over tw, and both web limits scale with
                    ' Math.Sqrt(E/Fy). The three-way split mirrors the flange one: equal to
                    ' h_tw_limit keeps the initial class, and equal to h_tw_limit2 gives
                    ' GetInt(0).
                    lamda = cSection.T / cSection.tw
                    h_tw_limit = BinaryResources.GetDouble(973) * Math.Sqrt(cSection.E / cSection.Fy)
                    h_tw_limit2 = BinaryResources.GetDouble(445) * Math.Sqrt(cSection.E / cSection.Fy)
                    If lamda > h_tw_limit And lamda <= h_tw_limit2 Then
                        FlgCycleConvergence = BinaryResources.GetInt(0)
                        strHT = TextDecoder.Decode("", 59061)
                    ElseIf lamda > h_tw_limit2 Then
                        FlgCycleConvergence = BinaryResources.GetInt(3)
                        strHT = TextDecoder.Decode("", 63322)
                    Else
                        strHT = TextDecoder.Decode("", 63328)
                    End If
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    ' h0 = D - tf is the length that multiplies Sxx in the Lr and Fcr formulas of
                    ' both LTB blocks. cFactor also uses it for Type GetInt(2).
                    Dim h0 As Double = cSection.D - cSection.tf
                    Dim Fcr, rt, aw, kc, Rpg As Double
                    ' This F2 block runs only while the web flag still holds its initial value. It
                    ' finds the lateral-torsional limits Lp and Lr and the Lb-dependent capacity.
                    ' The GetDouble(304) factor is applied to both Lp and Lr, so they stay in the
                    ' same length unit as CBData.Lb, which the log labels Cm.
                    If FlgCycleConvergence = BinaryResources.GetInt(1) And FlgSec >= BinaryResources.GetInt(1) Then
                        strHT = "AISC 360-16 F2.3 Compact Doubly-Symmetric I-Shaped Member."
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        strHT = ""
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Lp = BinaryResources.GetDouble(971) * cSection.rY * Math.Sqrt(cSection.E / cSection.Fy)
                        Lp *= BinaryResources.GetDouble(304)
                        Log.Add("L_p = " & Math.Round(Lp, BinaryResources.GetInt(3)) & " Cm")
                        ' When the beam is braced within Lp, the capacity is the full plastic
                        ' moment. The early exit happens only when FlgSec is the literal 0.
                        ' Otherwise the method goes on computing Lr, but since neither Lb > Lp
                        ' branch below applies, MuX stays at Mp and then flows into the F3.2
                        ' check.
                        If CBData.Lb <= Lp Then
                            MuX = Mp
                            Notes = TextDecoder.Decode("", 61227)
                            strHT = ""
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            strHT = "M_n=M_p=" & Math.Round(MuX, BinaryResources.GetInt(3)) & " ton.m"
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            If FlgSec = 0 Then Exit Do
                        End If
                        ' rts is computed as the square root of sqrt(Iyy*Cw)/Sxx. For example, Iyy
                        ' = 100, Cw = 10000 and Sxx = 10 give sqrt(1,000,000) = 1000, then 1000/10
                        ' = 100, so rts = 10.
                        Dim rts As Double = Math.Sqrt(Math.Sqrt(cSection.Iyy * cSection.Cw) / cSection.Sxx)
                        strHT = " r_ts=" & Math.Round(rts, BinaryResources.GetInt(2)) & " Cm"
                        Log.Add(TextDecoder.Decode("", 59425) & Math.Round(rts ^ BinaryResources.GetDouble(11), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58709))
                        Log.Add(TextDecoder.Decode("", 58088) & Math.Round(rts, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61893))
                        ' cFactor multiplies J in both Lr and Fcr. It stays at GetDouble(9) except
                        ' for Type GetInt(2), where it becomes h0 * GetDouble(17) * sqrt(Iyy/Cw),
                        ' so that section type gets its own torsional term.
                        Dim cFactor As Double = BinaryResources.GetDouble(9)
                        If cSection.Type = BinaryResources.GetInt(2) Then
                            cFactor = h0 * BinaryResources.GetDouble(17) * Math.Sqrt(cSection.Iyy / cSection.Cw)
                            strHT = TextDecoder.Decode("", 59466)
                            Log.Add(TextDecoder.Decode("", 59431) & Math.Round(cFactor, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60853))
                        Else
                            strHT = TextDecoder.Decode("", 61686)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        End If
                        ' Lr is built in three steps: an inner ratio Fy*Sxx*h0/(E*J*cFactor), a
                        ' nested square root of that ratio, then the outer product with rts. These
                        ' are Double operations, so a J or cFactor of zero produces Infinity or
                        ' NaN here instead of an exception.
                        Aux = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (BinaryResources.GetDouble(2) * cSection.Fy * cSection.Sxx * h0 / (cSection.E * cSection.J * cFactor))
                        Aux = Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(Aux))
                        Lr = BinaryResources.GetDouble(888) * rts * (cSection.E / (BinaryResources.GetDouble(2) * cSection.Fy)) * Math.Sqrt(cSection.J * cFactor / (cSection.Sxx * h0)) * Aux
                        Lr *= BinaryResources.GetDouble(304)
                        Log.Add(TextDecoder.Decode("", 61386) & Math.Round(Lr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57391))
                        ' In the inelastic range, the capacity drops linearly from Eccentricity*Mp
                        ' at Lp to Eccentricity*GetDouble(2)*Fy*Sxx at Lr. For example, Lp = 100,
                        ' Lr = 300 and Lb = 200 give a fraction of 0.5, so MuX lands halfway
                        ' between those two ends.
                        If CBData.Lb > Lp And CBData.Lb <= Lr Then
                            strHT = TextDecoder.Decode("", 59622)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            MuX = CBData.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * cSection.Fy * cSection.Sxx) * ((CBData.Lb - Lp) / (Lr - Lp)))
                            Log.Add(TextDecoder.Decode("", 63270) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62072))
                            Notes = "Inelastic Lateral-Torsional Buckling ( \lambda"
                        ElseIf CBData.Lb > Lr Then
                            strHT = TextDecoder.Decode("", 58684)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            ' For Lb beyond Lr, the elastic critical stress combines a term in E
                            ' divided by a power of the slenderness Lb*GetDouble(95)/rts, and a
                            ' square root that carries the same torsional ratio J*cFactor/(Sxx*h0)
                            ' used for Lr. Eccentricity scales the whole stress before it is
                            ' multiplied by Sxx.
                            Fcr = CBData.Eccentricity * BinaryResources.GetDouble(953) * cSection.E / (CBData.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * cSection.J * cFactor / (cSection.Sxx * h0) * (CBData.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11))
                            Log.Add(TextDecoder.Decode("", 61323) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 60974) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62191))
                            MuX = Fcr * cSection.Sxx
                            Log.Add(TextDecoder.Decode("", 58700) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63705))
                            Notes = "ELASTIC LATERIAL-TORSIONAL BUCKLING ("
                        End If
                        ' Whichever Lb range applied, the LTB result is capped at the plastic
                        ' moment. The Eccentricity multiplier can therefore never push MuX above
                        ' Mp.
                        MuX = Math.Min(MuX, Mp)
                        Log.Add(TextDecoder.Decode("", 62100) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58632))
                    End If

                    ' The F3.2 flange check also requires the initial web flag, but it accepts a
                    ' wider FlgSec range than the F2 block above. A section can therefore pass
                    ' through both blocks, and then the LTB capacity from F2 is already in MuX
                    ' when Mn1 is folded in. The Exit Do at the end of this block means the later
                    ' web blocks never run after it.
                    If FlgCycleConvergence = BinaryResources.GetInt(1) And FlgSec >= BinaryResources.GetInt(0) Then
                        strHT = "1. AISC 360-16 F3.2 I-Shaped Member bending about major axis."
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' lamda is overwritten here with the flange ratio bf/(GetDouble(11)*tf),
                        ' replacing the web ratio from above. The interpolation below uses this
                        ' value against the lamdaP and lamdar limits computed for bftf.
                        lamda = cSection.bf / (BinaryResources.GetDouble(11) * cSection.tf)
                        strHT = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58242) & Math.Round(lamda, BinaryResources.GetInt(3))
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        strHT = TextDecoder.Decode("", 59895) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60283) & Math.Round(lamda, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61502)
                        Log.Add(TextDecoder.Decode("", 63367) & strHT & TextDecoder.Decode("", 62165))
                        If FlgSec = BinaryResources.GetInt(0) Then
                            ' The flange local buckling capacity interpolates on lamda between
                            ' Eccentricity*Mp at lamdaP and Eccentricity*GetDouble(2)*Fy*Sxx at
                            ' lamdar. For example, a lamda a quarter of the way from lamdaP to
                            ' lamdar removes a quarter of that span.
                            Mn1 = CBData.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * cSection.Fy * cSection.Sxx) * ((lamda - lamdaP) / (lamdar - lamdaP)))
                            strHT = TextDecoder.Decode("", 60872)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            strHT = TextDecoder.Decode("", 61622) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58674) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57572) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60232) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59338) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61504)
                            Log.Add(TextDecoder.Decode("", 57792) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60377) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62247) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63711) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58619) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59720))
                            Notes = TextDecoder.Decode("", 63627)
                        ElseIf FlgSec = BinaryResources.GetInt(3) Then
                            strHT = TextDecoder.Decode("", 61057)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            ' Aux plays the role of a web-dependent coefficient. It shrinks as
                            ' T/tw grows, and is then clamped: first raised to at least
                            ' GetDouble(489), then lowered to at most GetDouble(979). The
                            ' slender-flange capacity is proportional to Aux*Sxx and falls with a
                            ' power of lamda.
                            Aux = BinaryResources.GetDouble(15) / Math.Sqrt(cSection.T / cSection.tw)
                            Log.Add(TextDecoder.Decode("", 62239) & Math.Round(Aux, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60559))
                            Aux = Math.Max(Aux, BinaryResources.GetDouble(489))
                            Aux = Math.Min(Aux, BinaryResources.GetDouble(979))
                            Log.Add(TextDecoder.Decode("", 58741) & Math.Round(Aux, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61893))
                            Mn1 = BinaryResources.GetDouble(247) * cSection.E * Aux * cSection.Sxx / lamda ^ BinaryResources.GetDouble(11)
                            Log.Add(TextDecoder.Decode("", 57833) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62709) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59630))
                            Notes = TextDecoder.Decode("", 61488)
                        End If
                        ' Mn1 can only lower MuX here, never raise it. The suffix is appended to
                        ' whatever Notes label was set last, so the caller sees the governing
                        ' label plus this marker.
                        MuX = Math.Min(MuX, Mn1)
                        Log.Add(TextDecoder.Decode("", 62100) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58632))
                        Notes = Notes & TextDecoder.Decode("", 63353)
                        Exit Do
                    End If

                    ' This block runs for the middle web class GetInt(0) and applies the F4
                    ' checks. Every route to this point skips the F3.2 block, because that block
                    ' ends in Exit Do. lamda therefore still holds the web ratio T/tw from the
                    ' classification step.
                    If FlgCycleConvergence = BinaryResources.GetInt(0) And FlgSec >= BinaryResources.GetInt(1) Then
                        strHT = TextDecoder.Decode("", 63149)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Dim Rpc As Double
                        If cSection.T / cSection.tw > h_tw_limit Then
                            ' Rpc falls linearly from Mp/Mn at h_tw_limit to GetDouble(9) at
                            ' h_tw_limit2, and is then capped at Mp/Mn. For example, with Mp/Mn =
                            ' 1.1 and lamda halfway between the two limits, Rpc is halfway between
                            ' 1.1 and GetDouble(9).
                            Rpc = Mp / Mn - (Mp / Mn - BinaryResources.GetDouble(9)) * (lamda - h_tw_limit) / (h_tw_limit2 - h_tw_limit)
                            strHT = TextDecoder.Decode("", 63477) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60047) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60587) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57545) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60230) & Math.Round(Rpc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59792)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            Log.Add(TextDecoder.Decode("", 60339) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60377) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62247) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63711) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57932) & Math.Round(Rpc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63479))
                            Rpc = Math.Min(Rpc, Mp / Mn)
                            strHT = TextDecoder.Decode("", 57844) & Math.Round(Mp / Mn, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62778) & Math.Round(Rpc, BinaryResources.GetInt(2))
                            Log.Add(TextDecoder.Decode("", 62071) & Math.Round(Rpc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63479))
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Else
                            ' For a web ratio at or below h_tw_limit, Rpc takes its upper bound
                            ' Mp/Mn, so Rpc*Mn equals Mp.
                            Rpc = Mp / Mn
                            strHT = TextDecoder.Decode("", 61363) & Math.Round(Rpc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59070) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59766)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            Log.Add(TextDecoder.Decode("", 60020) & Math.Round(Rpc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58846))
                        End If
                        ' Rpc*Fy*Sxx equals Rpc*Mn. This is the starting upper bound for the F4
                        ' path, and the LTB and flange checks below can only reduce it.
                        MuX = Rpc * cSection.Fy * cSection.Sxx
                        Notes = TextDecoder.Decode("", 58047)
                        strHT = TextDecoder.Decode("", 61401) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60091)
                        Log.Add(TextDecoder.Decode("", 62840) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60547))
                        strHT = TextDecoder.Decode("", 62565)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' FL is the reduced stress GetDouble(2)*Fy that sets the capacity at Lr.
                        ' aw compares the web area T*tw with the rest of the section area. For
                        ' example, T = 40, tw = 1 and A = 100 give 40/(GetDouble(17)*60).
                        FL = BinaryResources.GetDouble(2) * cSection.Fy
                        strHT = TextDecoder.Decode("", 59745) & Math.Round(FL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63191)
                        Log.Add(TextDecoder.Decode("", 62326) & Math.Round(FL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59090))
                        aw = cSection.T * cSection.tw / (BinaryResources.GetDouble(17) * (cSection.A - cSection.T * cSection.tw))
                        strHT = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58476) & Math.Round(aw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61566)
                        Log.Add(TextDecoder.Decode("", 58857) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 57837) & Math.Round(aw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61436))
                        ' rt comes from bf and aw, so a larger web share aw gives a smaller rt and
                        ' therefore shorter Lp and Lr.
                        rt = cSection.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                        Log.Add(TextDecoder.Decode("", 60320) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61994) & Math.Round(rt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59065))
                        Lp = BinaryResources.GetDouble(102) * rt * Math.Sqrt(cSection.E / cSection.Fy)
                        Lp *= BinaryResources.GetDouble(304)
                        Log.Add(TextDecoder.Decode("", 63209) & Math.Round(Lp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63732))
                        ' Lr is assembled in the same three-step pattern as in the F2 block, but
                        ' with FL and rt in place of GetDouble(2)*Fy and rts, and with no cFactor
                        ' on J.
                        Aux = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (FL * cSection.Sxx * h0 / (cSection.E * cSection.J)) ^ BinaryResources.GetDouble(11)
                        Aux = Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(Aux))
                        Lr = BinaryResources.GetDouble(888) * rt * (cSection.E / FL) * Math.Sqrt(cSection.J / (cSection.Sxx * h0)) * Aux
                        Lr *= BinaryResources.GetDouble(304)
                        Log.Add(TextDecoder.Decode("", 63531) & Math.Round(Lr, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60507))
                        If CBData.Lb > Lp And CBData.Lb <= Lr Then
                            strHT = TextDecoder.Decode("", 62591)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            ' This interpolates between Eccentricity*Rpc*Mn at Lp and
                            ' Eccentricity*FL*Sxx at Lr. Notes changes only when the LTB value
                            ' actually governs, so an earlier label survives if Mn1 is larger.
                            Mn1 = CBData.Eccentricity * (Rpc * Mn - (Rpc * Mn - FL * cSection.Sxx) * (CBData.Lb - Lp) / (Lr - Lp))
                            strHT = TextDecoder.Decode("", 62952) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60261)
                            Log.Add(TextDecoder.Decode("", 58404) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58511))
                            If Mn1 < MuX Then
                                Notes = TextDecoder.Decode("", 59777)
                            End If
                            MuX = Math.Min(Mn1, MuX)
                            strHT = TextDecoder.Decode("", 63649) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57382)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ElseIf CBData.Lb > Lr Then
                            strHT = TextDecoder.Decode("", 57848)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            ' This uses the same elastic stress form as the F2 block, but with rt
                            ' instead of rts and with J not multiplied by cFactor. It then goes
                            ' through the same rule: change Notes only if the value governs, then
                            ' take the minimum.
                            Fcr = CBData.Eccentricity * BinaryResources.GetDouble(953) * cSection.E / (CBData.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * cSection.J / (cSection.Sxx * h0) * (CBData.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11))
                            Log.Add(TextDecoder.Decode("", 61323) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58773) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63524))
                            Mn1 = Fcr * cSection.Sxx
                            Log.Add(TextDecoder.Decode("", 63348) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59892))
                            If Mn1 < MuX Then
                                Notes = TextDecoder.Decode("", 63458)
                            End If
                            MuX = Math.Min(Mn1, MuX)
                            strHT = TextDecoder.Decode("", 63649) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57382)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        End If
                        strHT = TextDecoder.Decode("", 62566)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' The F4 compression-flange check uses bftf, not lamda. In the middle
                        ' flange class, Mn2 runs linearly from Rpc*Mn at lamdaP to FL*Sxx at
                        ' lamdar, with no Eccentricity factor. For example, bftf three quarters of
                        ' the way along gives Rpc*Mn - 0.75*(Rpc*Mn - FL*Sxx).
                        If FlgSec = BinaryResources.GetInt(0) Then
                            strHT = TextDecoder.Decode("", 57958)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            Mn2 = Rpc * Mn - (Rpc * Mn - FL * cSection.Sxx) * (bftf - lamdaP) / (lamdar - lamdaP)
                            Log.Add(TextDecoder.Decode("", 61785) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60377) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62247) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63711) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60085) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58492))
                            If Mn2 < MuX Then
                                Notes = TextDecoder.Decode("", 58487)
                            End If
                            MuX = Math.Min(MuX, Mn2)
                            strHT = TextDecoder.Decode("", 57370) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57593)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ElseIf FlgSec = BinaryResources.GetInt(3) Then
                            strHT = TextDecoder.Decode("", 62016)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            ' kc follows the same form as Aux in the F3.2 slender case, but its
                            ' lower clamp is GetDouble(103) instead of GetDouble(489). The
                            ' slender-flange Mn2 is proportional to kc and falls with a power of
                            ' bftf.
                            kc = BinaryResources.GetDouble(15) / Math.Sqrt(cSection.T / cSection.tw)
                            strHT = TextDecoder.Decode("", 60796) & Math.Round(kc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58010)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            kc = Math.Max(BinaryResources.GetDouble(103), kc)
                            kc = Math.Min(kc, BinaryResources.GetDouble(979))
                            strHT = TextDecoder.Decode("", 62565) & Math.Round(kc, BinaryResources.GetInt(2))
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            Mn2 = BinaryResources.GetDouble(247) * cSection.E * cSection.Sxx * kc / bftf ^ BinaryResources.GetDouble(11)
                            strHT = TextDecoder.Decode("", 59441) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57721) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63520)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            If Mn2 < MuX Then
                                Notes = TextDecoder.Decode("", 58552)
                            End If
                            MuX = Math.Min(MuX, Mn2)
                            strHT = TextDecoder.Decode("", 57370) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57593)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Else
                            strHT = TextDecoder.Decode("", 62435)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        End If
                    End If

                    ' This block handles the slender web class. aw and rt are recomputed here
                    ' because the F4 block, which also sets them, may not have run.
                    If FlgCycleConvergence >= BinaryResources.GetInt(3) And FlgSec >= BinaryResources.GetInt(1) Then
                        strHT = TextDecoder.Decode("", 63731)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        strHT = TextDecoder.Decode("", 62897)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        aw = cSection.T * cSection.tw / (BinaryResources.GetDouble(17) * (cSection.A - cSection.T * cSection.tw))
                        rt = cSection.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                        strHT = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58476) & Math.Round(aw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61566)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' The cap on aw is applied after rt has already been computed from the
                        ' uncapped aw. Only Rpg sees the capped value, so moving this line above
                        ' the rt line would change rt.
                        aw = Math.Min(aw, BinaryResources.GetDouble(85))
                        strHT = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60121) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58200) & Math.Round(aw, BinaryResources.GetInt(2))
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        strHT = TextDecoder.Decode("", 58096) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 57368) & Math.Round(rt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60702)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' The bracket equals the web ratio minus h_tw_limit2, because both use
                        ' GetDouble(445)*sqrt(E/Fy). Rpg therefore starts at GetDouble(9) at that
                        ' limit and falls linearly as the web gets more slender, at a rate set by
                        ' the capped aw.
                        Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (cSection.T / cSection.tw - BinaryResources.GetDouble(445) * Math.Sqrt(cSection.E / cSection.Fy))
                        strHT = TextDecoder.Decode("", 62766) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59897) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59276) & Math.Round(Rpg, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57640)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        MuX = Rpg * cSection.Fy * cSection.Sxx
                        Notes = TextDecoder.Decode("", 60881)
                        strHT = TextDecoder.Decode("", 57974) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59216)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        strHT = TextDecoder.Decode("", 59669)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' In this block, Lp and Lr are divided by GetDouble(95) rather than
                        ' multiplied by GetDouble(304) as in the F2 and F4 blocks, and they are
                        ' then compared directly with CBData.Lb.
                        Lp = BinaryResources.GetDouble(102) * rt * Math.Sqrt(cSection.E / cSection.Fy) / BinaryResources.GetDouble(95)
                        strHT = TextDecoder.Decode("", 57907) & Math.Round(Lp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61613)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        ' When Lb is at or below Lp, there is no lateral-torsional reduction, and
                        ' MuX keeps the Rpg*Fy*Sxx value.
                        If CBData.Lb > Lp Then
                            Lr = BinaryResources.GetDouble(10) * rt * Math.Sqrt(cSection.E / (BinaryResources.GetDouble(2) * cSection.Fy)) / BinaryResources.GetDouble(95)
                            strHT = TextDecoder.Decode("", 61211) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57918) & Math.Round(Lr, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59448)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            If CBData.Lb > Lp And CBData.Lb <= Lr Then
                                strHT = TextDecoder.Decode("", 63043)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                ' The critical stress runs linearly from Eccentricity*Fy at Lp
                                ' down by GetDouble(5)*Fy at Lr, and is then capped at Fy. For
                                ' example, Lb midway gives Eccentricity*Fy*(1 - 0.5*GetDouble(5)),
                                ' and the Fy cap engages only when that value exceeds Fy, for
                                ' example when Eccentricity is large.
                                Fcr = CBData.Eccentricity * (cSection.Fy - BinaryResources.GetDouble(5) * cSection.Fy * (CBData.Lb - Lp) / (Lr - Lp))
                                strHT = TextDecoder.Decode("", 61506) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61022)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                Fcr = Math.Min(Fcr, cSection.Fy)
                                strHT = TextDecoder.Decode("", 57463) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62686)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                Mn1 = Rpg * Fcr * cSection.Sxx
                                strHT = TextDecoder.Decode("", 61370) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59545)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                If Mn1 < MuX Then
                                    Notes = TextDecoder.Decode("", 60696)
                                End If
                            ElseIf CBData.Lb > Lr Then
                                strHT = TextDecoder.Decode("", 59558)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                ' The elastic stress depends only on E and the slenderness
                                ' Lb*GetDouble(95)/rt, with no torsional square-root term. It is
                                ' still capped at Fy before Rpg and Sxx are applied.
                                Fcr = CBData.Eccentricity * BinaryResources.GetDouble(953) * cSection.E / (CBData.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11)
                                strHT = TextDecoder.Decode("", 60291) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62757) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58269)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                Fcr = Math.Min(Fcr, cSection.Fy)
                                strHT = TextDecoder.Decode("", 57463) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62686)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                Mn1 = Rpg * Fcr * cSection.Sxx
                                strHT = TextDecoder.Decode("", 61370) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59545)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                If Mn1 < MuX Then
                                    Notes = TextDecoder.Decode("", 61187)
                                End If
                            End If
                            MuX = Math.Min(Mn1, MuX)
                            strHT = TextDecoder.Decode("", 63413) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57593)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Else
                            strHT = TextDecoder.Decode("", 61959)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        End If
                        ' The flange check recomputes aw, rt, the aw cap and Rpg exactly as above.
                        ' The Mn2 values therefore use the same Rpg as the LTB check, without
                        ' depending on values left over from earlier blocks.
                        If FlgSec > BinaryResources.GetInt(1) Then
                            strHT = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63186)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            aw = cSection.T * cSection.tw / (BinaryResources.GetDouble(17) * (cSection.A - cSection.T * cSection.tw))
                            rt = cSection.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                            aw = Math.Min(aw, BinaryResources.GetDouble(85))
                            Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (cSection.T / cSection.tw - BinaryResources.GetDouble(445) * Math.Sqrt(cSection.E / cSection.Fy))
                            kc = BinaryResources.GetDouble(15) / Math.Sqrt(cSection.T / cSection.tw)
                            strHT = TextDecoder.Decode("", 59599) & Math.Round(kc, BinaryResources.GetInt(2))
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            kc = Math.Max(kc, BinaryResources.GetDouble(103))
                            kc = Math.Min(kc, BinaryResources.GetDouble(979))
                            strHT = TextDecoder.Decode("", 59436) & Math.Round(kc, BinaryResources.GetInt(2))
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                            If FlgSec = BinaryResources.GetInt(0) Then
                                ' In the middle flange class, Fcr falls linearly in bftf from Fy
                                ' at lamdaP by GetDouble(5)*Fy at lamdar. The Fy cap and the
                                ' Eccentricity factor used in the LTB branch are not applied here.
                                Fcr = cSection.Fy - BinaryResources.GetDouble(5) * cSection.Fy * (bftf - lamdaP) / (lamdar - lamdaP)
                                strHT = TextDecoder.Decode("", 62783) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63134) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62001) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60232) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58344) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62039)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                Mn2 = Rpg * Fcr * cSection.Sxx
                                strHT = TextDecoder.Decode("", 62636) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61784)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                If Mn2 < MuX Then
                                    Notes = TextDecoder.Decode("", 62064)
                                End If
                            ElseIf FlgSec = BinaryResources.GetInt(3) Then
                                ' The slender-flange Fcr recomputes the ratio as
                                ' GetDouble(17)*bf/tf. This equals bftf except for Type GetInt(2),
                                ' where bftf used the LTB_Limit value GetDouble(9).
                                Fcr = BinaryResources.GetDouble(247) * cSection.E * kc / (BinaryResources.GetDouble(17) * cSection.bf / cSection.tf) ^ BinaryResources.GetDouble(11)
                                strHT = TextDecoder.Decode("", 58236) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60749)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                Mn2 = Rpg * Fcr * cSection.Sxx
                                strHT = TextDecoder.Decode("", 62636) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61784)
                                Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                                If Mn2 < MuX Then
                                    Notes = TextDecoder.Decode("", 58782)
                                End If
                            End If
                            MuX = Math.Min(MuX, Mn2)
                            strHT = TextDecoder.Decode("", 63255) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57593)
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        End If
                    End If
                End If

                ' Type GetInt(0) and Type GetInt(20) use the ratio D/tP, with limits proportional
                ' to E/Fy itself rather than its square root. Aux is the largest ratio the method
                ' accepts. Any larger ratio sets MuX to GetDouble(8), labels the case, and exits,
                ' so the Type GetInt(3) block is skipped.
                If cSection.Type = BinaryResources.GetInt(0) Or cSection.Type = BinaryResources.GetInt(20) Then
                    strHT = "1. AISC 360-16 F3-1. Summary Of Pages."
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    lamda = cSection.D / cSection.tP
                    lamdaP = BinaryResources.GetDouble(827) * cSection.E / cSection.Fy
                    lamdar = BinaryResources.GetDouble(146) * cSection.E / cSection.Fy
                    Aux = BinaryResources.GetDouble(23) * cSection.E / cSection.Fy
                    strHT = GeometryHelpers.ConfigTextOne & " = D/t = " & Math.Round(lamda, BinaryResources.GetInt(2))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    strHT = GeometryHelpers.ConfigTextOne & "p = " & Math.Round(lamdaP, BinaryResources.GetInt(2))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    strHT = GeometryHelpers.ConfigTextOne & "r = " & Math.Round(lamdar, BinaryResources.GetInt(2))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    strHT = TextDecoder.Decode("", 63175) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58038) & Math.Round(Aux, BinaryResources.GetInt(2))
                    Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                    If lamda > Aux Then
                        MuX = BinaryResources.GetDouble(8)
                        Notes = "Slender Elements"
                        strHT = GeometryHelpers.ConfigTextOne & "_max = " & Math.Round(Aux, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59374)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Exit Do
                    End If
                    ' After the Aux exit, every remaining ratio falls into exactly one of these
                    ' three ranges. A ratio equal to lamdaP counts as compact, and one equal to
                    ' lamdar counts as inelastic.
                    If lamda <= lamdaP Then
                        MuX = cSection.Fy * cSection.Zxx
                        Notes = TextDecoder.Decode("", 61170)
                        strHT = GeometryHelpers.ConfigTextOne & " < " & GeometryHelpers.ConfigTextOne & "p    Conforms"
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Log.Add(".   \mu nx= Fy*Zxx = " & Math.Round(MuX, BinaryResources.GetInt(3)) & " ton.m")
                    ElseIf lamda > lamdaP And lamda <= lamdar Then
                        ' The inelastic capacity is (GetDouble(980)*E/(D/tP) + Fy)*Sxx. As D/tP
                        ' grows, the first term shrinks and the result approaches Fy*Sxx. For
                        ' stocky ratios it can exceed Mp, which is why the cap below is needed.
                        MuX = (BinaryResources.GetDouble(980) * cSection.E / (cSection.D / cSection.tP) + cSection.Fy) * cSection.Sxx
                        Notes = "Inelastic Local Buckling"
                        strHT = GeometryHelpers.ConfigTextOne & " < " & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62871) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60570)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Log.Add("M_n = (0.022*E/(D_tP-Fy)*Sx)=" & Math.Round(MuX, BinaryResources.GetInt(2)) & " ton.m")
                        If MuX > Mp Then
                            MuX = Math.Min(MuX, Mp)
                            strHT = ".   \mu nx=Mp=Fy*Zxx=" & Math.Round(MuX, BinaryResources.GetInt(2)) & " ton.m"
                            Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        End If
                    ElseIf lamda > lamdar And lamda <= Aux Then
                        ' The slender capacity is inversely proportional to D/tP. For example,
                        ' doubling D/tP halves MuX. It is capped at Mp in the same way as the
                        ' inelastic case.
                        MuX = BinaryResources.GetDouble(429) * cSection.E * cSection.Sxx / (cSection.D / cSection.tP)
                        Notes = "Slender parts bending"
                        strHT = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61508) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60344)
                        Log.Add(TextDecoder.Decode("", 58857) & strHT & TextDecoder.Decode("", 61893))
                        Notes = TextDecoder.Decode("", 59896) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57780) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57621)
                        Log.Add("M_n = 0.7*E*Sx/(D/tP)=" & Math.Round(MuX, BinaryResources.GetInt(2)) & " ton.m")
                        If MuX > Mp Then
                            MuX = Math.Min(MuX, Mp)
                            strHT = ".   \mu nx=Mp=Fy*Zxx=" & Math.Round(MuX, BinaryResources.GetInt(2)) & " ton.m"
                            Log.Add(TextDecoder.Decode("", 61797) & strHT & TextDecoder.Decode("", 61893))
                        End If
                    End If
                End If

                ' For Type GetInt(3), MuX and Mp are both reset to Fy*Zxx, and Notes starts as
                ' ";", so it stays ";" when no reduction governs. The flange ratio uses the clear
                ' width Aux = bf - GetDouble(11)*tw divided by tf.
                If cSection.Type = BinaryResources.GetInt(3) Then
                    MuX = cSection.Fy * cSection.Zxx
                    Mp = MuX
                    Notes = ";"
                    Aux = cSection.bf - BinaryResources.GetDouble(11) * cSection.tw
                    lamdaP = BinaryResources.GetDouble(974) * Math.Sqrt(cSection.E / cSection.Fy)
                    lamdar = BinaryResources.GetDouble(52) * Math.Sqrt(cSection.E / cSection.Fy)
                    lamda = Aux / cSection.tf
                    If lamda <= lamdaP Then
                        FlgSec = BinaryResources.GetInt(1)
                    ElseIf lamda > lamdaP And lamda <= lamdar Then
                        FlgSec = BinaryResources.GetInt(0)
                    ElseIf lamda > lamdar Then
                        FlgSec = BinaryResources.GetInt(3)
                    End If
                    ' Select Case matches the literal values 1, 2 and 0 against the flag. A flag
                    ' value that matches none of these cases leaves MuX at Fy*Zxx.
                    Select Case FlgSec
                        Case 1
                            ' The capacity falls linearly from Mp as lamda*sqrt(Fy/E) grows. It
                            ' equals Mp when GetDouble(981)*lamda*sqrt(Fy/E) equals GetDouble(15),
                            ' and it is capped at Mp for smaller ratios.
                            Mn1 = Mp - (Mp - cSection.Fy * cSection.Sxx) * (BinaryResources.GetDouble(981) * lamda * Math.Sqrt(cSection.Fy / cSection.E) - BinaryResources.GetDouble(15))
                            Mn1 = Math.Min(Mp, Mn1)
                            If Mn1 < MuX Then
                                Notes = TextDecoder.Decode("", 62587)
                            End If
                            MuX = Math.Min(Mn1, MuX)
                        Case 2
                            Dim Seff As Double
                            ' be is an effective flange width that is never wider than the clear
                            ' width Aux. Ih combines two parts: an own-axis term
                            ' be*tf^GetDouble(43)/GetDouble(95), and be*tf times a power of the
                            ' offset GetDouble(17)*(D - tf). Ih is then subtracted from Ixx and
                            ' divided by GetDouble(17)*D to give Seff, and Mn1 = Fy*Seff is capped
                            ' at Mn.
                            Dim be As Double = BinaryResources.GetDouble(107) * cSection.tf * Math.Sqrt(cSection.E / cSection.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / lamda * Math.Sqrt(BinaryResources.GetDouble(193) / cSection.Fy))
                            be = Math.Min(be, Aux)
                            Dim Ih As Double = BinaryResources.GetDouble(11) * (be * cSection.tf ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + be * cSection.tf * (BinaryResources.GetDouble(17) * cSection.D - BinaryResources.GetDouble(17) * cSection.tf) ^ BinaryResources.GetDouble(11))
                            Seff = (cSection.Ixx - Ih) / (BinaryResources.GetDouble(17) * cSection.D)
                            Mn1 = cSection.Fy * Seff
                            Mn1 = Math.Min(Mn1, Mn)
                            If Mn1 < MuX Then
                                Notes = TextDecoder.Decode("", 57935)
                            End If
                            MuX = Math.Min(Mn1, MuX)
                        Case 0
                    End Select
                    ' The web check uses h = D - GetDouble(11)*tf over tw. It is classified
                    ' against h_tw_limit and h_tw_limit2 with the same boundary rules as the
                    ' flange check.
                    Aux = cSection.D - BinaryResources.GetDouble(11) * cSection.tf
                    h_tw = Aux / cSection.tw
                    h_tw_limit = BinaryResources.GetDouble(975) * Math.Sqrt(cSection.E / cSection.Fy)
                    h_tw_limit2 = BinaryResources.GetDouble(445) * Math.Sqrt(cSection.E / cSection.Fy)
                    If h_tw <= h_tw_limit Then
                        FlgCycleConvergence = BinaryResources.GetInt(1)
                    ElseIf h_tw > h_tw_limit And h_tw <= h_tw_limit2 Then
                        FlgCycleConvergence = BinaryResources.GetInt(0)
                    ElseIf h_tw > h_tw_limit2 Then
                        FlgCycleConvergence = BinaryResources.GetInt(3)
                    End If
                    Select Case FlgCycleConvergence
                        Case 0
                        Case 1
                            ' For the case 1 web, Mn2 interpolates from Mp toward Mn as
                            ' h_tw*sqrt(Fy/E) grows, and is capped at Mp. MuX and Notes change
                            ' only when Mn2 is below the flange result. Case 2 instead replaces
                            ' MuX with GetDouble(8) outright.
                            Mn2 = Mp - (Mp - Mn) * (BinaryResources.GetDouble(982) * h_tw * Math.Sqrt(cSection.Fy / cSection.E) - BinaryResources.GetDouble(983))
                            Mn2 = Math.Min(Mn2, Mp)
                            If Mn2 < MuX Then
                                Notes = TextDecoder.Decode("", 59931)
                                MuX = Mn2
                            End If
                        Case 2
                            MuX = BinaryResources.GetDouble(8)
                            Notes = TextDecoder.Decode("", 63035)
                    End Select
                End If
            Loop While False
            ' The logged total repeats the return expression, so the log shows the same scaled
            ' value the caller receives. Both the logged value and the returned value are
            ' proportional to Analysis.Width; for example, doubling Width doubles the result.
            Log.Add(TextDecoder.Decode("", 58857) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59105) & Math.Round(Analysis.Width, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58287) & Math.Round(MuX, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59372) & Math.Round(Analysis.Width * MuX / BinaryResources.GetDouble(95), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63152))
            ' In VB, assigning to the function name sets the return value. A MuX that was never
            ' assigned on a path stays at the Double default of 0, and the method then returns 0.
            MuX_AISC_360_16 = Analysis.Width * MuX / BinaryResources.GetDouble(95)
        End Function
    End Class

End Module
