Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Refines one stress point from the in-situ test records that the design section points to
        ''' (SPT, DCP, CPT), then sets its shaft geometry by pile type and computes the base design
        ''' shear. After that it lets the Texas cone, DCP and CPT side-friction methods replace the
        ''' base shear, and finally applies the non-redundant pile adjustment. Every step works on
        ''' the same ByRef stressPoint. The overrides therefore come after
        ''' SetStressPointDesignShearNH, and the non-redundant adjustment comes last, so it sees
        ''' whichever shear survived.
        ''' </summary>
        Public Sub CalculateStressPointDesignShearNH(ByRef profile As CountryLookup.ProjectModel,
                                                                         ByVal profileIndex As Integer,
                                                                         ByVal boringData As BoringHelpers.Boring,
                                                                         ByVal pilePointsIndex As Integer,
                                                                         ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                                                         ByRef soilCodes As SoilCodeDefaults.SoilCodeSet,
                                                                         ByRef designSection As SummaryTableBuilder.DesignSection,
                                                                         ByRef Verbose_output As Boolean,
                                                                         ByRef IsComb_episodic_Event As Boolean,
                                                                         ByRef IsFatigue As Boolean,
                                                                         ByRef errString As String,
                                                                         ByRef stressPoint As MOD_HelicalPileResults.StressPoint,
                                                                         ByRef results As FormulaFormatting.FractionBuilder,
                                                                         ByRef helicalPile As MOD_Helical.Helical_Pile,
                                                                         ByRef AnalysisOptions As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                                         ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults,
                                                                         ByVal PlasticSettings As Boolean,
                                                                         ByRef havePYerror As Boolean,
                                                                         Optional ByRef messageDoNotShowAgain As Boolean = False)

            'determine index
            Dim SPTIndex As Integer = -1
            ' Both indices stay at -1 unless a record was actually applied below.
            ' SetStressPointSHeffect receives them, so -1 tells it that no SPT or DCP record was
            ' used.
            Dim DCPIndex As Integer = -1

            ' SptRecords must exist and the index must be at least the GetInt(1) value. The inner
            ' check then keeps the index at or below Count minus the GetInt(0) value, and every
            ' lookup into SptRecords is guarded by it.
            If profile.SptRecords IsNot Nothing AndAlso designSection.SPTindex >= BinaryResources.GetInt(1) Then
                If designSection.SPTindex <= profile.SptRecords.Count - BinaryResources.GetInt(0) Then
                    ' The enclosing If already holds SPTindex at or below the same bound, so
                    ' Math.Min returns designSection.SPTindex unchanged. SPTIndex records that the
                    ' SPT record was applied.
                    SPTIndex = Math.Min(designSection.SPTindex, profile.SptRecords.Count - BinaryResources.GetInt(0))
                    AdjustStressPointsFromSPTrecord(profileIndex, designSection, profile.SptRecords(designSection.SPTindex), soilCodes, stressPoint, AnalysisOptions.SoilFrictionFromSPT, AnalysisOptions, helicalPile, pileResults)

                End If
                ' Lateral (P-y) parameters come from the same SPT record only when
                ' EstimatePropertiesFromSPTOrCPT is set. Otherwise the lateral values set by
                ' earlier steps are kept.
                If designSection.SPTindex <= profile.SptRecords.Count - BinaryResources.GetInt(0) Then
                    If AnalysisOptions.LateralAssume.EstimatePropertiesFromSPTOrCPT Then
                        AdjustStressPointsLateralAnalysisParameters(profileIndex, designSection, profile.SptRecords(designSection.SPTindex), stressPoint, AnalysisOptions)

                    End If
                End If
            End If

            ' AndAlso evaluates the index test first, so DCP_Records is checked for Nothing only
            ' when the index passes. DCPIndex is set only after AdjustStressPointsFromDCPrecord
            ' has run.
            If designSection.DCP_Index >= BinaryResources.GetInt(1) AndAlso profile.DCP_Records IsNot Nothing Then
                If designSection.DCP_Index <= profile.DCP_Records.Count - BinaryResources.GetInt(0) Then
                    AdjustStressPointsFromDCPrecord(profileIndex, designSection, profile.DCP_Records(designSection.DCP_Index), soilCodes, stressPoint, AnalysisOptions.SoilFrictionFromSPT, AnalysisOptions, helicalPile, pileResults)
                    DCPIndex = designSection.DCP_Index
                    If AnalysisOptions.LateralAssume.EstimatePropertiesFromSPTOrCPT Then

                        AdjustStressPointsLateralAnalysisParametersDCP(profileIndex, designSection, profile.DCP_Records(designSection.DCP_Index), stressPoint, AnalysisOptions)

                    End If
                End If
            End If

            ' Each Boolean is mapped to 1 or 0 and compared with the GetInt(1) value. The plain
            ' And evaluates both comparisons, and the trailing AndAlso then requires CptRecords to
            ' exist. The CPT log is applied only when all three hold.
            If If(designSection.CPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(AnalysisOptions.IgnoreCPTsoilStrengths, 1, 0) = BinaryResources.GetInt(1) AndAlso profile.CptRecords IsNot Nothing Then
                ' Range guard for the CptRecords lookup, using the same upper bound as the SPT and
                ' DCP branches.
                If designSection.CPTindex <= profile.CptRecords.Count - BinaryResources.GetInt(0) Then
                    AdjustStressPointsFromCPTlog(profileIndex, designSection, profile.CptRecords(designSection.CPTindex), soilCodes, stressPoint, AnalysisOptions.SoilFrictionFromSPT, helicalPile, AnalysisOptions, profile)
                End If
            End If

            ' Runs after all record adjustments, so it sees the stress point as adjusted by SPT,
            ' DCP and CPT. It also gets SPTIndex and DCPIndex, which are -1 when no record was
            ' used.
            SetStressPointSHeffect(profileIndex, boringData, soilLayers, soilCodes, designSection, Verbose_output, IsComb_episodic_Event, IsFatigue, errString, stressPoint, helicalPile.IsHelical, SPTIndex, helicalPile, AnalysisOptions, DCPIndex)

            'update effects
            Select Case helicalPile.GeneralType

                ' GeneralType 0 uses the NH shaft diameter and width routines, and the type equal
                ' to GetInt(3) uses the stone-column ones. Any other type leaves shaft diameter
                ' and widths as they were before this call.
                Case 0
                    Set_Dshaft_AtStressPointsNH(stressPoint, helicalPile)
                    Set_XYwidthsStressPointsNH(stressPoint, helicalPile, designSection.ProjectInfo)
                Case BinaryResources.GetInt(3)
                    Set_Dshaft_AtStressPointsStoneColumns(stressPoint, helicalPile)
                    Set_XYwidthsStressPointsStoneColumns(stressPoint, helicalPile, designSection.ProjectInfo)
            End Select


            'update design shear
            SetStressPointDesignShearNH(profileIndex, stressPoint, Verbose_output, designSection, AnalysisOptions, errString, CountryLookup.HelicalAnchors(helicalPile.Index), results, helicalPile)


            ' This block has no null or range check of its own on SptRecords. A missing list or an
            ' out-of-range index raises inside the Try, the empty Catch swallows it, and the base
            ' design shear stays in place.
            If designSection.SPTindex >= BinaryResources.GetInt(1) Then

                Try
                    If AnalysisOptions.UseTexasDOTcone AndAlso profile.SptRecords(designSection.SPTindex).IsTexasCone Then 'Texas cone and torque cone
                        ' TXdotMethod selects the Texas cone routine (0, 1 or 2). Any other value
                        ' leaves the design shear unchanged, as does a record whose IsTexasCone is
                        ' False.
                        Select Case AnalysisOptions.TXdotMethod
                            Case 0 'cone
                                SetStressPointDesignShearTexasCone(profileIndex, stressPoint, designSection, AnalysisOptions, errString, CountryLookup.HelicalAnchors(helicalPile.Index), results, helicalPile, profile.SptRecords(designSection.SPTindex))
                            Case 1
                                SetStressPointDesignShearTexasConeSalman(profileIndex, stressPoint, designSection, AnalysisOptions, errString, CountryLookup.HelicalAnchors(helicalPile.Index), results, helicalPile, profile.SptRecords(designSection.SPTindex))
                            Case 2
                                SetStressPointDesignShearTexasConeSalman2024(profileIndex, stressPoint, designSection, AnalysisOptions, errString, CountryLookup.HelicalAnchors(helicalPile.Index), results, helicalPile, profile.SptRecords(designSection.SPTindex))
                        End Select
                    End If
                Catch ex As Exception

                End Try
            End If

            ' The DCP override runs only when DCP_Method exceeds the GetInt(1) value. Only the
            ' case equal to the GetInt(0) value calls SetStressPointDesignShearTRM_DIP. Exceptions
            ' are swallowed, as in the SPT block.
            If designSection.DCP_Index >= BinaryResources.GetInt(1) Then

                Try
                    If AnalysisOptions.DCP_Method > BinaryResources.GetInt(1) Then


                        Select Case AnalysisOptions.DCP_Method
                            Case BinaryResources.GetInt(0)

                                'update design shear 
                                SetStressPointDesignShearTRM_DIP(profileIndex, stressPoint, designSection, AnalysisOptions, errString, CountryLookup.HelicalAnchors(helicalPile.Index), results, helicalPile, profile.DCP_Records(designSection.DCP_Index))

                        End Select
                    End If
                Catch ex As Exception
                End Try
            End If

            ' CPT side friction replaces the design shear only when CPT_fsSideMethod exceeds the
            ' GetInt(1) value and the index is in range. havePYerror and messageDoNotShowAgain are
            ' passed ByRef, so the callee can set them for this method's caller.
            If designSection.CPTindex >= BinaryResources.GetInt(1) AndAlso profile.CptRecords IsNot Nothing Then
                If designSection.CPTindex <= profile.CptRecords.Count - BinaryResources.GetInt(0) Then
                    If AnalysisOptions.CPT_fsSideMethod > BinaryResources.GetInt(1) Then
                        AdjustStressPointDesignShearFromCPTlog(AnalysisOptions.CPT_fsSideMethod, profileIndex, designSection, profile.CptRecords(designSection.CPTindex), soilCodes, stressPoint, AnalysisOptions.CPT_fs_PercentToUpper, helicalPile, AnalysisOptions, havePYerror, messageDoNotShowAgain, BinaryResources.GetInt(1) <> 0)
                    End If
                End If
            End If

            'nonredundant effects
            AdjustDesignShearForNonRedundantPiles(profileIndex, stressPoint, helicalPile, soilCodes, results)

        End Sub

        ''' <summary>
        ''' Assigns a SECTION_TYPE to each P-y result entry in several passes: a default for the
        ''' grouted zone, a reset beyond the grout length limit, the external pipe zone, then the
        ''' external reinforced-concrete zones. Each pass can overwrite the one before, so the order
        ''' sets priority. A point inside the bond length of an external RC casing ends with the
        ''' bond type, whatever came earlier.
        ''' </summary>
        Public Sub PassSectionTypeToStressPoints(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef profileIndex As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef helicalPile As MOD_Helical.Helical_Pile)

            ' lastIndex is the upper bound of PYpileRES along the dimension given by GetInt(1).
            ' Every loop below runs from the GetInt(1) value up to it.
            Dim lastIndex As Integer = stressPoint.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))

            'Set Default PY profile for shaft in grout zone
            Dim Pysection_type_for_Shaft_in_GroutZone As Integer = BinaryResources.GetInt(1)

            ' The default changes only for anchor section types GetInt(1) or GetInt(3) on a
            ' grouted shaft. It becomes the GetInt(3) type only when the grout diameter exceeds
            ' the anchor's Dp, and otherwise the GetInt(0) type.
            If (anchor.SectionType = BinaryResources.GetInt(1) Or anchor.SectionType = BinaryResources.GetInt(3)) AndAlso helicalPile.ShaftIsGrouted Then
                Pysection_type_for_Shaft_in_GroutZone = BinaryResources.GetInt(0)
                If helicalPile.ShaftGroutDiameter > anchor.Dp Then
                    'SHAFT GROUTED AND PILE IS GROUTED, USE LATERAL ASSESSMENT FOR GROUT
                    Pysection_type_for_Shaft_in_GroutZone = BinaryResources.GetInt(3)
                End If
            End If
            For i = BinaryResources.GetInt(1) To lastIndex
                stressPoint.PYpileRES(i).SECTION_TYPE = Pysection_type_for_Shaft_in_GroutZone
            Next

            Dim XYsect1 As Integer
            Dim XYsect2 As Integer
            Dim distance As Double
            ' Points farther than Lfree + Lfix − ShaftGrout_Offset from the node reference revert
            ' to the GetInt(1) type. For example, Lfree 2, Lfix 6 and offset 1 give a limit of 7,
            ' so a point at 7.5 reverts and one at 6.9 keeps the grouted type.
            If helicalPile.ShaftGroutLimitLength And helicalPile.ShaftIsGrouted Then
                distance = helicalPile.Lfree + helicalPile.Lfix - helicalPile.ShaftGrout_Offset
                For i = BinaryResources.GetInt(1) To lastIndex
                    XYsect2 = BinaryResources.GetInt(1)
                    ' XYsect2 is reset to the GetInt(1) value before every distance call in each
                    ' loop, so every point is measured with the same first argument.
                    If StressPointDistanceFromNodes(XYsect2, i, stressPoint) > distance Then
                        stressPoint.PYpileRES(i).SECTION_TYPE = BinaryResources.GetInt(1)
                    End If
                Next

            End If

            ' Points within Lexternal of the reference get the external pipe type. A grouted shaft
            ' switches that to the GetInt(15) type. This pass overwrites both earlier passes.
            If anchor.HasExternalPipe Then
                distance = helicalPile.Lexternal
                'SET PROFILE FOR EXTERNAL PIPE 
                Dim external_Pipe_section_type As Integer = BinaryResources.GetInt(2)
                If helicalPile.ShaftIsGrouted Then
                    external_Pipe_section_type = BinaryResources.GetInt(15)
                End If

                For i = BinaryResources.GetInt(1) To lastIndex

                    XYsect2 = BinaryResources.GetInt(1)
                    If StressPointDistanceFromNodes(XYsect2, i, stressPoint) <= distance Then
                        stressPoint.PYpileRES(i).SECTION_TYPE = external_Pipe_section_type
                    End If

                Next
            End If

            ' Two zones apply. Points within Lexternal get the casing type (GetInt(16), reusing
            ' the default variable), and points within the bond length get the GetInt(17) type.
            ' The bond test runs second, so a point inside both zones ends with the bond type.
            If anchor.HasExternalRC Then

                'Exterior reinforcement
                Pysection_type_for_Shaft_in_GroutZone = BinaryResources.GetInt(16)
                XYsect1 = BinaryResources.GetInt(17)

                distance = helicalPile.Lexternal
                Dim bondlength As Double = helicalPile.LrcONLY
                ' An LrcONLY equal to the GetDouble(8) value is replaced by the GetDouble(3) value
                ' before it is used as the bond length.
                If bondlength = BinaryResources.GetDouble(8) Then bondlength = BinaryResources.GetDouble(3)

                For i = BinaryResources.GetInt(1) To lastIndex

                    XYsect2 = BinaryResources.GetInt(1)
                    Dim tempD As Double = StressPointDistanceFromNodes(XYsect2, i, stressPoint)
                    If tempD <= distance Then
                        'exterior concrete casing
                        stressPoint.PYpileRES(i).SECTION_TYPE = Pysection_type_for_Shaft_in_GroutZone
                    End If

                    If tempD <= bondlength Then
                        stressPoint.PYpileRES(i).SECTION_TYPE = XYsect1
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Builds a fresh code set, resets its cases and fills it with the user's temporary code
        ''' for this stage, then delegates to Return_DesignPileWeightBase. Callers that already hold
        ''' a code set can call the base function directly and skip this setup.
        ''' </summary>
        Public Function Return_DesignPileWeight(ByRef stageIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef loadDirection As Integer, ByRef results As FormulaFormatting.FractionBuilder, ByRef defaultFactor As Double, ByRef helicalPile As MOD_Helical.Helical_Pile) As Double

            Dim codeSet As New SoilCodeDefaults.SoilCodeSet
            codeSet.ResetCases(BinaryResources.GetInt(1))
            ' The user code index comes from the design section. Return_TempUserCode receives
            ' stageIndex and this index together with codeSet.
            Dim codeIndex As Integer = design.Return_UserCodeIndex()
            design.Return_TempUserCode(stageIndex, codeIndex, codeSet)
            Return Return_DesignPileWeightBase(stageIndex, design, loadDirection, results, defaultFactor, codeSet, helicalPile)

        End Function

        ''' <summary>
        ''' Returns the pile weight times a load factor and logs both steps to results. Both factors
        ''' start at defaultFactor and are replaced only when the stage uses a soil code or multiple
        ''' codes. For example, PileWeight 4.0 with F_LP 1.25 in the unfavourable direction returns
        ''' 5.0.
        ''' </summary>
        Public Function Return_DesignPileWeightBase(ByRef stageIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef loadDirection As Integer, ByRef results As FormulaFormatting.FractionBuilder, ByRef defaultFactor As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef helicalPile As MOD_Helical.Helical_Pile) As Double

            Dim weight As Double = helicalPile.PileWeight
            Dim factorUnfavourable As Double = defaultFactor
            Dim factorFavourable As Double = defaultFactor

            ' Factors come from the case at index GetInt(1) of the code set. Or evaluates both
            ' stage flags.
            If design.Stages(stageIndex).SoilCode_Use Or design.Stages(stageIndex).UseMultipleCodes Then
                factorUnfavourable = codeSet.Cases(BinaryResources.GetInt(1)).F_LP
                factorFavourable = codeSet.Cases(BinaryResources.GetInt(1)).F_LPfavor
                ' When IsActive6 is set, the dead-load FS bounds replace F_LP: ValMax is the
                ' unfavourable factor and ValMin the favourable one.
                If codeSet.IsActive6 Then
                    factorUnfavourable = codeSet.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMax
                    factorFavourable = codeSet.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMin
                End If
            End If

            ' Logs the unfactored weight rounded to the project's RoundingDigits. Only the logged
            ' text is rounded.
            results.Add_SimpleEqual(TextDecoder.Decode("", 61548), TextDecoder.Decode("", 57949), CStr(Math.Round(helicalPile.PileWeight, design.ProjectInfo.RoundingDigits)), design.ProjectInfo.BaseIndex)

            ' A loadDirection at or above the GetInt(1) value takes the unfavourable factor, and
            ' any lower value takes the favourable one.
            If loadDirection >= BinaryResources.GetInt(1) Then
                weight *= factorUnfavourable
                results.Add_TwoParameterMultiply(TextDecoder.Decode("", 62389), TextDecoder.Decode("", 63219), TextDecoder.Decode("", 61548), TextDecoder.Decode("", 57949), TextDecoder.Decode("", 63460), TextDecoder.Decode("", 62118), CStr(Math.Round(weight, design.ProjectInfo.RoundingDigits)), design.ProjectInfo.BaseIndex)
            Else
                weight *= factorFavourable
                results.Add_TwoParameterMultiply(TextDecoder.Decode("", 62389), TextDecoder.Decode("", 61946), TextDecoder.Decode("", 61548), TextDecoder.Decode("", 57949), TextDecoder.Decode("", 63460), TextDecoder.Decode("", 63166), CStr(Math.Round(weight, design.ProjectInfo.RoundingDigits)), design.ProjectInfo.BaseIndex)
            End If

            ' The returned weight is the unrounded product, so later sums are free of report
            ' rounding.
            Return weight

        End Function

    End Class

End Module
