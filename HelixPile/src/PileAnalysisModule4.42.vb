#Disable Warning IDE1006 ' Naming Styles
Partial Friend Module PileAnalysisModule4
#Enable Warning IDE1006 ' Naming Styles


    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Design stress from the code set for the section's Fy and depth, times area, times
        ''' s.Ratio. The area, stress and product are each written to report.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcodeSteel(ByRef pile As MOD_Helical.Helical_Pile, ByRef i As Integer, ByRef codeParams As BuildingCodeTables.CodeSet, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef PileSect As SteelBeamXml.SteelBeamSection, ByRef OnlyTimber As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim capacity As Double
            Dim FxPile As Double
            Dim areaPile As Double
            Dim sectionDepth As Double

            ' The material type passed to the code set is one stored value, swapped for another
            ' when OnlyTimber is set. This lets the same routine produce either design stress.
            Dim materialType As Integer = BinaryResources.GetInt(3)
            If OnlyTimber = True Then materialType = BinaryResources.GetInt(0)

            'steel capacity
            report.Add_SimpleText("Pile Capacity for Steel = " & codeParams.CodeName)

            sectionDepth = PileSect.D
            FxPile = codeParams.ReturnDesignFy_Material(i, s, PileSect.Fy, pile, sectionDepth, materialType, BinaryResources.GetInt(1) <> 0, "Pile capacity", "Shaft Bearing Capacity", report)
            areaPile = PileSect.A

            ' capacity starts at zero, so += yields just Fy × A × Ratio. For example, 250 × 0.004
            ' × 1 = 1.
            capacity += FxPile * areaPile * s.Ratio

            report.Add_SimpleEqual("Ap", TextDecoder.Decode("", 57654), CStr(System.Math.Round(areaPile, s.Precision)), s.Texture)
            report.Add_SimpleEqual("fy", TextDecoder.Decode("", 60144), CStr(System.Math.Round(FxPile, s.Style)), s.Solvent)
            report.Add_TwoParameterMultiply("FyPile", TextDecoder.Decode("", 63594), TextDecoder.Decode("", 62370), TextDecoder.Decode("", 57654), "Pile capacity", TextDecoder.Decode("", 60144), CStr(System.Math.Round(capacity, s.Style)), s.Material)

            Return capacity
        End Function

        ''' <summary>
        ''' This overload computes the same structural steel capacity. When i passes the threshold,
        ''' it adds soil shaft and tip shares built from shaftUC, defaultUC and design stresses
        ''' derived from optimizedUC.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcodeSteel(ByRef pile As MOD_Helical.Helical_Pile, ByRef i As Integer, ByRef codeParams As BuildingCodeTables.CodeSet, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef PileSect As SteelBeamXml.SteelBeamSection, ByRef OnlyTimber As Boolean, ByRef report As FormulaFormatting.FractionBuilder, shaftUC As Double, defaultUC As Double, optimizedUC As Double, ByRef isJacked As Boolean) As Double

            Dim capacity As Double
            Dim FxPile As Double
            Dim areaPile As Double
            Dim sectionDepth As Double

            Dim materialType As Integer = BinaryResources.GetInt(3)
            If OnlyTimber = True Then materialType = BinaryResources.GetInt(0)

            Dim FySoilDefault As Double
            Dim FySoilOptimized As Double
            Dim shaft_capacity As Double
            Dim Qp_opt As Double
            Dim capacity2 As Double

            'steel capacity
            report.Add_SimpleText("Pile Capacity for Steel = " & codeParams.CodeName)

            sectionDepth = PileSect.D
            FxPile = codeParams.ReturnDesignFy_Material(i, s, PileSect.Fy, pile, sectionDepth, materialType, BinaryResources.GetInt(1) <> 0, "Pile capacity", "Shaft Bearing Capacity", report)
            areaPile = PileSect.A

            capacity += FxPile * areaPile * s.Ratio

            report.Add_SimpleEqual("Ap", TextDecoder.Decode("", 60114), CStr(System.Math.Round(areaPile, s.Precision)), s.Texture)
            report.Add_SimpleEqual("fy", TextDecoder.Decode("", 58799), CStr(System.Math.Round(FxPile, s.Style)), s.Solvent)

            ' At or above the threshold, the soil shares are added to the steel capacity.
            ' Otherwise only the steel capacity is returned, reported with a different unit
            ' suffix.
            If i >= BinaryResources.GetInt(1) Then
                report.Add_TwoParameterMultiply("τUlt", "zi", TextDecoder.Decode("", 58628), TextDecoder.Decode("", 60114), "Pile capacity", TextDecoder.Decode("", 58799), CStr(System.Math.Round(capacity, s.Style)), s.Material)

                ' The tip material type switches to a second stored value for jacked piles, which
                ' changes only the tip design stress. The shaft type stays fixed.
                Dim tipMaterialType As Integer = BinaryResources.GetInt(19)
                If isJacked Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58260))
                    tipMaterialType = BinaryResources.GetInt(18)
                End If

                Dim shaftMaterialType As Integer = BinaryResources.GetInt(17)
                ' Both calls pass optimizedUC as the strength and differ only in material type.
                ' FySoilDefault is therefore the shaft stress and FySoilOptimized the tip stress.
                FySoilDefault = codeParams.ReturnDesignFy_Material(i, s, optimizedUC, pile, sectionDepth, shaftMaterialType, BinaryResources.GetInt(1) <> 0, "Pile capacity", TextDecoder.Decode("", 57462), report)
                FySoilOptimized = codeParams.ReturnDesignFy_Material(i, s, optimizedUC, pile, sectionDepth, tipMaterialType, BinaryResources.GetInt(1) <> 0, "Pile capacity", TextDecoder.Decode("", 63570), report)

                ' Shaft share = shaftUC × shaft stress × Ratio. For example, 2 × 50 × 1 = 100.
                shaft_capacity = shaftUC * FySoilDefault * s.Ratio

                report.Add_SimpleEqual(TextDecoder.Decode("", 59034), TextDecoder.Decode("", 57382), CStr(System.Math.Round(shaftUC, s.Precision)), s.Texture)
                report.Add_SimpleEqual(TextDecoder.Decode("", 57636), TextDecoder.Decode("", 60015), CStr(System.Math.Round(FySoilDefault, s.Style)), s.Solvent)
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58137), TextDecoder.Decode("", 59582), TextDecoder.Decode("", 58628), TextDecoder.Decode("", 57382), "Pile capacity", TextDecoder.Decode("", 60015), CStr(System.Math.Round(shaft_capacity, s.Style)), s.Material)

                ' The tip share is computed only when defaultUC reaches the stored minimum.
                ' Otherwise Qp_opt stays zero and capacity2 holds the shaft share alone.
                If defaultUC >= BinaryResources.GetDouble(8) Then
                    Qp_opt = defaultUC * FySoilOptimized * s.Ratio

                    report.Add_SimpleEqual(TextDecoder.Decode("", 57392), TextDecoder.Decode("", 58233), CStr(System.Math.Round(defaultUC, s.Precision)), s.Texture)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57636), TextDecoder.Decode("", 63570), CStr(System.Math.Round(FySoilOptimized, s.Style)), s.Solvent)
                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58137), TextDecoder.Decode("", 59199), TextDecoder.Decode("", 58628), TextDecoder.Decode("", 58233), "Pile capacity", TextDecoder.Decode("", 60331), CStr(System.Math.Round(Qp_opt, s.Style)), s.Material)
                End If

                ' For example, a tip share of 30 plus a shaft share of 100 gives 130, which is
                ' then added on top of the steel capacity.
                capacity2 = Qp_opt + shaft_capacity
                report.Add_TwoParameterAdd(TextDecoder.Decode("", 62512), TextDecoder.Decode("", 59812), TextDecoder.Decode("", 57963), TextDecoder.Decode("", 59582), TextDecoder.Decode("", 57963), TextDecoder.Decode("", 59199), CStr(System.Math.Round(capacity2, s.Style)), s.Material & TextDecoder.Decode("", 59772))
                capacity += capacity2
                report.Add_TwoParameterAdd(TextDecoder.Decode("", 63029), TextDecoder.Decode("", 58598), TextDecoder.Decode("", 57963), TextDecoder.Decode("", 59812), TextDecoder.Decode("", 57963), "zi", CStr(System.Math.Round(capacity, s.Style)), s.Material & TextDecoder.Decode("", 59772))
            Else
                report.Add_TwoParameterMultiply("τUlt", "zi", TextDecoder.Decode("", 58628), TextDecoder.Decode("", 60114), "Pile capacity", TextDecoder.Decode("", 58799), CStr(System.Math.Round(capacity, s.Style)), s.Material & TextDecoder.Decode("", 62144))
            End If
            Return capacity
        End Function

        ''' <summary>
        ''' Evaluates every non-helical segment through AxialCapacityUltStructuralCodes with fixed
        ''' option flags and returns the smallest result, so the weakest segment governs.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcode_NH_ULT(ByRef pile As MOD_Helical.Helical_Pile, ByRef i As Integer, ByRef concreteCode As ConcreteCodeDefaults.ConcreteCode, ByRef steelCode As SteelCodes.SteelCode, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef codeParams As TimberDesignModule.TimberDesignCode, ByRef project As CountryLookup.ProjectModel) As Double

            Dim NH_piles As New List(Of Double)

            ' Each entry of pile.Li names a section in project.NonHelicalSections through
            ' NonHelicalIndex. One capacity is computed per entry, so two entries naming the same
            ' section give the same value twice.
            For y As Integer = BinaryResources.GetInt(0) To pile.Li.Count
                NH_piles.Add(AxialCapacityUltStructuralCodes(pile, project.NonHelicalSections(pile.Li(y - BinaryResources.GetInt(0)).NonHelicalIndex), i, project, concreteCode, steelCode, s, codeParams, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetFloat(20)))
            Next


            ' The minimum is seeded from one stored entry and then compared against the later
            ' ones, so the result is always one of the computed capacities.
            Dim min_val As Double = NH_piles(BinaryResources.GetInt(1))


            For y As Integer = BinaryResources.GetInt(3) To NH_piles.Count
                min_val = System.Math.Min(min_val, NH_piles(y - BinaryResources.GetInt(0)))
            Next

            Return min_val

        End Function

        ''' <summary>
        ''' Same scan as the ultimate version, but the caller's flightingOption and
        ''' Ultimate_compressive_Capacity become OptUseFS and FS. Each segment may therefore be
        ''' divided by that factor before the minimum is taken.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcode_NH_DES(ByRef pile As MOD_Helical.Helical_Pile, ByRef i As Integer, ByRef concreteCode As ConcreteCodeDefaults.ConcreteCode, ByRef steelCode As SteelCodes.SteelCode, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef codeParams As TimberDesignModule.TimberDesignCode, ByRef flightingOption As Boolean, ByRef Ultimate_compressive_Capacity As Double, ByRef project As CountryLookup.ProjectModel) As Double

            Dim NH_piles As New List(Of Double)
            For y As Integer = BinaryResources.GetInt(0) To pile.Li.Count
                NH_piles.Add(AxialCapacityUltStructuralCodes(pile, project.NonHelicalSections(pile.Li(y - BinaryResources.GetInt(0)).NonHelicalIndex), i, project, concreteCode, steelCode, s, codeParams, flightingOption, Ultimate_compressive_Capacity, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetFloat(20)))
            Next


            Dim min_val As Double = NH_piles(BinaryResources.GetInt(1))


            For y As Integer = BinaryResources.GetInt(3) To NH_piles.Count
                min_val = System.Math.Min(min_val, NH_piles(y - BinaryResources.GetInt(0)))
            Next

            Return min_val

        End Function

        ' Steel type of a concrete-filled box section (as the twin PileAnalysisCalculator reads it).
        Private Const SteelTypeConcreteBox As Integer = 4

        ''' <summary>
        ''' Ultimate structural capacity of one non-helical section (NH is late-bound): SectionType 3 is
        ''' steel, 4 is timber, any other goes through the concrete code. Twin of
        ''' PileAnalysisCalculator.AxialCapacityUltStructuralCodes, reading materials from the project.
        ''' </summary>
        Public Function AxialCapacityUltStructuralCodes(ByRef pile As MOD_Helical.Helical_Pile, ByRef NH As Object, ByRef LoadType As Integer, ByRef project As CountryLookup.ProjectModel, ByRef C As ConcreteCodeDefaults.ConcreteCode, ByRef S As SteelCodes.SteelCode, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef TD As TimberDesignModule.TimberDesignCode, ByRef OptUseFS As Boolean, ByRef FS As Double, Optional isnonprismatic As Boolean = False, Optional previoussectionid As Integer = 0, Optional percentage As Single = 0) As Double
            ' NH is late-bound, so SectionType, getSteelSection, getConcreteSection, getD,
            ' getAbearing and TimberId are resolved at run time. NH must expose whichever of these
            ' its branch uses.
            Dim Pst As Double
            If NH.SectionType = 3 Then 'STEEL
                Dim ST As SteelBeamXml.SteelBeamSection = NH.getSteelSection()
                ' Steel capacity = A × Fy × S.Thickness × ConvFY. For example, 0.01 × 350 × 0.9 ×
                ' 1 = 3.15.
                Pst = ST.A * ST.Fy * S.Thickness * MyI.ConvFY
                ' A concrete-box steel section also gets its internal plus external concrete area
                ' times the design concrete strength. This happens only when LoadType is
                ' non-negative and the section is flagged as holding concrete.
                If ST.Type = SteelTypeConcreteBox And LoadType >= 0 Then
                    Dim CS As SectionModule.ConcreteSection = NH.getConcreteSection()
                    If CS.SteelSecHasConc Then
                        Dim Fcd As Double, Fyd As Double
                        Dim Atot As Double = CS.SteelSection_ExternalConcreteArea() + CS.SteelSection_InternalConcreteArea()
                        ' ReturnDesignFyFc fills Fcd and Fyd through its reference arguments. Only
                        ' Fcd is used here.
                        C.ReturnDesignFyFc(CS.ConcreteStrength, Fcd, CS.SteelYieldStrength, Fyd, False, 6, False)
                        Pst += (Atot * Fcd) * MyI.ConvFY
                    End If
                End If
                ' The factor divides the capacity only when OptUseFS is set and the steel code is
                ' not a service code. For example, an FS of 2 halves it.
                If OptUseFS = True Then
                    If S.IsService = False Then Pst *= (1 / FS)
                End If
            ElseIf NH.SectionType = 4 Then 'TIMBER
                Dim BML As BeamLoadFunctions.BeamLoad
                Dim BMC As SteelBeamXml.BeamCheckData
                ' The timber depth and bearing area come from NH using percentage,
                ' previoussectionid and isnonprismatic. The bearing area also depends on whether
                ' the pile tip is plugged.
                Dim fa As Double = NH.getD(percentage, previoussectionid, isnonprismatic)
                Dim fb As Double = NH.getAbearing(pile.PileTipIsPlugged(), percentage, previoussectionid, isnonprismatic)
                Dim TimberID As Integer = NH.TimberId
                Dim min_pit As Double = 0
                Dim analyzer As New TimberDesignModule.DesignCalculator
                ' The calculator fills BMC through the call, and BMC.Pa becomes the capacity. A
                ' new report builder is passed, so these steps are not added to any caller's
                ' report.
                analyzer.Analyze(New FormulaFormatting.FractionBuilder, fa, fb, min_pit, BML, BMC, MyI, project.StructuralMaterials(TimberID), TD, fa, 0, min_pit, True, False)
                Pst = BMC.Pa
                If OptUseFS = True Then
                    If TD.IsService = False Then Pst *= (1 / FS)
                End If
            Else 'concrete codes
                Dim CS2 As SectionModule.ConcreteSection = NH.getConcreteSection()
                Pst = AxialCapacityUltCSECWithPileSTRcode(pile, LoadType, C, S, MyI, CS2, project)
                ' For concrete the factor is applied whenever OptUseFS is set, with no
                ' service-code check as the steel and timber branches have.
                If OptUseFS = True Then Pst *= (1 / FS)
            End If
            Return Pst
        End Function

        ''' <summary>
        ''' Two concrete types get a fixed stored ratio. Any other type uses bar area divided by
        ''' gross area, scaled by a stored factor. For example, 0.002 / 0.1 = 0.02 before scaling.
        ''' </summary>
        Public Shared Function ReturnReinforcementPercent(ByRef Novel As Object) As Double
            Dim ratio As Double
            If Novel.ConcreteType = BinaryResources.GetInt(2) Then
                ratio = BinaryResources.GetDouble(3)
            ElseIf Novel.ConcreteType = BinaryResources.GetInt(15) Then
                ratio = BinaryResources.GetDouble(3)
            Else

                Dim barArea As Double
                Dim grossArea As Double
                Dim newSection As New SectionModule.ConcreteSection(BinaryResources.GetInt(0))

                Dim pile_prop As SectionModule.ConcreteSection = Novel.LongitudinalReinforcement
                barArea = pile_prop.ReturnTotalLongBarArea()
                ' Gross area is computed from the same bar total used as the numerator, so both
                ' terms of the ratio come from one section.
                grossArea = pile_prop.ReturnGrossConcreteArea(barArea)

                ratio = BinaryResources.GetDouble(88) * barArea / grossArea

            End If

            Return ratio

        End Function

        ''' <summary>
        ''' Maps the pile install method to a concrete type code. Any method not matched by a case
        ''' keeps the initial value of bt.
        ''' </summary>
        Public Function ReturnPileConcreteType(ByRef IsPrecast As Boolean, ByRef PileSect As SectionModule.ConcreteSection, ByRef pile As MOD_Helical.Helical_Pile) As Integer
            Dim bt As Integer = BinaryResources.GetInt(1)

            Dim pilemethod As Integer = pile.PileInstallMethod
            Select Case pilemethod
                Case BinaryResources.GetInt(0) + 1

                    ' Only the two driven precast values listed change bt. Any other value leaves
                    ' the initial value.
                    Select Case pile.PrecastTypeDriven
                        Case 0
                            bt = BinaryResources.GetInt(15)
                        Case BinaryResources.GetInt(0)
                            bt = BinaryResources.GetInt(16)

                    End Select

                ' For this method and the next two, precast gives one type. Cast-in-place gives
                ' another, which a casing overrides with a third.
                Case BinaryResources.GetInt(0)
                    If IsPrecast = True Then
                        bt = BinaryResources.GetInt(18)
                    Else
                        bt = BinaryResources.GetInt(19)
                        If PileSect.HasExternalCasing() Then
                            bt = BinaryResources.GetInt(17)
                        End If
                    End If

                Case BinaryResources.GetInt(0) + 3
                    If IsPrecast = True Then
                        bt = BinaryResources.GetInt(18)
                    Else
                        bt = BinaryResources.GetInt(19)
                        If PileSect.HasExternalCasing() Then
                            bt = BinaryResources.GetInt(17)
                        End If
                    End If

                Case BinaryResources.GetInt(0) + 2

                    If IsPrecast = True Then
                        bt = BinaryResources.GetInt(18)
                    Else
                        bt = BinaryResources.GetInt(19)
                        If PileSect.HasExternalCasing() Then
                            bt = BinaryResources.GetInt(17)
                        End If
                    End If

                ' For these two install methods the type is fixed, whatever the precast flag or
                ' casing.
                Case BinaryResources.GetInt(0) + 4, BinaryResources.GetInt(0) + 5
                    bt = BinaryResources.GetInt(19)
            End Select

            Return bt
        End Function

        ''' <summary>
        ''' Starts with UppNode_Ind at the last node and LowNode_Ind at the first. Then the min and
        ''' max over the nodes inside the range narrow them, so with no match both keep these
        ''' starting values.
        ''' </summary>
        Public Sub GetNodeIndexes(ByRef UppNode_Ind As Integer, ByRef LowNode_Ind As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByVal upper_range As Single, ByVal lower_range As Single)
            UppNode_Ind = stressPoint.Z.GetUpperBound(BinaryResources.GetInt(1))
            LowNode_Ind = BinaryResources.GetInt(1)

            For j As Integer = BinaryResources.GetInt(1) To stressPoint.Z.GetUpperBound(BinaryResources.GetInt(1))
                Dim zplus As Single = StressPointDistanceFromStart(j, stressPoint)
                ' The strict comparisons exclude nodes lying exactly on either bound. A node can
                ' match only when upper_range is below lower_range.
                If zplus > upper_range And zplus < lower_range Then
                    UppNode_Ind = System.Math.Min(UppNode_Ind, j)
                    LowNode_Ind = System.Math.Max(LowNode_Ind, j)
                End If
            Next


        End Sub
    End Class

#Disable Warning IDE1006 ' Naming Styles
End Module
#Enable Warning IDE1006 ' Naming Styles
