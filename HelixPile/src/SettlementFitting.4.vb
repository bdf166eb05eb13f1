Partial Friend Module SettlementFitting

    Partial Public Class SettlementFitness


        ''' <summary>
        ''' Applies the best-fitting SPT parameters of the requested stage to the pile and to the settlement settings,
        ''' and returns a copy of the soil layers.
        ''' </summary>
        Private Function ApplySPTParameters(ByVal mSoilParams As OptimizationInput,
                               ByVal pSoilLayers As List(Of EarthPressure.SoilLayer2), ByVal mPile As SummaryTableBuilder.DesignSection, ByVal iStage As Integer, ByVal helicalPile As MOD_Helical.Helical_Pile, ByVal analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) As List(Of EarthPressure.SoilLayer2)

            ' Stores this stage's fitted value in the stage's GeneralInfo. mSoilParams.Values is
            ' indexed by the same stage number, so it must have an entry at iStage.
            mPile.Stages(iStage).GeneralInfo.PHI_SIDE_LOADTESTFIT = mSoilParams.Values(iStage)

            'create a new soil params object with the sptResults.
            analysisSettings.mTipBaseResistance = mSoilParams.mTipBaseResistance
            ' The tip base resistance and tip elastic response are copied from the fitting input
            ' into the settings object passed by the caller. The caller sees these changes after
            ' the function returns.
            analysisSettings.mTipElasticResponse = mSoilParams.mTipElasticResponse

            Dim pSoilLayersReturned As New List(Of EarthPressure.SoilLayer2)
            ' The result is a new list that CopyArray fills from pSoilLayers, so adding or
            ' removing layers in the returned list does not change the caller's list. Both flags
            ' are read from the binary resource table.
            EarthPressure.SoilLayer2.CopyArray(pSoilLayers, pSoilLayersReturned, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
            Return pSoilLayersReturned

        End Function

        ''' <summary>
        ''' This function performs SPT based best fitting for the load test of a stage.
        ''' If SPT data are not available, or the SPT based fitting fails, it calls PerformFitForStage.
        ''' </summary>
        ''' <param name="iStage"></param>
        ''' <param name="pFittingInformation"></param>
        Private Function PerformSPTBasedFitting(ByRef pPile As SummaryTableBuilder.DesignSection, ByRef iStage As Integer, ByRef pBoring As CountryLookup.ProjectModel, ByRef pFittingInformation As CurveOptions) As List(Of EarthPressure.SoilLayer2)
            ' With no load test records there is no measured curve to fit, so the function returns
            ' Nothing instead of a layer list. Callers must handle Nothing.
            If CountryLookup.LoadTestRecords Is Nothing Then Return Nothing
            ' The stage's load test index must lie between the resource-supplied lower bound and
            ' the upper bound of LoadTestRecords. An index outside that range returns Nothing
            ' before any array access.
            If pPile.Stages(iStage).LoadTestIndex < BinaryResources.GetInt(1) Then
                Return Nothing
            ElseIf pPile.Stages(iStage).LoadTestIndex > CountryLookup.LoadTestRecords.GetUpperBound(BinaryResources.GetInt(1)) Then
                Return Nothing
            End If

            'check if SPT data are available for this borehole
            If pPile.SPTindex < BinaryResources.GetInt(1) OrElse pPile.SPTindex >= pBoring.SptRecords.Count - BinaryResources.GetInt(0) Then
                ' If the pile's SPT index falls outside the project's SPT records, the SPT path is
                ' dropped. The general fit in PerformFitForStage then runs for the same stage and
                ' inputs.
                Console.WriteLine(TextDecoder.Decode("f_2", 60403))
                Return PerformFitForStage(pPile, iStage, pBoring, pFittingInformation)
            End If

            Console.WriteLine(TextDecoder.Decode("f_3", 62743) & pPile.SPTindex)

            ' Z minus Lfree minus Lfix of the anchor at the resource-supplied index. Anchors3 must
            ' have an entry at that index.
            Dim AverageWellResistance As Double = pPile.Anchors3(BinaryResources.GetInt(1)).Z - pPile.Anchors3(BinaryResources.GetInt(1)).Lfree - pPile.Anchors3(BinaryResources.GetInt(1)).Lfix

            Dim sptSPTMM As MOD_HelicalPileResults.PYresponse = Nothing
            Dim pLoadIndex = pPile.Stages(iStage).LoadTestIndex
            ' Tolerance is reset on the shared CurveOptions before the fit runs.
            ' FitSoilsToSettlementCurve_OLD later overwrites it with the converged displacement
            ' ratio.
            pFittingInformation.Tolerance = BinaryResources.GetDouble(3)
            ' Mode selects the measured curve. Mode 0 takes the envelope limited to a maximum
            ' settlement, mode 1 takes the virgin curve, and mode 2 ends the SPT fit and returns
            ' Nothing.
            Select Case pFittingInformation.Mode
                Case 0
                    sptSPTMM = CountryLookup.LoadTestRecords(pLoadIndex).ExtractEnvelopeWithMaxSettlement(BinaryResources.GetDouble(60))
                Case 1
                    sptSPTMM = CountryLookup.LoadTestRecords(pLoadIndex).ExtractVirginCurve()
                Case 2
                    Console.WriteLine(TextDecoder.Decode("f_4", 59337))
                    Return Nothing
            End Select

            Dim analysis As New PileAnalysisModule4.PileAnalyzer
            Dim StageBACKUP As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings
            ' The stage settings are copied into StageBACKUP so the fit can change the settlement
            ' flag and Ymax without touching the stage's own GeneralInfo.
            pPile.Stages(iStage).GeneralInfo.CopyTo(StageBACKUP)

            StageBACKUP.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
            ' Ymax is set to the largest measured displacement, so the analyses run to the same
            ' settlement as the load test. For example, y = {0, 2.5, 7.1} gives 7.1.
            StageBACKUP.Settlement_Ymax = GeometryHelpers.Array_FindMax(sptSPTMM.y)

            Dim mResults As New MOD_HelicalPileResults.HelicalPileResults

            Dim pSoilLayers = New List(Of EarthPressure.SoilLayer2)
            ' The working soil layers start as a copy of the project's Sleeves list.
            EarthPressure.SoilLayer2.CopyArray(pBoring.Sleeves, pSoilLayers, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)

            Dim pMotherBoring As BoringHelpers.Boring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            ' The pile's boring is copied into a separate Boring object, which the fitter receives
            ' as its material source. BoringIndex must be a valid index into pBoring.Borings.
            pBoring.Borings(pPile.BoringIndex).CopyTo(pMotherBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

            Try
                Console.WriteLine(TextDecoder.Decode("f_5", 59498))
                ' If the cascaded SPT fit throws, the Catch below logs the message and returns the
                ' general PerformFitForStage result instead. The caller therefore gets either the
                ' SPT fit or the general fit.
                Return FitSPTParametersCascaded(AverageWellResistance, sptSPTMM, analysis, pBoring, pMotherBoring,
                                              pPile, pPile.Anchors3(BinaryResources.GetInt(1)).MyPile, StageBACKUP, pSoilLayers, mResults, iStage,
                                              pFittingInformation)
            Catch ex As Exception
                Console.WriteLine(TextDecoder.Decode("f_6", 62349) & ex.Message)
                Console.WriteLine(TextDecoder.Decode("f_7", 63070))
                Return PerformFitForStage(pPile, iStage, pBoring, pFittingInformation)
            End Try
        End Function


        ''' <summary>
        ''' Runs the general load-test fit for one stage. It applies the same guards and curve
        ''' extraction as the SPT path, then runs the genetic search in
        ''' FitSoilsToSettlementCurve_OLD. It returns Nothing when records or the index are invalid,
        ''' when Mode is 2, or when the search throws.
        ''' </summary>
        Public Function PerformFitForStage(ByRef pPile As SummaryTableBuilder.DesignSection, ByRef iStage As Integer, ByRef pBoring As CountryLookup.ProjectModel, ByRef pFittingInformation As CurveOptions) As List(Of EarthPressure.SoilLayer2)

            If CountryLookup.LoadTestRecords Is Nothing Then Return Nothing
            If pPile.Stages(iStage).LoadTestIndex < BinaryResources.GetInt(1) Then
                Return Nothing
            ElseIf pPile.Stages(iStage).LoadTestIndex > CountryLookup.LoadTestRecords.GetUpperBound(BinaryResources.GetInt(1)) Then
                Return Nothing
            End If
            Dim AverageWellResistance As Double = pPile.Anchors3(BinaryResources.GetInt(1)).Z - pPile.Anchors3(BinaryResources.GetInt(1)).Lfree - pPile.Anchors3(BinaryResources.GetInt(1)).Lfix

            Dim sptSPTMM As MOD_HelicalPileResults.PYresponse = Nothing
            Dim pLoadIndex = pPile.Stages(iStage).LoadTestIndex
            pFittingInformation.Tolerance = BinaryResources.GetDouble(3)
            Select Case pFittingInformation.Mode
                Case 0
                    sptSPTMM = CountryLookup.LoadTestRecords(pLoadIndex).ExtractEnvelopeWithMaxSettlement(BinaryResources.GetDouble(60))
                Case 1
                    sptSPTMM = CountryLookup.LoadTestRecords(pLoadIndex).ExtractVirginCurve()
                Case 2
                    Return Nothing
            End Select

            Dim analysis As New PileAnalysisModule4.PileAnalyzer
            Dim StageBACKUP As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings
            pPile.Stages(iStage).GeneralInfo.CopyTo(StageBACKUP)

            StageBACKUP.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
            StageBACKUP.Settlement_Ymax = GeometryHelpers.Array_FindMax(sptSPTMM.y)

            Dim mResults As New MOD_HelicalPileResults.HelicalPileResults

            Dim pSoilLayers = New List(Of EarthPressure.SoilLayer2)
            EarthPressure.SoilLayer2.CopyArray(pBoring.Sleeves, pSoilLayers, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)

            Dim method = BinaryResources.GetInt(1)
            Dim pMotherBoring As BoringHelpers.Boring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            pBoring.Borings(pPile.BoringIndex).CopyTo(pMotherBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            Dim UseCustomLineMode = pPile.UseCustomLineMode
            Try

                ' iStage is passed as targetSize, which the search uses to index
                ' pileResults.PYresponse and to compute the initial ratio. UseRestart becomes
                ' includeBestInFirstGeneration.
                Return FitSoilsToSettlementCurve_OLD(AverageWellResistance, sptSPTMM, analysis, pBoring, pMotherBoring,
                                                     pPile, pPile.Anchors3(BinaryResources.GetInt(1)).MyPile, StageBACKUP, pSoilLayers, mResults, iStage, pFittingInformation.UseRestart, BinaryResources.GetInt(1) <> 0, pFittingInformation)
            Catch ex As Exception
                method = method
            End Try
            ' Reached only after the search has thrown. Unlike the SPT path there is no further
            ' fallback, so the caller receives Nothing.
            Return Nothing

        End Function

    End Class

End Module
