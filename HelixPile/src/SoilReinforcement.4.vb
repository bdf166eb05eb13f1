Partial Module SoilReinforcement

    ''' <summary>
    ''' Resizes every per-stage array of the support so its upper bound is nos (nos + 1 stages,
    ''' index 0 to nos). ReDim Preserve keeps the values at indexes that still exist, drops those
    ''' above nos and gives new slots their type's default. All arrays must share this bound because
    ''' the design routines index each of them with the same stage number.
    ''' </summary>
    Public Sub REDIM_Support_Parameters(ByVal nos As Integer, ByRef ss As Support)
        ReDim Preserve ss.IsActive(nos)
        ReDim Preserve ss.Prestress(nos)
        ReDim Preserve ss.IsFixedatEnd(nos)
        ReDim Preserve ss.IsFixedatWall(nos)
        ReDim Preserve ss.IsPrestressed(nos)
        ReDim Preserve ss.LiveLoads(nos)
        ReDim Preserve ss.ThermalE(nos)
        ReDim Preserve ss.Temperature(nos)
        ReDim Preserve ss.PaccidentH(nos)
        ReDim Preserve ss.PaccidentY(nos)
        ReDim Preserve ss.TreatSlabAsPlug(nos)
        ReDim Preserve ss.AutoLength(nos)
        ReDim Preserve ss.AxialForces(nos)
        ReDim Preserve ss.FxBasic(nos)
        ReDim Preserve ss.Depth(nos)
        ReDim Preserve ss.DisplacementsEnd(nos)

        ReDim Preserve ss.FxST(nos)
        ReDim Preserve ss.FxEND(nos)
        ReDim Preserve ss.Pall(nos)
        ReDim Preserve ss.Pthermal(nos)
        ReDim Preserve ss.PallGEO(nos)
        ReDim Preserve ss.PallSTR(nos)
        ReDim Preserve ss.Pult(nos)
        ReDim Preserve ss.PultGEO(nos)
        ReDim Preserve ss.PultSTR(nos)
        ReDim Preserve ss.ResultsExist(nos)
        ReDim Preserve ss.StressCheck(nos)
        ReDim Preserve ss.SubgradeReactions(nos)
        ReDim Preserve ss.UtilizationStr(nos)
        ReDim Preserve ss.LayerForces(nos)
        ReDim Preserve ss.Depths(nos)
        ReDim Preserve ss.OverloadValues(nos)
        ReDim Preserve ss.AxialForces2(nos)
        ReDim Preserve ss.FS_ULT(nos)
        ReDim Preserve ss.FS_GEO(nos)
        ReDim Preserve ss.LeftMoments(nos)
        ReDim Preserve ss.RightMoments(nos)

        ' The auxiliary, label and anchor arrays follow the same bound. Update_SupportDesign later
        ' rebuilds AuxValue11 and the label arrays from IsActive's upper bound when they are
        ' missing, so IsActive must be resized along with them.
        ReDim Preserve ss.AuxValue1(nos)
        ReDim Preserve ss.AuxValue2(nos)
        ReDim Preserve ss.AuxValue3(nos)
        ReDim Preserve ss.AuxValue4(nos)
        ReDim Preserve ss.AdhesionFactors(nos)
        ReDim Preserve ss.AuxValue6(nos)
        ReDim Preserve ss.AuxValue7(nos)
        ReDim Preserve ss.AuxValue8(nos)
        ReDim Preserve ss.AuxValue9(nos)
        ReDim Preserve ss.AuxValue10(nos)
        ReDim Preserve ss.AuxValue11(nos)
        ReDim Preserve ss.StageLabel1(nos)
        ReDim Preserve ss.Anchors(nos)
        ReDim Preserve ss.MyXML(nos)
        Dim ist As Integer
        ' Every slot from 0 to nos gets a new FractionBuilder, including slots that already held
        ' one, so any formula text recorded for earlier stages is discarded here. The design
        ' routines clear MyXML(stage).Formulas without a null check, so each slot must hold an
        ' object.
        For ist = 0 To nos
            ss.MyXML(ist) = New FormulaFormatting.FractionBuilder
        Next

        'Update soil reinforcement design
        Dim lastParam As Integer = ss.SoilReinfStageParam.Count - 1
        ' Brings the SoilReinfStageParam list to exactly nos + 1 entries. For example, with 3
        ' entries (lastParam 2) and nos 4, defaults are added at indexes 3 and 4; with 6 entries
        ' and nos 3, indexes 5 and then 4 are removed. Equal counts leave the list unchanged.
        If lastParam < nos Then
            For ip = lastParam + 1 To nos
                ss.SoilReinfStageParam.Add(New AnchorModule.ReinforcementParameters)
            Next
        ElseIf lastParam > nos Then
            ' Removal runs from the highest index downward, so each RemoveAt hits an index that is
            ' still valid.
            For ip = lastParam To nos + 1 Step -1
                ss.SoilReinfStageParam.RemoveAt(ip)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Designs every support for one stage. It first reads the stage's factors once through
    ''' SetDesignFactorsForSupport. Then, for each support, it resets that stage's result slots and
    ''' dispatches on Type to the matching checker. Inactive supports have their capacities zeroed
    ''' instead. The stage must be within every support's per-stage arrays, as sized by
    ''' REDIM_Support_Parameters.
    ''' </summary>
    Public Sub Update_SupportDesign(ByVal stage As Integer, ByRef supports As List(Of Support), ByRef retainingWall As WallAnalysis.RetainingWall,
                              ByRef boring As BoringHelpers.Boring, ByRef designOption As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                              ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection,
                              ByRef ncp As Integer, ByRef ReturnFs As Boolean, ByRef JustCheckAnchors As Boolean,
                              ByRef sMainLeft As String, ByRef sMainRight As String, ByRef project As CountryLookup.ProjectModel)


        ' An empty list returns before any factors are computed.
        If supports.Count = 0 Then Exit Sub
        Dim lastSupport As Integer = supports.Count - 1
        Dim fileLeft As String = Nothing
        Dim fileRight As String = Nothing
        ' These starting values only matter for outputs that SetDesignFactorsForSupport leaves
        ' untouched. It reassigns all of them, apart from its last parameter.
        Dim anchorFactor, tempAnchorFactor, permAnchorFactor As Double
        anchorFactor = 1
        tempAnchorFactor = 1
        permAnchorFactor = 1
        Dim useCodeFactors As Boolean
        useCodeFactors = False

        Dim concreteFactor, steelFactor, materialFactor, pileStFactor, skinFactor, pileBFactor, wallFactor As Double
        concreteFactor = 230
        steelFactor = 51
        materialFactor = 1
        pileStFactor = 1
        skinFactor = 1
        pileBFactor = 1
        wallFactor = 1
        Dim useWallFS As Boolean


        ' Arguments map by position: anchorFactor→Fr, tempAnchorFactor→Fa, permAnchorFactor→Fs,
        ' useCodeFactors→apd, concreteFactor→Fm1, steelFactor→FM2, materialFactor→FM3,
        ' pileStFactor→FM4, skinFactor→FMt1, pileBFactor→Fq1, wallFactor→Fq2, useWallFS→Ftotref.
        ' useWallFS is a Boolean passed to a Double ByRef parameter, so it is converted in and
        ' back. It turns True only when Ftotref ends up nonzero.
        Call SetDesignFactorsForSupport(section, stage, codeSet, anchorFactor, tempAnchorFactor, permAnchorFactor, useCodeFactors, concreteFactor, steelFactor, materialFactor, pileStFactor, skinFactor, pileBFactor, wallFactor, useWallFS)


        For iSup = 0 To lastSupport

            ' Empties this stage's formula record so the checker below writes a fresh report
            ' rather than appending to the last run.
            supports.Item(iSup).MyXML(stage).Formulas.Clear()
            ' AuxValue11 is created on demand with IsActive's upper bound before this stage's slot
            ' is written.
            If supports.Item(iSup).AuxValue11 Is Nothing Then ReDim Preserve supports.Item(iSup).AuxValue11(supports.Item(iSup).IsActive.GetUpperBound(0))
            supports.Item(iSup).AuxValue11(stage) = 0
            ' Starting value of 3 for both ratios. Only Type 7 overwrites SubgradeReactions, and
            ' only Types 6 and 7 overwrite UtilizationStr, so the other types keep 3.
            supports.Item(iSup).SubgradeReactions(stage) = 3
            supports.Item(iSup).UtilizationStr(stage) = 3
            supports.Item(iSup).StressCheck(stage) = 0

            ' The label arrays are created on demand like AuxValue11 and cleared for this stage on
            ' every run.
            If supports.Item(iSup).StageLabel1 Is Nothing Then ReDim Preserve supports.Item(iSup).StageLabel1(supports.Item(iSup).IsActive.GetUpperBound(0))
            If supports.Item(iSup).StageLabel2 Is Nothing Then ReDim Preserve supports.Item(iSup).StageLabel2(supports.Item(iSup).IsActive.GetUpperBound(0))
            supports.Item(iSup).StageLabel1(stage) = ""
            supports.Item(iSup).StageLabel2(stage) = ""
            If supports.Item(iSup).IsActive(stage) = True Then

                ' Reset for each support so that one support's temporary or permanent factor does
                ' not carry over to the next. The factor stays 1 when code factors are off.
                anchorFactor = 1
                Dim factorNote As String = ""
                If useCodeFactors = True Then
                    ' Non-permanent supports take the factor read from F_ANCH_T and permanent ones
                    ' the factor from F_ANCH_P. The note appends the value rounded to two places,
                    ' e.g. 1.3456 becomes 1.35.
                    If supports.Item(iSup).IsPermanent = False Then
                        anchorFactor = tempAnchorFactor
                        factorNote = My.Resources.dd14 & Math.Round(anchorFactor, 2)
                    Else
                        anchorFactor = permAnchorFactor
                        factorNote = My.Resources.dd15 & Math.Round(anchorFactor, 2)
                    End If
                End If


                ' Type codes not listed below only receive the resets made above.
                Select Case supports.Item(iSup).Type
                    Case Is = 0
                        Dim checker As New StrutChecker
                        ' Tieback checks get the anchor factor, the skin and pile factors, and the
                        ' wall found through the support's WallIndex.
                        Call checker.PerformTiebackChecks(supports(iSup), iSup, stage, section, skinFactor, codeSet, JustCheckAnchors, anchorFactor, pileStFactor, pileBFactor, section.MyWall(supports.Item(iSup).WallIndex), soilLayers, boring, ReturnFs, sMainLeft, sMainRight, factorNote, project)
                    Case Is = 1
                        Dim checker As New StrutChecker
                        ' Struts and rakers are checked structurally with the code-set wall factor
                        ' when useWallFS is set.
                        Call checker.PerformStrutSTRchecks(supports(iSup), stage, iSup, section, useWallFS, wallFactor, project)
                    Case Is = 2
                        Dim checker As New StrutChecker
                        Call checker.PerformRakerSTRchecks(supports(iSup), stage, iSup, section, useWallFS, wallFactor, project)
                    Case Is = 3
                        ' Slab support. Index selects the slab in project.Slabs, so it must be a
                        ' valid slab position.
                        Dim slabIndex As Integer = supports(iSup).Index
                        supports.Item(iSup).ResultsExist(stage) = True
                        supports.Item(iSup).AuxValue11(stage) = 0

                        ' Precedence: default 1, then the stage's own FS_STR_Wall if the stage
                        ' enables it, then the code-set wall factor if useWallFS is set. For
                        ' example, stage FS 1.5 with useWallFS and wallFactor 1.2 gives 1.2.
                        Dim wallFS As Double = 1
                        If section.Walls(0).Stages(stage).UseWallFS = True Then wallFS = section.Walls(0).Stages(stage).FS_STR_Wall
                        If useWallFS = True Then wallFS = wallFactor
                        supports.Item(iSup).FS_ULT(stage) = wallFS

                        Dim slabRatio As Double = project.Slabs(slabIndex).FlangeWidth / section.ProjectInfo.UnitScale
                        Dim useFemResults As Boolean = False
                        ' FE results are used only when the section runs FE, the support has
                        ' FemResults, and this stage's ArcLength has an upper bound above 0, i.e.
                        ' at least two points. Otherwise the non-FE moments and shears are used.
                        If section.UseFE() = True Then
                            If supports.Item(iSup).FemResults IsNot Nothing Then
                                If supports.Item(iSup).FemResults(stage).ArcLength.GetUpperBound(0) > 0 Then useFemResults = True
                            End If
                        End If
                        If useFemResults = True Then
                            Call SlabSupportFactoredMomentsShearsFEM(supports(iSup), stage, project.Slabs(supports(iSup).Index),
                                                                     concreteFactor, steelFactor, section.ProjectInfo,
                                                                     project.Concrete)
                        Else
                            Call SlabSupportFactoredMomentsShears(supports(iSup), stage, project.Slabs(supports(iSup).Index),
                                                                  concreteFactor, steelFactor, section.ProjectInfo,
                                                                  project.Slabs, project.Concrete)
                        End If

                        Dim checker As New StrutChecker
                        ' The output files are produced after the factored moments and shears
                        ' above have been stored on the support.
                        Call checker.GenerateFiles_SlabSupportOneStage(section, iSup, project.Concrete, project.RebarSteel, SlabDesign.MaterialCodes(section.ConcCodeIndex), fileLeft, ncp, fileRight, stage, True, wallFS, supports(iSup).MyXML(stage), project.Slabs, supports(iSup))
                    Case Is = 4
                        ' Types 4 and 5 get no design here. Their capacities, stress check and
                        ' primary moment are zeroed and the stage is marked as having results.
                        supports.Item(iSup).ResultsExist(stage) = True
                        supports.Item(iSup).PultGEO(stage) = 0
                        supports.Item(iSup).PallGEO(stage) = 0
                        supports.Item(iSup).PallSTR(stage) = 0
                        supports.Item(iSup).PultSTR(stage) = 0
                        supports.Item(iSup).StressCheck(stage) = 0
                        supports.Item(iSup).MomentsPrimary(stage) = 0
                    Case Is = 5
                        supports.Item(iSup).ResultsExist(stage) = True
                        supports.Item(iSup).PultGEO(stage) = 0
                        supports.Item(iSup).PallGEO(stage) = 0
                        supports.Item(iSup).PallSTR(stage) = 0
                        supports.Item(iSup).PultSTR(stage) = 0
                        supports.Item(iSup).StressCheck(stage) = 0
                        supports.Item(iSup).MomentsPrimary(stage) = 0
                    Case Is = 6
                        supports.Item(iSup).ResultsExist(stage) = True
                        supports.Item(iSup).PultGEO(stage) = 0
                        supports.Item(iSup).PallGEO(stage) = 0
                        supports.Item(iSup).PallSTR(stage) = 0
                        supports.Item(iSup).PultSTR(stage) = 0
                        supports.Item(iSup).StressCheck(stage) = 0
                        supports.Item(iSup).UtilizationStr(stage) = 0
                        supports.Item(iSup).MomentsPrimary(stage) = 0

                        ' Type 6 uses the same wall-FS precedence as the slab case. Loads and
                        ' moments must be computed before CalculateCapacity, which is then given
                        ' the same wallFS.
                        Dim wallFS As Double = 1
                        If section.Walls(0).Stages(stage).UseWallFS = True Then wallFS = section.Walls(0).Stages(stage).FS_STR_Wall
                        If useWallFS = True Then wallFS = wallFactor
                        supports.Item(iSup).FS_ULT(stage) = wallFS

                        Call BeamDesignHelpers.Entries(supports.Item(iSup).Index).CalculateSupportLoadsAndMoments(supports(iSup), stage, project.DesignLoads, wallFS, section)
                        Call BeamDesignHelpers.Entries(supports.Item(iSup).Index).CalculateCapacity(supports(iSup), project.DesignLoads, stage, ncp, iSup, SteelCodes.CodeRecords(section.MySupportSteelCodeALL), SlabDesign.MaterialCodes(section.ConcCodeIndex), project.Concrete, project.Steel, project.RebarSteel, section.ProjectInfo, section, wallFS, project.Connectors2)
                    Case Is = 7
                        ' Pile side is the negated DR_Side of the support's wall for this stage,
                        ' e.g. DR_Side 1 gives -1.
                        Dim pileSide As Integer = 0 - section.Walls(supports.Item(iSup).WallIndex).Stages(stage).DR_Side
                        Dim useFe As Boolean = section.UseFE()
                        Dim pileResult As MOD_HelicalPileResults.HelicalPileResults = PileAnalysisModule.PileAnalyzer.PerformSupportPileAnalysisOneStage(section, supports(iSup), soilLayers, stage, useFe, project, pileSide)
                        ' The sign of the axial force picks the geotechnical capacities: zero or
                        ' positive uses the compression values, negative the tension values.
                        If supports.Item(iSup).AxialForces(stage) >= 0 Then
                            supports.Item(iSup).PallGEO(stage) = pileResult.PallGEO(stage)
                            supports.Item(iSup).PultGEO(stage) = pileResult.PultGEO(stage)
                        Else
                            supports.Item(iSup).PallGEO(stage) = pileResult.PallGEOtension(stage)
                            supports.Item(iSup).PultGEO(stage) = pileResult.PultGEOtension(stage)
                        End If

                        supports.Item(iSup).PultSTR(stage) = pileResult.PultSTR(stage)
                        supports.Item(iSup).PallSTR(stage) = pileResult.PallSTR(stage)
                        supports.Item(iSup).StressCheck(stage) = pileResult.StressCheck(stage)
                        supports.Item(iSup).SubgradeReactions(stage) = pileResult.StressCheckGEO(stage)
                        supports.Item(iSup).UtilizationStr(stage) = pileResult.StressCheckSTR(stage)
                        supports.Item(iSup).ResultsExist(stage) = pileResult.ResultsExist(stage)
                        ' LayerForces takes McapXX from the first p-y result point of this stage.
                        supports.Item(iSup).LayerForces(stage) = pileResult.StressPoints(stage).PYpileRES(0).McapXX
                        supports.Item(iSup).OverloadValues(stage) = pileResult.OverloadValues(stage)

                        ' Copies the pile's stage results into AnchorData for later use.
                        Call pileResult.CopyStageResults(supports(iSup).AnchorData, stage)


                    ' Types 8 to 10 share one capacity routine, which writes into this stage's
                    ' formula record.
                    Case 8, 9, 10
                        ' Soil reinforcement design
                        supports(iSup).SetSoilReinforcementCapacities(stage, section, codeSet, project, boring, supports(iSup).MyXML(stage))
                        supports.Item(iSup).ResultsExist(stage) = True
                End Select

            Else
                'Disabled support are not designed
                supports.Item(iSup).Pall(stage) = 0
                ' ResultsExist is not changed in this branch, so it keeps whatever an earlier run
                ' stored.
                supports.Item(iSup).Pult(stage) = 0
                supports.Item(iSup).PultGEO(stage) = 0
                supports.Item(iSup).PallGEO(stage) = 0
                supports.Item(iSup).PallSTR(stage) = 0
                supports.Item(iSup).PultSTR(stage) = 0
                supports.Item(iSup).StressCheck(stage) = 0
                supports.Item(iSup).MomentsPrimary(stage) = 0
                supports.Item(iSup).LayerForces(stage) = 0
                supports.Item(iSup).Depths(stage) = 0
                supports.Item(iSup).OverloadValues(stage) = 0
                supports.Item(iSup).AxialForces2(stage) = 0
                supports.Item(iSup).Anchors(stage) = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills every factor output for a stage. Defaults come first, then the concrete values of the
    ''' section's material code. When the stage uses multiple codes or a soil code, the code set's
    ''' first case overrides them, and the pile resistance factors are read last. Ftotref is written
    ''' only inside the code branch, so otherwise the caller's value is kept.
    ''' </summary>
    Public Sub SetDesignFactorsForSupport(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                              ByRef Fr As Double, ByRef Fa As Double, ByRef Fs As Double, ByRef apd As Boolean,
                              ByRef Fm1 As Double, ByRef FM2 As Double, ByRef FM3 As Double, ByRef FM4 As Double,
                              ByRef FMt1 As Double, ByRef Fq1 As Double, ByRef Fq2 As Double, ByRef Ftotref As Double)
        Fr = 1
        Fa = 1
        Fs = 1
        apd = False
        Fm1 = 230
        FM2 = 51
        FM3 = 1
        FM4 = 1
        FMt1 = 1
        Fq1 = 1
        ' This lookup sits outside the Try, so an invalid ConcCodeIndex raises to the caller.
        Fm1 = SlabDesign.MaterialCodes(section.ConcCodeIndex).DesignShear
        FM2 = SlabDesign.MaterialCodes(section.ConcCodeIndex).UnitFactor
        Fq2 = 1

        ' Or evaluates both flags. Either one being true brings in case 0 of the code set.
        If section.Walls(0).Stages(stage).UseMultipleCodes = True Or section.Walls(0).Stages(stage).SoilCode_Use = True Then
            Fa = codeSet.Cases(0).F_ANCH_T
            Fs = codeSet.Cases(0).F_ANCH_P
            Fm1 = codeSet.Cases(0).F_LV
            FM2 = codeSet.Cases(0).F_LP
            apd = True
            ' CDbl of a Boolean gives -1 for True and 0 for False.
            Ftotref = CDbl(codeSet.Cases(0).UseWallFS)
            Fq2 = codeSet.Cases(0).F_Wall
            FMt1 = codeSet.Cases(0).F_Qskin
            ' A zero or negative wall factor falls back to 1, e.g. 0 becomes 1.
            If Fq2 <= 0 Then Fq2 = 1
        End If

        ' Any exception here is ignored, leaving Fq1 and FM4 at the values already set, 1 by
        ' default.
        Try
            If section.Walls(0).Stages(stage).SoilCode_Use = True Then
                ' For a soil code, column SoilCode_Index is used; the GammaB and GammaST lists of
                ' its pile resistance case 3 are indexed by the RcombPiles value of case
                ' SoilCode_Case.
                Fq1 = SoilCodeDefaults.Columns(section.Walls(0).Stages(stage).SoilCode_Index).PileResistanceCases(3).GammaB(SoilCodeDefaults.Columns(section.Walls(0).Stages(stage).SoilCode_Index).Cases(section.Walls(0).Stages(stage).SoilCode_Case).RcombPiles)
                FM4 = SoilCodeDefaults.Columns(section.Walls(0).Stages(stage).SoilCode_Index).PileResistanceCases(3).GammaST(SoilCodeDefaults.Columns(section.Walls(0).Stages(stage).SoilCode_Index).Cases(section.Walls(0).Stages(stage).SoilCode_Case).RcombPiles)
            End If
            ' Checked second, so when both flags are set the code set's own entry 0 wins.
            If section.Walls(0).Stages(stage).UseMultipleCodes = True Then
                Fq1 = codeSet.PileResistanceCases(3).GammaB(0)
                FM4 = codeSet.PileResistanceCases(3).GammaST(0)
            End If

        Catch ex As Exception

        End Try
    End Sub

End Module
