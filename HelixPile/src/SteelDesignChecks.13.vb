' Classifies a steel beam section for LRFD compactness. It compares width-to-thickness ratios
' against limits that scale with E/Fy, then reports the result as ByRef integer codes plus a
' running list of report lines. LRFD_13_IsCompact chooses at most one of three branches from
' sect.Type: an open-shape group that also takes custom sections, a pipe branch, and a box/HSS
' branch. Each branch computes a ratio and its limits, appends them (rounded to GetInt(2) places)
' to ListOfLRFDSteps, and sets one code for the plain-shape check and one for the 'noshape' check.
' The caller must pass an existing list, because lines are only appended to it. The return value
' is the larger of the two '_shape' codes, while the four ByRef codes keep the detail.
Partial Module SteelDesignChecks
Partial Public Class BeamChecker

    ''' <summary>
    ''' Both '_shape' outputs are overwritten on entry. The two '_noshape' outputs are written only
    ''' inside a matching branch, so for a Type that no branch matches they return whatever the
    ''' caller passed in. All thresholds and band codes come from BinaryResources, so changing an
    ''' index changes the classification of every section of that kind.
    ''' </summary>
    Public Function LRFD_13_IsCompact(ByRef sect As SteelBeamXml.SteelBeamSection, CC As Double,
                                      ByRef flange_reduction_shape As Integer,
                                      ByRef flange_reduction_noshape As Integer,
                                      ByRef web_reduction_web_tapered_shape As Integer,
                                      ByRef web_reduction_web_tapered_noshape As Integer,
                                      ByRef ListOfLRFDSteps As List(Of String)) As Integer

        '--------------------------------------------------------------
        '-------Reduction Factors based on Shape Compactness-----------
        '----DESIGN BENDING COMPRESSION FLANGE SLENDERNESS-------------
        web_reduction_web_tapered_shape = BinaryResources.GetInt(1)

        ' These two defaults are what the return value sees for a section type that no branch
        ' touches, and for a pipe whose ratio exceeds its first limit.
        flange_reduction_shape = BinaryResources.GetInt(1)

        ' The same flange and web checks run for Type codes GetInt(1), GetInt(2) and GetInt(21),
        ' and for any custom section whatever its Type. Or evaluates every operand, which does no
        ' harm here because none of the comparisons has a side effect.
        If sect.Type = BinaryResources.GetInt(1) Or sect.Type = BinaryResources.GetInt(2) Or sect.IsCustom Or sect.Type = BinaryResources.GetInt(21) Then
            ' Each report line is framed by the same decoded prefix and suffix pieces, so the
            ' caller gets entries in the order the computation runs.
            Dim studtitle As String = TextDecoder.Decode("", 62632)
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            Dim b_True4 As Double
            ' Only Type GetInt(2) scales bf/tf by GetDouble(9); every other member of this group
            ' uses GetDouble(17). A zero tf with a nonzero bf makes the ratio infinite, which
            ' places it in the highest band of each later test.
            If sect.Type = BinaryResources.GetInt(2) Then
                '4. For flanges of channels..i.e bf = b

                b_True4 = BinaryResources.GetDouble(9) * sect.bf / sect.tf
            Else
                b_True4 = BinaryResources.GetDouble(17) * sect.bf / sect.tf
            End If

            ' The two report lines differ only in the decoded middle piece chosen by type; the
            ' rounded ratio is formatted the same way in both.
            If sect.Type = BinaryResources.GetInt(2) Then
                studtitle = TextDecoder.Decode("", 63657) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62082) &
                    Math.Round(b_True4, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60505)
                ListOfLRFDSteps.Add(TextDecoder.Decode("", 60184) & studtitle & TextDecoder.Decode("", 60763))
            Else
                studtitle = TextDecoder.Decode("", 63657) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62636) &
                    Math.Round(b_True4, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60505)
                ListOfLRFDSteps.Add(TextDecoder.Decode("", 60184) & studtitle & TextDecoder.Decode("", 60763))
            End If

            '------------------------------------------
            Dim plamdaPf = BinaryResources.GetDouble(967) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)
            ' plamdaPf is GetDouble(967) times E/Fy raised to GetDouble(17). For example, E =
            ' 29000 and Fy = 50 give E/Fy = 580, so the limit is GetDouble(967) times 580 to that
            ' power.
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58967) &
                                Math.Round(plamdaPf, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60668))

#Region "For flange bending Noshape"
            ' Two-band flange test: a ratio at or below plamdaPf gives GetInt(1), and anything
            ' above gives GetInt(3), with no middle band. The code goes into
            ' web_reduction_web_tapered_shape, which is one of the two values compared at the
            ' return.
            If b_True4 <= plamdaPf Then   ' b_True4 is the width to thickness ratio
                web_reduction_web_tapered_shape = BinaryResources.GetInt(1)
                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57703)
            Else
                web_reduction_web_tapered_shape = BinaryResources.GetInt(3)
                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59391) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59644)
            End If
            ' studtitle holds the verdict text from whichever arm ran, so this Add must stay after
            ' the If block.
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            '-----------------------------------------------------
            studtitle = TextDecoder.Decode("", 61259)
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

#End Region

#Region "For Flange Bending Shape"
            ' A second pair of flange limits drives the three-band 'noshape' test, using the same
            ' GetDouble(17) exponent on E/Fy as plamdaPf.
            Dim plamdaPby = BinaryResources.GetDouble(968) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17) ' plambdaP is lambda_p for flange in local buckling
            Dim plambdaRf = BinaryResources.GetDouble(9) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)

            'get flange ratios for laterally stiff flanges according to Table B4.1b

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60589) &
                                Math.Round(plamdaPby, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58855))

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60167) &
                                Math.Round(plambdaRf, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58893))

            ' At or below plamdaPby gives GetInt(1), above it up to plambdaRf gives GetInt(0), and
            ' above plambdaRf gives GetInt(3). b_True4 <= plambdaRf = True parses as (b_True4 <=
            ' plambdaRf) = True, so a ratio exactly equal to plambdaRf stays in the middle band.
            ' The last arm is an ElseIf, so a NaN ratio (bf and tf both zero) matches no arm, and
            ' the code and studtitle keep their earlier values.
            If b_True4 <= plamdaPby Then   ' b_True4 is the width to thickness ratio
                web_reduction_web_tapered_noshape = BinaryResources.GetInt(1) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62189)
            ElseIf b_True4 > plamdaPby And b_True4 <= plambdaRf = True Then
                web_reduction_web_tapered_noshape = BinaryResources.GetInt(0)
                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60072) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58137)
            ElseIf b_True4 > plambdaRf Then
                web_reduction_web_tapered_noshape = BinaryResources.GetInt(3) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59391) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60936)
            End If
#End Region
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            '---------------------------------------------------------------

            '===============DESIGN WEB COMPRESSION BENDING SLENDERNESS=========
            studtitle = TextDecoder.Decode("", 57835)
            ' The web section of the report begins here, and its lines follow the flange lines in
            ' the list.
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            '------------------------------------------------------
            'Determine width to thickness ratio for web.
            Dim b_True5 = (sect.D - sect.k * BinaryResources.GetDouble(11)) / sect.tw

            ' b_True5 is D less k scaled by GetDouble(11), divided by tw. The web limit plamdaRw
            ' uses the same E/Fy form with GetDouble(969).
            Dim plamdaRw = BinaryResources.GetDouble(969) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)  'plambdaR is lambda_r for web

            studtitle = TextDecoder.Decode("", 63586) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62453) &
                Math.Round(b_True5, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60505)
            ' Ratio lines use a different decoded wrapper (60184/60763) from verdict and limit
            ' lines, so the report can tell them apart.
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 60184) & studtitle & TextDecoder.Decode("", 60763))

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62455) &
                                Math.Round(plamdaRw, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61299))

            ' Two-band web test. Its code is written to flange_reduction_shape, the other value
            ' that Math.Max compares at the return, so the web result feeds the returned code
            ' together with the flange result.
            If b_True5 <= plamdaRw Then   ' b_True5 is the width to thickness ratio
                flange_reduction_shape = BinaryResources.GetInt(1) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60783)
            Else
                flange_reduction_shape = BinaryResources.GetInt(3) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59391) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63239)
            End If
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            studtitle = TextDecoder.Decode("", 62231)
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            '---------------------------------------------------------------------
            '------------------unStiffened Elements(stems)------------------------

            Dim plamdaRf2 = BinaryResources.GetDouble(445) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)
            ' Both limits are compared against the web ratio b_True5, and together they decide
            ' flange_reduction_noshape.
            Dim plamdaPf2 = BinaryResources.GetDouble(973) * (sect.E / sect.Fy) ^ BinaryResources.GetDouble(17)

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59463) &
                                Math.Round(plamdaPf2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60804))

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60258) &
                                Math.Round(plamdaRf2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60804))

            ' Same three-band pattern as the flange 'noshape' test, with the middle band including
            ' plamdaRf2. The slender arm reuses the verdict text of the two-band web test (63239).
            If b_True5 <= plamdaPf2 Then   ' b_True5 is the width to thickness ratio
                flange_reduction_noshape = BinaryResources.GetInt(1) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61818)
            ElseIf b_True5 > plamdaPf2 And b_True5 <= plamdaRf2 = True Then
                flange_reduction_noshape = BinaryResources.GetInt(0)
                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60072) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59448)
            ElseIf b_True5 > plamdaRf2 Then
                flange_reduction_noshape = BinaryResources.GetInt(3) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59391) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63239)
            End If
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            '----------------------------------------------------------
        End If

#Region "Pipe table B4.1a"
        ' Pipe branch: the ratio is D over wall thickness tP, and the limits scale E/Fy linearly
        ' with no exponent. For example, D = 10 and tP = 0.25 give 40, and E = 29000 with Fy = 50
        ' give 580, so pplamdaP is GetDouble(970) times 580.
        If sect.Type = BinaryResources.GetInt(0) Then
            Dim studtitle As String = TextDecoder.Decode("", 58658)
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            Dim b_True4 = sect.D / sect.tP  ' u need to input d or duct dia.,wall thickness...units in inches
            Dim pplamdaP = BinaryResources.GetDouble(970) * sect.E / sect.Fy

            studtitle = TextDecoder.Decode("", 61605) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63094) &
                Math.Round(sect.D, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63088) &
                Math.Round(sect.tP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63040) &
                Math.Round(b_True4, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            studtitle = TextDecoder.Decode("", 61516) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62146) & Math.Round(pplamdaP, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            If b_True4 <= pplamdaP Then
                ' Only a ratio at or below pplamdaP changes the '_shape' codes, setting both to
                ' GetInt(0). A larger ratio leaves the GetInt(1) defaults from the top in place,
                ' since there is no middle or slender arm.
                flange_reduction_shape = BinaryResources.GetInt(0) : web_reduction_web_tapered_shape = BinaryResources.GetInt(0) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62507)
            End If

            studtitle = TextDecoder.Decode("", 62041)

            ' The second pair of pipe limits, also linear in E/Fy, feeds the three-band 'noshape'
            ' test below.
            Dim plamdaPr = BinaryResources.GetDouble(827) * sect.E / sect.Fy
            Dim plamdaR = BinaryResources.GetDouble(146) * sect.E / sect.Fy
            studtitle = TextDecoder.Decode("", 61753) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62965) & Math.Round(plamdaPr, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))


            studtitle = TextDecoder.Decode("", 61753) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62878) & Math.Round(plamdaR, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            ' Unlike the open-shape tests, the upper bound is a strict <, so a ratio exactly equal
            ' to plamdaR falls to the Else arm and gets GetInt(3). The Else arm also catches a NaN
            ' ratio.
            If b_True4 <= plamdaPr Then
                flange_reduction_noshape = BinaryResources.GetInt(1) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58332)
            ElseIf b_True4 > plamdaPr And b_True4 < plamdaR Then
                flange_reduction_noshape = BinaryResources.GetInt(0)

                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60072) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61122)
            Else
                flange_reduction_noshape = BinaryResources.GetInt(3) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59391) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63727)
            End If
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            ' A pipe has a single ratio, so the web 'noshape' code copies the flange one and the
            ' two can never differ.
            web_reduction_web_tapered_noshape = flange_reduction_noshape
        End If
#End Region

#Region "Table B4.1a Box and HSS"
        ' Box/HSS branch: it uses the same D/tP ratio as the pipe, but its limits scale
        ' Math.Sqrt(E/Fy). With E = 29000 and Fy = 50 that root is about 24.08, so pplamdaP is
        ' GetDouble(974) times 24.08 and pplamdaR is GetDouble(52) times 24.08.
        If sect.Type = BinaryResources.GetInt(3) Then
            Dim studtitle As String = TextDecoder.Decode("", 59901)

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            Dim b_True4 = sect.D / sect.tP  ' u need to input d or duct dia.,wall thickness...units in inches
            Dim pplamdaP = BinaryResources.GetDouble(974) * Math.Sqrt(sect.E / sect.Fy)
            Dim pplamdaR = BinaryResources.GetDouble(52) * Math.Sqrt(sect.E / sect.Fy)

            studtitle = TextDecoder.Decode("", 61605) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63094) &
                Math.Round(sect.D, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63088) &
                Math.Round(sect.tP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63040) &
                Math.Round(b_True4, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63488) & Math.Round(pplamdaP, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60676) & Math.Round(pplamdaR, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            ' Three bands with a strict upper bound, as in the pipe branch: GetInt(1) up to
            ' pplamdaP, GetInt(0) strictly between the limits, and GetInt(3) from pplamdaR upward
            ' or for NaN.
            If b_True4 <= pplamdaP Then
                flange_reduction_shape = BinaryResources.GetInt(1) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61158)
            ElseIf b_True4 > pplamdaP And b_True4 < pplamdaR Then
                flange_reduction_shape = BinaryResources.GetInt(0)

                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60072) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63234)
            Else
                flange_reduction_shape = BinaryResources.GetInt(3) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60854)
            End If
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            ' Copying the code makes both Math.Max inputs equal, so for a box section the return
            ' value is just flange_reduction_shape.
            web_reduction_web_tapered_shape = flange_reduction_shape

            studtitle = TextDecoder.Decode("", 59675)

            ' The 'noshape' limits also use Math.Sqrt(E/Fy), with GetDouble(975) and
            ' GetDouble(445) as multipliers.
            Dim plamdaPr = BinaryResources.GetDouble(975) * Math.Sqrt(sect.E / sect.Fy)
            Dim plamdaR = BinaryResources.GetDouble(445) * Math.Sqrt(sect.E / sect.Fy)
            studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63168) & Math.Round(plamdaPr, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62977) & Math.Round(plamdaR, BinaryResources.GetInt(2))
            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))

            ' Same band boundaries as the 'shape' test above; only the multipliers and the decoded
            ' verdict pieces differ.
            If b_True4 <= plamdaPr Then
                flange_reduction_noshape = BinaryResources.GetInt(1) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58633)
            ElseIf b_True4 > plamdaPr And b_True4 < plamdaR Then
                flange_reduction_noshape = BinaryResources.GetInt(0)

                studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60072) &
                    GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61181)

            Else
                flange_reduction_noshape = BinaryResources.GetInt(3) : studtitle = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61437) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60085)
            End If

            ListOfLRFDSteps.Add(TextDecoder.Decode("", 61187) & studtitle & TextDecoder.Decode("", 60668))
            ' As for the pipe, the web 'noshape' code mirrors the flange code.
            web_reduction_web_tapered_noshape = flange_reduction_noshape
        End If

#End Region

        ' Returns the larger of the two '_shape' codes, so which band counts as worse depends on
        ' the integers stored at GetInt(0), GetInt(1) and GetInt(3). For a section type no branch
        ' matches, both inputs still hold the GetInt(1) defaults.
        Return Math.Max(flange_reduction_shape, web_reduction_web_tapered_shape)
    End Function

End Class
End Module
