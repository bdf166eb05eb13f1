' Computes passive earth pressure coefficients (Kp) by several methods, each taking friction
' angle, wall friction, wall or slope inclination and unit flags, and sharing only the numeric
' constants read from BinaryResources. Coulomb_Kp_DAS evaluates a Coulomb-type closed form that
' includes a seismic inclination angle built from seismicH and seismicV. Coulomb_Kp_DAS3 repeats
' that arithmetic step by step while sending each intermediate value and its label to a
' FractionBuilder for a formatted report. Kp_CaquotKerisel, also reached through Caquot_Kp, starts
' from Coulomb_Kp and scales it by a fitted polynomial or replaces it with a table lookup, then
' applies the slope factor from Caquot_KpCorrectForBetaSurface. Lancellota_Kp combines an
' exponential factor with seismic scaling.
Partial Module EarthPressure

    Public Function Coulomb_Kp_DAS(ByRef phiValue As Double, ByRef deltaValue As Double, ByRef wallValue As Double, ByRef slopeValue As Double, ByRef inRadians As Boolean, ByRef applyCos As Boolean, ByRef seismicH As Double, ByRef seismicV As Double) As Double
        Dim kp, wallAngle As Double 'Kp value
        Dim Delta As Double
        Dim fi As Double
        Dim alfa As Double
        fi = phiValue
        Delta = deltaValue
        alfa = slopeValue

        Dim seismicAngle As Double

        ' The seismic angle is the arctangent of the magnitude of seismicH over (constant minus
        ' seismicV). The Catch substitutes the GetDouble(8) constant only if this expression
        ' throws.
        Try
            seismicAngle = Math.Atan(Math.Abs(seismicH / (BinaryResources.GetDouble(9) - seismicV)))
        Catch ex As Exception
            seismicAngle = BinaryResources.GetDouble(8)
        End Try


        ' When inRadians is True the angles are used as given. Otherwise wallAngle is rebuilt with
        ' the AngleScale/90 ratio, while fi, Delta and alfa are each scaled by GetDouble(242).
        wallAngle = BinaryResources.GetDouble(BaseAngle) - wallValue
        If inRadians = False Then
            wallAngle = BinaryResources.GetDouble(BaseAngle) - wallValue * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
            fi = fi * BinaryResources.GetDouble(242)
            Delta = Delta * BinaryResources.GetDouble(242)
            alfa = alfa * BinaryResources.GetDouble(242)
        End If
        ' Delta is limited to the range -fi to fi: for fi = 0.5 and Delta = -0.7, Math.Max gives
        ' -0.5; for Delta = 0.8, Math.Min gives 0.5.
        If Delta < BinaryResources.GetDouble(8) Then
            Delta = Math.Max(Delta, -fi)
        Else
            Delta = Math.Min(Delta, fi)
        End If
        ' The slope angle is capped at fi but has no lower limit, so a steeply negative alfa
        ' passes through unchanged.
        alfa = Math.Min(alfa, fi)

        ' The numerator and three of the denominator's cosines are raised to the GetDouble(Eleven)
        ' power, as is the bracket containing the square root. The radicand on this line is the
        ' same expression that Coulomb_Kp_DAS3 reports as teta.
        kp = (Math.Cos(wallAngle + fi - seismicAngle) ^ BinaryResources.GetDouble(Eleven)) / ((Math.Cos(wallAngle) ^ BinaryResources.GetDouble(Eleven)) * (Math.Cos(seismicAngle) ^ BinaryResources.GetDouble(Eleven)) * Math.Cos(alfa - wallAngle + seismicAngle) * (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(fi + alfa) * Math.Sin(fi + Delta - seismicAngle) / (Math.Cos(alfa - wallAngle + seismicAngle) * Math.Cos(Delta - wallAngle)))) ^ BinaryResources.GetDouble(Eleven))

        ' A negative radicand makes Math.Sqrt return NaN, and a 0/0 also gives NaN; either case is
        ' replaced by the GetDouble(9) constant rather than being returned.
        If Double.IsNaN(kp) = True Then kp = BinaryResources.GetDouble(9)

        ' The vertical seismic factor is applied only when seismicV differs from the GetDouble(8)
        ' constant.
        If seismicV <> BinaryResources.GetDouble(8) Then
            kp = kp * (BinaryResources.GetDouble(9) - seismicV)
        End If
        ' The optional cosine factor uses the angle between the slope and the converted wall
        ' angle. It is applied after the seismic factor; since both are multiplications, their
        ' order does not change the result.
        If applyCos = True Then
            kp = kp * Math.Cos(-wallAngle + alfa)
        End If

        Return kp
    End Function
    ''' <summary>
    ''' Produces the same Kp as Coulomb_Kp_DAS for the same inputs and also writes the seismic
    ''' angle, wall angle, Kp fraction, teta and, optionally, the cosine step to builder, in that
    ''' order. builder must be a live instance, because calls outside the Try are not protected.
    ''' </summary>
    Public Function Coulomb_Kp_DAS3(ByRef phiValue As Double, ByRef deltaValue As Double, ByRef wallValue As Double, ByRef slopeValue As Double, ByRef inRadians As Boolean, ByRef applyCos As Boolean, ByRef seismicH As Double, ByRef seismicV As Double, ByRef builder As FormulaFormatting.FractionBuilder) As Double
        Dim kp, wallAngle As Double 'Kp value
        Dim Delta As Double
        Dim fi As Double
        Dim alfa As Double
        fi = phiValue
        Delta = deltaValue
        alfa = slopeValue

        Dim seismicAngle As Double

        Try
            ' The builder call sits inside the Try, so an exception it raises also reaches the
            ' Catch and resets seismicAngle to the fallback even though the arctangent succeeded.
            ' On that path no seismic-angle line is written.
            seismicAngle = Math.Atan(Math.Abs(seismicH / (BinaryResources.GetDouble(9) - seismicV)))
            ' The reported angle is seismicAngle converted by 90/AngleScale and rounded to
            ' GetInt(3) digits.
            builder.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.CaptionText, TextDecoder.Decode("", 61824), TextDecoder.Decode("", 61281), "", "",
                                                              GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63050), TextDecoder.Decode("", 62639) & GeometryHelpers.ConfigTextSeven,
                                                              TextDecoder.Decode("", 61099), CStr(Math.Round(seismicAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(3))), TextDecoder.Decode("", 61690))
        Catch ex As Exception
            seismicAngle = BinaryResources.GetDouble(8)
        End Try

        ' The unit handling matches Coulomb_Kp_DAS, so the two functions stay numerically
        ' identical. A change to either copy has to be made in both.
        wallAngle = BinaryResources.GetDouble(BaseAngle) - wallValue
        If inRadians = False Then
            wallAngle = BinaryResources.GetDouble(BaseAngle) - wallValue * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
            fi = fi * BinaryResources.GetDouble(242)
            Delta = Delta * BinaryResources.GetDouble(242)
            alfa = alfa * BinaryResources.GetDouble(242)
        End If
        If Delta < BinaryResources.GetDouble(8) Then
            Delta = Math.Max(Delta, -fi)
        Else
            Delta = Math.Min(Delta, fi)
        End If
        alfa = Math.Min(alfa, fi)

        builder.Add_SimpleEqual(TextDecoder.Decode("", 58783) & GeometryHelpers.ConfigTextThirteen, "", CStr(Math.Round(wallAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale), BinaryResources.GetInt(2))), TextDecoder.Decode("", 61690))
        kp = (Math.Cos(wallAngle + fi - seismicAngle) ^ BinaryResources.GetDouble(Eleven)) / ((Math.Cos(wallAngle) ^ BinaryResources.GetDouble(Eleven)) * (Math.Cos(seismicAngle) ^ BinaryResources.GetDouble(Eleven)) * Math.Cos(alfa - wallAngle + seismicAngle) * (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(fi + alfa) * Math.Sin(fi + Delta - seismicAngle) / (Math.Cos(alfa - wallAngle + seismicAngle) * Math.Cos(Delta - wallAngle)))) ^ BinaryResources.GetDouble(Eleven))
        If Double.IsNaN(kp) = True Then kp = BinaryResources.GetDouble(9)

        ' The vertical seismic factor is applied before the fraction is reported, so the displayed
        ' Kp includes it but not the optional cosine factor.
        If seismicV <> BinaryResources.GetDouble(8) Then
            kp = kp * (BinaryResources.GetDouble(9) - seismicV)
        End If

        ' Four numerator rows and four denominator rows of label slots are passed to
        ' Add_FractionGeneric. Slots that are never assigned stay Nothing; num0 and den0 are
        ' passed without any slot being filled.
        Dim num0(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim num1(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim num2(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim num3(BinaryResources.GetInt(Fifteen) - 1) As String
        Dim den0(BinaryResources.GetInt(Seventeen) - 1) As String
        Dim den1(BinaryResources.GetInt(Seventeen) - 1) As String
        Dim den2(BinaryResources.GetInt(Seventeen) - 1) As String
        Dim den3(BinaryResources.GetInt(Seventeen) - 1) As String
        num1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58038)
        num3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61142)
        ' String.Concat joins the array by index and treats Nothing entries as empty strings. The
        ' out-of-order assignments below therefore only decide position, and any skipped index
        ' adds nothing to the label.
        Dim topLabelParts(BinaryResources.GetInt(Eighteen) - 1) As String
        topLabelParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58567)
        topLabelParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTwo
        topLabelParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61329)
        topLabelParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextThirteen
        topLabelParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 57908)
        topLabelParts(BinaryResources.GetInt(Sixteen)) = GeometryHelpers.CaptionText
        topLabelParts(BinaryResources.GetInt(Seventeen)) = TextDecoder.Decode("", 63635)
        ' The joined top label goes into slot 0 of num1, next to the fixed pieces placed in slots
        ' 1 to 3 of num1, num2 and num3.
        num1(BinaryResources.GetInt(0)) = String.Concat(topLabelParts)
        num1(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextSeven
        num2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61099)
        num1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62805)

        den1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58038)
        den3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61142)
        ' Each denominator term is assembled from fixed decoded pieces plus the shared
        ' GeometryHelpers texts. The parallel slots of den1 and den3 hold the parts that appear on
        ' either side of a term.
        den1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58567) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 62805)
        den1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58038)
        den3(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61142)
        den1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58567) & GeometryHelpers.CaptionText
        den2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61824)
        Dim bottomLabelParts(BinaryResources.GetInt(Eighteen) - 1) As String
        bottomLabelParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58773)
        bottomLabelParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTen
        bottomLabelParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57908)
        bottomLabelParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextThirteen
        bottomLabelParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 61329)
        bottomLabelParts(BinaryResources.GetInt(Sixteen)) = GeometryHelpers.CaptionText
        bottomLabelParts(BinaryResources.GetInt(Seventeen)) = TextDecoder.Decode("", 59172)
        ' Slot Fifteen of den1 takes a composite label built the same way as the numerator's top
        ' label.
        den1(BinaryResources.GetInt(Fifteen)) = String.Concat(bottomLabelParts)
        den3(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 58529)
        den1(BinaryResources.GetInt(Sixteen)) = TextDecoder.Decode("", 62824)
        den3(BinaryResources.GetInt(Sixteen)) = TextDecoder.Decode("", 61142)

        ' Kp is reported rounded to GetInt(2) digits; the unrounded value is what is returned.
        builder.Add_FractionGeneric(TextDecoder.Decode("", 60437), TextDecoder.Decode("", 62988), num0, num1, num2, num3, den0, den1, den2, den3, CStr(Math.Round(kp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60897))


        Dim teta As Double
        teta = (Math.Sin(fi + alfa) * Math.Sin(fi + Delta - seismicAngle) / (Math.Cos(alfa - wallAngle + seismicAngle) * Math.Cos(Delta - wallAngle)))
        ' This label is sized by ElementCount22 and the bottom label by ElementCount20. Indices
        ' taken from constants such as DefaultUnitWeight and ActiveEarthPressureRowIndex serve
        ' here only as slot positions.
        Dim tetaTopParts(BinaryResources.GetInt(ElementCount22) - 1) As String
        tetaTopParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59265)
        tetaTopParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTen
        tetaTopParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61329)
        tetaTopParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
        tetaTopParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 60891)
        tetaTopParts(BinaryResources.GetInt(Sixteen)) = GeometryHelpers.ConfigTextTwo
        tetaTopParts(BinaryResources.GetInt(Seventeen)) = TextDecoder.Decode("", 61329)
        tetaTopParts(BinaryResources.GetInt(Eighteen)) = GeometryHelpers.ConfigTextSeven
        tetaTopParts(BinaryResources.GetInt(DefaultUnitWeight)) = TextDecoder.Decode("", 57908)
        tetaTopParts(BinaryResources.GetInt(ElementCount20)) = GeometryHelpers.CaptionText
        tetaTopParts(BinaryResources.GetInt(ActiveEarthPressureRowIndex)) = TextDecoder.Decode("", 61618)
        Dim tetaBottomParts(BinaryResources.GetInt(ElementCount20) - 1) As String
        tetaBottomParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61228)
        tetaBottomParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextSeven
        tetaBottomParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57908)
        tetaBottomParts(BinaryResources.GetInt(2)) = GeometryHelpers.CaptionText
        tetaBottomParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 63312)
        tetaBottomParts(BinaryResources.GetInt(Sixteen)) = GeometryHelpers.ConfigTextSeven
        tetaBottomParts(BinaryResources.GetInt(Seventeen)) = TextDecoder.Decode("", 57908)
        tetaBottomParts(BinaryResources.GetInt(Eighteen)) = GeometryHelpers.ConfigTextThirteen
        tetaBottomParts(BinaryResources.GetInt(DefaultUnitWeight)) = TextDecoder.Decode("", 62805)
        ' teta is shown as a two-part fraction, with its top and bottom labels each joined from
        ' their part arrays.
        builder.Add_TwoParameterFraction(TextDecoder.Decode("", 57708), "",
                                         String.Concat(tetaTopParts), "", String.Concat(tetaBottomParts), "", CStr(Math.Round(teta, BinaryResources.GetInt(Fifteen))), TextDecoder.Decode("", 61325))


        ' The cosine factor is applied after the fraction line has been written, so that line
        ' shows Kp without it and the multiply line shows the final returned value.
        If applyCos = True Then
            kp = kp * Math.Cos(-wallAngle + alfa)
            Dim cosLabelParts(BinaryResources.GetInt(Sixteen) - 1) As String
            cosLabelParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61228)
            cosLabelParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextTen
            cosLabelParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57908)
            cosLabelParts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextThirteen
            cosLabelParts(BinaryResources.GetInt(Fifteen)) = TextDecoder.Decode("", 62805)
            builder.Add_TwoParameterMultiply(TextDecoder.Decode("", 58437), TextDecoder.Decode("", 63529), String.Concat(cosLabelParts), "", TextDecoder.Decode("", 59425), TextDecoder.Decode("", 58516), CStr(Math.Round(kp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61325))

        End If
        Return kp
    End Function
    ''' <summary>
    ''' Forwards all arguments to Kp_CaquotKerisel. Its fi parameter is ByVal, so the conversions
    ''' made there never reach phiValue.
    ''' </summary>
    Public Function Caquot_Kp(ByRef phiValue As Double, ByRef deltaValue As Double, ByVal betaValue As Double, ByVal isDegree As Boolean, ByRef coulombTerm As Boolean) As Double
        Return Kp_CaquotKerisel(phiValue, deltaValue, betaValue, isDegree, coulombTerm)
    End Function
    ''' <summary>
    ''' Returns a slope correction factor: seven coefficients are fitted polynomials in the friction
    ''' angle, and the result is a polynomial with those coefficients in deltt, a measure of slope
    ''' relative to friction.
    ''' </summary>
    Public Function Caquot_KpCorrectForBetaSurface(ByRef phiValue As Double, ByRef betaValue As Double, ByVal convertAngle As Boolean) As Double
        Dim fi, fit, delt, deltt, delttSS As Double
        fi = phiValue
        fit = phiValue
        delt = betaValue
        ' When convertAngle is True, only fi is scaled by GetDouble(194) and delt keeps the raw
        ' betaValue. Otherwise both delt and fit are converted with the AngleScale/90 ratio while
        ' fi stays raw.
        If convertAngle = True Then
            fi = fi * BinaryResources.GetDouble(194)
        Else
            delt = betaValue * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
            fit = fi * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90)
        End If
        ' The branch follows the sign of the unconverted betaValue. A positive slope is capped at
        ' fit; a negative one goes through Math.Max(delt, fit). A betaValue equal to the
        ' GetDouble(8) constant leaves delt as set above.
        If betaValue > BinaryResources.GetDouble(8) Then
            delt = Math.Min(fit, delt)
        ElseIf betaValue < BinaryResources.GetDouble(8) Then
            delt = Math.Max(delt, fit)
        End If
        Dim coef6, coef5, coef4, coef3, coef2, coef1, coef0 As Double
        ' delttSS first holds fi so that every coefficient is a polynomial in the friction angle,
        ' using the exponents GetDouble(92), 60, Fifteen, 43 and Eleven plus linear and constant
        ' terms.
        delttSS = fi
        ' Above the GetDouble(8) threshold, deltt is the ratio of slope to friction angle, which
        ' also avoids dividing by a zero fit. Otherwise the arctangent of delt is used instead.
        If phiValue > BinaryResources.GetDouble(8) Then
            deltt = delt / fit
        Else
            deltt = Math.Atan(delt)
        End If
        coef6 = BinaryResources.GetDouble(3445) * (delttSS ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(3446) * (delttSS ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(3447) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) - BinaryResources.GetDouble(3448) * (delttSS ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3449) * (delttSS ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3450) * delttSS + BinaryResources.GetDouble(3451)
        coef5 = BinaryResources.GetDouble(3452) * (delttSS ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(3453) * (delttSS ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(3454) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) - BinaryResources.GetDouble(3455) * (delttSS ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(3456) * (delttSS ^ BinaryResources.GetDouble(Eleven)) + BinaryResources.GetDouble(3457) * delttSS - BinaryResources.GetDouble(3458)
        coef4 = BinaryResources.GetDouble(3459) * (delttSS ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(3460) * (delttSS ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(3461) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) + BinaryResources.GetDouble(3462) * (delttSS ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(3463) * (delttSS ^ BinaryResources.GetDouble(Eleven)) + BinaryResources.GetDouble(3464) * delttSS - BinaryResources.GetDouble(3465)
        coef3 = BinaryResources.GetDouble(3466) * (delttSS ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(3467) * (delttSS ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(3468) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) + BinaryResources.GetDouble(3469) * (delttSS ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3470) * (delttSS ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3471) * delttSS + BinaryResources.GetDouble(3472)
        coef2 = BinaryResources.GetDouble(3473) * (delttSS ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(3474) * (delttSS ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(3475) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) + BinaryResources.GetDouble(3476) * (delttSS ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(3477) * (delttSS ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3478) * delttSS + BinaryResources.GetDouble(3479)
        coef1 = BinaryResources.GetDouble(3480) * (delttSS ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(3481) * (delttSS ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(3482) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) - BinaryResources.GetDouble(3483) * (delttSS ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3484) * (delttSS ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3485) * delttSS + BinaryResources.GetDouble(3486)
        coef0 = BinaryResources.GetDouble(3487) * (delttSS ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(3488) * (delttSS ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(3489) * (delttSS ^ BinaryResources.GetDouble(Fifteen)) - BinaryResources.GetDouble(3490) * (delttSS ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3491) * (delttSS ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3492) * delttSS + BinaryResources.GetDouble(3493)
        ' delttSS is reassigned only after all seven coefficients are built. Moving this line
        ' earlier would evaluate the coefficients at deltt instead of the friction angle.
        delttSS = deltt
        Caquot_KpCorrectForBetaSurface = coef6 * delttSS ^ BinaryResources.GetDouble(92) + coef5 * delttSS ^ BinaryResources.GetDouble(60) + coef4 * delttSS ^ BinaryResources.GetDouble(Fifteen) + coef3 * delttSS ^ BinaryResources.GetDouble(43) + coef2 * delttSS ^ BinaryResources.GetDouble(Eleven) + coef1 * delttSS + coef0
    End Function
    ''' <summary>
    ''' Builds Kp from the Coulomb_Kp baseline called with the friction angle alone. When delta is
    ''' nonzero the baseline is multiplied by a fitted factor kpbeta or replaced by a table value,
    ''' and the slope factor is then applied unless the table was used.
    ''' </summary>
    Public Function Kp_CaquotKerisel(fi As Double, delta As Double, beta As Double, fidegree As Boolean, ByRef TheCoulumbTerm As Boolean) As Double
        Dim kp, kpbeta, delta_fi As Double
        Dim fromTable As Boolean = False
        Dim alpha As Double = BinaryResources.GetDouble(85)
        If fidegree = True Then
            fi = fi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale)
            beta = beta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale)
            delta = delta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(AngleScale)
        End If
        ' A delta equal to the GetDouble(8) constant skips clamping and fitting, leaving the plain
        ' Coulomb baseline. The slope factor below is still applied to it.
        If delta = BinaryResources.GetDouble(8) Then
            kp = Coulomb_Kp(fi, BinaryResources.GetDouble(8), BinaryResources.GetDouble(198), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        Else
            ' Wall friction is capped at fi and beta is limited to the range -fi to fi, so
            ' delta_fi never exceeds 1 for a positive fi.
            delta = Math.Min(delta, fi)
            If beta < BinaryResources.GetDouble(8) Then
                beta = Math.Max(beta, -fi)
            Else
                beta = Math.Min(beta, fi)
            End If
            delta_fi = delta / fi
            kp = Coulomb_Kp(fi, BinaryResources.GetDouble(8), BinaryResources.GetDouble(198), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            If delta_fi >= BinaryResources.GetDouble(8) Then
                ' When this test passes, Kp_ButteeTable supplies kp directly and fromTable is set.
                ' That flag makes both the kpbeta product and the slope factor below be skipped.
                If (If(Not fi >= BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) And fi < alpha Then
                    kp = Kp_ButteeTable(beta, delta, fi, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                    fromTable = True
                Else
                    ' coefA to coefE are each a polynomial in delta_fi. The exponents come from
                    ' GetDouble(Fifteen), 43 and Eleven, followed by a linear term and a constant.
                    Dim coefA As Double = BinaryResources.GetDouble(3494) * (delta_fi ^ BinaryResources.GetDouble(Fifteen)) + BinaryResources.GetDouble(3495) * (delta_fi ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3496) * (delta_fi ^ BinaryResources.GetDouble(Eleven)) + BinaryResources.GetDouble(3497) * delta_fi - BinaryResources.GetDouble(3498)
                    Dim coefB As Double = BinaryResources.GetDouble(3499) * (delta_fi ^ BinaryResources.GetDouble(Fifteen)) - BinaryResources.GetDouble(3500) * (delta_fi ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3501) * (delta_fi ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3502) * delta_fi + BinaryResources.GetDouble(3503)
                    Dim coefC As Double = BinaryResources.GetDouble(3504) * (delta_fi ^ BinaryResources.GetDouble(Fifteen)) + BinaryResources.GetDouble(3505) * (delta_fi ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(3506) * (delta_fi ^ BinaryResources.GetDouble(Eleven)) + BinaryResources.GetDouble(3507) * delta_fi - BinaryResources.GetDouble(3508)
                    Dim coefD As Double = BinaryResources.GetDouble(3509) * (delta_fi ^ BinaryResources.GetDouble(Fifteen)) - BinaryResources.GetDouble(3510) * (delta_fi ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(3511) * (delta_fi ^ BinaryResources.GetDouble(Eleven)) - BinaryResources.GetDouble(3512) * delta_fi + BinaryResources.GetDouble(3513)
                    Dim coefE As Double = BinaryResources.GetDouble(3514) * (delta_fi ^ BinaryResources.GetDouble(Fifteen)) + BinaryResources.GetDouble(3515) * (delta_fi ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(3516) * (delta_fi ^ BinaryResources.GetDouble(Eleven)) + BinaryResources.GetDouble(3517) * delta_fi + BinaryResources.GetDouble(3518)
                    ' kpbeta is then a polynomial in fi using the same exponent pattern, with
                    ' coefA to coefE as its coefficients.
                    kpbeta = coefA * (fi ^ BinaryResources.GetDouble(Fifteen)) + coefB * (fi ^ BinaryResources.GetDouble(43)) + coefC * (fi ^ BinaryResources.GetDouble(Eleven)) + coefD * fi + coefE
                End If
            Else
                ' A negative delta_fi uses the GetDouble(9) constant as kpbeta instead of the fit.
                kpbeta = BinaryResources.GetDouble(9)
            End If

            If Not fromTable Then
                kp = kp * kpbeta
                Coulomb_Kp(fi, BinaryResources.GetDouble(8), BinaryResources.GetDouble(198), delta, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            End If
        End If
        ' This check also covers the delta-equals-constant branch, where fromTable is still False.
        ' For a beta equal to the GetDouble(8) constant, nt1 keeps its GetDouble(9) value.
        If Not fromTable Then
            Dim nt1 As Double = BinaryResources.GetDouble(9)
            If beta <> BinaryResources.GetDouble(8) Then
                ' The correction is called with its convertAngle argument taken from GetInt(1) and
                ' with fi and beta as converted and clamped above.
                nt1 = Caquot_KpCorrectForBetaSurface(fi, beta, BinaryResources.GetInt(1) <> 0)
            End If
            kp = kp * nt1
        End If

        ' The cosine is taken of delta after it has been converted back by AngleScale/90. The
        ' factor applies equally to table and fitted results.
        If TheCoulumbTerm = True Then
            kp = kp * Math.Cos(delta * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))
        End If
        Return kp
    End Function
    ''' <summary>
    ''' Returns a Kp built from a cosine ratio times an exponential factor, then scaled by the
    ''' magnitude of the seismic coefficient vector and by cos(Delta - betha). Unlike
    ''' Coulomb_Kp_DAS, the cosine flag divides by an extra factor when it is False.
    ''' </summary>
    Public Function Lancellota_Kp(ByRef phiValue As Double, ByRef deltaValue As Double, ByRef alfaValue As Double, ByRef inRadians As Boolean, ByRef cosineApplied As Boolean, ByRef seismicH As Double, ByRef seismicV As Double) As Double
        Dim kp As Double
        Dim wallAngle As Double
        Dim fi As Double
        Dim Delta As Double
        Dim alfa As Double
        fi = phiValue
        Delta = deltaValue
        alfa = alfaValue

        ' betha uses the magnitudes of both the horizontal term and (constant minus seismicV), so
        ' the signs of the seismic coefficients do not affect it. It is computed before any unit
        ' conversion because it depends only on those coefficients.
        Dim betha As Double = Math.Atan(Math.Abs(seismicH) / Math.Abs(BinaryResources.GetDouble(9) - seismicV))
        If inRadians = False Then
            fi = fi * BinaryResources.GetDouble(242)
            Delta = Delta * BinaryResources.GetDouble(242)
            alfa = alfa * BinaryResources.GetDouble(242)
        End If
        ' The clamping of Delta and alfa is the same as in Coulomb_Kp_DAS and happens after any
        ' unit conversion.
        If Delta < BinaryResources.GetDouble(8) Then
            Delta = Math.Max(Delta, -fi)
        Else
            Delta = Math.Min(Delta, fi)
        End If
        alfa = Math.Min(alfa, fi)

        Dim b_ As Double = Math.Exp((Math.Asin(Math.Sin(alfa) / Math.Sin(fi)) + Math.Asin(Math.Sin(Delta - betha) / Math.Sin(fi)) + (alfa + (Delta - betha) + BinaryResources.GetDouble(Eleven) * betha)) * Math.Tan(fi))

        If Double.IsNaN(b_) = True Then b_ = BinaryResources.GetDouble(9)

        kp = ((Math.Cos(alfa) * (Math.Cos(alfa) + Math.Sqrt(((Math.Sin(fi)) ^ BinaryResources.GetDouble(Eleven)) - ((Math.Sin(alfa)) ^ BinaryResources.GetDouble(Eleven))))) / ((Math.Cos(Delta - betha) - Math.Sqrt(((Math.Sin(fi)) ^ BinaryResources.GetDouble(Eleven)) - ((Math.Sin(Delta - betha)) ^ BinaryResources.GetDouble(Eleven)))))) * b_

        If Double.IsNaN(kp) = True Then kp = BinaryResources.GetDouble(9)
        ' The scale factor is the length of the vector formed by (constant minus seismicV) and
        ' seismicH, each raised to the GetDouble(Eleven) power before Math.Sqrt.
        kp = kp * Math.Sqrt(((BinaryResources.GetDouble(9) - seismicV) ^ BinaryResources.GetDouble(Eleven)) + (seismicH ^ BinaryResources.GetDouble(Eleven)))
        kp = kp * Math.Cos(Delta - betha)
        If cosineApplied = False Then
            kp = kp * (BinaryResources.GetDouble(9) / Math.Cos(-wallAngle + alfa))
        End If
        Return kp
    End Function

End Module
