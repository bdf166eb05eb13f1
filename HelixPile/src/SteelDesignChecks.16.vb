' Computes a nominal bending strength about the x-axis for a steel beam section, appends a
' formatted trace of each intermediate value to the caller's output list, and returns that
' strength multiplied by resi.Width and divided by a stored constant. The section type picks the
' path. One group of types, plus any custom section, is classified by flange and web slenderness.
' A second type is classified by a diameter-to-thickness ratio, and a third by flange and web
' width-to-thickness ratios. In the first path, FlangeFlag and CompactFlag choose among successive
' blocks, each of which may lower Mn through a minimum and may set Done so that later blocks are
' skipped. Every numeric constant comes from BinaryResources lookups and every label comes from
' TextDecoder, so the arithmetic depends on those lookups.
Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' All five parameters are ByRef, but the body writes only CurveID and output. The caller
        ''' therefore gets back the label of the governing case and the appended trace lines, while
        ''' sect, ld and resi are only read. The returned Double is the same value that the last
        ''' trace line prints.
        ''' </summary>
        Function MuX_LRFD_13(ByRef sect As SteelBeamSection, ByRef ld As BeamCheckData, ByRef resi As SteelCode, ByRef CurveID As String, ByRef output As List(Of String)) As Double
            Dim Mn, Mn1, Mn2 As Double
            Dim My, Mlt, Lp, Lr, FL, aux, ratio, lambdaR, lambdaP, lambdaRw, lambdaPw As Double
            Dim str As String
            Dim lambdaF, lambdaWeb As Double
            ' Done becomes True once a block has fixed the final Mn. Every later block in the
            ' first path, and both later type branches, test Not Done before running, so the first
            ' block to set it decides which strength formulas are reached.
            Dim Done As Boolean = False

            ' Both flags start at the value that the classification steps leave untouched when a
            ' ratio is at or below its lower limit. A section whose flange and web both pass the
            ' lower limits therefore keeps this starting value in both flags.
            Dim CompactFlag As Integer = BinaryResources.GetInt(1)
            Dim FlangeFlag As Integer = BinaryResources.GetInt(1)

            ' My is Fy times Zxx and Mlt is Fy times Sxx. My is the upper cap applied in several
            ' minima below, and the ratio My/Mlt sets the starting point of the web factor Rpc in
            ' the third block.
            My = sect.Zxx * sect.Fy
            Mlt = sect.Sxx * sect.Fy

            ' The rounding digit counts come from BinaryResources and affect only the printed
            ' text. Math.Round on a Double rounds midpoints to even by default, so a printed value
            ' can differ in its last digit from plain half-up rounding.
            str = "$M_y =F_y Z_{xx}=" & Math.Round(My, BinaryResources.GetInt(3)) & "K-in."
            ' Each trace entry is wrapped in the same decoded prefix and suffix pair, which most
            ' output.Add calls in this function repeat.
            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
            str = "$M_{lt}=F_y S_{xx}=" & Math.Round(Mlt, BinaryResources.GetInt(3)) & "K-in."
            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))

            ' Or does not short-circuit in VB, so every comparison is evaluated. Any of the three
            ' type codes, or IsCustom being True, enters this path even when the type matches none
            ' of them.
            If sect.Type = BinaryResources.GetInt(1) Or sect.Type = BinaryResources.GetInt(2) Or sect.IsCustom = True Or sect.Type = BinaryResources.GetInt(21) Then
                ' The multiplier kc starts at one stored value and is replaced for one type only.
                ' The flange ratio lambdaF scales with it. For example, with bf = 8 and tf = 0.5,
                ' bf/tf = 16 and lambdaF = 16 × kc.
                Dim kc As Double = BinaryResources.GetDouble(17)
                If sect.Type = BinaryResources.GetInt(2) Then kc = BinaryResources.GetDouble(9)
                lambdaF = kc * sect.bf / sect.tf
                ' Both flange limits scale with E/Fy raised to the same stored exponent, so a
                ' higher yield stress lowers both limits and pushes a given flange toward the
                ' slender bands.
                lambdaP = BinaryResources.GetDouble(968) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)
                lambdaR = BinaryResources.GetDouble(9) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)

                str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58636) & Math.Round(kc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62676) & Math.Round(lambdaF, BinaryResources.GetInt(3))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59388) & Math.Round(lambdaP, BinaryResources.GetInt(3))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63247) & Math.Round(lambdaR, BinaryResources.GetInt(3))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))

                ' Three bands are used. A ratio above lambdaP and up to and including lambdaR
                ' gives the middle flag, and a ratio above lambdaR gives the upper flag. A ratio
                ' exactly equal to lambdaP stays in the starting band, and one exactly equal to
                ' lambdaR counts as middle.
                If lambdaF > lambdaP And (lambdaF <= lambdaR) = True Then
                    FlangeFlag = BinaryResources.GetInt(0)
                    str = TextDecoder.Decode("", 61872) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58249) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60336) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59348)
                ElseIf lambdaF > lambdaR Then
                    FlangeFlag = BinaryResources.GetInt(3)
                    str = TextDecoder.Decode("", 62472) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63561) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59348)
                Else
                    str = TextDecoder.Decode("", 63536) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62577) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61786)
                End If
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))

                ' The web ratio uses sect.T rather than the depth D. For example, T = 20 and tw =
                ' 0.4 give 50. Unlike the flange limits, the web limits use the square root of
                ' E/Fy.
                ratio = sect.T / sect.tw
                lambdaPw = BinaryResources.GetDouble(973) * (Math.Sqrt(sect.E / sect.Fy))
                lambdaRw = BinaryResources.GetDouble(445) * (Math.Sqrt(sect.E / sect.Fy))
                ' This uses the same three-band rule as the flange: middle for ratios in
                ' (lambdaPw, lambdaRw], upper beyond lambdaRw, otherwise CompactFlag keeps its
                ' starting value.
                If ratio > lambdaPw And (ratio <= lambdaRw) = True Then
                    CompactFlag = BinaryResources.GetInt(0)
                    str = TextDecoder.Decode("", 57574)
                ElseIf ratio > lambdaRw Then
                    CompactFlag = BinaryResources.GetInt(3)
                    str = TextDecoder.Decode("", 60890)
                Else
                    str = TextDecoder.Decode("", 58478)
                End If
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))

                ' h0 is the depth less one flange thickness. It feeds cc, Lr and the elastic
                ' buckling stress in this block, and the Lr and Fcr formulas of the third block.
                Dim h0 As Double = sect.D - sect.tf
                Dim Fcr, rt, aw, kcWeb, Rpg As Double

                ' This first block handles a web in the starting band. It derives the
                ' unbraced-length limits from rY and rts and reduces Mn as ld.Lb grows.
                If CompactFlag = BinaryResources.GetInt(1) And FlangeFlag >= BinaryResources.GetInt(1) Then
                    str = TextDecoder.Decode("", 62669)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    str = TextDecoder.Decode("", 63472)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' Lp grows with rY and the square root of E/Fy. Lr receives the same stored
                    ' factor below, so both limits are on one scale when they are compared with
                    ' ld.Lb.
                    Lp = BinaryResources.GetDouble(971) * sect.rY * Math.Sqrt(sect.E / sect.Fy)
                    Lp *= BinaryResources.GetDouble(304)
                    output.Add(TextDecoder.Decode("", 62983) & Math.Round(Lp, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60960))
                    ' At or below Lp, Mn is My. Done is set only when FlangeFlag equals zero;
                    ' otherwise the length tests below fail for this Lb, Mn stays at My, and the
                    ' flange block can still lower it.
                    If ld.Lb <= Lp Then
                        Mn = My
                        CurveID = TextDecoder.Decode("", 58916)
                        str = TextDecoder.Decode("", 61904)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        str = TextDecoder.Decode("", 63242) & Math.Round(Mn, BinaryResources.GetInt(3)) & "K-in."
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        If FlangeFlag = 0 Then
                            Done = True
                        End If
                    End If
                    If Not Done Then
                        ' rts is the square root of sqrt(Iyy·Cw)/Sxx. For example, Iyy·Cw = 10000
                        ' gives 100, and dividing by Sxx = 25 gives 4, so rts = 2.
                        Dim rts As Double = Math.Sqrt(Math.Sqrt(sect.Iyy * sect.Cw) / sect.Sxx)
                        str = TextDecoder.Decode("", 63487) & Math.Round(rts, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58552)
                        output.Add(TextDecoder.Decode("", 57545) & Math.Round(rts ^ BinaryResources.GetDouble(11), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62965))
                        output.Add(TextDecoder.Decode("", 59332) & Math.Round(rts, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59378))
                        ' cc keeps its stored default for every type except one, where it is
                        ' computed from h0 and sqrt(Iyy/Cw). It then enters both the Lr formula
                        ' and the elastic Fcr through the product J·cc.
                        Dim cc As Double = BinaryResources.GetDouble(9)
                        If sect.Type = BinaryResources.GetInt(2) Then
                            cc = h0 * BinaryResources.GetDouble(17) * Math.Sqrt(sect.Iyy / sect.Cw)
                            str = TextDecoder.Decode("", 61539)
                            output.Add(TextDecoder.Decode("", 63615) & Math.Round(cc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62358))
                        Else
                            str = TextDecoder.Decode("", 57746)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        End If
                        ' aux is built in two nested square roots and multiplies the Lr
                        ' expression. A larger J·cc relative to Sxx·h0 raises Lr through the outer
                        ' square root and also changes the inner term.
                        aux = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (BinaryResources.GetDouble(2) * sect.Fy * sect.Sxx * h0 / (sect.E * sect.J * cc)) ^ BinaryResources.GetDouble(11)
                        aux = Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(aux))
                        Lr = BinaryResources.GetDouble(888) * rts * (sect.E / (BinaryResources.GetDouble(2) * sect.Fy)) * Math.Sqrt(sect.J * cc / (sect.Sxx * h0)) * aux
                        Lr *= BinaryResources.GetDouble(304)
                        output.Add(TextDecoder.Decode("", 62973) & Math.Round(Lr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63609))
                        ' Between Lp and Lr, Mn falls linearly from My toward the stored fraction
                        ' of Fy·Sxx. When Lb lies halfway, (Lb − Lp)/(Lr − Lp) = 0.5 and half of
                        ' the gap is removed before the ld.Eccentricity multiplier is applied.
                        If ld.Lb > Lp And (ld.Lb <= Lr) = True Then
                            str = TextDecoder.Decode("", 63700)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Mn = ld.Eccentricity * (My - (My - BinaryResources.GetDouble(2) * sect.Fy * sect.Sxx) * ((ld.Lb - Lp) / (Lr - Lp)))
                            output.Add(TextDecoder.Decode("", 63195) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62063))
                            CurveID = TextDecoder.Decode("", 59017)
                        ElseIf ld.Lb > Lr Then
                            str = TextDecoder.Decode("", 57740)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Fcr = ld.Eccentricity * BinaryResources.GetDouble(953) * sect.E / (ld.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * sect.J * cc / (sect.Sxx * h0) * (ld.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11))
                            output.Add(TextDecoder.Decode("", 63200) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57439) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62965))
                            Mn = Fcr * sect.Sxx
                            output.Add(TextDecoder.Decode("", 58317) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61376))
                            CurveID = TextDecoder.Decode("", 61203)
                        End If
                        ' The cap keeps Mn at or below My whichever length case applied, including
                        ' when ld.Eccentricity would push the interpolated value above it.
                        Mn = Math.Min(Mn, My)
                        output.Add(TextDecoder.Decode("", 61714) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63482))
                    End If
                End If

                ' This second block applies the flange check when the web is in the starting band.
                ' It always ends by setting Done, so the two web-dependent blocks after it never
                ' run once it has.
                If Not Done And CompactFlag = BinaryResources.GetInt(1) And FlangeFlag >= BinaryResources.GetInt(0) Then
                    str = TextDecoder.Decode("", 60636)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' ratio is overwritten here with bf/(k·tf). Because this block always sets
                    ' Done, the later blocks that read ratio still see the web ratio from the
                    ' classification step.
                    ratio = sect.bf / (BinaryResources.GetDouble(11) * sect.tf)
                    str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63628) & Math.Round(ratio, BinaryResources.GetInt(3))
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    str = TextDecoder.Decode("", 62593) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63644) & Math.Round(ratio, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61099)
                    output.Add(TextDecoder.Decode("", 57502) & str & TextDecoder.Decode("", 58076))
                    If FlangeFlag = BinaryResources.GetInt(0) Then
                        ' In the middle flange band, Mn1 interpolates between My and the stored
                        ' fraction of Fy·Sxx according to where ratio sits between lambdaP and
                        ' lambdaR. For example, ratio at the midpoint removes half of that gap
                        ' before ld.Eccentricity scales it.
                        Mn1 = ld.Eccentricity * (My - (My - BinaryResources.GetDouble(2) * sect.Fy * sect.Sxx) * ((ratio - lambdaP) / (lambdaR - lambdaP)))
                        str = TextDecoder.Decode("", 63091)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        str = TextDecoder.Decode("", 63175) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63077) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62856) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59129) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62157) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63265)
                        output.Add(TextDecoder.Decode("", 61565) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59447) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63176) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58008) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61754))
                        CurveID = TextDecoder.Decode("", 58036)
                    ElseIf FlangeFlag = BinaryResources.GetInt(3) Then
                        str = TextDecoder.Decode("", 60136)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        ' aux is a stored constant divided by sqrt(T/tw). For example, T/tw = 64
                        ' gives a divisor of 8. The value is then clamped between two stored
                        ' bounds, Max first and Min second, so it always ends inside that range.
                        aux = BinaryResources.GetDouble(15) / Math.Sqrt(sect.T / sect.tw)
                        output.Add(TextDecoder.Decode("", 61112) & Math.Round(aux, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58346))
                        aux = Math.Max(aux, BinaryResources.GetDouble(489))
                        aux = Math.Min(aux, BinaryResources.GetDouble(979))
                        output.Add(TextDecoder.Decode("", 59719) & Math.Round(aux, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59378))
                        ' Mn1 falls with the flange ratio raised to the stored exponent, so more
                        ' slender flanges give a lower strength.
                        Mn1 = BinaryResources.GetDouble(247) * sect.E * aux * sect.Sxx / ratio ^ BinaryResources.GetDouble(11)
                        output.Add(TextDecoder.Decode("", 62946) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62779) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58834))
                        CurveID = TextDecoder.Decode("", 61136)
                    End If
                    ' The result keeps whichever is lower, the length-based Mn from the first
                    ' block or the flange value Mn1.
                    Mn = Math.Min(Mn, Mn1)
                    output.Add(TextDecoder.Decode("", 61714) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63482))
                    ' The suffix is appended rather than assigned, so the label records the flange
                    ' case on top of whatever case set CurveID before.
                    CurveID = CurveID & TextDecoder.Decode("", 58687)
                    Done = True
                End If

                ' This third block handles a web in the middle band. It builds the factor Rpc,
                ' applies length and flange reductions to Rpc·Mlt, and takes the minimum of each.
                If Not Done And CompactFlag = BinaryResources.GetInt(0) And FlangeFlag >= BinaryResources.GetInt(1) Then
                    str = TextDecoder.Decode("", 61310)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    Dim Rpc As Double
                    ' When T/tw exceeds lambdaPw, Rpc interpolates from My/Mlt down toward a
                    ' stored value by the web ratio's position between lambdaPw and lambdaRw. For
                    ' example, at the midpoint Rpc = My/Mlt − 0.5·(My/Mlt − c). The next step caps
                    ' Rpc at My/Mlt.
                    If sect.T / sect.tw > lambdaPw Then
                        Rpc = My / Mlt - (My / Mlt - BinaryResources.GetDouble(9)) * (ratio - lambdaPw) / (lambdaRw - lambdaPw)
                        str = TextDecoder.Decode("", 59525) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61662) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61031) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61033) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61898) & Math.Round(Rpc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58416)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        output.Add(TextDecoder.Decode("", 63548) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59447) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63176) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58674) & Math.Round(Rpc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62813))
                        Rpc = Math.Min(Rpc, My / Mlt)
                        str = TextDecoder.Decode("", 60153) & Math.Round(My / Mlt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60915) & Math.Round(Rpc, BinaryResources.GetInt(2))
                        output.Add(TextDecoder.Decode("", 59483) & Math.Round(Rpc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62813))
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    Else
                        Rpc = My / Mlt
                        str = TextDecoder.Decode("", 57578) & Math.Round(Rpc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61050) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57351)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        output.Add(TextDecoder.Decode("", 57931) & Math.Round(Rpc, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61226))
                    End If
                    ' The baseline Mn is Rpc·Fy·Sxx, which is Rpc·Mlt. The length and flange
                    ' checks that follow can only lower it, because each ends in a minimum.
                    Mn = Rpc * sect.Fy * sect.Sxx
                    CurveID = TextDecoder.Decode("", 57488)
                    str = TextDecoder.Decode("", 61846) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63459)
                    output.Add(TextDecoder.Decode("", 57931) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62069))
                    str = TextDecoder.Decode("", 59186)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' FL is a stored fraction of Fy. Both the Lr formula and the lower end of the
                    ' length and flange interpolations use FL·Sxx.
                    FL = BinaryResources.GetDouble(2) * sect.Fy
                    str = TextDecoder.Decode("", 60977) & Math.Round(FL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59112)
                    output.Add(TextDecoder.Decode("", 62559) & Math.Round(FL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62831))
                    ' aw is the web strip area T·tw divided by a multiple of the remaining area A
                    ' − T·tw. If A equals T·tw, the Double division yields infinity rather than
                    ' throwing an exception.
                    aw = sect.T * sect.tw / (BinaryResources.GetDouble(17) * (sect.A - sect.T * sect.tw))
                    str = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63191) & Math.Round(aw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60542)
                    output.Add(TextDecoder.Decode("", 59615) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60625) & Math.Round(aw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61681))
                    ' rt shrinks as aw grows, because aw enters the square root in the
                    ' denominator. This rt replaces rY and rts for both limits in this block.
                    rt = sect.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                    output.Add(TextDecoder.Decode("", 58587) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63622) & Math.Round(rt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59443))
                    Lp = BinaryResources.GetDouble(102) * rt * Math.Sqrt(sect.E / sect.Fy)
                    Lp *= BinaryResources.GetDouble(304)
                    output.Add(TextDecoder.Decode("", 58747) & Math.Round(Lp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62345))
                    ' Lr has the same nested-root shape as in the first block but without cc, and
                    ' it uses FL in place of the scaled Fy.
                    aux = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (FL * sect.Sxx * h0 / (sect.E * sect.J)) ^ BinaryResources.GetDouble(11)
                    aux = Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(aux))
                    Lr = BinaryResources.GetDouble(888) * rt * (sect.E / FL) * Math.Sqrt(sect.J / (sect.Sxx * h0)) * aux
                    Lr *= BinaryResources.GetDouble(304)
                    output.Add(TextDecoder.Decode("", 61233) & Math.Round(Lr, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59337))
                    ' Mn1 interpolates from Rpc·Mlt down to FL·Sxx across the length range.
                    ' CurveID changes only when this value actually lowers Mn, so the label names
                    ' the governing reduction.
                    If ld.Lb > Lp And (ld.Lb <= Lr) = True Then
                        str = TextDecoder.Decode("", 62712)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        Mn1 = ld.Eccentricity * (Rpc * Mlt - (Rpc * Mlt - FL * sect.Sxx) * (ld.Lb - Lp) / (Lr - Lp))
                        str = TextDecoder.Decode("", 63690) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57362)
                        output.Add(TextDecoder.Decode("", 58605) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59581))
                        If Mn1 < Mn Then
                            CurveID = TextDecoder.Decode("", 59948)
                        End If
                        Mn = Math.Min(Mn1, Mn)
                        str = TextDecoder.Decode("", 63314) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61858)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ElseIf ld.Lb > Lr Then
                        str = TextDecoder.Decode("", 61613)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        ' Beyond Lr, the elastic stress uses Lb/rt and J/(Sxx·h0) with no cc
                        ' factor. Multiplied by Sxx, it becomes a candidate for the minimum.
                        Fcr = ld.Eccentricity * BinaryResources.GetDouble(953) * sect.E / (ld.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * sect.J / (sect.Sxx * h0) * (ld.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11))
                        output.Add(TextDecoder.Decode("", 63200) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 61470) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61335))
                        Mn1 = Fcr * sect.Sxx
                        output.Add(TextDecoder.Decode("", 62250) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63012))
                        If Mn1 < Mn Then
                            CurveID = TextDecoder.Decode("", 57752)
                        End If
                        Mn = Math.Min(Mn1, Mn)
                        str = TextDecoder.Decode("", 63314) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61858)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    End If
                    str = TextDecoder.Decode("", 61125)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' The flange reduction here interpolates with lambdaF, the kc-weighted flange
                    ' ratio, not with the web ratio held in ratio. It runs from Rpc·Mlt down to
                    ' FL·Sxx.
                    If FlangeFlag = BinaryResources.GetInt(0) Then
                        str = TextDecoder.Decode("", 61253)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        Mn2 = Rpc * Mlt - (Rpc * Mlt - FL * sect.Sxx) * (lambdaF - lambdaP) / (lambdaR - lambdaP)
                        output.Add(TextDecoder.Decode("", 59506) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59447) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63176) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57371) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57802))
                        If Mn2 < Mn Then
                            CurveID = TextDecoder.Decode("", 61773)
                        End If
                        Mn = Math.Min(Mn, Mn2)
                        str = TextDecoder.Decode("", 61054) & Math.Round(Mn, BinaryResources.GetInt(3)) & "K-in."
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ElseIf FlangeFlag = BinaryResources.GetInt(3) Then
                        str = TextDecoder.Decode("", 62092)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        ' kcWeb is a stored constant over sqrt(T/tw), clamped between two stored
                        ' bounds. Mn2 then falls with lambdaF raised to the stored exponent.
                        kcWeb = BinaryResources.GetDouble(15) / Math.Sqrt(sect.T / sect.tw)
                        str = TextDecoder.Decode("", 59882) & Math.Round(kcWeb, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58040)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        kcWeb = Math.Max(BinaryResources.GetDouble(103), kcWeb)
                        kcWeb = Math.Min(kcWeb, BinaryResources.GetDouble(979))
                        str = TextDecoder.Decode("", 59028) & Math.Round(kcWeb, BinaryResources.GetInt(2))
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        Mn2 = BinaryResources.GetDouble(247) * sect.E * sect.Sxx * kcWeb / lambdaF ^ BinaryResources.GetDouble(11)
                        str = TextDecoder.Decode("", 62034) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62912) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58224)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        If Mn2 < Mn Then
                            CurveID = TextDecoder.Decode("", 63650)
                        End If
                        Mn = Math.Min(Mn, Mn2)
                        str = TextDecoder.Decode("", 61054) & Math.Round(Mn, BinaryResources.GetInt(3)) & "K-in."
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    Else
                        str = TextDecoder.Decode("", 62037)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    End If
                End If

                ' This fourth block handles a web above the upper limit. The strength is scaled by
                ' Rpg, which reduces the yield-based value as the web ratio grows past lambdaRw.
                If Not Done And CompactFlag >= BinaryResources.GetInt(3) And FlangeFlag >= BinaryResources.GetInt(1) Then
                    str = TextDecoder.Decode("", 58761)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    str = TextDecoder.Decode("", 57784)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' rt is computed from the unclamped aw before aw is capped at a stored
                    ' maximum. Only Rpg sees the capped value, so reordering these steps would
                    ' change rt.
                    aw = sect.T * sect.tw / (BinaryResources.GetDouble(17) * (sect.A - sect.T * sect.tw))
                    rt = sect.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                    str = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63191) & Math.Round(aw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60542)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    aw = Math.Min(aw, BinaryResources.GetDouble(85))
                    str = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58819) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63197) & Math.Round(aw, BinaryResources.GetInt(2))
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    str = TextDecoder.Decode("", 57913) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58700) & Math.Round(rt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58390)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' The subtracted term is zero when T/tw equals lambdaRw, because the same
                    ' stored multiple of sqrt(E/Fy) appears in both. At that point Rpg equals the
                    ' stored leading constant, and it decreases linearly as T/tw rises beyond it.
                    Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (sect.T / sect.tw - BinaryResources.GetDouble(445) * Math.Sqrt(sect.E / sect.Fy))
                    str = TextDecoder.Decode("", 58777) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59622) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63079) & Math.Round(Rpg, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60117)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    Mn = Rpg * sect.Fy * sect.Sxx
                    CurveID = TextDecoder.Decode("", 57869)
                    str = TextDecoder.Decode("", 58748) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59058)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    str = TextDecoder.Decode("", 63472)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' Here Lp and Lr are divided by the same stored constant used in the final
                    ' return, rather than multiplied by the factor used in the first and third
                    ' blocks.
                    Lp = BinaryResources.GetDouble(102) * rt * Math.Sqrt(sect.E / sect.Fy) / BinaryResources.GetDouble(95)
                    str = TextDecoder.Decode("", 59796) & Math.Round(Lp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63006)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    ' At or below Lp, there is no length reduction, and Mn stays at Rpg·Fy·Sxx.
                    If ld.Lb > Lp Then
                        Lr = BinaryResources.GetDouble(10) * rt * Math.Sqrt(sect.E / (BinaryResources.GetDouble(2) * sect.Fy)) / BinaryResources.GetDouble(95)
                        str = TextDecoder.Decode("", 58455) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59713) & Math.Round(Lr, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58175)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        If ld.Lb > Lp And (ld.Lb <= Lr) = True Then
                            str = TextDecoder.Decode("", 59495)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            ' Fcr falls linearly from Fy by a stored fraction of Fy across the
                            ' length range. At Lb = Lr the whole fraction is removed. The result
                            ' is scaled by ld.Eccentricity and then capped at Fy.
                            Fcr = ld.Eccentricity * (sect.Fy - BinaryResources.GetDouble(5) * sect.Fy * (ld.Lb - Lp) / (Lr - Lp))
                            str = TextDecoder.Decode("", 60600) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62304)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Fcr = Math.Min(Fcr, sect.Fy)
                            str = TextDecoder.Decode("", 62832) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57967)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Mn1 = Rpg * Fcr * sect.Sxx
                            str = TextDecoder.Decode("", 59858) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61271)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            If Mn1 < Mn Then
                                CurveID = TextDecoder.Decode("", 63476)
                            End If
                        ElseIf ld.Lb > Lr Then
                            str = TextDecoder.Decode("", 57485)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            ' Beyond Lr, the elastic Fcr depends only on E and Lb/rt, without the
                            ' torsion term used in the other blocks, and it is capped at Fy before
                            ' use.
                            Fcr = ld.Eccentricity * BinaryResources.GetDouble(953) * sect.E / (ld.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11)
                            str = TextDecoder.Decode("", 62552) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59384) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58960)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Fcr = Math.Min(Fcr, sect.Fy)
                            str = TextDecoder.Decode("", 62832) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57967)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Mn1 = Rpg * Fcr * sect.Sxx
                            str = TextDecoder.Decode("", 59858) & Math.Round(Mn1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61271)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            If Mn1 < Mn Then
                                CurveID = TextDecoder.Decode("", 58721)
                            End If
                        End If
                        ' Mn1 is assigned in both length cases, and the minimum keeps whichever of
                        ' the Rpg yield value and the length value is lower.
                        Mn = Math.Min(Mn1, Mn)
                        str = TextDecoder.Decode("", 60672) & Math.Round(Mn, BinaryResources.GetInt(3)) & "K-in."
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    Else
                        str = TextDecoder.Decode("", 62821)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    End If
                    ' This flange reduction runs only for a flag above the starting value. It
                    ' recomputes aw, rt and Rpg from the section properties rather than reusing
                    ' the values computed above.
                    If FlangeFlag > BinaryResources.GetInt(1) Then
                        str = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63044)
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        aw = sect.T * sect.tw / (BinaryResources.GetDouble(17) * (sect.A - sect.T * sect.tw))
                        rt = sect.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                        aw = Math.Min(aw, BinaryResources.GetDouble(85))
                        Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (sect.T / sect.tw - BinaryResources.GetDouble(445) * Math.Sqrt(sect.E / sect.Fy))
                        kcWeb = BinaryResources.GetDouble(15) / Math.Sqrt(sect.T / sect.tw)
                        str = TextDecoder.Decode("", 58269) & Math.Round(kcWeb, BinaryResources.GetInt(2))
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        kcWeb = Math.Max(kcWeb, BinaryResources.GetDouble(103))
                        kcWeb = Math.Min(kcWeb, BinaryResources.GetDouble(979))
                        str = TextDecoder.Decode("", 62820) & Math.Round(kcWeb, BinaryResources.GetInt(2))
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                        If FlangeFlag = BinaryResources.GetInt(0) Then
                            ' In the middle flange band, Fcr interpolates from Fy by lambdaF's
                            ' position between lambdaP and lambdaR. It is not scaled by
                            ' ld.Eccentricity, unlike the length-based stresses.
                            Fcr = sect.Fy - BinaryResources.GetDouble(5) * sect.Fy * (lambdaF - lambdaP) / (lambdaR - lambdaP)
                            str = TextDecoder.Decode("", 61640) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62753) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63711) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59129) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57838) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57836)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Mn2 = Rpg * Fcr * sect.Sxx
                            str = TextDecoder.Decode("", 62114) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58201)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            If Mn2 < Mn Then
                                CurveID = TextDecoder.Decode("", 61480)
                            End If
                        ElseIf FlangeFlag = BinaryResources.GetInt(3) Then
                            ' In the upper band, the stress uses the clamped kcWeb over a
                            ' recomputed flange ratio raised to the stored exponent, and Mn2 is
                            ' Rpg·Fcr·Sxx.
                            Fcr = BinaryResources.GetDouble(247) * sect.E * kcWeb / (BinaryResources.GetDouble(17) * sect.bf / sect.tf) ^ BinaryResources.GetDouble(11)
                            str = TextDecoder.Decode("", 63429) & Math.Round(Fcr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59321)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            Mn2 = Rpg * Fcr * sect.Sxx
                            str = TextDecoder.Decode("", 62114) & Math.Round(Mn2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58201)
                            output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                            If Mn2 < Mn Then
                                CurveID = TextDecoder.Decode("", 59976)
                            End If
                        End If
                        Mn = Math.Min(Mn, Mn2)
                        str = TextDecoder.Decode("", 61029) & Math.Round(Mn, BinaryResources.GetInt(3)) & "K-in."
                        output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    End If
                End If
            End If

            ' This branch handles a second section type by its D/tP ratio, for example D = 10 and
            ' tP = 0.25 give 40. All three limits are linear in E/Fy, not square roots of it.
            If Not Done And sect.Type = BinaryResources.GetInt(0) Then
                str = TextDecoder.Decode("", 60756)
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                ratio = sect.D / sect.tP
                lambdaP = BinaryResources.GetDouble(827) * sect.E / sect.Fy
                lambdaR = BinaryResources.GetDouble(146) * sect.E / sect.Fy
                aux = BinaryResources.GetDouble(23) * sect.E / sect.Fy
                str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57863) & Math.Round(ratio, BinaryResources.GetInt(2))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62607) & Math.Round(lambdaP, BinaryResources.GetInt(2))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62675) & Math.Round(lambdaR, BinaryResources.GetInt(2))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                str = TextDecoder.Decode("", 61287) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59078) & Math.Round(aux, BinaryResources.GetInt(2))
                output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                ' The top limit is tested first, so a ratio beyond aux sets Mn to a stored
                ' constant and sets Done before the other bands are checked. A ratio exactly at
                ' lambdaP takes the Fy·Zxx case.
                If ratio > aux Then
                    Mn = BinaryResources.GetDouble(8)
                    CurveID = TextDecoder.Decode("", 60251)
                    str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59700) & Math.Round(aux, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61474)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    Done = True
                ElseIf ratio <= lambdaP Then
                    Mn = sect.Fy * sect.Zxx
                    CurveID = TextDecoder.Decode("", 62989)
                    str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58327) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63648)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    output.Add(TextDecoder.Decode("", 60105) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60953))
                ElseIf ratio > lambdaP And (ratio <= lambdaR) = True Then
                    ' In the middle band, the E/(D/tP) term shrinks as the wall gets thinner. For
                    ' example, a ratio of 40 adds a stored multiple of E/40 to Fy before
                    ' multiplying by Sxx.
                    Mn = (BinaryResources.GetDouble(980) * sect.E / (sect.D / sect.tP) + sect.Fy) * sect.Sxx
                    CurveID = TextDecoder.Decode("", 58480)
                    str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58327) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58787) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58970)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    output.Add(TextDecoder.Decode("", 61673) & Math.Round(Mn, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57493))
                ElseIf ratio > lambdaR And (ratio <= aux) = True Then
                    ' Above lambdaR and up to aux, Mn is inversely proportional to D/tP, so
                    ' doubling the ratio halves the strength.
                    Mn = BinaryResources.GetDouble(429) * sect.E * sect.Sxx / (sect.D / sect.tP)
                    CurveID = TextDecoder.Decode("", 60406)
                    str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59482)
                    output.Add(TextDecoder.Decode("", 59615) & str & TextDecoder.Decode("", 59378))
                    CurveID = TextDecoder.Decode("", 59371) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60152) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61849)
                    output.Add(TextDecoder.Decode("", 58470) & Math.Round(Mn, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59835))
                End If
            End If

            ' This branch handles a third section type. Mn starts at Fy·Zxx, the same product
            ' already held in My, and the flange and web cases below can only lower it or replace
            ' it.
            If Not Done And sect.Type = BinaryResources.GetInt(3) Then
                Mn = sect.Fy * sect.Zxx
                My = Mn
                CurveID = TextDecoder.Decode("", 58098)
                ' aux here is the flange width less a stored multiple of tw. Dividing it by tf
                ' gives the ratio that is compared with limits proportional to sqrt(E/Fy).
                aux = sect.bf - BinaryResources.GetDouble(11) * sect.tw
                lambdaP = BinaryResources.GetDouble(974) * Math.Sqrt(sect.E / sect.Fy)
                lambdaR = BinaryResources.GetDouble(52) * Math.Sqrt(sect.E / sect.Fy)
                ratio = aux / sect.tf
                If ratio <= lambdaP Then
                    FlangeFlag = BinaryResources.GetInt(1)
                ElseIf ratio > lambdaP And (ratio <= lambdaR) = True Then
                    FlangeFlag = BinaryResources.GetInt(0)
                ElseIf ratio > lambdaR Then
                    FlangeFlag = BinaryResources.GetInt(3)
                End If
                ' Select Case compares the flag against literal case values. One case interpolates
                ' down from My using ratio·sqrt(Fy/E) and caps the result at My. The other case
                ' uses a reduced section modulus. A flag matching no case leaves Mn unchanged.
                Select Case FlangeFlag
                    Case 1
                        Mn1 = My - (My - sect.Fy * sect.Sxx) * (BinaryResources.GetDouble(981) * ratio * Math.Sqrt(sect.Fy / sect.E) - BinaryResources.GetDouble(15))
                        Mn1 = Math.Min(My, Mn1)
                        If Mn1 < Mn Then
                            CurveID = TextDecoder.Decode("", 61455)
                        End If
                        Mn = Math.Min(Mn1, Mn)
                    Case 2
                        Dim Sxe As Double
                        ' beff depends on tf, E/Fy and the ratio, but on bf only through the cap
                        ' at the clear width aux. That cap keeps the reduced width from exceeding
                        ' the real flange.
                        Dim beff As Double = BinaryResources.GetDouble(107) * sect.tf * Math.Sqrt(sect.E / sect.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / ratio * Math.Sqrt(BinaryResources.GetDouble(193) / sect.Fy))
                        beff = Math.Min(beff, aux)
                        ' Ihole combines a self term in tf raised to a stored power with a
                        ' parallel-axis term built from D and tf. Subtracting it from Ixx and
                        ' dividing by a multiple of D gives the reduced modulus Sxe.
                        Dim Ihole As Double = BinaryResources.GetDouble(11) * (beff * sect.tf ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + beff * sect.tf * (BinaryResources.GetDouble(17) * sect.D - BinaryResources.GetDouble(17) * sect.tf) ^ BinaryResources.GetDouble(11))
                        Sxe = (sect.Ixx - Ihole) / (BinaryResources.GetDouble(17) * sect.D)
                        Mn1 = sect.Fy * Sxe
                        ' The reduced-modulus moment is capped at Mlt, so this case never exceeds
                        ' Fy·Sxx. CurveID changes only if this value lowers Mn.
                        Mn1 = Math.Min(Mn1, Mlt)
                        If Mn1 < Mn Then
                            CurveID = TextDecoder.Decode("", 63474)
                        End If
                        Mn = Math.Min(Mn1, Mn)
                    Case 0
                End Select
                ' aux is reused as the web clear depth, D less a stored multiple of tf, and
                ' lambdaWeb divides it by tw.
                aux = sect.D - BinaryResources.GetDouble(11) * sect.tf
                lambdaWeb = aux / sect.tw
                lambdaPw = BinaryResources.GetDouble(975) * Math.Sqrt(sect.E / sect.Fy)
                lambdaRw = BinaryResources.GetDouble(445) * Math.Sqrt(sect.E / sect.Fy)
                If lambdaWeb <= lambdaPw Then
                    CompactFlag = BinaryResources.GetInt(1)
                ElseIf lambdaWeb > lambdaPw And (lambdaWeb <= lambdaRw) = True Then
                    CompactFlag = BinaryResources.GetInt(0)
                ElseIf lambdaWeb > lambdaRw Then
                    CompactFlag = BinaryResources.GetInt(3)
                End If
                ' One web case interpolates down from My using lambdaWeb·sqrt(Fy/E), capped at My,
                ' and replaces Mn only when lower. Another sets Mn to a stored constant whatever
                ' earlier cases produced.
                Select Case CompactFlag
                    Case 0
                    Case 1
                        Mn2 = My - (My - Mlt) * (BinaryResources.GetDouble(982) * lambdaWeb * Math.Sqrt(sect.Fy / sect.E) - BinaryResources.GetDouble(983))
                        Mn2 = Math.Min(Mn2, My)
                        If Mn2 < Mn Then
                            CurveID = TextDecoder.Decode("", 61185)
                            Mn = Mn2
                        End If
                    Case 2
                        Mn = BinaryResources.GetDouble(8)
                        CurveID = TextDecoder.Decode("", 61180)
                End Select
            End If

            ' The final trace line prints resi.Width, Mn and their product over the stored
            ' divisor, using the same expression as the return value, so the report and the result
            ' agree.
            output.Add(TextDecoder.Decode("", 59615) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63389) & resi.Width & TextDecoder.Decode("", 62201) & Math.Round(Mn, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60853) & Math.Round(resi.Width * Mn / BinaryResources.GetDouble(95), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61373))
            ' For example, Mn = 1000 with resi.Width = 0.9 gives 900 before the stored divisor is
            ' applied. Mn from whichever path ran last reaches the caller.
            Return resi.Width * Mn / BinaryResources.GetDouble(95)
        End Function
    End Class
End Module
