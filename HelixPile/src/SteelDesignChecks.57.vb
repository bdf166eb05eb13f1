Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Instance parameter EC7 Interactions factors Kij
        ''' </summary>
        Private Function EC7_Interaction_Factor_Kii_Method2_Torsion(ByRef pile_group As SteelBeamXml.SteelBeamSection,
                                                     ByRef Pile_Cap As SteelBeamXml.BeamCheckData,
                                                     ByRef pile_Set_No As Integer,
                                                     ByRef R As Double,
                                                     ByRef Soil_Layer As ProjectInfoHelper.ProjectInfo2,
                                                     ByRef s As Double,
                                                     ByRef t As Double,
                                                     ByRef x As Double,
                                                     ByRef y2 As Double,
                                                     ByRef diagonalPiles As Double,
                                                     ByRef Yval As Double,
                                                     ByRef Xval As Double,
                                                     ByRef InteractionFactoKxi As Double,
                                                     ByRef InteractionFactoKyi As Double,
                                                     ByRef myHorizontalGenericSubstitute As Double,
                                                     ByRef HorizontalGenericSubstitute As Double,
                                                     ByRef myBeam As FormulaFormatting.FractionBuilder) As Double

            ' Computes interaction factors for one pile set and writes each step into the
            ' FractionBuilder passed in as a formatted equation. The pile set number picks one of
            ' two formula groups. Each group computes Kxi and Kyi from the Pile_Cap capacities,
            ' the Yval and Xval ratios and the s, t, x, y2 and diagonalPiles geometry, then
            ' derives a substitute factor and combines a scaled and an unscaled torsion reduction.
            ' Results go back through the ByRef parameters InteractionFactoKxi,
            ' InteractionFactoKyi, HorizontalGenericSubstitute and myHorizontalGenericSubstitute.
            ' myBeam receives label arrays, fraction strings from Return_FractionGeneric and
            ' rounded values, in the order the values are computed.
            Dim HhorizontalDistanceBetweerPiles = Pile_Cap.FlexuralCapacity
            Dim pileRows As Double
            ' ShearCapacity is the multiplier for Kyi in the branch for other section types and in
            ' the second pile set group. FlexuralCapacity, held in the variable above, multiplies
            ' every Kxi and the Kyi for the listed section types.
            Dim PileSpacing = Pile_Cap.ShearCapacity
            ' Four label arrays are filled below: lxLetter, lztitle, lxlowLetter and lztitlelow.
            ' The other four (Lx, vvelulo, Lxlow, velulo) are only allocated, so they reach
            ' Return_FractionGeneric at matching sizes with every element Nothing.
            Dim Lx As String()
            Dim velulo As String()
            Dim lxLetter As String()
            Dim vvelulo As String()
            Dim lztitle As String()
            Dim lxlowLetter As String()
            Dim lztitlelow As String()
            Dim Lxlow As String()
            ' Only slot GetInt(1) is ever written. Each new fraction overwrites that slot before
            ' the whole array is handed to Add_GenericEquations, so each reported equation carries
            ' the most recently built fraction.
            Dim lxstring(BinaryResources.GetInt(0) - 1) As String
            ' Holds the reduction computed without the Xval scaling. It is then compared with
            ' myHorizontalGenericSubstitute, which holds the Xval-dependent value.
            Dim torsionReduction As Double

            ' Each Case bound is re-read from BinaryResources. A pile_Set_No outside both ranges
            ' assigns nothing, so every ByRef output keeps whatever the caller passed in and
            ' myBeam gets no entries.
            Select Case pile_Set_No
                Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
                    ' The ratio term is capped by Math.Min before it is scaled by s. The divisor
                    ' x*t/diagonalPiles is equivalent to multiplying by diagonalPiles/(x*t). For
                    ' example, with x=2, t=3 and diagonalPiles=6 the divisor is 1, so the bracket
                    ' becomes constant + min(...)*s. Double division does not throw: a zero x or t
                    ' gives Infinity or NaN, and a zero diagonalPiles drives the s term to 0.
                    InteractionFactoKxi = HhorizontalDistanceBetweerPiles * (BinaryResources.GetDouble(9) + Math.Min(Yval - BinaryResources.GetDouble(82), BinaryResources.GetDouble(155)) * s / (x * t / diagonalPiles))
                    ' The arrays are reallocated before every formula so labels from an earlier
                    ' equation cannot leak into this one. The lxLetter/lztitle set gets GetInt(15)
                    ' elements and the low set gets GetInt(2) elements.
                    lxLetter = New String(BinaryResources.GetInt(15) - 1) {}
                    lztitle = New String(BinaryResources.GetInt(15) - 1) {}
                    vvelulo = New String(BinaryResources.GetInt(15) - 1) {}
                    Lx = New String(BinaryResources.GetInt(15) - 1) {}
                    lxlowLetter = New String(BinaryResources.GetInt(2) - 1) {}
                    lztitlelow = New String(BinaryResources.GetInt(2) - 1) {}
                    velulo = New String(BinaryResources.GetInt(2) - 1) {}
                    Lxlow = New String(BinaryResources.GetInt(2) - 1) {}
                    ' Symbols and titles are filled in pairs at the same index, so lxLetter(i) and
                    ' lztitle(i) describe one element of the fraction.
                    lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58298)
                    lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60134)
                    lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63034) & GeometryHelpers.ConfigTextOne
                    lztitle(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58448)
                    lxLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61800)
                    ' The title at this index is set to an empty string rather than left Nothing,
                    ' so this element is shown without a title.
                    lztitle(BinaryResources.GetInt(3)) = ""
                    lxLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59137)
                    lztitle(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58288)
                    lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63253)
                    lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58448)
                    lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                    lztitlelow(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63205)
                    lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                    lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59352)
                    ' The fraction is built from the eight label arrays and stored in the single
                    ' written lxstring slot, ready for the equation call that follows.
                    lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 63224), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                    ' The value is rounded to GetInt(2) digits with Math.Round's default
                    ' midpoint-to-even rule. Only the report text is rounded; InteractionFactoKxi
                    ' keeps full precision for the caller and for later steps.
                    myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 60130), lxstring, CStr(Math.Round(InteractionFactoKxi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    ' VB's Or evaluates both comparisons. The result decides whether Kyi uses
                    ' FlexuralCapacity with its own cap (first branch) or ShearCapacity with the
                    ' same cap shape as Kxi (Else branch).
                    If pile_group.Type = BinaryResources.GetInt(1) Or pile_group.Type = BinaryResources.GetInt(2) Then
                        ' Kyi takes the shape of Kxi with y2 in place of x. Here the capped term
                        ' is GetDouble(11)*Xval - GetDouble(111), limited by GetDouble(52) instead
                        ' of GetDouble(155).
                        InteractionFactoKyi = HhorizontalDistanceBetweerPiles * (BinaryResources.GetDouble(9) + Math.Min(BinaryResources.GetDouble(11) * Xval - BinaryResources.GetDouble(111), BinaryResources.GetDouble(52)) * s / (y2 * t / diagonalPiles))
                        ' Fresh arrays again, so the Kxi labels above do not remain in the Kyi
                        ' fraction.
                        lxLetter = New String(BinaryResources.GetInt(15) - 1) {}
                        lztitle = New String(BinaryResources.GetInt(15) - 1) {}
                        vvelulo = New String(BinaryResources.GetInt(15) - 1) {}
                        Lx = New String(BinaryResources.GetInt(15) - 1) {}
                        lxlowLetter = New String(BinaryResources.GetInt(2) - 1) {}
                        lztitlelow = New String(BinaryResources.GetInt(2) - 1) {}
                        velulo = New String(BinaryResources.GetInt(2) - 1) {}
                        Lxlow = New String(BinaryResources.GetInt(2) - 1) {}
                        lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58298)
                        lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60134)
                        lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59097) & GeometryHelpers.ConfigTextOne
                        lztitle(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61237)
                        lxLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62554)
                        lztitle(BinaryResources.GetInt(3)) = ""
                        lxLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59137)
                        lztitle(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58288)
                        lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63253)
                        lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61237)
                        lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                        lztitlelow(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63205)
                        lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                        lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59352)
                        lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 63224), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                        ' The same first label as the Kxi equation is used, but a different second
                        ' label, which distinguishes the y-direction result in the report.
                        myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 59290), lxstring, CStr(Math.Round(InteractionFactoKyi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    Else
                        ' This mirrors the Kxi formula exactly, with Xval and y2 in place of Yval
                        ' and x and with ShearCapacity as the multiplier.
                        InteractionFactoKyi = PileSpacing * (BinaryResources.GetDouble(9) + Math.Min(Xval - BinaryResources.GetDouble(82), BinaryResources.GetDouble(155)) * s / (y2 * t / diagonalPiles))
                        lxLetter = New String(BinaryResources.GetInt(15) - 1) {}
                        lztitle = New String(BinaryResources.GetInt(15) - 1) {}
                        vvelulo = New String(BinaryResources.GetInt(15) - 1) {}
                        Lx = New String(BinaryResources.GetInt(15) - 1) {}
                        lxlowLetter = New String(BinaryResources.GetInt(2) - 1) {}
                        lztitlelow = New String(BinaryResources.GetInt(2) - 1) {}
                        velulo = New String(BinaryResources.GetInt(2) - 1) {}
                        Lxlow = New String(BinaryResources.GetInt(2) - 1) {}
                        lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58298)
                        lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60134)
                        lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63034) & GeometryHelpers.ConfigTextOne
                        lztitle(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61237)
                        lxLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61800)
                        lztitle(BinaryResources.GetInt(3)) = ""
                        lxLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59137)
                        lztitle(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58288)
                        lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63253)
                        ' This title matches the one used for the Xval-based Kyi in the other
                        ' branch, so both branches label the Kyi fraction alike apart from the
                        ' leading symbol.
                        lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61237)
                        lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                        lztitlelow(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63205)
                        lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                        lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59352)
                        lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 63224), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                        myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 59290), lxstring, CStr(Math.Round(InteractionFactoKyi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    End If
                    ' Scales the full-precision Kyi, not the rounded display value. In the second
                    ' pile set group the substitute is Kyi itself with no factor.
                    HorizontalGenericSubstitute = BinaryResources.GetDouble(111) * InteractionFactoKyi
                    ' The two-parameter display lists the factor label and the Kyi label with the
                    ' product rounded to GetInt(2) digits. The empty string fills an unused slot
                    ' of the call.
                    myBeam.Add_TwoParameterMultiply(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 62760), TextDecoder.Decode("", 59794), "", TextDecoder.Decode("", 62684), TextDecoder.Decode("", 59290), CStr(Math.Round(HorizontalGenericSubstitute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    ' The Xval threshold chooses the combination rule. Below GetDouble(22), the
                    ' smaller of an Xval-shifted value and the reduction is kept. Otherwise, the
                    ' larger of an Xval-scaled reduction and the unscaled reduction is kept.
                    If Xval < BinaryResources.GetDouble(22) Then
                        myHorizontalGenericSubstitute = BinaryResources.GetDouble(111) + Xval
                        ' The s term is divided by (pileRows - GetDouble(1))*y2*t/diagonalPiles.
                        ' Any zero factor in that product makes the Double division give Infinity
                        ' or NaN instead of raising an error, and Math.Min further down passes NaN
                        ' through.
                        torsionReduction = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(16) * s / ((pileRows - BinaryResources.GetDouble(1)) * y2 * t / diagonalPiles)
                        ' The sizes here are reversed from the Kxi/Kyi fractions: the lxLetter set
                        ' has GetInt(2) elements and the low set has GetInt(16) elements, matching
                        ' a longer lower part.
                        lxLetter = New String(BinaryResources.GetInt(2) - 1) {}
                        lztitle = New String(BinaryResources.GetInt(2) - 1) {}
                        vvelulo = New String(BinaryResources.GetInt(2) - 1) {}
                        Lx = New String(BinaryResources.GetInt(2) - 1) {}
                        lxlowLetter = New String(BinaryResources.GetInt(16) - 1) {}
                        lztitlelow = New String(BinaryResources.GetInt(16) - 1) {}
                        velulo = New String(BinaryResources.GetInt(16) - 1) {}
                        Lxlow = New String(BinaryResources.GetInt(16) - 1) {}
                        lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57647)
                        lztitle(BinaryResources.GetInt(1)) = ""
                        lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                        lxLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58288)
                        lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58280)
                        lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57651)
                        lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57869)
                        lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63253)
                        lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61237)
                        lxlowLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59137)
                        lztitlelow(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63205)
                        lxlowLetter(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                        lztitlelow(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59352)
                        ' A different fraction head from the Kxi/Kyi fractions is used, so the
                        ' reduction is shown as a separate expression.
                        lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 59889), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                        myBeam.Add_GenericEquations(TextDecoder.Decode("", 63541), TextDecoder.Decode("", 58504), lxstring, CStr(Math.Round(torsionReduction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                        ' Keeps the smaller value. For example, if GetDouble(111)+Xval gives 0.9
                        ' and torsionReduction gives 0.8, myHorizontalGenericSubstitute becomes
                        ' 0.8 and that full-precision value is returned ByRef.
                        myHorizontalGenericSubstitute = Math.Min(myHorizontalGenericSubstitute, torsionReduction)
                        ' Reports the chosen minimum under the shared result label, after both
                        ' candidates have already been written to myBeam.
                        myBeam.Add_SimpleEqual(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 58504), CStr(Math.Round(myHorizontalGenericSubstitute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                    Else
                        ' Xval is echoed first in this branch because the next formula multiplies
                        ' it into the reduction term.
                        myBeam.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61237), CStr(Math.Round(Xval, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61752))
                        ' This is the same reduction as torsionReduction except that Xval
                        ' multiplies the s term. For example, with Xval=2 the subtracted amount
                        ' doubles, so the scaled value differs from the unscaled one whenever the
                        ' s term is nonzero.
                        myHorizontalGenericSubstitute = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(16) * Xval * s / ((pileRows - BinaryResources.GetDouble(1)) * y2 * t / diagonalPiles)
                        lxLetter = New String(BinaryResources.GetInt(2) - 1) {}
                        lztitle = New String(BinaryResources.GetInt(2) - 1) {}
                        vvelulo = New String(BinaryResources.GetInt(2) - 1) {}
                        Lx = New String(BinaryResources.GetInt(2) - 1) {}
                        lxlowLetter = New String(BinaryResources.GetInt(16) - 1) {}
                        lztitlelow = New String(BinaryResources.GetInt(16) - 1) {}
                        velulo = New String(BinaryResources.GetInt(16) - 1) {}
                        Lxlow = New String(BinaryResources.GetInt(16) - 1) {}
                        lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60068) & GeometryHelpers.ConfigTextOne
                        lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61237)
                        lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                        lxLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58288)
                        lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58280)
                        lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57651)
                        lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57869)
                        lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63253)
                        lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61237)
                        lxlowLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59137)
                        lztitlelow(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63205)
                        lxlowLetter(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                        lztitlelow(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59352)
                        ' The Xval-scaled fraction is built here. Its first upper entry carries
                        ' ConfigTextOne together with the title used for Xval elsewhere in this
                        ' method.
                        lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 59889), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                        myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 58504), lxstring, CStr(Math.Round(myHorizontalGenericSubstitute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                        lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57647)
                        lztitle(BinaryResources.GetInt(1)) = ""
                        ' The unscaled reduction uses the same denominator as the scaled one, so
                        ' both candidates react identically to a zero geometry product.
                        torsionReduction = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(16) * s / ((pileRows - BinaryResources.GetDouble(1)) * y2 * t / diagonalPiles)
                        ' Reported under its own heading so the report shows both candidates
                        ' before the comparison.
                        myBeam.Add_GenericEquations(TextDecoder.Decode("", 59252), TextDecoder.Decode("", 58504), lxstring, CStr(Math.Round(torsionReduction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                        ' Keeps the larger value. For example, a scaled value of 0.7 and an
                        ' unscaled 0.85 leave myHorizontalGenericSubstitute at 0.85.
                        myHorizontalGenericSubstitute = Math.Max(myHorizontalGenericSubstitute, torsionReduction)
                        myBeam.Add_SimpleEqual(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 58504), CStr(Math.Round(myHorizontalGenericSubstitute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                    End If

                ' The second group covers GetInt(2) up to GetInt(2)+GetInt(0) inclusive. It has no
                ' section-type test and no Xval threshold.
                Case BinaryResources.GetInt(2) To BinaryResources.GetInt(2) + BinaryResources.GetInt(0)
                    ' The ratio is scaled by GetDouble(111) and capped by the same constant, so
                    ' the capped term is never larger than GetDouble(111) whatever Yval is.
                    InteractionFactoKxi = HhorizontalDistanceBetweerPiles * (BinaryResources.GetDouble(9) + Math.Min(BinaryResources.GetDouble(111) * Yval, BinaryResources.GetDouble(111)) * s / (x * t / diagonalPiles))
                    lxLetter = New String(BinaryResources.GetInt(15) - 1) {}
                    lztitle = New String(BinaryResources.GetInt(15) - 1) {}
                    vvelulo = New String(BinaryResources.GetInt(15) - 1) {}
                    Lx = New String(BinaryResources.GetInt(15) - 1) {}
                    lxlowLetter = New String(BinaryResources.GetInt(2) - 1) {}
                    lztitlelow = New String(BinaryResources.GetInt(2) - 1) {}
                    velulo = New String(BinaryResources.GetInt(2) - 1) {}
                    Lxlow = New String(BinaryResources.GetInt(2) - 1) {}
                    lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58298)
                    lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60134)
                    ' In this layout ConfigTextOne occupies its own entry instead of being
                    ' appended to another symbol, so the element order differs from the first
                    ' group.
                    lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57923)
                    lxLetter(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    lztitle(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58448)
                    lxLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58344)
                    lztitle(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58288)
                    lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63253)
                    lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58448)
                    lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                    lztitlelow(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63205)
                    lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                    lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59352)
                    lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 63224), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                    myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 60130), lxstring, CStr(Math.Round(InteractionFactoKxi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    ' Kyi uses ShearCapacity with the same capped shape as Kxi, with Xval and y2
                    ' in place of Yval and x.
                    InteractionFactoKyi = PileSpacing * (BinaryResources.GetDouble(9) + Math.Min(BinaryResources.GetDouble(111) * Xval, BinaryResources.GetDouble(111)) * s / (y2 * t / diagonalPiles))
                    ' The arrays from the Kxi fraction are reused rather than reallocated. Only
                    ' these three titles change, so the Kyi fraction shares every other entry with
                    ' the Kxi one.
                    lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60423)
                    lztitle(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61237)
                    lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61237)
                    lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 63224), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                    myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 59290), lxstring, CStr(Math.Round(InteractionFactoKyi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    ' No scaling is applied here, so HorizontalGenericSubstitute equals the
                    ' full-precision Kyi.
                    HorizontalGenericSubstitute = InteractionFactoKyi
                    ' The Kyi labels take the place of the factor pair shown in the first group,
                    ' and the displayed product is Kyi rounded to GetInt(2) digits.
                    myBeam.Add_TwoParameterMultiply(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 62760), TextDecoder.Decode("", 62684), TextDecoder.Decode("", 59290), "", "", CStr(Math.Round(InteractionFactoKyi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63562))
                    ' GetDouble(69) replaces GetDouble(16) from the first group, and the
                    ' Xval-scaled form is always computed because this group has no threshold
                    ' test.
                    myHorizontalGenericSubstitute = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(69) * Xval * s / ((pileRows - BinaryResources.GetDouble(1)) * y2 * t / diagonalPiles)
                    ' Fresh arrays with the reduction layout: GetInt(2) elements for the lxLetter
                    ' set and GetInt(16) for the low set.
                    lxLetter = New String(BinaryResources.GetInt(2) - 1) {}
                    lztitle = New String(BinaryResources.GetInt(2) - 1) {}
                    vvelulo = New String(BinaryResources.GetInt(2) - 1) {}
                    Lx = New String(BinaryResources.GetInt(2) - 1) {}
                    lxlowLetter = New String(BinaryResources.GetInt(16) - 1) {}
                    lztitlelow = New String(BinaryResources.GetInt(16) - 1) {}
                    velulo = New String(BinaryResources.GetInt(16) - 1) {}
                    Lxlow = New String(BinaryResources.GetInt(16) - 1) {}
                    lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63601) & GeometryHelpers.ConfigTextOne
                    lztitle(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61237)
                    lxLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59137)
                    lxLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58288)
                    lxlowLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58280)
                    lztitlelow(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57651)
                    lxlowLetter(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57869)
                    lxlowLetter(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63253)
                    lztitlelow(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61237)
                    lxlowLetter(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59137)
                    lztitlelow(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63205)
                    lxlowLetter(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61225) & GeometryHelpers.ConfigTextNine
                    lztitlelow(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59352)
                    ' Builds the scaled reduction fraction with the same head as in the first
                    ' group. It differs only in its first upper symbol.
                    lxstring(BinaryResources.GetInt(1)) = myBeam.Return_FractionGeneric(TextDecoder.Decode("", 59889), "", Lx, lxLetter, lztitle, vvelulo, Lxlow, lxlowLetter, lztitlelow, velulo)
                    myBeam.Add_GenericEquations(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 58504), lxstring, CStr(Math.Round(myHorizontalGenericSubstitute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                    lxLetter(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61884)
                    lztitle(BinaryResources.GetInt(1)) = ""
                    ' The unscaled counterpart uses GetDouble(69) with the same denominator, so
                    ' both candidates share any Infinity or NaN from a zero geometry product.
                    torsionReduction = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(69) * s / ((pileRows - BinaryResources.GetDouble(1)) * y2 * t / diagonalPiles)
                    myBeam.Add_GenericEquations(TextDecoder.Decode("", 59252), TextDecoder.Decode("", 58504), lxstring, CStr(Math.Round(torsionReduction, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))
                    ' This group always keeps the larger of the scaled and unscaled reductions.
                    ' For example, 0.6 and 0.75 give 0.75.
                    myHorizontalGenericSubstitute = Math.Max(myHorizontalGenericSubstitute, torsionReduction)
                    ' The final combined value is reported last, so the report ends with the
                    ' factor that is returned through myHorizontalGenericSubstitute.
                    myBeam.Add_SimpleEqual(TextDecoder.Decode("", 62684), TextDecoder.Decode("", 58504), CStr(Math.Round(myHorizontalGenericSubstitute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58819))

            End Select
        End Function

    End Class
End Module
