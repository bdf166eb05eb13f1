''' <summary>
''' Computes side-shear and point-bearing values for a soil or rock layer from a blow count N and an
''' ASD input, and writes each step as a formatted line into a FractionBuilder trace. The entry
''' functions scale ASD by a constant and then split on N. Low N goes to soil-type formulas keyed on
''' SoilType, LLlimit and PercentFines. High N becomes a quantity inversely proportional to N and is
''' routed to rock-type formulas keyed on RockExactType. The Salman2024 path adds a chain from a TCP
''' value, moisture, unit weight and core quality to a Qu estimate, and then to fs or fb. Nothing is
''' stored between calls; the only shared inputs are BinaryResources constants and CountryLookup
''' unit and rounding settings, and trace lines appear in call order.
''' </summary>
Module SoilFormulas

    ''' <summary>
    ''' Holds three families of shared functions: the SideShearULT/PointBearing set, the
    ''' rock-type-aware _Salman set, and the Salman2024 set that estimates Qu before applying fs or
    ''' fb. No member keeps instance state, so the functions can be called in any order. The
    ''' FractionBuilder the caller passes collects the trace.
    ''' </summary>
    Public Class BearingFormulas

#Region "Salman et al (2020)"

#Region "Side Shear"

        ''' <summary>
        ''' Returns the side-shear value for one layer. ASD is scaled once into Asd2 and handed on,
        ''' so the callees receive an already scaled value and must not scale it again. N at or
        ''' below the threshold uses the soil-type formula in SideShearNsmaller100; larger N is
        ''' converted to N2 and sent to the generic rock curve in SideShearHighNvals. None of the
        ''' ByRef arguments are reassigned here, so the caller's d, N and ASD come back unchanged.
        ''' </summary>
        Public Shared Function SideShearULT(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD As Double, ByVal isBerm As Boolean, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Qsn As Double

            Dim Asd2 As Double = BinaryResources.GetDouble(11) * ASD

            ' The test is inclusive, so N exactly at the threshold stays on the soil branch here,
            ' whereas PointBearing sends that same N to its rock branch because it uses a strict
            ' less-than.
            If N <= BinaryResources.GetDouble(88) Then

                ' The heading is appended before the callee runs so that it precedes the lines the
                ' callee adds to details.
                details.Add_SimpleText(TextDecoder.Decode("", 62159))
                Qsn = SideShearNsmaller100(d, N, Asd2, details)
                ' The berm factor is applied after the callee has already recorded its value, so
                ' the trace shows the unadjusted figure; high-N results are never multiplied by
                ' it.
                If isBerm Then Qsn *= BinaryResources.GetDouble(2)

            Else

                details.Add_SimpleText(TextDecoder.Decode("", 61640))
                ' N2 falls as N rises: with both constants fixed, doubling N halves N2, so the
                ' piece chosen in SideShearHighNvals is driven by the inverse of N.
                Dim N2 As Double = BinaryResources.GetDouble(95) / N * BinaryResources.GetDouble(88)
                Qsn = SideShearHighNvals(N2, Asd2, details)

            End If

            Return Qsn
        End Function

        ''' <summary>
        ''' Gives the low-N side-shear ratio. A divisor Qcr is chosen from the layer's soil
        ''' classification and then used in k·max(N, floor)·ASD_corrected/Qcr. Each class records a
        ''' line naming its choice, except sand whose LLlimit does not exceed the first limit, which
        ''' keeps the default divisor without recording a line. ASD_corrected is expected to be the
        ''' scaled value built by SideShearULT or its variants.
        ''' </summary>
        Public Shared Function SideShearNsmaller100(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD_corrected As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            ' This default divisor stays in force for clay with PercentFines not above its limit,
            ' for any SoilType code outside 0, 1 and 2, and for sand with LLlimit at or below the
            ' first limit.
            Dim Qcr As Double = BinaryResources.GetDouble(324)

            Dim Qsn_ratio As Double

            ' Codes 0, 1 and 2 are handled explicitly; every other value, including negatives,
            ' falls to Case Else and keeps the default divisor.
            Select Case d.SoilType

                Case 1  'mostly sand
                    ' The two nested tests give three sand bands. LLlimit above both GetDouble(8)
                    ' and GetDouble(87) uses GetDouble(87) as divisor. Above GetDouble(8) only, it
                    ' uses GetDouble(98). Otherwise the default stands.
                    If d.LLlimit > BinaryResources.GetDouble(8) Then
                        If d.LLlimit > BinaryResources.GetDouble(87) Then
                            Qcr = BinaryResources.GetDouble(87)

                            details.Add_SimpleEqual(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 60020), TextDecoder.Decode("", 61586))
                        Else
                            Qcr = BinaryResources.GetDouble(98)

                            details.Add_SimpleEqual(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 58852), TextDecoder.Decode("", 61533))
                        End If
                    End If

                Case 0  'mostly clay
                    ' Clay with PercentFines above the limit gets the same divisor as silt;
                    ' otherwise the default remains and only its label is recorded.
                    If d.PercentFines > BinaryResources.GetDouble(97) Then
                        Qcr = BinaryResources.GetDouble(89)
                        details.Add_SimpleEqual(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 61605), TextDecoder.Decode("", 58182))
                    Else
                        details.Add_SimpleEqual(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 63098), TextDecoder.Decode("", 57540))
                    End If

                ' Silt always takes this divisor, with no check on LLlimit or PercentFines.
                Case 2  'mostly silt
                    Qcr = BinaryResources.GetDouble(89)
                    details.Add_SimpleEqual(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 61605), TextDecoder.Decode("", 60831))

                Case Else  'sensitive or organic soils
                    details.Add_SimpleEqual(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 63098), TextDecoder.Decode("", 58152))

            End Select

            ' N is shown rounded to GetInt(2) digits for display only; the unrounded N feeds the
            ' formula below.
            details.Add_SimpleEqual(TextDecoder.Decode("", 58733), TextDecoder.Decode("", 58538), Math.Round(N, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59143))

            details.Add_SimpleEqual(TextDecoder.Decode("", 58816), TextDecoder.Decode("", 61293), ASD_corrected, TextDecoder.Decode("", 62733) & CountryLookup.GeneralInfo().UnitName)

            ' Math.Max floors N, so any N below the floor, including zero or a negative value,
            ' gives the same result as N at the floor. The result is linear in ASD_corrected and
            ' inverse in Qcr: doubling ASD_corrected doubles the ratio, and doubling Qcr halves
            ' it.
            Qsn_ratio = BinaryResources.GetDouble(11) * Math.Max(N, BinaryResources.GetDouble(8)) * ASD_corrected / Qcr

            ' The rounding here uses the project's RoundingDigits plus an offset and affects only
            ' the displayed figure; the returned Qsn_ratio keeps full precision.
            details.Add_FractionTwoByOne(TextDecoder.Decode("", 58469), TextDecoder.Decode("", 63555), "", TextDecoder.Decode("", 58829), TextDecoder.Decode("", 58538), TextDecoder.Decode("", 58816), TextDecoder.Decode("", 58784), "", TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58538), "", Math.Round(Qsn_ratio, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 58321))

            Return Qsn_ratio

        End Function

        ''' <summary>
        ''' Generic three-piece side-shear curve in N2. At or below the lower bound it is a fixed
        ''' multiple of ASD_corrected, and at or above the upper bound another fixed multiple. In
        ''' between it is a power law c·N2^p·ASD_corrected. Both bounds are inclusive, so N2 exactly
        ''' on a bound takes the flat piece. The limestone, sandstone and hard-shale variants share
        ''' these bounds and differ in constants or in how the middle piece is formed.
        ''' </summary>
        Public Shared Function SideShearHighNvals(ByRef N2 As Double, ByRef ASD_corrected As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            ' Asd3 is a local copy of N2; N2 arrives ByRef but is never written, so the caller's
            ' value is untouched.
            Dim Asd3 As Double = N2

            ' Both inputs are recorded before the branch, so they appear in the trace whichever
            ' piece is used.
            details.Add_SimpleEqual(TextDecoder.Decode("", 60013), TextDecoder.Decode("", 60030), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58625))
            details.Add_SimpleEqual(TextDecoder.Decode("", 59130), TextDecoder.Decode("", 63355), ASD_corrected, TextDecoder.Decode("", 62206) & CountryLookup.GeneralInfo().UnitName)

            If Asd3 <= BinaryResources.GetDouble(11) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(506) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 57733), TextDecoder.Decode("", 58628), TextDecoder.Decode("", 61365), "", TextDecoder.Decode("", 59130), TextDecoder.Decode("", 60894), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 59731))
                Return Qsn3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(507) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 57733), TextDecoder.Decode("", 58628), TextDecoder.Decode("", 60828), "", TextDecoder.Decode("", 59130), TextDecoder.Decode("", 60894), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61731))
                Return Qsn3

            Else

                ' ^ binds tighter than *, so this evaluates as c·(Asd3^p)·ASD_corrected; for a
                ' fixed N2 the result scales linearly with ASD_corrected.
                Dim Qsn3 As Double = BinaryResources.GetDouble(508) * Asd3 ^ BinaryResources.GetDouble(509) * ASD_corrected

                details.Add_ThreeParameterMerge(TextDecoder.Decode("", 57733), TextDecoder.Decode("", 58628), TextDecoder.Decode("", 58831), "", "", "", "", TextDecoder.Decode("", 58644), TextDecoder.Decode("", 63355), "", "", TextDecoder.Decode("", 60013), TextDecoder.Decode("", 60030), TextDecoder.Decode("", 63464), "", Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName)
                Return Qsn3

            End If

        End Function

#End Region ' Side Shear

#Region "Point Bearing"

        ''' <summary>
        ''' Returns the point-bearing value for one layer. The unscaled ASD is recorded, then the
        ''' scaled ASD2 is passed on. N below the threshold goes to PointBearingNsmaller100;
        ''' otherwise N2 = c/N goes to the generic rock curve. N2 here is formed with its own single
        ''' constant rather than the two-factor expression used in SideShearULT.
        ''' </summary>
        Public Shared Function PointBearing(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim ASD2 As Double = ASD * BinaryResources.GetDouble(11)
            details.Add_SimpleEqual(TextDecoder.Decode("", 57448), TextDecoder.Decode("", 58217), ASD, TextDecoder.Decode("", 62918) & CountryLookup.GeneralInfo().UnitName)

            ' The comparison is strict, so N equal to the threshold takes the rock branch here,
            ' while SideShearULT keeps it on the soil branch.
            If N < BinaryResources.GetDouble(88) Then

                ' ASD2 is already scaled, and PointBearingNsmaller100 multiplies it in without
                ' further scaling.
                Return PointBearingNsmaller100(d, N, ASD2, details)
            Else

                ' This inverts N: doubling N halves N2, which then selects the piece of
                ' PointBearingHighNvals.
                Dim N2 As Double = BinaryResources.GetDouble(510) / N
                Return PointBearingHighNvals(N2, ASD2, details)
            End If

        End Function

        ''' <summary>
        ''' Gives the low-N point-bearing ratio, built like SideShearNsmaller100 but with its own
        ''' divisors Qcp. The same soil-type rules select the divisor: sand by two LLlimit limits,
        ''' clay by PercentFines, silt fixed, and anything else the default. Sand with a low LLlimit
        ''' again records no class line.
        ''' </summary>
        Public Shared Function PointBearingNsmaller100(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef Asd2 As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            ' This default divisor is kept for low-fines clay, unlisted SoilType codes, and sand
            ' whose LLlimit is not above the first limit.
            Dim Qcp As Double = BinaryResources.GetDouble(511)
            Dim Qp_ratio As Double

            Select Case d.SoilType

                Case 1  'mostly sand
                    If d.LLlimit > BinaryResources.GetDouble(8) Then
                        If d.LLlimit > BinaryResources.GetDouble(87) Then
                            Qcp = BinaryResources.GetDouble(512)
                            details.Add_SimpleEqual(TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 60364), TextDecoder.Decode("", 58888))
                        Else
                            Qcp = BinaryResources.GetDouble(513)
                            details.Add_SimpleEqual(TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 59453), TextDecoder.Decode("", 58538))
                        End If
                    End If

                Case 0  'mostly clay
                    If d.PercentFines > BinaryResources.GetDouble(97) Then
                        Qcp = BinaryResources.GetDouble(114)
                        details.Add_SimpleEqual(TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 63101), TextDecoder.Decode("", 58891))
                    Else
                        details.Add_SimpleEqual(TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 60395), TextDecoder.Decode("", 61509))
                    End If

                Case 2  'mostly silt
                    Qcp = BinaryResources.GetDouble(114)
                    details.Add_SimpleEqual(TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 59453), TextDecoder.Decode("", 57950))

                Case Else  'sensitive or organic soils
                    details.Add_SimpleEqual(TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 60395), TextDecoder.Decode("", 61050))

            End Select

            ' Evaluated left to right as ((k·max(N, floor))/Qcp)·Asd2. This equals the side-shear
            ' form with Qcp in place of Qcr, and N below the floor again behaves as N at the
            ' floor.
            Qp_ratio = BinaryResources.GetDouble(11) * Math.Max(N, BinaryResources.GetDouble(8)) / Qcp * Asd2

            details.Add_FractionTwoByOne(TextDecoder.Decode("", 58014), TextDecoder.Decode("", 60432), "", TextDecoder.Decode("", 63306), TextDecoder.Decode("", 63740), TextDecoder.Decode("", 62637), TextDecoder.Decode("", 62656), "", TextDecoder.Decode("", 62668), TextDecoder.Decode("", 59987), "", Math.Round(Qp_ratio, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61324))

            Return Qp_ratio

        End Function

        ''' <summary>
        ''' Generic three-piece point-bearing curve in N2, with the same inclusive bounds as the
        ''' side-shear curve. It gives flat multiples of Asd2 at or below the lower bound and at or
        ''' above the upper bound, and c·N2^p·Asd2 in between. Unlike SideShearHighNvals it records
        ''' only N2, not Asd2, before the result.
        ''' </summary>
        Public Shared Function PointBearingHighNvals(ByRef N2 As Double, ByRef Asd2 As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Asd3 As Double = N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 60279), TextDecoder.Decode("", 60326), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60318))

            If Asd3 <= BinaryResources.GetDouble(11) Then
                Dim Qp3 As Double = BinaryResources.GetDouble(376) * Asd2
                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 61721), TextDecoder.Decode("", 61756), TextDecoder.Decode("", 62853), "", TextDecoder.Decode("", 63142), TextDecoder.Decode("", 63390), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61400))
                Return Qp3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qp3 As Double = BinaryResources.GetDouble(85) * Asd2
                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 61721), TextDecoder.Decode("", 61756), TextDecoder.Decode("", 60559), "", TextDecoder.Decode("", 63142), TextDecoder.Decode("", 63390), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57557))
                Return Qp3

            Else

                ' The middle-band power law uses its own coefficient and exponent, separate from
                ' the side-shear version.
                Dim Qp3 As Double = BinaryResources.GetDouble(514) * Asd3 ^ BinaryResources.GetDouble(515) * Asd2
                details.Add_ThreeParameterMerge(TextDecoder.Decode("", 61721), TextDecoder.Decode("", 61756), TextDecoder.Decode("", 59986), "", "", "", "", TextDecoder.Decode("", 62137), TextDecoder.Decode("", 63299), "", "", TextDecoder.Decode("", 60279), TextDecoder.Decode("", 60326), TextDecoder.Decode("", 58570), "", Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName)
                Return Qp3
            End If

        End Function

#End Region

#End Region 'Salman et al (2020)

#Region "Salman et al (2024)"

#Region "Side Shear"

        ''' <summary>
        ''' Variant of SideShearULT whose high-N branch picks a formula by the layer's
        ''' RockExactType. Low N computes the same value as SideShearULT, with its own heading
        ''' lines, the berm factor and the inclusive threshold. On the high branch, a RockQuality
        ''' that rounds below GetInt(1) is replaced by d.RQD. Because RockQuality is ByRef, that
        ''' replacement is written back into the caller's variable.
        ''' </summary>
        Public Shared Function SideShearULT_Salman(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD As Double, ByVal isBerm As Boolean,
            ByRef details As FormulaFormatting.FractionBuilder, ByRef RockQuality As Double, b_use_simplified As Boolean) As Double

            Dim Qsn As Double

            Dim Asd2 As Double = BinaryResources.GetDouble(11) * ASD

            If N <= BinaryResources.GetDouble(88) Then

                details.Add_SimpleText(TextDecoder.Decode("", 57863))
                details.Add_SimpleText(TextDecoder.Decode("", 59292))
                Qsn = SideShearNsmaller100(d, N, Asd2, details)
                If isBerm Then Qsn *= BinaryResources.GetDouble(2)

            Else

                details.Add_SimpleText(TextDecoder.Decode("", 62584))
                ' This is the same inversion of N as in SideShearULT, so for equal N both variants
                ' feed the same N2 to their rock formulas.
                Dim N2 As Double = BinaryResources.GetDouble(95) / N * BinaryResources.GetDouble(88)

                'Code should handle it with detection of case when it is 0 but anyway it is protected here from case where field engineer(RQD is 0 )
                If CInt(RockQuality) < BinaryResources.GetInt(1) Then RockQuality = d.RQD

                ' CInt in the check above rounds to the nearest integer, with halves going to
                ' even, so a fractional RockQuality can round below the limit and be swapped for
                ' d.RQD. The value then goes into the Qu parameter of SideShearHighNvals_Salman,
                ' where only the shale branch reads it.
                Qsn = SideShearHighNvals_Salman(d.RockExactType, N2, Asd2, details, RockQuality, b_use_simplified)

            End If

            Return Qsn
        End Function

        ''' <summary>
        ''' Dispatches on rock type: the limestone, shale and sandstone codes each get their own
        ''' curve. Any other code, including unexpected ones, falls back to the generic
        ''' SideShearHighNvals with the same N and Asd. Qu and b_use_simplified matter only for the
        ''' shale branch.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Salman(ByRef RockExactType As Integer, ByRef N As Double, ByRef Asd As Double, ByRef details As FormulaFormatting.FractionBuilder,
                                                        ByRef Qu As Double, b_use_simplified As Boolean) As Double
            Select Case RockExactType
                Case BinaryResources.GetInt(0)
                    Return SideShearHighNvals_Limestone(N, Asd, details)
                Case BinaryResources.GetInt(16)
                    Return SideShearHighNvals_Shale(N, Asd, details, Qu, b_use_simplified)

                Case BinaryResources.GetInt(18)
                    Return SideShearHighNvals_Sandstone(N, Asd, details)
                Case Else
                    Return SideShearHighNvals(N, Asd, details)
            End Select

        End Function

        ''' <summary>
        ''' Limestone side-shear curve. It has the same bounds and upper plateau constant as the
        ''' generic curve, with its own lower plateau and middle power law.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Limestone(ByRef N2 As Double, ByRef ASD_corrected As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Asd3 As Double = N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 60518), TextDecoder.Decode("", 62739), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60559))
            details.Add_SimpleEqual(TextDecoder.Decode("", 60830), TextDecoder.Decode("", 57878), ASD_corrected, TextDecoder.Decode("", 59517) & CountryLookup.GeneralInfo().UnitName)

            If Asd3 <= BinaryResources.GetDouble(11) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(516) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 62920), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 59020), "", TextDecoder.Decode("", 60830), TextDecoder.Decode("", 59505), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 60951))
                Return Qsn3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(507) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 62920), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 61619), "", TextDecoder.Decode("", 60830), TextDecoder.Decode("", 59505), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 59403))
                Return Qsn3

            Else

                Dim Qsn3 As Double = BinaryResources.GetDouble(517) * Asd3 ^ BinaryResources.GetDouble(518) * ASD_corrected

                details.Add_ThreeParameterMerge(TextDecoder.Decode("", 62920), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 63009), "", "", "", "", TextDecoder.Decode("", 60927), TextDecoder.Decode("", 57878), "", "", TextDecoder.Decode("", 60518), TextDecoder.Decode("", 62739), TextDecoder.Decode("", 57771), "", Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName)
                Return Qsn3

            End If

        End Function

        ''' <summary>
        ''' Sandstone side-shear curve with the same structure as the limestone one: shared bounds,
        ''' the shared upper plateau constant, and its own lower plateau and middle power law.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Sandstone(ByRef N2 As Double, ByRef ASD_corrected As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Asd3 As Double = N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 62714), TextDecoder.Decode("", 58831), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59925))
            details.Add_SimpleEqual(TextDecoder.Decode("", 59201), TextDecoder.Decode("", 58094), ASD_corrected, TextDecoder.Decode("", 61491) & CountryLookup.GeneralInfo().UnitName)

            If Asd3 <= BinaryResources.GetDouble(11) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(519) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 63675), TextDecoder.Decode("", 57516), TextDecoder.Decode("", 60197), "", TextDecoder.Decode("", 59201), TextDecoder.Decode("", 57450), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 60984))
                Return Qsn3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(507) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 63675), TextDecoder.Decode("", 57516), TextDecoder.Decode("", 60543), "", TextDecoder.Decode("", 59201), TextDecoder.Decode("", 57450), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57660))
                Return Qsn3

            Else

                Dim Qsn3 As Double = BinaryResources.GetDouble(520) * Asd3 ^ BinaryResources.GetDouble(521) * ASD_corrected

                details.Add_ThreeParameterMerge(TextDecoder.Decode("", 63675), TextDecoder.Decode("", 57516), TextDecoder.Decode("", 61133), "", "", "", "", TextDecoder.Decode("", 58980), TextDecoder.Decode("", 58094), "", "", TextDecoder.Decode("", 62714), TextDecoder.Decode("", 58831), TextDecoder.Decode("", 58783), "", Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName)
                Return Qsn3

            End If

        End Function

        ''' <summary>
        ''' Hard-shale side-shear curve. The flat pieces are fixed multiples of ASD_corrected, but
        ''' the middle piece is not a power law. Instead, the two plateau values, anchored at the
        ''' lower and upper bounds, are passed to GeometryHelpers.Find_VALinBetweenX with N2 as the
        ''' position, so the middle is derived from the same endpoints the flat pieces use.
        ''' </summary>
        Public Shared Function SideShearHighNvals_HardShale(ByRef N2 As Double, ByRef ASD_corrected As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Asd3 As Double = N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 63585), TextDecoder.Decode("", 62147), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58764))
            details.Add_SimpleEqual(TextDecoder.Decode("", 62424), TextDecoder.Decode("", 60851), ASD_corrected, TextDecoder.Decode("", 58519) & CountryLookup.GeneralInfo().UnitName)

            If Asd3 <= BinaryResources.GetDouble(11) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(522) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 59087), TextDecoder.Decode("", 62649), TextDecoder.Decode("", 60179), "", TextDecoder.Decode("", 62424), TextDecoder.Decode("", 60236), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 58926))
                Return Qsn3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qsn3 As Double = BinaryResources.GetDouble(523) * ASD_corrected

                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 59087), TextDecoder.Decode("", 62649), TextDecoder.Decode("", 61963), "", TextDecoder.Decode("", 62424), TextDecoder.Decode("", 60236), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 62686))
                Return Qsn3

            Else

                ' x1/y1 and x2/y2 repeat the bound and plateau expressions from the two branches
                ' above. A plateau constant changed there but not here would make the middle band
                ' disagree with the ends.
                Dim x1 As Double = BinaryResources.GetDouble(11)
                Dim y1 As Double = BinaryResources.GetDouble(522) * ASD_corrected
                Dim x2 As Double = BinaryResources.GetDouble(93)
                Dim y2 As Double = BinaryResources.GetDouble(523) * ASD_corrected

                Dim Qsn3 As Double = GeometryHelpers.Find_VALinBetweenX(Asd3, x1, y1, x2, y2)

                ' Unlike the other curves, the middle band records a single result line without
                ' its inputs.
                details.Add_SimpleEqual(TextDecoder.Decode("", 59087), TextDecoder.Decode("", 62649), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 62334))

                Return Qsn3

            End If

        End Function

        ''' <summary>
        ''' Gives weathered-shale side shear as one constant times the argument, with no bounds.
        ''' SideShearHighNvals_Shale passes ASD_corrected into the N2 parameter, so within that call
        ''' the result scales with ASD alone.
        ''' </summary>
        Public Shared Function SideShearHighNvals_WeatheredShale(ByRef N2 As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            'skipped below asd3 of 11 based on statment of salman that it would be 0 anyway if asd below 11 in formula
            'only using the top formula if we use this.

            Dim Qsn3 As Double = BinaryResources.GetDouble(523) * N2

            ' Only the result is recorded; no input lines are written for this piece.
            details.Add_SimpleEqual(TextDecoder.Decode("", 60585), TextDecoder.Decode("", 60361), Math.Round(Qsn3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57935))

            Return Qsn3

        End Function

        ''' <summary>
        ''' Computes shale side shear. Qu is clamped to a closed range, then both the hard-shale and
        ''' weathered-shale values are computed and one is picked. Qu at or above the cap, or
        ''' b_use_simplifiedFunction set, gives the hard-shale value. Qu at the floor gives the
        ''' weathered value. Anything between is passed with both values to Find_VALinBetweenX. Both
        ''' helpers append their lines to details whichever value is picked.
        ''' </summary>
        Public Shared Function SideShearHighNvals_Shale(ByRef N2 As Double, ByRef ASD_corrected As Double, ByRef details As FormulaFormatting.FractionBuilder, ByRef Qu As Double, ByRef b_use_simplifiedFunction As Boolean) As Double
            'only in the cases of where can find the UCS for the shale (og Qu average (if there are multiples read)) then use the best function 
            'Or use the simplified version
            Dim Qins As Double

            ' Together with the next line this clamps Qu. For example, a Qu below the floor
            ' becomes the floor and selects the weathered value, while a Qu above the cap becomes
            ' the cap and selects the hard-shale value.
            Dim Qu2 As Double = Math.Max(Qu, BinaryResources.GetDouble(8))
            Qu2 = Math.Min(Qu2, BinaryResources.GetDouble(88))

            details.Add_SimpleText(TextDecoder.Decode("", 63132))
            ' The hard-shale value uses N2, while the weathered value uses ASD_corrected only.
            ' Both must exist before the choice because the middle case uses both.
            Dim Qsn33 As Double = SideShearHighNvals_HardShale(N2, ASD_corrected, details)
            Dim Qsn32 As Double = SideShearHighNvals_WeatheredShale(ASD_corrected, details)

            ' Or does not short-circuit, but both operands are plain values, so evaluating both
            ' has no side effect here.
            If Qu2 >= BinaryResources.GetDouble(88) Or b_use_simplifiedFunction Then
                Qins = Qsn33
            ElseIf Qu2 = BinaryResources.GetDouble(8) Then
                Qins = Qsn32
            Else

                ' The floor is paired with the weathered value and the cap with the hard-shale
                ' value, so Qu2 positions the result between those two anchors.
                Qins = GeometryHelpers.Find_VALinBetweenX(Qu2, BinaryResources.GetDouble(8), Qsn32, BinaryResources.GetDouble(88), Qsn33)

            End If

            ' The chosen value is recorded once, after both helpers' own lines.
            details.Add_SimpleEqual(TextDecoder.Decode("", 61269), TextDecoder.Decode("", 58574), Math.Round(Qins, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName)
            Return Qins

        End Function

#End Region

#Region "Point Bearing"

        ''' <summary>
        ''' Point-bearing dispatcher on rock type. For the shale code it computes hard- and
        ''' weathered-shale values. It returns the hard value, with no summary line, when Qu reaches
        ''' GetDouble(373) or simplified mode is on. Otherwise Qu, raised to the floor, is passed to
        ''' Find_VALinBetweenX between the two values. The sandstone code has its own curve, and
        ''' every other code uses the generic PointBearingHighNvals.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_Salman(ByRef N2 As Double, ByRef Asd2 As Double, ByRef details As FormulaFormatting.FractionBuilder, ByRef RockExactType As Integer, ByRef Qu As Double, b_use_simplified As Boolean) As Double
            Select Case RockExactType
                Case BinaryResources.GetInt(16)
                    Dim Qp_hardshale As Double = PointBearingHighNvals_HardShale(N2, Asd2, details)
                    Dim Qp_weatheredshale As Double = PointBearingHighNvals_WeatheredShale(Asd2, details)
                    ' The cutoff compared here is a separate constant from the upper anchor used
                    ' in the Find_VALinBetweenX call below.
                    If Qu >= BinaryResources.GetDouble(373) Or b_use_simplified Then
                        Return Qp_hardshale

                    End If

                    ' Only a lower limit is applied to Qu before it is used as the position.
                    Dim N22 As Double = Math.Max(Qu, BinaryResources.GetDouble(8))

                    Dim Qp As Double = GeometryHelpers.Find_VALinBetweenX(N22, BinaryResources.GetDouble(8), Qp_weatheredshale, BinaryResources.GetDouble(88), Qp_hardshale)

                    details.Add_SimpleEqual(TextDecoder.Decode("", 58846), TextDecoder.Decode("", 58022), Math.Round(Qp, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 62212))
                    Return Qp

                Case BinaryResources.GetInt(18)
                    Return PointBearingHighNvals_Sandstone(N2, Asd2, details)

                Case Else
                    Return PointBearingHighNvals(N2, Asd2, details)
            End Select
        End Function

        ''' <summary>
        ''' Sandstone point-bearing curve. At or below the lower bound it is a constant times Asd2.
        ''' At or above the upper bound it looks up a value in a small x/y table at Asd3 and
        ''' multiplies by Asd2. In between it is a power law capped at the lower-band value.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_Sandstone(ByRef N2 As Double, ByRef Asd2 As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Asd3 As Double = N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 58051), TextDecoder.Decode("", 57572), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61384))

            If Asd3 <= BinaryResources.GetDouble(11) Then
                ' The lower band is GetDouble(88)·Asd2, the same expression used as the cap on the
                ' middle band below.
                Dim Qp3 As Double = BinaryResources.GetDouble(88) * Asd2
                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 60786), TextDecoder.Decode("", 60462), TextDecoder.Decode("", 63734), "", TextDecoder.Decode("", 61823), TextDecoder.Decode("", 58458), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 62628))
                Return Qp3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qp3 As Double = BinaryResources.GetDouble(85) * Asd2
                ' Each array has GetInt(2) elements; the assignments below place x and y values at
                ' matching indices, and Find_VALatX receives GetInt(1) as its last argument.
                Dim Qp3x(BinaryResources.GetInt(2) - 1) As Double
                Dim Qp3y(BinaryResources.GetInt(2) - 1) As Double

                Qp3x(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(93) : Qp3x(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(85) : Qp3x(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(95)
                Qp3y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(306) : Qp3y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(524) : Qp3y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(525)

                ' Qp3 is set to a constant times Asd2 before this call and is multiplied by Asd2
                ' after it, so the returned value depends on what Find_VALatX leaves in Qp3.
                GeometryHelpers.Find_VALatX(Qp3x, Qp3y, Asd3, Qp3, BinaryResources.GetInt(1))
                Qp3 *= Asd2
                details.Add_SimpleEqual(TextDecoder.Decode("", 60786), TextDecoder.Decode("", 58627), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61254))
                Return Qp3

            Else

                Dim Qp3 As Double = BinaryResources.GetDouble(526) * Asd3 ^ BinaryResources.GetDouble(527) * Asd2
                ' Math.Min caps the middle band at the lower-band value: if the power law gives
                ' more than GetDouble(88)·Asd2, the result is exactly GetDouble(88)·Asd2.
                Qp3 = Math.Min(Qp3, BinaryResources.GetDouble(88) * Asd2)

                details.Add_ThreeParameterMerge(TextDecoder.Decode("", 60786), TextDecoder.Decode("", 59797), TextDecoder.Decode("", 61474), "", "", "", "", TextDecoder.Decode("", 57964), TextDecoder.Decode("", 57820), "", "", TextDecoder.Decode("", 58051), TextDecoder.Decode("", 57572), TextDecoder.Decode("", 57651), "", Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName)

                Return Qp3

            End If

        End Function

        ''' <summary>
        ''' Hard-shale point-bearing curve. At or below the lower bound it is a constant multiple of
        ''' Asd2. At or above the upper bound it uses the same table lookup as the sandstone upper
        ''' band. The middle band uses a separate table with eight assigned pairs, and the looked-up
        ''' value is scaled by GetDouble(11)·Asd2.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_HardShale(ByRef N2 As Double, ByRef Asd2 As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Asd3 As Double = N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 58055), TextDecoder.Decode("", 63369), Math.Round(Asd3, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61381))

            If Asd3 <= BinaryResources.GetDouble(11) Then
                Dim Qp3 As Double = BinaryResources.GetDouble(528) * Asd2
                details.Add_TwoParameterMultiply(TextDecoder.Decode("", 58357), TextDecoder.Decode("", 57492), TextDecoder.Decode("", 57438), "", TextDecoder.Decode("", 63042), TextDecoder.Decode("", 59010), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 63436))
                Return Qp3

            ElseIf Asd3 >= BinaryResources.GetDouble(93) Then

                Dim Qp3 As Double = BinaryResources.GetDouble(85) * Asd2
                ' This table is identical to the sandstone upper band; a change to one is not
                ' carried over to the other.
                Dim Qp3x(BinaryResources.GetInt(2) - 1) As Double
                Dim Qp3y(BinaryResources.GetInt(2) - 1) As Double
                Qp3x(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(93) : Qp3x(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(85) : Qp3x(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(95)
                Qp3y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(306) : Qp3y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(524) : Qp3y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(525)
                GeometryHelpers.Find_VALatX(Qp3x, Qp3y, Asd3, Qp3, BinaryResources.GetInt(1))
                Qp3 *= Asd2
                details.Add_SimpleEqual(TextDecoder.Decode("", 58357), TextDecoder.Decode("", 60421), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57842))

                Return Qp3

            Else
                Dim Qp3 As Double
                ' Each array has GetInt(19) elements and eight x/y pairs are assigned below; any
                ' element left unassigned keeps the Double default.
                Dim Qp3x(BinaryResources.GetInt(19) - 1) As Double
                Dim Qp3y(BinaryResources.GetInt(19) - 1) As Double
                Qp3x(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(11) : Qp3x(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(529) : Qp3x(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(15) : Qp3x(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(15) : Qp3x(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(60) : Qp3x(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(92) : Qp3x(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(94) : Qp3x(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(93)
                Qp3y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(530) : Qp3y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(97) : Qp3y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(487) : Qp3y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(494) : Qp3y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(531) : Qp3y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(506) : Qp3y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(532) : Qp3y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(93)
                Dim i As Integer = BinaryResources.GetInt(1)
                GeometryHelpers.Find_VALatX(Qp3x, Qp3y, Asd3, Qp3, i)
                ' The middle band's table value is scaled by both GetDouble(11) and Asd2, whereas
                ' the upper band scales by Asd2 alone.
                Qp3 *= BinaryResources.GetDouble(11) * Asd2

                details.Add_SimpleEqual(TextDecoder.Decode("", 58357), TextDecoder.Decode("", 60421), Math.Round(Qp3, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57842))
                Return Qp3

            End If

        End Function

        ''' <summary>
        ''' Gives weathered-shale point bearing as one constant times the argument, unbounded;
        ''' PointBearingHighNvals_Salman passes Asd2 as that argument. The trace line carries fixed
        ''' text rather than the computed Qp3, so the returned number does not appear in details.
        ''' </summary>
        Public Shared Function PointBearingHighNvals_WeatheredShale(ByRef N2 As Double, ByRef details As FormulaFormatting.FractionBuilder) As Double

            Dim Qp3 As Double = BinaryResources.GetDouble(533) * N2

            details.Add_SimpleEqual(TextDecoder.Decode("", 63017), TextDecoder.Decode("", 63431), TextDecoder.Decode("", 60812), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 60955))

            Return Qp3

        End Function

        ''' <summary>
        ''' Point-bearing counterpart of SideShearULT_Salman. Low N uses PointBearingNsmaller100 as
        ''' in PointBearing. High N forms N2 = c/N and routes by d.RockExactType. The rock quality
        ''' is chosen into a local variable, so unlike the side-shear variant the caller's
        ''' RockQuality is left unchanged.
        ''' </summary>
        Public Shared Function PointBearingSalman(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD As Double, ByRef details As FormulaFormatting.FractionBuilder, ByRef RockQuality As Double, b_use_simplified As Boolean) As Double

            Dim ASD2 As Double = ASD * BinaryResources.GetDouble(11)
            details.Add_SimpleEqual(TextDecoder.Decode("", 60399), TextDecoder.Decode("", 62587), ASD, TextDecoder.Decode("", 62500) & CountryLookup.GeneralInfo().UnitName)

            If N < BinaryResources.GetDouble(88) Then

                Return PointBearingNsmaller100(d, N, ASD2, details)
            Else

                Dim N2 As Double = BinaryResources.GetDouble(510) / N

                'Code should handle it with detection of case when it is 0 but anyway it is protected here from case where field engineer(RQD is 0 )
                Dim MyRockQuality As Double = d.RQD
                ' The test is strict: a RockQuality exactly at the floor is treated as absent and
                ' d.RQD is used.
                If RockQuality > BinaryResources.GetDouble(8) Then MyRockQuality = RockQuality

                ' The chosen quality value enters PointBearingHighNvals_Salman as its Qu argument.
                Return PointBearingHighNvals_Salman(N2, ASD2, details, d.RockExactType, MyRockQuality, b_use_simplified)
            End If

        End Function

#End Region

#End Region 'Salman et al (2024)

#Region "Salman et al (2024) - complete"

        ''' <summary>
        ''' Computes Salman2024 side shear. Low N reproduces the SideShearULT calculation with its
        ''' own headings. High N chooses between two rock routes by b_useTexasCone_blocks. When the
        ''' flag is False, the TexasCone function is called with the real N and the flag itself, and
        ''' inside it a False flag makes Qu come from Qun_FromTCP. When True, the FromQu wrapper is
        ''' used. roeQU supplies the unit system for both routes.
        ''' </summary>
        Public Shared Function SideShearULT_Salman2024(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD As Double, ByVal isBerm As Boolean,
            ByRef details As FormulaFormatting.FractionBuilder, ByRef RockQualityRatio As Double, ByRef Uc As Double, b_useTexasCone_blocks As Boolean,
            ByRef roeQU As ProjectInfoHelper.ProjectInfo2, ByRef b_NOT_use_Simplified As Boolean) As Double

            Dim Qsn As Double

            Dim Asd2 As Double = BinaryResources.GetDouble(11) * ASD

            If N <= BinaryResources.GetDouble(88) Then

                details.Add_SimpleText(TextDecoder.Decode("", 61618))
                details.Add_SimpleText(TextDecoder.Decode("", 63303))
                Qsn = SideShearNsmaller100(d, N, Asd2, details)
                ' As in the other entry points, the berm factor only touches the low-N result.
                If isBerm Then Qsn *= BinaryResources.GetDouble(2)

            Else

                details.Add_SimpleText(TextDecoder.Decode("", 61570))

                If b_useTexasCone_blocks = False Then
                    ' The flag is forwarded unchanged, so it is always False when it reaches
                    ' Fs_RockSalman2024FromTexasCone from here.
                    Qsn = Fs_RockSalman2024FromTexasCone(d, N, RockQualityRatio, Uc, roeQU, details, b_useTexasCone_blocks, b_NOT_use_Simplified)

                Else
                    Qsn = Fs_RockSalman2024FromQu(d, RockQualityRatio, Uc, roeQU, details, b_NOT_use_Simplified)

                End If

            End If

            Return Qsn
        End Function

        ''' <summary>
        ''' Computes Salman2024 point bearing. The unscaled ASD is recorded and the scaled ASD2 is
        ''' used for low N, which goes to PointBearingNsmaller100 under a strict threshold. For high
        ''' N a local rock quality is chosen, and the flag then picks the TexasCone or FromQu route
        ''' as in SideShearULT_Salman2024. On the rock routes the result does not depend on ASD.
        ''' </summary>
        Public Shared Function PointBearingSalman2024(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef ASD As Double, ByRef details As FormulaFormatting.FractionBuilder, ByRef RockQualityRatio As Double, ByRef Uc As Double, b_useTexasCone_blocks As Boolean, ByRef roeQU As ProjectInfoHelper.ProjectInfo2, b_NOT_use_simplified As Boolean) As Double

            Dim ASD2 As Double = ASD * BinaryResources.GetDouble(11)
            details.Add_SimpleEqual(TextDecoder.Decode("", 58293), TextDecoder.Decode("", 60776), ASD, TextDecoder.Decode("", 58525) & CountryLookup.GeneralInfo().UnitName)

            If N < BinaryResources.GetDouble(88) Then

                Return PointBearingNsmaller100(d, N, ASD2, details)
            Else

                Dim N2 As Double = BinaryResources.GetDouble(510) / N

                'Code should handle it with detection of case when it is 0 but anyway it is protected here from case where field engineer(RQD is 0 )
                Dim MyRockQuality As Double = d.RQD
                ' As in PointBearingSalman, only a ratio strictly above the floor overrides d.RQD;
                ' the rock routes then apply their own fall-back to d.RQD as well.
                If RockQualityRatio > BinaryResources.GetDouble(8) Then MyRockQuality = RockQualityRatio

                If b_useTexasCone_blocks = False Then

                    Return Fb_RockSalman2024FromTexasCone(d, N, MyRockQuality, Uc, roeQU, b_useTexasCone_blocks, details, b_NOT_use_simplified)
                Else
                    Return Fb_RockSalman2024FromQu(d, MyRockQuality, Uc, roeQU, details, b_NOT_use_simplified)

                End If
            End If

        End Function

#Region "qs as using qu as main"
        ''' <summary>
        ''' Qu-driven side-shear route: delegates to Fs_RockSalman2024FromTexasCone with a fixed N
        ''' and a fixed flag value in place of the caller's, so the two routes differ only in those
        ''' two arguments.
        ''' </summary>
        Public Shared Function Fs_RockSalman2024FromQu(ByRef d As EarthPressure.SoilLayer2, ByRef RockQualityRatio As Double, ByRef Uc As Double, ByRef roeQU As ProjectInfoHelper.ProjectInfo2, ByRef details As FormulaFormatting.FractionBuilder, b_NOT_use_Simplified As Boolean) As Double
            Return Fs_RockSalman2024FromTexasCone(d, BinaryResources.GetDouble(3), RockQualityRatio, Uc, roeQU, details, BinaryResources.GetInt(0), b_NOT_use_Simplified)

        End Function

        ''' <summary>
        ''' Computes Salman2024 rock side shear. Layers with SoilType below GetInt(16), and rock
        ''' types outside the four listed codes, return the constant value held in simple. For the
        ''' listed types it derives Qsn3 from N, collects RQD, moisture content and recovery with
        ''' fall-backs, and converts units when needed. It then takes Qu from the layer or from
        ''' Qun_FromTCP, floors it, and evaluates fs_Salman2024. Any missing quality input ends
        ''' early with simple.
        ''' </summary>
        Public Shared Function Fs_RockSalman2024FromTexasCone(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef RockQualityRatio As Double, ByRef Uc As Double, ByRef roeQU As ProjectInfoHelper.ProjectInfo2, ByRef details As FormulaFormatting.FractionBuilder, b_useTexasCone_blocks As Boolean, b_NOT_use_simplified As Boolean) As Double
            If d.SoilType < BinaryResources.GetInt(16) Then
                ' The SoilType test runs before the rock-type test, so a layer with a listed rock
                ' code but a SoilType below GetInt(16) still gets this constant.
                Return BinaryResources.GetDouble(451)
            Else
                Dim simple As Double = BinaryResources.GetDouble(451)

                Select Case d.RockExactType
                    Case BinaryResources.GetInt(0), BinaryResources.GetInt(18), BinaryResources.GetInt(16), BinaryResources.GetInt(66)

                        ' This uses the same inverse-of-N form as the older side-shear path. Qsn3
                        ' later serves as the TCP input to Qun_FromTCP and as Ncor in
                        ' fs_Salman2024.
                        Dim Qsn3 As Double = BinaryResources.GetDouble(95) / N * BinaryResources.GetDouble(88)

                        ' When b_NOT_use_simplified is False the value is raised to at least
                        ' GetDouble(11); when True it is used as computed.
                        If b_NOT_use_simplified = False Then
                            Qsn3 = Math.Max(Qsn3, BinaryResources.GetDouble(11))
                        End If

                        Dim lk As Integer = d.RockExactType

                        ' The ratio argument is preferred, but a value at or below the floor falls
                        ' back to d.RQD; if that is strictly below the floor too, the method
                        ' returns simple. So an RQD exactly at the floor is accepted, while a
                        ' ratio exactly at the floor is not.
                        Dim LowestRQD As Double = RockQualityRatio
                        If LowestRQD <= BinaryResources.GetDouble(8) Then LowestRQD = d.RQD
                        If LowestRQD < BinaryResources.GetDouble(8) Then Return simple

                        ' Moisture content has no fall-back: a d.MC below the floor ends the
                        ' calculation with simple.
                        Dim LowestMC As Double = d.MC
                        If LowestMC < BinaryResources.GetDouble(8) Then Return simple

                        ' Uc is preferred over d.REC, both checked with a strict test; if neither
                        ' reaches the floor, the method returns simple.
                        Dim LowestRecAndD65 As Double = Uc
                        If LowestRecAndD65 < BinaryResources.GetDouble(8) Then LowestRecAndD65 = d.REC
                        If LowestRecAndD65 < BinaryResources.GetDouble(8) Then Return simple

                        ' The recovery input is raised to at least the chosen RQD, so a recovery
                        ' smaller than RQD is replaced by the RQD value.
                        LowestRecAndD65 = Math.Max(LowestRecAndD65, LowestRQD)

                        ' For the shale and dolomite codes, a RockQuality above GetInt(2) or an
                        ' RQD below GetDouble(87) sets lk to -1. That changes the code passed to
                        ' Qun_FromTCP and fs_Salman2024. The point-bearing counterpart makes no
                        ' such change.
                        If lk = BinaryResources.GetInt(16) Or lk = BinaryResources.GetInt(66) Then

                            If d.RockQuality > BinaryResources.GetInt(2) Then lk = -1
                            If LowestRQD < BinaryResources.GetDouble(87) Then lk = -1
                        End If

                        Dim Ws As Double = d.UnitWeightDry
                        Dim Coff As Double = BinaryResources.GetDouble(9)
                        Dim Quff As Double = d.RockQu

                        ' For unit systems above GetInt(0), unit weight is multiplied by Gravity
                        ' and Qu by SectionModulus before the empirical formulas. Coff becomes
                        ' GetDouble(9)/SectionModulus, so the final result is scaled by a factor
                        ' built on the reciprocal of that same SectionModulus.
                        If roeQU.UnitSystem > BinaryResources.GetInt(0) Then
                            Dim Units As UnitConversions.UnitConversion = Nothing
                            Units = UnitConversions.DetermineUnitConvertor(roeQU.UnitSystem, BinaryResources.GetInt(0))

                            Ws *= Units.Gravity

                            Coff = BinaryResources.GetDouble(9) / Units.SectionModulus
                            Quff *= Units.SectionModulus

                        End If

                        ' With the flag False, d.RockQu is replaced by an estimate from Qsn3, RQD,
                        ' recovery, moisture and unit weight, and the unit conversion applied to
                        ' Quff above is overwritten.
                        If b_useTexasCone_blocks = False Then
                            Quff = Qun_FromTCP(lk, Qsn3, LowestRQD, LowestRecAndD65, LowestMC, Ws, details)
                        End If

                        ' Qu, whether read or estimated, is floored at GetDouble(288) before it
                        ' enters fs_Salman2024, which uses it in products, powers and
                        ' exponentials.
                        Quff = Math.Max(Quff, BinaryResources.GetDouble(288))

                        Dim fsin As Double = fs_Salman2024(lk, Qsn3, Quff, LowestRQD, LowestRecAndD65, details)

                        ' fs is computed on the converted inputs and scaled by Coff; without
                        ' conversion, Coff stays GetDouble(9).
                        Return fsin * Coff

                    Case Else

                        Return BinaryResources.GetDouble(451)

                End Select

            End If

        End Function
#End Region

#Region "qb as using qu as main"
        ''' <summary>
        ''' Qu-driven point-bearing route: calls Fb_RockSalman2024FromTexasCone with a fixed N and a
        ''' fixed flag in place of the caller's values.
        ''' </summary>
        Public Shared Function Fb_RockSalman2024FromQu(ByRef d As EarthPressure.SoilLayer2, ByRef RockQualityRatio As Double, ByRef Uc As Double, ByRef roeQU As ProjectInfoHelper.ProjectInfo2, ByRef details As FormulaFormatting.FractionBuilder, b_NOT_use_Simplified As Boolean) As Double
            Return Fb_RockSalman2024FromTexasCone(d, BinaryResources.GetDouble(3), RockQualityRatio, Uc, roeQU, BinaryResources.GetInt(0), details, b_NOT_use_Simplified)

        End Function

        ''' <summary>
        ''' Computes Salman2024 rock point bearing, step for step like
        ''' Fs_RockSalman2024FromTexasCone. It has the same early returns of simple, the same RQD,
        ''' moisture and recovery fall-backs, and the same unit handling and Qu floor. It differs in
        ''' keeping lk as d.RockExactType for every listed type and in finishing with fb_Salman2024.
        ''' Its parameter order also differs: b_useTexasCone_blocks comes before details.
        ''' </summary>
        Public Shared Function Fb_RockSalman2024FromTexasCone(ByRef d As EarthPressure.SoilLayer2, ByRef N As Double, ByRef RockQualityRatio As Double, ByRef Uc As Double, ByRef roeQU As ProjectInfoHelper.ProjectInfo2, b_useTexasCone_blocks As Boolean, ByRef details As FormulaFormatting.FractionBuilder, b_NOT_use_simplified As Boolean) As Double
            If d.SoilType < BinaryResources.GetInt(16) Then
                Return BinaryResources.GetDouble(451)
            Else
                Dim simple As Double = BinaryResources.GetDouble(451)

                Select Case d.RockExactType
                    Case BinaryResources.GetInt(0), BinaryResources.GetInt(18), BinaryResources.GetInt(16), BinaryResources.GetInt(66)

                        ' This inverse-of-N value later serves as the TCP input to Qun_FromTCP and
                        ' as Ncor in fb_Salman2024. It is floored at GetDouble(11) unless
                        ' b_NOT_use_simplified is True.
                        Dim Qsn3 As Double = BinaryResources.GetDouble(95) / N * BinaryResources.GetDouble(88)
                        If b_NOT_use_simplified = False Then
                            Qsn3 = Math.Max(Qsn3, BinaryResources.GetDouble(11))
                        End If

                        Dim lk As Integer = d.RockExactType

                        ' The fall-back rules match the side-shear route: a ratio at or below the
                        ' floor yields to d.RQD, and any of RQD, d.MC or recovery below the floor
                        ' returns simple.
                        Dim LowestRQD As Double = RockQualityRatio
                        If LowestRQD <= BinaryResources.GetDouble(8) Then LowestRQD = d.RQD
                        If LowestRQD < BinaryResources.GetDouble(8) Then Return simple

                        Dim LowestMC As Double = d.MC
                        If LowestMC < BinaryResources.GetDouble(8) Then Return simple

                        Dim LowestRecAndD65 As Double = Uc
                        If LowestRecAndD65 < BinaryResources.GetDouble(8) Then LowestRecAndD65 = d.REC
                        If LowestRecAndD65 < BinaryResources.GetDouble(8) Then Return simple

                        ' Recovery is raised to at least the chosen RQD.
                        LowestRecAndD65 = Math.Max(LowestRecAndD65, LowestRQD)

                        Dim Ws As Double = d.UnitWeightDry
                        Dim Coff As Double = BinaryResources.GetDouble(9)
                        Dim Quff As Double = d.RockQu

                        ' The conversion matches the side-shear route: unit weight by Gravity, Qu
                        ' by SectionModulus, and the output by GetDouble(9)/SectionModulus.
                        If roeQU.UnitSystem > BinaryResources.GetInt(0) Then
                            Dim Units As UnitConversions.UnitConversion = Nothing
                            Units = UnitConversions.DetermineUnitConvertor(roeQU.UnitSystem, BinaryResources.GetInt(0))

                            Ws *= Units.Gravity

                            Coff = BinaryResources.GetDouble(9) / Units.SectionModulus
                            Quff *= Units.SectionModulus

                        End If

                        ' A False flag replaces the layer's Qu with the estimate from Qun_FromTCP.
                        If b_useTexasCone_blocks = False Then
                            Quff = Qun_FromTCP(lk, Qsn3, LowestRQD, LowestRecAndD65, LowestMC, Ws, details)
                        End If

                        Quff = Math.Max(Quff, BinaryResources.GetDouble(288))

                        ' lk is passed as the rock code; since nothing here alters it, shale and
                        ' dolomite layers reach fb_Salman2024 with their own codes.
                        Dim fbin As Double = fb_Salman2024(lk, Qsn3, Quff, LowestRQD, LowestRecAndD65, details)

                        Return fbin * Coff

                    Case Else

                        Return BinaryResources.GetDouble(451)

                End Select

            End If

        End Function
#End Region

#Region "calcs"
        ''' <summary>
        ''' Estimates a TCP value from unit weight and RQD by rock type. Limestone and types not
        ''' listed use power laws, while shale and dolomite use rational expressions. Sandstone uses
        ''' the limestone power law but returns a fixed GetDouble(95) when Ws or RQD is below its
        ''' limit, and dolomite returns the same fixed value under its own limits.
        ''' </summary>
        Public Shared Function TCP_penetrationInchesSalman(ByRef RockExactType As Integer, ByRef Ws As Double, ByRef RQD As Double, ByRef RECD65 As Double, ByRef detailsResults As FormulaFormatting.FractionBuilder) As Double
            Select Case RockExactType
                Case BinaryResources.GetInt(0) 'Limestone
                    Return BinaryResources.GetDouble(534) * Ws ^ BinaryResources.GetDouble(535) * RQD ^ BinaryResources.GetDouble(536)
                Case BinaryResources.GetInt(18) 'Sandstone
                    ' The power law is evaluated before the limit check, but when Ws or RQD is
                    ' under its limit the computed value is dropped.
                    Dim TCP As Double = BinaryResources.GetDouble(534) * Ws ^ BinaryResources.GetDouble(535) * RQD ^ BinaryResources.GetDouble(536)
                    If Ws < BinaryResources.GetDouble(90) Or RQD < BinaryResources.GetDouble(87) Then
                        Return BinaryResources.GetDouble(95)
                    End If
                    Return TCP
                Case BinaryResources.GetInt(16) 'Shale

                    ' This is the rational form (a + b·Ws + c·RQD)/(d + e·Ws + f·RQD), with all
                    ' six coefficients taken from constants.
                    Return (BinaryResources.GetDouble(537) + BinaryResources.GetDouble(538) * Ws + BinaryResources.GetDouble(539) * RQD) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(540) * Ws + BinaryResources.GetDouble(541) * RQD)

                Case BinaryResources.GetInt(66) 'Dolomite

                    Dim NAAA As Double = (BinaryResources.GetDouble(542) + BinaryResources.GetDouble(543) * Ws + BinaryResources.GetDouble(544) * RQD) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(545) * Ws + BinaryResources.GetDouble(546) * RQD)

                    ' Dolomite uses GetDouble(85) as its Ws limit where sandstone uses
                    ' GetDouble(90); the RQD limit is the same.
                    If Ws < BinaryResources.GetDouble(85) Or RQD < BinaryResources.GetDouble(87) Then

                        Return BinaryResources.GetDouble(95)
                    End If
                    Return NAAA

                Case Else

                    Return BinaryResources.GetDouble(547) * Ws ^ BinaryResources.GetDouble(548) * RQD ^ BinaryResources.GetDouble(549)

            End Select
        End Function

        ''' <summary>
        ''' Estimates Qu from TCP and layer properties by rock type. Limestone adds a constant to a
        ''' product of powers of TCP, moisture, unit weight and recovery. Sandstone and unlisted
        ''' codes use a pure product of those four powers. Shale uses TCP and RQD only. Dolomite is
        ''' inversely proportional to TCP. The Fs and Fb routes pass Qsn3 as TCP and floor the
        ''' result afterwards.
        ''' </summary>
        Public Shared Function Qun_FromTCP(ByRef RockExactType As Integer, ByRef TCP As Double, ByRef RQD As Double, ByRef RECD65 As Double, ByRef MCMC As Double, ByRef Ws As Double, ByRef detailsResults As FormulaFormatting.FractionBuilder) As Double
            Select Case RockExactType
                Case BinaryResources.GetInt(0) 'Limestone
                    Return BinaryResources.GetDouble(550) + TCP ^ BinaryResources.GetDouble(551) * MCMC ^ BinaryResources.GetDouble(552) * Ws ^ BinaryResources.GetDouble(553) * RECD65 ^ BinaryResources.GetDouble(554)
                Case BinaryResources.GetInt(18) 'Sandstone
                    Return BinaryResources.GetDouble(555) * (TCP ^ BinaryResources.GetDouble(556)) * (MCMC ^ BinaryResources.GetDouble(557)) * (Ws ^ BinaryResources.GetDouble(558)) * (RECD65 ^ BinaryResources.GetDouble(559))
                Case BinaryResources.GetInt(16) 'Shale

                    Return BinaryResources.GetDouble(560) * TCP ^ BinaryResources.GetDouble(561) * RQD ^ BinaryResources.GetDouble(562)

                Case BinaryResources.GetInt(66) 'Dolomite

                    ' Inverse in TCP: doubling TCP halves the estimate.
                    Return BinaryResources.GetDouble(563) / (TCP * BinaryResources.GetDouble(324))

                Case Else

                    Return BinaryResources.GetDouble(564) * (TCP ^ BinaryResources.GetDouble(565)) * (MCMC ^ BinaryResources.GetDouble(566)) * (Ws ^ BinaryResources.GetDouble(567)) * (RECD65 ^ BinaryResources.GetDouble(568))

            End Select

        End Function

        ''' <summary>
        ''' Selects the fs correlation by comparing the rock code, as a Double, with GetDouble
        ''' constants. Every branch splits on Ncor below the floor: below it, fs depends on Qun2,
        ''' with recovery and RQD in some cases. Otherwise it depends on Ncor together with some of
        ''' Qun2, recovery and RQD. The callers pass lk, Qsn3 and the floored Qu.
        ''' </summary>
        Public Shared Function fs_Salman2024(ByRef RockExactType As Double, ByRef Ncor As Double, ByRef Qun2 As Double, ByRef RQD As Double, ByRef RECD65 As Double, ByRef detailsResults As FormulaFormatting.FractionBuilder) As Double

            Select Case RockExactType
                ' Below the floor, this is a ratio of the product Qun2·RECD65·RQD to a linear sum
                ' of the same terms; above it, it is a power law in Ncor and RQD shared with the
                ' next case.
                Case BinaryResources.GetDouble(9)

                    If Ncor < BinaryResources.GetDouble(8) Then
                        Return BinaryResources.GetDouble(569) * (Qun2 * RECD65 * RQD) / (BinaryResources.GetDouble(570) + BinaryResources.GetDouble(571) * Qun2 + BinaryResources.GetDouble(572) * RECD65 + BinaryResources.GetDouble(573) * RQD)
                    Else
                        Return BinaryResources.GetDouble(574) * Ncor ^ BinaryResources.GetDouble(551) * RQD ^ BinaryResources.GetDouble(575)
                    End If

                Case BinaryResources.GetDouble(94)
                    If Ncor < BinaryResources.GetDouble(8) Then
                        Return BinaryResources.GetDouble(576) * Qun2 * RECD65 * RQD / (BinaryResources.GetDouble(577) + BinaryResources.GetDouble(578) * Qun2 + BinaryResources.GetDouble(579) * RECD65 + BinaryResources.GetDouble(580) * RQD)
                    Else
                        Return BinaryResources.GetDouble(574) * Ncor ^ BinaryResources.GetDouble(551) * RQD ^ BinaryResources.GetDouble(575)
                    End If

                ' Two codes share this branch. The low-Ncor form is a/(k + b·exp(−c·Qun2)) and
                ' depends on Qun2 alone. The other form is a weighted sum of GetDouble(11) powers
                ' of Ncor, Qun2, recovery and RQD, plus a constant.
                Case BinaryResources.GetDouble(60), BinaryResources.GetDouble(318)
                    If Ncor < BinaryResources.GetDouble(8) Then
                        Return BinaryResources.GetDouble(581) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(582) * Math.Exp(-BinaryResources.GetDouble(583) * Qun2))
                    Else
                        Return BinaryResources.GetDouble(584) * Ncor ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(585) * Qun2 ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(586) * RECD65 ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(587) * RQD ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(588)
                    End If

                ' Codes not matched above use a form in Qun2 alone, a constant times a power base
                ' raised to Qun2 times a power of Qun2, or a ratio of powers of Ncor, recovery and
                ' RQD to a linear sum of them.
                Case Else

                    If Ncor < BinaryResources.GetDouble(8) Then
                        Return BinaryResources.GetDouble(589) * (BinaryResources.GetDouble(590) ^ Qun2) * (Qun2 ^ BinaryResources.GetDouble(591))
                    Else
                        Return (Ncor ^ BinaryResources.GetDouble(11) * RECD65 ^ BinaryResources.GetDouble(11) * RQD ^ BinaryResources.GetDouble(11)) / (BinaryResources.GetDouble(592) + BinaryResources.GetDouble(593) * Ncor + BinaryResources.GetDouble(594) * RECD65 + BinaryResources.GetDouble(595) * RQD)
                    End If

            End Select

        End Function

        ''' <summary>
        ''' Selects the fb correlation among three rock-code branches, each split on Ncor below the
        ''' floor. A code matching none of the three leaves the function without a Return, so it
        ''' yields the Double default.
        ''' </summary>
        Public Shared Function fb_Salman2024(ByRef RockExactType As Double, ByRef Ncor As Double, ByRef Qun2 As Double, ByRef RQD As Double, ByRef RECD65 As Double, ByRef detailsResults As FormulaFormatting.FractionBuilder) As Double

            Select Case RockExactType
                Case BinaryResources.GetDouble(9)
                    If Ncor < BinaryResources.GetDouble(8) Then
                        ' Depends on Qun2 alone, through exp(c/Qun2) times a constant.
                        Return BinaryResources.GetDouble(596) * Math.Exp(BinaryResources.GetDouble(597) / Qun2)
                    Else
                        Return BinaryResources.GetDouble(599) * Ncor ^ BinaryResources.GetDouble(600)
                    End If

                Case BinaryResources.GetDouble(94)
                    If Ncor < BinaryResources.GetDouble(8) Then

                        ' Linear in Qun2: doubling the floored Qu doubles fb, and the next case
                        ' uses the same coefficient.
                        Return BinaryResources.GetDouble(101) * Qun2
                    Else
                        ' This is a ratio of the product Ncor·RECD65·RQD to a linear sum of the
                        ' same three terms, with constants separate from the following case.
                        Return BinaryResources.GetDouble(601) * (Ncor * RECD65 * RQD) / (BinaryResources.GetDouble(602) + BinaryResources.GetDouble(603) * Ncor + BinaryResources.GetDouble(604) * RECD65 + BinaryResources.GetDouble(605) * RQD)
                    End If

                Case BinaryResources.GetDouble(60)
                    If Ncor < BinaryResources.GetDouble(8) Then

                        Return BinaryResources.GetDouble(101) * Qun2
                    Else
                        Return BinaryResources.GetDouble(606) * (Ncor * RECD65 * RQD) / (BinaryResources.GetDouble(607) + BinaryResources.GetDouble(608) * Ncor + BinaryResources.GetDouble(609) * RECD65 + BinaryResources.GetDouble(610) * RQD)
                    End If

            End Select

        End Function
#End Region

#End Region 'Salman et al (2024)

    End Class

End Module
