Partial Module SettlementFitting

    Partial Public Class SettlementFitness

        ''' <summary>
        ''' Fits the soil response to the measured load-settlement curve in three stages that share
        ''' one OptimizationInput. First it sets a single SPT value for all stages, then the tip
        ''' base resistance, then the tip elastic response. Each stage starts from the best values
        ''' of the stage before it and stops as soon as the settlement lies within Tolerance of
        ''' TargetValue. The returned layer list always comes from ApplySPTParameters, whichever
        ''' stage ends the search.
        ''' </summary>
        Private Function FitSPTParametersCascaded(ByVal GroundwaterTable As Double, ByVal pyCurve As MOD_HelicalPileResults.PYresponse, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, ByRef project As CountryLookup.ProjectModel, ByVal boringData As BoringHelpers.Boring, ByVal designSection As SummaryTableBuilder.DesignSection, ByVal helicalPile As MOD_Helical.Helical_Pile, ByVal analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal soilLayers As List(Of EarthPressure.SoilLayer2), ByVal pileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal LayerIndex As Integer, ByVal SPTVaraibles As CurveOptions) As List(Of EarthPressure.SoilLayer2)
            'Find the required SPT number assuming an elastic response. That is, such SPT number value that will give a Cu value that matches the target one. 
            'Then estimate the tip base resistance and, if still needed, the tip elastic response so that the target is matched.

            System.Console.WriteLine("")
            ' These console lines only announce the order of the stages below; nothing reads them.
            System.Console.WriteLine("Prompt 7: Fit-base-failure distribution")
            System.Console.WriteLine("         : Fit-elastic distribution")
            System.Console.WriteLine("         : Fit-distribution of SPT")
            System.Console.WriteLine("         : Compare against the maximum available SPT")


            Dim NumberOfStages As Integer = designSection.GetNumberOfStages()
            ' Holds one SPT value per stage plus the two tip parameters; every search stage below
            ' reads from and writes back into this same object.
            Dim SoilStiffnessParams As New OptimizationInput(NumberOfStages) 'This is where the stiffness parameters will be stored.

            Dim TargetValue As Double = BinaryResources.GetDouble(9)
            ' A stage counts as a success when the absolute difference between the achieved
            ' settlement and TargetValue is at most this value.
            Dim Tolerance As Double = BinaryResources.GetDouble(456) 'we accept as good a fit as possible within this minimum tolerance.

            'Find out the maximum number of SPT that I have to work with.
            Dim MaxSPT As Integer = BinaryResources.GetInt(290)

            'Initialise the parameters
            For m As Integer = 0 To NumberOfStages
                ' The loop runs from 0 up to and including NumberOfStages, so every slot the
                ' search may later overwrite starts from the same resource value.
                SoilStiffnessParams.Values(m) = BinaryResources.GetDouble(9)
            Next
            SoilStiffnessParams.mTipBaseResistance = BinaryResources.GetDouble(9)
            SoilStiffnessParams.mTipElasticResponse = BinaryResources.GetDouble(9)

            ' The FitState uses PlungeLength to judge whether the measured curve shows plunging
            ' failure.
            Dim SortedDepthForDisp As New FitState
            Dim SortedDisplacement As New List(Of DisplacementPoint)
            'Store the values from GroundModel
            For n As Integer = 0 To pyCurve.P.GetUpperBound(0)
                ' Pairs P(n) with y(n) by index, so y must have at least as many entries as P.
                SortedDisplacement.Add(New DisplacementPoint With {.Load = pyCurve.P(n), .Displacement = pyCurve.y(n)})
            Next

            'Find if elastic and plastic part of the curve.
            SortedDepthForDisp.PlungeLength = BinaryResources.GetDouble(17)
            ' For unit systems above 1, the plunge length is scaled by the project's z factor
            ' instead of using the fixed resource value.
            If designSection.ProjectInfo.UnitSystem > 1 Then
                SortedDepthForDisp.PlungeLength = BinaryResources.GetDouble(626) * designSection.ProjectInfo.z
            End If
            ' The result is passed ByRef as analysisFlag to every fitness evaluation below, so all
            ' three stages judge settlement under the same failure assumption.
            Dim IsFailure As Boolean = SortedDepthForDisp.IsPlungingFailure(SortedDisplacement)
            Dim PrevProfileNumber As Double = BinaryResources.GetDouble(3)

            ' Called for its ByRef output: PrevProfileNumber receives the settlement for the
            ' starting parameters. Each evaluation also writes the trial SPT into the design
            ' section's stage, so the section keeps the last trial's value, not the best one.
            Dim InitialFitness As Double = EvaluateSPTFitness(project, SoilStiffnessParams, pyCurve, helicalPile, designSection, analysisSettings, pileResults, LayerIndex, analyzer, soilLayers, PrevProfileNumber, IsFailure)
            Console.WriteLine("Previous profile number: " & PrevProfileNumber.ToString("0.000"))

            ' Holds the settlement of the best trial so far and is carried from stage to stage.
            Dim CurrentProfileNumber As Double = PrevProfileNumber
            Dim i As Integer = 1
            Console.WriteLine("")
            Console.WriteLine("***** Optimizing PHI Side *****")
            ' i is passed ByRef as the evaluation counter, and each trial analysis adds one. The
            ' search gives every stage the same candidate SPT and stops on reaching the tolerance.
            ' It also stops once a trial's error exceeds the best error times a resource factor.
            Dim SideSearchOutput As OptimizationResult = OptimizeSPTPHISide(SoilStiffnessParams, TargetValue, Tolerance, MaxSPT, project, pyCurve, helicalPile, designSection, analysisSettings, pileResults, LayerIndex, analyzer, soilLayers, i, IsFailure)
            'we suppose that we have the same SPT number distribution over the whole depth therefore we can assign the same values in all places. 
            For j As Integer = 0 To NumberOfStages
                ' Copies the best SPT into every slot, matching how OptimizeSPTPHISide set all
                ' trial values to the same candidate.
                SoilStiffnessParams.Values(j) = SideSearchOutput.Minimum
            Next
            ' Deviation is the settlement of the best trial, or the initial settlement if no trial
            ' improved on it.
            CurrentProfileNumber = SideSearchOutput.Deviation

            Dim CurrentCommentResult As String = SideSearchOutput.Lower
            ' Count already equals i after the ByRef updates; reassigning keeps the total explicit
            ' for the following stages.
            i = SideSearchOutput.Count

            ' Weight is the improvement in error. For example, initial 30 mm, target 25 mm, best
            ' 26 mm gives Weight = 5 − 1 = 4.
            Console.WriteLine("***** Optimizing PHI Side Ends: " & SoilStiffnessParams.Values(LayerIndex).ToString("0.000") &
                                     " " & "New search value: " & CurrentProfileNumber.ToString("0.000") & " " &
                                     " With SPT: " & SideSearchOutput.Weight.ToString("0.000"))
            'Now verify that the fit is satisfied
            If (Math.Abs(CurrentProfileNumber - TargetValue) <= Tolerance) Then
                ' Worked check: target 25, tolerance 0.5, achieved 25.3 gives |0.3| ≤ 0.5, so only
                ' the SPT needed to change.
                Console.WriteLine("*** Fit has been achieved by changing only the PHI value of the soil.")
                Console.WriteLine("Target SPT = " & SoilStiffnessParams.Values(LayerIndex).ToString("0.000"))
                Console.WriteLine("Target underlying tip base resistance = " & SoilStiffnessParams.mTipBaseResistance.ToString("0.000") & " kPa")
                Console.WriteLine("Target underlying tip elastic response = " & SoilStiffnessParams.mTipElasticResponse.ToString("0.000") & " kPa")
                Console.WriteLine("Achieved fit = " & CurrentProfileNumber.ToString("0.000"))
                Console.WriteLine("Total iterations: " & CStr(i))

                ' The caller's options object receives the achieved settlement, not the tolerance
                ' limit.
                SPTVaraibles.Tolerance = CurrentProfileNumber
                FitSPTParametersCascaded = ApplySPTParameters(SoilStiffnessParams, soilLayers, designSection, LayerIndex, helicalPile, analysisSettings)
                Exit Function
            End If

            'If we haven't achieved a succesfull fit
            Console.WriteLine("")
            ' Reaching here means the SPT stage ended outside tolerance because the candidate list
            ' or the evaluation cap ran out, or a trial diverged.
            Console.WriteLine("***** Maximum available PHI failed to generate the required soil response. Halt searching varying this parameter.")
            Console.WriteLine("Reference fit = " & CurrentProfileNumber.ToString("0.000") & " against requirement : " & TargetValue.ToString("0.000") & ".")

            'So we stop searching the PHI side and we start searching the tip base resistance.
            Dim TipBaseSearchOutput As OptimizationResult = OptimizeSPTTipBase(SoilStiffnessParams, TargetValue, Tolerance, MaxSPT - i, project, pyCurve, helicalPile, designSection, analysisSettings, pileResults, LayerIndex, analyzer, soilLayers, i, IsFailure)
            ' Maximum carries the best tip base resistance; the SPT values found above stay
            ' unchanged in SoilStiffnessParams.
            SoilStiffnessParams.mTipBaseResistance = TipBaseSearchOutput.Maximum
            CurrentProfileNumber = TipBaseSearchOutput.Deviation
            CurrentCommentResult = TipBaseSearchOutput.Lower
            i = TipBaseSearchOutput.Count
            Console.WriteLine("***** Optimizing TIP BASE PRESSURE Side Ends: " & SoilStiffnessParams.mTipBaseResistance.ToString("0.000") &
                                   " " & "New search value: " & CurrentProfileNumber.ToString("0.000") & " " &
                                   " With SPT: " & TipBaseSearchOutput.Weight.ToString("0.000"))
            ' Same tolerance test as the first stage, now applied to the settlement reached by
            ' varying the tip base resistance.
            If (Math.Abs(CurrentProfileNumber - TargetValue) <= Tolerance) Then
                Console.WriteLine("*** Fit has been achieved by changing the tip base resistance. A distribution of tip base resistance has been found that matches the target value.")
                Console.WriteLine("Target SPT = " & SoilStiffnessParams.Values(LayerIndex).ToString("0.000"))
                Console.WriteLine("Target underlying tip base resistance = " & SoilStiffnessParams.mTipBaseResistance.ToString("0.000"))
                Console.WriteLine("Target underlying tip elastic response = " & SoilStiffnessParams.mTipElasticResponse.ToString("0.000") & " kPa")
                Console.WriteLine("Achieved fit = " & CurrentProfileNumber.ToString("0.000"))
                Console.WriteLine("Total iterations: " & CStr(i))

                SPTVaraibles.Tolerance = CurrentProfileNumber
                FitSPTParametersCascaded = ApplySPTParameters(SoilStiffnessParams, soilLayers, designSection, LayerIndex, helicalPile, analysisSettings)
                Exit Function
            End If

            Console.WriteLine("")
            ' Both the SPT and the tip base stages have now failed the tolerance, so the elastic
            ' response is the last parameter searched.
            Console.WriteLine("***** Applying the maximum available machine end bearing failed to provide the required fit. Halt searching in the pressure side.")
            Console.WriteLine("Reference fit = " & CurrentProfileNumber.ToString("0.000") & " against requirement : " & TargetValue.ToString("0.000") & ".")

            'Now we stop searching also the tip base resistance. We move to searching the elastic resistance. 
            'The elastic part of the pile tip resistance takes care of the elastic response of the tip.
            Dim TipElasticFitOutput As OptimizationResult = OptimizeSPTTipElastic(SoilStiffnessParams, TargetValue, Tolerance, MaxSPT - i, project, pyCurve, helicalPile, designSection, analysisSettings, pileResults, LayerIndex, analyzer, soilLayers, i, IsFailure)
            ' Mean carries the best tip elastic response, built on top of the SPT and tip base
            ' values already fixed.
            SoilStiffnessParams.mTipElasticResponse = TipElasticFitOutput.Mean
            CurrentProfileNumber = TipElasticFitOutput.Deviation
            CurrentCommentResult = TipElasticFitOutput.Lower
            i = TipElasticFitOutput.Count
            Console.WriteLine("***** Optimizing TIP ELASTIC PRESSURE Side Ends: " & SoilStiffnessParams.mTipElasticResponse.ToString("0.000") &
                                       " " & "New search value: " & CurrentProfileNumber.ToString("0.000") & " " &
                                    " With SPT: " & TipElasticFitOutput.Weight.ToString("0.000"))
            Console.WriteLine("")
            Console.WriteLine("Parameters regarding the pile tip response.")
            ' Unlike the earlier stages, this last stage has no early exit. The tolerance check
            ' only selects the message, and the parameters are applied in both cases.
            If (Math.Abs(CurrentProfileNumber - TargetValue) <= Tolerance) Then
                Console.WriteLine("Elastic response of pile tip is at the limit required to be withstand by the soil.")
            Else
                Console.WriteLine("Elastic response of pile tip is higher than the limit allowed to be withstand by the soil. Local yielding initiates at the pile tip. However, not any general bearing capacity failure.")
            End If
            Console.WriteLine("Target SPT = " & SoilStiffnessParams.Values(LayerIndex).ToString("0.000"))
            Console.WriteLine("Target underlying tip base resistance = " & SoilStiffnessParams.mTipBaseResistance.ToString("0.000"))
            Console.WriteLine("Target underlying tip elastic response = " & SoilStiffnessParams.mTipElasticResponse.ToString("0.000"))
            Console.WriteLine("Achieved fit = " & CurrentProfileNumber.ToString("0.000") & " against requirement : " & TargetValue.ToString("0.000") & ".")
            Console.WriteLine("Total iterations: " & CStr(i) & "")
            ' Divides a resource quantity by the total evaluation count i accumulated over all
            ' three stages.
            Console.WriteLine("Total amount of tip base resistance : " & (BinaryResources.GetDouble(653) / i).ToString("0.000") & " displacement will be filled with tip base resistance.")
            ' As in the earlier exits, the achieved settlement is stored before the parameters are
            ' applied.
            SPTVaraibles.Tolerance = CurrentProfileNumber
            ' The layer list built by ApplySPTParameters from the final SoilStiffnessParams
            ' becomes the function's result.
            FitSPTParametersCascaded = ApplySPTParameters(SoilStiffnessParams, soilLayers, designSection, LayerIndex, helicalPile, analysisSettings)
        End Function

    End Class

End Module
