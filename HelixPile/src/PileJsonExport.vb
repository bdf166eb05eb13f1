Imports System.IO

Partial Module PileJsonExport

    Partial Public Class PileJsonWriter

        Public Shared IsJsonExportEnabled As Boolean = False
        Public Shared IsVerboseLogging As Boolean = False

        ''' <summary>
        ''' Builds one pile's JSON text by filling nested string-keyed dictionaries in a fixed
        ''' order: project fields, pile configuration, soil profile, optional SPT/CPT metadata, one
        ''' entry per loading stage, and analysis results. It then serializes them with
        ''' System.Text.Json. It returns "" when the entry has no pile and an "Error generating
        ''' JSON: ..." message when anything else throws, so callers may receive text that is not
        ''' JSON.
        ''' </summary>
        Public Shared Function GenerateDeepFoundationJSON(designSection As SummaryTableBuilder.DesignSection, pileIndex As Integer, ByRef project As CountryLookup.ProjectModel, ByRef includeInSituFit As Boolean, Optional includeLoadTests As Boolean = True) As String
            Try
                ' The multi-section exporters split this text on runs of spaces to re-indent it,
                ' so they depend on this indented layout. Compact output would contain no such
                ' runs and would split into a single piece.
                Dim options As New System.Text.Json.JsonSerializerOptions()
                options.WriteIndented = True

                ' Each Anchors3 entry carries its helical pile in MyPile. A Nothing there ends the
                ' method with an empty string before any dictionary is built.
                Dim pile As MOD_Helical.Helical_Pile = designSection.Anchors3(pileIndex).MyPile
                If pile Is Nothing Then Return ""

                '==per-pile data
                Dim pileData As New Dictionary(Of String, Object)
                pileData.Add("Metadata", String.Format("Pile {0} of Design Section {1}", DateTime.Now.ToString("yyyy-MM-dd"), pileIndex))

                Dim projectData As New Dictionary(Of String, Object)
                ' Path and bracket characters are stripped from the project name: "/" becomes "_",
                ' and ".", "*", "[" and "]" are removed. For example "Site/A.1[b]" becomes
                ' "Site_A1b". The same chain is applied to stage and section names below.
                projectData.Add("Name", designSection.ProjectInfo.Name.Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", ""))
                projectData.Add("DateAccess", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff"))
                projectData.Add("DeepFNDanalysisMode", designSection.DeepFNDanalysisMode)
                projectData.Add("ModelType", GetModelTypeName(designSection.ModelType))
                ' These keys are filled from ProjectInfo members exactly as the code pairs them.
                ' Changing a key or its source changes the exported schema that readers depend on.
                projectData.Add("Code", designSection.ProjectInfo.Panel)
                projectData.Add("Client", designSection.ProjectInfo.Material)
                projectData.Add("ProjectNumber", designSection.ProjectInfo.Thickness)
                projectData.Add("Description", designSection.ProjectInfo.Coating)
                projectData.Add("Country", designSection.ProjectInfo.Grade)
                projectData.Add("Engineer", designSection.ProjectInfo.Solvent)
                projectData.Add("CompanyName", designSection.ProjectInfo.Finish)
                projectData.Add("Comments", designSection.ProjectInfo.Finishing)
                pileData.Add("ProjectInformation", projectData)

                '------Main component of per pile data
                pileData.Add("PileConfiguration", GeneratePileConfigJSON(pile, designSection, project))
                ' The soil profile uses project.Sleeves as the soil list. The in-situ fit further
                ' down reuses the same builder with the fitted layer list, so both profiles share
                ' the boring's layer geometry.
                pileData.Add("SoilProfile", GenerateSoilProfileJSON(designSection, project, project.Sleeves))

                ' The SPT block is added only when SPTindex lies in 0..Count-1. With three
                ' records, index 2 is exported, while -1 or 3 is skipped silently. Both
                ' comparisons are evaluated because of And, which is harmless here.
                If designSection.SPTindex >= 0 And designSection.SPTindex <= project.SptRecords.Count - 1 Then
                    Dim sptRecord As SptAnalysis.BoringRecord = project.SptRecords(designSection.SPTindex)
                    pileData.Add("SPT_Metadata", sptRecord.CreateJSONDictionary())
                End If
                ' The same bounds rule applies to CPT soundings. An index of -1 marks a section
                ' with no CPT, and the "CPT_Metadata" key is then left out.
                If designSection.CPTindex >= 0 And designSection.CPTindex <= project.CptRecords.Count - 1 Then
                    Dim cptRecord As CptAnalysis.CptSounding = project.CptRecords(designSection.CPTindex)
                    pileData.Add("CPT_Metadata", cptRecord.ExportToJSON())
                End If

                '---------------Loading stages metadata
                Dim stages As New List(Of Dictionary(Of String, Object))
                ' The loop runs from 0 up to and including the value returned by
                ' GetNumberOfStages. Every index visited must exist in Stages, or the outer Catch
                ' turns the whole pile into the error string.
                For stageIndex As Integer = 0 To designSection.GetNumberOfStages()
                    Dim stageData As New Dictionary(Of String, Object) 'stage meta-data

                    stageData.Add("StageName", designSection.Stages(stageIndex).Name.Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", ""))
                    stageData.Add("StageType", designSection.Stages(stageIndex).LeftSurface(0).Y)
                    stageData.Add("Groundwater", GenerateGroundwaterJSON(designSection.Stages(stageIndex).WaterData, designSection.Stages(stageIndex)))
                    Dim assumptions As New Dictionary(Of String, Object)
                    '------------------Loading assumptions:
                    Dim assumptionTable(,) As String
                    ' Whatever assumptionTable holds after this call is grouped below. If it is
                    ' still Nothing, the grouping method returns only an "Error" entry for this
                    ' stage instead of failing the pile.
                    designSection.Stages(stageIndex).GeneralInfo.Generate_AssumptionsQuickTable(assumptionTable, stageIndex, designSection, UnitConversions.TitleFont, designSection.Anchors3(pileIndex))
                    assumptions = GeneratePileAnalysisAssumptionsJSON(assumptionTable)
                    stageData.Add("StageAssumptions", assumptions)

                    Dim pileRenderer As MOD_PileClass.Pile = designSection.Anchors3(pileIndex)
                    ' Head fixity is written as text: the rotation-fixed flag picks "For forces
                    ' and moments", and any other value gives "For forces only".
                    If designSection.Stages(stageIndex).GeneralInfo.LateralAssume.HeadIsFixedForRotation = True Then
                        stageData.Add("HeadFixity", "For forces and moments")
                    Else : stageData.Add("HeadFixity", "For forces only")
                    End If
                    ' For a stage where this pile is inactive, the stage entry keeps only its
                    ' name, type, groundwater, assumptions and head fixity. No responses, load
                    ' tests or fit are added.
                    If pileRenderer.IsActive(stageIndex) Then
                        ' Responses are read only when the stage was calculated and the pile has a
                        ' result object. This guard keeps the per-stage PYresponse and LateralPY
                        ' lookups from dereferencing Nothing.
                        If designSection.Stages(stageIndex).IsCalculated = True AndAlso pileRenderer.MyRes IsNot Nothing Then
                            If designSection.Stages(stageIndex).GeneralInfo.PerformSettlementAnalysis Then
                                Dim settlementData = GeneratePYResponseJSON(pileRenderer.MyRes.PYresponse(stageIndex), "Initial settlement (no liq.)")
                                stageData.Add("SettlementResponse", settlementData)
                            End If

                            ' The lateral curve is exported only for lateral analysis type 1.
                            ' Other analysis types add no "LateralResponse" key.
                            If designSection.Stages(stageIndex).GeneralInfo.LateralAssume.AnalysisType = 1 Then
                                Dim lateralData = GenerateLateralPYResponseJSON(pileRenderer.MyRes.LateralPY(stageIndex), "Settlement response (no liq.)")
                                stageData.Add("LateralResponse", lateralData)
                            End If
                        End If

                        ' Load-test data is gated by the caller's flag. The per-pile and
                        ' multi-section exports pass True, while CreateJson defaults it to False.
                        If includeLoadTests Then '==with load tests:
                            If designSection.Stages(stageIndex).LoadTestIndex >= 0 Then
                                ' Load tests come from the shared CountryLookup.LoadTestRecords
                                ' list, not from the project argument. The stage's LoadTestIndex
                                ' must therefore be valid for that shared list.
                                Dim loadTest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecords(designSection.Stages(stageIndex).LoadTestIndex)
                                Dim loadTestData = loadTest.GenerateLoadTestJSON(loadTest)
                                stageData.Add("ConvLoadTest", loadTestData)

                                '==in the stage is calculated also save the load-ratio of the pile (if 0 then no suitable load test was found)
                                If designSection.Stages(stageIndex).IsCalculated Then
                                    Dim loadCurve As MOD_HelicalPileResults.PYresponse = New MOD_HelicalPileResults.PYresponse 'pile response to be evaluated and added to JSON:
                                    Dim loadTestID = designSection.Stages(stageIndex).LoadTestIndex

                                    ' The selector is the constant 0, so only the first branch
                                    ' runs. The curve is the envelope extracted with the
                                    ' BinaryResources.GetDouble(60) setting, and the other two
                                    ' branches are never reached.
                                    Select Case 0
                                        Case 0
                                            loadCurve = CountryLookup.LoadTestRecords(loadTestID).ExtractEnvelopeWithMaxSettlement(BinaryResources.GetDouble(60))
                                        Case 1 : loadCurve = CountryLookup.LoadTestRecords(loadTestID).ExtractVirginCurve()
                                        Case 2 : loadCurve = CountryLookup.LoadTestRecords(loadTestID).Curve 'only for manual load tests with 1 data point
                                    End Select

                                    ' The ratio compares the calculated stage against the
                                    ' extracted load-test curve. The existing comment notes that 0
                                    ' means no suitable load test was found.
                                    Dim ratio = SettlementFitting.SettlementFitness.ReturnInitialRatio(designSection, loadCurve, stageIndex)
                                    ' "ValidationFoSref" is written only for a finite ratio.
                                    ' Division-like results such as Infinity or NaN would not
                                    ' serialize as plain JSON numbers, so they are dropped rather
                                    ' than written.
                                    If Double.IsInfinity(ratio) = False And Double.IsNaN(ratio) = False Then stageData.Add("ValidationFoSref", ratio)
                                End If
                            End If

                            '==lateral load test
                            If designSection.Stages(stageIndex).fz >= 0 Then
                                If CountryLookup.LoadTestRecordsLat() IsNot Nothing Then
                                    ' Any failure here, such as an fz beyond the list, is
                                    ' swallowed. The stage then simply has no "LatLoadTest" key
                                    ' while the rest of the export continues.
                                    Try
                                        Dim latLoadTest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecordsLat(designSection.Stages(stageIndex).fz)
                                        Dim latLoadTestData = latLoadTest.GenerateLoadTestJSON(latLoadTest)
                                        stageData.Add("LatLoadTest", latLoadTestData)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If

                        '---------- in-situ test---
                        If includeInSituFit AndAlso designSection.Stages(stageIndex).LoadTestIndex >= 0 Then
                            ' An exception anywhere in the fit is swallowed. Keys already added to
                            ' stageData before the failure stay in the stage entry.
                            Try
                                Dim fitResult As New SettlementFitting.CurveOptions 'result
                                Dim fitness As New SettlementFitting.SettlementFitness
                                ' The fit returns the adjusted soil layers, and the tolerance is
                                ' then read from fitResult. A Nothing result means no custom
                                ' profile was produced, and the stage is labelled "Direct insitu
                                ' positive assesment" instead.
                                Dim fittedLayers As List(Of EarthPressure.SoilLayer2) = fitness.PerformFitForStageWithInSituTestlogic(designSection, stageIndex, project, fitResult)
                                If fittedLayers IsNot Nothing Then
                                    stageData.Add("StageInSituFit", "Custom converged profile")
                                    stageData.Add("RutqRatio", fitResult.Tolerance)
                                    stageData.Add("CustomFitProfile", GenerateSoilProfileJSON(designSection, project, fittedLayers))
                                    stageData.Add("IsAlphaUsed", designSection.Stages(stageIndex).GeneralInfo.PHI_SIDE_LOADTESTFIT)
                                    ' The tip/side ratio is written only when a CPT side method is
                                    ' chosen (value above 0) and the section has a CPT sounding
                                    ' (index 0 or more).
                                    If designSection.Stages(stageIndex).GeneralInfo.CPT_fsSideMethod > 0 And designSection.CPTindex >= 0 Then
                                        stageData.Add("CPT_TipSideRatio", designSection.Stages(stageIndex).GeneralInfo.CPT_fs_PercentToUpper)
                                    End If
                                Else
                                    stageData.Add("StageInSituFit", "Direct insitu positive assesment")
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    ' Every stage index produces exactly one dictionary, including inactive
                    ' stages. The position of an entry in "LoadingStages" therefore equals its
                    ' stage index.
                    stages.Add(stageData) 'one dictionary for each stage
                Next
                pileData.Add("LoadingStages", stages)

                '============per-pile attributes
                pileData.Add("AnalysisResults", GenerateAnalysisResultsJSON(designSection, pile))

                '-------------------standard version:
                Try
                    ' Serialize the dictionary to JSON
                    Return System.Text.Json.JsonSerializer.Serialize(pileData, options)
                Catch ex As Exception
                    ' If direct serialization throws, for example on a value System.Text.Json
                    ' cannot handle, the tree is passed through JsonDataSanitizer and serialized
                    ' again. A second failure reaches the outer Catch.
                    Dim sanitizedData As Object = JsonDataSanitizer.ValidateAndCleanDataForJSON(pileData, True)
                    Return System.Text.Json.JsonSerializer.Serialize(sanitizedData, options)
                End Try
            Catch ex As Exception
                ' The caller receives this message in place of JSON. File exporters write it as it
                ' stands.
                Return $"Error generating JSON: {ex.Message}"
            End Try
        End Function


        ' The settlement (load-displacement) curve of a stage, point by point, as the lateral
        ' response is written.
        Private Shared Function GeneratePYResponseJSON(curve As MOD_HelicalPileResults.PYresponse, name As String) As Dictionary(Of String, Object)
            ' Exceptions are caught inside this method, so a broken curve becomes an "Error: ..."
            ' value under "PYresponse" instead of failing the whole pile.
            Dim response As New Dictionary(Of String, Object)
            Try
                response.Add("Name", name)
                ' The check requires both arrays and a non-empty P. An empty y still passes,
                ' because the loop bound then becomes -1, and the result is an empty point list.
                If curve.P IsNot Nothing AndAlso curve.y IsNot Nothing AndAlso curve.P.Length > 0 Then
                    Dim points As New List(Of Dictionary(Of String, Double))
                    ' Points are paired up to the shorter array. With P of length 5 and y of
                    ' length 4, the bounds are 4 and 3, so indices 0..3 give four points and the
                    ' extra load is not written.
                    For i As Integer = 0 To Math.Min(curve.P.GetUpperBound(0), curve.y.GetUpperBound(0))
                        Dim point As New Dictionary(Of String, Double)
                        point.Add("P", curve.P(i))
                        point.Add("Y", curve.y(i))
                        points.Add(point)
                    Next
                    response.Add("PYresponse", points)
                Else
                    response.Add("PYresponse", "Not calculated")
                End If
            Catch ex As Exception
                response.Add("PYresponse", "Error: " & ex.Message)
            End Try
            Return response
        End Function

        ''' <summary>
        ''' Each lateral result point becomes a P/Y pair taken from its Fx and DX. It returns "Not
        ''' calculated" for an empty result and an "Error: ..." text if reading fails.
        ''' </summary>
        Private Shared Function GenerateLateralPYResponseJSON(lateralResult As MOD_HelicalPileResults.LateralPileStagePYresults, name As String) As Dictionary(Of String, Object)
            Dim response As New Dictionary(Of String, Object)
            Try
                response.Add("Name", name)
                If lateralResult.PY IsNot Nothing AndAlso lateralResult.PY.Length > 0 Then
                    Dim points As New List(Of Dictionary(Of String, Double))

                    For i As Integer = 0 To lateralResult.PY.GetUpperBound(0)
                        Dim point As New Dictionary(Of String, Double)
                        point.Add("P", lateralResult.PY(i).Fx) 'yes the interchanged n-p axis
                        point.Add("Y", lateralResult.PY(i).DX)
                        ' "Y" and "Y-displacement (m)" both carry the same DX value, so readers
                        ' can use either key.
                        point.Add("Y-displacement (m)", lateralResult.PY(i).DX)

                        points.Add(point)
                    Next
                    response.Add("LateralPYresponse", points)
                Else
                    response.Add("LateralPYresponse", "Not calculated")
                End If
            Catch ex As Exception
                response.Add("LateralPYresponse", "Error: " & ex.Message)
            End Try

            Return response
        End Function

        ''' <summary>
        ''' Linear interpolation of load at a given displacement on a load-displacement curve. The
        ''' value BinaryResources.GetDouble(3) is returned as the no-result answer when there is no
        ''' data, when the displacement exceeds the largest y, when no bracketing pair is found, or
        ''' when an exception occurs.
        ''' </summary>
        Private Shared Function GetLoadAtDisplacement(curve As MOD_HelicalPileResults.PYresponse, displacement As Double) As Double
            Try
                '------------------------------------------------------------------
                '-----extract values from table (again, not optimized for speed:
                '------------------------------------------------------------------
                If curve.P Is Nothing OrElse curve.P.Length = 0 Then Return BinaryResources.GetDouble(3)
                ' Interpolation is allowed only up to the largest recorded displacement. A Nothing
                ' y array throws at this point and falls through to the Catch.
                If displacement > curve.y.Max Then Return BinaryResources.GetDouble(3) 'extrapolation is not valid

                '------------------------------------------------------------------
                '----find closest y-values: (not optimized for speed:
                '------------------------------------------------------------------
                Dim lowerIndex = -1, upperIndex = -1
                ' The scan picks the first index whose y does not exceed the target and whose next
                ' y is greater, or the last index. With ascending y this is the segment containing
                ' the target. A target below y(0) finds no index.
                For i As Integer = 0 To curve.y.GetUpperBound(0)
                    If curve.y(i) <= displacement Then
                        If i = curve.y.GetUpperBound(0) OrElse curve.y(i + 1) > displacement Then
                            lowerIndex = i : upperIndex = Math.Min(i + 1, curve.y.GetUpperBound(0))
                            Exit For
                        End If
                    End If
                Next
                ' No bracket was found, for example for a displacement smaller than every recorded
                ' y, so the no-result value is returned.
                If lowerIndex = -1 OrElse upperIndex = -1 Then Return BinaryResources.GetDouble(3)

                '------------------------------------------------------------------
                '--------Return applied load with linear interpolat:
                '------------------------------------------------------------------
                If curve.y(lowerIndex) = curve.y(upperIndex) Then Return curve.P(lowerIndex)
                Dim X1 As Double = curve.y(lowerIndex)
                Dim Y1 As Double = curve.P(lowerIndex)
                Dim X2 As Double = curve.y(upperIndex)
                Dim Y2 As Double = curve.P(upperIndex)
                ' Example: with y = {0, 2, 5}, P = {0, 10, 25} and displacement 3, the bracket is
                ' indices 1 and 2. The result is 10 + (3 − 2)·(25 − 10)/(5 − 2) = 15. A target
                ' equal to the last y gives lower = upper and returns that P directly.
                Return Y1 + (displacement - X1) * (Y2 - Y1) / (X2 - X1)
            Catch ex As Exception
                Return BinaryResources.GetDouble(3)
            End Try
        End Function

        ''' <summary>
        ''' Sorts a two-row table (row 0 names, row 1 values, one column per parameter) into named
        ''' groups by substring tests on the parameter name. The groups are attached only after
        ''' every column has been sorted.
        ''' </summary>
        Private Shared Function GeneratePileAnalysisAssumptionsJSON(assumptionTable(,) As String) As Dictionary(Of String, Object)
            Dim groups As New Dictionary(Of String, Object)
            Try
                ' Groups for logical organization of analysis assumptions
                Dim lateralParams As New Dictionary(Of String, String)
                Dim analysisTypes As New Dictionary(Of String, String)
                Dim safetyFactors As New Dictionary(Of String, String)
                Dim settlementCalculation As New Dictionary(Of String, String)
                Dim reactionMethods As New Dictionary(Of String, String)
                Dim axialLoadApplication As New Dictionary(Of String, String)
                Dim springModels As New Dictionary(Of String, String)
                Dim elementTypes As New Dictionary(Of String, String)
                Dim soilParameters As New Dictionary(Of String, String)
                Dim responseMethods As New Dictionary(Of String, String)

                ' Iterate through assumption entries (parameter name, parameter value)
                For i As Integer = 0 To assumptionTable.GetUpperBound(1)
                    ' Columns with an empty or Nothing name are skipped. A Nothing value in row 1
                    ' under a non-empty name throws on Trim, which sends the whole table to the
                    ' Catch.
                    If Not String.IsNullOrEmpty(assumptionTable(0, i)) Then
                        Dim parameterName As String = assumptionTable(0, i).Trim() ' Parameter name
                        Dim parameterValue As String = assumptionTable(1, i).Trim()  ' Parameter value

                        ' Store in appropriate group based on parameter type/category
                        If parameterName.Contains("coefficient") OrElse parameterName.Contains("Load") OrElse parameterName.Contains("Factor") OrElse parameterName.Contains("Fos) Points") OrElse parameterName.Contains(TextDecoder.Decode("", 63519)) OrElse parameterName.Contains(TextDecoder.Decode("", 57417)) Then
                            safetyFactors.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("Type") OrElse parameterName.Contains("Parameters") OrElse parameterName.Contains("(Acc.)") OrElse parameterName.Contains("Method") OrElse parameterName.Contains("Assumption") OrElse parameterName.Contains("Mode") Then
                            analysisTypes.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("Mass density") OrElse parameterName.Contains("Bearing (Nc)") OrElse parameterName.Contains("(Vs/Vp") OrElse parameterName.Contains("Poisson") Then
                            soilParameters.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("Shear failure") OrElse parameterName.Contains("Capacity") OrElse parameterName.Contains("Approach") OrElse parameterName.Contains("calculation mode") OrElse parameterName.Contains(TextDecoder.Decode("", 62477)) OrElse parameterName.Contains(TextDecoder.Decode("", 63420)) OrElse parameterName.Contains(TextDecoder.Decode("", 62674)) Then
                            reactionMethods.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("Settlement (o0)") OrElse parameterName.Contains("Settlement (alm)") OrElse parameterName.Contains("Settlement (loscil.)") OrElse parameterName.Contains("Settlement (static)") OrElse parameterName.Contains("(FS=0.7Fn)") Then
                            axialLoadApplication.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("shape function") OrElse parameterName.Contains("Shape Function") OrElse parameterName.Contains("Formulation") OrElse parameterName.Contains("Pressuremeter") OrElse parameterName.Contains("Influence factor") OrElse parameterName.Contains("Pile-Soil") OrElse parameterName.Contains("Foundation modulus") OrElse parameterName.Contains("System of forces") Then
                            springModels.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("Spring profile") OrElse parameterName.Contains(TextDecoder.Decode("", 58980)) OrElse parameterName.Contains(TextDecoder.Decode("", 59934)) OrElse parameterName.Contains(TextDecoder.Decode("", 63575)) Then
                            elementTypes.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains("Element type") OrElse parameterName.Contains("Solid element") OrElse parameterName.Contains(TextDecoder.Decode("", 59889)) OrElse parameterName.Contains(TextDecoder.Decode("", 61578)) Then
                            responseMethods.Add(parameterName, parameterValue)
                        ElseIf parameterName.Contains(TextDecoder.Decode("", 57442)) Then
                            settlementCalculation.Add(parameterName, parameterValue)
                        Else
                            ' Any name that matches none of the earlier tests ends up in
                            ' LateralAnalysisParams, which makes this the catch-all group.
                            lateralParams.Add(parameterName, parameterValue)
                        End If
                    End If
                Next

                ' Add only non-empty groups to result
                If safetyFactors.Count > 0 Then groups.Add("SafetyFactors", safetyFactors)
                ' Only non-empty groups are written, so the set of keys varies from stage to
                ' stage.
                If analysisTypes.Count > 0 Then groups.Add("AnalysisType", analysisTypes)
                If soilParameters.Count > 0 Then groups.Add("SoilParameters", soilParameters)
                If reactionMethods.Count > 0 Then groups.Add("ReactionMethod", reactionMethods)
                If axialLoadApplication.Count > 0 Then groups.Add("AxialLoadApplication", axialLoadApplication)
                If springModels.Count > 0 Then groups.Add("SpringModels", springModels)
                If elementTypes.Count > 0 Then groups.Add("FEMelementType", elementTypes)
                If responseMethods.Count > 0 Then groups.Add("ResponseMethods", responseMethods)
                If settlementCalculation.Count > 0 Then groups.Add("SettlementCalculation", settlementCalculation)
                If lateralParams.Count > 0 Then groups.Add("LateralAnalysisParams", lateralParams)
            Catch genex As Exception
                ' A duplicate name within one group makes Dictionary.Add throw. Because the groups
                ' are attached only after the loop, the result then holds just this "Error" entry
                ' and no groups.
                groups.Add("Error", "Not available. " & genex.Message)
            End Try

            Return groups
        End Function

        ''' <summary>
        ''' Collects the pile's identity, location, direction, shaft friction, installation data and
        ''' segment list into one dictionary. The segment content depends on GeneralType:
        ''' per-section data for type 0 and one helical anchor entry for type 1.
        ''' </summary>
        Private Shared Function GeneratePileConfigJSON(pile As MOD_Helical.Helical_Pile, designSection As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Dictionary(Of String, Object)
            Dim pileConfig As New Dictionary(Of String, Object)

            ' Placeholder tags "[meta]" and "[pile]" are removed and "?" becomes "_" before the
            ' name is written, followed by one further replacement.
            pileConfig.Add("Name", pile.Name.Replace("[meta]", "").Replace("?", "_").Replace("[pile]", "").Replace("[pile]", "").Replace(TextDecoder.Decode("", 60922), TextDecoder.Decode("", 62695)))
            pileConfig.Add("GeneralType", pile.GeneralType)
            pileConfig.Add("GeneralTypeDescription", GetGeneralTypeName(pile.GeneralType))
            pileConfig.Add("InstallMethod", CodeTables.GetPileTypeDescription(pile.PileInstallMethod))
            pileConfig.Add("Lfree", pile.Lfree)
            pileConfig.Add("EmbeddedLength", pile.Lfree)

            Dim location As New Dictionary(Of String, Double)
            location.Add("X", pile.X)
            location.Add("Y", pile.Y)
            location.Add("Z", pile.Z)
            pileConfig.Add("Location", location)

            Dim direction As New Dictionary(Of String, Double)
            direction.Add("VerticalAngle", pile.Angle)
            direction.Add("PlanAngle", pile.AnglePlan)
            pileConfig.Add("Direction", direction)

            '==friction and grouting:
            Dim shaftFriction As New Dictionary(Of String, Object)
            shaftFriction.Add("IncludeShaftFriction", pile.IncludeShaftFriction)
            shaftFriction.Add("ShaftIsGrouted", pile.ShaftIsGrouted)
            ' Grout diameter, length limit and offset are written only for grouted shafts.
            ' Otherwise only the two flags appear.
            If pile.ShaftIsGrouted Then
                shaftFriction.Add("ShaftGroutDiameter", pile.ShaftGroutDiameter)
                shaftFriction.Add("ShaftGroutLimitLength", pile.ShaftGroutLimitLength)
                shaftFriction.Add("ShaftGrout_Offset", pile.ShaftGrout_Offset)
            End If
            pileConfig.Add("ShaftFriction", shaftFriction)

            ' The "Protection configurations" block is written here only for install method -1
            ' with protection switched on. The helical anchor builder writes its own protection
            ' block separately.
            If pile.PileInstallMethod = -1 AndAlso pile.UseProtection Then
                Dim protection As New Dictionary(Of String, Object)
                protection.Add("ProtType", pile.ProtectionType)
                protection.Add("Tprotect", pile.Tgalvanize)
                pileConfig.Add("Protection configurations", protection)
            End If

            ' Values in this dictionary are Integer, so every property stored in it is written as
            ' a whole number.
            Dim analysisParameters As New Dictionary(Of String, Integer)
            Dim installation As New Dictionary(Of String, Object)
            '-------Driven
            installation.Add("InstallMethod", pile.PileInstallMethod)
            ' Install method 2 adds driven-pile data, 1 adds drilling-fluid and clean-out data,
            ' and 3 adds clean-out plus the optional belled base. The other listed codes add
            ' nothing beyond the InstallMethod number.
            Select Case pile.PileInstallMethod
                Case 2
                    installation.Add("PrecastTypeDriven", pile.PrecastTypeDriven)
                    installation.Add("PileDriveConditions", pile.PileDriveConditions)
                    installation.Add("Plugged", pile.PileTipIsPlugged())

                    analysisParameters.Add("DriveSequence1", pile.DriveSequenceCode)
                    analysisParameters.Add("DriveSequence2", pile.DriveSequence2Code)
                    analysisParameters.Add("PileTipTreatment", pile.PileTipTreatment)
                Case 1 'the only difference with previous is bottom clean out
                    installation.Add("DrillingFluid", pile.DrillingFluid)
                    installation.Add("DrillingFluidDescr", GetDrillingFluidName(pile.DrillingFluid))

                    analysisParameters.Add("BottomCleanOut", pile.BottomCleanOutMethod)
                    analysisParameters.Add("ConcretePlacementMethod", pile.ConcretePlacementMethod)

                Case 3
                    'no tip treatment for drilled load bearing pier (pile)
                    analysisParameters.Add("BottomCleanOut", pile.BottomCleanOutMethod)
                    analysisParameters.Add("ConcretePlacementMethod", pile.ConcretePlacementMethod)

                    If pile.UseBelledCaisson Then
                        Dim belledCaisson As New Dictionary(Of String, Double)
                        belledCaisson.Add("BD", pile.BelledDiam)
                        belledCaisson.Add("BelledTbase", pile.BelledTbase)
                        belledCaisson.Add("BelledHeight", pile.BelledHeight)
                        pileConfig.Add("BelledCaisson", belledCaisson)
                    End If

                ' These codes are accepted without extra installation or analysis entries. Any
                ' code not listed behaves the same way, because Select Case has no Case Else.
                Case -1
                Case 0
                Case 4
                Case 5

            End Select

            pileConfig.Add("InstallationMethod", installation)
            ' These three parameters are written for every install method, after the
            ' method-specific ones.
            analysisParameters.Add("ConstructionCodeMethod", pile.ConstructionCodeMethod)
            analysisParameters.Add("DeepFoundationTypeCode", pile.DeepFoundationTypeCode)
            analysisParameters.Add("DisplacementLocation", pile.DisplacementLocation)
            pileConfig.Add("AnalysisParameters", analysisParameters)

            '==for sections, segments, and fins:
            Dim segments As New List(Of Dictionary(Of String, Object))

            ' GeneralType 0 writes one entry per Li section, and 1 writes a single helical-anchor
            ' entry. Any other type leaves "Segments" as an empty list.
            Select Case pile.GeneralType
                Case 0 'standard deep foundation (pile, or shafts)
                    ' SegmentIndex is 1-based, so the first Li section is written as 1.
                    For i As Integer = 0 To pile.Li.Count - 1
                        Dim segment As HelixPile.Lsection = pile.Li(i)
                        Dim segmentData As New Dictionary(Of String, Object)
                        segmentData.Add("SegmentIndex", i + 1)
                        segmentData.Add("Length", segment.LowerBound)
                        segmentData.Add("Embedded", segment.UpperBound)
                        segmentData.Add("SegmentDepth", segment.Increment)
                        segmentData.Add("CrossSectIndex", segment.NonHelicalIndex)
                        segmentData.Add("IsTampered", segment.IsTampered)
                        ' PreviousSection is written only when it is 0 or more. A negative value
                        ' marks a segment with no predecessor, and the key is then omitted.
                        If segment.PreviousSection >= 0 Then segmentData.Add("PreviousSection", segment.PreviousSection)

                        '==Per-segment additional data
                        Dim crossSection As New Dictionary(Of String, Object)
                        ' Failures while reading the cross-section are swallowed. The segment is
                        ' still added, just without a "CrossSection" key.
                        Try
                            Dim sectionSource As Object = project.NonHelicalSections(pile.Li(i).NonHelicalIndex)
                            Dim concreteSection As New SectionModule.ConcreteSection(1)
                            ' The section is looked up by the segment's NonHelicalIndex. Name,
                            ' shape and casing are then read from concreteSection after the Get_EA
                            ' call has received it.
                            Dim EA As Double = PileAnalysisModule4.PileAnalyzer.Get_EA(sectionSource, project, project.GeneralInfo, 0, True, BinaryResources.GetFloat(0), concreteSection)

                            crossSection.Add("SectionName", concreteSection.Name)
                            crossSection.Add("SectionDescr", concreteSection.ReturnDescribeShape())
                            crossSection.Add("EA", EA)

                            ' External and internal shapes are written only when present, and then
                            ' only the first description of each returned list.
                            If concreteSection.HasExternalCasing() Then
                                Dim externalShape = concreteSection.ReturnExtShapeDescribe()
                                If externalShape IsNot Nothing AndAlso externalShape.Count > 0 Then
                                    crossSection.Add("ExternalShape", externalShape(0))
                                End If

                            End If

                            If concreteSection.HasSteelBeams Then
                                Dim internalShape = concreteSection.ReturnIntShapeDescribe()
                                If internalShape IsNot Nothing AndAlso internalShape.Count > 0 Then
                                    crossSection.Add("InternalShape", internalShape(0))
                                End If
                            End If

                            segmentData.Add("CrossSection", crossSection)
                        Catch dcrex As Exception
                        End Try

                        segments.Add(segmentData)

                    Next
                ' The helical entry is built from project.ExtraSettings, using the pile's own
                ' Index to pick the anchor.
                Case 1
                    Dim helicalData As New Dictionary(Of String, Object) 'for helical pile:
                    helicalData = GenerateHelicalAnchorJSON(pile, project.ExtraSettings)
                    segments.Add(helicalData)
            End Select
            pileConfig.Add("Segments", segments)

            ' MyFins must not be Nothing, since Count is read without a check. With no fins the
            ' "HelicalFins" key is omitted.
            If pile.MyFins.Count > 0 Then
                '----Add specific instructions for fins:
                Dim fins As New List(Of Dictionary(Of String, Object))
                For Each fin In pile.MyFins 'for each fin of the pile:
                    ' Each fin is matched to a project fin configuration by its tag. Fins whose
                    ' tag resolves to a negative index are skipped, so the list can be shorter
                    ' than MyFins.
                    Dim finIndex = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(project.PileFinConfigs, fin.ConfigTag)
                    If finIndex >= 0 Then
                        Dim finConfig = project.PileFinConfigs(finIndex)

                        Dim finData As New Dictionary(Of String, Object)
                        finData.Add("Station", fin.Offset)
                        finData.Add("OffsetAngle", fin.IsAnchored)
                        finData.Add("D", finConfig.Diameter)
                        finData.Add("L", finConfig.Length)
                        finData.Add("t", finConfig.WebThickness) : finData.Add("NPLATES", finConfig.NPLATES)

                        fins.Add(finData)
                    End If
                Next

                pileConfig.Add("HelicalFins", fins)
            End If

            Return pileConfig
        End Function

        ''' <summary>
        ''' Writes one helical anchor's identity, shape, section, material and capacity figures,
        ''' plus optional plates, external pipe, concrete, grout and protection. Any exception
        ''' leaves the keys already written and adds an "Error" entry.
        ''' </summary>
        Private Shared Function GenerateHelicalAnchorJSON(pile As MOD_Helical.Helical_Pile, anchors As MOD_Helical.Helical_Anchor()) As Dictionary(Of String, Object)
            Dim helicalData As New Dictionary(Of String, Object) 'for helical pile:
            Try
                ' The anchor array is indexed by pile.Index. An index outside the array throws
                ' here, and the result then holds only the "Error" entry.
                Dim anchor = anchors(pile.Index)
                helicalData.Add("Name", anchor.Name)
                helicalData.Add("Manufacturer", anchor.MAN)
                ' Phone and website keys appear only when those strings are non-empty.
                If Not String.IsNullOrEmpty(anchor.TEL) Then helicalData.Add("Phone", anchor.TEL)
                If Not String.IsNullOrEmpty(anchor.WEB) Then helicalData.Add("Website", anchor.WEB)

                helicalData.Add("SectionType", anchor.SectionType)
                ' Section type 0 writes Dp and Tp, type 1 writes only Dp, and type 2 writes the
                ' same two values under "d" and "t". Other types get no Shape key.
                If anchor.SectionType = 0 Then '--circular tube:
                    helicalData.Add("Shape", "Circular tube")
                    helicalData.Add("Dp", anchor.Dp)
                    helicalData.Add("Tp", anchor.Tp)
                ElseIf anchor.SectionType = 1 Then '--ccon-rect filled tube:
                    helicalData.Add("Shape", "Concrete-filled square tube")
                    helicalData.Add("Dp", anchor.Dp)
                ElseIf anchor.SectionType = 2 Then '--steel wide flange:
                    helicalData.Add("Shape", "Wide Flange")
                    helicalData.Add("d", anchor.Dp)
                    helicalData.Add("t", anchor.Tp)
                End If

                ' Section properties
                Dim sectionProperties As New Dictionary(Of String, Double)
                sectionProperties.Add("A", anchor.A)
                sectionProperties.Add("I", anchor.I)
                sectionProperties.Add("Sxx", anchor.Sxx)
                sectionProperties.Add("Zxx", anchor.Zxx)
                sectionProperties.Add("Sxy", anchor.Sxy)
                sectionProperties.Add("r", anchor.r)
                sectionProperties.Add("J", anchor.J)
                helicalData.Add("Section", sectionProperties)

                ' Material properties
                Dim materialProperties As New Dictionary(Of String, Double)
                materialProperties.Add("Fy", anchor.Fy)
                materialProperties.Add("Fu", anchor.Fu)
                materialProperties.Add("E", anchor.E)
                ' Concrete strength and modulus are part of the material block only for circular
                ' tubes that carry external concrete.
                If anchor.SectionType = 0 AndAlso anchor.HasExternalRC Then
                    materialProperties.Add("Fc", anchor.Fc)
                    materialProperties.Add("Ec", anchor.Ec)
                End If
                helicalData.Add("Material", materialProperties)

                ' Capacity properties
                Dim capacities As New Dictionary(Of String, Double)
                capacities.Add("Qshaft", anchor.Qshaft)
                capacities.Add("QuT", anchor.QuT)
                capacities.Add("Ty", anchor.Ty)
                capacities.Add("Tplastic", anchor.Tplastic)
                ' QyMechanical is written only for anchors with a mechanical connection, while the
                ' other capacities are always present.
                If anchor.HasMechanicalConnection Then capacities.Add("QyMechanical", anchor.QyMechanical)
                capacities.Add("kT", anchor.kT)
                capacities.Add("TorqueRating", anchor.TorqueRating)
                helicalData.Add("Capacities", capacities)

                ' Different shape plates if applicable
                If anchor.UseDifferentPlates Then
                    ' "BladeSystems" is written whenever different plates are enabled. It is an
                    ' empty list when MyPlates is Nothing.
                    Dim blades As New List(Of Dictionary(Of String, Object))
                    If anchor.MyPlates IsNot Nothing Then 'dimensions of helix blades:
                        For j As Integer = 0 To anchor.MyPlates.Length - 1
                            Dim plate As MOD_Helical.Helical_Plate = anchor.MyPlates(j)
                            Dim bladeData As New Dictionary(Of String, Object)
                            bladeData.Add("BladeNumber", j + 1)
                            bladeData.Add("Dh", plate.Dh)
                            bladeData.Add("Th", plate.Th)
                            bladeData.Add(TextDecoder.Decode("", 62320), plate.S)
                            bladeData.Add("Pitch", plate.Pitch)
                            bladeData.Add("Shape", plate.Shape)
                            ' Shape 1 and shape 2 each add their own descriptors, and a third
                            ' shape code adds B, H and Bext. Any shape not matched by these
                            ' branches is labelled circular.
                            If plate.Shape = 1 Then
                                bladeData.Add("ShapeDeep", TextDecoder.Decode("", 60733))
                                bladeData.Add(TextDecoder.Decode("", 60498), plate.H)
                            ElseIf plate.Shape = 2 Then
                                bladeData.Add("ShapeDeep", "Section type: wide flange")
                                bladeData.Add("B", plate.B)
                                bladeData.Add("H", plate.H)
                            ElseIf plate.Shape = BinaryResources.GetInt(2) Then
                                bladeData.Add("ShapeDeep", "Section type: rect. tube")
                                bladeData.Add("B", plate.B)
                                bladeData.Add("H", plate.H)
                                bladeData.Add("Bext", plate.Bext)
                            Else
                                bladeData.Add("ShapeDeep", "Section type: Circular")
                            End If

                            bladeData.Add("IsConcrete", plate.IsConcrete)
                            bladeData.Add("Qs", plate.Qs)
                            bladeData.Add("QsAll", plate.QsAll)
                            bladeData.Add("Area", plate.AhelixEffective)

                            blades.Add(bladeData)
                        Next
                    End If
                    helicalData.Add("BladeSystems", blades)
                End If

                helicalData.Add("HelixSummary", anchor.Return_HelixStringSummary())

                helicalData.Add("Nhelix", anchor.Nhelix)
                helicalData.Add("InitialOffset", anchor.InitialOffset)

                '==shaft (external pipe):
                If anchor.HasExternalPipe Then
                    Dim externalPipe As New Dictionary(Of String, Object)
                    externalPipe.Add("Dp", anchor.ExternalPipe.Dp)
                    externalPipe.Add("Tp", anchor.ExternalPipe.Tp)
                    externalPipe.Add("A", anchor.ExternalPipe.A)
                    externalPipe.Add("I", anchor.ExternalPipe.I)
                    externalPipe.Add("Sxx", anchor.ExternalPipe.Sxx)
                    externalPipe.Add("AhelixNet=A-Ashaft", pile.Lexternal)

                    helicalData.Add("ExternalPipe", externalPipe)
                End If

                '==External concrete:
                If anchor.HasExternalRC Then
                    Dim externalConcrete As New Dictionary(Of String, Object)
                    externalConcrete.Add("Diameter", anchor.RC.ReturnQuickDescribeShape())
                    externalConcrete.Add("LengthFresh", pile.Lexternal)
                    ' The all-concrete length is written only when it exceeds the
                    ' BinaryResources.GetDouble(8) threshold.
                    If pile.LrcONLY > BinaryResources.GetDouble(8) Then externalConcrete.Add("LengthAllConcreteUsed", pile.LrcONLY)
                    helicalData.Add("ExternalConcrete", externalConcrete)
                End If

                '==grouting:
                If pile.ShaftIsGrouted Then
                    Dim grouting As New Dictionary(Of String, Object)
                    grouting.Add("Diameter", pile.ShaftGroutDiameter)
                    ' The grout Ec is omitted for section type 1.
                    If anchor.SectionType <> 1 Then grouting.Add("Ec", anchor.Ec)
                    ' A grout length limit adds a flag and the grout offset. Without the limit the
                    ' grout block holds only diameter and, where allowed, Ec.
                    If pile.ShaftGroutLimitLength = True Then
                        grouting.Add("PartialGroutLimitLength", True)
                        grouting.Add("ShaftGroutOffset", pile.ShaftGrout_Offset)
                    End If
                    helicalData.Add("ShaftGrouting", grouting)
                End If

                '==Protection:
                If pile.UseProtection Then
                    Dim protection As New Dictionary(Of String, Object)
                    protection.Add("ProtectionType", pile.ProtectionType)
                    ' Protection types 0, 1 and 2 get a description, and only type 0 also gets the
                    ' galvanizing thickness. Other codes write just the numeric type.
                    Select Case pile.ProtectionType
                        Case 0
                            protection.Add("ProtectDescription", "Galvanized coating")
                            protection.Add("Tgalvanize", pile.Tgalvanize)
                        Case 2
                            protection.Add("ProtectDescription", "Epoxy coating")
                        Case 1
                            protection.Add("ProtectDescription", "Fusion bonded coating")
                    End Select
                    helicalData.Add("Protection", protection)
                End If

                '==fins:
                If anchor.HasFins Then
                    Dim fins As New Dictionary(Of String, Object)
                    helicalData.Add("Fins", fins)
                End If

                '=================multiple shapes of helix
                If anchor.HelicalPlateConfigs.Count > 0 Then
                    Dim helixShapes As New List(Of Object)
                    For Each attachment In anchor.HelicalPlateConfigs
                        Dim shapeData As New Dictionary(Of String, Object)


                        helixShapes.Add(shapeData)
                    Next
                    helicalData.Add("ManyHelixShapes", helixShapes)
                End If
            Catch exh As Exception
                ' The exception message is appended directly after the fixed text, with no
                ' separator.
                helicalData.Add("Error", "Error generating custom helix" & exh.Message)
            End Try

            Return helicalData
        End Function

        ''' <summary>
        ''' Writes one entry per boring layer, pairing the layer's depth data with the soil record
        ''' selected by its SoilTypeIndex from the soilLayers list the caller passes. Passing a
        ''' different list, such as fitted layers, changes only the soil part.
        ''' </summary>
        Private Shared Function GenerateSoilProfileJSON(designSection As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByRef soilLayers As List(Of EarthPressure.SoilLayer2)) As List(Of Dictionary(Of String, Object))
            Dim profile As New List(Of Dictionary(Of String, Object))
            ' The boring is chosen by the section's BoringIndex, and an invalid index throws to
            ' the caller.
            Dim boring As BoringHelpers.Boring = project.Borings(designSection.BoringIndex)
            ' The loop starts at 1, so layer 0 of the boring is never exported. LayerIndex keeps
            ' the boring's own numbering, which therefore starts at 1.
            For i As Integer = 1 To boring.Layers.Count - 1
                Dim layerData As New Dictionary(Of String, Object)
                layerData.Add("LayerIndex", i)
                layerData.Add("Elevation", boring.Layers(i).EL)
                layerData.Add("OCRLayer", boring.Layers(i).OCR)
                layerData.Add("KoRatio", boring.Layers(i).Ko)
                Dim strength As New Dictionary(Of String, Object)
                layerData.Add("Strength", strength)
                '-------
                Dim isLongTerm As Boolean = soilLayers(boring.Layers(i).SoilTypeIndex).IsUndrainedState(designSection.Stages(0).UndrainedAnalysis)

                ' The drained/undrained state is judged against stage 0's setting for every layer,
                ' whatever stage the profile is used for. Each SoilTypeIndex must be valid in
                ' soilLayers.
                layerData.Add("ProfileSoil", soilLayers(boring.Layers(i).SoilTypeIndex).GenerateSoilJSON(isLongTerm))

                profile.Add(layerData)
            Next

            Return profile
        End Function

        '==================Method for adding the Groundwater level info::
        Private Shared Function GenerateGroundwaterJSON(water As FlowBoundaryHelpers.AnalysisOptions, ByRef stage As StageListHelpers.StageSettings) As Dictionary(Of String, Object)
            Dim groundwater As New Dictionary(Of String, Object)
            groundwater.Add("GWLlevel", water.Z)
            groundwater.Add("GWLdescription", water.ReturnModeDescription())
            ' Artesian pressure is added only when the water mode equals the
            ' BinaryResources.GetInt(15) code.
            If water.Mode = BinaryResources.GetInt(15) Then groundwater.Add("ArtesianPressure", stage.UPRESSL.ReturnDictionaryJson())

            Return groundwater
        End Function

        '==For each stage:
        Private Function GenerateLoadingConditionsJSON(designSection As SummaryTableBuilder.DesignSection, pile As MOD_Helical.Helical_Pile) As List(Of Dictionary(Of String, Object))
            ' Lists only the stages in which the pile is active, numbering them from 1. The
            ' prestress value is added for prestressed stages only.
            Dim conditions As New List(Of Dictionary(Of String, Object))
            For stageIndex As Integer = 0 To designSection.GetNumberOfStages()
                Dim stage = designSection.Stages(stageIndex)
                If pile.IsActive(stageIndex) Then
                    Dim stageData As New Dictionary(Of String, Object)
                    stageData.Add("StageIndex", stageIndex + 1)
                    If pile.IsPrestressed(stageIndex) Then
                        stageData.Add("Prestressed", True)
                        stageData.Add("Prestress", pile.Prestress(stageIndex))
                    End If
                    conditions.Add(stageData)
                End If
            Next

            Return conditions
        End Function


        Private Shared Function GenerateAnalysisResultsJSON(designSection As SummaryTableBuilder.DesignSection, pile As MOD_Helical.Helical_Pile) As Dictionary(Of String, Object)
            Dim results As New Dictionary(Of String, Object)

            Dim pileAnalytics As New Dictionary(Of String, Double)
            ' These keys are filled from DesignSection members exactly as paired here, so readers
            ' must go by the key and not by the member name.
            pileAnalytics.Add("PileTotalLength", designSection.CriticalPullGeo)
            pileAnalytics.Add("LatDisplFromVert", designSection.CriticalUplift)
            pileAnalytics.Add("PileBucklingLoad", designSection.BendingStress)
            pileAnalytics.Add("PullOFL", designSection.CriticalMoment)
            ' The extra values are written only for model type 0, when DisplacementX exceeds the
            ' BinaryResources.GetDouble(8) threshold.
            If designSection.ModelType = 0 AndAlso designSection.DisplacementX > BinaryResources.GetDouble(8) Then
                pileAnalytics.Add("RB_buckling_load", designSection.DisplacementX)
                pileAnalytics.Add("AF_temp4", designSection.CutLevel)
                pileAnalytics.Add("AF_temp5", designSection.MinDepth)
                pileAnalytics.Add("AF_temp6", designSection.GlobalScale)
            End If
            results.Add("Analytics_pile", pileAnalytics)

            '==Analysis outcome values:
            Dim designOutcome As New Dictionary(Of String, Integer)
            ' Both outcome values are stored in an Integer dictionary and are written as whole
            ' numbers.
            designOutcome.Add("p_total", designSection.CriticalShearIndex)
            designOutcome.Add("p_minimum", designSection.CriticalMomentIndex)
            results.Add("Analytics_design", designOutcome)

            Return results
        End Function

        ''' <summary>
        ''' Model type 0 and 1 have labels, and any other value reads "NOT SET".
        ''' </summary>
        Private Shared Function GetModelTypeName(modelType As Integer) As String
            Select Case modelType
                Case 0
                    Return "3D PILE"
                Case 1
                    Return "2D PILE"
                Case Else
                    Return "NOT SET"
            End Select

        End Function

        ''' <summary>
        ''' General types 0 to 2 have labels, and anything else reads "NOT SET".
        ''' </summary>
        Private Shared Function GetGeneralTypeName(generalType As Integer) As String
            Select Case generalType
                Case 0 : Return "STANDARD PILE or shaft"
                Case 1 : Return "SEGMENTED PIER (multiple piles)"
                Case 2 : Return "HELICAL AND ACHOR PILE"
                Case Else : Return "NOT SET"
            End Select
        End Function

        ''' <summary>
        ''' Fluid codes 0 to 2 have labels, and anything else reads "NOT SET".
        ''' </summary>
        Private Shared Function GetDrillingFluidName(fluidCode As Integer) As String

            Select Case fluidCode
                Case 0
                    Return "AIR"
                Case 1
                    Return "FLUID"
                Case 2
                    Return "MUD"
                Case Else
                    Return "NOT SET"
            End Select
        End Function

        '==This method exports each pile and the soil profile around it in JSON format:
        Shared Sub ExportAllPilesToJSON(designSection As SummaryTableBuilder.DesignSection, folderPath As String, ByRef project As CountryLookup.ProjectModel, includeInSituFit As Boolean)
            ' Writes one JSON file per pile entry of the section into folderPath, creating the
            ' folder first if needed. The first exception stops the loop and shows a message box,
            ' while files already written stay on disk.
            Try
                ' Make sure the directory exists
                If Not IO.Directory.Exists(folderPath) Then
                    IO.Directory.CreateDirectory(folderPath)
                End If

                ' Loop through all piles
                For pileIndex As Integer = 0 To designSection.Anchors3.Count - 1
                    ' Only Anchors3 entries of type MOD_PileClass.Pile are exported. The file
                    ' suffix still uses the entry's position in Anchors3, so skipped entries leave
                    ' gaps in the numbering.
                    If TypeOf designSection.Anchors3(pileIndex) Is MOD_PileClass.Pile Then
                        Dim json As String = GenerateDeepFoundationJSON(designSection, pileIndex, project, includeInSituFit, True)
                        ' Underscores in the project name become hyphens. For example project
                        ' "Site_A", entry 2 gives "DesignSection_Site-A_pile__2.json". An existing
                        ' file with that name is overwritten by WriteAllText.
                        Dim fileName As String = String.Format("DesignSection_{0}_pile__{1}.json", designSection.ProjectInfo.Name.Replace("_", "-"), pileIndex)
                        File.WriteAllText(Path.Combine(folderPath, fileName), json)
                    End If
                Next

            Catch ex As Exception
                ' Errors are reported to the user and not rethrown, so callers cannot tell from
                ' the return whether every pile was written.
                MsgBox($"Error exporting piles: {ex.Message}")
            End Try
        End Sub

        ' Export multiple design sections to a single JSON file
        Shared Sub ExportMultipleDesignSectionsToJSON(sections() As SummaryTableBuilder.DesignSection, filePath As String, ByRef project As CountryLookup.ProjectModel, includeInSituFit As Boolean)
            ' Hand-builds one JSON text: a project header, then one entry per design section
            ' listing its piles, each pile's text coming from GenerateDeepFoundationJSON and
            ' re-indented. The whole text is unescaped and written to filePath, and errors go to a
            ' message box and the console.
            Try
                ' Ensure directory exists
                Dim folder As String = System.IO.Path.GetDirectoryName(filePath)
                ' GetDirectoryName returns an empty string for a bare file name. No folder is
                ' created in that case, and the file goes to the current directory.
                If Not String.IsNullOrEmpty(folder) AndAlso Not Directory.Exists(folder) Then
                    Directory.CreateDirectory(folder)
                End If

                ' Build the JSON structure manually for better control
                Dim json As New Text.StringBuilder()
                json.AppendLine("{")
                json.AppendLine("  ""DesignSections"": [")
                ' Each header value goes through the same character stripping as the per-pile
                ' names. When project is Nothing the ?. operators yield Nothing, and the If
                ' fallback supplies the text instead.
                json.AppendLine(String.Format(TextDecoder.Decode("", 58363), If(project?.GeneralInfo.Name, TextDecoder.Decode("", 60648)).Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                json.AppendLine(String.Format(TextDecoder.Decode("", 58773), If(project?.GeneralInfo.Description, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                json.AppendLine(String.Format(TextDecoder.Decode("", 60779), If(project?.GeneralInfo.Comments, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                json.AppendLine(String.Format(TextDecoder.Decode("", 63481), If(project?.GeneralInfo.Remarks, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                json.AppendLine(String.Format(TextDecoder.Decode("", 57679), If(project?.GeneralInfo.Keywords, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                json.AppendLine(String.Format(TextDecoder.Decode("", 59540), If(project?.GeneralInfo.Reference, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                json.AppendLine(String.Format(TextDecoder.Decode("", 63015), If(project?.GeneralInfo.Author, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
                ' Tolerance and factor are written only when both differ from the
                ' BinaryResources.GetDouble(8) value.
                If project?.GeneralInfo IsNot Nothing AndAlso project.GeneralInfo.Tolerance <> BinaryResources.GetDouble(8) AndAlso project.GeneralInfo.Factor <> BinaryResources.GetDouble(8) Then
                    json.AppendLine(String.Format(TextDecoder.Decode("", 59701), project.GeneralInfo.Tolerance))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 58995), project.GeneralInfo.Factor))
                End If
                ' Latitude and longitude are written only when the project has a map reference.
                If project?.MapRef IsNot Nothing Then
                    json.AppendLine(String.Format(TextDecoder.Decode("", 60907), project.MapRef.RefLatitude))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 60748), project.MapRef.RefLongitude))
                End If
                json.AppendLine(String.Format(TextDecoder.Decode("", 58566), DateTime.Now))
                json.AppendLine(String.Format(TextDecoder.Decode("", 61551), sections.Length))
                json.AppendLine(String.Format(TextDecoder.Decode("", 57804), includeInSituFit.ToString().ToLower()))
                json.AppendLine(TextDecoder.Decode("", 58112))

                ' Process each design section
                For sectionIndex As Integer = 0 To sections.Length - 1
                    Dim currentSection = sections(sectionIndex)

                    ' A comma is written before every section except the first, which keeps the
                    ' sections as a comma-separated sequence.
                    If sectionIndex > 0 Then
                        json.AppendLine(",")
                    End If

                    json.AppendLine("    {")
                    json.AppendLine($"      ""SectionIndex"": {sectionIndex},")
                    json.AppendLine($"      ""SectionName"": ""{If(currentSection?.Name, $"Section_{sectionIndex}").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")}"",")
                    json.AppendLine($"      ""BoringIndex"": {If(currentSection?.BoringIndex, -1)},")
                    ' PilesCount counts every Anchors3 entry, but the Piles array below includes
                    ' only entries of type Pile, so the two can differ.
                    json.AppendLine($"      ""PilesCount"": {If(currentSection?.Anchors3?.Count, 0)},")
                    json.AppendLine("      ""Piles"": [")

                    ' Process each pile in the design section
                    If currentSection IsNot Nothing AndAlso currentSection.Anchors3 IsNot Nothing Then
                        ' The counter includes only written piles, so a comma goes between written
                        ' piles and never before the first one.
                        Dim pilesCount As Integer = 0
                        For pileIndex As Integer = 0 To currentSection.Anchors3.Count - 1
                            If TypeOf currentSection.Anchors3(pileIndex) Is MOD_PileClass.Pile Then
                                If pilesCount > 0 Then
                                    json.AppendLine(",")
                                End If

                                ' Generate the JSON for this pile
                                Dim pileJson As String = GenerateDeepFoundationJSON(currentSection, pileIndex, project, includeInSituFit, True)

                                ' Format the pile JSON with proper indentation
                                Dim lines() As String = pileJson.Split(New String() {"  ", "    "}, StringSplitOptions.None)

                                ' The pile text is split on runs of spaces, not on line breaks.
                                ' The first and last pieces are not copied, and each other
                                ' non-blank piece is trimmed at the start and written after eight
                                ' spaces. An empty or error-message result has no such runs,
                                ' splits into one piece, and copies nothing.
                                For lineIndex As Integer = 1 To lines.Length - 2
                                    Dim currentLine = lines(lineIndex)
                                    If Not String.IsNullOrWhiteSpace(currentLine) Then
                                        json.AppendLine("        " & currentLine.TrimStart())
                                    End If
                                Next

                                ' This brace closes the pile entry after its copied pieces.
                                json.AppendLine("      }")
                                pilesCount += 1
                            End If
                        Next
                    End If

                    ' The blank line ends the last pile entry before the section's array and
                    ' object are closed.
                    json.AppendLine()
                    json.AppendLine("    ]")
                    json.Append("    }")
                Next

                json.AppendLine("  ],")
                json.AppendLine(TextDecoder.Decode("", 63420))
                json.AppendLine("}")

                ' Write all content to the file
                System.IO.File.WriteAllText(filePath, System.Text.RegularExpressions.Regex.Unescape(json.ToString))
                Console.WriteLine($"Successfully exported {sections.Length} design sections to {filePath}")

            Catch ex As Exception
                ' Failures are reported in both the message box and the console and are not
                ' rethrown.
                MsgBox($"Error exporting design sections: {ex.Message}")
                Console.WriteLine($"Error exporting design sections: {ex.Message}")
            End Try
        End Sub

        '==For the 3D (onshore) model export this version:
        Public Shared Function CreateJson(ByRef project As CountryLookup.ProjectModel, includeInSituFit As Boolean, Optional includeLoadTests As Boolean = False) As Object
            ' Returns, rather than writes, a JSON text holding only the design section selected by
            ' UnitConversions.SelectedLoadCase. There is no Try here, so a Nothing project or an
            ' out-of-range selection throws to the caller.
            Dim designSections As SummaryTableBuilder.DesignSection() = project.DesignSections
            ' Build the JSON structure manually for better control
            Dim json As New Text.StringBuilder()
            json.AppendLine("{")
            json.AppendLine("  ""DesignSections"": [")
            ' The header lines are built exactly as in ExportMultipleDesignSectionsToJSON, so a
            ' change to the header layout must be made in both places.
            json.AppendLine(String.Format(TextDecoder.Decode("", 61325), If(project?.GeneralInfo.Name, TextDecoder.Decode("", 63095)).Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            json.AppendLine(String.Format(TextDecoder.Decode("", 63105), If(project?.GeneralInfo.Description, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            json.AppendLine(String.Format(TextDecoder.Decode("", 58544), If(project?.GeneralInfo.Comments, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            json.AppendLine(String.Format(TextDecoder.Decode("", 60527), If(project?.GeneralInfo.Remarks, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            json.AppendLine(String.Format(TextDecoder.Decode("", 58829), If(project?.GeneralInfo.Keywords, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            json.AppendLine(String.Format(TextDecoder.Decode("", 62245), If(project?.GeneralInfo.Reference, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            json.AppendLine(String.Format(TextDecoder.Decode("", 57996), If(project?.GeneralInfo.Author, "").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")))
            ' Tolerance and factor follow the same both-must-differ rule as the multi-section
            ' export.
            If project?.GeneralInfo IsNot Nothing AndAlso project.GeneralInfo.Tolerance <> BinaryResources.GetDouble(8) AndAlso project.GeneralInfo.Factor <> BinaryResources.GetDouble(8) Then
                json.AppendLine(String.Format(TextDecoder.Decode("", 63077), project.GeneralInfo.Tolerance))
                json.AppendLine(String.Format(TextDecoder.Decode("", 62425), project.GeneralInfo.Factor))
            End If
            If project?.MapRef IsNot Nothing Then
                json.AppendLine(String.Format(TextDecoder.Decode("", 62154), project.MapRef.RefLatitude))
                json.AppendLine(String.Format(TextDecoder.Decode("", 63066), project.MapRef.RefLongitude))
            End If
            json.AppendLine(String.Format(TextDecoder.Decode("", 60262), DateTime.Now))
            json.AppendLine(String.Format(TextDecoder.Decode("", 60702), designSections.Length))
            json.AppendLine(String.Format(TextDecoder.Decode("", 62175), includeInSituFit.ToString().ToLower()))
            json.AppendLine(TextDecoder.Decode("", 61230))

            '========Get main design section: 
            Dim sectionIndex As Integer = UnitConversions.SelectedLoadCase
            ' Only this one section is exported. "SectionIndex" reports the selected index, not a
            ' position in a list of exported sections.
            Dim mainSection = designSections(sectionIndex)

            json.AppendLine("    {")
            json.AppendLine($"      ""SectionIndex"": {sectionIndex},")
            json.AppendLine($"      ""SectionName"": ""{If(mainSection?.Name, $"Section_{sectionIndex}").Replace("/", "_").Replace(".", "").Replace("*", "").Replace("[", "").Replace("]", "")}"",")
            json.AppendLine($"      ""BoringIndex"": {If(mainSection?.BoringIndex, -1)},")
            ' As in the multi-section export, the count covers every Anchors3 entry, while only
            ' Pile entries are written.
            json.AppendLine($"      ""PilesCount"": {If(mainSection?.Anchors3?.Count, 0)},")
            json.AppendLine("      ""Piles"": [")

            ' Process each pile in the design section
            If mainSection IsNot Nothing AndAlso mainSection.Anchors3 IsNot Nothing Then
                Dim pilesCount As Integer = 0
                For pileIndex As Integer = 0 To mainSection.Anchors3.Count - 1
                    If TypeOf mainSection.Anchors3(pileIndex) Is MOD_PileClass.Pile Then
                        If pilesCount > 0 Then
                            json.AppendLine(",")
                        End If

                        ' Generate the JSON for this pile
                        Dim pileJson As String = GenerateDeepFoundationJSON(mainSection, pileIndex, project, includeInSituFit, includeLoadTests)

                        ' Format the pile JSON with proper indentation
                        Dim lines() As String = pileJson.Split(New String() {"  ", "    "}, StringSplitOptions.None)

                        ' This uses the same split-and-copy re-indentation as the multi-section
                        ' export. Piles here pass the includeLoadTests argument, which defaults to
                        ' False.
                        For lineIndex As Integer = 1 To lines.Length - 2
                            Dim currentLine = lines(lineIndex)
                            If Not String.IsNullOrWhiteSpace(currentLine) Then
                                json.AppendLine("        " & currentLine.TrimStart())
                            End If
                        Next

                        ' This brace closes the current pile entry, and the counter then enables a
                        ' comma before the next one.
                        json.AppendLine("      }")
                        pilesCount += 1
                    End If
                Next
            End If

            json.AppendLine()
            json.AppendLine("  ]")
            json.Append(TextDecoder.Decode("", 63241))
            json.AppendLine(TextDecoder.Decode("", 57504))
            json.AppendLine("}")
            json.AppendLine("}")

            ' The text is returned without Regex.Unescape, unlike the file exporters, so
            ' serializer escapes stay as they are.
            Return json.ToString

        End Function

        ''' <summary>
        ''' Writes a text that opens with a semicolon-separated header row and a fixed example row,
        ''' followed by project fields and per-section blocks built from encoded templates. Pile
        ''' texts are re-indented as in the other exports. The result is unescaped and written, and
        ''' errors go to a message box and the console.
        ''' </summary>
        Public Shared Sub ExportMultipleDesignSectionsToJSONArray(sections() As SummaryTableBuilder.DesignSection, filePath As String, ByRef project As CountryLookup.ProjectModel, includeInSituFit As Boolean)
            Try
                ' Ensure directory exists
                Dim folder As String = System.IO.Path.GetDirectoryName(filePath)
                If Not String.IsNullOrEmpty(folder) AndAlso Not Directory.Exists(folder) Then
                    Directory.CreateDirectory(folder)
                End If


                Dim json As New Text.StringBuilder()
                ' The header row and the example row are fixed text written before any project
                ' data.
                json.AppendLine("CODE;ABG_NAME;ABG_DESCRIZIONE;CODICE_INTERNO;STRING_KEY_0;STRING_KEY_1;STRING_KEY_2;ECCENTRICITA_X;ECCENTRICITA_Y;TIPOLOGIA")
                json.AppendLine("1;ESEMPIO_USO_DATABASE;PRIMO ESEMPIO DI UTILIZZO DEL DATABASE;PALO_1; ; ; ; ; ; ")
                json.AppendLine(String.Format(TextDecoder.Decode("", 63292), If(project?.GeneralInfo.Name, TextDecoder.Decode("", 61613)).Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                json.AppendLine(String.Format(TextDecoder.Decode("", 60418), If(project?.GeneralInfo.Description, "").Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                json.AppendLine(String.Format(TextDecoder.Decode("", 62963), If(project?.GeneralInfo.Comments, "").Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                json.AppendLine(String.Format(TextDecoder.Decode("", 58921), If(project?.GeneralInfo.Remarks, "").Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                json.AppendLine(String.Format(TextDecoder.Decode("", 60276), If(project?.GeneralInfo.Keywords, "").Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                json.AppendLine(String.Format(TextDecoder.Decode("", 58166), If(project?.GeneralInfo.Reference, "").Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                json.AppendLine(String.Format(TextDecoder.Decode("", 61760), If(project?.GeneralInfo.Author, "").Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                If project?.GeneralInfo IsNot Nothing AndAlso project.GeneralInfo.Tolerance <> BinaryResources.GetDouble(8) AndAlso project.GeneralInfo.Factor <> BinaryResources.GetDouble(8) Then
                    json.AppendLine(String.Format(TextDecoder.Decode("", 60356), project.GeneralInfo.Tolerance))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 60794), project.GeneralInfo.Factor))
                End If
                If project?.MapRef IsNot Nothing Then
                    json.AppendLine(String.Format(TextDecoder.Decode("", 62232), project.MapRef.RefLatitude))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 59955), project.MapRef.RefLongitude))
                End If

                ' Process each design section
                For sectionIndex As Integer = 0 To sections.Length - 1
                    ' The first section gets one opening line and each later section a different
                    ' one. The separating text comes from the encoded templates.
                    If sectionIndex > 0 Then
                        json.Append(TextDecoder.Decode("", 61344))
                    Else
                        json.AppendLine(TextDecoder.Decode("", 62414))
                    End If
                    Dim currentSection = sections(sectionIndex)
                    json.AppendLine(TextDecoder.Decode("", 61926))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 57686), sectionIndex))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 61515), If(currentSection?.Name, String.Format(TextDecoder.Decode("", 59163), sectionIndex)).Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 58827), If(currentSection?.BoringIndex, -1)))
                    ' Unlike the header lines, this line reads project.GeneralInfo without ?., so
                    ' a Nothing project throws here and is reported through the Catch.
                    json.AppendLine(String.Format(TextDecoder.Decode("", 57601), If(project.GeneralInfo.Name, TextDecoder.Decode("", 61613)).Replace(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 58789)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 59357), TextDecoder.Decode("", 61180)).Replace(TextDecoder.Decode("", 61439), TextDecoder.Decode("", 61180))))
                    json.AppendLine(String.Format(TextDecoder.Decode("", 58903), DateTime.Now))
                    json.AppendLine(TextDecoder.Decode("", 63117))
                    json.AppendLine(TextDecoder.Decode("", 62675))

                    ' Process each pile in the design section
                    If currentSection IsNot Nothing AndAlso currentSection.Anchors3 IsNot Nothing Then
                        Dim pilesCount As Integer = 0
                        For pileIndex As Integer = 0 To currentSection.Anchors3.Count - 1
                            If TypeOf currentSection.Anchors3(pileIndex) Is MOD_PileClass.Pile Then
                                Dim pileJson As String = GenerateDeepFoundationJSON(currentSection, pileIndex, project, includeInSituFit, True)
                                ' The separator is written only when this pile's text is non-empty
                                ' and an earlier pile was counted. Because And evaluates both
                                ' sides, the Nothing test does not short-circuit the comparison.
                                If pileJson <> "" And pileJson IsNot Nothing AndAlso pilesCount > 0 Then
                                    json.AppendLine(TextDecoder.Decode("", 62897))
                                End If
                                Dim lines() As String = pileJson.Split(New String() {TextDecoder.Decode("", 61260), TextDecoder.Decode("", 61439)}, StringSplitOptions.None)
                                ' This loop keeps the last split piece, unlike the other two
                                ' exports, which stop one piece earlier.
                                For lineIndex As Integer = 1 To lines.Length - 1
                                    Dim currentLine = lines(lineIndex)
                                    If Not String.IsNullOrWhiteSpace(currentLine) Then
                                        json.AppendLine(TextDecoder.Decode("", 58492) & currentLine.TrimStart())
                                    End If
                                Next
                                ' The counter also advances for an empty pile text, so later piles
                                ' still get their separator.
                                pilesCount += 1
                            End If
                        Next
                    End If

                    json.AppendLine()
                    json.AppendLine(TextDecoder.Decode("", 60842))
                    json.Append(TextDecoder.Decode("", 57991))
                Next
                json.AppendLine(TextDecoder.Decode("", 60502))

                ' Write all content to the file
                System.IO.File.WriteAllText(filePath, System.Text.RegularExpressions.Regex.Unescape(json.ToString))
                Console.WriteLine($"Successfully exported {sections.Length} design sections to JSON array {filePath}")


            Catch ex As Exception
                MsgBox($"Error exporting design sections: {ex.Message}")
                Console.WriteLine($"Error exporting design sections: {ex.Message}")
            End Try
        End Sub

        ' Get the total number of piles across design sections
        Shared Function GetTotalPileCount(sections() As SummaryTableBuilder.DesignSection) As Integer
            ' Counts Anchors3 entries of type Pile across all sections, skipping Nothing sections
            ' and lists. For example, sections holding 3 and 2 piles plus one other entry give 5.
            ' A Nothing array throws.
            Dim totalCount As Integer = 0
            For Each section In sections
                If section IsNot Nothing AndAlso section.Anchors3 IsNot Nothing Then
                    For Each Item In section.Anchors3
                        If TypeOf Item Is MOD_PileClass.Pile Then totalCount += 1
                    Next
                End If
            Next
            Return totalCount
        End Function

        'this launch the Async method that call directly the main code:
        Public Shared Function ExportToJSONfileAsync(project As CountryLookup.ProjectModel, jsonFilePath As String) As Task
            ' The export runs on a thread-pool task, and the returned Task completes when
            ' ExportToJSONfile returns. Export errors are handled inside and do not fault the
            ' task.
            Return Task.Run(Sub() ExportToJSONfile(project, jsonFilePath))
        End Function

        'this workhorse Sub is called by the async method
        Public Shared Sub ExportToJSONfile(ByRef project As CountryLookup.ProjectModel, ByRef jsonFilePath As String)
            ' The in-situ fit is always requested for this export path.
            ExportMultipleDesignSectionsToJSON(project.DesignSections, jsonFilePath, project, True)

            ' The logged total is counted from CountryLookup.DesignSections(), not from the
            ' project's sections that were just exported.
            Dim totalPiles = GetTotalPileCount(CountryLookup.DesignSections())
            Console.WriteLine($"Total piles exported: {totalPiles}")

            ' The wait cursor is cleared only after export and counting. An exception in the count
            ' leaves it set.
            Application.UseWaitCursor = False 'back to normal cursor
        End Sub

    End Class

End Module
