Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes the bending capacity about the second axis along the same lines as
        ''' IS800_Moment_Mdz. It uses Zyy, Syy, Iyy and bf in place of the x-axis properties, and
        ''' one type takes its slenderness from bf and tf. Steps go to builder as formula lines,
        ''' with label text produced by TextDecoder.Decode. There is no buckling reduction at the
        ''' end.
        ''' </summary>
        Private Function IS800_Moment_Mdy(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStress As Double, ByRef designStress As Double, ByRef steelCode As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByRef mode As Integer, ByRef safetyFactor As Double, ByRef builder As FormulaFormatting.FractionBuilder, ByRef demand As Double, ByRef shearCapacity As Double, ByRef shearForce As Double, ByRef checkData As SteelBeamXml.BeamCheckData) As Double

            ' Starting value taken from the resource table before any branch updates capacity.
            Dim capacity As Double = BinaryResources.GetDouble(3)

            ' Scales the capacity and cap expressions below, the same role unitFactor plays in the
            ' Mdz calculation.
            Dim multiplier As Double = (info.Ratio * info.Span)

            Dim fyRef As Double = BinaryResources.GetDouble(619)
            ' This applies the same unit rescaling as the Mdz calculation. info.UnitSystem −
            ' GetInt(0) must index a valid MaterialTable entry.
            If info.UnitSystem <> BinaryResources.GetInt(3) Then
                fyRef *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(info.UnitSystem - BinaryResources.GetInt(0)).d
            End If

            ' yieldStress must be positive: zero makes epsilon infinite and a negative value makes
            ' it NaN.
            Dim epsilon As Double = Math.Sqrt(fyRef / yieldStress)

            With builder
                .Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61620), "", "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 58175), "", Math.Round(epsilon, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59338), Math.Round(fyRef, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(yieldStress, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            End With
            ' Adds a plain text line between the epsilon step and the section checks.
            builder.Add_SimpleText(TextDecoder.Decode("", 57803))

            Select Case section.Type
                ' GetInt(3) * 2 equals GetInt(3) + GetInt(3), so this range matches the one in the
                ' Mdz calculation.
                Case 0, BinaryResources.GetInt(3) To BinaryResources.GetInt(3) * 2
                    ' The default ratio is section.T over section.tw. For the single type equal to
                    ' GetInt(3), it is replaced by bf/tf; for example, 200 over 10 gives 20.
                    Dim slenderness As Double = section.T / section.tw
                    If section.Type = BinaryResources.GetInt(3) Then
                        slenderness = section.bf / section.tf
                        builder.Add_FractionSimple(TextDecoder.Decode("", 57590), TextDecoder.Decode("", 62583), "", TextDecoder.Decode("", 59661), TextDecoder.Decode("", 62770), "", "", TextDecoder.Decode("", 59928), TextDecoder.Decode("", 62770), "", "", Math.Round(slenderness, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60473))
                    Else
                        builder.Add_FractionSimple(TextDecoder.Decode("", 57590), TextDecoder.Decode("", 62583), "", TextDecoder.Decode("", 57959), "", "", "", TextDecoder.Decode("", 59928), TextDecoder.Decode("", 59083), "", "", Math.Round(slenderness, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60473))
                    End If
                    Dim limit As Double = BinaryResources.GetDouble(1626) * epsilon
                    builder.Add_TwoParameterMultiply(TextDecoder.Decode("", 61060), TextDecoder.Decode("", 59031), TextDecoder.Decode("", 63694), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61824))
                    ' A ratio exactly at the limit is treated as within it, because the test is
                    ' strict.
                    If slenderness > limit Then
                        builder.Add_SimpleText(TextDecoder.Decode("", 59726))
                        builder.Add_SimpleText(TextDecoder.Decode("", 62090))

                        ' The arguments are (T, tw), the reverse of the Mdz order, giving the
                        ' rectangle's properties about the other axis.
                        Dim webPlastic As Double = SteelBeamXml.RectZxx(section.T, section.tw)
                        Dim webElastic As Double = SteelBeamXml.RectSxx(section.T, section.tw)
                        Dim webInertia As Double = SteelBeamXml.RectIxx(section.T, section.tw)

                        builder.Add_SimpleEqual(TextDecoder.Decode("", 63374), TextDecoder.Decode("", 61503), Math.Round(webPlastic, info.Alignment), info.Pattern)
                        builder.Add_SimpleEqual(TextDecoder.Decode("", 63374), TextDecoder.Decode("", 60069), Math.Round(webElastic, info.Alignment), info.Pattern)
                        builder.Add_SimpleEqual(TextDecoder.Decode("", 61181), TextDecoder.Decode("", 61249), Math.Round(webInertia, info.Rounding), info.Primer)
                        ' The type equal to GetInt(3) again scales the plastic modulus and inertia
                        ' by GetDouble(11) before subtraction.
                        If section.Type = BinaryResources.GetInt(3) Then
                            webPlastic *= BinaryResources.GetDouble(11)
                            webInertia *= BinaryResources.GetDouble(11)
                            builder.Add_SimpleText(TextDecoder.Decode("", 61679))
                            builder.Add_SimpleEqual(TextDecoder.Decode("", 63374), TextDecoder.Decode("", 61503), Math.Round(webPlastic, info.Alignment), info.Pattern)
                            builder.Add_SimpleEqual(TextDecoder.Decode("", 61181), TextDecoder.Decode("", 62929), Math.Round(webInertia, info.Rounding), info.Primer)
                        End If
                        ' For example, Zyy 300 minus a web part of 50 leaves 250 for the plastic
                        ' case.
                        Dim reducedPlastic As Double = section.Zyy - webPlastic
                        ' The divisor is a resource constant times section.bf, rather than times
                        ' section.D as in the x-axis version. A bf of zero makes the divisor zero.
                        Dim reducedElastic As Double = (section.Iyy - webInertia) / (BinaryResources.GetDouble(17) * section.bf)

                        builder.Add_TwoParameterSubtract(TextDecoder.Decode("", 61931), TextDecoder.Decode("", 59449), TextDecoder.Decode("", 61931), TextDecoder.Decode("", 63634), TextDecoder.Decode("", 61931), TextDecoder.Decode("", 61503), Math.Round(reducedPlastic, info.Alignment), info.Pattern)
                        builder.Add_FractionTwoByOne(TextDecoder.Decode("", 61931), TextDecoder.Decode("", 60361), TextDecoder.Decode("", 60625), TextDecoder.Decode("", 63634), "", TextDecoder.Decode("", 57777), TextDecoder.Decode("", 62929), "", TextDecoder.Decode("", 61289), "", "", Math.Round(reducedElastic, info.Alignment), info.Pattern)

                        ' Classes up to GetInt(3) use the reduced plastic value, higher classes
                        ' the inertia-derived one, and both use designStress.
                        If sectionClass <= BinaryResources.GetInt(3) Then
                            ' For example, reducedPlastic 250, designStress 2, multiplier 1 and
                            ' safetyFactor 1.1 give 500 / 1.1 ≈ 454.55.
                            capacity = (reducedPlastic * designStress * multiplier) / safetyFactor
                            builder.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 61931), TextDecoder.Decode("", 59449), "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 59108), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59740), "", Math.Round(capacity, info.Flags), info.Packaging & TextDecoder.Decode("", 59338), Math.Round(reducedPlastic, info.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(designStress, info.Style), BinaryResources.GetDouble(9), Math.Round(safetyFactor, BinaryResources.GetInt(2)))
                        Else
                            capacity = (reducedElastic * designStress * multiplier) / safetyFactor
                            builder.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 61931), TextDecoder.Decode("", 60361), "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 59108), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59740), "", Math.Round(capacity, info.Flags), info.Packaging & TextDecoder.Decode("", 59338), Math.Round(reducedElastic, info.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(designStress, info.Style), BinaryResources.GetDouble(9), Math.Round(safetyFactor, BinaryResources.GetInt(2)))
                        End If
                    Else
                        builder.Add_SimpleText(TextDecoder.Decode("", 61519))
                        ' A shear force equal to the threshold takes the low-shear branch.
                        If shearForce <= BinaryResources.GetDouble(111) * shearCapacity Then
                            builder.Add_SimpleText(TextDecoder.Decode("", 61623))
                            Dim beta As Double
                            ' The first test wins, so the Syy/Zyy ratio applies only to a class
                            ' equal to GetInt(2) that is above the GetInt(3) threshold.
                            If sectionClass <= BinaryResources.GetInt(3) Then
                                beta = BinaryResources.GetDouble(9)
                                builder.Add_SimpleEqual(TextDecoder.Decode("", 58004), TextDecoder.Decode("", 57959), TextDecoder.Decode("", 62583), TextDecoder.Decode("", 59147))
                            ElseIf sectionClass = BinaryResources.GetInt(2) Then
                                beta = section.Syy / section.Zyy
                                builder.Add_FractionSimple(TextDecoder.Decode("", 58004), TextDecoder.Decode("", 57959), "", TextDecoder.Decode("", 61931), TextDecoder.Decode("", 58197), "", "", TextDecoder.Decode("", 61931), TextDecoder.Decode("", 57353), "", "", Math.Round(beta, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59153))
                            Else
                                beta = BinaryResources.GetDouble(8)
                                builder.Add_SimpleEqual(TextDecoder.Decode("", 58004), TextDecoder.Decode("", 57959), TextDecoder.Decode("", 62256), TextDecoder.Decode("", 63531))
                            End If
                            ' The low-shear capacity uses yieldStress; for example, beta 1, Zyy
                            ' 300, yieldStress 2, multiplier 1 and safetyFactor 1.1 give about
                            ' 545.45.
                            capacity = (beta * section.Zyy * yieldStress * multiplier) / safetyFactor
                            builder.Add_FractionTwoByOne(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 57705), TextDecoder.Decode("", 57353), "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 58175), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59740), "", Math.Round(capacity, info.Flags), info.Packaging)
                            ' The elastic cap is the resource factor times Syy. The smaller of the
                            ' two values is kept.
                            Dim cap As Double = BinaryResources.GetDouble(51) * section.Syy * yieldStress * multiplier / safetyFactor
                            capacity = Math.Min(capacity, cap)
                            builder.Add_TwoParameterMinComma(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 60231), TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 62863), TextDecoder.Decode("", 63398), Math.Round(capacity, info.Flags), info.Packaging & TextDecoder.Decode("", 62879))
                        Else
                            builder.Add_SimpleText(TextDecoder.Decode("", 59998))
                            Dim beta As Double
                            If sectionClass <= BinaryResources.GetInt(3) Then
                                beta = BinaryResources.GetDouble(9)
                                builder.Add_SimpleEqual(TextDecoder.Decode("", 58004), TextDecoder.Decode("", 57959), TextDecoder.Decode("", 62583), TextDecoder.Decode("", 59147))
                            ElseIf sectionClass = BinaryResources.GetInt(2) Then
                                beta = section.Syy / section.Zyy
                                builder.Add_FractionSimple(TextDecoder.Decode("", 58004), TextDecoder.Decode("", 57959), "", TextDecoder.Decode("", 61931), TextDecoder.Decode("", 58197), "", "", TextDecoder.Decode("", 61931), TextDecoder.Decode("", 57353), "", "", Math.Round(beta, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59153))
                            Else
                                beta = BinaryResources.GetDouble(8)
                                builder.Add_SimpleEqual(TextDecoder.Decode("", 58004), TextDecoder.Decode("", 57959), TextDecoder.Decode("", 62256), TextDecoder.Decode("", 63531))
                            End If
                            builder.Add_FractionTwoByOne(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 57705), TextDecoder.Decode("", 57353), "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 59108), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59740), "", Math.Round(capacity, info.Flags), info.Packaging)
                            ' In the high-shear branch the cap uses designStress, where the
                            ' low-shear branch used yieldStress.
                            Dim cap As Double = BinaryResources.GetDouble(51) * section.Syy * designStress * multiplier / safetyFactor
                            capacity = Math.Min(capacity, cap)
                            builder.Add_TwoParameterMinComma(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 62863), TextDecoder.Decode("", 58790), Math.Round(capacity, info.Flags), info.Packaging & TextDecoder.Decode("", 62879))
                        End If
                    End If
                ' Other types skip the slenderness and shear tests and use Zyy or Syy according to
                ' the class.
                Case Else
                    builder.Add_SimpleText(TextDecoder.Decode("", 58753))
                    If sectionClass <= BinaryResources.GetInt(3) Then
                        capacity = (section.Zyy * designStress * multiplier) / safetyFactor
                        builder.Add_FractionTwoByOne(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 61931), TextDecoder.Decode("", 57353), "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 61929), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60726), "", Math.Round(capacity, info.Flags), info.Packaging & TextDecoder.Decode("", 59694))
                    Else
                        ' For example, Syy 200, designStress 2, multiplier 1 and safetyFactor 1.1
                        ' give 400 / 1.1 ≈ 363.64.
                        capacity = (section.Syy * designStress * multiplier) / safetyFactor
                        builder.Add_FractionTwoByOne(TextDecoder.Decode("", 60616), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 61931), TextDecoder.Decode("", 58197), "", TextDecoder.Decode("", 62770), TextDecoder.Decode("", 61929), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60726), "", Math.Round(capacity, info.Flags), info.Packaging & TextDecoder.Decode("", 58325))
                    End If
            End Select
            ' The capacity is returned unrounded and, unlike the Mdz result, is not compared with
            ' a buckling moment.
            Return capacity
        End Function

    End Class
End Module
