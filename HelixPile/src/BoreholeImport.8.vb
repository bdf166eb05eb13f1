Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Friend Module BoreholeImport

    Partial Public Class BoreholeRowExtractor


#Region "CPTlog importer from DeepFND vs2010 project"
        ''' <summary>
        ''' Builds one CptSounding per distinct non-blank SoilLayers designation. Readings are
        ''' sorted by depth, copied into LogPoints with measured values or derived fallbacks, given
        ''' total and effective stresses, and processed. The deepest point then gets a thickness
        ''' before the sounding is added to CptRecords.
        ''' </summary>
        Public Sub ImportCPTrecordsToDeepFND(ByRef DingoProject As ProjectData2, ByRef DeepFNDproject As CountryLookup.ProjectModel)
            ' CptRecords is emptied or created first, so calling the import again replaces earlier
            ' soundings instead of appending to them.
            If DeepFNDproject.CptRecords Is Nothing Then DeepFNDproject.CptRecords = New List(Of CptAnalysis.CptSounding) Else DeepFNDproject.CptRecords.Clear()
            If Not DingoProject.SoilLayers Is Nothing AndAlso DingoProject.SoilLayers.Count <> 0 Then
                ' GroupBy keeps groups in the order each designation first appears in SoilLayers.
                ' This fixes the order of CptRecords, and so the indices HandleCPTlogSoilCreation
                ' later stores in DesignSection.CPTindex.
                Dim CPTunditLogSets As IEnumerable(Of IGrouping(Of String, CptReading)) = DingoProject.SoilLayers.GroupBy(Function(p) p.Designation)
                Dim DefaultWaterLevel As Double = BinaryResources.GetDouble(8)

                ' A present ProjectInfo.Elevation becomes the single water level for every
                ' sounding; otherwise the BinaryResources default is kept.
                If Not DingoProject.ProjectInfo Is Nothing AndAlso Not DingoProject.ProjectInfo.Elevation Is Nothing _
                    Then DefaultWaterLevel = DingoProject.ProjectInfo.Elevation

                For Each CPT_GS As IGrouping(Of String, CptReading) In CPTunditLogSets
                    Dim SoilPileName As String = CPT_GS.Key
                    If String.IsNullOrWhiteSpace(SoilPileName) = False Then
                        Dim NewSoilPile As New CptAnalysis.CptSounding(BinaryResources.GetInt(3))

                        NewSoilPile.Name = SoilPileName
                        NewSoilPile.WaterDepth = BinaryResources.GetDouble(8)
                        NewSoilPile.BearingCapacityFactor = BinaryResources.GetDouble(96)

                        ' OrderBy is a stable sort, so readings at equal depth keep their
                        ' SoilLayers order; the LogPoints slots follow this sorted order.
                        Dim SortedCPTlog As List(Of CptReading) = CPT_GS.OrderBy(Function(p) p.Depth).ToList

                        NewSoilPile.WaterDepth = DefaultWaterLevel 'overall water level
                        Dim ElevationOfSoilPileTopLimit As Double = BinaryResources.GetDouble(8)
                        ' The sample whose Id equals the designation supplies the top elevation
                        ' through its Reference text. List.Find returns Nothing when no Id
                        ' matches, which selects the project-level fallback.
                        Dim ThisPileBoreHole As FieldRecord = DingoProject.Samples.Find(Function(p) p.Id = SoilPileName)
                        If Not ThisPileBoreHole Is Nothing AndAlso Not String.IsNullOrEmpty(ThisPileBoreHole.Reference) Then
                            ' Double.TryParse writes 0 into the variable when the text is not
                            ' numeric, so an unparsable Reference replaces the default value
                            ' rather than keeping it.
                            Double.TryParse(ThisPileBoreHole.Reference, ElevationOfSoilPileTopLimit)
                        ElseIf Not DingoProject.ProjectInfo Is Nothing AndAlso Not DingoProject.ProjectInfo.Contractor Is Nothing Then
                            ' ProjectInfo.Contractor is parsed as the fallback elevation.
                            ' ExtractProjectInfo fills that field as text from the N3 row, so it
                            ' can fail to parse in the same way.
                            Double.TryParse(DingoProject.ProjectInfo.Contractor, ElevationOfSoilPileTopLimit)
                        End If

                        NewSoilPile.CoordinateZ = ElevationOfSoilPileTopLimit

                        ' One slot is allocated per sorted reading. Slots whose reading fails the
                        ' presence test below stay Nothing, and later code checks for Nothing
                        ' before touching a neighbour.
                        NewSoilPile.LogPoints = New CptAnalysis.SoilLayer2(SortedCPTlog.Count - BinaryResources.GetInt(0)) {}
                        For i = BinaryResources.GetInt(1) To SortedCPTlog.Count - BinaryResources.GetInt(0)
                            Dim CPTdata As CptReading = SortedCPTlog(i)

                            ' Because of the grouping, a reading is kept when Depth and
                            ' PlasticLimit are both present, or whenever LiquidLimit is present.
                            ' With Depth 2, PlasticLimit Nothing and LiquidLimit 5 it is kept;
                            ' with Depth Nothing, PlasticLimit 3 and LiquidLimit Nothing it is
                            ' skipped.
                            If (CPTdata.Depth IsNot Nothing AndAlso CPTdata.PlasticLimit IsNot Nothing) _
                                OrElse CPTdata.LiquidLimit IsNot Nothing Then

                                NewSoilPile.LogPoints(i) = New CptAnalysis.SoilLayer2
                                NewSoilPile.LogPoints(i).Correlations = New CptAnalysis.CptSample

                                If CPTdata.LiquidLimit IsNot Nothing Then NewSoilPile.LogPoints(i).Correlations.ConeResistance = CPTdata.LiquidLimit
                                ' Absent Passing, PlasticLimit or Porosity values become the
                                ' BinaryResources default, so the formulas below always receive a
                                ' number.
                                NewSoilPile.LogPoints(i).Correlations.SleeveFriction = If(CPTdata.Passing Is Nothing, BinaryResources.GetDouble(8), CPTdata.Passing.Value)
                                NewSoilPile.LogPoints(i).Correlations.Qt = If(CPTdata.PlasticLimit Is Nothing, BinaryResources.GetDouble(8), CPTdata.PlasticLimit.Value)
                                NewSoilPile.LogPoints(i).Correlations.PoreWaterPressure = If(CPTdata.Porosity Is Nothing, BinaryResources.GetDouble(8), CPTdata.Porosity.Value)

                                ' Pore pressure falls back in order from Porosity to Density to
                                ' Cohesion, and only then keeps the default set just above.
                                If CPTdata.Porosity Is Nothing Then
                                    If CPTdata.Density IsNot Nothing Then
                                        NewSoilPile.LogPoints(i).Correlations.PoreWaterPressure = CPTdata.Density
                                    ElseIf CPTdata.Cohesion IsNot Nothing Then
                                        NewSoilPile.LogPoints(i).Correlations.PoreWaterPressure = CPTdata.Cohesion
                                    End If
                                End If

                                ' Cone resistance comes from LiquidLimit when present. Otherwise
                                ' Calculate_qc derives it from the Qt and pore pressure assigned
                                ' above, so those two must be set before this step.
                                If CPTdata.LiquidLimit IsNot Nothing Then
                                    NewSoilPile.LogPoints(i).Correlations.ConeResistance = CPTdata.LiquidLimit
                                Else
                                    NewSoilPile.LogPoints(i).Correlations.ConeResistance = CptAnalysis.SoilLayer2.Calculate_qc(NewSoilPile.LogPoints(i).Correlations.Qt, NewSoilPile.LogPoints(i).Correlations.PoreWaterPressure, BinaryResources.GetDouble(3296))
                                End If

                                ' Each point starts with zero thickness. EndDepth is closed later
                                ' by the next kept point or, for the deepest point, by the
                                ' interval copy after the loop.
                                NewSoilPile.LogPoints(i).StartDepth = CPTdata.Depth
                                NewSoilPile.LogPoints(i).EndDepth = CPTdata.Depth


                                ' Units are converted before the friction ratio and Qt are derived
                                ' below, so those derived values come from the converted fields.
                                NewSoilPile.LogPoints(i).ConvertUnitsFromImportToLocal(BinaryResources.GetInt(1), BinaryResources.GetInt(15), BinaryResources.GetInt(1), BinaryResources.GetInt(15), DeepFNDproject.GeneralInfo)


                                ' Closes the previous slot at this point's start depth. If the
                                ' previous reading was skipped, its slot is Nothing and the
                                ' earlier kept point keeps zero thickness.
                                If i > BinaryResources.GetInt(1) AndAlso NewSoilPile.LogPoints(i - BinaryResources.GetInt(0)) IsNot Nothing Then NewSoilPile.LogPoints(i - BinaryResources.GetInt(0)).EndDepth = NewSoilPile.LogPoints(i).StartDepth

                                ' A measured Friction value wins. Otherwise the ratio is
                                ' SleeveFriction divided by ConeResistance times a scale factor,
                                ' computed only when ConeResistance exceeds the lookup threshold
                                ' and left unset if it does not.
                                If Not CPTdata.Friction Is Nothing Then
                                    NewSoilPile.LogPoints(i).Correlations.FrictionRatio = CPTdata.Friction
                                ElseIf NewSoilPile.LogPoints(i).Correlations.ConeResistance > BinaryResources.GetDouble(8) Then
                                    NewSoilPile.LogPoints(i).Correlations.FrictionRatio = NewSoilPile.LogPoints(i).Correlations.SleeveFriction / NewSoilPile.LogPoints(i).Correlations.ConeResistance * BinaryResources.GetDouble(88)
                                End If


                                ' Without a measured PlasticLimit, Qt is recomputed from
                                ' ConeResistance and pore pressure. When LiquidLimit was also
                                ' missing, ConeResistance itself came from Calculate_qc on the
                                ' default Qt, so both values are derived.
                                If CPTdata.PlasticLimit Is Nothing Then
                                    NewSoilPile.LogPoints(i).Correlations.Qt = CptAnalysis.SoilLayer2.Calculate_qt(NewSoilPile.LogPoints(i).Correlations.ConeResistance, NewSoilPile.LogPoints(i).Correlations.PoreWaterPressure, BinaryResources.GetDouble(3296))
                                End If


                                ' GWD defaults to a lookup value and is replaced by
                                ' ProjectInfo.Elevation when present, the same field used for
                                ' WaterDepth above.
                                Dim depth As Double = CPTdata.Depth, GWD As Double = BinaryResources.GetDouble(43)
                                If DingoProject.ProjectInfo IsNot Nothing AndAlso Not DingoProject.ProjectInfo.Elevation Is Nothing Then GWD = DingoProject.ProjectInfo.Elevation
                                ' Total stress is one lookup weight times depth. Static pore
                                ' pressure is a second lookup weight times the depth below GWD,
                                ' floored by Math.Max. With depth 10 and GWD 2 the submerged part
                                ' is 8, giving SVeffect = γ·10 − γw·8 for the two weights γ and
                                ' γw.
                                Dim SVt As Double = BinaryResources.GetDouble(318) * depth,
                                        SVeffect As Double = SVt - BinaryResources.GetDouble(85) * Math.Max(BinaryResources.GetDouble(8), depth - GWD)
                                NewSoilPile.LogPoints(i).SVt = SVt
                                NewSoilPile.LogPoints(i).SVeffect = SVeffect
                                NewSoilPile.LogPoints(i).Ustatic = BinaryResources.GetDouble(85) * Math.Max(BinaryResources.GetDouble(8), depth - GWD)

                                ' ProcessDataPoint needs SVt and SVeffect already set. Any
                                ' exception it throws is written to the console, and the point
                                ' stays in LogPoints with the fields assigned so far.
                                Try : NewSoilPile.LogPoints(i).ProcessDataPoint(NewSoilPile.LogPoints(i).Correlations, SVeffect, SVt, DeepFNDproject.GeneralInfo,
                                                                  BinaryResources.GetDouble(85), BinaryResources.GetDouble(96))
                                Catch ex As Exception : Console.WriteLine(TextDecoder.Decode("", 58307) & ex.Message) : End Try

                                If NewSoilPile.LogPoints(i).Correlations.ConeResistance < BinaryResources.GetDouble(8) Or NewSoilPile.LogPoints(i).Correlations.Qt < BinaryResources.GetDouble(8) Or NewSoilPile.LogPoints(i).Correlations.NormalizedQt < BinaryResources.GetDouble(8) Or NewSoilPile.LogPoints(i).Correlations.FrictionRatioPercent < BinaryResources.GetDouble(8) Then i = i


                            End If
                        Next i

                        ' When enough slots exist and the last two are filled, the deepest point
                        ' reuses the spacing between its start depth and the one before.
                        ' StartDepths 9.8 and 10.0 give an interval of 0.2, so its EndDepth and
                        ' Test_Depth become 10.2.
                        If NewSoilPile.LogPoints.Count > BinaryResources.GetInt(3) AndAlso NewSoilPile.LogPoints(NewSoilPile.LogPoints.Count - BinaryResources.GetInt(0)) IsNot Nothing AndAlso NewSoilPile.LogPoints(NewSoilPile.LogPoints.Count - BinaryResources.GetInt(0) - BinaryResources.GetInt(0)) IsNot Nothing Then
                            Dim NumberOfTestLayers As Integer = NewSoilPile.LogPoints.Count - BinaryResources.GetInt(0)
                            Dim ReferenceInterval As Double = NewSoilPile.LogPoints(NumberOfTestLayers).StartDepth - NewSoilPile.LogPoints(NumberOfTestLayers - BinaryResources.GetInt(0)).StartDepth
                            NewSoilPile.LogPoints(NumberOfTestLayers).EndDepth = NewSoilPile.LogPoints(NumberOfTestLayers).StartDepth + ReferenceInterval
                            NewSoilPile.Test_Depth = NewSoilPile.LogPoints(NumberOfTestLayers).EndDepth
                        End If

                        ' Soundings are added only when LogPoints is longer than the lookup
                        ' minimum. Individual slots may still be Nothing, so readers of CptRecords
                        ' need to skip empty entries.
                        If NewSoilPile.LogPoints.Length > BinaryResources.GetInt(1) Then DeepFNDproject.CptRecords.Add(NewSoilPile)
                    End If 'Not empty name
                Next CPT_GS
            End If
        End Sub

        ''' <summary>
        ''' Imports soundings into the project either automatically or through CptForm. It then
        ''' links design sections to soundings by name, so that AddDesignSectionStagesForCPTmethods
        ''' can reach each sounding through CPTindex.
        ''' </summary>
        Private Sub HandleCPTlogSoilCreation(ByRef DingoProject As ProjectData2, ByRef DeepFNDproject As CountryLookup.ProjectModel, Optional Automatic As Boolean = True)
            If Not DeepFNDproject.CptRecords Is Nothing AndAlso DeepFNDproject.CptRecords.Count <> 0 Then
                Dim ImportCPTdata As Boolean = Automatic
                ' When Elevation is missing, the automatic flag is replaced by a BinaryResources
                ' value before the choice between the form path and the automatic path.
                If ImportCPTdata AndAlso DingoProject.ProjectInfo.Elevation Is Nothing Then ImportCPTdata = CBool(BinaryResources.GetInt(1))
                Dim ImportedNewCPTlogs As Boolean = CBool(BinaryResources.GetInt(1))
                ' The form path sets ImportedNewCPTlogs only when GetvaluesB reports success; the
                ' automatic path sets it right after ImportCPTautomaticIntoProject.
                If Not ImportCPTdata Then
                    If New HelixPile.CptForm(BinaryResources.GetInt(1)).GetvaluesB Then ImportedNewCPTlogs = CBool(BinaryResources.GetInt(0))
                Else : DeepFNDproject.ImportCPTautomaticIntoProject(BinaryResources.GetInt(1)) : ImportedNewCPTlogs = CBool(BinaryResources.GetInt(0))
                End If

                ' Section linking runs only when soundings exist and an import happened in this
                ' call. The non-short-circuit And evaluates both operands.
                If DeepFNDproject.CptRecords.Count > BinaryResources.GetInt(1) And ImportedNewCPTlogs Then
                    ' The counter starts at -1 and advances once per sounding before use, so the
                    ' value written to CPTindex follows the iteration order of CptRecords.
                    Dim CurrentCPTindex As Integer = -1
                    For Each newCPTlogPile As CptAnalysis.CptSounding In DeepFNDproject.CptRecords
                        CurrentCPTindex += BinaryResources.GetInt(0)
                        Dim AllAvailableSections() As SummaryTableBuilder.DesignSection = DeepFNDproject.DesignSections
                        For Each Sec As SummaryTableBuilder.DesignSection In AllAvailableSections
                            ' Matching is a case-insensitive substring test, and later soundings
                            ' overwrite earlier matches. With soundings CPT1 then CPT10, section
                            ' CPT10-A matches both and ends with the index of CPT10.
                            If Sec.Name.ToLower.Contains(newCPTlogPile.Name.ToLower) Then
                                Sec.CPTindex = CurrentCPTindex
                            End If
                        Next Sec
                    Next newCPTlogPile
                End If
            End If
        End Sub

        ''' <summary>
        ''' For each section linked to a sounding that has log points, configures the section's
        ''' current last stage and appends further stages. Each stage gets a different combination
        ''' of IgnoreCPTsoilStrengths and CPT side and tip methods.
        ''' </summary>
        Public Shared Sub AddDesignSectionStagesForCPTmethods(ByRef DeepFNDproject As CountryLookup.ProjectModel)
            Dim AllAvailableSections() As SummaryTableBuilder.DesignSection = DeepFNDproject.DesignSections

            For Each Sec As SummaryTableBuilder.DesignSection In AllAvailableSections
                'insert automatic stages for CPT related design method
                If Sec.CPTindex >= BinaryResources.GetInt(1) Then
                    ' An index beyond the end of CptRecords, for example after a re-import
                    ' produced fewer soundings, is reset to -1 so the section is no longer treated
                    ' as linked.
                    If Sec.CPTindex > DeepFNDproject.CptRecords.Count - BinaryResources.GetInt(0) Then
                        Sec.CPTindex = -1
                    Else
                        Dim CPTref As CptAnalysis.CptSounding = DeepFNDproject.CptRecords(Sec.CPTindex)
                        ' GetUpperBound on the LogPoints array checks that it holds entries before
                        ' any stage is touched.
                        If CPTref.LogPoints IsNot Nothing AndAlso CPTref.LogPoints.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                            ' Each block configures the stage at Newstage and then calls AddStage
                            ' for the next index, so a stage's settings must be written before the
                            ' following AddStage call. The final block configures its stage
                            ' without adding another.
                            Dim Newstage As Integer = Sec.GetNumberOfStages
                            Sec.Stages(Newstage).GeneralInfo.IgnoreCPTsoilStrengths = CBool(BinaryResources.GetInt(0))
                            Sec.Stages(Newstage).Name = "Case 1: Fc & Ft"
                            Sec.AddStage(Sec.Stages, Newstage + BinaryResources.GetInt(0))

                            Newstage = Newstage + BinaryResources.GetInt(0)
                            Sec.Stages(Newstage).GeneralInfo.IgnoreCPTsoilStrengths = CBool(BinaryResources.GetInt(1))
                            ' The case label is prepended to the name the stage at that index
                            ' already carries.
                            Sec.Stages(Newstage).Name = "Case 2: no IgnoreCPTsoilStrengths " + Sec.Stages(Newstage).Name
                            Sec.AddStage(Sec.Stages, Newstage + BinaryResources.GetInt(0))

                            Newstage = Newstage + BinaryResources.GetInt(0)
                            Sec.Stages(Newstage).GeneralInfo.IgnoreCPTsoilStrengths = CBool(BinaryResources.GetInt(1))
                            Sec.Stages(Newstage).Name = "Case 3: qc & fs " + Sec.Stages(Newstage).Name
                            Sec.Stages(Newstage).GeneralInfo.CPT_fsSideMethod = BinaryResources.GetInt(16)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipMethod = BinaryResources.GetInt(16)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipSearchMethod = BinaryResources.GetInt(3)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipUseGeometricAverage = CBool(BinaryResources.GetInt(0))
                            Sec.AddStage(Sec.Stages, Newstage + BinaryResources.GetInt(0))

                            Newstage = Newstage + BinaryResources.GetInt(0)
                            Sec.Stages(Newstage).Name = "Case 4: qcAverage+/- & fsAverage " + Sec.Stages(Newstage).Name
                            Sec.Stages(Newstage).GeneralInfo.CPT_fsSideMethod = BinaryResources.GetInt(15)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipMethod = BinaryResources.GetInt(15)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipSearchMethod = BinaryResources.GetInt(3)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipUseGeometricAverage = CBool(BinaryResources.GetInt(0))
                            Sec.AddStage(Sec.Stages, Newstage + BinaryResources.GetInt(0))

                            Newstage = Newstage + BinaryResources.GetInt(0)
                            Sec.Stages(Newstage).Name = "Case 6: qcSelectJ+/- & fs based on J4 " + Sec.Stages(Newstage).Name
                            Sec.Stages(Newstage).GeneralInfo.CPT_fsSideMethod = BinaryResources.GetInt(2)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipMethod = BinaryResources.GetInt(2)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipSearchMethod = BinaryResources.GetInt(3)
                            Sec.Stages(Newstage).GeneralInfo.CPT_TipUseGeometricAverage = CBool(BinaryResources.GetInt(0))
                        End If
                    End If
                End If

            Next Sec
        End Sub
#End Region





#Region "Import Triaxial test data"
        ''' <summary>
        ''' SuProfiles is replaced with an empty list before parsing, so old profiles are discarded
        ''' even when there are no triaxial tests. Any exception from the parser leaves that empty
        ''' list in place.
        ''' </summary>
        Public Sub ImportTriaxialTests(ByRef DingoProject As ProjectData2, ByRef DeepFNDproject As CountryLookup.ProjectModel)
            DeepFNDproject.SuProfiles = New List(Of ProfileStore.Profile)

            ' Import triaxial test data if available
            If Not DingoProject.TriaxialTests Is Nothing AndAlso DingoProject.TriaxialTests.Count <> 0 Then

                Try
                    DeepFNDproject.SuProfiles = ParseTriaxialTestDataFromDingo(DingoProject.TriaxialTests, DingoProject)

                Catch ex As Exception 'do nothing if there are no values available of triaxial tests

                End Try
            End If
        End Sub

        ' Alternative function in case you want to import data from within Dingo project (not requiring this specific Excel structure)
        Public Function ParseTriaxialTestDataFromDingo(TriaxialTestsData As List(Of TriaxialTest), ByRef DingoProject As ProjectData2) As List(Of ProfileStore.Profile)
            ' The water level is read from ProjectInfo.Contractor, a text field, by implicit
            ' conversion to Double. Non-numeric text throws InvalidCastException, which
            ' ImportTriaxialTests catches.
            Dim ProjectWaterLevel As Double = BinaryResources.GetDouble(8)
            If Not DingoProject.ProjectInfo Is Nothing AndAlso Not DingoProject.ProjectInfo.Contractor Is Nothing _
                Then ProjectWaterLevel = DingoProject.ProjectInfo.Contractor

            Dim SuProfilesImportedFromTriaxialTests As New List(Of ProfileStore.Profile)
            ' Tests are grouped by LocationName, giving one Su profile per location; a group with
            ' a blank name is skipped.
            Dim BoreholeTriaxialTestSets As IEnumerable(Of IGrouping(Of String, TriaxialTest)) = _
                          TriaxialTestsData.GroupBy(Function(s) s.LocationName)

            For Each TriaxialBoreHole As IGrouping(Of String, TriaxialTest) In BoreholeTriaxialTestSets
                Dim BoreholeName As String = TriaxialBoreHole.Key

                If String.IsNullOrWhiteSpace(BoreholeName) = False Then
                    Dim BoreholeSuProfile As New ProfileStore.Profile(CBool(BinaryResources.GetInt(0)))
                    BoreholeSuProfile.Name = BoreholeName

                    Dim SortedDepthTriaxialTestArray As List(Of TriaxialTest) = _
                      TriaxialBoreHole.OrderBy(Function(s) s.Depth).ToList

                    ' translate depths to elevations
                    If SortedDepthTriaxialTestArray.Count > BinaryResources.GetInt(1) Then
                        ' When the smallest sorted depth is below the lookup threshold, every
                        ' depth becomes the largest depth minus itself. Depths -6, -4, -2 become
                        ' 4, 2, 0, leaving the list in descending order.
                        If SortedDepthTriaxialTestArray(BinaryResources.GetInt(1)).Depth < BinaryResources.GetDouble(8) Then
                            Dim TopDepth As Double = SortedDepthTriaxialTestArray(SortedDepthTriaxialTestArray.Count - BinaryResources.GetInt(0)).Depth
                            For Each triaxtest As TriaxialTest In SortedDepthTriaxialTestArray
                                triaxtest.Depth = TopDepth - triaxtest.Depth
                            Next triaxtest
                        End If
                    End If

                    For i = BinaryResources.GetInt(1) To SortedDepthTriaxialTestArray.Count - BinaryResources.GetInt(0)
                        Dim iPT As New ProfileStore.ProfilePoint
                        If Not SortedDepthTriaxialTestArray(i).MoistureContent Is Nothing Then
                            ' Only tests with a MoistureContent value become points, using it as
                            ' the Su value at elevation equal to water level minus depth; a water
                            ' level of 5 and depth 2 give elevation 3.
                            iPT.Elevation = ProjectWaterLevel - SortedDepthTriaxialTestArray(i).Depth
                            iPT.SuValue = SortedDepthTriaxialTestArray(i).MoistureContent
                            BoreholeSuProfile.Points.Add(iPT)
                        End If
                    Next

                    ' The profile is added even when no test produced a point, so empty profiles
                    ' can appear in the result.
                    SuProfilesImportedFromTriaxialTests.Add(BoreholeSuProfile)
                End If
            Next

            Return SuProfilesImportedFromTriaxialTests
        End Function


#Region "Enhanced CSV Parsing"

        ' GINT table structure
        Private Function ParseTable(parts As String(), marker As String) As BoringTable
            ' Turns the non-blank lines of one GINT table into a BoringTable. Fixed line positions
            ' supply the code, header and units rows, and every later line becomes a dictionary
            ' keyed by header name.
            Dim tbl As New BoringTable With {.Title = marker}
            Dim CollectedRows As New List(Of String)

            ' Filter out empty rows and Collect only non-empty lines
            For Each line As String In parts
                If Not String.IsNullOrWhiteSpace(line) Then
                    CollectedRows.Add(line)
                End If
            Next

            ' Tables with fewer non-blank lines than the lookup minimum return with only the Title
            ' set.
            If CollectedRows.Count < BinaryResources.GetInt(15) Then Return tbl

            ' Check Index rows based on table structure
            Dim CodeRow() As String = TryParseCSVLine(CollectedRows(BinaryResources.GetInt(0)))
            Dim HeaderRow() As String = TryParseCSVLine(CollectedRows(BinaryResources.GetInt(3)))
            Dim UnitsRow() As String = TryParseCSVLine(CollectedRows(BinaryResources.GetInt(2)))

            ' tbl.Headers receives the row read into CodeRow, and tbl.Codes the row read into
            ' HeaderRow. Data rows are keyed by HeaderRow, so the row keys are the names held in
            ' tbl.Codes.
            tbl.Headers = CodeRow
            tbl.Codes = HeaderRow
            tbl.Units = UnitsRow

            ' Extract data rows
            For i As Integer = BinaryResources.GetInt(15) To CollectedRows.Count - BinaryResources.GetInt(0)
                Try
                    Dim rowData() As String = TryParseCSVLine(CollectedRows(i))

                    ' Create dictionary row mapping header names to values
                    Dim row As New Dictionary(Of String, String)()
                    ' Only columns present in both the header row and the data row are read. Blank
                    ' header names are skipped, and a repeated header name keeps the value of its
                    ' last column because the indexer overwrites.
                    For j As Integer = BinaryResources.GetInt(1) To Math.Min(HeaderRow.Length, rowData.Length) - BinaryResources.GetInt(0)
                        If Not String.IsNullOrEmpty(HeaderRow(j)) Then
                            row(HeaderRow(j)) = If(j < rowData.Length, rowData(j), "")
                        End If
                    Next
                    ' A line that neither parser in TryParseCSVLine can read throws; the catch
                    ' drops that row and the rest of the table continues.
                    tbl.Rows.Add(row)
                Catch ex As Exception
                    ' Skip problematic row
                    i = i
                End Try
            Next
            Return tbl
        End Function

        ' Enhanced CSV line parser that can handle complex cases
        Private Function ParseCSVLine(line As String) As String()
            ' Reads one line with TextFieldParser using comma as delimiter, with field type and
            ' quote handling taken from BinaryResources values. An empty line yields an empty
            ' array instead of Nothing.
            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(line))
                parser.TextFieldType = CType(BinaryResources.GetInt(1), FileIO.FieldType)
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = CBool(BinaryResources.GetInt(0))

                If parser.EndOfData Then
                    Return New String() {}
                End If

                Return parser.ReadFields()
            End Using
        End Function

        ' Handles nested quotes in GINT data
        Private Function ParseComplexCSVLine(line As String) As String()
            ' Fallback parser that scans characters one at a time, comparing code points against
            ' BinaryResources values for the quote and delimiter characters and tracking whether
            ' the scan is inside quotes.
            Dim result As New List(Of String)
            Dim currentField As New StringBuilder()
            Dim inQuotes As Boolean = CBool(BinaryResources.GetInt(1))

            For i As Integer = BinaryResources.GetInt(1) To line.Length - BinaryResources.GetInt(0)
                Dim c As Char = line(i)

                ' A doubled quote character appends one copy and skips its partner; a single one
                ' only flips inQuotes and is not appended.
                If AscW(c) = BinaryResources.GetInt(79) Then
                    ' Check if it's a double quote (escaped quote)
                    If i < line.Length - BinaryResources.GetInt(0) AndAlso AscW(line(i + BinaryResources.GetInt(0))) = BinaryResources.GetInt(79) Then
                        currentField.Append(c)
                        ' In Visual Basic, assigning to the For variable changes the iteration, so
                        ' this advance plus the loop's own step moves past the second quote.
                        i += BinaryResources.GetInt(0)  ' Skip the next quote
                    Else
                        inQuotes = Not inQuotes
                    End If
                ElseIf AscW(c) = BinaryResources.GetInt(259) AndAlso Not inQuotes Then
                    result.Add(currentField.ToString())
                    currentField.Clear()
                Else
                    currentField.Append(c)
                End If
            Next

            ' Add the last field
            result.Add(currentField.ToString())

            ' Clean up quoted fields
            For i = BinaryResources.GetInt(1) To result.Count - BinaryResources.GetInt(0)
                Dim field = result(i)
                ' Fields that still begin and end with a literal quote, which escaped quotes can
                ' produce, are trimmed at both ends using the lookup offsets.
                If field.Length >= BinaryResources.GetInt(3) AndAlso field.StartsWith("""") AndAlso field.EndsWith("""") Then
                    result(i) = field.Substring(BinaryResources.GetInt(0), field.Length - BinaryResources.GetInt(3))
                End If
            Next

            Return result.ToArray()
        End Function

        ' Enhanced CSV line parser that can handle complex cases with proper space handling
        Private Function TryParseCSVLine(line As String) As String()
            ' Tries TextFieldParser first and falls back to ParseComplexCSVLine when it throws.
            ' Only if both fail does it log both messages and throw an exception carrying the line
            ' text, which ParseTable catches per row.
            Try
                ' First try standard parsing
                Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(line))
                    parser.TextFieldType = CType(BinaryResources.GetInt(1), FileIO.FieldType)
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = CBool(BinaryResources.GetInt(0))

                    If parser.EndOfData Then
                        Return New String() {}
                    End If

                    Return parser.ReadFields()
                End Using
            Catch ex As Exception
                ' Fall back to more forgiving parsing for problematic lines
                Try
                    Return ParseComplexCSVLine(line)
                Catch ex2 As Exception
                    Console.WriteLine("CSV parsing error: " & ex.Message)
                    Console.WriteLine("Advanced CSV parsing error: " & ex2.Message)
                    Throw New Exception("Advanced CSV parsing error in line: " & line, ex2)
                End Try

            End Try
        End Function

        ''' <summary>
        ''' Reads project metadata from a parsed table whose rows each pair a label with a value.
        ''' Unknown labels are ignored, and an empty or Nothing table yields an empty
        ''' ProjectDetails.
        ''' </summary>
        Private Function ExtractProjectInfo(tbl As BoringTable) As ProjectDetails
            Dim projectInfo As New ProjectDetails()

            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                Return projectInfo
            End If

            ' Extract ID if available
            If tbl.Headers.Length >= BinaryResources.GetInt(3) Then
                ' The project Id comes from tbl.Headers, the row ParseTable read into CodeRow.
                projectInfo.Id = tbl.Headers(BinaryResources.GetInt(0))
            End If

            ' Extract project info from cells
            For rowIndex As Integer = BinaryResources.GetInt(1) To tbl.Rows.Count - BinaryResources.GetInt(0)
                Dim cell = tbl.Rows(rowIndex)

                If cell.Count >= BinaryResources.GetInt(3) Then
                    ' Label and value are taken by position from the dictionary's values, so they
                    ' depend on the column order the row was built with.
                    Dim keys() = cell.Keys.ToArray()
                    Dim vals() = cell.Values.ToArray()

                    Dim fieldName As String = vals(BinaryResources.GetInt(1))
                    Dim fieldValue As String = ""
                    If cell.Count > BinaryResources.GetInt(0) Then fieldValue = vals(BinaryResources.GetInt(0))

                    ' Labels are matched exactly. N3 fills Contractor, which both the CPT and the
                    ' triaxial importers later parse as a number. The TextDecoder.Decode case has
                    ' an empty body, so a row with that label changes nothing.
                    Select Case fieldName
                        Case "Location"
                            projectInfo.Location = fieldValue
                        Case "N1"
                            projectInfo.Year = fieldValue
                        Case "Type"
                            projectInfo.Remarks = fieldValue
                        Case "N3"
                            projectInfo.Contractor = fieldValue
                        Case TextDecoder.Decode("", 63250)
                        Case "N4"
                            ' Only the first parsable N4 row sets Elevation. The regex takes the
                            ' first unsigned number, so "MN: 2.35 m" gives 2.35 and "-1.5" gives
                            ' 1.5.
                            If projectInfo.Elevation Is Nothing Then
                                ' Parse water level if not already set
                                Dim waterLevelMatch As Match = Regex.Match(fieldValue, "\d+(\.\d+)?")
                                Dim waterLevel As Double
                                If waterLevelMatch.Success AndAlso Double.TryParse(waterLevelMatch.Value, waterLevel) Then
                                    projectInfo.Elevation = waterLevel
                                End If
                            End If
                    End Select
                End If
            Next

            ' Set default name if not found
            If String.IsNullOrEmpty(projectInfo.Name) AndAlso tbl.Codes.Length >= BinaryResources.GetInt(3) Then
                ' Name is never set in the loop above, so whenever tbl.Codes is long enough the
                ' name is built from two of its entries.
                projectInfo.Name = tbl.Codes(BinaryResources.GetInt(1)) & ", (" & tbl.Codes(BinaryResources.GetInt(0))
            End If

            Return projectInfo
        End Function

#End Region
#End Region
    End Class


End Module
