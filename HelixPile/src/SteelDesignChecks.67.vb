' Computes two reduced moment capacities, Mnyc and Mnyt, for a steel section under axial force,
' and writes each step of the working as formatted text through the FractionBuilder. The single
' method first sets both outputs from BinaryResources. It stops early when the axial capacity is
' not above a resource threshold; otherwise it forms the axial ratio Ab and branches on bs.Type.
' Types 1, 2 and 3 scale the supplied capacities McapB and Mcap by factors based on Ab. Type 0 and
' the GetInt(21) type instead build plastic moduli reduced by Ab and multiply them by Fy, Ratio
' and Span. Numeric constants and display text come from BinaryResources and TextDecoder, and the
' caller gets results only through the ByRef outputs and w.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Only Mnyc and Mnyt are assigned, and the other ByRef arguments are only read, so passing
        ''' them by reference changes nothing for the caller. Output order in w follows the order of
        ''' the Add_ calls, so moving a calculation also moves its line in the rendered working.
        ''' steel.Style, steel.Alignment and steel.Flags serve as decimal counts for Math.Round,
        ''' which throws if a count lies outside 0 to 15.
        ''' </summary>
        Public Sub BS5950_Moment_Class_1_2_MnyRD_XX(ByRef bs As SteelBeamXml.SteelBeamSection, ByRef Lcompr As Double, ByRef section As SteelCodes.SteelCode,
                                                    ByRef steel As ProjectInfoHelper.ProjectInfo2, ByRef McapB As Double, ByRef Mcap As Double,
                                                    ByRef axialForce As Double, ByRef axialCapacity As Double, ByRef Mnyc As Double,
                                                    ByRef Mnyt As Double, ByRef w As FormulaFormatting.FractionBuilder)
            ' Both outputs get this value first, so an early exit, or a bs.Type that matches no
            ' Case, still returns a defined result.
            Mnyc = BinaryResources.GetDouble(8)
            Mnyt = BinaryResources.GetDouble(8)
            w.Add_SimpleText(TextDecoder.Decode("", 61843))

            ' Guards the division just below: when the capacity is at or under this threshold,
            ' only a note is written and the method returns with the outputs set above.
            If axialCapacity <= BinaryResources.GetDouble(8) Then
                w.Add_SimpleEqual(TextDecoder.Decode("", 61908), TextDecoder.Decode("", 63679), BinaryResources.GetInt(1), steel.Material)
                Exit Sub
            End If
            ' Ab is the axial utilisation taken as a magnitude, so tension and compression give
            ' the same ratio; for example, axialForce -300 and axialCapacity 1200 give Ab 0.25,
            ' shown rounded to GetInt(2) places.
            Dim Ab As Double = Math.Abs(axialForce / axialCapacity)
            w.Add_TwoParameterFraction(TextDecoder.Decode("", 57612), TextDecoder.Decode("", 61105), TextDecoder.Decode("", 57612), TextDecoder.Decode("", 59842), TextDecoder.Decode("", 57612), TextDecoder.Decode("", 58685), Math.Round(Ab, BinaryResources.GetInt(2)), "")

            ' A bs.Type not listed in any Case writes nothing further, leaving both results at
            ' their initial value.
            Select Case bs.Type
                Case 3
                    w.Add_SimpleText(TextDecoder.Decode("", 62527))
                    w.Add_SimpleText(TextDecoder.Decode("", 61460))
                    w.Add_SimpleText(TextDecoder.Decode("", 59920))

                    ' _K and Mnz are the two force limits compared with axialForce in the If
                    ' below; this Mnz is built from bs.T, bs.tw, Lcompr and steel.Ratio, and it is
                    ' overwritten later with a different expression.
                    Dim _K As Double = BinaryResources.GetDouble(1) * axialCapacity
                    Dim Mnz As Double = BinaryResources.GetDouble(17) * bs.T * bs.tw * Lcompr * steel.Ratio
                    w.Add_TwoParameterMultiply(TextDecoder.Decode("", 58256), TextDecoder.Decode("", 58700), TextDecoder.Decode("", 60742), "", TextDecoder.Decode("", 57612), TextDecoder.Decode("", 63679), Math.Round(_K, steel.Style), steel.Material + TextDecoder.Decode("", 57426))
                    w.Add_ThreeParameterMultiply(TextDecoder.Decode("", 58256), TextDecoder.Decode("", 63326), TextDecoder.Decode("", 63137), "", TextDecoder.Decode("", 57848), TextDecoder.Decode("", 60847), TextDecoder.Decode("", 60344), TextDecoder.Decode("", 62581), Math.Round(BinaryResources.GetDouble(17) * bs.T, steel.Alignment), Math.Round(bs.tw, steel.Alignment), Math.Round(Lcompr, steel.Style), Math.Round(Mnz, steel.Style), steel.Material + TextDecoder.Decode("", 60335))

                    ' Fbb is the fraction of the gross area left after removing a multiple of the
                    ' flange area bf times tf; it feeds the denominators of both the Mnyc and the
                    ' Mnyt reductions in this case.
                    Dim Fbb As Double = (bs.A - BinaryResources.GetDouble(11) * bs.bf * bs.tf) / bs.A

                    w.Add_TwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), TextDecoder.Decode("", 62914), "", TextDecoder.Decode("", 60841), "", Math.Round(Fbb, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60128))
                    ' Caps Fbb at the GetDouble(17) value and writes a note saying so; every later
                    ' step in this case uses the capped value.
                    If Fbb > BinaryResources.GetDouble(17) Then
                        Fbb = Math.Min(Fbb, BinaryResources.GetDouble(17))
                        w.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), TextDecoder.Decode("", 62236), "")
                    End If
                    ' Full McapB is kept only when axialForce exceeds both _K and Mnz; if either
                    ' limit is not exceeded, the Else branch reduces McapB by Ab. The
                    ' non-short-circuit And evaluates both comparisons, which has no side effects
                    ' here.
                    If If(Not (axialForce <= _K), 1, 0) = BinaryResources.GetInt(1) And If(Not (axialForce <= Mnz), 1, 0) = BinaryResources.GetInt(1) Then
                        w.Add_SimpleText(TextDecoder.Decode("", 59779))
                        Mnyc = McapB
                        w.Add_TwoParameterMultiply(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 62354), "", "", TextDecoder.Decode("", 57790), TextDecoder.Decode("", 57744), Math.Round(Mnyc, steel.Style), steel.Packaging)
                    Else
                        w.Add_SimpleText(TextDecoder.Decode("", 63639))
                        Mnyc = McapB * (BinaryResources.GetDouble(9) - Ab) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * Fbb)
                        w.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 62354), TextDecoder.Decode("", 57790), TextDecoder.Decode("", 57744), "", TextDecoder.Decode("", 63460), TextDecoder.Decode("", 61105), TextDecoder.Decode("", 63054) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), Math.Round(Mnyc, steel.Style), steel.Packaging + TextDecoder.Decode("", 58683))
                        ' Keeps the reduced compression capacity from exceeding McapB and writes
                        ' the limited value as its own line.
                        If McapB < Mnyc Then
                            Mnyc = Math.Min(Mnyc, McapB)
                            w.Add_SimpleEqual(TextDecoder.Decode("", 59584), TextDecoder.Decode("", 62354), Math.Round(Mnyc, steel.Style), steel.Packaging)
                        End If
                    End If
                    ' Recomputed with bs.Fy in place of the earlier factor; this second Mnz, not
                    ' the first, decides the tension-side capacity Mnyt.
                    Mnz = bs.T * bs.tw * bs.Fy * steel.Ratio
                    w.Add_ThreeParameterMultiply(TextDecoder.Decode("", 61883), TextDecoder.Decode("", 62840), TextDecoder.Decode("", 58341), "", TextDecoder.Decode("", 57848), TextDecoder.Decode("", 60847), TextDecoder.Decode("", 60344), TextDecoder.Decode("", 62581), Math.Round(bs.T, steel.Alignment), Math.Round(bs.tw, steel.Alignment), Math.Round(Lcompr, steel.Style), Math.Round(Mnz, steel.Style), steel.Material)
                    ' Mnyt has three outcomes: a force within Mnz, or an Ab at most Fbb, keeps
                    ' Mcap unreduced, and only an Ab above Fbb reduces Mcap by the power law
                    ' below.
                    If axialForce <= Mnz Then
                        Mnyt = Mcap
                        w.Add_SimpleText(TextDecoder.Decode("", 59389))
                        w.Add_TwoParameterMultiply(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 61954), "", "", TextDecoder.Decode("", 57790), TextDecoder.Decode("", 58676), Math.Round(Mnyt, steel.Style), steel.Packaging)
                    Else
                        If Ab <= Fbb Then
                            w.Add_SimpleEqual(TextDecoder.Decode("", 57612), TextDecoder.Decode("", 61105), Math.Round(Ab, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62561) + GeometryHelpers.ConfigTextSeven + TextDecoder.Decode("", 59553))
                            Mnyt = Mcap
                            w.Add_TwoParameterMultiply(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 61954), "", "", TextDecoder.Decode("", 57790), TextDecoder.Decode("", 58676), Math.Round(Mnyt, steel.Style), steel.Packaging + TextDecoder.Decode("", 62539))
                        Else
                            w.Add_SimpleEqual(TextDecoder.Decode("", 57612), TextDecoder.Decode("", 61105), Math.Round(Ab, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60309) + GeometryHelpers.ConfigTextSeven + TextDecoder.Decode("", 61538))
                            ' The reduction measures how far Ab lies beyond Fbb, scaled by
                            ' GetDouble(9) minus Fbb, raises that to the GetDouble(11) power and
                            ' subtracts it from GetDouble(9); the next line floors the result at
                            ' the GetDouble(8) value.
                            Mnyt = Mcap * (BinaryResources.GetDouble(9) - ((Ab - Fbb) / (BinaryResources.GetDouble(9) - Fbb)) ^ BinaryResources.GetDouble(11))
                            Mnyt = Math.Max(Mnyt, BinaryResources.GetDouble(8))
                            w.Add_OneParameterMergeOneParamMergeTwoParameterFraction(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 61954), TextDecoder.Decode("", 57790), TextDecoder.Decode("", 58676), TextDecoder.Decode("", 60864), "", TextDecoder.Decode("", 57752), "", TextDecoder.Decode("", 61764) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), TextDecoder.Decode("", 57677) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), TextDecoder.Decode("", 57893), Math.Round(Mnyt, steel.Style), steel.Packaging + TextDecoder.Decode("", 62199))
                        End If
                    End If
                Case 2
                    w.Add_SimpleText(TextDecoder.Decode("", 59628))
                    ' Two area fractions are formed, one removing a multiple of bf times tP and
                    ' one removing a multiple of D times tP; Fbb governs Mnyc and FBB1 governs
                    ' Mnyt, and each is capped at the GetDouble(17) value.
                    Dim Fbb As Double = (bs.A - BinaryResources.GetDouble(11) * bs.bf * bs.tP) / bs.A
                    Fbb = Math.Min(Fbb, BinaryResources.GetDouble(17))
                    w.Add_TwoParameterFraction(TextDecoder.Decode("", 59094) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), TextDecoder.Decode("", 62914), "", TextDecoder.Decode("", 60841), "", Math.Round(Fbb, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60128))
                    Dim FBB1 As Double = (bs.A - BinaryResources.GetDouble(11) * bs.D * bs.tP) / bs.A
                    FBB1 = Math.Min(FBB1, BinaryResources.GetDouble(17))
                    w.Add_TwoParameterFraction(TextDecoder.Decode("", 61887) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60344), TextDecoder.Decode("", 59390), "", TextDecoder.Decode("", 60841), "", Math.Round(FBB1, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60128))

                    ' Uses the same linear reduction form as the type 3 Else branch, but applies
                    ' it unconditionally and then limits it from above by McapB and from below by
                    ' the GetDouble(8) value. The figure written to w is the one before those
                    ' limits.
                    Mnyc = McapB * (BinaryResources.GetDouble(9) - Ab) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * Fbb)
                    w.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 62354), TextDecoder.Decode("", 57790), TextDecoder.Decode("", 57744), "", TextDecoder.Decode("", 63460), TextDecoder.Decode("", 61105), TextDecoder.Decode("", 63054) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60847), Math.Round(Mnyc, steel.Flags), steel.Packaging + TextDecoder.Decode("", 60187))
                    Mnyc = Math.Min(Mnyc, McapB)
                    Mnyc = Math.Max(Mnyc, BinaryResources.GetDouble(8))

                    ' Mnyt uses Mcap and FBB1 in the same form and is then limited the same way,
                    ' and here too the displayed figure comes before the limiting.
                    Mnyt = Mcap * (BinaryResources.GetDouble(9) - Ab) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * FBB1)
                    w.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 61954), TextDecoder.Decode("", 57790), TextDecoder.Decode("", 58676), "", TextDecoder.Decode("", 63460), TextDecoder.Decode("", 61105), TextDecoder.Decode("", 63054) + GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58625), Math.Round(Mnyt, steel.Flags), steel.Packaging + TextDecoder.Decode("", 63250))
                    Mnyt = Math.Min(Mnyt, McapB)
                    Mnyt = Math.Max(Mnyt, BinaryResources.GetDouble(8))
                Case 1
                    w.Add_SimpleText(TextDecoder.Decode("", 58533))

                    ' Both capacities use one factor, GetDouble(9) minus Ab raised to the
                    ' GetDouble(475) power, with the product floored at the GetDouble(8) value;
                    ' the rounded Ab power is also passed to w as the middle term of each
                    ' displayed formula.
                    Mnyc = Math.Max(McapB * (BinaryResources.GetDouble(9) - Ab ^ BinaryResources.GetDouble(475)), BinaryResources.GetDouble(8))

                    w.Add_ThreeParameterMerge(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 62354), TextDecoder.Decode("", 57790), TextDecoder.Decode("", 57744), "", "", TextDecoder.Decode("", 62565), TextDecoder.Decode("", 60864), "", "", TextDecoder.Decode("", 57752), TextDecoder.Decode("", 57612), TextDecoder.Decode("", 61105), TextDecoder.Decode("", 61999), TextDecoder.Decode("", 63729), Math.Round(McapB, steel.Flags), BinaryResources.GetDouble(9), Math.Round(Ab ^ BinaryResources.GetDouble(475), BinaryResources.GetInt(2)), Math.Round(Mnyc, steel.Flags), steel.Packaging + TextDecoder.Decode("", 62394))
                    Mnyt = Math.Max(Mcap * (BinaryResources.GetDouble(9) - Ab ^ BinaryResources.GetDouble(475)), BinaryResources.GetDouble(8))
                    w.Add_ThreeParameterMerge(TextDecoder.Decode("", 57790), TextDecoder.Decode("", 61954), TextDecoder.Decode("", 57790), TextDecoder.Decode("", 58676), "", "", TextDecoder.Decode("", 62565), TextDecoder.Decode("", 60864), "", "", TextDecoder.Decode("", 57752), TextDecoder.Decode("", 57612), TextDecoder.Decode("", 61105), TextDecoder.Decode("", 61999), TextDecoder.Decode("", 63729), Math.Round(Mcap, steel.Flags), BinaryResources.GetDouble(9), Math.Round(Ab ^ BinaryResources.GetDouble(475), BinaryResources.GetInt(2)), Math.Round(Mnyt, steel.Flags), steel.Packaging + TextDecoder.Decode("", 62394))
                ' This Case list holds the literal 0 and a value read at run time, which Visual
                ' Basic allows in Select Case; both share the plastic-modulus calculation below.
                Case 0, BinaryResources.GetInt(21)
                    ' Ab0 and Ab1 are the Ab limits where the reduced moduli switch formulas: Ab0
                    ' uses the depth between the flanges and Ab1 the full depth D, both as web
                    ' area over gross area. Only Ab0 is written to w.
                    Dim Ab0 As Double = bs.tw * (bs.D - BinaryResources.GetDouble(11) * bs.tf) / bs.A
                    Dim Ab1 As Double = bs.tw * bs.D / bs.A
                    w.Add_TwoParameterFraction(TextDecoder.Decode("", 61797), TextDecoder.Decode("", 61617), TextDecoder.Decode("", 62252), "", TextDecoder.Decode("", 60841), "", Math.Round(Ab0, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60296))

                    Dim Mnx As Double
                    ' At or below Ab0, Zxx is reduced by a term growing with Ab raised to the
                    ' GetDouble(11) power; above Ab0, a product involving GetDouble(9) minus Ab
                    ' replaces it, and the result is floored before use.
                    If Ab <= Ab0 Then
                        Mnx = bs.Zxx - bs.A ^ BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(15) * bs.tw) * Ab ^ BinaryResources.GetDouble(11)
                    Else
                        Mnx = bs.A ^ BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(15) * bs.bf) * (BinaryResources.GetDouble(11) * bs.bf * bs.D / bs.A - BinaryResources.GetDouble(9) + Ab) * (BinaryResources.GetDouble(9) - Ab)
                    End If
                    Mnx = Math.Max(Mnx, BinaryResources.GetDouble(8))
                    ' McapB is not used here: Mnyc comes from the reduced modulus times Fy,
                    ' steel.Ratio and steel.Span, and no result line for it is written to w.
                    Mnyc = bs.Fy * Mnx * steel.Ratio * steel.Span

                    Dim Mny As Double
                    ' Zyy follows the same two-piece pattern with Ab1 as the switch point, is
                    ' floored, and is then scaled into Mnyt the same way as Mnyc, again with no
                    ' result line written.
                    If Ab <= Ab1 Then
                        Mny = bs.Zyy - bs.A ^ BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(15) * bs.D) * Ab ^ BinaryResources.GetDouble(11)
                    Else
                        Mny = bs.A ^ BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(93) * bs.tf) * (BinaryResources.GetDouble(15) * bs.bf * bs.tf / bs.A - BinaryResources.GetDouble(9) + Ab) * (BinaryResources.GetDouble(9) - Ab)
                    End If
                    Mny = Math.Max(Mny, BinaryResources.GetDouble(8))
                    Mnyt = bs.Fy * Mny * steel.Ratio * steel.Span
            End Select
        End Sub

    End Class

End Module
