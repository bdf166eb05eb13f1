Partial Module SettlementFitting


    Partial Class SettlementFitness

        ''' <summary>
        ''' Optimiza el skin friction en un estrato SPT.
        ''' </summary>
        Private Function OptimizeSPTPHISide(ByRef input As OptimizationInput, _
                                          targetSettlement As Double, tolerance As Double, maxEvaluations As Integer, _
                                          ByRef project As CountryLookup.ProjectModel, curve As MOD_HelicalPileResults.PYresponse, pile As MOD_Helical.Helical_Pile, _
                                          ByRef section As SummaryTableBuilder.DesignSection, settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, analysis As MOD_HelicalPileResults.HelicalPileResults, _
                                          stratum As Integer, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, _
                                          soilLayers As List(Of EarthPressure.SoilLayer2), ByRef evaluations As Integer, _
                                          ByRef analysisFlag As Boolean _
                                          ) As OptimizationResult

            'Propiedades del estrato
            Dim result As New OptimizationResult
            result.Minimum = input.Values(stratum) 'Valor actual
            result.Maximum = input.mTipBaseResistance
            result.Mean = input.mTipElasticResponse
            result.Count = evaluations

            'Valor de prueba original
            Dim initialSettlement As Double = BinaryResources.GetDouble(3)
            EvaluateSPTFitness(project, input, curve, pile, section, settings, analysis, stratum, analyzer, soilLayers, initialSettlement, analysisFlag)

            result.Upper = initialSettlement
            result.Deviation = initialSettlement 'Log del valor inicial con mayor fuste
            Console.WriteLine("    Secondary optimization: ini " & input.Values(stratum).ToString("0") & " settment: " & initialSettlement.ToString("0.00") & " mm.")

            'Determinar dirección del incremento/decremento
            'Si valor assentamiento es mayor que el objetivo, se debe disminuir,
            'mientras que si es menor se debe incrementar
            Dim settlementTooHigh As Boolean = initialSettlement > targetSettlement
            Dim action As String = If(settlementTooHigh, "Increasing the SPT.", "Decreasing the SPT.")
            Console.WriteLine("    " & If(settlementTooHigh, "Settlement is higher than the target", "Settlement is lower than the target") & ". " & action & " ")

            'Lista de valores del SPT
            'Si el resultado inicial es mayor que lo esperado, se debe subir el SPT, si
            'es menor, se debe bajar
            Dim candidates As New List(Of Double)
            If settlementTooHigh Then
                For value As Double = Math.Max(BinaryResources.GetDouble(102), input.Values(stratum) + BinaryResources.GetDouble(16)) To BinaryResources.GetDouble(11) Step BinaryResources.GetDouble(16)
                    candidates.Add(value)
                Next
            Else
                For value As Double = Math.Min(BinaryResources.GetDouble(247), input.Values(stratum) - BinaryResources.GetDouble(16)) To BinaryResources.GetDouble(5) Step BinaryResources.GetDouble(1686)
                    candidates.Add(value)
                Next
            End If

            For Each candidate As Double In candidates
                'Límite de evaluaciones alcanzado
                If evaluations >= maxEvaluations Then Exit For

                'Crear capas temporales
                Dim trial As OptimizationInput = input.Clone
                For layerIndex As Integer = 0 To trial.Values.Length - 1
                    trial.Values(layerIndex) = candidate
                Next
                'Analizar asentamiento
                Dim trialSettlement As Double = BinaryResources.GetDouble(3)
                Dim trialFitness As Double = EvaluateSPTFitness(project, trial, curve, pile, section, settings, analysis, stratum, analyzer, soilLayers, trialSettlement, analysisFlag)
                evaluations += 1
                Console.WriteLine("        SPT " & candidate.ToString("0") & ", res: " & trialSettlement.ToString("0.00") & " mm, target err: +/- " & Math.Abs(trialSettlement - targetSettlement).ToString("0.00"))

                'Si el fuste es adecuado, actualizar el mejor resultado
                '(reflejado en la resistencia de punta, elástica, etc)
                If trialSettlement > BinaryResources.GetDouble(8) AndAlso Math.Abs(trialSettlement - targetSettlement) < Math.Abs(result.Deviation - targetSettlement) Then
                    'Update results
                    result.Minimum = candidate
                    result.Deviation = trialSettlement
                    result.Lower = trialFitness
                    Console.WriteLine("            >> Better result")
                    If Math.Abs(trialSettlement - targetSettlement) <= tolerance Then
                        Console.WriteLine("            >> Target settlement achieved.")
                        Exit For
                    End If
                End If

                'Terminar si el resultado actual difiere marcadamente del objetivo
                If Math.Abs(trialSettlement - targetSettlement) > Math.Abs(result.Deviation - targetSettlement) * BinaryResources.GetDouble(83) Then
                    Console.WriteLine("            >> Settlement result is highly different from target.")
                    Exit For
                End If
            Next

            'Reporte de resultados
            result.Count = evaluations
            result.Weight = Math.Abs(initialSettlement - targetSettlement) - Math.Abs(result.Deviation - targetSettlement)
            Console.WriteLine("    Secondary optimization finished. Old SPT: " & result.Minimum.ToString("0.00") & ", res: " & result.Deviation.ToString("0.00"))
            Return result
        End Function

        ''' <summary>
        ''' Optimiza la resistencia de punta en un estrato SPT.
        ''' </summary>
        Private Function OptimizeSPTTipBase(ByRef input As OptimizationInput, _
                                          targetSettlement As Double, tolerance As Double, maxEvaluations As Integer, _
                                          ByRef project As CountryLookup.ProjectModel, curve As MOD_HelicalPileResults.PYresponse, pile As MOD_Helical.Helical_Pile, _
                                          ByRef section As SummaryTableBuilder.DesignSection, settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, analysis As MOD_HelicalPileResults.HelicalPileResults, _
                                          stratum As Integer, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, _
                                          soilLayers As List(Of EarthPressure.SoilLayer2), ByRef evaluations As Integer, _
                                          ByRef analysisFlag As Boolean _
                                          ) As OptimizationResult

            'Propiedades del estrato
            Dim result As New OptimizationResult
            result.Minimum = input.Values(stratum) 'Valor actual
            result.Maximum = input.mTipBaseResistance
            result.Mean = input.mTipElasticResponse
            result.Count = evaluations

            'Valor de prueba original
            Dim initialSettlement As Double = BinaryResources.GetDouble(3)
            EvaluateSPTFitness(project, input, curve, pile, section, settings, analysis, stratum, analyzer, soilLayers, initialSettlement, analysisFlag)

            result.Upper = initialSettlement
            result.Deviation = initialSettlement 'Log del valor inicial con mayor fuste
            Console.WriteLine("    Secondary optimization: original tip base resistance " & input.mTipBaseResistance.ToString("0.00") & " settment: " & initialSettlement.ToString("0.00") & " mm. ")

            'Determinar dirección del incremento/decremento
            'Si valor assentamiento es mayor que el objetivo, se debe disminuir,
            'mientras que si es menor se debe incrementar
            Dim settlementTooHigh As Boolean = initialSettlement > targetSettlement
            Dim action As String = If(settlementTooHigh, "Increasing the tip base resistance.", "Decreasing the tip base resistance.")
            Console.WriteLine("    " & If(settlementTooHigh, "Settlement is higher than the target", "Settlement is lower than the target") & ". " & action & " ")

            'Lista de valores de Fb
            'Si el resultado inicial es mayor que lo esperado, se debe subir Fb, si
            'es menor, se debe bajar
            Dim candidates As New List(Of Double)
            If settlementTooHigh Then
                For value As Double = Math.Max(BinaryResources.GetDouble(102), input.mTipBaseResistance + BinaryResources.GetDouble(16)) To BinaryResources.GetDouble(11) Step BinaryResources.GetDouble(16)
                    candidates.Add(value)
                Next
            Else
                For value As Double = Math.Min(BinaryResources.GetDouble(247), input.mTipBaseResistance - BinaryResources.GetDouble(16)) To BinaryResources.GetDouble(5) Step BinaryResources.GetDouble(1686)
                    candidates.Add(value)
                Next
            End If

            For Each candidate As Double In candidates
                'Límite de evaluaciones alcanzado
                If evaluations >= maxEvaluations Then Exit For

                'Crear capas temporales
                Dim trial As OptimizationInput = input.Clone
                trial.mTipBaseResistance = candidate

                'Analizar asentamiento
                Dim trialSettlement As Double = BinaryResources.GetDouble(3)
                Dim trialFitness As Double = EvaluateSPTFitness(project, trial, curve, pile, section, settings, analysis, stratum, analyzer, soilLayers, trialSettlement, analysisFlag)
                evaluations += 1
                Console.WriteLine("        Fb " & candidate.ToString("0.00") & ", res: " & trialSettlement.ToString("0.00") & "mm, target err: " & Math.Abs(trialSettlement - targetSettlement).ToString("0.00"))

                'Si el fuste es adecuado, actualizar el mejor resultado
                '(reflejado en la resistencia de punta, elástica, etc)
                If trialSettlement > BinaryResources.GetDouble(8) AndAlso Math.Abs(trialSettlement - targetSettlement) < Math.Abs(result.Deviation - targetSettlement) Then
                    'Update results
                    result.Maximum = candidate
                    result.Deviation = trialSettlement
                    result.Lower = trialFitness
                    Console.WriteLine("            >> Better result")
                    If Math.Abs(trialSettlement - targetSettlement) <= tolerance Then
                        Console.WriteLine("            >> Target settlement achieved.")
                        Exit For
                    End If
                End If

                'Terminar si el resultado actual difiere marcadamente del objetivo
                If Math.Abs(trialSettlement - targetSettlement) > Math.Abs(result.Deviation - targetSettlement) * BinaryResources.GetDouble(83) Then
                    Console.WriteLine("            >> Settlement result is highly different from target.")
                    Exit For
                End If
            Next

            'Reporte de resultados
            result.Count = evaluations
            result.Weight = Math.Abs(result.Upper - targetSettlement) - Math.Abs(result.Deviation - targetSettlement)
            Console.WriteLine("    Secondary optimization finished. Old Fb: " & result.Maximum.ToString("0.00") & ", res: " & result.Deviation.ToString("0.00"))

            Return result
        End Function

        ''' <summary>
        ''' Optimiza la respuesta elástica en un estrato SPT.
        ''' </summary>
        Private Function OptimizeSPTTipElastic(ByRef input As OptimizationInput, _
                                               targetSettlement As Double, tolerance As Double, maxEvaluations As Integer, _
                                               ByRef project As CountryLookup.ProjectModel, curve As MOD_HelicalPileResults.PYresponse, pile As MOD_Helical.Helical_Pile, _
                                               ByRef section As SummaryTableBuilder.DesignSection, settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, analysis As MOD_HelicalPileResults.HelicalPileResults, _
                                               stratum As Integer, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, _
                                               soilLayers As List(Of EarthPressure.SoilLayer2), ByRef evaluations As Integer, _
                                               ByRef analysisFlag As Boolean _
                                               ) As OptimizationResult

            'Propiedades del estrato
            Dim result As New OptimizationResult
            result.Minimum = input.Values(stratum) 'Valor actual
            result.Maximum = input.mTipBaseResistance
            result.Mean = input.mTipElasticResponse
            result.Count = evaluations

            'Valor de prueba original
            Dim initialSettlement As Double = BinaryResources.GetDouble(3)
            EvaluateSPTFitness(project, input, curve, pile, section, settings, analysis, stratum, analyzer, soilLayers, initialSettlement, analysisFlag)

            result.Upper = initialSettlement
            result.Deviation = initialSettlement 'Log del valor inicial con mayor fuste
            Console.WriteLine("    Secondary optimization: original tip elastic response: " & input.mTipElasticResponse.ToString("0.000") & " settment: " & initialSettlement.ToString("0.00") & " mm. ")

            'Determinar dirección del incremento/decremento
            'Si valor assentamiento es mayor que el objetivo, se debe disminuir,
            'mientras que si es menor se debe incrementar
            Dim settlementTooHigh As Boolean = initialSettlement > targetSettlement
            Dim action As String = If(settlementTooHigh, "Increasing the tip elastic response.", "Decreasing the tip elastic response.")
            Console.WriteLine("    " & If(settlementTooHigh, "Settlement is higher than the target", "Settlement is lower than the target") & ". " & action & " ")

            'Lista de valores de Fe
            'Si el resultado inicial es mayor que lo esperado, se debe subir Fe, si
            'es menor, se debe bajar
            Dim candidates As New List(Of Double)
            If settlementTooHigh Then
                For value As Double = Math.Max(BinaryResources.GetDouble(102), input.mTipElasticResponse + BinaryResources.GetDouble(16)) To BinaryResources.GetDouble(11) Step BinaryResources.GetDouble(16)
                    candidates.Add(value)
                Next
            Else
                For value As Double = Math.Min(BinaryResources.GetDouble(247), input.mTipElasticResponse - BinaryResources.GetDouble(16)) To BinaryResources.GetDouble(5) Step BinaryResources.GetDouble(1686)
                    candidates.Add(value)
                Next
            End If

            For Each candidate As Double In candidates
                'Límite de evaluaciones alcanzado
                If evaluations >= maxEvaluations Then Exit For

                'Crear capas temporales
                Dim trial As OptimizationInput = input.Clone
                trial.mTipElasticResponse = candidate

                'Analizar asentamiento
                Dim trialSettlement As Double = BinaryResources.GetDouble(3)
                Dim trialFitness As Double = EvaluateSPTFitness(project, trial, curve, pile, section, settings, analysis, stratum, analyzer, soilLayers, trialSettlement, analysisFlag)
                evaluations += 1
                Console.WriteLine("        Fe " & candidate.ToString("0.000") & ", res: " & trialSettlement.ToString("0.00") & "mm, target err: " & Math.Abs(trialSettlement - targetSettlement).ToString("0.00"))

                'Si el fuste es adecuado, actualizar el mejor resultado
                '(reflejado en la resistencia de punta, elástica, etc)
                If trialSettlement > BinaryResources.GetDouble(8) AndAlso Math.Abs(trialSettlement - targetSettlement) < Math.Abs(result.Deviation - targetSettlement) Then
                    'Update results
                    result.Mean = candidate
                    result.Deviation = trialSettlement
                    result.Lower = trialFitness
                    Console.WriteLine("            >> Better result")
                    If Math.Abs(trialSettlement - targetSettlement) <= tolerance Then
                        Console.WriteLine("            >> Target settlement achieved.")
                        Exit For
                    End If
                End If

                'Terminar si el resultado actual difiere marcadamente del objetivo
                If Math.Abs(trialSettlement - targetSettlement) > Math.Abs(result.Deviation - targetSettlement) * BinaryResources.GetDouble(83) Then
                    Console.WriteLine("            >> Settlement result is highly different from target.")
                    Exit For
                End If
            Next

            'Reporte de resultados
            result.Count = evaluations
            result.Weight = Math.Abs(result.Upper - targetSettlement) - Math.Abs(result.Deviation - targetSettlement)
            Console.WriteLine("    Secondary optimization finished. Old Fe: " & result.Mean.ToString("0.00") & ", res: " & result.Deviation.ToString("0.00"))

            Return result
        End Function

        ''' <summary>
        ''' Calcula el fitness de una iteración de optimización, basado en un criterio de SPT
        ''' </summary>
        Private Function EvaluateSPTFitness(ByRef project As CountryLookup.ProjectModel, _
                                            input As OptimizationInput, _
                                            curve As MOD_HelicalPileResults.PYresponse, pile As MOD_Helical.Helical_Pile, _
                                            ByRef section As SummaryTableBuilder.DesignSection, settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, analysis As MOD_HelicalPileResults.HelicalPileResults, _
                                            stratum As Integer, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, _
                                            soilLayers As List(Of EarthPressure.SoilLayer2), _
                                            ByRef settlement As Double, ByRef analysisFlag As Boolean) As Double

            Try
                'Modificar componentes
                '=============================

                'Asignar resistencia de punta
                section.Stages(stratum).GeneralInfo.PHI_SIDE_LOADTESTFIT = input.Values(stratum)

                'Copiar capas de suelo
                '=============================
                Dim layersCopy As New List(Of EarthPressure.SoilLayer2)
                EarthPressure.SoilLayer2.CopyArray(soilLayers, layersCopy, True)

                'Crea un clon del proyecto, y establece como resistencia de punta
                'la capa optimizada. Después analiza el asentamiento.
                '=============================================
                'Crear copia temporal del proyecto
                '=============================
                Dim stageCount As Integer = section.GetNumberOfStages
                Dim stageSettings As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
                For stageIndex As Integer = 1 To stageCount
                    'Pilas
                    Dim stageSetting As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                    section.Stages(stageIndex).GeneralInfo.CopyTo(stageSetting)
                    stageSetting.PerformTorqueAnalysis = True
                    stageSetting.TorqueFactorProfile = 1
                    stageSetting.PerformDepthAnalysis = True
                    stageSetting.mTipBaseResistance = input.mTipBaseResistance
                    stageSetting.mTipElasticResponse = input.mTipElasticResponse

                    'Agregar etapa
                    stageSettings.Add(stageSetting)
                Next
                stageSettings(stratum) = settings


                '===============================================
                Dim boring As New BoringHelpers.Boring(True, True)
                project.Borings(section.BoringIndex).CopyTo(boring, True, True)

                'Analizar en la resistencia de punta de prueba calculada
                'en la profundidad asignada
                analyzer.InitializeResultsetc(pile, analysis, section)
                analyzer.CalculateSupportCapacities(section, pile, layersCopy, analysis.MyXML, analysis, boring, stageCount, stageSettings, True, Nothing, Nothing, project, True)

                'Analizar asentamientos
                analyzer.PerformSettlementAnalysis(layersCopy, pile, section, stageSettings, analysis, False, project)

                'Tomar asentamiento provocado por la carga distribuida
                '================================================
                Dim ultimateCapacity As Double = analysis.PultGEO(stratum)
                Dim scaleValue As Double = 10
                If section.ProjectInfo.UnitSystem > 0 Then scaleValue = (25 / 60) * section.ProjectInfo.z
                Return CalculateSettlementFitness(analysis.PYresponse(stratum), curve, stratum, settlement, analysisFlag, ultimateCapacity, scaleValue)
            Catch ex As Exception
                Console.WriteLine("Failed to perform analysis: " & ex.Message)
                settlement = 3
                Return 99
            End Try
        End Function

    End Class

End Module
