Partial Module ShearDesign


    Partial Public Class ShearCalculator



        ''' <summary>
        ''' Design yield of the slab section at sectionIndex is SteelYield / gammaS, rounded to the
        ''' digit count from BinaryResources.GetInt(2). The report line is added only when IsActive
        ''' is set, and the text repeats the same rounding.
        ''' </summary>
        Public Function Return_Fyd_slab_with_string(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef gammaS As Double, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            Dim fyd As Double

            fyd = (slab.Sections(sectionIndex).SteelYield / gammaS)

            fyd = Math.Round(fyd, BinaryResources.GetInt(2))

            If (IsActive) Then

                Dim text As String

                text = TextDecoder.Decode("", 63481) & Math.Round(fyd, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60081)
                formula.Formulas.Add(text)

            End If

            Return fyd

        End Function

        ''' <summary>
        ''' Computes effective depths for the two bottom layers. The direction with the larger
        ''' moment at resource index 0 gets the outer layer, with depth thickness − cover − its
        ''' diameter / divisor. The other layer sits inside it, losing a further share of both
        ''' diameters. Equal moments fall to the Else branch, so Y is outer on a tie. Results return
        ''' through the ByRef depthX and depthY.
        ''' </summary>
        Public Sub Calc_D_Slab(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef depthX As Double, ByRef depthY As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)

            Dim thickness, cover, diameterX, diameterY As Double

            thickness = slab.Sections(sectionIndex).Height

            cover = slab.Sections(sectionIndex).Cover

            ' Diameters come from the entry at a resource-supplied index of BottomRebars, for X,
            ' and BottomRebars2, for Y.
            diameterX = slab.Sections(sectionIndex).BottomRebars(BinaryResources.GetInt(1)).Diameter

            diameterY = slab.Sections(sectionIndex).BottomRebars2(BinaryResources.GetInt(1)).Diameter

            If slab.MomentX(BinaryResources.GetInt(0)) > slab.MomentY(BinaryResources.GetInt(0)) Then

                depthX = thickness - cover - (diameterX / BinaryResources.GetDouble(DepthDivisor))

                depthY = depthX - (diameterX / BinaryResources.GetDouble(DepthDivisor)) - (diameterY / BinaryResources.GetDouble(DepthDivisor))

            Else

                depthY = thickness - cover - (diameterY / BinaryResources.GetDouble(DepthDivisor))

                depthX = depthY - (diameterY / BinaryResources.GetDouble(DepthDivisor)) - (diameterX / BinaryResources.GetDouble(DepthDivisor))

            End If

        End Sub


        ''' <summary>
        ''' K = |moment × Scale| / (Scale × d^p × fcd × Ratio), where p is read through DepthDivisor
        ''' and fcd comes from Return_Fcd_Slab with the material code at Me.BarCount3. Scale appears
        ''' in both numerator and denominator, so it cancels for any positive Scale.
        ''' </summary>
        Public Function Return_K_Slab(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef moment As Double, ByRef effectiveDepth As Double, ByRef fck As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double

            Dim scaleFactor As Double

            Dim fcd As Double : fcd = Return_Fcd_Slab(slab, sectionIndex, fck, SlabDesign.MaterialCodes(Me.BarCount3).TensionStrength, SlabDesign.MaterialCodes(Me.BarCount3).ShearLimit)

            scaleFactor = info.Scale

            Return (Math.Abs(moment * info.Scale) / (scaleFactor * (effectiveDepth ^ BinaryResources.GetDouble(DepthDivisor)) * fcd * info.Ratio))

        End Function

        ''' <summary>
        ''' Turns K into the lever-arm ratio used by Return_Momentarm. While the radicand built from
        ''' k stays above the threshold resource, the ratio is a scaled sum of a constant and its
        ''' square root. Otherwise the fixed fallback resource is returned, so the square root is
        ''' only taken above the threshold.
        ''' </summary>
        Public Function ReturnX_d_slab(ByRef k As Double) As Double

            Dim x As Double

            If (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1871) * k) > BinaryResources.GetDouble(8) Then

                x = BinaryResources.GetDouble(IndexSeventeen) * (BinaryResources.GetDouble(9) + Math.Sqrt(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1871) * k))

            Else

                x = BinaryResources.GetDouble(IndexSeventeen)

            End If

            Return x

        End Function

        ''' <summary>
        ''' Lever arm z = armRatio × effectiveDepth; for example 0.95 × 180 = 171.
        ''' </summary>
        Public Function Return_Momentarm(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef armRatio As Double, ByRef effectiveDepth As Double) As Double

            Return armRatio * effectiveDepth

        End Function

        ''' <summary>
        ''' Dispatches on the design code. EC2 chains Return_K_Slab, ReturnX_d_slab and
        ''' Return_Momentarm with OffsetX as effective depth, then sizes the steel in
        ''' EC2_As_req_slab, which also applies asMin. ACI passes the absolute moment to
        ''' ACI_RECT_TensileArea. If neither code matches, area stays 0. log and formula are ByRef,
        ''' so the callees' trace reaches the caller.
        ''' </summary>
        Public Function As_req_slab(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef moment As Double, ByRef asMin As Double, ByRef log As String, ByRef flag As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2,
                                    ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef formula As FormulaFormatting.FractionBuilder, ByRef factor As Double, ByRef materials As MaterialRoutines.Material()) As Double

            Dim area As Double

            If code.IsEC2() Then

                Dim k, arm As Double

                k = Return_K_Slab(slab, sectionIndex, moment, slab.Sections(sectionIndex).OffsetX, code.gConc, info)

                Dim armRatio As Double = ReturnX_d_slab(k)

                arm = Return_Momentarm(slab, BinaryResources.GetInt(3), armRatio, slab.Sections(sectionIndex).OffsetX)

                area = EC2_As_req_slab(slab, sectionIndex, arm, moment, asMin, log, flag, info, code, formula)

            ElseIf code.IsACI() Then

                area = ACI_RECT_TensileArea(slab.Sections(sectionIndex), Math.Abs(moment), info, code, formula, factor, materials)

            End If

            Return area

        End Function

        ''' <summary>
        ''' Area is |moment × Scale| / (fyd × arm × Ratio), rounded to info.Precision digits. fyd
        ''' comes from Return_Fyd_slab using a partial factor read from resource 502.
        ''' </summary>
        Public Function EC2_As_req_slab(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef arm As Double, ByRef moment As Double, ByRef asMin As Double,
                                        ByRef log As String, ByRef flag As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            Dim area, fyd As Double

            Dim gammaS As Double = BinaryResources.GetDouble(502)

            fyd = Return_Fyd_slab(slab, sectionIndex, gammaS, formula)

            ' For example, 3.0e7 / (434.783 × 171 × 1) ≈ 403.5.
            area = Math.Round(Math.Abs(moment * info.Scale) / (fyd * arm * info.Ratio), info.Precision)

            log = log & TextDecoder.Decode("", 60948)

            log = log & TextDecoder.Decode("", 60683) & area & TextDecoder.Decode("", 59980) & info.Texture & TextDecoder.Decode("", 57722)

            If IsActive Then

                formula.Formulas.Add(TextDecoder.Decode("", 62041) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2898)) & TextDecoder.Decode("", 63299))

                Dim line As String

                line = TextDecoder.Decode("", 59881) & area & TextDecoder.Decode("", 60885)

                formula.Formulas.Add(line)

            End If

            ' The calculated area is logged and reported before this floor, so the trace shows
            ' both values. The result is never below asMin; 403.5 against an asMin of 450 returns
            ' 450.
            area = Math.Max(area, asMin)

            log = log & TextDecoder.Decode("", 61088) & area & TextDecoder.Decode("", 59980) & info.Texture & TextDecoder.Decode("", 57722)

            If IsActive Then

                Dim line As String

                line = TextDecoder.Decode("", 60979) & area & TextDecoder.Decode("", 60885)

                formula.Formulas.Add(line)

            End If

            Return area

        End Function


        ''' <summary>
        ''' Minimum area is coefficient × fctm × Scale × effectiveDepth / fy, rounded to
        ''' info.Precision. info.Scale stands where the beam version has the width b. fy is read
        ''' from the section at index GetInt(1), not from sectionIndex. Log text is always appended,
        ''' but report lines need IsActive.
        ''' </summary>
        Public Function Return_As_min_calc(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef effectiveDepth As Double, ByRef log As String, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            Dim asMinimum, fy As Double

            Dim fctm As Double

            Dim scaleFactor As Double

            scaleFactor = info.Scale

            fy = slab.Sections(BinaryResources.GetInt(1)).SteelYield

            fctm = Return_Fctm(slab, info)

            asMinimum = BinaryResources.GetDouble(474) * fctm * scaleFactor * effectiveDepth / fy

            asMinimum = Math.Round(asMinimum, info.Precision)

            log = log & TextDecoder.Decode("", 62818)

            log = log & TextDecoder.Decode("", 57789) & asMinimum & TextDecoder.Decode("", 59836) & info.Texture & TextDecoder.Decode("", 61910)

            If IsActive Then

                formula.Formulas.Add(TextDecoder.Decode("", 62847) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2899)) & TextDecoder.Decode("", 62564))

                Dim line As String

                line = TextDecoder.Decode("", 59736) & asMinimum & TextDecoder.Decode("", 63027)

                formula.Formulas.Add(line)

            End If

            Return asMinimum


        End Function
        ''' <summary>
        ''' Minimum ratio is coefficient × fctm / fy, rounded to GetInt(IndexFifteen) digits, with
        ''' fy from the section at index GetInt(1). It adds a single report line and no reference
        ''' line.
        ''' </summary>
        Public Function Return_pmin_slab(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef effectiveDepth As Double, ByRef log As String, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            Dim ratioMin As Double

            Dim fy As Double

            fy = slab.Sections(BinaryResources.GetInt(1)).SteelYield

            Dim fctm As Double = Return_Fctm(slab, info)

            ratioMin = BinaryResources.GetDouble(474) * fctm / fy

            ratioMin = Math.Round(ratioMin, BinaryResources.GetInt(IndexFifteen))

            log = log & TextDecoder.Decode("", 62249) & ratioMin & TextDecoder.Decode("", 61996)

            If IsActive Then

                Dim line As String

                line = TextDecoder.Decode("", 62456) & ratioMin & TextDecoder.Decode("", 58596)

                formula.Formulas.Add(line)

            End If

            Return ratioMin


        End Function
        ''' <summary>
        ''' Computes the same ratio for a ConcreteSection, using its SteelYieldStrength and the
        ''' section overload of Return_Fctm.
        ''' </summary>
        Public Function Return_pmin_slab(ByRef concreteSection As SectionModule.ConcreteSection, ByRef log As String, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            Dim ratioMin As Double

            Dim fy As Double

            fy = concreteSection.SteelYieldStrength

            Dim fctm As Double = Return_Fctm(concreteSection, info)

            ratioMin = BinaryResources.GetDouble(474) * fctm / fy

            ratioMin = Math.Round(ratioMin, BinaryResources.GetInt(IndexFifteen))

            log = log & TextDecoder.Decode("", 59162) & ratioMin & TextDecoder.Decode("", 60819)

            If IsActive Then

                Dim line As String

                line = TextDecoder.Decode("", 58666) & ratioMin & TextDecoder.Decode("", 58914)

                formula.Formulas.Add(line)

            End If

            Return ratioMin


        End Function

        ''' <summary>
        ''' Nominal minimum area is a resource coefficient × Scale × effectiveDepth, rounded to
        ''' GetInt(2) digits, and uses no material strength. The second report line also embeds
        ''' info.Panel.
        ''' </summary>
        Public Function Slab_Return_As_min_nom(ByRef slab As SlabReinforcement.RcSlab, ByRef sectionIndex As Integer, ByRef effectiveDepth As Double, ByRef log As String, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            Dim asNominal As Double
            Dim scaleFactor As Double
            scaleFactor = info.Scale
            asNominal = BinaryResources.GetDouble(1863) * scaleFactor * effectiveDepth
            asNominal = Math.Round(asNominal, BinaryResources.GetInt(2))

            log = log & TextDecoder.Decode("", 59919)

            log = log & TextDecoder.Decode("", 60199) & asNominal & TextDecoder.Decode("", 62297) & info.Texture & TextDecoder.Decode("", 62636)

            If IsActive Then

                formula.Formulas.Add(TextDecoder.Decode("", 60763) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2900)) & TextDecoder.Decode("", 62004))

                Dim line As String

                line = TextDecoder.Decode("", 57903) & asNominal & TextDecoder.Decode("", 58073) & info.Panel & TextDecoder.Decode("", 62004)

                formula.Formulas.Add(line)

            End If

            Return asNominal


        End Function

    End Class




End Module
