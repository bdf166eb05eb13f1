' Computes a nominal bending resistance for a closed rectangular section made of plates of
' thickness tP, about the axis chosen by cb1, and writes each step of the working into the
' FractionBuilder as it goes. The work runs in stages. Plate slenderness is sorted against
' Lambda_p and Lambda_r to set ShapeFactor and, for slender plates, an effective-width Myield. A
' second plate ratio DmTP gives the reduction Mnx_Mny_Slender. The torsion constant J then gives
' the unbraced-length limits Lp and Lr, and Lb is compared with them to choose the final formula.
' Later stages read values left by earlier ones, such as Myield, ShapeFactor and Mnx_Mny_Slender,
' so the stages have to run in this order.
Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns Mn after the last scaling by constant 304; Design collects the printed working,
        ''' and cb2 is the only parameter this method assigns itself. cb1 picks the property set: D,
        ''' Sxx, Zxx, rY and UnbraceLengthY when True, and bf, Syy, Zyy, rX and UnbraceLengthZ when
        ''' False.
        ''' </summary>
        Public Function AASHTO_9TH_BOX_Mnx_Mny(ByRef Ss As SteelBeamXml.SteelBeamSection, ByRef LinkGridLine As SteelBeamXml.BeamCheckData, ByRef Sload As ProjectInfoHelper.ProjectInfo2, ByRef Design As FormulaFormatting.FractionBuilder, ByRef cb1 As Boolean, ByRef cb2 As Boolean, ByRef UnbraceLengthY As Double, ByRef UnbraceLengthZ As Double, ByRef Cb As Double) As Double
            ' Holds a plate width first; in the slender-plate branch it is reused for a root term
            ' of the neutral-axis solution.
            Dim bfDiv_tP As Double
            Dim bfDiv_tPDummy As Double
            Dim Slenderness As Double
            Dim Mn As Double
            Dim Lambda_p As Double
            Dim Myield As Double
            Dim Mp As Double
            Dim ShapeFactor As Double
            ' Reduction multiplier from the DmTP check; every later Mn formula multiplies by it.
            Dim Mnx_Mny_Slender As Double
            Dim DmTP As Double
            Dim Lb_Limit_2 As Double
            Dim Lb_Limit_3 As Double
            Dim ReductionTerm As Double
            ' Scratch string for report lines that are built by concatenation rather than passed
            ' as separate parts.
            Dim TextLine As String
            Dim FLB_kc As Double
            Dim Lb As Double
            Dim Lp As Double
            Dim Lr As Double
            Dim Fyr As Double
            Dim J As Double
            Dim EnclosedArea As Double
            Dim bCenter As Double
            Dim dCenter As Double
            Dim SumBDivT As Double
            Dim Rb As Double

            ' Choosing D or bf here sets which plate the slenderness is taken from; every printed
            ' value is rounded to GetInt(2) digits for display only, and the unrounded Double is
            ' carried on.
            If cb1 Then
                Call Design.Add_SimpleText(TextDecoder.Decode("", 59720))
                bfDiv_tP = Ss.D / BinaryResources.GetDouble(11)
                Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 63037), TextDecoder.Decode("", 59243), TextDecoder.Decode("", 59621), "", TextDecoder.Decode("", 63037), "", CStr(Math.Round(bfDiv_tP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59285))
            Else
                Call Design.Add_SimpleText(TextDecoder.Decode("", 60290))
                bfDiv_tP = Ss.bf / BinaryResources.GetDouble(11)
                Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 63037), TextDecoder.Decode("", 59243), TextDecoder.Decode("", 59621), "", TextDecoder.Decode("", 61563), TextDecoder.Decode("", 57769), CStr(Math.Round(bfDiv_tP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59285))
            End If
            ' Copy of the width kept before any later reuse of bfDiv_tP; it is the divisor of the
            ' ratio inside Lambda_p.
            bfDiv_tPDummy = bfDiv_tP
            Call Design.Add_SimpleEqual(TextDecoder.Decode("", 63037), TextDecoder.Decode("", 61865), CStr(Math.Round(bfDiv_tP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57386))
            ' Constant 11 multiplies back what the division above divided by, so Slenderness is
            ' the chosen plate dimension over tP; for example, D = 300 and tP = 10 give 30. tP of
            ' zero gives Infinity or NaN.
            Slenderness = BinaryResources.GetDouble(11) * bfDiv_tP / Ss.tP
            Call Design.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61647), TextDecoder.Decode("", 60945), TextDecoder.Decode("", 59243), TextDecoder.Decode("", 59231), "", CStr(Math.Round(Slenderness, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61745))
            ' bfDiv_tP divided by its own copy is 1 for any nonzero finite width, so Lambda_p is
            ' constant 1004 times sqrt(E/Fy); a zero width makes the ratio NaN and every later
            ' comparison with Lambda_p False.
            Lambda_p = BinaryResources.GetDouble(1004) * (bfDiv_tP / bfDiv_tPDummy) * Math.Sqrt(Ss.E / Ss.Fy)
            Call Design.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60661), TextDecoder.Decode("", 62831), "", "", TextDecoder.Decode("", 60208), TextDecoder.Decode("", 58030), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58424), CStr(Math.Round(Lambda_p, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63089), CInt(TextDecoder.Decode("", 59621)))

            ' Myield and Mp use the elastic and plastic moduli of the same axis; their ratio
            ' Myield/Mp drives the non-compact interpolation below.
            If cb1 Then
                Myield = Ss.Fy * Ss.Sxx
                Mp = Ss.Fy * Ss.Zxx
                Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60872), TextDecoder.Decode("", 60667), TextDecoder.Decode("", 63364), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58424), CStr(Math.Round(Myield, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62483))
                Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 58899), TextDecoder.Decode("", 57916), TextDecoder.Decode("", 63364), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58424), CStr(Math.Round(Mp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62483))
            Else
                Myield = Ss.Fy * Ss.Syy
                Mp = Ss.Fy * Ss.Zyy
                Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60872), TextDecoder.Decode("", 60667), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58424), CStr(Math.Round(Myield, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62483))
                Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 58899), TextDecoder.Decode("", 57916), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58424), CStr(Math.Round(Mp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62483))
            End If

            Dim Lambda_r As Double
            Dim BetaFactor As Double
            Dim InterpFactor As Double
            Dim MaxFactor As Double
            Dim LambdaRatio As Double
            Dim PlateWidth As Double
            Dim PlateThick As Double
            Dim CoefA As Double
            Dim CoefB As Double
            Dim CoefC As Double
            Dim EffWidth As Double
            Dim AreaWebs As Double
            Dim AreaCompFlange As Double
            Dim AreaCorners As Double
            Dim AreaTensFlange As Double
            Dim tTop As Double
            Dim tBot As Double
            Dim tWeb As Double
            Dim SectionDepth As Double
            Dim yNA As Double
            ' Three-way split on Slenderness: at or below Lambda_p, up to Lambda_r, and above
            ' Lambda_r. Each branch leaves ShapeFactor set, and the last one also replaces Myield.
            If Slenderness <= Lambda_p Then
                ' cb2 is written only on this compact path; the other two paths leave the caller's
                ' value unchanged.
                cb2 = BinaryResources.GetInt(0) <> 0
                Call Design.Add_SimpleText(TextDecoder.Decode("", 60492))
                If cb1 Then
                    ' For compact plates ShapeFactor is Z/S, so ShapeFactor*Myield later equals Mp
                    ' exactly; for example, Zxx = 1150 and Sxx = 1000 give 1.15.
                    ShapeFactor = Ss.Zxx / Ss.Sxx
                    Call Design.Add_FractionSimple(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 60794), "", TextDecoder.Decode("", 57916), TextDecoder.Decode("", 63364), "", "", TextDecoder.Decode("", 60667), TextDecoder.Decode("", 63364), "", "", CStr(Math.Round(ShapeFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61441))
                Else
                    ShapeFactor = Ss.Zyy / Ss.Syy
                    Call Design.Add_FractionSimple(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 60794), "", TextDecoder.Decode("", 57916), TextDecoder.Decode("", 61624), "", "", TextDecoder.Decode("", 60667), TextDecoder.Decode("", 61624), "", "", CStr(Math.Round(ShapeFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61441))
                End If
            Else
                ' Lambda_r, unlike Lambda_p, has no width ratio in it; it scales only with
                ' sqrt(E/Fy) through constant 1005.
                Lambda_r = BinaryResources.GetDouble(1005) * Math.Sqrt(Ss.E / Ss.Fy)
                Call Design.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60661), TextDecoder.Decode("", 63635), "", "", TextDecoder.Decode("", 60208), TextDecoder.Decode("", 58030), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58424), CStr(Math.Round(Lambda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58679), CInt(TextDecoder.Decode("", 59621)))
                ' Equality with Lambda_r still counts as non-compact, so the slender path starts
                ' strictly above Lambda_r.
                If Slenderness <= Lambda_r Then
                    Call Design.Add_SimpleText(TextDecoder.Decode("", 63055))
                    BetaFactor = BinaryResources.GetDouble(9)
                    Call Design.Add_SimpleEqual(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 58655), CStr(Math.Round(BetaFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58932))
                    ' The bracket cancels to BetaFactor*Myield/Mp, so InterpFactor equals that
                    ' value times LambdaRatio, computed before LambdaRatio is assigned on its own
                    ' line.
                    InterpFactor = (BinaryResources.GetDouble(9) - (BinaryResources.GetDouble(9) - BetaFactor * Myield / Mp)) * (Slenderness - Lambda_p) / (Lambda_r - Lambda_p)
                    ' MaxFactor is only printed here; the value carried forward is InterpFactor.
                    MaxFactor = BinaryResources.GetDouble(9) - BetaFactor * Myield / Mp
                    Call Design.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60584), TextDecoder.Decode("", 57547), TextDecoder.Decode("", 57547), "", TextDecoder.Decode("", 61107), TextDecoder.Decode("", 57637), TextDecoder.Decode("", 60872), TextDecoder.Decode("", 57795), TextDecoder.Decode("", 58899), CStr(Math.Round(MaxFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60748))
                    ' Position of Slenderness between the two limits; Slenderness 40 with Lambda_p
                    ' 30 and Lambda_r 50 gives 0.5. If Lambda_r equals Lambda_p the division is
                    ' infinite or NaN.
                    LambdaRatio = (Slenderness - Lambda_p) / (Lambda_r - Lambda_p)
                    Call Design.Add_FractionTwoByTwo(TextDecoder.Decode("", 60584), TextDecoder.Decode("", 60423), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61647), "", TextDecoder.Decode("", 61107) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60661), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60132), "", TextDecoder.Decode("", 61107) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60661), "", CStr(Math.Round(LambdaRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59030))
                    Call Design.Add_TwoParameterMultiply(TextDecoder.Decode("", 57702), "", TextDecoder.Decode("", 59173), TextDecoder.Decode("", 57547), TextDecoder.Decode("", 61915), TextDecoder.Decode("", 60423), CStr(Math.Round(InterpFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57350))
                    ' Caps the factor at constant 9, so a large LambdaRatio cannot push
                    ' ShapeFactor above that cap times Myield/Mp.
                    InterpFactor = Math.Min(InterpFactor, BinaryResources.GetDouble(9))
                    Call Design.Add_TwoParameterMinComma(TextDecoder.Decode("", 57702), "", TextDecoder.Decode("", 57702), "", TextDecoder.Decode("", 57547), "", CStr(Math.Round(InterpFactor, BinaryResources.GetInt(2))), "")
                    ' Multiplying by Myield/Mp again means ShapeFactor*Myield later in Mn equals
                    ' InterpFactor*Myield^2/Mp.
                    ShapeFactor = InterpFactor * Myield / Mp
                    Call Design.Add_FractionSimple(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 60794), "", TextDecoder.Decode("", 63025), TextDecoder.Decode("", 60872), "", "", TextDecoder.Decode("", 57795), TextDecoder.Decode("", 58899), "", "", CStr(Math.Round(ShapeFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59846))
                Else
                    ' Above Lambda_r the gross-section ShapeFactor is replaced by an
                    ' effective-width calculation, and Myield is recomputed from the reduced
                    ' section.
                    Call Design.Add_SimpleText(TextDecoder.Decode("", 62210))
                    PlateThick = Ss.tP
                    If cb1 Then
                        ' Clear plate width between corners: the outer width less constant 43
                        ' times tP, with bf used when cb1 is True and D when it is False.
                        PlateWidth = Ss.bf - BinaryResources.GetDouble(43) * Ss.tP
                    Else
                        PlateWidth = Ss.D - BinaryResources.GetDouble(43) * Ss.tP
                    End If
                    ' Cold-formed sections change CoefA and CoefB; CoefC comes from the same
                    ' constant in both cases.
                    If Ss.IsColdFormed Then
                        CoefA = BinaryResources.GetDouble(7)
                        CoefB = BinaryResources.GetDouble(1006)
                        CoefC = BinaryResources.GetDouble(8)
                    Else
                        CoefA = BinaryResources.GetDouble(82)
                        CoefB = BinaryResources.GetDouble(1007)
                        CoefC = BinaryResources.GetDouble(8)
                    End If
                    Call Design.Add_SimpleEqual(TextDecoder.Decode("", 62441), TextDecoder.Decode("", 57547), CStr(Math.Round(CoefA, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63349))
                    Call Design.Add_SimpleEqual(TextDecoder.Decode("", 62441), TextDecoder.Decode("", 60423), CStr(Math.Round(CoefB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63349))
                    Call Design.Add_SimpleEqual(TextDecoder.Decode("", 62441), TextDecoder.Decode("", 58150), CStr(Math.Round(CoefC, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63349))
                    ' The unbraced length passed on matches the axis chosen by cb1, and
                    ' AASHTO_9TH_be also takes Cb, Fy and the three coefficients.
                    If cb1 Then
                        EffWidth = AASHTO_9TH_be(PlateWidth, PlateThick, UnbraceLengthY, Ss.Fy, Cb, CoefA, CoefB, CoefC, Design)
                    Else
                        EffWidth = AASHTO_9TH_be(PlateWidth, PlateThick, UnbraceLengthZ, Ss.Fy, Cb, CoefA, CoefB, CoefC, Design)
                    End If
                    ' With the plate reduction carried by the recomputed Myield, ShapeFactor is
                    ' reset to constant 9.
                    ShapeFactor = BinaryResources.GetDouble(9)
                    ' All three thicknesses are the one plate thickness; they are kept separate
                    ' only so the Myield expression below reads term by term.
                    tTop = Ss.tP
                    tBot = Ss.tP
                    tWeb = Ss.tP
                    If cb1 Then
                        ' Lower bound on the effective width so a small or negative result from
                        ' AASHTO_9TH_be cannot make the compression-flange area drop below that
                        ' floor times tP.
                        Dim EffWidthMax As Double = Math.Max(EffWidth, BinaryResources.GetDouble(8))
                        AreaWebs = BinaryResources.GetDouble(11) * Ss.D * Ss.tw
                        AreaCompFlange = EffWidthMax * Ss.tP
                        AreaCorners = BinaryResources.GetDouble(15) * Ss.tP * Ss.tP
                        AreaTensFlange = Ss.bf * Ss.tP
                        SectionDepth = Ss.D
                    Else
                        Dim EffWidthMax As Double = Math.Max(EffWidth, BinaryResources.GetDouble(8))
                        ' For the other axis the roles of bf and D swap: bf-long plates become the
                        ' webs and D-long plates the tension side.
                        AreaWebs = BinaryResources.GetDouble(11) * Ss.bf * Ss.tP
                        AreaCompFlange = EffWidthMax * Ss.tP
                        AreaCorners = BinaryResources.GetDouble(15) * Ss.tP * Ss.tP
                        AreaTensFlange = BinaryResources.GetDouble(15) * Ss.D * Ss.tP
                        SectionDepth = Ss.bf
                    End If
                    ' Net area term of the quadratic for the neutral axis; the compression-flange
                    ' area is taken away because it sits on the other side of the axis from the
                    ' rest.
                    Dim SumArea As Double = AreaTensFlange + AreaWebs + AreaCorners - AreaCompFlange
                    ' Root of the quadratic in the areas, divided by constant 93 times tP and less
                    ' tP; a negative discriminant makes Math.Sqrt return NaN, and the NaN then
                    ' runs through Myield into Mn.
                    bfDiv_tP = (SumArea + Math.Sqrt(SumArea ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(11) * AreaCompFlange * AreaCorners - BinaryResources.GetDouble(11) * AreaCorners ^ BinaryResources.GetDouble(11))) / (BinaryResources.GetDouble(93) * Ss.tP) - Ss.tP
                    ' yNA puts the tP taken off above back in, so the distance in yNA includes one
                    ' plate thickness.
                    yNA = bfDiv_tP + Ss.tP
                    ' Yield moment of the reduced section taken about yNA from flange, corner and
                    ' web terms; Mp keeps its gross-section value, and this new Myield feeds Lp
                    ' and the final Mn.
                    Myield = Ss.Fy * (AreaCompFlange / yNA * (bfDiv_tP * tTop / BinaryResources.GetDouble(11) + tTop ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)) + AreaTensFlange * (SectionDepth + tBot / BinaryResources.GetDouble(11)) + tWeb * (SectionDepth ^ BinaryResources.GetDouble(11) + tTop ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(94) * yNA ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43) + BinaryResources.GetDouble(43) * yNA * tTop - BinaryResources.GetDouble(43) * bfDiv_tP ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(43) * yNA)))
                End If
            End If

            ' Starts at constant 9 and is only changed when DmTP goes past the lower limit below.
            Mnx_Mny_Slender = BinaryResources.GetDouble(9)
            TextLine = TextDecoder.Decode("", 58652)
            Call Design.Add_SimpleText(TextLine)
            If cb1 Then
                ' DmTP is taken from the plate that the Slenderness check did not use: bf when cb1
                ' is True and D when it is False, less constant 43 times tP, over tP.
                DmTP = (Ss.bf - BinaryResources.GetDouble(43) * Ss.tP) / Ss.tP
                Call Design.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57769), TextDecoder.Decode("", 61563), TextDecoder.Decode("", 57769), "", TextDecoder.Decode("", 62568), TextDecoder.Decode("", 58933), "", TextDecoder.Decode("", 59231), TextDecoder.Decode("", 58933), "", CStr(Math.Round(DmTP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60332))
            Else
                DmTP = (Ss.D - BinaryResources.GetDouble(43) * Ss.tP) / Ss.tP
                Call Design.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57769), TextDecoder.Decode("", 63037), "", "", TextDecoder.Decode("", 62568), TextDecoder.Decode("", 58933), "", TextDecoder.Decode("", 59231), TextDecoder.Decode("", 58933), "", CStr(Math.Round(DmTP, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60332))
            End If
            ' The base limit depends on whether the section is cold-formed, and it scales with
            ' sqrt(E/Fy) in both cases.
            If Ss.IsColdFormed Then
                FLB_kc = BinaryResources.GetDouble(461) * Math.Sqrt(Ss.E / Ss.Fy)
                TextLine = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62434) & CStr(Math.Round(FLB_kc, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61371)
                Call Design.Add_SimpleText(TextLine)
            Else
                FLB_kc = BinaryResources.GetDouble(52) * Math.Sqrt(Ss.E / Ss.Fy)
                TextLine = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63664) & CStr(Math.Round(FLB_kc, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59415)
                Call Design.Add_SimpleText(TextLine)
            End If
            Lb_Limit_3 = FLB_kc
            ' Upper limit is constant 1008 times the lower limit; the middle case below divides by
            ' their difference, so the two must differ.
            Lb_Limit_2 = BinaryResources.GetDouble(1008) * Lb_Limit_3
            ' DmTP strictly below the lower limit keeps the full factor, anything strictly above
            ' the upper limit takes the fixed constant 251, and values in between, including both
            ' ends, interpolate.
            If DmTP < Lb_Limit_3 Then
                Mnx_Mny_Slender = BinaryResources.GetDouble(9)
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 57547), TextDecoder.Decode("", 58565))
            ElseIf DmTP > Lb_Limit_2 Then
                Mnx_Mny_Slender = BinaryResources.GetDouble(251)
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58327), TextDecoder.Decode("", 60678))
            Else
                Call Design.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59080), TextDecoder.Decode("", 57930), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57842), CStr(Math.Round(Lb_Limit_3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61382))
                ' Straight-line drop from constant 9 by up to constant 286; with limits 40 and 60
                ' and DmTP 50, the reduction is half of constant 286.
                Mnx_Mny_Slender = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(286) * (DmTP - Lb_Limit_3) / (Lb_Limit_2 - Lb_Limit_3)
                ReductionTerm = BinaryResources.GetDouble(286) * (DmTP - Lb_Limit_3) / (Lb_Limit_2 - Lb_Limit_3)
                ' Guards against the interpolated value going above the constant-9 cap.
                Mnx_Mny_Slender = Math.Min(Mnx_Mny_Slender, BinaryResources.GetDouble(9))
                Call Design.Add_FractionTwoByTwo(TextDecoder.Decode("", 60584), TextDecoder.Decode("", 57842), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57769), "", TextDecoder.Decode("", 61107) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59080), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57842), "", TextDecoder.Decode("", 61107) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59080), "", CStr(Math.Round(ReductionTerm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61651))
                Call Design.Add_TwoParameterSubtract(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 57547), "", TextDecoder.Decode("", 60584), TextDecoder.Decode("", 57842), CStr(Math.Round(Mnx_Mny_Slender, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60168))
            End If

            ' Effective unbraced length is the grid-line length times its Kx factor times the
            ' project Scale, so Lb is in the same units as Lp and Lr only after scaling.
            Lb = LinkGridLine.Lb * LinkGridLine.Kx * Sload.Scale
            ' Fyr comes from a helper that also writes its own working into Design, so its lines
            ' appear in the report here.
            Fyr = AASHTO_9TH_fyr(Ss, Design)
            ' Enclosed area is taken as the gross area Ss.A times constant 17 rather than from the
            ' centreline dimensions.
            EnclosedArea = Ss.A * BinaryResources.GetDouble(17)
            Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57579), TextDecoder.Decode("", 61226), TextDecoder.Decode("", 62525) & CStr(Math.Round(EnclosedArea, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59700))
            ' Centreline widths: each outer dimension less one plate thickness.
            bCenter = Ss.bf - Ss.tP
            dCenter = Ss.D - Ss.tP
            SumBDivT = BinaryResources.GetDouble(11) * (bCenter / Ss.tP + dCenter / Ss.tP)
            ' J grows with the square of the enclosed area and shrinks as the plates get thinner
            ' relative to their centreline widths through SumBDivT; tP of zero gives zero for J.
            J = BinaryResources.GetDouble(15) * EnclosedArea ^ BinaryResources.GetDouble(11) / SumBDivT
            Call Design.Add_SimpleEqual(TextDecoder.Decode("", 58599), "", TextDecoder.Decode("", 63604) & CStr(Math.Round(J, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60853))
            ' Lp and Lr share the factor E*r*sqrt(J*A); Lp divides by Myield and Lr by Fyr times
            ' the elastic modulus. cb1 True uses rY with Sxx, and False uses rX with Syy.
            If cb1 Then
                ' In the slender-plate path Myield is the effective-section value from above, so
                ' Lp here follows the reduced section.
                Lp = BinaryResources.GetDouble(16) * Ss.E * Ss.rY * Math.Sqrt(J * Ss.A) / Myield
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57879), TextDecoder.Decode("", 58933), TextDecoder.Decode("", 60719) & CStr(Math.Round(Lp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60012))
                Lr = BinaryResources.GetDouble(111) * Ss.E * Ss.rY * Math.Sqrt(J * Ss.A) / (Fyr * Ss.Sxx)
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57879), TextDecoder.Decode("", 62260), TextDecoder.Decode("", 62849) & CStr(Math.Round(Lr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60409))
            Else
                Lp = BinaryResources.GetDouble(16) * Ss.E * Ss.rX * Math.Sqrt(J * Ss.A) / Myield
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57879), TextDecoder.Decode("", 58933), TextDecoder.Decode("", 62504) & CStr(Math.Round(Lp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60012))
                Lr = BinaryResources.GetDouble(111) * Ss.E * Ss.rX * Math.Sqrt(J * Ss.A) / (Fyr * Ss.Syy)
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57879), TextDecoder.Decode("", 62260), TextDecoder.Decode("", 61684) & CStr(Math.Round(Lr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60409))
            End If
            ' Rb is worked out by a helper from the section, axis flag, Cb and both unbraced
            ' lengths, and it multiplies both Mn formulas.
            Rb = AASHTO_9TH_Rb(Ss, cb1, Cb, Design, UnbraceLengthY, UnbraceLengthZ)

            Dim SectionModulus As Double
            Dim LengthRatio As Double
            Dim MomentRange As Double
            Dim PlasticLimit As Double
            ' At or below Lp the unbraced length does not reduce the moment; above it Mn falls
            ' linearly toward Fyr times the elastic modulus at Lr.
            If Lb <= Lp Then
                ' Product of the plate reduction, Rb, ShapeFactor and Myield; for compact plates
                ' ShapeFactor*Myield is Mp.
                Mn = Mnx_Mny_Slender * Rb * ShapeFactor * Myield
                Call Design.Add_SimpleText(TextDecoder.Decode("", 62039))
                Call Design.Add_ThreeParameterMultiply(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60991), TextDecoder.Decode("", 58077), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 58381), TextDecoder.Decode("", 60794), TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60872), CStr(Math.Round(Mn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63244))
            Else
                Call Design.Add_SimpleText(TextDecoder.Decode("", 62702))
                ' The elastic modulus used for the lower end of the interpolation follows the same
                ' axis as Lp and Lr.
                If cb1 Then
                    SectionModulus = Ss.Sxx
                    Call Design.Add_SimpleEqual(TextDecoder.Decode("", 60667), TextDecoder.Decode("", 59081), TextDecoder.Decode("", 61821) & CStr(Math.Round(SectionModulus, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62496))
                Else
                    SectionModulus = Ss.Syy
                    Call Design.Add_SimpleEqual(TextDecoder.Decode("", 60667), TextDecoder.Decode("", 59081), TextDecoder.Decode("", 60229) & CStr(Math.Round(SectionModulus, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62496))
                End If
                ' For example, Lb 15 with Lp 10 and Lr 30 gives 0.25; Lb beyond Lr gives a ratio
                ' above 1, because nothing here clamps it.
                LengthRatio = (Lb - Lp) / (Lr - Lp)
                ' MomentRange and PlasticLimit are the two ends of the line and are printed; Mn
                ' below recomputes the same expressions inline.
                MomentRange = ShapeFactor * Mnx_Mny_Slender * Myield - Fyr * SectionModulus
                PlasticLimit = ShapeFactor * Mnx_Mny_Slender * Myield
                Call Design.Add_ThreeParameterMultiply(TextDecoder.Decode("", 60584), TextDecoder.Decode("", 57547), TextDecoder.Decode("", 58381), TextDecoder.Decode("", 60794), TextDecoder.Decode("", 58381), TextDecoder.Decode("", 57769), TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60872), CStr(Math.Round(PlasticLimit, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62607))
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 60584), TextDecoder.Decode("", 60423), TextDecoder.Decode("", 61213) & CStr(Math.Round(MomentRange, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62497))
                Call Design.Add_FractionTwoByTwo(TextDecoder.Decode("", 60584), TextDecoder.Decode("", 58150), TextDecoder.Decode("", 57879), TextDecoder.Decode("", 61563), "", TextDecoder.Decode("", 57879), TextDecoder.Decode("", 58933), "", TextDecoder.Decode("", 57879), TextDecoder.Decode("", 62260), "", TextDecoder.Decode("", 57879), TextDecoder.Decode("", 58933), "", CStr(Math.Round(LengthRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59184))
                ' With PlasticLimit 1000, Fyr*S 600 and LengthRatio 0.25, the bracket is 1000 -
                ' 400*0.25 = 900. The bracket is then multiplied by LinkGridLine.Eccentricity and
                ' Rb, and the first branch has no such Eccentricity factor.
                Mn = LinkGridLine.Eccentricity * Rb * (ShapeFactor * Mnx_Mny_Slender * Myield - (ShapeFactor * Mnx_Mny_Slender * Myield - Fyr * SectionModulus) * (Lb - Lp) / (Lr - Lp))
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60991), TextDecoder.Decode("", 59866) & CStr(Math.Round(Mn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59706))
            End If
            ' Both branches end in this one scaling by constant 304, so the reported and returned
            ' Mn are in the scaled units.
            Mn *= BinaryResources.GetDouble(304)
            ' Only the label of the printed result changes with cb1; the value is the same Mn
            ' either way.
            If cb1 Then
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 58003), CStr(Math.Round(Mn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63482))
            Else
                Call Design.Add_SimpleEqual(TextDecoder.Decode("", 57795), TextDecoder.Decode("", 60763), CStr(Math.Round(Mn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63482))
            End If
            ' Returns the scaled Mn; the full working is left in Design for the caller.
            Return Mn
        End Function
    End Class
End Module
