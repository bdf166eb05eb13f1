' Computes earth-pressure coefficients from a soil friction angle, a slope angle and a wall
' friction angle, using closed-form trigonometric and exponential expressions. Each function
' copies its angle arguments into locals, converts them when inRadians is False, derives helper
' angles, evaluates the coefficient and, when normalComponent is False, divides it by a cosine
' involving the wall friction angle. Lancellota_Kp also folds in a line defined by two offsets and
' records every step on a FractionBuilder. The three Eurocode-named functions share one pipeline:
' one differs in a single helper angle and one adds report entries. Report entries appear in the
' order the Add calls run, so reordering steps reorders the report.
Imports Net = System.Math

Partial Module EarthPressure

    ''' <summary>
    ''' Builds the coefficient for a line through the offset point, then scales it by that line's
    ''' length and by the cosine of the slope relative to the line. The arguments are ByRef, but
    ''' none of them is assigned here, so callers' variables keep their values; report is only
    ''' called into. The sequence is: line angle, optional unit conversion, clamping, exponential
    ''' factor, coefficient, NaN fallback, length scaling, projection, then optional division.
    ''' </summary>
    Public Function Lancellota_Kp(ByRef frictionAngle As Double, ByRef slopeAngle As Double, ByRef wallFriction As Double, ByRef inRadians As Boolean, ByRef normalComponent As Boolean, ByRef offsetX As Double, ByRef offsetY As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
        Dim result As Double
        Dim theta As Double
        Dim phi As Double = frictionAngle
        Dim beta As Double = slopeAngle
        Dim delta As Double = wallFriction
        ' Both offsets pass through Abs, so lineAngle lies in [0, π/2] whatever their signs. Atan
        ' already returns radians, which is why the conversion block below leaves lineAngle alone.
        ' If offsetY equals the subtracted constant and offsetX is nonzero, Double division gives
        ' +Infinity and Atan returns π/2. If offsetX is also zero, 0/0 is NaN, and that NaN
        ' reaches every later value that uses lineAngle.
        Dim lineAngle As Double = Net.Atan(Net.Abs(offsetX) / Net.Abs(BinaryResources.GetDouble(9) - offsetY))

        Dim angleSum As Double
        Dim expFactor As Double

        Dim equations As String()
        Dim col1 As String()
        Dim col2 As String()
        Dim col3 As String()
        Dim col4 As String()
        Dim col5 As String()
        Dim col6 As String()
        Dim col7 As String()
        Dim col8 As String()
        Dim parts As String()

        Dim lengthFactor As Double

        ' The first report entry shows lineAngle rescaled by GetDouble(90)/GetDouble(AngleScale)
        ' and rounded to GetInt(3) digits. Only the displayed text is rescaled; lineAngle itself
        ' is not changed.
        report.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.CaptionText,
                                                         TextDecoder.Decode("", 61894),
                                                         TextDecoder.Decode("", 62830),
                                                         "",
                                                         "",
                                                         GeometryHelpers.ConfigTextSeven,
                                                         TextDecoder.Decode("", 60439),
                                                         TextDecoder.Decode("", 57698) & GeometryHelpers.ConfigTextSeven,
                                                         TextDecoder.Decode("", 62113),
                                                         CStr(Net.Round(lineAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(EarthPressure.AngleScale), BinaryResources.GetInt(3))),
                                                         TextDecoder.Decode("", 60866))

        ' Only phi, beta and delta are multiplied by GetDouble(242). This has to happen before
        ' beta is clamped and before beta - lineAngle is formed, because lineAngle is already in
        ' radians.
        If inRadians = False Then
            phi *= BinaryResources.GetDouble(242)
            beta *= BinaryResources.GetDouble(242)
            delta *= BinaryResources.GetDouble(242)
        End If

        ' Clamps beta to the range [-phi, phi], with the side chosen by comparing against
        ' GetDouble(8). For example, with phi = 0.6, beta = 0.8 (not below the threshold) becomes
        ' Min(0.8, 0.6) = 0.6, and beta = -0.9 (below it) becomes Max(-0.9, -0.6) = -0.6.
        If beta < BinaryResources.GetDouble(8) Then
            beta = Net.Max(beta, -phi)
        Else
            beta = Net.Min(beta, phi)
        End If
        ' delta only gets an upper bound of phi. For positive angles up to π/2 this keeps
        ' Sin(delta)/Sin(phi) at or below 1. A negative delta passes through unchanged.
        delta = Net.Min(delta, phi)

        ' Asin returns NaN once its argument leaves [-1, 1]. The beta clamp does not prevent this,
        ' because lineAngle is subtracted afterwards. For example, phi = 0.5, beta = -0.5 and
        ' lineAngle = 0.2 give Sin(-0.7)/Sin(0.5) ≈ -0.644/0.479 ≈ -1.34, which makes angleSum
        ' NaN. A phi of zero divides by zero, and Sin(0)/Sin(0) is also NaN.
        angleSum = Net.Asin(Net.Sin(delta) / Net.Sin(phi)) + Net.Asin(Net.Sin(beta - lineAngle) / Net.Sin(phi)) + (delta + (beta - lineAngle) + BinaryResources.GetDouble(EarthPressure.Eleven) * lineAngle)
        ' NaN is the only value caught here. If the exponent is large enough to overflow, Exp
        ' returns positive infinity, and that passes through into the result unchanged.
        expFactor = Net.Exp(angleSum * Net.Tan(phi))
        If Double.IsNaN(expFactor) Then
            expFactor = BinaryResources.GetDouble(9)
        End If

        ' New String(n - 1) {} allocates n slots. The strings returned by
        ' Return_OneParameterMergeTwoParameterFraction and Return_OneParameter are stored in these
        ' slots and handed together to Add_GenericEquations.
        equations = New String(BinaryResources.GetInt(2) - 1) {}
        equations(BinaryResources.GetInt(1)) = report.Return_OneParameterMergeTwoParameterFraction("",
                                                                          TextDecoder.Decode("", 57691),
                                                                          "",
                                                                          "",
                                                                          TextDecoder.Decode("", 62211) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61474),
                                                                          "",
                                                                          TextDecoder.Decode("", 62211) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61474),
                                                                          "",
                                                                          "",
                                                                          TextDecoder.Decode("", 60506))

        ' String.Concat joins the array in index order and treats Nothing elements as empty text.
        ' The index chosen for each slot, not the order of the assignment lines, therefore fixes
        ' the sequence of the assembled text.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62211)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60252)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.CaptionText
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 60547)
        equations(BinaryResources.GetInt(0)) = report.Return_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 63629),
                                                                          TextDecoder.Decode("", 57691),
                                                                          "",
                                                                          "",
                                                                          String.Concat(parts),
                                                                          "",
                                                                          TextDecoder.Decode("", 62211) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61474),
                                                                          "",
                                                                          "",
                                                                          TextDecoder.Decode("", 60506))

        ' This parts array is sized from ElementCount20 rather than Sixteen, so it has room for
        ' the extra slots assigned below.
        parts = New String(BinaryResources.GetInt(EarthPressure.ElementCount20) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58117)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTen
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60996)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextSeven
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 59401)
        parts(BinaryResources.GetInt(EarthPressure.Sixteen)) = GeometryHelpers.CaptionText
        parts(BinaryResources.GetInt(EarthPressure.Seventeen)) = TextDecoder.Decode("", 60640)
        parts(BinaryResources.GetInt(EarthPressure.Eighteen)) = GeometryHelpers.CaptionText
        parts(BinaryResources.GetInt(EarthPressure.DefaultUnitWeight)) = TextDecoder.Decode("", 61894)
        equations(BinaryResources.GetInt(3)) = report.Return_OneParameter(String.Concat(parts), "", "")

        ' angleSum is displayed with the same rescaling and rounding as lineAngle. If angleSum is
        ' NaN, CStr renders the text NaN, even though expFactor has already been replaced by the
        ' fallback value.
        report.Add_GenericEquations(TextDecoder.Decode("", 60922) & GeometryHelpers.ConfigTextThirteen,
                                    "",
                                    equations,
                                    CStr(Net.Round(angleSum * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(EarthPressure.AngleScale), BinaryResources.GetInt(3))),
                                    TextDecoder.Decode("", 61924))

        ' The formula is cos δ · (cos δ + √(sinᵏφ − sinᵏδ)) / (cos(β−λ) − √(sinᵏφ − sinᵏ(β−λ))) ·
        ' expFactor, where k is GetDouble(Eleven) and λ is lineAngle. It uses the same β − λ as
        ' angleSum, so both factors see the same relative slope. A negative radicand makes Sqrt
        ' return NaN, and a zero denominator gives an infinity.
        result = Net.Cos(delta) * (Net.Cos(delta) + Net.Sqrt(Net.Pow(Net.Sin(phi), BinaryResources.GetDouble(EarthPressure.Eleven)) - Net.Pow(Net.Sin(delta), BinaryResources.GetDouble(EarthPressure.Eleven)))) / (Net.Cos(beta - lineAngle) - Net.Sqrt(Net.Pow(Net.Sin(phi), BinaryResources.GetDouble(EarthPressure.Eleven)) - Net.Pow(Net.Sin(beta - lineAngle), BinaryResources.GetDouble(EarthPressure.Eleven)))) * expFactor

        ' col1 to col4 share the length from DefaultUnitWeight, and col5 to col8 share the length
        ' from Seventeen. They are passed to Add_FractionGeneric in the order col1 to col8, so
        ' swapping the arrays changes which text lands in which position.
        col1 = New String(BinaryResources.GetInt(EarthPressure.DefaultUnitWeight) - 1) {}
        col2 = New String(BinaryResources.GetInt(EarthPressure.DefaultUnitWeight) - 1) {}
        col3 = New String(BinaryResources.GetInt(EarthPressure.DefaultUnitWeight) - 1) {}
        col4 = New String(BinaryResources.GetInt(EarthPressure.DefaultUnitWeight) - 1) {}
        col5 = New String(BinaryResources.GetInt(EarthPressure.Seventeen) - 1) {}
        col6 = New String(BinaryResources.GetInt(EarthPressure.Seventeen) - 1) {}
        col7 = New String(BinaryResources.GetInt(EarthPressure.Seventeen) - 1) {}
        col8 = New String(BinaryResources.GetInt(EarthPressure.Seventeen) - 1) {}
        col2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57529)
        col4(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60663)
        col2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61022) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61474)
        col2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59250)
        col4(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60663)
        col2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61022) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61474)
        col2(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 57919)
        col4(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 60663)
        col2(BinaryResources.GetInt(EarthPressure.Sixteen)) = TextDecoder.Decode("", 61022) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61474)
        col2(BinaryResources.GetInt(EarthPressure.Seventeen)) = TextDecoder.Decode("", 57657)
        col4(BinaryResources.GetInt(EarthPressure.Seventeen)) = TextDecoder.Decode("", 61775)
        col2(BinaryResources.GetInt(EarthPressure.Eighteen)) = TextDecoder.Decode("", 58581)

        ' This concatenation fills one col4 slot. parts is reallocated before each reuse, so no
        ' slot value is carried over from the previous assembly.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61010)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextThirteen
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59348)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 61474)
        col4(BinaryResources.GetInt(EarthPressure.Eighteen)) = String.Concat(parts)

        ' This is the same slot layout used for the text at 73, but with a different leading
        ' piece. It becomes one entry of col6.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60064)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59401)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.CaptionText
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 60547)
        col6(BinaryResources.GetInt(1)) = String.Concat(parts)

        ' These assignments fill further col6 and col8 slots directly, without concatenation.
        col6(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61298)
        col8(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60663)
        col6(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61022) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61474)
        col6(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61074)
        col8(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60663)

        ' This assembly differs from the one at 139 only in its leading piece. It fills another
        ' col6 slot.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61022)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59401)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.CaptionText
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 60547)
        col6(BinaryResources.GetInt(EarthPressure.Fifteen)) = String.Concat(parts)

        col6(BinaryResources.GetInt(EarthPressure.Sixteen)) = TextDecoder.Decode("", 57657)
        col8(BinaryResources.GetInt(EarthPressure.Sixteen)) = TextDecoder.Decode("", 61775)

        ' The report entry shows result rounded to GetInt(2) digits before the NaN check below. A
        ' NaN therefore appears in the report as NaN, while the computation continues with the
        ' fallback value.
        report.Add_FractionGeneric(TextDecoder.Decode("", 60935),
                                   TextDecoder.Decode("", 62380),
                                   col1, col2, col3, col4, col5, col6, col7, col8,
                                   CStr(Net.Round(result, BinaryResources.GetInt(2))),
                                   TextDecoder.Decode("", 58709))
        ' Replacing NaN before scaling keeps the length multiplication from carrying NaN into the
        ' returned value. Infinities are not replaced.
        If Double.IsNaN(result) Then
            result = BinaryResources.GetDouble(9)
        End If

        ' Scales by a length built from the same two distances that define lineAngle, raised to
        ' the power GetDouble(Eleven) and then square-rooted. This multiplication assumes the NaN
        ' fallback above has already run.
        result *= Net.Sqrt(Net.Pow(BinaryResources.GetDouble(9) - offsetY, BinaryResources.GetDouble(EarthPressure.Eleven)) + Net.Pow(offsetX, BinaryResources.GetDouble(EarthPressure.Eleven)))
        ' Recomputes the same length expression solely for the report entry that follows. If the
        ' expression at 173 is changed and this one is not, the report will disagree with the
        ' returned value.
        lengthFactor = Net.Sqrt(Net.Pow(BinaryResources.GetDouble(9) - offsetY, BinaryResources.GetDouble(EarthPressure.Eleven)) + Net.Pow(offsetX, BinaryResources.GetDouble(EarthPressure.Eleven)))

        report.Add_ThreeParameterMergeExternalPower(GeometryHelpers.ConfigTextNine,
                                                    TextDecoder.Decode("", 63523),
                                                    TextDecoder.Decode("", 62034) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59309),
                                                    "",
                                                    TextDecoder.Decode("", 60663),
                                                    "",
                                                    "",
                                                    TextDecoder.Decode("", 63629),
                                                    "",
                                                    "",
                                                    "",
                                                    GeometryHelpers.ConfigTextSeven,
                                                    TextDecoder.Decode("", 60439),
                                                    TextDecoder.Decode("", 60663),
                                                    TextDecoder.Decode("", 57657),
                                                    TextDecoder.Decode("", 61775),
                                                    CStr(Net.Round(lengthFactor, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 62450))

        ' The projection uses the clamped, converted beta minus lineAngle. This is the same
        ' relative angle used in the coefficient formula.
        result *= Net.Cos(beta - lineAngle)

        ' This parts layout matches the one at 139, so the text in this multiplication entry
        ' matches the text in col6.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60064)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59401)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.CaptionText
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 60547)
        ' Reports the product after the length and cosine factors have both been applied, rounded
        ' to GetInt(2) digits.
        report.Add_ThreeParameterMultiply(TextDecoder.Decode("", 60935),
                                          TextDecoder.Decode("", 62728),
                                          TextDecoder.Decode("", 60935),
                                          TextDecoder.Decode("", 62380),
                                          GeometryHelpers.ConfigTextNine,
                                          TextDecoder.Decode("", 63523),
                                          String.Concat(parts),
                                          "",
                                          CStr(Net.Round(result, BinaryResources.GetInt(2))),
                                          "")

        ' When normalComponent is False, the result is divided by a cosine built from theta and
        ' delta, and the new value is reported. The division happens after every other factor, so
        ' this last report entry matches the returned value.
        If normalComponent = False Then
            result *= BinaryResources.GetDouble(9) / Net.Cos(-theta + delta)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60935),
                                            TextDecoder.Decode("", 61345),
                                            TextDecoder.Decode("", 60935),
                                            TextDecoder.Decode("", 62728),
                                            TextDecoder.Decode("", 60064) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61474),
                                            "",
                                            CStr(Net.Round(result, BinaryResources.GetInt(2))),
                                            TextDecoder.Decode("", 59953))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Computes the coefficient without a report. theta is formed from the BaseAngle constant minus
    ''' wallAngle, and two helper angles, angleT and angleW, are derived through
    ''' GeometryHelpers.ArcCos. These feed a sine-ratio term multiplied by an exponential in tan φ.
    ''' Unlike Lancellota_Kp, neither beta nor delta is clamped. The ByRef arguments are only read.
    ''' </summary>
    Public Function EurocodePassiveCoefficient(ByRef frictionAngle As Double, ByRef slopeAngle As Double, ByRef wallAngle As Double, ByRef wallFriction As Double, ByRef inRadians As Boolean, ByRef normalComponent As Boolean) As Double
        Dim result As Double
        Dim theta As Double
        Dim phi As Double = frictionAngle
        Dim beta As Double = slopeAngle
        Dim delta As Double = wallFriction

        ' theta is computed first from the raw wallAngle and overwritten in degree mode. In the
        ' degree branch, ToRadians is applied only to wallAngle; the BaseAngle constant is used as
        ' it stands in both branches.
        theta = BinaryResources.GetDouble(EarthPressure.BaseAngle) - wallAngle
        If inRadians = False Then
            phi = GeometryHelpers.ToRadians(frictionAngle)
            beta = GeometryHelpers.ToRadians(beta)
            delta = GeometryHelpers.ToRadians(delta)
            theta = BinaryResources.GetDouble(EarthPressure.BaseAngle) - GeometryHelpers.ToRadians(wallAngle)
        End If

        Dim factorT As Double = BinaryResources.GetDouble(EarthPressure.Seventeen)
        Dim angleT As Double
        Dim angleW As Double
        ' beta is not clamped here, so ratio leaves [-1, 1] whenever |sin β| exceeds sin φ. For
        ' example, φ = 30° and β = 40° give -0.643/0.5 ≈ -1.29. How ArcCos handles such a value is
        ' decided by GeometryHelpers. A φ of zero divides by zero.
        Dim ratio As Double = -Net.Sin(beta) / Net.Sin(phi)
        angleT = factorT * (GeometryHelpers.ArcCos(ratio) - phi - beta)
        Dim factorW As Double = BinaryResources.GetDouble(EarthPressure.Seventeen)
        ' ratio is reused for delta's value, overwriting the beta value, which has already been
        ' consumed by angleT. Without a clamp on delta, sin δ greater than sin φ also pushes this
        ' ratio above 1.
        ratio = Net.Sin(delta) / Net.Sin(phi)
        angleW = factorW * (GeometryHelpers.ArcCos(ratio) - phi - beta)

        ' With c = GetDouble(9) and k = GetDouble(Eleven), the result is (c + sin φ·sin(k·angleW +
        ' φ)) / (c − sin φ·sin(k·angleT + φ)) · exp(k·(angleT + β − angleW − θ)·tan φ). A
        ' denominator of zero yields an infinity.
        result = (BinaryResources.GetDouble(9) + Net.Sin(phi) * Net.Sin(BinaryResources.GetDouble(EarthPressure.Eleven) * angleW + phi)) / (BinaryResources.GetDouble(9) - Net.Sin(phi) * Net.Sin(BinaryResources.GetDouble(EarthPressure.Eleven) * angleT + phi)) * Net.Exp(BinaryResources.GetDouble(EarthPressure.Eleven) * (angleT + beta - angleW - theta) * Net.Tan(phi))

        ' When normalComponent is False, this divides by cos δ, using delta in radians after
        ' conversion.
        If normalComponent = False Then
            result *= BinaryResources.GetDouble(9) / Net.Cos(delta)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Identical to EurocodePassiveCoefficient except that angleW subtracts delta rather than beta
    ''' after the ArcCos. Results from the two functions coincide only when delta equals beta.
    ''' </summary>
    Public Function EurocodePassiveCoefficientAlternate(ByRef frictionAngle As Double, ByRef slopeAngle As Double, ByRef wallAngle As Double, ByRef wallFriction As Double, ByRef inRadians As Boolean, ByRef normalComponent As Boolean) As Double
        Dim result As Double
        Dim theta As Double
        Dim phi As Double = frictionAngle
        Dim beta As Double = slopeAngle
        Dim delta As Double = wallFriction

        theta = BinaryResources.GetDouble(EarthPressure.BaseAngle) - wallAngle
        If inRadians = False Then
            phi = GeometryHelpers.ToRadians(frictionAngle)
            beta = GeometryHelpers.ToRadians(beta)
            delta = GeometryHelpers.ToRadians(delta)
            theta = BinaryResources.GetDouble(EarthPressure.BaseAngle) - GeometryHelpers.ToRadians(wallAngle)
        End If

        Dim factorT As Double = BinaryResources.GetDouble(EarthPressure.Seventeen)
        Dim angleT As Double
        Dim angleW As Double
        Dim ratio As Double = -Net.Sin(beta) / Net.Sin(phi)
        angleT = factorT * (GeometryHelpers.ArcCos(ratio) - phi - beta)
        Dim factorW As Double = BinaryResources.GetDouble(EarthPressure.Seventeen)
        ratio = Net.Sin(delta) / Net.Sin(phi)
        ' This line is the only difference from the other two Eurocode-named functions.
        angleW = factorW * (GeometryHelpers.ArcCos(ratio) - phi - delta)

        result = (BinaryResources.GetDouble(9) + Net.Sin(phi) * Net.Sin(BinaryResources.GetDouble(EarthPressure.Eleven) * angleW + phi)) / (BinaryResources.GetDouble(9) - Net.Sin(phi) * Net.Sin(BinaryResources.GetDouble(EarthPressure.Eleven) * angleT + phi)) * Net.Exp(BinaryResources.GetDouble(EarthPressure.Eleven) * (angleT + beta - angleW - theta) * Net.Tan(phi))

        If normalComponent = False Then
            result *= BinaryResources.GetDouble(9) / Net.Cos(delta)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Runs the same computation as EurocodePassiveCoefficient, with angleW subtracting beta, and
    ''' records each intermediate value on report. Its returned value should therefore match that
    ''' function's for the same inputs.
    ''' </summary>
    Public Function EurocodePassiveCoefficientWithReport(ByRef frictionAngle As Double, ByRef slopeAngle As Double, ByRef wallAngle As Double, ByRef wallFriction As Double, ByRef inRadians As Boolean, ByRef normalComponent As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Double
        Dim result As Double
        Dim theta As Double
        Dim phi As Double = frictionAngle
        Dim beta As Double = slopeAngle
        Dim delta As Double = wallFriction
        Dim parts As String()

        theta = BinaryResources.GetDouble(EarthPressure.BaseAngle) - wallAngle
        If inRadians = False Then
            phi = GeometryHelpers.ToRadians(frictionAngle)
            beta = GeometryHelpers.ToRadians(beta)
            delta = GeometryHelpers.ToRadians(delta)
            theta = BinaryResources.GetDouble(EarthPressure.BaseAngle) - GeometryHelpers.ToRadians(wallAngle)
        End If

        Dim factorT As Double = BinaryResources.GetDouble(EarthPressure.Seventeen)
        Dim angleT As Double
        Dim angleW As Double
        Dim ratio As Double = -Net.Sin(beta) / Net.Sin(phi)
        angleT = factorT * (GeometryHelpers.ArcCos(ratio) - phi - beta)
        Dim factorW As Double = BinaryResources.GetDouble(EarthPressure.Seventeen)
        ratio = Net.Sin(delta) / Net.Sin(phi)
        angleW = factorW * (GeometryHelpers.ArcCos(ratio) - phi - beta)

        ' The report starts with a plain text entry, followed by the two ratios, the two helper
        ' angles, the exponent sum and the result, in calculation order.
        report.Add_SimpleText(TextDecoder.Decode("", 59094))

        ' The ratio is recomputed here rather than taken from the variable, because by this point
        ' ratio already holds the delta value assigned at 317.
        report.Add_TwoParameterFraction(TextDecoder.Decode("", 57831),
                                        TextDecoder.Decode("", 58390),
                                        TextDecoder.Decode("", 60659) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59042),
                                        "",
                                        TextDecoder.Decode("", 62803) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59042),
                                        "",
                                        CStr(Net.Round(-Net.Sin(beta) / Net.Sin(phi), BinaryResources.GetInt(2))),
                                        TextDecoder.Decode("", 62800))

        report.Add_TwoParameterFraction(TextDecoder.Decode("", 57831),
                                        TextDecoder.Decode("", 57987),
                                        TextDecoder.Decode("", 62803) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59042),
                                        "",
                                        TextDecoder.Decode("", 62803) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59042),
                                        "",
                                        CStr(Net.Round(Net.Sin(delta) / Net.Sin(phi), BinaryResources.GetInt(2))),
                                        TextDecoder.Decode("", 62800))

        ' This entry shows angleT, and the next shows angleW. Both are rounded to GetInt(2) digits
        ' for display only; the unrounded values feed the formula.
        report.Add_ThreeParameterMerge(TextDecoder.Decode("", 63557),
                                       TextDecoder.Decode("", 62621),
                                       TextDecoder.Decode("", 62885),
                                       TextDecoder.Decode("", 58390),
                                       "",
                                       "",
                                       "",
                                       TextDecoder.Decode("", 61182) & GeometryHelpers.ConfigTextTwo,
                                       "",
                                       "",
                                       "",
                                       TextDecoder.Decode("", 61182) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59042),
                                       "",
                                       "",
                                       "",
                                       CStr(Net.Round(angleT, BinaryResources.GetInt(2))),
                                       TextDecoder.Decode("", 62800))

        report.Add_ThreeParameterMerge(TextDecoder.Decode("", 63557),
                                       TextDecoder.Decode("", 59122),
                                       TextDecoder.Decode("", 62885),
                                       TextDecoder.Decode("", 57987),
                                       "",
                                       "",
                                       "",
                                       GeometryHelpers.ConfigTextTwo,
                                       "",
                                       "",
                                       "",
                                       TextDecoder.Decode("", 61182) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59042),
                                       "",
                                       "",
                                       "",
                                       CStr(Net.Round(angleW, BinaryResources.GetInt(2))),
                                       TextDecoder.Decode("", 62800))

        ' Four rounded Doubles are passed in, but the sum is rounded from the unrounded angles, so
        ' the displayed terms need not add up to the displayed total. For example, 0.124 + 0.124
        ' display as 0.12 and 0.12, while their sum displays as 0.25.
        report.Add_FourParameterAdd(TextDecoder.Decode("", 63557),
                                    TextDecoder.Decode("", 58390),
                                    TextDecoder.Decode("", 63557),
                                    TextDecoder.Decode("", 62621),
                                    "",
                                    TextDecoder.Decode("", 59081),
                                    GeometryHelpers.CaptionText,
                                    "",
                                    "",
                                    TextDecoder.Decode("", 61182),
                                    TextDecoder.Decode("", 63557),
                                    TextDecoder.Decode("", 59122),
                                    "",
                                    TextDecoder.Decode("", 61182),
                                    GeometryHelpers.ConfigTextThirteen,
                                    "",
                                    "",
                                    Net.Round(angleT, BinaryResources.GetInt(2)),
                                    Net.Round(beta, BinaryResources.GetInt(2)),
                                    Net.Round(angleW, BinaryResources.GetInt(2)),
                                    Net.Round(theta, BinaryResources.GetInt(2)),
                                    CStr(Net.Round(angleT + beta - angleW - theta, BinaryResources.GetInt(2))),
                                    TextDecoder.Decode("", 61888))

        ' This is the same expression as at 253. Keep the two in step, or this function will
        ' report and return a different coefficient from EurocodePassiveCoefficient.
        result = (BinaryResources.GetDouble(9) + Net.Sin(phi) * Net.Sin(BinaryResources.GetDouble(EarthPressure.Eleven) * angleW + phi)) / (BinaryResources.GetDouble(9) - Net.Sin(phi) * Net.Sin(BinaryResources.GetDouble(EarthPressure.Eleven) * angleT + phi)) * Net.Exp(BinaryResources.GetDouble(EarthPressure.Eleven) * (angleT + beta - angleW - theta) * Net.Tan(phi))

        ' Builds the numerator text of the displayed fraction. The slot indices, not the line
        ' order, set the sequence of the pieces.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58248)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59095)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 59042)
        Dim numeratorText As String = String.Concat(parts)

        ' Builds the denominator text with the same slot layout as the numerator.
        parts = New String(BinaryResources.GetInt(EarthPressure.Sixteen) - 1) {}
        parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58291)
        parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
        parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59036)
        parts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
        parts(BinaryResources.GetInt(EarthPressure.Fifteen)) = TextDecoder.Decode("", 59042)
        Dim denominatorText As String = String.Concat(parts)

        ' Reports the coefficient before any normal-component division. When normalComponent is
        ' True, this entry is the final reported value.
        report.Add_ParenthesesTwoParameterFractionMergeOneParameterPower(TextDecoder.Decode("", 63141),
                                                                         TextDecoder.Decode("", 61088),
                                                                         numeratorText,
                                                                         "",
                                                                         "",
                                                                         denominatorText,
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         TextDecoder.Decode("", 63161),
                                                                         "",
                                                                         TextDecoder.Decode("", 61539) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59042),
                                                                         CStr(Net.Round(result, BinaryResources.GetInt(2))),
                                                                         TextDecoder.Decode("", 60894))

        ' When normalComponent is False, this divides by cos δ, as the unreported functions do,
        ' and adds a second entry with the divided value.
        If normalComponent = False Then
            result *= BinaryResources.GetDouble(9) / Net.Cos(delta)
            report.Add_FractionSimple(TextDecoder.Decode("", 59763),
                                      TextDecoder.Decode("", 58837),
                                      "",
                                      TextDecoder.Decode("", 59763),
                                      TextDecoder.Decode("", 62988),
                                      "",
                                      "",
                                      TextDecoder.Decode("", 58462) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59042),
                                      "",
                                      "",
                                      "",
                                      CStr(Net.Round(result, BinaryResources.GetInt(2))),
                                      TextDecoder.Decode("", 57540))
        End If

        Return result
    End Function
End Module
