' Computes a single Double load value from the inputs a through h and writes each intermediate
' step to pdfreport as text, equality, sum and fraction entries, using datmuihou.Grade and
' datmuihou.Panel as trailing arguments on some of them. Control moves by labelled sections chosen
' through GoTo: j can jump straight to section 0, 1 or 2, otherwise f and i pick section 3, 1 or
' 0. Each section then reaches the common tail labelled x, which adds a second contribution based
' on a and f. Locals are shared across sections, so values set in section 3 (ratio, radiusNear,
' depthSum, radiusFar) are reused by the tail.
Partial Module SoilSpringSetup
    Public Function SH_LineLoad(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Double, ByVal f As Boolean,
                 ByRef g As Double, ByVal h As Double, ByRef i As Boolean, ByRef j As Integer, ByRef pdfreport As FormulaFormatting.FractionBuilder, ByRef datmuihou As ProjectInfoHelper.ProjectInfo2) As Double
        Dim result As Double, ratio As Double, radiusNear As Double, radiusFar As Double, depthSum As Double
        Dim radiusTerm As Double, termP As Double, termQ As Double, depthRatio As Double
        Dim termP2 As Double, termP3 As Double, termQ1 As Double, termQ2 As Double, termQ3 As Double
        Dim numText() As String, numSub() As String, numSup() As String, numExtra() As String
        Dim denText() As String, denSub() As String, denSup() As String, denExtra() As String

        ' j works as a resume selector. Only when j exceeds GetInt(1) is j minus GetInt(0) matched
        ' against cases 0 to 2. If no case matches, execution falls through to the f and i tests
        ' below as if j had not been set.
        If j > BinaryResources.GetInt(1) Then
            Select Case j - BinaryResources.GetInt(0)
                Case 0
                    GoTo reinforcementConcreteBeamDeflectionCalculation0
                Case 1
                    GoTo reinforcementConcreteBeamDeflectionCalculation1
                Case 2
                    GoTo reinforcementConcreteBeamDeflectionCalculation2
            End Select
        End If
        ' The f test comes before the i test, so a false f always leads to section 3 and i is read
        ' only when f is true. With f true and i false, control falls into section 0.
        If Not f Then
            GoTo reinforcementConcreteBeamDeflectionCalculation3
        End If
        If i Then
            GoTo reinforcementConcreteBeamDeflectionCalculation1
        End If

' Section 0 needs only b, d and e. It raises the combined e and d powers to the GetDouble(11)
' exponent and scales b by e and d over that term. It is reached when f is true and i is false, or
' through j.
reinforcementConcreteBeamDeflectionCalculation0:
        radiusTerm = Math.Pow(Math.Pow(e, BinaryResources.GetDouble(11)) + Math.Pow(d, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11))
        result = BinaryResources.GetDouble(11) * b * Math.Pow(e, BinaryResources.GetDouble(11)) * d / (BinaryResources.GetDouble(10) * radiusTerm)
        ' The report steps are emitted in order: a heading, then the radiusTerm expression with
        ' its rounded value, then the result fraction. Moving these calls changes the order of
        ' entries in the report.
        pdfreport.Add_SimpleText(TextDecoder.Decode("", 63297))
        pdfreport.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 61050), "", TextDecoder.Decode("", 60955) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 62231), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61058), TextDecoder.Decode("", 60312), "", TextDecoder.Decode("", 63469), "", TextDecoder.Decode("", 60312), "", CStr(Math.Round(radiusTerm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58956))
        ' ReDim without Preserve builds new arrays, so any entries from an earlier section are
        ' gone. The four num arrays and the four den arrays are parallel, and one index across a
        ' set describes one piece of the numerator or denominator. Each index used below must stay
        ' under the GetInt size given here, or an IndexOutOfRangeException is thrown.
        ReDim numText(BinaryResources.GetInt(2) - 1)
        ReDim numSub(BinaryResources.GetInt(2) - 1)
        ReDim numSup(BinaryResources.GetInt(2) - 1)
        ReDim numExtra(BinaryResources.GetInt(2) - 1)
        ReDim denText(BinaryResources.GetInt(3) - 1)
        ReDim denSub(BinaryResources.GetInt(3) - 1)
        ReDim denSup(BinaryResources.GetInt(3) - 1)
        ReDim denExtra(BinaryResources.GetInt(3) - 1)
        ' numExtra and denExtra are never filled, so their slots stay Nothing when passed to
        ' Add_FractionGeneric. Only the Text, Sub and Sup slots carry content.
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62823)
        numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61058)
        numText(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextEleven
        numSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61271)
        numSup(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60312)
        numText(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextEleven
        numSub(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61058)
        numSup(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(1)) = GeometryHelpers.SecondaryLabel
        denText(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextEleven
        denSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57816)
        denSup(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61271)
        ' Result lines round to GetInt(2) decimals and pass datmuihou.Grade as the last argument.
        ' Intermediate terms elsewhere pass a decoded string in that slot instead.
        pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 59597), TextDecoder.Decode("", 60515), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(result, BinaryResources.GetInt(2))), datmuihou.Grade)
        ' This skips sections 1 through 3, so section 0's result goes to the tail unchanged before
        ' the f-dependent addition.
        GoTo reinforcementConcreteBeamDeflectionCalculationx

' Section 1 normalises e and d by h. It then picks between a closed-form expression and a call to
' SH_LineLoad_ChinaDB33_T1008_2014, depending on the size of the e/h ratio.
reinforcementConcreteBeamDeflectionCalculation1:
        ' h is passed ByVal, so this replacement stays local. A non-positive or too-small h
        ' becomes GetDouble(9) before any division by h, and that replaced h is also the value
        ' handed to SH_LineLoad_ChinaDB33_T1008_2014. For example, h = -2 is replaced, so both
        ' ratios below divide by GetDouble(9).
        If h <= BinaryResources.GetDouble(8) Then
            h = BinaryResources.GetDouble(9)
        End If
        pdfreport.Add_SimpleText(TextDecoder.Decode("", 62802))
        ' The absolute value removes the sign of e before the Max floor. For example, e = -3 and h
        ' = 2 give 1.5, and that is kept only if it is not below GetDouble(8). The report shows
        ' the rounded absolute e and h as the fraction operands.
        ratio = Math.Max(Math.Abs(e / h), BinaryResources.GetDouble(8))
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59708), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), "", TextDecoder.Decode("", 63645), TextDecoder.Decode("", 57997), "", CStr(Math.Round(ratio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62267), Math.Abs(Math.Round(e, BinaryResources.GetInt(2))), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Abs(Math.Round(h, BinaryResources.GetInt(2))))
        ' Unlike ratio, depthRatio takes no absolute value, so a negative d/h is lifted to the
        ' GetDouble(8) floor by Max.
        depthRatio = Math.Max(d / h, BinaryResources.GetDouble(8))
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60154), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61058), "", TextDecoder.Decode("", 63645), TextDecoder.Decode("", 57997), "", CStr(Math.Round(depthRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62267), Math.Abs(Math.Round(d, BinaryResources.GetInt(2))), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Abs(Math.Round(h, BinaryResources.GetInt(2))))
        ' The branch uses the floored ratio, not e/h itself. Ratios at or below GetDouble(22) use
        ' the closed form and return to the tail. Larger ratios fall through to the external
        ' routine.
        If ratio <= BinaryResources.GetDouble(22) Then
            pdfreport.Add_SimpleText(TextDecoder.Decode("", 62672))
            ' This closed form depends only on b, h and depthRatio. e enters solely through the
            ' branch choice above.
            result = BinaryResources.GetDouble(82) * b / h * depthRatio / Math.Pow(BinaryResources.GetDouble(460) + Math.Pow(depthRatio, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(43))
            ' The numerator and denominator arrays here are sized by GetInt(3) and GetInt(15). The
            ' slots filled below must stay within those sizes.
            ReDim numText(BinaryResources.GetInt(3) - 1)
            ReDim numSub(BinaryResources.GetInt(3) - 1)
            ReDim numSup(BinaryResources.GetInt(3) - 1)
            ReDim numExtra(BinaryResources.GetInt(3) - 1)
            ReDim denText(BinaryResources.GetInt(15) - 1)
            ReDim denSub(BinaryResources.GetInt(15) - 1)
            ReDim denSup(BinaryResources.GetInt(15) - 1)
            ReDim denExtra(BinaryResources.GetInt(15) - 1)
            numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62823)
            numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61058)
            numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59221)
            denText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63645)
            denSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57997)
            denText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60768)
            denText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59221)
            denSup(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
            denText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63469)
            denSup(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58588)
            pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 59597), TextDecoder.Decode("", 60515), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(result, BinaryResources.GetInt(2))), datmuihou.Grade)
            GoTo reinforcementConcreteBeamDeflectionCalculationx
        End If
        ' The external routine receives b, c, d, e, f, g, the clamped h and GetDouble(11) as its
        ' last argument. Its return value becomes result directly, and this method only reports
        ' it.
        result = SH_LineLoad_ChinaDB33_T1008_2014(b, c, d, e, f, g, h, BinaryResources.GetDouble(11))
        ' The fraction built next is a display of the formula used by the external routine. It
        ' does not feed back into result.
        pdfreport.Add_SimpleText(TextDecoder.Decode("", 58732))
        ReDim numText(BinaryResources.GetInt(2) - 1)
        ReDim numSub(BinaryResources.GetInt(2) - 1)
        ReDim numSup(BinaryResources.GetInt(2) - 1)
        ReDim numExtra(BinaryResources.GetInt(2) - 1)
        ReDim denText(BinaryResources.GetInt(15) - 1)
        ReDim denSub(BinaryResources.GetInt(15) - 1)
        ReDim denSup(BinaryResources.GetInt(15) - 1)
        ReDim denExtra(BinaryResources.GetInt(15) - 1)
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61751)
        numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61058)
        numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59221)
        numSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59155)
        numText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59221)
        numSub(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57745)
        numSup(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(1)) = GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58475)
        denSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57997)
        denText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60895)
        denSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59155)
        denSup(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61476)
        denSub(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57745)
        denSup(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63469)
        denSup(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60312)
        ' As in section 0, the rounded result is shown with datmuihou.Grade, and then control
        ' jumps to the tail.
        pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 59597), TextDecoder.Decode("", 60515), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(result, BinaryResources.GetInt(2))), datmuihou.Grade)
        GoTo reinforcementConcreteBeamDeflectionCalculationx

' Section 2 is reached only through j. It fills the display arrays but issues no report call and
' assigns nothing to result. The tail therefore starts from result's default value of zero.
reinforcementConcreteBeamDeflectionCalculation2:
        ' These arrays are rebuilt with the same GetInt(2) and GetInt(15) sizes as the fallback
        ' formula in section 1.
        ReDim numText(BinaryResources.GetInt(2) - 1)
        ReDim numSub(BinaryResources.GetInt(2) - 1)
        ReDim numSup(BinaryResources.GetInt(2) - 1)
        ReDim numExtra(BinaryResources.GetInt(2) - 1)
        ReDim denText(BinaryResources.GetInt(15) - 1)
        ReDim denSub(BinaryResources.GetInt(15) - 1)
        ReDim denSup(BinaryResources.GetInt(15) - 1)
        ReDim denExtra(BinaryResources.GetInt(15) - 1)
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57577)
        numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61058)
        numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59221)
        numText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58026)
        numSup(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63645)
        denSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57997)
        denText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58553)
        denSup(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61476)
        denSup(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
        denText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63469)
        denSup(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60312)
        ' radiusFar is still at its default here. With f false, the tail therefore re-derives the
        ' geometry when radiusFar equals GetDouble(8).
        GoTo reinforcementConcreteBeamDeflectionCalculationx

' Section 3 runs when f is false and j did not redirect. It builds two radii from e, d and g, sums
' three P terms and three Q terms, weights them by ratio, and scales the total by b. Unlike the
' other sections, it falls straight into the tail without a GoTo.
reinforcementConcreteBeamDeflectionCalculation3:
        pdfreport.Add_SimpleText(TextDecoder.Decode("", 60130))
        ' ratio comes from c alone and is a divisor in both weightings below. This is Double
        ' division, so c of zero gives an infinite or NaN ratio instead of an exception, and the
        ' NaN carries into result.
        ratio = (BinaryResources.GetDouble(9) - c) / c
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59708), "", TextDecoder.Decode("", 61209), "", "", TextDecoder.Decode("", 61422), "", "", CStr(Math.Round(ratio, BinaryResources.GetInt(15))), "", BinaryResources.GetDouble(9) - c, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), c)
        ' radiusNear combines e with d, and radiusFar below combines e with g + depthSum. The two
        ' use the same exponent pattern, so their reported values can be compared directly.
        radiusNear = Math.Sqrt(Math.Pow(e, BinaryResources.GetDouble(11)) + Math.Pow(d, BinaryResources.GetDouble(11)))
        pdfreport.Add_ThreeParameterMerge(TextDecoder.Decode("", 57816), TextDecoder.Decode("", 62616), TextDecoder.Decode("", 60955) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 62231), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61058), TextDecoder.Decode("", 60312), "", TextDecoder.Decode("", 63469), "", TextDecoder.Decode("", 58042), "", CStr(Math.Round(radiusNear, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62267))
        ' g is reported on its own before it is used, with datmuihou.Panel as the trailing
        ' argument, as is the sum on the next report line.
        pdfreport.Add_SimpleEqual(TextDecoder.Decode("", 59300), "", CStr(Math.Round(g, BinaryResources.GetInt(2))), datmuihou.Panel)
        ' For example, d = 3 and g = 1 give depthSum = 4. Then g + depthSum = 5, depthSum - g = 2
        ' (that is, d - g) and depthSum + g = 5 (that is, d + 2g), which are the offsets used by
        ' the radii and terms below.
        depthSum = d + g
        pdfreport.Add_TwoParameterAdd(TextDecoder.Decode("", 61058), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61058), TextDecoder.Decode("", 59300), "", CStr(Math.Round(depthSum, BinaryResources.GetInt(2))), datmuihou.Panel)
        radiusFar = Math.Sqrt(Math.Pow(e, BinaryResources.GetDouble(11)) + Math.Pow(g + depthSum, BinaryResources.GetDouble(11)))
        pdfreport.Add_ThreeParameterMerge(TextDecoder.Decode("", 57816), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 60955) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 62231), "", TextDecoder.Decode("", 60845), "", TextDecoder.Decode("", 60312), "", TextDecoder.Decode("", 63469), "", TextDecoder.Decode("", 58042), "", CStr(Math.Round(radiusFar, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62267))
        ' termP is computed in one expression as the sum of three parts. The next lines report
        ' each part separately: the radiusNear part inline, then termP2 and termP3. Any edit to a
        ' part here must also be made in its reported copy, or the report will no longer add up to
        ' termP.
        termP = (depthSum - g) * Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusNear, BinaryResources.GetDouble(15)) + ((depthSum + g) * (Math.Pow(e, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(11) * Math.Pow(g, BinaryResources.GetDouble(11))) - BinaryResources.GetDouble(11) * g * Math.Pow(e, BinaryResources.GetDouble(11))) / Math.Pow(radiusFar, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(93) * g * depthSum * (g + depthSum) * Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusFar, BinaryResources.GetDouble(92))
        ' Only the first part is shown through Add_FractionTwoByOne, with its value rounded to
        ' GetInt(15) decimals like the other intermediate terms.
        pdfreport.Add_FractionTwoByOne(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 58592), TextDecoder.Decode("", 59029), "", "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 57816), TextDecoder.Decode("", 62616), TextDecoder.Decode("", 61271), CStr(Math.Round((depthSum - g) * Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusNear, BinaryResources.GetDouble(15)), BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        ' These arrays are sized GetInt(16) for the numerator and GetInt(0) for the denominator,
        ' the layout for showing the second P part as one fraction.
        ReDim numText(BinaryResources.GetInt(16) - 1)
        ReDim numSub(BinaryResources.GetInt(16) - 1)
        ReDim numSup(BinaryResources.GetInt(16) - 1)
        ReDim numExtra(BinaryResources.GetInt(16) - 1)
        ReDim denText(BinaryResources.GetInt(0) - 1)
        ReDim denSub(BinaryResources.GetInt(0) - 1)
        ReDim denSup(BinaryResources.GetInt(0) - 1)
        ReDim denExtra(BinaryResources.GetInt(0) - 1)
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62053)
        numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60955) & GeometryHelpers.ConfigTextEleven
        numSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61271)
        numSup(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60312)
        numText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57850)
        numSup(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
        numText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextEleven
        numSub(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61271)
        numSup(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60312)
        numText(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63469)
        denText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57816)
        denSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60312)
        denSup(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61271)
        ' termP2 and termP3 repeat the second and third parts of termP for display only. They are
        ' not added into result.
        termP2 = ((depthSum + g) * (Math.Pow(e, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(11) * Math.Pow(g, BinaryResources.GetDouble(11))) - BinaryResources.GetDouble(11) * g * Math.Pow(e, BinaryResources.GetDouble(11))) / Math.Pow(radiusFar, BinaryResources.GetDouble(15))
        pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 63197), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(termP2, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        termP3 = BinaryResources.GetDouble(93) * g * depthSum * (g + depthSum) * Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusFar, BinaryResources.GetDouble(92))
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 63522), TextDecoder.Decode("", 57771) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 57816), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 61271), CStr(Math.Round(termP3, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        ' The weighting (ratio + GetDouble(9)) / (GetDouble(11) * ratio) is applied after the
        ' three parts are reported. The reported parts are therefore unweighted, and the next
        ' fraction shows the weighted total.
        termP = termP * (ratio + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * ratio)
        ReDim numText(BinaryResources.GetInt(16) - 1)
        ReDim numSub(BinaryResources.GetInt(16) - 1)
        ReDim numSup(BinaryResources.GetInt(16) - 1)
        ReDim numExtra(BinaryResources.GetInt(16) - 1)
        ReDim denText(BinaryResources.GetInt(0) - 1)
        ReDim denSub(BinaryResources.GetInt(0) - 1)
        ReDim denSup(BinaryResources.GetInt(0) - 1)
        ReDim denExtra(BinaryResources.GetInt(0) - 1)
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60620)
        numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58592)
        numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62903)
        numSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63197)
        numText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62903)
        numSub(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63522)
        numText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63469)
        numText(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62895)
        denText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62747)
        pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 62616), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(termP, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        ' termQ has its weighting, with (ratio - GetDouble(9)) over GetDouble(15) times ratio,
        ' applied in the same statement. termQ1, termQ2 and termQ3 below recompute its three
        ' unweighted parts for the report.
        termQ = (-(depthSum - g) / Math.Pow(radiusNear, BinaryResources.GetDouble(11)) + (depthSum + BinaryResources.GetDouble(43) * g) / Math.Pow(radiusFar, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(15) * depthSum * Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusFar, BinaryResources.GetDouble(15))) * (ratio - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * ratio)
        ' The leading minus applies to (depthSum - g) before the division, so this part is
        ' negative whenever d exceeds g and radiusNear is nonzero.
        termQ1 = -(depthSum - g) / Math.Pow(radiusNear, BinaryResources.GetDouble(11))
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 57770), TextDecoder.Decode("", 61920), TextDecoder.Decode("", 57816), "", TextDecoder.Decode("", 57816), TextDecoder.Decode("", 62616), TextDecoder.Decode("", 60312), CStr(Math.Round(termQ1, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        termQ2 = (depthSum + BinaryResources.GetDouble(43) * g) / Math.Pow(radiusFar, BinaryResources.GetDouble(11))
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 61012), TextDecoder.Decode("", 59571), TextDecoder.Decode("", 57816), "", TextDecoder.Decode("", 57816), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 60312), CStr(Math.Round(termQ2, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        termQ3 = BinaryResources.GetDouble(15) * depthSum * Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusFar, BinaryResources.GetDouble(15))
        pdfreport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 60297), TextDecoder.Decode("", 63066) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 57816), TextDecoder.Decode("", 60312), TextDecoder.Decode("", 61271), CStr(Math.Round(termQ3, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        ReDim numText(BinaryResources.GetInt(16) - 1)
        ReDim numSub(BinaryResources.GetInt(16) - 1)
        ReDim numSup(BinaryResources.GetInt(16) - 1)
        ReDim numExtra(BinaryResources.GetInt(16) - 1)
        ReDim denText(BinaryResources.GetInt(0) - 1)
        ReDim denSub(BinaryResources.GetInt(0) - 1)
        ReDim denSup(BinaryResources.GetInt(0) - 1)
        ReDim denExtra(BinaryResources.GetInt(0) - 1)
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60620)
        numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57770)
        numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62903)
        numSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61012)
        numText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62903)
        numSub(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60297)
        numText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58008)
        denText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63592)
        pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 57736), TextDecoder.Decode("", 60312), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(termQ, BinaryResources.GetInt(15))), TextDecoder.Decode("", 62267))
        ' Section 3's result is b over GetDouble(10) times the weighted P and Q totals. The tail
        ' then adds to this value and does not replace it.
        result = b / BinaryResources.GetDouble(10) * (termP + termQ)
        ' ReDim discards arrays, so only the second group of sizes below (GetInt(15) for the
        ' numerator, GetInt(0) for the denominator) applies to the final fraction.
        ReDim numText(BinaryResources.GetInt(0) - 1)
        ReDim numSub(BinaryResources.GetInt(0) - 1)
        ReDim numSup(BinaryResources.GetInt(0) - 1)
        ReDim numExtra(BinaryResources.GetInt(0) - 1)
        ReDim denText(BinaryResources.GetInt(15) - 1)
        ReDim denSub(BinaryResources.GetInt(15) - 1)
        ReDim denSup(BinaryResources.GetInt(15) - 1)
        ReDim denExtra(BinaryResources.GetInt(15) - 1)
        ReDim numText(BinaryResources.GetInt(15) - 1)
        ReDim numSub(BinaryResources.GetInt(15) - 1)
        ReDim numSup(BinaryResources.GetInt(15) - 1)
        ReDim numExtra(BinaryResources.GetInt(15) - 1)
        ReDim denText(BinaryResources.GetInt(0) - 1)
        ReDim denSub(BinaryResources.GetInt(0) - 1)
        ReDim denSup(BinaryResources.GetInt(0) - 1)
        ReDim denExtra(BinaryResources.GetInt(0) - 1)
        numText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57363)
        numSub(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61058)
        denText(BinaryResources.GetInt(1)) = GeometryHelpers.SecondaryLabel
        numText(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60620)
        numSub(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62616)
        numText(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62903)
        numSub(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60312)
        numText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63469)
        ' The final line of section 3 shows the result with datmuihou.Grade. Its label joins a
        ' decoded string with GeometryHelpers.ConfigTextFour, while the other result lines use a
        ' plain decoded label.
        pdfreport.Add_FractionGeneric(TextDecoder.Decode("", 60642) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60515), numExtra, numText, numSub, numSup, denExtra, denText, denSub, denSup, CStr(Math.Round(result, BinaryResources.GetInt(2))), datmuihou.Grade)

' The common tail runs after every section. It adds a contribution proportional to a to result and
' never replaces it. With f true it uses an e and d form. With f false it uses the radiusNear and
' radiusFar geometry.
reinforcementConcreteBeamDeflectionCalculationx:
        If f Then
            ' radiusTerm is recomputed from e and d even when section 0 has already set it, so
            ' this branch does not depend on which section ran.
            radiusTerm = Math.Pow(Math.Pow(e, BinaryResources.GetDouble(11)) + Math.Pow(d, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11))
            result += BinaryResources.GetDouble(11) * a * Math.Pow(e, BinaryResources.GetDouble(43)) / (BinaryResources.GetDouble(10) * radiusTerm)
        Else
            ' radiusFar keeps its Double default unless section 3 ran. When it still equals
            ' GetDouble(8), the geometry is rebuilt here without report entries. This lets a j
            ' jump to sections 0 to 2 with f false still find ratio, the radii and depthSum.
            If radiusFar = BinaryResources.GetDouble(8) Then
                ratio = (BinaryResources.GetDouble(9) - c) / c
                radiusNear = Math.Sqrt(Math.Pow(e, BinaryResources.GetDouble(11)) + Math.Pow(d, BinaryResources.GetDouble(11)))
                depthSum = d + g
                radiusFar = Math.Sqrt(Math.Pow(e, BinaryResources.GetDouble(11)) + Math.Pow(g + depthSum, BinaryResources.GetDouble(11)))
            End If
            ' The a contribution is added only for a positive radiusFar. Otherwise result leaves
            ' the tail unchanged.
            If radiusFar > BinaryResources.GetDouble(8) Then
                ' This overwrites section 3's termP with a second set of three parts. These parts
                ' have the same denominators but different numerators, with no (depthSum - g) or
                ' (depthSum + g) factors, and they get the same ratio weighting on the next line.
                termP = Math.Pow(e, BinaryResources.GetDouble(11)) / Math.Pow(radiusNear, BinaryResources.GetDouble(15)) + (Math.Pow(e, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(93) * g * depthSum + BinaryResources.GetDouble(92) * Math.Pow(g, BinaryResources.GetDouble(11))) / Math.Pow(radiusFar, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(93) * g * depthSum * Math.Pow(g + depthSum, BinaryResources.GetDouble(11)) / Math.Pow(radiusFar, BinaryResources.GetDouble(92))
                termP = termP * (ratio + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * ratio)
                ' termQ is also replaced, using reciprocals of the two radii and a depthSum * (g +
                ' depthSum) correction, with the same ratio weighting as in section 3.
                termQ = (BinaryResources.GetDouble(9) / Math.Pow(radiusNear, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(43) / Math.Pow(radiusFar, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(15) * depthSum * (g + depthSum) / Math.Pow(radiusFar, BinaryResources.GetDouble(15))) * (ratio - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * ratio)
                ' This contribution is scaled by both a and e, so an e of zero adds nothing, just
                ' as a zero a does.
                result += a * e / BinaryResources.GetDouble(10) * (termP + termQ)
            End If
        End If
        ' Nothing from this tail is written to pdfreport, so the returned value can be larger than
        ' the last result shown in the report.
        Return result
    End Function
End Module
