Partial Module SteelDesignChecks


    Partial Public Class BeamChecker


        ''' <summary>
        ''' Classifies an H-Beam Flange in Weak Axis Bending and Compression
        ''' </summary>
        Public Function EC7_Classify_FlangeWeakAxialAndBending(ByRef Beam As SteelBeamXml.SteelBeamSection,
        ByRef Axial As Double, ByRef M_UnsupportedLength As Double, ByRef M_UnsupportedLength_Torsional As Double,
        ByRef Moment As Double, ByRef mat As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Integer

            ' MethodsCheck is fixed to a stored integer, so the later branch on it takes the same
            ' path on every call.
            Dim MethodsCheck As Integer = BinaryResources.GetInt(0)
            ' CalcsReport and report refer to the same builder, so text from the helper calls
            ' below interleaves with this method's own lines.
            Dim CalcsReport As FormulaFormatting.FractionBuilder = report

            Dim FlangeRatio As Double
            Dim Temp As Double
            Dim PlasticDamageLimit As Double
            Dim Rtemp As Double

            Dim ClassCodeTemp As Integer
            Dim UnitSystemTemp As Integer
            Dim NewtonsPerMmSquared As Double
            Dim KcFactorTemp As Double
            Dim FlangeKcValue As Double

            ' The heading is written before the neutral-axis helper runs; the helper itself writes
            ' nothing.
            CalcsReport.Add_SimpleText(TextDecoder.Decode("", 58874))

            'Calc Limits
            Dim Z_NA_Plastic As Double = EC7_Return_Hbeam_WeakNA_Plastic(Beam, M_UnsupportedLength, Moment, mat, PlasticDamageLimit)

            ' Z_NA_Plastic comes from the quadratic solved in EC7_Return_Hbeam_WeakNA_Plastic, or
            ' that helper's stored fallback values. The branch below converts it into Temp, the
            ' divisor of both buckling limits.
            CalcsReport.Add_SimpleEqual(TextDecoder.Decode("", 58570) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58928),
                                        Math.Round(Z_NA_Plastic, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63126))

            ' Z_NA_Plastic at or above the stored threshold is subtracted from one constant, below
            ' it from another. Temp is therefore measured from whichever side the threshold places
            ' it on.
            If Z_NA_Plastic >= BinaryResources.GetDouble(17) Then
                Temp = (BinaryResources.GetDouble(9) - Z_NA_Plastic)
                CalcsReport.Add_TwoParameterSubtract(TextDecoder.Decode("", 62482) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), TextDecoder.Decode("", 61613), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58928), Math.Round(Temp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57697))
            Else
                Temp = (BinaryResources.GetDouble(17) - Z_NA_Plastic)
                CalcsReport.Add_TwoParameterSubtract(TextDecoder.Decode("", 57793) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), TextDecoder.Decode("", 59018), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58928), Math.Round(Temp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57697))
            End If


            ' Rank Flange Element

            ClassCodeTemp = BinaryResources.GetInt(0)
            ' The unit index comes from mat rather than a parameter. A non-reference index
            ' rescales the base constant through MaterialTable, as in the other classification
            ' checks.
            UnitSystemTemp = mat.UnitSystem
            NewtonsPerMmSquared = BinaryResources.GetDouble(1017)
            If UnitSystemTemp <> BinaryResources.GetInt(3) Then
                NewtonsPerMmSquared *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(UnitSystemTemp - BinaryResources.GetInt(0)).d
            End If

            ' KcFactorTemp is the square root of the converted constant over Axial. All three
            ' limits scale with it.
            KcFactorTemp = Math.Sqrt(NewtonsPerMmSquared / Axial)

            Dim BucklingLimit_PlasticDamage As Double
            Dim BucklingLimit_ElasticBuckling As Double

            ' A nonzero MethodsCheck divides both limits by Temp; zero divides them by Temp·√Temp.
            ' The report call in each branch matches the formula used.
            If MethodsCheck <> 0 Then

                BucklingLimit_PlasticDamage = BinaryResources.GetDouble(690) * KcFactorTemp / Temp
                BucklingLimit_ElasticBuckling = BinaryResources.GetDouble(85) * KcFactorTemp / Temp

                CalcsReport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61198), TextDecoder.Decode("", 62310), TextDecoder.Decode("", 58256) & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), "", Math.Round(BucklingLimit_PlasticDamage, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57697), Math.Round(BinaryResources.GetDouble(690) * KcFactorTemp, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Temp, BinaryResources.GetInt(15)))
                CalcsReport.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57760), TextDecoder.Decode("", 59422), TextDecoder.Decode("", 63251) & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), "", Math.Round(BucklingLimit_ElasticBuckling, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57697), Math.Round(BinaryResources.GetDouble(85) * KcFactorTemp, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Temp, BinaryResources.GetInt(15)))

            Else

                BucklingLimit_PlasticDamage = BinaryResources.GetDouble(690) * KcFactorTemp / (Temp * Math.Sqrt(Temp))
                BucklingLimit_ElasticBuckling = BinaryResources.GetDouble(85) * KcFactorTemp / (Temp * Math.Sqrt(Temp))

                CalcsReport.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 61198), TextDecoder.Decode("", 62310), TextDecoder.Decode("", 58256) & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), TextDecoder.Decode("", 59018), Math.Round(BucklingLimit_PlasticDamage, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63617), Math.Round(BinaryResources.GetDouble(690) * KcFactorTemp, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Temp, BinaryResources.GetInt(2)), BinaryResources.GetDouble(17), Math.Round(Temp, BinaryResources.GetInt(2)))
                CalcsReport.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 57760), TextDecoder.Decode("", 59422), TextDecoder.Decode("", 63251) & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61746), TextDecoder.Decode("", 59018), Math.Round(BucklingLimit_ElasticBuckling, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63617), Math.Round(BinaryResources.GetDouble(85) * KcFactorTemp, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Temp, BinaryResources.GetInt(2)), BinaryResources.GetDouble(17), Math.Round(Temp, BinaryResources.GetInt(2)))

            End If

            ' FlangeKcValue is the smallest outstand buckling coefficient from
            ' EC7_Return_FlangeKc. That call also appends its edge-stress and coefficient steps to
            ' report.
            FlangeKcValue = EC7_Return_FlangeKc(Beam, Moment, M_UnsupportedLength, M_UnsupportedLength_Torsional, mat, report)
            ' Rtemp, the third limit, grows with the square root of the governing coefficient. A
            ' flange with a lower coefficient therefore reaches the last ranking branch at a
            ' smaller ratio.
            Rtemp = BinaryResources.GetDouble(326) * KcFactorTemp * Math.Sqrt(FlangeKcValue)
            CalcsReport.Add_TwoParameterMultiplyLastParenthesesPower(TextDecoder.Decode("", 58467), TextDecoder.Decode("", 60568), TextDecoder.Decode("", 62311), "", GeometryHelpers.ConfigTextTwelve, "", "", "", TextDecoder.Decode("", 57843), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59018), Math.Round(Rtemp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63126))

            ' The ratio formula per section type is identical to
            ' EC7_Classify_FlangeClass_Compression. Both checks measure the flange the same way.
            If Beam.Type = BinaryResources.GetInt(2) Then
                FlangeRatio = (Beam.bf - (Beam.k - Beam.tf) - Beam.tw) / Beam.tf
                CalcsReport.Add_SimpleText(TextDecoder.Decode("", 59759) & Math.Round(FlangeRatio, BinaryResources.GetInt(2)))
            Else
                FlangeRatio = (BinaryResources.GetDouble(17) * Beam.bf - (Beam.k - Beam.tf) - BinaryResources.GetDouble(17) * Beam.tw) / Beam.tf
                CalcsReport.Add_SimpleText(TextDecoder.Decode("", 59386) & Math.Round(FlangeRatio, BinaryResources.GetInt(2)))
            End If

            ' First-match ranking compares against the plastic, elastic and Rtemp limits in turn.
            ' Each test pairs a lower bound with a 1/0 flag compared to a stored integer.
            If FlangeRatio > BucklingLimit_PlasticDamage And If(FlangeRatio <= BucklingLimit_ElasticBuckling, 0, 1) = BinaryResources.GetInt(1) Then
                ClassCodeTemp = BinaryResources.GetInt(3)
                CalcsReport.Add_SimpleText(TextDecoder.Decode("", 62232))
            ElseIf FlangeRatio > BucklingLimit_ElasticBuckling And If(FlangeRatio <= Rtemp, 0, 1) = BinaryResources.GetInt(1) Then
                ClassCodeTemp = BinaryResources.GetInt(2)
                CalcsReport.Add_SimpleText(TextDecoder.Decode("", 58320))
            ElseIf FlangeRatio > Rtemp Then
                ClassCodeTemp = BinaryResources.GetInt(15)
                CalcsReport.Add_SimpleText(TextDecoder.Decode("", 59660))
            Else
                CalcsReport.Add_SimpleText(TextDecoder.Decode("", 62436))

            End If

            ' ClassCodeTemp stays at its initial value when FlangeRatio exceeds none of the
            ' limits.
            Return ClassCodeTemp
        End Function

        ''' <summary>
        ''' Solves a quadratic in the neutral-axis position. Its coefficients mix flange terms, web
        ''' terms and the ratio Axial·Lcg/Moment. It returns one root, or stored fallback values
        ''' when Moment is zero or the solver fails. PlasticDamageLimit is an output set only when a
        ''' root is found.
        ''' </summary>
        Public Function EC7_Return_Hbeam_WeakNA_Plastic(ByRef Beam As SteelBeamXml.SteelBeamSection,
                                         ByRef Axial As Double, ByRef Moment As Double, ByRef fy As ProjectInfoHelper.ProjectInfo2,
                                         ByRef PlasticDamageLimit As Double) As Double

            ' This value is returned unchanged when Solve_Quadratic returns False.
            Dim Rtemp As Double = BinaryResources.GetDouble(3)

            ' PlasticDamageLimit is reset first, so callers get this value whenever no root is
            ' found.
            PlasticDamageLimit = BinaryResources.GetDouble(8)
            ' Zero Moment is handled first because both lower-order coefficients divide Axial·Lcg
            ' by Moment.
            If Moment = BinaryResources.GetDouble(8) Then
                Rtemp = BinaryResources.GetDouble(17)
            Else

                Dim Lcg As Double = fy.Scale
                ' Acw is the section depth less a scaled flange thickness. It appears in every web
                ' term below.
                Dim Acw As Double = Beam.D - BinaryResources.GetDouble(11) * Beam.tf
                Dim Afg As Double = BinaryResources.GetDouble(11) * Beam.tf * Beam.bf ^ BinaryResources.GetDouble(11)

                ' AxialTerm and QuadTerm both include Axial·Lcg/Moment, so the root moves as the
                ' axial-to-moment ratio changes.
                Dim AxialTerm As Double = Beam.tw * Acw * Beam.bf - BinaryResources.GetDouble(11) * Beam.tf * Beam.bf ^ BinaryResources.GetDouble(11) - Axial * Lcg / Moment * BinaryResources.GetDouble(92) * Beam.tf * Beam.bf
                Dim QuadTerm As Double = BinaryResources.GetDouble(392) * Beam.tw * Acw * Beam.bf + Beam.tf * Beam.bf ^ BinaryResources.GetDouble(11) + Axial * Lcg / Moment * (BinaryResources.GetDouble(15) * Beam.tf * Beam.bf - Beam.tw * Acw)

                Dim QuadraticOut1 As Double
                Dim QuadraticOut2 As Double

                ' Afg, AxialTerm and QuadTerm are passed as coefficients, and the two roots come
                ' back through the ByRef outputs. The result is used only when the solver returns
                ' True.
                If GeometryHelpers.Solve_Quadratic(QuadraticOut1, QuadraticOut2, Afg, AxialTerm, QuadTerm) Then
                    ' QuadraticOut1 is kept only when it lies strictly between the two stored
                    ' bounds; otherwise QuadraticOut2 is taken.
                    If (QuadraticOut1 > BinaryResources.GetDouble(8) And QuadraticOut1 < BinaryResources.GetDouble(9)) Then
                        Rtemp = QuadraticOut1
                    Else
                        Rtemp = QuadraticOut2
                    End If

                    ' PlasticDamageLimit divides Moment by a flange term linear in Rtemp plus the
                    ' web term tw·Acw.
                    PlasticDamageLimit = Moment / ((BinaryResources.GetDouble(11) * Beam.tf * Beam.bf * (BinaryResources.GetDouble(43) * Rtemp - BinaryResources.GetDouble(11))) + (Beam.tw * Acw))
                End If

            End If

            ' The result is one of: the root, the zero-moment value, or the initial value.
            Return Rtemp

        End Function

        ''' <summary>
        ''' Computes flange edge stresses for two states. Sigma_E adds the Sxx moment term and
        ''' Sigma_S subtracts it, and both add a weak-axis term sf·Zg·Lcg/Iyy. Each outstand's pair
        ''' of edge stresses goes to EC7_EN1993_1_5_Buckling_Kc_Outstand, and the smallest
        ''' coefficient is returned. No return type is declared, so callers receive it as Object.
        ''' </summary>
        Public Function EC7_Return_FlangeKc(ByRef Beam As SteelBeamXml.SteelBeamSection,
                                         ByRef Axial As Double, ByRef Zg As Double, ByRef Moment As Double, ByRef mat As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder)

            ' All three arrays share one upper bound and are indexed by the same stored integers.
            Dim Sigma_E(BinaryResources.GetInt(15) - 1) As Double
            Dim Sigma_S(BinaryResources.GetInt(15) - 1) As Double
            Dim sf(BinaryResources.GetInt(15) - 1) As Double
            ' Lcg scales both moment terms, as FyLimit does in the compression-and-bending check.
            Dim Lcg As Double = mat.Scale

            Dim subreport = report

            subreport.Add_SimpleText(TextDecoder.Decode("", 59980))

            ' The entries of sf are signed offsets: two flange tips at ±bf over a stored divisor,
            ' and two inner edges at ±(tw over that divisor + (k - tf)). The outstands mirror each
            ' other about the web.
            sf(BinaryResources.GetInt(1)) = -Beam.bf / BinaryResources.GetDouble(11)
            sf(BinaryResources.GetInt(0)) = -Beam.tw / BinaryResources.GetDouble(11) - (Beam.k - Beam.tf)
            sf(BinaryResources.GetInt(3)) = Beam.tw / BinaryResources.GetDouble(11) + (Beam.k - Beam.tf)
            sf(BinaryResources.GetInt(2)) = Beam.bf / BinaryResources.GetDouble(11)

            ' The loop starts at one stored index and steps by another while c stays within a
            ' third. Each pass fills Sigma_E(c) and Sigma_S(c), and c is appended to each report
            ' label.
            Dim c As Integer = BinaryResources.GetInt(1)
            Do

                ' Because sf carries the sign, opposite sides get opposite weak-axis contributions
                ' while the axial and Sxx terms are shared.
                Sigma_E(c) = Axial / Beam.A + Moment * Lcg / Beam.Sxx + sf(c) * Zg * Lcg / Beam.Iyy
                Sigma_S(c) = Axial / Beam.A - Moment * Lcg / Beam.Sxx + sf(c) * Zg * Lcg / Beam.Iyy

                subreport.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58288) & c, TextDecoder.Decode("", 63337), BinaryResources.GetInt(1), TextDecoder.Decode("", 60007), TextDecoder.Decode("", 58368), "", TextDecoder.Decode("", 61599), TextDecoder.Decode("", 57749), "", TextDecoder.Decode("", 63337), TextDecoder.Decode("", 59573), TextDecoder.Decode("", 57849), TextDecoder.Decode("", 60799), "", TextDecoder.Decode("", 63560), TextDecoder.Decode("", 60682), "", TextDecoder.Decode("", 63337), TextDecoder.Decode("", 59573), Math.Round(sf(c), BinaryResources.GetInt(2)) & mat.Finish & TextDecoder.Decode("", 61819), TextDecoder.Decode("", 61959), "", TextDecoder.Decode("", 60820), TextDecoder.Decode("", 62038), "", Math.Round(Sigma_E(c), BinaryResources.GetInt(2)), mat.Material & TextDecoder.Decode("", 62797) & mat.Finish & TextDecoder.Decode("", 57941))
                subreport.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58689) & c, TextDecoder.Decode("", 63337), BinaryResources.GetInt(1), TextDecoder.Decode("", 60007), TextDecoder.Decode("", 58368), "", TextDecoder.Decode("", 61599), TextDecoder.Decode("", 57749), "", TextDecoder.Decode("", 62001), TextDecoder.Decode("", 59573), TextDecoder.Decode("", 57849), TextDecoder.Decode("", 60799), "", TextDecoder.Decode("", 63560), TextDecoder.Decode("", 60682), "", TextDecoder.Decode("", 63337), TextDecoder.Decode("", 59573), Math.Round(sf(c), BinaryResources.GetInt(2)) & mat.Finish & TextDecoder.Decode("", 61819), TextDecoder.Decode("", 61959), "", TextDecoder.Decode("", 60820), TextDecoder.Decode("", 62038), "", Math.Round(Sigma_S(c), BinaryResources.GetInt(2)), mat.Material & TextDecoder.Decode("", 62797) & mat.Finish & TextDecoder.Decode("", 57941))

                c += BinaryResources.GetInt(0)
            Loop While c <= BinaryResources.GetInt(2)

            Dim KcOutstands(BinaryResources.GetInt(15) - 1) As Double

            ' Each call pairs a tip stress with its adjacent inner-edge stress. This gives one
            ' coefficient per outstand for each stress state, and each call writes its own
            ' labelled steps to report.
            KcOutstands(BinaryResources.GetInt(1)) = EC7_EN1993_1_5_Buckling_Kc_Outstand(Sigma_E(BinaryResources.GetInt(1)), Sigma_E(BinaryResources.GetInt(0)), report, TextDecoder.Decode("", 59646))
            KcOutstands(BinaryResources.GetInt(0)) = EC7_EN1993_1_5_Buckling_Kc_Outstand(Sigma_E(BinaryResources.GetInt(2)), Sigma_E(BinaryResources.GetInt(3)), report, TextDecoder.Decode("", 63569))
            KcOutstands(BinaryResources.GetInt(3)) = EC7_EN1993_1_5_Buckling_Kc_Outstand(Sigma_S(BinaryResources.GetInt(1)), Sigma_S(BinaryResources.GetInt(0)), report, TextDecoder.Decode("", 59012))
            KcOutstands(BinaryResources.GetInt(2)) = EC7_EN1993_1_5_Buckling_Kc_Outstand(Sigma_S(BinaryResources.GetInt(2)), Sigma_S(BinaryResources.GetInt(3)), report, TextDecoder.Decode("", 60313))

            ' The minimum governs, so the most critical outstand in either state sets the value
            ' returned.
            Dim Lowest_Kc As Double = GeometryHelpers.Array_FindMin(KcOutstands)

            subreport.Add_SimpleEqual(TextDecoder.Decode("", 61708), GeometryHelpers.ConfigTextFour, Math.Round(Lowest_Kc, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62256))

            Return Lowest_Kc
        End Function

    End Class

End Module
