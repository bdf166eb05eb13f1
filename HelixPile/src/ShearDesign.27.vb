Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' EC2 uses spacingBase and ACI ignores it. For a code that is neither, nothing is assigned
        ''' and the function returns 0, which callers then floor to a spacing of 0.
        ''' </summary>
        Public Function Slab_MaxSecondaryReinforcementSpacing(ByRef slab As SlabReinforcement.Slab, ByRef spacingBase As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef code As ConcreteCodeDefaults.ConcreteCode) As Double

            If code.IsEC2() = True Then
                Slab_MaxSecondaryReinforcementSpacing = EC2_Slab_MaxSecondaryReinforcementSpacing(slab, spacingBase, project, report)
            ElseIf code.IsACI() = True Then
                Slab_MaxSecondaryReinforcementSpacing = ACI_Slab_MaxReinforcementSpacing(slab, project, report)
            End If

        End Function

        ''' <summary>
        ''' The result is the smallest of three limits: a stored multiple of spacingBase, a stored
        ''' multiple of slab.Height, and an absolute limit. For example, candidates 45, 30 and 40
        ''' give 30. Each candidate is reported before the minimum is taken.
        ''' </summary>
        Public Function EC2_Slab_MaxSecondaryReinforcementSpacing(ByRef slab As SlabReinforcement.Slab, ByRef spacingBase As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double

            ' The absolute limit is stored for the GetInt(3) unit system and rescaled by the
            ' MaterialTable Dx ratio for any other.
            Dim absoluteLimit As Double = BinaryResources.GetDouble(309)
            If project.UnitSystem <> BinaryResources.GetInt(3) Then
                absoluteLimit = absoluteLimit * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
            End If

            Dim spacing As Double = BinaryResources.GetDouble(60) * spacingBase
            report.Add_TwoParameterMultiply(TextDecoder.Decode("ƨƩơƥƨƬƭƥƧƬΔ", 63673), TextDecoder.Decode("ΰƦƩƦƳΔ", 58162), TextDecoder.Decode("ƲƳŪƫƸƣƣƦΔ", 59176), "", TextDecoder.Decode("ƭơƼƣƨΔ", 62830), "", System.Math.Round(spacing, project.Alignment), project.Finish)
            Dim depthLimit As Double = BinaryResources.GetDouble(315) * slab.Height
            report.Add_TwoParameterMultiply(TextDecoder.Decode("ƨƩơƥƨƬƭƥƧƬΔ", 63673), TextDecoder.Decode("ƦƸƩƳΔƫƣơƳƥ", 59811), TextDecoder.Decode("ƭơƲƥΔƪƣƳơΔ", 57891), "", TextDecoder.Decode("ƩơƽƳƥΔ", 63257), "", System.Math.Round(depthLimit, project.Alignment), project.Finish)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("ƨƩơƥƨƬƭƥƧƬΔ", 63673), TextDecoder.Decode("ƨƽƳƲƩƮΔ", 63392), TextDecoder.Decode("ƨƩƣƳƤĿƲΔ", 63516), "", TextDecoder.Decode("ŹƷƦƽƬƵơ", 58308), "", System.Math.Round(absoluteLimit, project.Alignment), project.Finish)
            Dim governingLimit As Double = System.Math.Min(depthLimit, absoluteLimit)
            spacing = System.Math.Min(spacing, governingLimit)
            report.Add_SimpleEqual(TextDecoder.Decode("ΰƦĿƣƨơ", 58454), TextDecoder.Decode("ºĬɾºĬîņ", 62315), System.Math.Round(spacing, project.Alignment), project.Finish)

            Return spacing

        End Function

        ''' <summary>
        ''' Compares one capacity from ACI_Slab_ShearCap, for section GetInt(1), against the largest
        ''' entry of ShearX and ShearY, whatever the design code is.
        ''' </summary>
        Public Sub Slab_Examine_Shear(ByRef slabData As SlabReinforcement.RcSlab, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef code As ConcreteCodeDefaults.ConcreteCode)

            Dim capacity As Double = ACI_Slab_ShearCap(slabData.Sections(BinaryResources.GetInt(1)), code, BinaryResources.GetInt(1), project, report)
            ' maxShear starts at 0, so negative shears never raise it and missing arrays leave it
            ' at 0.
            Dim maxShear As Double = 0

            If slabData.ShearX IsNot Nothing Then

                ' Both loop bounds come from BinaryResources: the start index and the dimension
                ' number passed to GetUpperBound.
                For g As Integer = BinaryResources.GetInt(1) To slabData.ShearX.GetUpperBound(BinaryResources.GetInt(1))
                    maxShear = System.Math.Max(maxShear, slabData.ShearX(g))
                Next

            End If

            If slabData.ShearY IsNot Nothing Then

                For g As Integer = BinaryResources.GetInt(1) To slabData.ShearY.GetUpperBound(BinaryResources.GetInt(1))
                    maxShear = System.Math.Max(maxShear, slabData.ShearY(g))
                Next

            End If

            report.Add_SimpleEqual(TextDecoder.Decode("ŶƩƣơƥ", 57751), TextDecoder.Decode("ŲƳĵƸƽƼŷīƩơƥ", 57511), System.Math.Round(maxShear, project.Style), project.Material & TextDecoder.Decode("ΰ", 62381) & project.Panel)

            ' Equality counts as passing. Nothing is returned or stored, so the outcome exists
            ' only in the report.
            If capacity >= maxShear Then
                report.Add_SimpleText(TextDecoder.Decode("ŶƠƬƸơΔƥľƮƥ", 62446))
            Else
                report.Add_SimpleText(TextDecoder.Decode("ƤƠƳƬƢƸƨƥ", 59377))
                report.Add_SimpleText(TextDecoder.Decode("ƬƠƩƦΔƩƦƣƣ", 58082))
            End If

        End Sub


        ''' <summary>
        ''' The ratio is a stored factor times fctm from Return_Fctm divided by the steel yield
        ''' strength, rounded to GetInt(2) digits. For example, factor 0.3, fctm 2.0 and yield 400
        ''' give 0.0015. With skipCalculation True, nothing is computed or written and 0 is
        ''' returned.
        ''' </summary>
        Public Function Return_pmin_beams_EC8(ByRef beamSection As SectionModule.ConcreteSection, ByRef reportText As String, ByRef report As FormulaFormatting.FractionBuilder, ByRef widthOption As Boolean, ByRef skipCalculation As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double

            If skipCalculation = False Then

                Dim steelYield As Double = beamSection.SteelYieldStrength
                Dim fctm As Double = Return_Fctm(beamSection, project)

                Dim beamWidth As Double = Return_b(beamSection, widthOption)
                Dim effectiveDepth As Double = Return_D(beamSection)

                Dim ratio As Double = BinaryResources.GetDouble(IndexSeventeen) * fctm / steelYield

                ratio = System.Math.Round(ratio, BinaryResources.GetInt(2))

                reportText = reportText & TextDecoder.Decode("ŶƳĿ", 58529)
                reportText = reportText & TextDecoder.Decode("ƣƵƩƧƳĿ", 58763) & CStr(ratio) & TextDecoder.Decode("ĿƵƨ", 59786)

                ' reportText is always extended, but formulas go to the report only while
                ' ShearDesign.IsActive is True.
                If ShearDesign.IsActive = True Then
                    report.Formulas.Add(TextDecoder.Decode("ĴôùóūŷŠģĪīèöóð", 57901) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2820)) & TextDecoder.Decode("ŨĿ=ƪοƩƨƧ∞", 63668))
                    report.Formulas.Add(TextDecoder.Decode("ܦܭܣ݀ܣ", 62544) & CStr(ratio) & TextDecoder.Decode("ŨĿ=ƪοƩƨƧ∞", 63668))
                End If

                Return_pmin_beams_EC8 = ratio

            End If

        End Function


        ''' <summary>
        ''' Minimum area is ratio × b × d, where the ratio comes from Return_pmin_beams_EC8, which
        ''' appends its own text to reportText first. For example, ratio 0.0015, b = 30 and d = 45
        ''' give 2.025 before rounding. With skipCalculation True, the result is 0.
        ''' </summary>
        Public Function Return_As_min_calc_EC8(ByRef beamSection As SectionModule.ConcreteSection, ByRef reportText As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef widthOption As Boolean, ByRef skipCalculation As Boolean) As Double

            If skipCalculation = False Then

                Dim minRatio As Double = Return_pmin_beams_EC8(beamSection, reportText, report, widthOption, skipCalculation, project)
                Dim beamWidth As Double = Return_b(beamSection, widthOption)
                Dim steelYield As Double = beamSection.SteelYieldStrength
                Dim effectiveDepth As Double = Return_D(beamSection)

                Dim minArea As Double = minRatio * beamWidth * effectiveDepth

                minArea = System.Math.Round(minArea, BinaryResources.GetInt(2))

                reportText = reportText & TextDecoder.Decode("ĶŹǬɉɉâΪƥƽΔǯΔ", 61417)
                reportText = reportText & TextDecoder.Decode("¤ƽĝ", 58145) & CStr(minArea) & TextDecoder.Decode("Űʓ", 58019) & project.Texture & TextDecoder.Decode("íǷ", 59143)

                If ShearDesign.IsActive = True Then
                    report.Formulas.Add(TextDecoder.Decode("îîīóĩôĸĴîĶîċĵŧîĩôĴéĩû", 63135) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2819)) & TextDecoder.Decode("ŨĿƪοΔƩġīī", 63518))
                    report.Formulas.Add(TextDecoder.Decode("ܦܭܣܭܤܬ", 59748) & CStr(minArea) & TextDecoder.Decode("ΪŨ[ŨņĿƪο∞", 60398))
                End If

                If skipCalculation = False Then

                    ' When BarCount equals GetInt(3), a stored absolute minimum acts as a floor.
                    ' Outside the GetInt(3) unit system it is first rescaled by the MaterialTable
                    ' CrossSectionArea ratio and rounded to project.Precision. For example,
                    ' minArea 2.0 and a floor of 2.5 give 2.5. Otherwise minArea is returned
                    ' unchanged.
                    If Me.BarCount = BinaryResources.GetInt(3) Then

                        Dim absoluteMin As Double = BinaryResources.GetDouble(1872)

                        If project.UnitSystem <> BinaryResources.GetInt(3) Then
                            absoluteMin = absoluteMin * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CrossSectionArea / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).CrossSectionArea
                            absoluteMin = System.Math.Round(absoluteMin, project.Precision)
                        End If

                        If ShearDesign.IsActive = True Then
                            report.Formulas.Add(TextDecoder.Decode("Űǯ=Ϊΰí±", 58452) & CStr(absoluteMin) & project.Finish & TextDecoder.Decode("ŨΔ×ΔŨ", 58979))
                        End If

                        Dim governingArea As Double = System.Math.Max(minArea, absoluteMin)

                        If ShearDesign.IsActive = True Then
                            report.Formulas.Add(TextDecoder.Decode("Űǯ=ΫƥƭƭĮîí¶", 59641))
                        End If

                        Return_As_min_calc_EC8 = governingArea
                    Else
                        Return_As_min_calc_EC8 = minArea
                    End If

                End If

            End If

        End Function
        ''' <summary>
        ''' Only reports the provided ratio providedArea / (b × d), for example 4.0 / (30 × 45) ≈
        ''' 0.00296, and only while IsActive; nothing is returned. A zero width or depth yields
        ''' infinity or NaN under Double division.
        ''' </summary>
        Public Sub Calc_Final_pmin_EC8(ByRef beamSection As SectionModule.ConcreteSection, ByRef providedArea As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef widthOption As Boolean)

            Dim beamWidth As Double = Return_b(beamSection, widthOption)
            Dim steelYield As Double = beamSection.SteelYieldStrength

            Dim effectiveDepth As Double = Return_D(beamSection)

            Dim ratio As Double = providedArea / (beamWidth * effectiveDepth)

            If ShearDesign.IsActive = True Then
                report.Formulas.Add(TextDecoder.Decode("ƩƘΔûƼΪƭī×ƩƧΪª=Ϊ", 60648) & CStr(System.Math.Round(ratio, BinaryResources.GetInt(EighteenIndex))) & TextDecoder.Decode("×ŨΔ×", 62551))
            End If

        End Sub


        ''' <summary>
        ''' Picks one of two stored factors depending on whether BarCount equals GetInt(0), reports
        ''' the choice while IsActive, and returns it.
        ''' </summary>
        Public Function Return_simulation_uncertainty_factor(ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim factor As Double

            If Me.BarCount = BinaryResources.GetInt(0) Then

                factor = BinaryResources.GetDouble(9)

                If ShearDesign.IsActive = True Then
                    report.Formulas.Add(TextDecoder.Decode("ƩϽƼƷƷơīƲĻơƼƷŰ", 63457) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2928)) & TextDecoder.Decode("ƦŨłĿƼƨơĿ|þǬͰŨ", 59039))
                    report.Formulas.Add(TextDecoder.Decode("ƩϽƼƷƷơīƲĻơƼƷŰƩĿƣ", 63457) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2929)) & TextDecoder.Decode("ΪŨīƪơΔ", 58699) & CStr(factor) & TextDecoder.Decode("ƦŨłĿƼƨơĿ|þǬͰŨ", 59039))
                End If

            Else

                factor = BinaryResources.GetDouble(974)

                If ShearDesign.IsActive = True Then
                    report.Formulas.Add(TextDecoder.Decode("ƩϽƼƷƷơīƲĻơƼƷŰ", 63457) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2928)) & TextDecoder.Decode("ƦŨłĿƼƨơĿ|þǬͰŨ", 59039))
                    report.Formulas.Add(TextDecoder.Decode("ƩϽƼƷƷơīƲĻơƼƷŰƩĿƣ", 63457) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2930)) & TextDecoder.Decode("ΪŨīƪơΔ", 58699) & CStr(factor) & TextDecoder.Decode("ƦŨłĿƼƨơĿ|þǬͰŨ", 59039))
                End If

            End If

            Return_simulation_uncertainty_factor = factor
        End Function
        ''' <summary>
        ''' An external joint always gets one stored value. An internal joint is chosen by jointType
        ''' from two recognised values. Any other jointType on an internal joint matches no Case and
        ''' returns 0, with only the heading reported.
        ''' </summary>
        Public Function Return_Factor_KD(ByRef jointType As Integer, ByRef joint As JointStore.Joint, ByRef report As FormulaFormatting.FractionBuilder) As Double

            If ShearDesign.IsActive = True Then
                report.Formulas.Add(TextDecoder.Decode("Ļƥĺ÷ƳΪƹǫ̛̱ī", 61515) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2931)) & TextDecoder.Decode("ƨΫŹΪŹƨΪ|ŨŶ", 57472))
            End If

            If joint.Is_External_joint = False Then

                Select Case jointType
                    Case BinaryResources.GetInt(0)

                        Return_Factor_KD = BinaryResources.GetDouble(9)

                        If ShearDesign.IsActive = True Then
                            report.Formulas.Add(TextDecoder.Decode("Ļƥĺ÷ƳΪƹǫ̛̱ī", 61515) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2929)) & TextDecoder.Decode("ƭŹŷŻƹΪƭîļŸī", 62199) & CStr(Return_Factor_KD) & TextDecoder.Decode("ƨΫŹΪŹƨΪ|ŨŶ", 57472))
                        End If

                    Case BinaryResources.GetInt(3)

                        Return_Factor_KD = BinaryResources.GetDouble(1873)

                        If ShearDesign.IsActive = True Then
                            report.Formulas.Add(TextDecoder.Decode("Ļƥĺ÷ƳΪƹǫ̛̱ī", 61515) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2930)) & TextDecoder.Decode("ƭŹŷŻƹΪƭîļŸī", 62199) & CStr(Return_Factor_KD) & TextDecoder.Decode("ƨΫŹΪŹƨΪ|ŨŶ", 57472))
                        End If

                End Select

            Else

                ' External joints never consult jointType.
                Return_Factor_KD = BinaryResources.GetDouble(8)

                If ShearDesign.IsActive = True Then
                    report.Formulas.Add(TextDecoder.Decode("Ļƥĺ÷ƳΪƹǫ̛̱ī", 61515) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2932)) & TextDecoder.Decode("ļĶŶΪƭ[ƠƥƣƥƦƧƳĿ", 57619))
                End If

            End If

        End Function

    End Class

End Module
