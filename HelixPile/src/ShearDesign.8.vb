Imports System.Runtime.InteropServices
Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Computes shear-check quantities for concrete sections. Each calculator appends its
        ''' result as text to a report string passed by reference, and also adds a formatted line to
        ''' a FractionBuilder when the module-level IsActive flag is set. Return_As_placed feeds
        ''' Return_pl. The coefficient, reinforcement ratio, depth and axial stress produced by the
        ''' other helpers are the inputs Return_VRD1 combines into a resistance. The methods that
        ''' branch on section type use a squared thickness or width times a resource factor for the
        ''' type equal to GetInt(IndexFifteen), and thickness or width times depth for every other
        ''' type.
        ''' </summary>
        Public Function GenerateSimpleReinformentOptionString(ByRef barDiameter As Double, ByRef barNumber As Integer, _
                                                           ByRef Konstrukcni_profil As SlabDesign.Rebar, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String
            Dim result As String = ""
            ' Math.Round uses the project's Precision as the number of decimals, so 11.96 with
            ' Precision 1 becomes 12 and the text starts "φ12-" before the Texture text.
            result = "φ" & Math.Round(barDiameter, projectInfo.Precision) & "-" & projectInfo.Texture
            ' PadRight to a width read from BinaryResources keeps the " = " parts of successive
            ' option strings aligned; a prefix already longer than that width is kept whole,
            ' because PadRight never shortens text.
            result = result.PadRight(BinaryResources.GetInt(IndexTwentyThree))
            result = result & " = " & barNumber & "-" & Konstrukcni_profil.Name & TextDecoder.Decode("", 63654)
            Return result
        End Function
        Public Function Return_CRDC(ByRef gammaC As Double, _
                                                     ByRef report As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim result As Double
            ' The coefficient is a resource constant divided by the concrete partial factor; a
            ' gammaC of zero yields an infinite or NaN Double instead of raising an error, and
            ' that value then flows into the report text.
            result = BinaryResources.GetDouble(1012) / gammaC
            ' The report string receives the unrounded value, while the builder line below shows
            ' it rounded to GetInt(2) digits, so the two outputs can differ in their trailing
            ' digits.
            report = report & "  CRD.C = 0,18 / γc = " & result & "  [4.3.4.4]"
            If IsActive Then
                builder.Add_TwoParameterFraction(TextDecoder.Decode("", 58549), "CRD.C = 0,18/", "", "", GeometryHelpers.ConfigTextNine, "= ", Math.Round(result, BinaryResources.GetInt(2)).ToString(), "  [4.3.4.4]")
            End If
            Return result
        End Function
        Public Function Return_CRDC_footings(ByRef gammaC As Double, _
                                                     ByRef report As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim result As Double
            ' Same scheme as Return_CRDC but with a different resource constant and without the
            ' clause tag in either output.
            result = BinaryResources.GetDouble(286) / gammaC
            report = report & "   CRD.C = 0,18 / γc" & " = " & result & " "
            If IsActive Then
                builder.Add_TwoParameterFraction(TextDecoder.Decode("", 57536), "CRD.C = 0,18/", "", "", GeometryHelpers.ConfigTextNine, "= ", Math.Round(result, BinaryResources.GetInt(2)).ToString(), "")
            End If
            Return result
        End Function

        Public Function Return_k_shear_beams(ByRef Konstrukcni_profil As SectionModule.ConcreteSection, _
                                              ByRef report As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim kFactor As Double
            Dim effectiveDepth As Double
            ' The effective depth from Return_D is scaled by the ratio of the D entry for the
            ' project's unit system to the base entry, then by a further resource factor, before
            ' it enters the square-root term.
            effectiveDepth = Return_D(Konstrukcni_profil)
            effectiveDepth *= UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).D
            effectiveDepth *= BinaryResources.GetDouble(85)
            ' The factor grows as the depth shrinks and is then capped by Math.Min at the resource
            ' value at DepthDivisor, so all sections thin enough to exceed the cap get the same
            ' factor.
            kFactor = BinaryResources.GetDouble(9) + Math.Sqrt(BinaryResources.GetDouble(137) / effectiveDepth)
            kFactor = Math.Min(kFactor, BinaryResources.GetDouble(DepthDivisor))
            ' Only the report line carries the project Revision text and the decoded suffix; the
            ' builder line has the formula and value alone.
            report = report & "  k = 1 + ((200 / d)^0.5 = " & Math.Round(kFactor, BinaryResources.GetInt(2)) & " " & projectInfo.Revision & TextDecoder.Decode("", 60321)
            If IsActive Then
                builder.Formulas.Add("  k = 1 + ((200 / d)^0.5 = " & Math.Round(kFactor, BinaryResources.GetInt(2)) & " ")
            End If
            Return kFactor
        End Function
        Public Function return_SCP(ByRef Konstrukcni_profil As SectionModule.ConcreteSection, _
                                              ByRef report As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder, ByRef _vEd As Double) As Double
            Dim stress As Double
            Dim effectiveDepth As Double
            Dim thickness As Double
            effectiveDepth = Return_D(Konstrukcni_profil)
            ' For the section type matching GetInt(IndexFifteen) the thickness is Height divided
            ' by the DepthDivisor resource; every other type uses WebThickness.
            If Konstrukcni_profil.Type = BinaryResources.GetInt(IndexFifteen) Then thickness = Konstrukcni_profil.Height / BinaryResources.GetDouble(DepthDivisor) Else thickness = Konstrukcni_profil.WebThickness
            If Konstrukcni_profil.Type = BinaryResources.GetInt(IndexFifteen) Then
                ' This branch divides the shear by the project Width and by an area of thickness
                ' squared times a resource factor times the project Height; the effective depth
                ' read above is not used here.
                stress = _vEd / projectInfo.Width / (thickness * thickness * BinaryResources.GetDouble(10) * projectInfo.Height)
                report = report & "  Žhává stojina  k tlaku τcp =   	 " & Math.Round(stress, BinaryResources.GetInt(2)) & " " & projectInfo.Hardener & " "
                If IsActive Then
                    Dim y As String
                    y = "  Žhává stojina  k tlaku τcp = "
                    y = y & TextDecoder.Decode("", 57528) & Math.Round(stress, BinaryResources.GetInt(2)) & projectInfo.Hardener & " "
                    builder.Formulas.Add(y)
                End If
            Else
                ' Other section types use thickness times effective depth as the area; e.g. with
                ' Width and Height of 1, VEd 0.2, thickness 0.3 and d 0.45 the stress is 0.2 /
                ' 0.135 ≈ 1.48.
                stress = _vEd / projectInfo.Width / (thickness * effectiveDepth * projectInfo.Height)
                report = report & "  Žhává stojina  k tlaku τcp =   " & Math.Round(stress, BinaryResources.GetInt(2)) & " " & projectInfo.Hardener & " "
                If IsActive Then
                    Dim y As String
                    y = "  Žhává stojina  k tlaku τcp = "
                    y = y & TextDecoder.Decode("", 62045) & Math.Round(stress, BinaryResources.GetInt(2)) & projectInfo.Hardener & " "
                    builder.Formulas.Add(y)
                End If
            End If

            Return stress
        End Function

        ''' <summary>
        ''' Returns the placed steel area of one layer as bar count (Position2) times the area of
        ''' one bar, both read from element 1 of the layer's array; Return_pl uses it as the
        ''' numerator of the reinforcement ratio.
        ''' </summary>
        Public Function Return_As_placed(ByRef Konstrukcni_profil As SectionModule.ConcreteSection, ByRef layerFlag As Boolean) As Double
            Dim placedCount As Integer
            Dim barArea As Double
            ' A False flag matches Case 0 and selects the top layer RStop.
            Select Case layerFlag
                Case 0
                    placedCount = Konstrukcni_profil.RStop(1).Position2
                    barArea = Konstrukcni_profil.RStop(1).Bar.SteelArea
                Case 1
                    placedCount = Konstrukcni_profil.RSbot(1).Position2
                    barArea = Konstrukcni_profil.RSbot(1).Bar.SteelArea
            End Select

            ' E.g. 4 bars of area 201 give 804; if neither Case matches, both locals keep their
            ' default of 0 and the result is 0.
            Return placedCount * barArea
        End Function

        Public Function Return_pl(ByRef Konstrukcni_profil As SectionModule.ConcreteSection, _
                                               ByRef report As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder, ByRef layerFlag As Boolean) As Double
            Dim ratio As Double
            Dim effectiveDepth As Double
            Dim thickness As Double
            effectiveDepth = Return_D(Konstrukcni_profil)
            If Konstrukcni_profil.Type = BinaryResources.GetInt(IndexFifteen) Then thickness = Konstrukcni_profil.Height / BinaryResources.GetDouble(DepthDivisor) Else thickness = Konstrukcni_profil.WebThickness
            Dim placedArea As Double
            placedArea = Return_As_placed(Konstrukcni_profil, layerFlag)
            If Konstrukcni_profil.Type = BinaryResources.GetInt(IndexFifteen) Then
                ' The ratio is the placed area over the squared-thickness area and is capped with
                ' Math.Min at the resource value at index 456, so any section above that cap
                ' reports the cap.
                ratio = placedArea / (thickness * thickness * BinaryResources.GetDouble(10))
                ratio = Math.Min(ratio, BinaryResources.GetDouble(456))
                report = report & "  Stupeň vyztužení ρl =  " & Math.Round(ratio, BinaryResources.GetInt(2)) & " "
                If IsActive Then
                    builder.Formulas.Add("  Stupeň vyztužení ρl = " & Math.Round(ratio, BinaryResources.GetInt(2)) & " ")
                End If
            Else
                ' E.g. 804 over a 300 by 450 web gives 804 / 135000 ≈ 0.006 before the cap; the
                ' report shows it rounded to GetInt(2) digits.
                ratio = placedArea / (thickness * effectiveDepth)
                ratio = Math.Min(ratio, BinaryResources.GetDouble(456))
                report = report & "  Stupeň vyztužení ρl = " & Math.Round(ratio, BinaryResources.GetInt(2)) & " "
                If IsActive Then
                    builder.Formulas.Add("  Stupeň vyztužení ρl = " & Math.Round(ratio, BinaryResources.GetInt(2)) & " ")
                End If
            End If

            Return ratio
        End Function

        Public Function Return_AxialLoad_N(ByRef Sloup As SectionXmlHelper.ConcreteElement, ByRef Index_of_chord As Integer) As Double
            ' For element type 0 the absolute normal force of the TopLoads record at GetInt(1) is
            ' returned; for the type equal to GetInt(0) the chord index chooses between the
            ' records at GetInt(1) and GetInt(0).
            Select Case Sloup.Type
                Case 0
                    Return Math.Abs(Sloup.TopLoads(BinaryResources.GetInt(1)).N)
                Case BinaryResources.GetInt(0)
                    Select Case Index_of_chord
                        Case 0 : Return Math.Abs(Sloup.TopLoads(BinaryResources.GetInt(1)).N)
                        Case BinaryResources.GetInt(0) : Return Math.Abs(Sloup.TopLoads(BinaryResources.GetInt(0)).N)
                    End Select
            End Select
            ' Any other element type or chord index falls through to an axial load of zero.
            Return 0
        End Function

        Public Function Return_VRD1(ByRef Konstrukcni_profil As SectionModule.ConcreteSection, _
                                              ByRef coefficientA As Double, ByRef coefficientB As Double, ByRef reinforcementRatio As Double, _
                                               ByRef stressFactor As Double, ByRef webDepth As Double, _
                                         ByVal webWidth As Double, ByRef baseDepth As Double, _
                                         ByRef axialStress As Double, _
                                              ByRef report As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim resistance As Double
            Dim scaledDepth As Double

            Dim unitFactor As Double
            ' unitFactor is the project's D entry over the base D entry; the depth is multiplied
            ' by it before the power law and the concrete term is divided by it afterwards, so the
            ' two conversions bracket the nonlinear part.
            unitFactor = UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).D
            scaledDepth = baseDepth * unitFactor

            If Konstrukcni_profil.Type = BinaryResources.GetInt(IndexFifteen) Then
                ' Resistance is the concrete term plus axial stress times stressFactor, multiplied
                ' by the project Ratio and a shear area; this section type uses webWidth squared
                ' times a resource factor, so webDepth is not read here.
                resistance = ((coefficientA * coefficientB * (BinaryResources.GetDouble(88) * reinforcementRatio * scaledDepth) ^ BinaryResources.GetDouble(430)) / unitFactor + axialStress * stressFactor) * projectInfo.Ratio * webWidth * webWidth * BinaryResources.GetDouble(10)
                report = report & "  Vrd1 [MN]= " & Math.Round(resistance, BinaryResources.GetInt(2)) & "  " & projectInfo.Material & TextDecoder.Decode("", 60999)
                If IsActive Then
                    builder.Formulas.Add("  Vrd1 [MN] = " & Math.Round(resistance, BinaryResources.GetInt(2)) & " ")
                End If
            Else
                ' Other section types use webWidth times webDepth as the shear area, with the same
                ' concrete and axial terms as above.
                resistance = ((coefficientA * coefficientB * (BinaryResources.GetDouble(88) * reinforcementRatio * scaledDepth) ^ BinaryResources.GetDouble(430)) / unitFactor + axialStress * stressFactor) * projectInfo.Ratio * webWidth * webDepth
                report = report & "  Vrd1 [MN]= " & Math.Round(resistance, BinaryResources.GetInt(2)) & "  " & projectInfo.Material & TextDecoder.Decode("", 60999)
                If IsActive Then
                    builder.Formulas.Add("  Vrd1 [MN] = " & Math.Round(resistance, BinaryResources.GetInt(2)) & " ")
                End If
            End If
            Return resistance
        End Function


    End Class

End Module
