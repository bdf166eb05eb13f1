Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Returns a height from one of several formulas chosen by shapeCode. When steps is
        ''' supplied, it also adds display lines that show the formula and the rounded result. The
        ''' result is assigned to the function name before each display block because the display
        ''' rounds that same variable; if the order were reversed, the display would show the Double
        ''' default 0. No ByRef parameter is reassigned, so callers' variables stay unchanged. A
        ''' waveLength of zero makes the Double divisions give infinity or NaN rather than raising
        ''' an exception.
        ''' </summary>
        Public Function Return_ho(ByRef shapeCode As Integer, ByRef waveHeight As Double, ByRef depth As Double, ByRef designHeight As Double, ByRef waveLength As Double, ByRef steps As FormulaFormatting.FractionBuilder, ByRef length As Double, ByRef rounder As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Shape_Type As Integer = shapeCode
            ' The branch depends on how far shapeCode is from the resource integer at index 0.
            ' Case 0 means shapeCode equals that integer, Case 1 means one above it, and so on.
            ' Offsets below zero or above four fall to Case Else.
            Select Case Shape_Type - BinaryResources.GetInt(0)
                Case 0
                    ' The result is a constant times waveHeight raised to the resource exponent,
                    ' divided by waveLength, times the Math.Cosh of a depth-over-waveLength
                    ' argument. If waveLength doubles while depth stays fixed, the leading term
                    ' halves and the cosh argument also halves.
                    Return_ho = BinaryResources.GetDouble(CosinePhaseFactor) * waveHeight ^ BinaryResources.GetDouble(PowerExponent) / waveLength * Math.Cosh(BinaryResources.GetDouble(397) * depth / waveLength)
                    ' Passing Nothing for steps skips all formatting, and only the number is
                    ' returned. Every branch below follows this same pattern.
                    If steps IsNot Nothing Then
                        ' This line's unit text is rounder.Panel followed by an extra decoded
                        ' suffix. Cases 1 to 3 drop that suffix but otherwise keep this layout.
                        steps.Add_ThreeParameterMerge(TextDecoder.Decode("", 59525),
                                                      TextDecoder.Decode("", 63313),
                                                      TextDecoder.Decode("", 63412) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57422),
                                                      TextDecoder.Decode("", 62262),
                                                      TextDecoder.Decode("", 59802),
                                                      TextDecoder.Decode("", 60322),
                                                      "",
                                                      TextDecoder.Decode("", 63615),
                                                      TextDecoder.Decode("", 58099),
                                                      "",
                                                      TextDecoder.Decode("", 57784),
                                                      TextDecoder.Decode("", 59802) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59929),
                                                      TextDecoder.Decode("", 58099),
                                                      "",
                                                      TextDecoder.Decode("", 59029),
                                                      CStr(Math.Round(Return_ho, BinaryResources.GetInt(2))),
                                                      rounder.Panel & TextDecoder.Decode("", 58586))
                    End If
                ' Offsets one, two and three share a single formula and display, so they differ
                ' from each other only in the shapeCode that selects them.
                Case 1, 2, 3
                    ' This is exactly the Case 0 expression multiplied by the resource factor at
                    ' index 17. For equal inputs, this result divided by the Case 0 result equals
                    ' that factor.
                    Return_ho = BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(CosinePhaseFactor) * waveHeight ^ BinaryResources.GetDouble(PowerExponent) / waveLength) * Math.Cosh(BinaryResources.GetDouble(397) * depth / waveLength)
                    If steps IsNot Nothing Then
                        ' A plain-text line comes before the merged formula, so these cases add
                        ' two step entries where Case 0 adds one.
                        steps.Add_SimpleText(TextDecoder.Decode("", 57796))
                        steps.Add_ThreeParameterMerge(TextDecoder.Decode("", 59525),
                                                      TextDecoder.Decode("", 63313),
                                                      TextDecoder.Decode("", 63294) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57422),
                                                      TextDecoder.Decode("", 62262),
                                                      TextDecoder.Decode("", 59802),
                                                      TextDecoder.Decode("", 60322),
                                                      "",
                                                      TextDecoder.Decode("", 63615),
                                                      TextDecoder.Decode("", 58099),
                                                      "",
                                                      TextDecoder.Decode("", 57784),
                                                      TextDecoder.Decode("", 59802) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59929),
                                                      TextDecoder.Decode("", 58099),
                                                      "",
                                                      TextDecoder.Decode("", 59029),
                                                      CStr(Math.Round(Return_ho, BinaryResources.GetInt(2))),
                                                      rounder.Panel)
                    End If
                ' Case 4 is the only case that uses designHeight instead of waveHeight. It builds
                ' the result as the product of three factors, and each factor is rounded and
                ' displayed separately.
                Case 4
                    ' The X factor is a constant times designHeight raised to the resource
                    ' exponent, divided by the CodeFifteen constant times waveLength.
                    Dim X As Double = BinaryResources.GetDouble(CosinePhaseFactor) * designHeight ^ BinaryResources.GetDouble(PowerExponent) / (BinaryResources.GetDouble(CodeFifteen) * waveLength)
                    ' The Y factor is a resource constant plus one fraction over a sinh term,
                    ' minus another fraction over a cosh term. Both hyperbolic functions use the
                    ' same argument as Z, which is recomputed here rather than shared.
                    Dim Y As Double = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(CodeFifteen) * GeometryHelpers.sinh(BinaryResources.GetDouble(397) * depth / waveLength) ^ BinaryResources.GetDouble(PowerExponent)) - BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(CodeFifteen) * Math.Cosh(BinaryResources.GetDouble(397) * depth / waveLength) ^ BinaryResources.GetDouble(PowerExponent))
                    ' Z is the coth of the depth-over-waveLength argument that also feeds Y.
                    Dim Z As Double = GeometryHelpers.coth(BinaryResources.GetDouble(397) * depth / waveLength)
                    ' The result is a plain product, so if any of X, Y or Z is zero, the result is
                    ' zero.
                    Return_ho = X * Y * Z
                    If steps IsNot Nothing Then
                        ' The display gives a header, then one line each for X, Y and Z, then a
                        ' final line that multiplies them.
                        steps.Add_SimpleText(TextDecoder.Decode("", 59749))
                        ' The X line repeats the inputs it was built from. It shows the
                        ' CosinePhaseFactor constant rounded to CodeFifteen digits, designHeight
                        ' rounded, and the denominator rounded, and ends with X rounded and the
                        ' Panel unit.
                        steps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 61788),
                                                           TextDecoder.Decode("", 61713),
                                                           GeometryHelpers.SecondaryLabel,
                                                           "",
                                                           "",
                                                           TextDecoder.Decode("", 61014),
                                                           TextDecoder.Decode("", 58099),
                                                           TextDecoder.Decode("", 59802),
                                                           TextDecoder.Decode("", 59867),
                                                           TextDecoder.Decode("", 58099),
                                                           "",
                                                           CStr(Math.Round(X, BinaryResources.GetInt(2))) & rounder.Panel,
                                                           "",
                                                           Math.Round(BinaryResources.GetDouble(CosinePhaseFactor), BinaryResources.GetInt(CodeFifteen)),
                                                           BinaryResources.GetDouble(9),
                                                           BinaryResources.GetDouble(PowerExponent),
                                                           Math.Round(designHeight, BinaryResources.GetInt(2)),
                                                           BinaryResources.GetDouble(9),
                                                           Math.Round(BinaryResources.GetDouble(CodeFifteen) * waveLength, BinaryResources.GetInt(2)))
                        ' Y appears only as its rounded value after a decoded prefix; its separate
                        ' terms are not shown.
                        steps.Add_SimpleEqual(TextDecoder.Decode("", 61788),
                                              TextDecoder.Decode("", 59802),
                                              TextDecoder.Decode("", 61412) & CStr(Math.Round(Y, BinaryResources.GetInt(2))),
                                              TextDecoder.Decode("", 59929))
                        ' Z is shown with SecondaryLabel placed inside its label text, followed by
                        ' its rounded value.
                        steps.Add_SimpleEqual(TextDecoder.Decode("", 61788),
                                              TextDecoder.Decode("", 59427),
                                              TextDecoder.Decode("", 61922) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59634) & CStr(Math.Round(Z, BinaryResources.GetInt(2))),
                                              "")
                        ' The closing line writes the three factor labels as a product and gives
                        ' the rounded result in the Panel unit.
                        steps.Add_ThreeParameterMultiply(TextDecoder.Decode("", 59525),
                                                         TextDecoder.Decode("", 63313),
                                                         TextDecoder.Decode("", 61788),
                                                         TextDecoder.Decode("", 61713),
                                                         TextDecoder.Decode("", 61788),
                                                         TextDecoder.Decode("", 59802),
                                                         TextDecoder.Decode("", 61788),
                                                         TextDecoder.Decode("", 59427),
                                                         CStr(Math.Round(Return_ho, BinaryResources.GetInt(2))),
                                                         rounder.Panel)
                    End If
                ' Any offset not matched above lands here, including negative offsets.
                Case Else
                    ' Y repeats the leading term of Case 0, built from waveHeight and waveLength.
                    Dim Y As Double = BinaryResources.GetDouble(CosinePhaseFactor) * waveHeight ^ BinaryResources.GetDouble(PowerExponent) / waveLength
                    ' This branch takes its hyperbolic argument from length, not depth, so depth
                    ' has no effect on the result here.
                    Dim W As Double = BinaryResources.GetDouble(397) * length / waveLength
                    ' This case uses coth of W where Case 0 used cosh, so it is the only case in
                    ' this method whose result falls as the argument grows.
                    Return_ho = Y * GeometryHelpers.coth(W)
                    If steps IsNot Nothing Then
                        ' A separate line first echoes the length value, rounded and with the
                        ' Panel unit, because this branch depends on an input the other branches
                        ' ignore.
                        steps.Add_SimpleEqual(TextDecoder.Decode("", 60688),
                                              TextDecoder.Decode("", 59440),
                                              CStr(Math.Round(length, BinaryResources.GetInt(2))),
                                              rounder.Panel)
                        ' The layout matches Case 0, including the unit suffix. Only two of the
                        ' inner decoded pieces differ.
                        steps.Add_ThreeParameterMerge(TextDecoder.Decode("", 59525),
                                                      TextDecoder.Decode("", 63313),
                                                      TextDecoder.Decode("", 63412) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57422),
                                                      TextDecoder.Decode("", 62262),
                                                      TextDecoder.Decode("", 59802),
                                                      TextDecoder.Decode("", 60322),
                                                      "",
                                                      TextDecoder.Decode("", 63615),
                                                      TextDecoder.Decode("", 58099),
                                                      "",
                                                      TextDecoder.Decode("", 59836),
                                                      TextDecoder.Decode("", 59802) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 61015),
                                                      TextDecoder.Decode("", 58099),
                                                      "",
                                                      TextDecoder.Decode("", 59029),
                                                      CStr(Math.Round(Return_ho, BinaryResources.GetInt(2))),
                                                      rounder.Panel & TextDecoder.Decode("", 58586))
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Computes a constant times gama_w raised to the resource exponent, divided by L, times
        ''' coth of the resource constant at index 397 times d over L. This is the same arithmetic
        ''' as the Case Else branch of Return_ho, with gama_w in the wave-height slot and d in the
        ''' length slot, so equal inputs give equal results. When Steps is supplied, it adds one
        ''' merged formula line with its own decoded labels.
        ''' </summary>
        Public Function Return_ho_Sainflou_McConnell(ByRef gama_w As Double, ByRef L As Double, ByRef d As Double, ByRef Steps As FormulaFormatting.FractionBuilder, ByRef rounder As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Y As Double = BinaryResources.GetDouble(CosinePhaseFactor) * gama_w ^ BinaryResources.GetDouble(PowerExponent) / L
            Dim Src As Double = BinaryResources.GetDouble(397) * d / L
            ' The value is assigned before the display block because that block rounds this return
            ' variable for output.
            Return_ho_Sainflou_McConnell = Y * GeometryHelpers.coth(Src)
            If Steps IsNot Nothing Then
                Steps.Add_ThreeParameterMerge(TextDecoder.Decode("", 59911),
                                              TextDecoder.Decode("", 61724),
                                              TextDecoder.Decode("", 61198) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63325),
                                              TextDecoder.Decode("", 62568),
                                              TextDecoder.Decode("", 61041),
                                              TextDecoder.Decode("", 60437),
                                              "",
                                              TextDecoder.Decode("", 60110),
                                              TextDecoder.Decode("", 60252),
                                              "",
                                              TextDecoder.Decode("", 57472),
                                              TextDecoder.Decode("", 61041) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 61182),
                                              TextDecoder.Decode("", 60252),
                                              "",
                                              TextDecoder.Decode("", 57820),
                                              CStr(Math.Round(Return_ho_Sainflou_McConnell, BinaryResources.GetInt(2))),
                                              rounder.Panel & TextDecoder.Decode("", 61919))
            End If
        End Function

        ''' <summary>
        ''' Returns level plus waveHeight when shapeCode equals the resource integer at index 3;
        ''' otherwise it returns level plus the resource exponent times waveHeight. For example,
        ''' with level 2 and waveHeight 1.5, the first branch gives 3.5. Unlike Return_ho and
        ''' Return_po, this compares shapeCode directly and does not use an offset. It produces no
        ''' display and does no rounding.
        ''' </summary>
        Public Function Return_hp(ByRef shapeCode As Integer, ByRef waveHeight As Double, ByRef level As Double) As Double
            Dim Shape_Type As Integer = shapeCode
            If Shape_Type = BinaryResources.GetInt(3) Then
                Return_hp = level + waveHeight
            Else
                Return_hp = level + BinaryResources.GetDouble(PowerExponent) * waveHeight
            End If
        End Function

        ''' <summary>
        ''' Returns gama_w times a height, sometimes scaled by the resource exponent, divided by the
        ''' cosh of a depth-over-waveLength argument. The height and scaling are chosen by
        ''' shapeCode's offset from resource integer 0. There is no Case Else, so an offset outside
        ''' zero to three leaves the result at the Double default 0 and adds no step. Displays round
        ''' to rounder.Style plus resource integer 0 digits and use rounder.Grade as the unit, where
        ''' Return_ho uses Panel.
        ''' </summary>
        Public Function Return_po(ByRef shapeCode As Integer, ByRef gama_w As Double, ByRef heightA As Double, ByRef heightB As Double, ByRef depth As Double, ByRef heightC As Double, ByRef waveLength As Double, ByRef steps As FormulaFormatting.FractionBuilder, ByRef rounder As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Shape_Type As Integer = shapeCode
            Select Case Shape_Type - BinaryResources.GetInt(0)
                ' Offset zero is the only case that uses heightA. Its cosh argument is built from
                ' CosinePhaseFactor, while the later cases use the constant at index 397.
                Case 0
                    Return_po = gama_w * BinaryResources.GetDouble(PowerExponent) * heightA / Math.Cosh(BinaryResources.GetDouble(CosinePhaseFactor) * depth / waveLength)
                    ' Each case uses the same two-by-two fraction layout and changes only its
                    ' height label, its height symbol and the unit suffix after rounder.Grade.
                    If steps IsNot Nothing Then
                        steps.Add_FractionTwoByTwo(TextDecoder.Decode("", 59584),
                                                   TextDecoder.Decode("", 59012),
                                                   TextDecoder.Decode("", 60372),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62151),
                                                   TextDecoder.Decode("", 60674),
                                                   "",
                                                   TextDecoder.Decode("", 59914) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63387),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62564),
                                                   "",
                                                   "",
                                                   CStr(Math.Round(Return_po, rounder.Style + BinaryResources.GetInt(0))),
                                                   rounder.Grade & TextDecoder.Decode("", 58908))
                    End If
                Case 1
                    ' Offset one uses heightB with no extra multiplier.
                    Return_po = gama_w * heightB / Math.Cosh(BinaryResources.GetDouble(397) * depth / waveLength)
                    If steps IsNot Nothing Then
                        steps.Add_FractionTwoByTwo(TextDecoder.Decode("", 59584),
                                                   TextDecoder.Decode("", 59012),
                                                   TextDecoder.Decode("", 60094),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62151),
                                                   TextDecoder.Decode("", 60194),
                                                   "",
                                                   TextDecoder.Decode("", 63067) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63387),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62564),
                                                   "",
                                                   "",
                                                   CStr(Math.Round(Return_po, rounder.Style + BinaryResources.GetInt(0))),
                                                   rounder.Grade & TextDecoder.Decode("", 61110))
                    End If
                Case 2
                    ' Offset two is the offset-one formula multiplied by the resource exponent.
                    ' For equal inputs, it therefore differs from offset one by exactly that
                    ' factor.
                    Return_po = gama_w * BinaryResources.GetDouble(PowerExponent) * heightB / Math.Cosh(BinaryResources.GetDouble(397) * depth / waveLength)
                    If steps IsNot Nothing Then
                        steps.Add_FractionTwoByTwo(TextDecoder.Decode("", 59584),
                                                   TextDecoder.Decode("", 59012),
                                                   TextDecoder.Decode("", 60572),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62151),
                                                   TextDecoder.Decode("", 60194),
                                                   "",
                                                   TextDecoder.Decode("", 63067) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63387),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62564),
                                                   "",
                                                   "",
                                                   CStr(Math.Round(Return_po, rounder.Style + BinaryResources.GetInt(0))),
                                                   rounder.Grade & TextDecoder.Decode("", 60072))
                    End If
                Case 3
                    ' Offset three uses heightC with no multiplier, and its unit suffix is the
                    ' same as offset two's.
                    Return_po = gama_w * heightC / Math.Cosh(BinaryResources.GetDouble(397) * depth / waveLength)
                    If steps IsNot Nothing Then
                        steps.Add_FractionTwoByTwo(TextDecoder.Decode("", 59584),
                                                   TextDecoder.Decode("", 59012),
                                                   TextDecoder.Decode("", 60269),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62151),
                                                   TextDecoder.Decode("", 60729),
                                                   "",
                                                   TextDecoder.Decode("", 63067) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63387),
                                                   TextDecoder.Decode("", 62872),
                                                   "",
                                                   TextDecoder.Decode("", 62564),
                                                   "",
                                                   "",
                                                   CStr(Math.Round(Return_po, rounder.Style + BinaryResources.GetInt(0))),
                                                   rounder.Grade & TextDecoder.Decode("", 60072))
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Returns gama_w times the sum of L and d, with no rounding and no display. For example,
        ''' gama_w 10, L 5 and d 3 give 80.
        ''' </summary>
        Public Function SainFlou_p1(ByRef gama_w As Double, ByRef L As Double, ByRef d As Double) As Double
            SainFlou_p1 = gama_w * (L + d)
        End Function

        Public Function SainFlou_p1_Alt(ByRef gama_w As Double, ByRef L As Double, ByRef d As Double, ByRef K As Double, ByRef p2 As Double, ByRef stepbystep As FormulaFormatting.FractionBuilder, ByRef rounder As ProjectInfoHelper.ProjectInfo2) As Double
            ' The result runs from p2 when K is zero, since (p2 + 0) times (L+d) over (L+d) is p2,
            ' toward gama_w times (L+d) as K grows, which matches SainFlou_p1. For example, p2 20,
            ' gama_w 10, K 2, L 5 and d 3 give (20+20) times 8 over 10, which is 32. If K+L+d is
            ' zero, the division gives infinity or NaN.
            SainFlou_p1_Alt = (p2 + gama_w * K) * (L + d) / (K + L + d)
            If stepbystep IsNot Nothing Then
                ' Adds one merged fraction line to the display, rounded to resource integer 2
                ' digits with the Panel unit plus a decoded suffix.
                stepbystep.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 59588),
                                                                     TextDecoder.Decode("", 59211),
                                                                     TextDecoder.Decode("", 61211),
                                                                     "",
                                                                     "",
                                                                     TextDecoder.Decode("", 58828),
                                                                     "",
                                                                     TextDecoder.Decode("", 61664),
                                                                     "",
                                                                     CStr(Math.Round(SainFlou_p1_Alt, BinaryResources.GetInt(2))),
                                                                     rounder.Panel & TextDecoder.Decode("", 59367))
            End If
        End Function

        ''' <summary>
        ''' Returns gama_w times (La - d), scaled by the resource factor at index 2976 only when
        ''' Step_Number equals resource integer 0. With gama_w 10, La 8 and d 3, the unscaled branch
        ''' gives 50. If La is less than d, the result is negative. The notes text is passed
        ''' unchanged into the display line. Rounding uses rounder.Style and rounder.Grade.
        ''' </summary>
        Public Function SainFlou_p3(ByRef gama_w As Double, ByRef d As Double, ByRef La As Double, ByRef Step_Number As Integer, ByRef stepbystep As FormulaFormatting.FractionBuilder, ByRef rounder As ProjectInfoHelper.ProjectInfo2, ByRef notes As String) As Double
            ' Step_Number only switches between the scaled and unscaled formula. The two branches'
            ' displays differ only in one decoded label and the unit suffix.
            If Step_Number = BinaryResources.GetInt(0) Then
                SainFlou_p3 = BinaryResources.GetDouble(2976) * gama_w * (La - d)
                If stepbystep IsNot Nothing Then
                    stepbystep.Add_ThreeParameterMerge(TextDecoder.Decode("", 62217),
                                                       TextDecoder.Decode("", 58810),
                                                       TextDecoder.Decode("", 58220),
                                                       TextDecoder.Decode("", 59068),
                                                       "",
                                                       "",
                                                       TextDecoder.Decode("", 62169),
                                                       TextDecoder.Decode("", 63662),
                                                       TextDecoder.Decode("", 59309),
                                                       "",
                                                       TextDecoder.Decode("", 61786),
                                                       TextDecoder.Decode("", 61199),
                                                       notes,
                                                       "",
                                                       TextDecoder.Decode("", 58538),
                                                       CStr(Math.Round(SainFlou_p3, rounder.Style + BinaryResources.GetInt(0))),
                                                       rounder.Grade & TextDecoder.Decode("", 57563))
                End If
            Else
                ' This is the same difference as the scaled branch but without the resource
                ' factor, so the two branches differ by exactly that factor.
                SainFlou_p3 = gama_w * (La - d)
                If stepbystep IsNot Nothing Then
                    stepbystep.Add_ThreeParameterMerge(TextDecoder.Decode("", 62217),
                                                       TextDecoder.Decode("", 58810),
                                                       TextDecoder.Decode("", 60175),
                                                       TextDecoder.Decode("", 59068),
                                                       "",
                                                       "",
                                                       TextDecoder.Decode("", 62169),
                                                       TextDecoder.Decode("", 63662),
                                                       TextDecoder.Decode("", 59309),
                                                       "",
                                                       TextDecoder.Decode("", 61786),
                                                       TextDecoder.Decode("", 61199),
                                                       notes,
                                                       "",
                                                       TextDecoder.Decode("", 58538),
                                                       CStr(Math.Round(SainFlou_p3, rounder.Style + BinaryResources.GetInt(0))),
                                                       rounder.Grade & TextDecoder.Decode("", 60933))
                End If
            End If
        End Function
    End Class
End Module
