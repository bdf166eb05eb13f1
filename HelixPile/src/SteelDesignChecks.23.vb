' Computes a nominal major-axis bending strength Mn for one steel beam section, appends a readable
' trace of every step to Log, and returns LRFD.Width times Mn divided by a stored constant.
' MuX_AISC_360_10 first forms Mp and Mp_compact, then picks a path from sec.Type and sec.IsCustom:
' an I-type path that classifies flange and web slenderness into two flags and runs guarded
' strength blocks, a tube path driven by sec.D over sec.tP, and a box-type path with its own
' flange and web checks. Each block forms candidate strengths and keeps the smaller, recording the
' governing check label in the ByRef AISC_Code. All paths end at the Heigh_c label, reached by
' falling through or by GoTo, where the result is logged and returned. Locals such as Lamda, Term,
' Lp and Lr are shared and reassigned between blocks, so the order of the blocks matters.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Reads sec, load and LRFD without reassigning them. It writes a label of the governing
        ''' check into AISC_Code and appends trace lines to Log, so the caller sees both after the
        ''' call. Mn, Mn_F2 and Mn_F3 start at zero as Visual Basic locals do. If sec.Type and
        ''' sec.IsCustom match none of the three paths, Mn stays zero and the method returns zero.
        ''' </summary>
        Public Function MuX_AISC_360_10(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef load As SteelBeamXml.BeamCheckData, ByRef LRFD As SteelCodes.SteelCode, ByRef AISC_Code As String, ByRef Log As List(Of String)) As Double

            ' Mn is the running strength. Mn_F2 and Mn_F3 hold candidate strengths that are
            ' compared against Mn and folded in with Math.Min, so Mn can only fall after a block
            ' first sets it.
            Dim Mn, Mn_F2, Mn_F3 As Double
            ' These locals are reused across blocks. Lp, Lr and Term are recomputed with different
            ' formulas per block, and Lamda holds the web ratio in one place and a flange ratio in
            ' another. Read each value from the block that last wrote it.
            Dim Mp, Mp_compact, Lp, Lr, FL, Term, Lamda, Lamda_f_rv2, Lamda_f_rv1, Lamda_w_rv2, Lamda_w_rv1 As Double
            Dim Sentence As String
            Dim Lamda_f, Lamda_w As Double
            ' Both flags start at the value of GetInt(1). The classification chains below move a
            ' flag to GetInt(0) or GetInt(3), or leave it at its start value in their final
            ' branch. Every later block is guarded by comparisons on these two flags.
            Dim Flag_Local_Buckling_Web As Integer = BinaryResources.GetInt(1)
            Dim Flag_Local_Buckling_Flange As Integer = BinaryResources.GetInt(1)

            ' Mp uses sec.Zxx and Mp_compact uses sec.Sxx, both times sec.Fy. With Zxx 100, Sxx 88
            ' and Fy 50 they give 5000 and 4400. Their ratio, 1.136 here, becomes the upper bound
            ' of Rpc in the web-based block.
            Mp = sec.Zxx * sec.Fy  ' Clause F2.1
            Mp_compact = sec.Sxx * sec.Fy
            ' Trace lines are built as a decoded prefix, a rounded value and a decoded suffix.
            ' Math.Round affects only the logged text; the values used in the calculation keep
            ' full precision.
            Sentence = TextDecoder.Decode("", 59974) + CStr(Math.Round(Mp, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
            Sentence = TextDecoder.Decode("", 57784) + CStr(Math.Round(Mp_compact, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

            ' The I-type path is taken for sec.Type equal to GetInt(1), GetInt(2) or GetInt(21),
            ' or for any custom section. Custom sections enter here whatever their Type.
            If (sec.Type = BinaryResources.GetInt(1)) Or (sec.Type = BinaryResources.GetInt(2)) Or (sec.IsCustom = True) Or (sec.Type = BinaryResources.GetInt(21)) Then
                ' k scales the flange width-to-thickness ratio. It defaults to GetDouble(17), and
                ' sections of Type GetInt(2) use GetDouble(9) instead.
                Dim k As Double = BinaryResources.GetDouble(17)
                If sec.Type = BinaryResources.GetInt(2) Then
                    k = BinaryResources.GetDouble(9)
                End If
                ' With bf 10 and tf 0.5 the raw ratio is 20, and Lamda_f is k times 20. Lamda_f
                ' keeps this value for the flange checks in the later blocks.
                Lamda_f = k * sec.bf / sec.tf
                ' Both flange limits depend only on sec.E over sec.Fy raised to the power
                ' GetDouble(17), each with its own coefficient. They must be set here because the
                ' flange interpolations in the later blocks divide by Lamda_f_rv2 minus
                ' Lamda_f_rv1.
                Lamda_f_rv1 = BinaryResources.GetDouble(968) * (sec.E / sec.Fy) ^ BinaryResources.GetDouble(17)
                Lamda_f_rv2 = BinaryResources.GetDouble(9) * (sec.E / sec.Fy) ^ BinaryResources.GetDouble(17)
                ' The array is filled by index rather than in the order of the statements.
                ' String.Concat joins the slots in index order and treats any unset slot as an
                ' empty string, so the order of the assignments below does not change the text.
                Dim LamdaParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                LamdaParts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                LamdaParts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63478)
                LamdaParts(BinaryResources.GetInt(3)) = CStr(Math.Round(k, BinaryResources.GetInt(2)))
                LamdaParts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59266)
                LamdaParts(BinaryResources.GetInt(15)) = CStr(Math.Round(Lamda_f, BinaryResources.GetInt(3)))
                Sentence = String.Concat(LamdaParts)
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 63491) + CStr(Math.Round(Lamda_f_rv1, BinaryResources.GetInt(3)))
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59870) + CStr(Math.Round(Lamda_f_rv2, BinaryResources.GetInt(3)))
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

                ' Flange classification. The first branch sets the flag to GetInt(0), and the
                ' ElseIf moves it to GetInt(3) when Lamda_f exceeds Lamda_f_rv2. The Else branch
                ' leaves the start value. Each branch also builds a matching trace sentence from
                ' ConfigTextOne and decoded pieces.
                If Lamda_f > Lamda_f_rv1 And If(Not (Lamda_f <= Lamda_f_rv2), 1, 0) = BinaryResources.GetInt(1) Then
                    Flag_Local_Buckling_Flange = BinaryResources.GetInt(0)
                    Dim NonCompactParts As String() = New String(BinaryResources.GetInt(18) - 1) {}
                    NonCompactParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61990)
                    NonCompactParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    NonCompactParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59041)
                    NonCompactParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                    NonCompactParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57934)
                    NonCompactParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                    NonCompactParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 63415)
                    Sentence = String.Concat(NonCompactParts)
                ElseIf Lamda_f > Lamda_f_rv2 Then
                    Flag_Local_Buckling_Flange = BinaryResources.GetInt(3)
                    Dim SlenderParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    SlenderParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59821)
                    SlenderParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    SlenderParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63000)
                    SlenderParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                    SlenderParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63415)
                    Sentence = String.Concat(SlenderParts)
                Else
                    Dim CompactParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    CompactParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59341)
                    CompactParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    CompactParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57612)
                    CompactParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                    CompactParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59434)
                    Sentence = String.Concat(CompactParts)
                End If
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

                ' Lamda now holds sec.T over sec.tw. The web-based Rpc block below still reads
                ' this value, because the only block that overwrites Lamda ends in a GoTo.
                Lamda = sec.T / sec.tw
                ' Both web limits scale with the square root of sec.E over sec.Fy. The same
                ' GetDouble(445) expression reappears inside the Rpg formula, so Rpg is driven by
                ' the ratio's distance from Lamda_w_rv2.
                Lamda_w_rv1 = BinaryResources.GetDouble(973) * Math.Sqrt(sec.E / sec.Fy)
                Lamda_w_rv2 = BinaryResources.GetDouble(445) * Math.Sqrt(sec.E / sec.Fy)
                ' Web classification follows the same three-way pattern as the flange and sets
                ' only Flag_Local_Buckling_Web.
                If Lamda > Lamda_w_rv1 And If(Not (Lamda <= Lamda_w_rv2), 1, 0) = BinaryResources.GetInt(1) Then
                    Flag_Local_Buckling_Web = BinaryResources.GetInt(0)
                    Sentence = TextDecoder.Decode("", 61307)
                ElseIf Lamda > Lamda_w_rv2 Then
                    Flag_Local_Buckling_Web = BinaryResources.GetInt(3)
                    Sentence = TextDecoder.Decode("", 63673)
                Else
                    Sentence = TextDecoder.Decode("", 58943)
                End If
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

                ' ho is sec.D minus sec.tf. It appears in every Lr and elastic Fcr formula of the
                ' first two strength blocks.
                Dim ho As Double = sec.D - sec.tf
                Dim Fcr, rt, aw, kc, Rpg As Double

                ' First strength block. It runs when the web flag still holds its start value and
                ' the flange flag is below GetInt(1). It derives Lp and Lr from sec.rY, rts, co
                ' and sec.J and compares load.Lb against them.
                If Flag_Local_Buckling_Web = BinaryResources.GetInt(1) And If(Flag_Local_Buckling_Flange < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                    Sentence = TextDecoder.Decode("", 62537)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Sentence = TextDecoder.Decode("", 61004)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

                    ' Lp is a coefficient times sec.rY times the square root of sec.E over sec.Fy,
                    ' then scaled by GetDouble(304). Lr gets the same scaling below, so both
                    ' limits are on the same basis when compared with load.Lb.
                    Lp = BinaryResources.GetDouble(971) * sec.rY * Math.Sqrt(sec.E / sec.Fy)
                    Lp *= BinaryResources.GetDouble(304)
                    Log.Add(TextDecoder.Decode("", 60466) + CStr(Math.Round(Lp, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60212))

                    ' When load.Lb does not exceed Lp, Mn takes the full Mp. The two buckling
                    ' branches below also require load.Lb above Lp or above Lr, so with Lr greater
                    ' than Lp they leave Mn at Mp.
                    If load.Lb <= Lp Then
                        Mn = Mp
                        AISC_Code = TextDecoder.Decode("", 62659)
                        Sentence = TextDecoder.Decode("", 59293)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        Sentence = TextDecoder.Decode("", 57666) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' For a flange flag equal to 0 this jumps straight to the result and skips
                        ' every later check. Any other value falls through and Lr is still
                        ' computed and logged.
                        If Flag_Local_Buckling_Flange = 0 Then GoTo Heigh_c
                    End If

                    ' rts squared equals the square root of sec.Iyy times sec.Cw, divided by
                    ' sec.Sxx. With Iyy 50, Cw 2000 and Sxx 88 that is 316.2 / 88 = 3.593, so rts
                    ' is 1.896.
                    Dim rts As Double = Math.Sqrt(Math.Sqrt(sec.Iyy * sec.Cw) / sec.Sxx)
                    Sentence = TextDecoder.Decode("", 62099) + CStr(Math.Round(rts, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 60073)
                    Log.Add(TextDecoder.Decode("", 60045) + CStr(Math.Round(rts ^ BinaryResources.GetDouble(11), BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59522))
                    Log.Add(TextDecoder.Decode("", 61232) + CStr(Math.Round(rts, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58581))

                    ' co multiplies sec.J in both Lr and the elastic Fcr. It defaults to
                    ' GetDouble(9), and Type GetInt(2) sections replace it with ho times
                    ' GetDouble(17) times the square root of sec.Iyy over sec.Cw.
                    Dim co As Double = BinaryResources.GetDouble(9)
                    If sec.Type = BinaryResources.GetInt(2) Then
                        co = ho * BinaryResources.GetDouble(17) * Math.Sqrt(sec.Iyy / sec.Cw)
                        Sentence = TextDecoder.Decode("", 58074)
                        Log.Add(TextDecoder.Decode("", 58754) + CStr(Math.Round(co, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 63383))
                    Else
                        Sentence = TextDecoder.Decode("", 62599)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    End If

                    ' Term gathers the stress and stiffness part of Lr from sec.Fy, sec.Sxx, ho,
                    ' sec.E, sec.J and co. A zero sec.J or co makes the Double division infinite
                    ' rather than raising an exception.
                    Term = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (BinaryResources.GetDouble(2) * sec.Fy * sec.Sxx * ho / (sec.E * sec.J * co))
                    Term = Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(Term))
                    ' Lr grows with rts, with sec.E over the scaled sec.Fy, and with the square
                    ' root of J times co over Sxx times ho, all times Term. It then gets the same
                    ' GetDouble(304) scaling as Lp.
                    Lr = BinaryResources.GetDouble(888) * rts * (sec.E / (BinaryResources.GetDouble(2) * sec.Fy)) * Math.Sqrt(sec.J * co / (sec.Sxx * ho)) * Term
                    Lr *= BinaryResources.GetDouble(304)
                    Log.Add(TextDecoder.Decode("", 60184) + CStr(Math.Round(Lr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61180))

                    If load.Lb > Lp And If(Not (load.Lb <= Lr), 1, 0) = BinaryResources.GetInt(1) Then 'In-Elastic Lateal Torsional buckling
                        Sentence = TextDecoder.Decode("", 63506)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' Mn runs linearly from Mp when load.Lb equals Lp to GetDouble(2)·Fy·Sxx
                        ' when load.Lb equals Lr, then is scaled by load.Eccentricity. With Mp
                        ' 5000, an end value of 3000, Lp 60, Lr 180 and Lb 120, the fraction is
                        ' 0.5 and Mn is 4000 times the eccentricity.
                        Mn = load.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * sec.Fy * sec.Sxx) * ((load.Lb - Lp) / (Lr - Lp)))
                        Log.Add(TextDecoder.Decode("", 62095) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 63441))
                        AISC_Code = TextDecoder.Decode("", 62527)
                    ElseIf load.Lb > Lr Then 'Elastic Lateral Torsional Buckling
                        Sentence = TextDecoder.Decode("", 63438)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' The elastic stress falls with the slenderness load.Lb times
                        ' GetDouble(95) over rts, raised to GetDouble(11). It is raised by a
                        ' square-root term in J times co over Sxx times ho, and scaled by
                        ' load.Eccentricity.
                        Fcr = load.Eccentricity * BinaryResources.GetDouble(953) * sec.E / (load.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * sec.J * co / (sec.Sxx * ho) * (load.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11))
                        Dim FcrParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        FcrParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62145)
                        FcrParts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
                        FcrParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57488)
                        FcrParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Fcr, BinaryResources.GetInt(3)))
                        FcrParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57552)
                        Log.Add(String.Concat(FcrParts))
                        ' The stress times sec.Sxx gives the moment. Because of the Math.Min
                        ' below, this value can never exceed Mp.
                        Mn = Fcr * sec.Sxx
                        Log.Add(TextDecoder.Decode("", 58639) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 57573))
                        AISC_Code = TextDecoder.Decode("", 61248)
                    End If

                    ' Capping at Mp means that a load.Eccentricity above one cannot raise the
                    ' strength beyond the full value computed first.
                    Mn = Math.Min(Mn, Mp)
                    Log.Add(TextDecoder.Decode("", 58293) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59954))
                End If

                ' Second strength block, guarded by the web flag's start value and the flange flag
                ' below GetInt(0). It checks flange buckling only and always ends with a GoTo, so
                ' no later block runs after it.
                If Flag_Local_Buckling_Web = BinaryResources.GetInt(1) And If(Flag_Local_Buckling_Flange < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                    Sentence = TextDecoder.Decode("", 59745)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' Lamda is overwritten here with sec.bf over GetDouble(11) times sec.tf. The
                    ' interpolation below therefore uses this flange ratio, measured against the
                    ' Lamda_f limits computed earlier.
                    Lamda = sec.bf / (BinaryResources.GetDouble(11) * sec.tf)
                    Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61692) + CStr(Math.Round(Lamda, BinaryResources.GetInt(3)))
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Dim FlangeParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    FlangeParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61279)
                    FlangeParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    FlangeParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57375)
                    FlangeParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamda, BinaryResources.GetInt(2)))
                    FlangeParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57480)
                    Sentence = String.Concat(FlangeParts)
                    Log.Add(TextDecoder.Decode("", 62944) + Sentence + TextDecoder.Decode("", 58799))

                    If Flag_Local_Buckling_Flange = BinaryResources.GetInt(0) Then
                        ' Mn_F2 moves linearly from Mp at Lamda equal to Lamda_f_rv1 to
                        ' GetDouble(2)·Fy·Sxx at Lamda_f_rv2, then is scaled by load.Eccentricity.
                        ' The denominator is the gap between the two flange limits.
                        Mn_F2 = load.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * sec.Fy * sec.Sxx) * ((Lamda - Lamda_f_rv1) / (Lamda_f_rv2 - Lamda_f_rv1)))
                        Sentence = TextDecoder.Decode("", 58598)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        Dim MnParts As String() = New String(BinaryResources.GetInt(22) - 1) {}
                        MnParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60061)
                        MnParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        MnParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60293)
                        MnParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                        MnParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61386)
                        MnParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                        MnParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 60590)
                        MnParts(BinaryResources.GetInt(18)) = GeometryHelpers.ConfigTextOne
                        MnParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 59423)
                        MnParts(BinaryResources.GetInt(20)) = CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3)))
                        MnParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 61089)
                        Sentence = String.Concat(MnParts)
                        Dim MnLogParts As String() = New String(BinaryResources.GetInt(22) - 1) {}
                        MnLogParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57445)
                        MnLogParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        MnLogParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63584)
                        MnLogParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                        MnLogParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59009)
                        MnLogParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                        MnLogParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 63569)
                        MnLogParts(BinaryResources.GetInt(18)) = GeometryHelpers.ConfigTextOne
                        MnLogParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 62582)
                        MnLogParts(BinaryResources.GetInt(20)) = CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3)))
                        MnLogParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 62541)
                        Log.Add(String.Concat(MnLogParts))
                        AISC_Code = TextDecoder.Decode("", 63270)
                    ElseIf Flag_Local_Buckling_Flange = BinaryResources.GetInt(3) Then
                        Sentence = TextDecoder.Decode("", 61846)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' Term is GetDouble(15) over the square root of sec.T over sec.tw. For
                        ' T/tw of 64 the root is 8, so Term is GetDouble(15) divided by 8 before
                        ' clamping.
                        Term = BinaryResources.GetDouble(15) / Math.Sqrt(sec.T / sec.tw)
                        Log.Add(TextDecoder.Decode("", 61462) + CStr(Math.Round(Term, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59958))
                        ' Math.Max applies the lower bound first and Math.Min the upper bound
                        ' second. If the bounds ever crossed, the upper bound would win.
                        Term = Math.Max(Term, BinaryResources.GetDouble(489))
                        Term = Math.Min(Term, BinaryResources.GetDouble(979))
                        Log.Add(TextDecoder.Decode("", 63534) + CStr(Math.Round(Term, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 58581))
                        ' Mn_F2 is proportional to sec.E, the clamped Term and sec.Sxx, and
                        ' inversely proportional to the flange ratio Lamda raised to
                        ' GetDouble(11). Doubling Lamda divides the result by 2 raised to that
                        ' power.
                        Mn_F2 = BinaryResources.GetDouble(247) * sec.E * Term * sec.Sxx / Lamda ^ BinaryResources.GetDouble(11)
                        Dim KcParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        KcParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61152)
                        KcParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        KcParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61483)
                        KcParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3)))
                        KcParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57821)
                        Log.Add(String.Concat(KcParts))
                        AISC_Code = TextDecoder.Decode("", 62367)
                    End If

                    ' Mn still holds whatever the first block left when that block ran, so the
                    ' smaller of that value and the flange result is kept.
                    Mn = Math.Min(Mn, Mn_F2)
                    Log.Add(TextDecoder.Decode("", 58293) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59954))
                    ' A decoded suffix is appended to whichever label the branch above stored, so
                    ' the label names both the flange check and this block.
                    AISC_Code = AISC_Code + TextDecoder.Decode("", 58510)
                    GoTo Heigh_c
                End If

                ' Third strength block, for a web flag of GetInt(0) with the flange flag below
                ' GetInt(1). It scales the section strength by Rpc, then lowers it by
                ' lateral-torsional and flange checks built on rt.
                If Flag_Local_Buckling_Web = BinaryResources.GetInt(0) And If(Flag_Local_Buckling_Flange < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                    Sentence = TextDecoder.Decode("", 63604)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Dim Rpc As Double
                    ' Rpc is interpolated only when sec.T over sec.tw exceeds Lamda_w_rv1.
                    ' Otherwise it takes the full ratio Mp over Mp_compact.
                    If sec.T / sec.tw > Lamda_w_rv1 Then
                        ' Rpc runs linearly from Mp over Mp_compact when Lamda equals Lamda_w_rv1
                        ' down toward GetDouble(9) at Lamda_w_rv2. Lamda here still holds the web
                        ' ratio computed earlier.
                        Rpc = Mp / Mp_compact - (Mp / Mp_compact - BinaryResources.GetDouble(9)) * (Lamda - Lamda_w_rv1) / (Lamda_w_rv2 - Lamda_w_rv1)
                        Dim RpcParts As String() = New String(BinaryResources.GetInt(22) - 1) {}
                        RpcParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61981)
                        RpcParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        RpcParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63550)
                        RpcParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                        RpcParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58070)
                        RpcParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                        RpcParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58747)
                        RpcParts(BinaryResources.GetInt(18)) = GeometryHelpers.ConfigTextOne
                        RpcParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 59100)
                        RpcParts(BinaryResources.GetInt(20)) = CStr(Math.Round(Rpc, BinaryResources.GetInt(2)))
                        RpcParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 61030)
                        Sentence = String.Concat(RpcParts)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        Dim RpcLogParts As String() = New String(BinaryResources.GetInt(22) - 1) {}
                        RpcLogParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62613)
                        RpcLogParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        RpcLogParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63584)
                        RpcLogParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                        RpcLogParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59009)
                        RpcLogParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                        RpcLogParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 63569)
                        RpcLogParts(BinaryResources.GetInt(18)) = GeometryHelpers.ConfigTextOne
                        RpcLogParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 58621)
                        RpcLogParts(BinaryResources.GetInt(20)) = CStr(Math.Round(Rpc, BinaryResources.GetInt(3)))
                        RpcLogParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 58146)
                        Log.Add(String.Concat(RpcLogParts))
                        ' The cap keeps Rpc from exceeding the ratio Mp over Mp_compact, for
                        ' example 1.136 when Zxx is 100 and Sxx is 88.
                        Rpc = Math.Min(Rpc, Mp / Mp_compact)
                        Sentence = TextDecoder.Decode("", 59477) + CStr(Math.Round(Mp / Mp_compact, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 61719) + CStr(Math.Round(Rpc, BinaryResources.GetInt(2)))
                        Log.Add(TextDecoder.Decode("", 57467) + CStr(Math.Round(Rpc, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58146))
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Else
                        ' With Zxx 100 and Sxx 88, Rpc is 5000 / 4400 = 1.136.
                        Rpc = Mp / Mp_compact
                        Dim RpcCompactParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        RpcCompactParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62650)
                        RpcCompactParts(BinaryResources.GetInt(0)) = CStr(Math.Round(Rpc, BinaryResources.GetInt(2)))
                        RpcCompactParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63295)
                        RpcCompactParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                        RpcCompactParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61327)
                        Sentence = String.Concat(RpcCompactParts)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        Log.Add(TextDecoder.Decode("", 59363) + CStr(Math.Round(Rpc, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 57666))
                    End If

                    ' With Rpc equal to Mp over Mp_compact, Rpc·Fy·Sxx reduces exactly to Mp. A
                    ' smaller interpolated Rpc lowers Mn in proportion.
                    Mn = Rpc * sec.Fy * sec.Sxx
                    AISC_Code = TextDecoder.Decode("", 60454)
                    Sentence = TextDecoder.Decode("", 58096) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61175)
                    Log.Add(TextDecoder.Decode("", 62672) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59739))
                    Sentence = TextDecoder.Decode("", 58433)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' FL uses the same GetDouble(2) factor on sec.Fy as the end value of the first
                    ' block's interpolation. It is the end stress for every interpolation in this
                    ' block.
                    FL = BinaryResources.GetDouble(2) * sec.Fy
                    Sentence = TextDecoder.Decode("", 61918) + CStr(Math.Round(FL, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59308)
                    Log.Add(TextDecoder.Decode("", 63538) + CStr(Math.Round(FL, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 57436))
                    ' aw is the product sec.T·sec.tw over GetDouble(17) times what remains of
                    ' sec.A after that product. With T 16, tw 0.5 and A 20 this is 8 /
                    ' (GetDouble(17)·12). If the product equals sec.A, the division becomes
                    ' infinite.
                    aw = sec.T * sec.tw / (BinaryResources.GetDouble(17) * (sec.A - sec.T * sec.tw))
                    Sentence = GeometryHelpers.ConfigTextSeven + TextDecoder.Decode("", 62645) + CStr(Math.Round(aw, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 60682)
                    Dim AwParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    AwParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58546)
                    AwParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
                    AwParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58596)
                    AwParts(BinaryResources.GetInt(2)) = CStr(Math.Round(aw, BinaryResources.GetInt(2)))
                    AwParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59689)
                    Log.Add(String.Concat(AwParts))
                    ' rt is sec.bf over a square root that grows with aw, so a larger aw gives a
                    ' smaller rt and shorter Lp and Lr.
                    rt = sec.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                    Dim RtParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    RtParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62281)
                    RtParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
                    RtParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59603)
                    RtParts(BinaryResources.GetInt(2)) = CStr(Math.Round(rt, BinaryResources.GetInt(2)))
                    RtParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58501)
                    Log.Add(String.Concat(RtParts))
                    ' Lp and Lr here use rt in place of sec.rY and rts. Both get the same
                    ' GetDouble(304) scaling so they are compared with load.Lb on one basis.
                    Lp = BinaryResources.GetDouble(102) * rt * Math.Sqrt(sec.E / sec.Fy)
                    Lp *= BinaryResources.GetDouble(304)
                    Log.Add(TextDecoder.Decode("", 58282) + CStr(Math.Round(Lp, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63340))
                    ' This Lr uses FL and sec.J alone, with no co factor, unlike the first block.
                    Term = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (FL * sec.Sxx * ho / (sec.E * sec.J)) ^ BinaryResources.GetDouble(11)
                    Term = Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(Term))
                    Lr = BinaryResources.GetDouble(888) * rt * (sec.E / FL) * Math.Sqrt(sec.J / (sec.Sxx * ho)) * Term
                    Lr *= BinaryResources.GetDouble(304)
                    Log.Add(TextDecoder.Decode("", 57382) + CStr(Math.Round(Lr, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62044))

                    If load.Lb > Lp And If(Not (load.Lb <= Lr), 1, 0) = BinaryResources.GetInt(1) Then 'In-Elastic Lateal Torsional buckling
                        Sentence = TextDecoder.Decode("", 58611)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' The start value Rpc·Mp_compact equals the Mn set above, so at load.Lb
                        ' equal to Lp the candidate matches the current strength before the
                        ' eccentricity factor. The candidate then falls linearly to FL·Sxx at Lr.
                        Mn_F2 = load.Eccentricity * (Rpc * Mp_compact - (Rpc * Mp_compact - FL * sec.Sxx) * (load.Lb - Lp) / (Lr - Lp))
                        Sentence = TextDecoder.Decode("", 59193) + CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 63545)
                        Log.Add(TextDecoder.Decode("", 63138) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60744))
                        ' The label is replaced only when this check governs. Otherwise the Rpc
                        ' label set above remains.
                        If Mn_F2 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 57912)
                        End If
                        Mn = Math.Min(Mn_F2, Mn)
                        Sentence = TextDecoder.Decode("", 62002) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59564)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ElseIf load.Lb > Lr Then 'Elastic Lateral Torsional Buckling
                        Sentence = TextDecoder.Decode("", 59514)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' This has the same shape as the first block's elastic stress, but uses rt
                        ' and drops co from the J term.
                        Fcr = load.Eccentricity * BinaryResources.GetDouble(953) * sec.E / (load.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * sec.J / (sec.Sxx * ho) * (load.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11))
                        Dim FcrElasticParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        FcrElasticParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62145)
                        FcrElasticParts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
                        FcrElasticParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61187)
                        FcrElasticParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Fcr, BinaryResources.GetInt(3)))
                        FcrElasticParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58932)
                        Log.Add(String.Concat(FcrElasticParts))
                        Mn_F2 = Fcr * sec.Sxx
                        Log.Add(TextDecoder.Decode("", 61586) + CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58763))
                        If Mn_F2 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 63138)
                        End If
                        Mn = Math.Min(Mn_F2, Mn)
                        Sentence = TextDecoder.Decode("", 62002) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59564)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    End If

                    Sentence = TextDecoder.Decode("", 60774)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' Flange checks inside the Rpc block use Lamda_f, the k-scaled ratio, rather
                    ' than Lamda, which still holds the web ratio here.
                    If Flag_Local_Buckling_Flange = BinaryResources.GetInt(0) Then
                        Sentence = TextDecoder.Decode("", 57531)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' Mn_F3 interpolates from Rpc·Mp_compact at Lamda_f_rv1 to FL·Sxx at
                        ' Lamda_f_rv2. Unlike the lateral-torsional candidates, it is not scaled
                        ' by load.Eccentricity.
                        Mn_F3 = Rpc * Mp_compact - (Rpc * Mp_compact - FL * sec.Sxx) * (Lamda_f - Lamda_f_rv1) / (Lamda_f_rv2 - Lamda_f_rv1)
                        Dim FlbParts As String() = New String(BinaryResources.GetInt(22) - 1) {}
                        FlbParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57967)
                        FlbParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        FlbParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63584)
                        FlbParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                        FlbParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59009)
                        FlbParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                        FlbParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 63569)
                        FlbParts(BinaryResources.GetInt(18)) = GeometryHelpers.ConfigTextOne
                        FlbParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 61354)
                        FlbParts(BinaryResources.GetInt(20)) = CStr(Math.Round(Mn_F3, BinaryResources.GetInt(3)))
                        FlbParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 62293)
                        Log.Add(String.Concat(FlbParts))
                        If Mn_F3 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 61597)
                        End If
                        Mn = Math.Min(Mn, Mn_F3)
                        Sentence = TextDecoder.Decode("", 61033) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ElseIf Flag_Local_Buckling_Flange = BinaryResources.GetInt(3) Then
                        Sentence = TextDecoder.Decode("", 57893)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' kc takes the same form as Term in the second block, but its lower clamp
                        ' is GetDouble(103) rather than GetDouble(489).
                        kc = BinaryResources.GetDouble(15) / Math.Sqrt(sec.T / sec.tw)
                        Sentence = TextDecoder.Decode("", 59905) + CStr(Math.Round(kc, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 58781)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        kc = Math.Max(BinaryResources.GetDouble(103), kc)
                        kc = Math.Min(kc, BinaryResources.GetDouble(979))
                        Sentence = TextDecoder.Decode("", 62091) + CStr(Math.Round(kc, BinaryResources.GetInt(2)))
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        ' Mn_F3 divides by Lamda_f raised to GetDouble(11), so it drops steeply as
                        ' the flange ratio grows.
                        Mn_F3 = BinaryResources.GetDouble(247) * sec.E * sec.Sxx * kc / Lamda_f ^ BinaryResources.GetDouble(11)
                        Dim FlbSlenderParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        FlbSlenderParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58725)
                        FlbSlenderParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        FlbSlenderParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59538)
                        FlbSlenderParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Mn_F3, BinaryResources.GetInt(3)))
                        FlbSlenderParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59481)
                        Sentence = String.Concat(FlbSlenderParts)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        If Mn_F3 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 60001)
                        End If
                        Mn = Math.Min(Mn, Mn_F3)
                        Sentence = TextDecoder.Decode("", 61033) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Else
                        Sentence = TextDecoder.Decode("", 62996)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    End If
                End If

                ' Fourth strength block, for a web flag below GetInt(3) and a flange flag below
                ' GetInt(1). It reduces strength by Rpg and checks lateral-torsional buckling with
                ' rt.
                If If(Flag_Local_Buckling_Web < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) And If(Flag_Local_Buckling_Flange < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                    Sentence = TextDecoder.Decode("", 61980)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Sentence = TextDecoder.Decode("", 63013)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' rt is computed before aw is clamped, so rt uses the raw aw and only Rpg sees
                    ' the clamped value.
                    aw = sec.T * sec.tw / (BinaryResources.GetDouble(17) * (sec.A - sec.T * sec.tw))
                    rt = sec.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                    Sentence = GeometryHelpers.ConfigTextSeven + TextDecoder.Decode("", 62645) + CStr(Math.Round(aw, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 60682)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' Clamping aw at GetDouble(85) bounds how strongly it can reduce Rpg.
                    aw = Math.Min(aw, BinaryResources.GetDouble(85))
                    Dim AwLimitParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    AwLimitParts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextSeven
                    AwLimitParts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59910)
                    AwLimitParts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextSeven
                    AwLimitParts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62558)
                    AwLimitParts(BinaryResources.GetInt(15)) = CStr(Math.Round(aw, BinaryResources.GetInt(2)))
                    Sentence = String.Concat(AwLimitParts)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Dim RtLogParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    RtLogParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58093)
                    RtLogParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
                    RtLogParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58412)
                    RtLogParts(BinaryResources.GetInt(2)) = CStr(Math.Round(rt, BinaryResources.GetInt(2)))
                    RtLogParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60248)
                    Sentence = String.Concat(RtLogParts)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' The bracket equals sec.T over sec.tw minus the same expression as
                    ' Lamda_w_rv2. A positive bracket lowers Rpg below GetDouble(9), and a
                    ' negative one raises Rpg above it. The aw factor weights that change.
                    Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (sec.T / sec.tw - BinaryResources.GetDouble(445) * Math.Sqrt(sec.E / sec.Fy))
                    Dim RpgParts As String() = New String(BinaryResources.GetInt(18) - 1) {}
                    RpgParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59142)
                    RpgParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
                    RpgParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62374)
                    RpgParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextSeven
                    RpgParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61412)
                    RpgParts(BinaryResources.GetInt(16)) = CStr(Math.Round(Rpg, BinaryResources.GetInt(2)))
                    RpgParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58278)
                    Sentence = String.Concat(RpgParts)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' This is the base strength of the block, reduced only when a later candidate
                    ' comes out smaller.
                    Mn = Rpg * sec.Fy * sec.Sxx
                    AISC_Code = TextDecoder.Decode("", 58871)
                    Sentence = TextDecoder.Decode("", 63498) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58834)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Sentence = TextDecoder.Decode("", 61004)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    ' In this block Lp and Lr are divided by GetDouble(95) rather than multiplied
                    ' by GetDouble(304).
                    Lp = BinaryResources.GetDouble(102) * rt * Math.Sqrt(sec.E / sec.Fy) / BinaryResources.GetDouble(95)
                    Sentence = TextDecoder.Decode("", 60026) + CStr(Math.Round(Lp, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59294)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

                    ' Lr is formed only when load.Lb exceeds Lp. Otherwise the Else branch logs
                    ' that this check does not apply, and Mn keeps Rpg·Fy·Sxx.
                    If load.Lb > Lp Then
                        Lr = BinaryResources.GetDouble(10) * rt * Math.Sqrt(sec.E / (BinaryResources.GetDouble(2) * sec.Fy)) / BinaryResources.GetDouble(95)
                        Dim LrParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        LrParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61930)
                        LrParts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
                        LrParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62195)
                        LrParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Lr, BinaryResources.GetInt(2)))
                        LrParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59059)
                        Sentence = String.Concat(LrParts)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        If load.Lb > Lp And If(Not (load.Lb <= Lr), 1, 0) = BinaryResources.GetInt(1) Then 'In-Elastic Lateal Torsional buckling
                            Sentence = TextDecoder.Decode("", 58768)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            ' Fcr falls linearly from sec.Fy at Lp by GetDouble(5)·Fy at Lr, then
                            ' is scaled by load.Eccentricity. With Fy 50 and a fraction of 0.5, it
                            ' is 50 minus GetDouble(5) times 25.
                            Fcr = load.Eccentricity * (sec.Fy - BinaryResources.GetDouble(5) * sec.Fy * (load.Lb - Lp) / (Lr - Lp))
                            Sentence = TextDecoder.Decode("", 62832) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58069)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            ' The cap stops a load.Eccentricity above one from pushing the stress
                            ' past sec.Fy.
                            Fcr = Math.Min(Fcr, sec.Fy)
                            Sentence = TextDecoder.Decode("", 61655) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60118)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            ' The reduced stress is converted to a moment with the same Rpg and
                            ' sec.Sxx as the base strength. Mn_F2 can therefore be compared with
                            ' Mn directly.
                            Mn_F2 = Rpg * Fcr * sec.Sxx
                            Sentence = TextDecoder.Decode("", 59451) + CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61688)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            If Mn_F2 < Mn Then
                                AISC_Code = TextDecoder.Decode("", 61714)
                            End If
                        ElseIf load.Lb > Lr Then 'Elastic Lateral Torsional Buckling
                            Sentence = TextDecoder.Decode("", 57471)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            ' This elastic stress has no square-root J term and falls with load.Lb
                            ' times GetDouble(95) over rt, raised to GetDouble(11). It is then
                            ' capped at sec.Fy.
                            Fcr = load.Eccentricity * BinaryResources.GetDouble(953) * sec.E / (load.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11)
                            Dim FcrLogParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                            FcrLogParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57652)
                            FcrLogParts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
                            FcrLogParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60833)
                            FcrLogParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Fcr, BinaryResources.GetInt(3)))
                            FcrLogParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60640)
                            Sentence = String.Concat(FcrLogParts)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            Fcr = Math.Min(Fcr, sec.Fy)
                            Sentence = TextDecoder.Decode("", 61655) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60118)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            Mn_F2 = Rpg * Fcr * sec.Sxx
                            Sentence = TextDecoder.Decode("", 59451) + CStr(Math.Round(Mn_F2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61688)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            If Mn_F2 < Mn Then
                                AISC_Code = TextDecoder.Decode("", 59065)
                            End If
                        End If
                        ' Only the smaller value survives, so this check can lower Mn but never
                        ' raise it.
                        Mn = Math.Min(Mn_F2, Mn)
                        Sentence = TextDecoder.Decode("", 60607) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Else
                        Sentence = TextDecoder.Decode("", 61472)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    End If

                    ' aw, rt and Rpg are recomputed here with the same formulas used above, so
                    ' this branch does not depend on the values left by earlier steps.
                    If Flag_Local_Buckling_Flange > BinaryResources.GetInt(1) Then
                        Sentence = GeometryHelpers.ConfigTextSeven + TextDecoder.Decode("", 60731)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        aw = sec.T * sec.tw / (BinaryResources.GetDouble(17) * (sec.A - sec.T * sec.tw))
                        rt = sec.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                        aw = Math.Min(aw, BinaryResources.GetDouble(85))
                        Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (sec.T / sec.tw - BinaryResources.GetDouble(445) * Math.Sqrt(sec.E / sec.Fy))
                        ' kc is clamped exactly as in the Rpc block, between GetDouble(103) and
                        ' GetDouble(979).
                        kc = BinaryResources.GetDouble(15) / Math.Sqrt(sec.T / sec.tw)
                        Sentence = TextDecoder.Decode("", 61212) + CStr(Math.Round(kc, BinaryResources.GetInt(2)))
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        kc = Math.Max(kc, BinaryResources.GetDouble(103))
                        kc = Math.Min(kc, BinaryResources.GetDouble(979))
                        Sentence = TextDecoder.Decode("", 59410) + CStr(Math.Round(kc, BinaryResources.GetInt(2)))
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                        If Flag_Local_Buckling_Flange = BinaryResources.GetInt(0) Then
                            ' Fcr drops linearly from sec.Fy at Lamda_f_rv1 by GetDouble(5)·Fy at
                            ' Lamda_f_rv2, with no eccentricity factor.
                            Fcr = sec.Fy - BinaryResources.GetDouble(5) * sec.Fy * (Lamda_f - Lamda_f_rv1) / (Lamda_f_rv2 - Lamda_f_rv1)
                            Dim FcrFlangeParts As String() = New String(BinaryResources.GetInt(22) - 1) {}
                            FcrFlangeParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62632)
                            FcrFlangeParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                            FcrFlangeParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63120)
                            FcrFlangeParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                            FcrFlangeParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57662)
                            FcrFlangeParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
                            FcrFlangeParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 60590)
                            FcrFlangeParts(BinaryResources.GetInt(18)) = GeometryHelpers.ConfigTextOne
                            FcrFlangeParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 60890)
                            FcrFlangeParts(BinaryResources.GetInt(20)) = CStr(Math.Round(Fcr, BinaryResources.GetInt(3)))
                            FcrFlangeParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 59185)
                            Sentence = String.Concat(FcrFlangeParts)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            Mn_F3 = Rpg * Fcr * sec.Sxx
                            Sentence = TextDecoder.Decode("", 63717) + CStr(Math.Round(Mn_F3, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 63373)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            If Mn_F3 < Mn Then
                                AISC_Code = TextDecoder.Decode("", 58095)
                            End If
                        ElseIf Flag_Local_Buckling_Flange = BinaryResources.GetInt(3) Then
                            ' The elastic flange stress uses the raw ratio GetDouble(17)·bf/tf,
                            ' not Lamda_f, so for Type GetInt(2) sections it does not apply k.
                            Fcr = BinaryResources.GetDouble(247) * sec.E * kc / (BinaryResources.GetDouble(17) * sec.bf / sec.tf) ^ BinaryResources.GetDouble(11)
                            Sentence = TextDecoder.Decode("", 60589) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60456)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            Mn_F3 = Rpg * Fcr * sec.Sxx
                            Sentence = TextDecoder.Decode("", 63717) + CStr(Math.Round(Mn_F3, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 63373)
                            Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                            If Mn_F3 < Mn Then
                                AISC_Code = TextDecoder.Decode("", 63594)
                            End If
                        End If
                        ' Whichever flange candidate ran, only the smaller of it and Mn is kept.
                        Mn = Math.Min(Mn, Mn_F3)
                        Sentence = TextDecoder.Decode("", 61267) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    End If
                End If
            End If

            ' Tube path. The three Type tests are separate If blocks, so a custom section whose
            ' Type also matches here runs this path after the I-type path, unless a GoTo was
            ' taken, and overwrites Mn.
            If sec.Type = BinaryResources.GetInt(0) Then
                Sentence = TextDecoder.Decode("", 58004)
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                ' Unlike the I-type path, the tube limits scale with sec.E over sec.Fy directly,
                ' not with its square root. Term is a third, outer limit.
                Lamda = sec.D / sec.tP
                Lamda_f_rv1 = BinaryResources.GetDouble(827) * sec.E / sec.Fy
                Lamda_f_rv2 = BinaryResources.GetDouble(146) * sec.E / sec.Fy
                Term = BinaryResources.GetDouble(23) * sec.E / sec.Fy
                Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60567) + CStr(Math.Round(Lamda, BinaryResources.GetInt(2)))
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 57577) + CStr(Math.Round(Lamda_f_rv1, BinaryResources.GetInt(2)))
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60093) + CStr(Math.Round(Lamda_f_rv2, BinaryResources.GetInt(2)))
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                Sentence = TextDecoder.Decode("", 62187) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59285) + CStr(Math.Round(Term, BinaryResources.GetInt(2)))
                Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))

                ' Above the outer limit Term, the strength is set to GetDouble(8) and the method
                ' jumps straight to the result.
                If Lamda > Term Then
                    Mn = BinaryResources.GetDouble(8)
                    AISC_Code = TextDecoder.Decode("", 57484)
                    Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58481) + CStr(Math.Round(Term, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59794)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    GoTo Heigh_c
                End If

                ' At or below Lamda_f_rv1, Mn is sec.Fy·Zxx, the same as Mp.
                If Lamda <= Lamda_f_rv1 Then
                    Mn = sec.Fy * sec.Zxx
                    AISC_Code = TextDecoder.Decode("", 57623)
                    Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59107) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58104)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Log.Add(TextDecoder.Decode("", 62354) + CStr(Math.Round(Mn, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58439))
                ElseIf Lamda > Lamda_f_rv1 And If(Not (Lamda <= Lamda_f_rv2), 1, 0) = BinaryResources.GetInt(1) Then
                    ' The stress is a GetDouble(980) share of sec.E over the ratio D/tP, plus
                    ' sec.Fy, times sec.Sxx. With D 10 and tP 0.25 the ratio is 40.
                    Mn = (BinaryResources.GetDouble(980) * sec.E / (sec.D / sec.tP) + sec.Fy) * sec.Sxx
                    AISC_Code = TextDecoder.Decode("", 58893)
                    Dim TubeParts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    TubeParts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    TubeParts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59107)
                    TubeParts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    TubeParts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62568)
                    TubeParts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    TubeParts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 57408)
                    Sentence = String.Concat(TubeParts)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Log.Add(TextDecoder.Decode("", 57554) + CStr(Math.Round(Mn, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 60423))
                    ' Math.Min inside the If is redundant with the test itself, and it leaves Mn
                    ' at Mp whenever the formula exceeds it.
                    If Mn > Mp Then
                        Mn = Math.Min(Mn, Mp)
                        Sentence = TextDecoder.Decode("", 60019) + CStr(Math.Round(Mn, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58275) + Sentence + TextDecoder.Decode("", 58581))
                    End If
                ElseIf Lamda > Lamda_f_rv2 And If(Not (Lamda <= Term), 1, 0) = BinaryResources.GetInt(1) Then
                    ' Here Mn falls inversely with D/tP: doubling the ratio from 40 to 80 halves
                    ' it.
                    Mn = BinaryResources.GetDouble(429) * sec.E * sec.Sxx / (sec.D / sec.tP)
                    AISC_Code = TextDecoder.Decode("", 57537)
                    Sentence = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 63727) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60761)
                    Log.Add(TextDecoder.Decode("", 58546) + Sentence + TextDecoder.Decode("", 58581))
                    Dim CodeParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    CodeParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59116)
                    CodeParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    CodeParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61626)
                    CodeParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextOne
                    CodeParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59108)
                    ' The concatenated label replaces the one assigned a few statements earlier,
                    ' so this text is what the caller receives.
                    AISC_Code = String.Concat(CodeParts)
                    Log.Add(TextDecoder.Decode("", 59561) + CStr(Math.Round(Mn, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63036))
                    If Mn > Mp Then
                        Mn = Math.Min(Mn, Mp)
                        Sentence = TextDecoder.Decode("", 60019) + CStr(Math.Round(Mn, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62786)
                        Log.Add(TextDecoder.Decode("", 58275) + Sentence + TextDecoder.Decode("", 58581))
                    End If
                End If
            End If

            ' Box-type path. It starts from the full strength, sets Mp to the same value, and
            ' lowers Mn by flange and then web checks.
            If sec.Type = BinaryResources.GetInt(3) Then
                Mn = sec.Fy * sec.Zxx
                Mp = Mn
                AISC_Code = TextDecoder.Decode("", 63575)
                ' Term is sec.bf minus GetDouble(11)·tw. Lamda divides it by sec.tf, and the same
                ' Term later caps the effective width be.
                Term = sec.bf - BinaryResources.GetDouble(11) * sec.tw
                Lamda_f_rv1 = BinaryResources.GetDouble(974) * Math.Sqrt(sec.E / sec.Fy)
                Lamda_f_rv2 = BinaryResources.GetDouble(52) * Math.Sqrt(sec.E / sec.Fy)
                Lamda = Term / sec.tf
                ' This chain assigns GetInt(1) in its first branch, unlike the I-type chain, which
                ' leaves its start value in the Else branch.
                If Lamda <= Lamda_f_rv1 Then
                    Flag_Local_Buckling_Flange = BinaryResources.GetInt(1)
                ElseIf Lamda > Lamda_f_rv1 And If(Not (Lamda <= Lamda_f_rv2), 1, 0) = BinaryResources.GetInt(1) Then
                    Flag_Local_Buckling_Flange = BinaryResources.GetInt(0)
                ElseIf Lamda > Lamda_f_rv2 Then
                    Flag_Local_Buckling_Flange = BinaryResources.GetInt(3)
                End If
                ' Flange Local Buckling
                Select Case Flag_Local_Buckling_Flange
                    ' The Case labels are literal 1, 2 and 0, compared with the flag values
                    ' returned by GetInt, and each Case applies a different flange formula.
                    Case 1
                        ' Mn_F2 starts at Mp and drops by the gap to Fy·Sxx, times a factor that
                        ' grows with Lamda·√(Fy/E). When that factor is zero or negative, the cap
                        ' keeps Mn_F2 at Mp.
                        Mn_F2 = Mp - (Mp - sec.Fy * sec.Sxx) * (BinaryResources.GetDouble(981) * Lamda * Math.Sqrt(sec.Fy / sec.E) - BinaryResources.GetDouble(15))
                        Mn_F2 = Math.Min(Mp, Mn_F2)
                        If Mn_F2 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 59401)
                        End If
                        Mn = Math.Min(Mn_F2, Mn)
                    Case 2
                        Dim Se As Double
                        ' The effective width be scales with sec.tf·√(E/Fy), reduced by a term
                        ' inversely proportional to Lamda. It is capped at the width Term.
                        Dim be As Double = BinaryResources.GetDouble(107) * sec.tf * Math.Sqrt(sec.E / sec.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / Lamda * Math.Sqrt(BinaryResources.GetDouble(193) / sec.Fy))
                        be = Math.Min(be, Term)
                        ' Ireduced adds a GetDouble(95)-divided be·tf term and be·tf times a power
                        ' of the scaled distance from sec.D and sec.tf. This value is taken off
                        ' sec.Ixx.
                        Dim Ireduced As Double = BinaryResources.GetDouble(11) * (be * sec.tf ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + be * sec.tf * (BinaryResources.GetDouble(17) * sec.D - BinaryResources.GetDouble(17) * sec.tf) ^ BinaryResources.GetDouble(11))
                        ' Se divides the remaining Ixx by GetDouble(17)·D. The candidate is then
                        ' capped at Mp_compact, which was built from the unreduced sec.Sxx.
                        Se = (sec.Ixx - Ireduced) / (BinaryResources.GetDouble(17) * sec.D)
                        Mn_F2 = sec.Fy * Se
                        Mn_F2 = Math.Min(Mn_F2, Mp_compact)
                        If Mn_F2 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 60314)
                        End If
                        Mn = Math.Min(Mn_F2, Mn)
                    ' This Case does nothing, so Mn keeps the full sec.Fy·Zxx for that flag value.
                    Case 0
                End Select

                ' Term is reused here as sec.D minus GetDouble(11)·tf. Its flange-width value is
                ' no longer needed.
                Term = sec.D - BinaryResources.GetDouble(11) * sec.tf
                Lamda_w = Term / sec.tw
                Lamda_w_rv1 = BinaryResources.GetDouble(975) * Math.Sqrt(sec.E / sec.Fy)
                Lamda_w_rv2 = BinaryResources.GetDouble(445) * Math.Sqrt(sec.E / sec.Fy)
                ' The web flag is reclassified from scratch here. The I-type web result does not
                ' carry over.
                If Lamda_w <= Lamda_w_rv1 Then
                    Flag_Local_Buckling_Web = BinaryResources.GetInt(1)
                ElseIf Lamda_w > Lamda_w_rv1 And If(Not (Lamda_w <= Lamda_w_rv2), 1, 0) = BinaryResources.GetInt(1) Then
                    Flag_Local_Buckling_Web = BinaryResources.GetInt(0)
                ElseIf Lamda_w > Lamda_w_rv2 Then
                    Flag_Local_Buckling_Web = BinaryResources.GetInt(3)
                End If
                Select Case Flag_Local_Buckling_Web
                    Case 1
                        ' Mn_F3 starts at Mp and drops by the gap to Mp_compact, times a factor
                        ' linear in Lamda_w·√(Fy/E). It replaces Mn only if smaller.
                        Mn_F3 = Mp - (Mp - Mp_compact) * (BinaryResources.GetDouble(982) * Lamda_w * Math.Sqrt(sec.Fy / sec.E) - BinaryResources.GetDouble(983))
                        Mn_F3 = Math.Min(Mn_F3, Mp)
                        If Mn_F3 < Mn Then
                            AISC_Code = TextDecoder.Decode("", 61890)
                            Mn = Mn_F3
                        End If
                    ' This Case overwrites Mn with GetDouble(8) regardless of the flange result
                    ' above.
                    Case 2
                        Mn = BinaryResources.GetDouble(8)
                        AISC_Code = TextDecoder.Decode("", 62798)
                End Select
            End If

' Every path ends here, by falling through or by GoTo Heigh_c. The log line reports LRFD.Width,
' the unscaled Mn and their product over GetDouble(95).
Heigh_c:
            Dim ResultParts As String() = New String(BinaryResources.GetInt(20) - 1) {}
            ResultParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58546)
            ResultParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
            ResultParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62789)
            ResultParts(BinaryResources.GetInt(2)) = CStr(Math.Round(LRFD.Width, BinaryResources.GetInt(2)))
            ResultParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60944)
            ResultParts(BinaryResources.GetInt(16)) = CStr(Math.Round(Mn, BinaryResources.GetInt(3)))
            ResultParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 61794)
            ' The logged product is rounded, while the returned value keeps full precision.
            ResultParts(BinaryResources.GetInt(18)) = CStr(Math.Round(LRFD.Width * Mn / BinaryResources.GetDouble(95), BinaryResources.GetInt(3)))
            ResultParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 60835)
            Log.Add(String.Concat(ResultParts))
            ' With LRFD.Width 0.9 and Mn 4000 the method returns 3600 divided by GetDouble(95). A
            ' zero Mn returns zero.
            Return LRFD.Width * Mn / BinaryResources.GetDouble(95)
        End Function
    End Class
End Module
