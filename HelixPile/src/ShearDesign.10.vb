Partial Module ShearDesign

    Partial Public Class ShearCalculator


        Public Const ShearCoefficient As Integer = 6

        ''' <summary>
        ''' Chooses a reduction value by code.Index. The first Case whose resource integer matches
        ''' wins, so if two cases resolve to the same integer the later one is never reached, and an
        ''' index matching none falls to Case Else. Most branches share one shape: a resource factor
        ''' times (resource value 9 minus strength over a divisor). Each branch writes its own
        ''' report line to builder.
        ''' </summary>
        Public Function Return_V1(ByRef concreteSection As SectionModule.ConcreteSection,
                                  ByRef text As String,
                                  ByRef info As ProjectInfoHelper.ProjectInfo2,
                                  ByRef builder As FormulaFormatting.FractionBuilder,
                                  ByRef code As ConcreteCodeDefaults.ConcreteCode) As Double

            Dim result As Double
            Dim reduction As Double
            Dim strength As Double


            ' Rescales ConcreteStrength by the ratio of two MaterialTable L entries, one picked by
            ' the project's UnitSystem, so every branch below works in one unit basis; when both
            ' indices pick the same row the ratio is 1 and strength is unchanged.
            strength = concreteSection.ConcreteStrength * UnitConversions.MaterialTable(info.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L

            builder.Formulas.Add("F = 12 mm, zmax = " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2857)) & " mm")


            Select Case code.Index
                Case BinaryResources.GetInt(3)
                    reduction = BinaryResources.GetDouble(102) - strength / BinaryResources.GetDouble(476)

                    builder.Formulas.Add("Vpmax = " & Math.Round(result, BinaryResources.GetInt(2)) & " mm")

                    ' Caps reduction at resource value 9 before scaling, so a low strength that
                    ' would push the linear term above that cap is held at it.
                    reduction = Math.Min(reduction, BinaryResources.GetDouble(9))

                    result = BinaryResources.GetDouble(234) * reduction

                    builder.Add_TwoParameterMultiply("VplVertical", "1", "Vpmax", "", "VplVertical", "k", CStr(Math.Round(result, BinaryResources.GetInt(2))), "6.2.3")

                Case BinaryResources.GetInt(IndexSeventeen)
                    result = BinaryResources.GetDouble(2) * (BinaryResources.GetDouble(9) - strength / BinaryResources.GetDouble(619))

                    builder.Formulas.Add("Single span full core with θ" & Math.Round(result, BinaryResources.GetInt(2)) & " mm")

                Case BinaryResources.GetInt(BetaFactor)
                    result = BinaryResources.GetDouble(2) * (BinaryResources.GetDouble(9) - strength / BinaryResources.GetDouble(137))

                    builder.Formulas.Add("Full core k = " & Math.Round(result, BinaryResources.GetInt(2)) & " mm")

                Case BinaryResources.GetInt(43)
                    result = BinaryResources.GetDouble(111) * (BinaryResources.GetDouble(9) - strength / BinaryResources.GetDouble(619))

                    builder.Formulas.Add("VplVertical = " & Math.Round(result, BinaryResources.GetInt(2)) & " mm")

                    builder.Add_SimpleText("Double spans empty core with θ")

                    builder.Add_TwoParameterMultiply("Vrdmax(α)", "1", "Vrdmax(α)", "1", "Vpmax(α)", "", CStr(Math.Round(result, BinaryResources.GetInt(2))), "6.2.5")

                Case BinaryResources.GetInt(68)
                    result = BinaryResources.GetDouble(111) * (BinaryResources.GetDouble(9) - strength / BinaryResources.GetDouble(619))

                    builder.Formulas.Add("VplVertical = " & Math.Round(result, BinaryResources.GetInt(2)) & " mm")

                Case Else

                    ' Codes that reach the default use a constant for strengths up to the
                    ' threshold and the linear reduction above it, so results at or below the
                    ' threshold do not depend on strength.
                    If strength <= BinaryResources.GetDouble(98) Then
                        result = BinaryResources.GetDouble(111)
                        builder.Add_SimpleEqual("VplVertical", "1", CStr(Math.Round(result, BinaryResources.GetInt(2))), "6.2.4")

                    Else
                        result = BinaryResources.GetDouble(111) * (BinaryResources.GetDouble(9) - strength / BinaryResources.GetDouble(619))

                        builder.Formulas.Add("VplVertical = " & Math.Round(result, BinaryResources.GetInt(2)) & " mm")


                    End If

            End Select

            Return result

        End Function

        ''' <summary>
        ''' Computes a shear resistance from the section's Theta and Alpha, appends a formula line
        ''' to the ByRef text and, when IsActive, adds lines to builder. alphaCw, bw, z, fcd and nu
        ''' enter only as a product, so which of them fills which slot in a call does not change the
        ''' result.
        ''' </summary>
        Public Function Return_VRDmax(ByRef concreteSection As SectionModule.ConcreteSection,
                                      ByRef bw As Double,
                                      ByRef z As Double,
                                      ByRef nu As Double,
                                      ByRef fcd As Double,
                                      ByRef alphaCw As Double,
                                      ByRef text As String,
                                      ByRef info As ProjectInfoHelper.ProjectInfo2,
                                      ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim theta As Double = concreteSection.Theta
            Dim alpha As Double = concreteSection.Alpha
            Dim thetaRad As Double
            Dim alphaRad As Double
            Dim result As Double

            ' thetaRad and alphaRad are the angles scaled by the ratio of two resource values
            ' before going to Math.Tan, which expects radians.
            thetaRad = theta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            alphaRad = alpha * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' An exact Double equality against a resource value picks the simpler formula, which
            ' ignores alpha; any other alpha, however close, takes the general branch.
            If concreteSection.Alpha = BinaryResources.GetDouble(198) Then
                result = alphaCw * bw * z * fcd * nu * info.Ratio / (BinaryResources.GetDouble(9) / Math.Tan(thetaRad) + Math.Tan(thetaRad))
                ' The array holds GetInt(IndexSeventeen) elements; String.Concat joins them in
                ' index order, so the order of the assignments here does not matter and any slot
                ' left unset counts as empty.
                Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
                parts(BinaryResources.GetInt(1)) = text
                parts(BinaryResources.GetInt(0)) = "Vrdmax  =  ((6(1-Cp(θ))fbdcosθsinθ)/(بιτα"
                parts(BinaryResources.GetInt(3)) = CStr(Math.Round(result, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(2)) = " = "
                parts(BinaryResources.GetInt(IndexFifteen)) = info.Material
                parts(BinaryResources.GetInt(IndexSixteen)) = "   AN=0, مقادیر θ بر حسب رادیان "
                text = String.Concat(parts)

            Else
                ' VB's ^ binds tighter than /, so the last term divides resource value 9 by tan θ
                ' raised to the exponent, not the quotient raised to it.
                result = alphaCw * bw * z * fcd * nu * info.Ratio * ((BinaryResources.GetDouble(9) / Math.Tan(thetaRad) + BinaryResources.GetDouble(9) / Math.Tan(alphaRad)) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(9) / Math.Tan(thetaRad) ^ BinaryResources.GetDouble(DepthDivisor)))
                Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
                parts(BinaryResources.GetInt(1)) = text
                parts(BinaryResources.GetInt(0)) = "Vrdmax  = ((6(1-Cp(θ))fbdcosθsinθ-6ffwbwdwcosαsinα)/(بیتا 6cos((θ-α) "
                parts(BinaryResources.GetInt(3)) = CStr(Math.Round(result, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(2)) = " = "
                parts(BinaryResources.GetInt(IndexFifteen)) = info.Material
                parts(BinaryResources.GetInt(IndexSixteen)) = "   AN=0, مقادیر θ بر حسب رادیان "
                text = String.Concat(parts)

            End If


            ' The rounded value feeds only the report lines below; the function returns the
            ' unrounded result.
            Dim rounded As Double = Math.Round(result, BinaryResources.GetInt(2))

            If ShearDesign.IsActive Then
                Dim line As String
                If concreteSection.Alpha = BinaryResources.GetDouble(198) Then
                    line = "VRDmax  = "
                    line += "((6(1-Cp(θ))fbdcosθsinθ)/(βα ="

                    line = line & " " & rounded & " kN)"
                Else
                    line = "VRDmax  = "
                    line += "((6(1-Cp(θ))fbdcosθsinθ-6ffwbwdwcosαsinα)/(βα tan(θ-α)) = "

                    line = line & " " & rounded & " kN)"
                End If
                builder.Formulas.Add(line)
                builder.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", CStr(Math.Round(alpha, BinaryResources.GetInt(3))), "°")
                builder.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, "", CStr(Math.Round(theta, BinaryResources.GetInt(3))), "°")
            End If

            Return result


        End Function

        ''' <summary>
        ''' Provided stirrup area is legs times the shear bar's SteelArea, e.g. 2 legs of 78.5 give
        ''' 157. CInt rounds N_stirrup_legs half to even, so 2.5 legs count as 2.
        ''' </summary>
        Public Function Return_Asw(ByRef concreteSection As SectionModule.ConcreteSection,
                                   ByRef text As String,
                                   ByRef info As ProjectInfoHelper.ProjectInfo2,
                                   ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim legs As Integer = CInt(concreteSection.N_stirrup_legs)
            Dim barArea As Double = concreteSection.ShearRebar.SteelArea

            ' For a section Type equal to this resource integer, the leg count taken from the
            ' section is replaced.
            If concreteSection.Type = BinaryResources.GetInt(IndexFifteen) Then legs = BinaryResources.GetInt(3)

            Dim area As Double = legs * barArea

            ' text is ByRef, so the caller's string grows by this label and then by the
            ' concatenated parts below.
            text = text & " and " & concreteSection.ShearRebar.Name & " = "

            Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
            parts(BinaryResources.GetInt(1)) = text
            parts(BinaryResources.GetInt(0)) = " "
            parts(BinaryResources.GetInt(3)) = CStr(Math.Round(area, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(2)) = "ویژوال"
            parts(BinaryResources.GetInt(IndexFifteen)) = info.Texture
            parts(BinaryResources.GetInt(IndexSixteen)) = " = "
            text = String.Concat(parts)

            ' Report lines are written only when IsActive is set; the ByRef text is updated either
            ' way.
            If ShearDesign.IsActive Then

                builder.Formulas.Add("also Asw  = " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2858)) & concreteSection.ShearRebar.Name & " = ")

                builder.Formulas.Add(" " & Math.Round(area, BinaryResources.GetInt(2)) & " daN ")

            End If

            Return area

        End Function

        ''' <summary>
        ''' Writes its result only through the ByRef areaRatio: shear force divided by
        ''' z·fyd·info.Ratio times (value 9 over tan θ plus value 9 over tan α) times sin α. Callers
        ''' must read areaRatio after the call; a zero z or fyd gives infinity or NaN instead of an
        ''' exception.
        ''' </summary>
        Public Sub Temp_Val_For_Shear_Reinf_Calculations(ByRef concreteSection As SectionModule.ConcreteSection,
                                                         ByRef z As Double,
                                                         ByRef shearForce As Double,
                                                         ByRef areaRatio As Double,
                                                         ByRef text As String,
                                                         ByRef factor As Double,
                                                         ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                                         ByRef info As ProjectInfoHelper.ProjectInfo2)

            Dim fyd As Double
            Dim thetaRad As Double
            Dim alphaRad As Double
            Dim theta As Double
            Dim alpha As Double

            fyd = Return_Fyd(code, concreteSection, factor, info)

            theta = concreteSection.Theta
            alpha = concreteSection.Alpha


            thetaRad = theta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            alphaRad = alpha * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            areaRatio = (shearForce) / (z * fyd * info.Ratio * (BinaryResources.GetDouble(9) / Math.Tan(thetaRad) + BinaryResources.GetDouble(9) / Math.Tan(alphaRad)) * Math.Sin(alphaRad))

        End Sub

    End Class
End Module
