''' <summary>
''' Builds soil parameter estimates from SPT records and laboratory test records, groups the
''' resulting data points per estimation set, then splits each group by soil into distribution sets.
''' AnalyzeBasedOnCriteriaAll walks every estimation set. AnalyzeBasedOnCriteria resets one set,
''' creates its parameter groups (RES) from the set's GeneralTypes codes, gathers the boring
''' indices, runs the Perform*Checks passes in a fixed order and finally builds DistributionSets.
''' Each pass finds its group in RES by TypeCode, loops over general types in its code range, then
''' borings, then surcharge categories, and appends points from a Generate* function that walks
''' samples and calls Estimate* correlations; these also write formula text into each point's MyXML.
''' Later passes read the points of earlier ones, so the call order matters.
''' </summary>
Module SoilCalculations
    Public ConversionEnabled As Boolean = True

    Partial Public Class CriteriaAnalyzer

        ''' <summary>
        ''' Runs the per-set analysis on every estimation set, then rebuilds the contour model from
        ''' one of them. All sets share the same sections, borings, SPT records, soils and tests.
        ''' Each set's RES and DistributionSets are cleared and rebuilt, not merged with earlier
        ''' results.
        ''' </summary>
        Public Sub AnalyzeBasedOnCriteriaAll(ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef sets As List(Of SoilSetRegistry.SoilEstimationSet), ByRef tests As TestDataHolder.ProjectTests, ByRef unitData As ProjectInfoHelper.ProjectInfo2)
            'first set the DSETs
            Try
                ' Any exception from SetDSETS is caught and ignored, so a graphing failure does
                ' not stop the analysis below.
                GraphDrawing.GraphRenderer.SetDSETS(sets)
            Catch ex As Exception
            End Try

            'then analyze
            For Each estimationSet As SoilSetRegistry.SoilEstimationSet In sets
                ' Each call clears and then refills this set's RES and DistributionSets.
                AnalyzeBasedOnCriteria(sections, borings, sptRecords, soils, estimationSet, tests, unitData)
            Next

            ' Clamps the stored step to the last set index. For example, StepCount 5 with three
            ' sets becomes 2, while a smaller StepCount is kept. The next line indexes sets with
            ' this value, so sets must hold at least one item.
            ContourState.Model.StepCount = Math.Min(ContourState.Model.StepCount, sets.Count - 1)
            ' The contour model is generated only after every set has been analyzed, so it sees
            ' the chosen set's freshly built results.
            ContourState.Model.GenerateFromSet(sets(ContourState.Model.StepCount), borings, unitData)

        End Sub
        ''' <summary>
        ''' Rebuilds the results of one estimation set from the shared data. The order of the
        ''' Perform* calls below is required. PerformDensityChecks reads the relative density group.
        ''' PerformKreeseChecks reads both the relative density group and the friction group.
        ''' PerformE50Checks reads the Su group. Each of these producer groups is filled before its
        ''' reader runs.
        ''' </summary>
        Public Sub AnalyzeBasedOnCriteria(ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef tests As TestDataHolder.ProjectTests, ByRef unitData As ProjectInfoHelper.ProjectInfo2)

            ' Clearing first means a set that exits early (no general types, or no usable borings)
            ' ends up empty instead of keeping stale results.
            estimationSet.RES.Clear()
            estimationSet.DistributionSets.Clear()

            ' An empty GeneralTypes list leaves the set cleared and skips group creation.
            If estimationSet.GeneralTypes.Count = 0 Then Exit Sub

            ' Creates one empty ParameterSet in RES per parameter family. Every Perform* pass
            ' below looks up its family here and appends points to it.
            SetResultGroups(estimationSet)

            'first get all applicable borings for this section analysis
            Dim num As New List(Of Integer)
            ' These are indices into borings for borings with SPT data that this set applies to,
            ' as chosen by the set from the sections.
            num = estimationSet.ReturnListOfApplicableBoringsForSPT(sections, borings)

            Dim num2 As New List(Of Integer)
            ' Borings that carry laboratory test records are appended, so test-only borings are
            ' also visited by the test-based branches of the friction and Su passes.
            num2 = tests.ReturnListOfApplicableBorings()
            num.AddRange(num2)

            ' A boring present in both lists would otherwise be processed twice and contribute
            ' every one of its points twice.
            GeometryHelpers.ListRemoveDuplicates(num)

            ' With no borings, RES keeps its empty groups and DistributionSets stays empty.
            If num.Count = 0 Then Exit Sub

            'i have a unique list of boring indices here

            PerformRelativeDensityChecks(num, sections, borings, sptRecords, estimationSet, soils)

            ' Runs after PerformRelativeDensityChecks because, when a relative density group
            ' exists, densities are derived from that group's points instead of from raw SPT.
            PerformDensityChecks(num, sections, borings, sptRecords, estimationSet, soils, unitData)

            ' Friction runs before PerformKreeseChecks, which converts these friction points.
            PerformFrictionChecks(num, sections, borings, sptRecords, estimationSet, soils, tests)

            ' Su runs before PerformE50Checks, which clones these Su points.
            PerformSuChecks(num, sections, borings, sptRecords, estimationSet, soils, tests)

            PerformEChecks(num, sections, borings, sptRecords, estimationSet, soils)

            ' e50 values are derived from the Su group only, so no boring or SPT data is passed.
            PerformE50Checks(num, sections, estimationSet, soils)

            ' Uses the friction and relative density groups filled above. The borings list is
            ' needed for the water elevation at each relative density point's boring.
            PerformKreeseChecks(num, sections, estimationSet, soils, borings)

            PerformOCRChecks(num, sections, borings, sptRecords, estimationSet, soils)

            PerformSoilBondChecks(num, sections, borings, sptRecords, estimationSet, soils)


            ' Distribution sets are built last, from the finished groups. sections must hold at
            ' least one item because its first entry supplies the project info.
            SetDistributionGroups(estimationSet, sections(0).ProjectInfo, soils)

        End Sub
        ''' <summary>
        ''' Turns the set's general type codes into one ParameterSet per parameter family. Each code
        ''' is tested against the ranges in order and the first matching branch wins, so a code
        ''' inside two ranges goes to the earlier one. Each family code is added once, in order of
        ''' first appearance. A code that matches no range creates nothing.
        ''' </summary>
        Public Sub SetResultGroups(ByRef estimationSet As SoilSetRegistry.SoilEstimationSet)
            ' Clearing here as well lets the method be called on its own without duplicating
            ' groups.
            estimationSet.RES.Clear()
            Dim RESindex As New List(Of Integer)
            For Each i As Integer In estimationSet.GeneralTypes
                ' The range limits come from BinaryResources. The family code pushed is the one
                ' the matching Perform* pass searches for; for example, this range adds family
                ' GetInt(3), which PerformDensityChecks fills.
                If i >= BinaryResources.GetInt(2255) And i <= BinaryResources.GetInt(3434) Then
                    If RESindex.Contains(BinaryResources.GetInt(3)) = False Then RESindex.Add(BinaryResources.GetInt(3))
                ElseIf i >= 0 And i <= BinaryResources.GetInt(848) Then
                    ' Codes from 0 up to GetInt(848) map to family 0, the friction group filled by
                    ' PerformFrictionChecks and read by PerformKreeseChecks.
                    If RESindex.Contains(0) = False Then RESindex.Add(0)
                ElseIf i >= BinaryResources.GetInt(1381) And i <= BinaryResources.GetInt(3332) Then
                    ' Family 1 is the Su group, filled by PerformSuChecks and used as the source
                    ' for e50 values.
                    If RESindex.Contains(1) = False Then RESindex.Add(1)
                ElseIf i >= BinaryResources.GetInt(3334) And i <= BinaryResources.GetInt(3824) Then
                    ' Family GetInt(20) is the bond resistance group that PerformSoilBondChecks
                    ' fills.
                    If RESindex.Contains(BinaryResources.GetInt(20)) = False Then RESindex.Add(BinaryResources.GetInt(20))
                ElseIf i >= BinaryResources.GetInt(3809) And i <= BinaryResources.GetInt(3820) Then
                    ' Family GetInt(15) is the elastic modulus group that PerformEChecks fills.
                    If RESindex.Contains(BinaryResources.GetInt(15)) = False Then RESindex.Add(BinaryResources.GetInt(15))
                ElseIf i >= BinaryResources.GetInt(2258) And i < BinaryResources.GetInt(3821) Then
                    ' Family GetInt(16) is the relative density group.
                    ' PerformRelativeDensityChecks fills it, and PerformDensityChecks and
                    ' PerformKreeseChecks read it.
                    If RESindex.Contains(BinaryResources.GetInt(16)) = False Then RESindex.Add(BinaryResources.GetInt(16))
                ElseIf i = BinaryResources.GetInt(3811) Then
                    ' This branch matches one exact code rather than a range, and selects the e50
                    ' family GetInt(17).
                    If RESindex.Contains(BinaryResources.GetInt(17)) = False Then RESindex.Add(BinaryResources.GetInt(17))
                ElseIf i >= BinaryResources.GetInt(3813) And i <= BinaryResources.GetInt(3814) Then
                    ' Family GetInt(18) is the group that PerformKreeseChecks fills from the
                    ' friction and relative density points.
                    If RESindex.Contains(BinaryResources.GetInt(18)) = False Then RESindex.Add(BinaryResources.GetInt(18))
                ElseIf i >= BinaryResources.GetInt(3812) And i <= BinaryResources.GetInt(3825) Then
                    ' Family GetInt(19) is the OCR group that PerformOCRChecks fills.
                    If RESindex.Contains(BinaryResources.GetInt(19)) = False Then RESindex.Add(BinaryResources.GetInt(19))
                End If
            Next

            ' The e50 family is dropped when no Su family exists, because PerformE50Checks derives
            ' e50 only from Su points. For example, a GeneralTypes list holding only the e50 code
            ' yields an empty RES.
            If RESindex.Contains(BinaryResources.GetInt(17)) And RESindex.Contains(1) = False Then RESindex.Remove(BinaryResources.GetInt(17))

            If RESindex.Count > 0 Then
                For groupIndex = 0 To RESindex.Count - 1
                    Dim g As New SoilSetRegistry.ParameterSet
                    g.TypeCode = RESindex(groupIndex)
                    ' The group's display name is its description followed by a colon, used as a
                    ' label.
                    g.Name = g.ReturnDescription() & ": "
                    estimationSet.RES.Add(g)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Splits every group in RES into one distribution set per soil. The group's TypeCode
        ''' selects a label prefix and the parameter type stored on each distribution set, and the
        ''' soil's name is appended to the prefix. Distribution sets with no points are dropped, so
        ''' a soil that no point falls in adds nothing.
        ''' </summary>
        Public Sub SetDistributionGroups(ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2))

            ' This is the highest soil index; the loop below covers soils 0 to this value. An
            ' empty soils list gives -1 and no iterations.
            Dim g2 As Integer = Soils.Count - 1
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                Dim y As String = ""
                Dim z As Integer = -1
                ' The case values are literal type codes matched against each group's TypeCode. z
                ' is the parameter type copied onto every distribution set of that group. For
                ' example, TypeCode 0 gives the prefix ConfigTextTwo and z 0, and TypeCode 1 gives
                ' the K SPT prefix and z 1.
                Select Case x.TypeCode
                    Case 0
                        y = GeometryHelpers.ConfigTextTwo & ": "
                        z = 0
                    Case 2
                        y = GeometryHelpers.ConfigTextNine & ": "
                        z = BinaryResources.GetInt(3)
                    Case 5
                        y = "SPT INDEX: "
                        z = BinaryResources.GetInt(16)
                    Case 4
                        y = "RELATIVE DENSITY SPT INDEX: "
                        z = BinaryResources.GetInt(15)
                    Case 1
                        y = "K SPT INDEX: "
                        z = 1
                    Case 6
                        y = GeometryHelpers.ConfigTextTwelve & ": "
                        z = BinaryResources.GetInt(17)
                    Case 7
                        y = "CRAMPON JAEUI SPT INDEX: "
                        z = BinaryResources.GetInt(18)
                    Case 8
                        y = "IDENTIFICATION INDEX: "
                        z = BinaryResources.GetInt(19)
                    Case 9
                        y = "BOND SPT INDEX: "
                        z = BinaryResources.GetInt(20)
                End Select

                ' A TypeCode that matches no case keeps z at -1 and the group is skipped, as is
                ' any group with no points.
                If x.Points.Count > 0 And z >= 0 Then
                    For SoilIndex = 0 To g2
                        ' The two -1 arguments and the set's ReferenceValue are passed unchanged
                        ' to the group's own distribution builder, which picks the points for this
                        ' soil index.
                        Dim respair As SoilSetRegistry.DistributionSet = x.ReturnStandardDistributionSets(SoilIndex, z, -1, -1, pinfo, estimationSet.ReferenceValue)
                        respair.SoilIndex = SoilIndex
                        respair.Name = y & Soils(SoilIndex).Name
                        respair.ParameterType = z
                        ' For example, with three soils and points only in soil 1, a single
                        ' distribution set is added, named the prefix plus that soil's name.
                        If respair.PointCount > 0 Then estimationSet.DistributionSets.Add(respair)
                    Next
                End If
            Next


        End Sub

        ''' <summary>
        ''' Collects the distinct parameter types found in the distribution sets of all given
        ''' estimation sets, so a caller can tell which families have results. Sets without
        ''' distribution sets add nothing, and an empty list of sets returns an empty list.
        ''' </summary>
        Public Shared Function ReturnListOfItemTypes(ByRef sets As List(Of SoilSetRegistry.SoilEstimationSet)) As List(Of Integer)

            'this returns a list of item types of this section analysis items
            'this i can use to decide if all item groups will be performed or not
            'useful when graphing for example.

            Dim num As New List(Of Integer)

            For Each s As SoilSetRegistry.SoilEstimationSet In sets

                For Each distribution As SoilSetRegistry.DistributionSet In s.DistributionSets
                    num.Add(distribution.ParameterType)
                Next

            Next

            ' Duplicates are removed so each parameter type appears once, even when many soils and
            ' sets share it.
            GeometryHelpers.ListRemoveDuplicates(num)
            Return num

        End Function
        ''' <summary>
        ''' Fills the density group (family GetInt(3)) by one of two routes, and only for general
        ''' types in the range from GetInt(2255) up to but not including GetInt(3434). If RES holds
        ''' no relative density group, densities are computed straight from each boring's SPT record
        ''' and the method returns. Otherwise, each relative density point is converted into a
        ''' density point and SPT records are not read.
        ''' </summary>
        Public Sub PerformDensityChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef unitData As ProjectInfoHelper.ProjectInfo2)

            ' Starts as a fresh set so the loops need no null check. If RES has no density group,
            ' points added to this set never reach RES.
            Dim per_GTyp As New SoilSetRegistry.ParameterSet
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = BinaryResources.GetInt(3) Then
                    per_GTyp = x
                    Exit For
                End If
            Next


            ' The relative density groups are those filled by PerformRelativeDensityChecks, which
            ' must therefore run before this pass.
            Dim perSPT As New List(Of SoilSetRegistry.ParameterSet)
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = BinaryResources.GetInt(16) Then perSPT.Add(x)
            Next

            If perSPT.Count = 0 Then
                For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                    If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(2255) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3434) Then
                        For Boringanalysisloop As Integer = 0 To num.Count - 1
                            Dim borenumber As Integer = num(Boringanalysisloop)

                            ' A negative index means the boring has no SPT record for this set,
                            ' and the boring is skipped.
                            Dim sptID As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)
                            If sptID >= 0 Then
                                ' With no surcharge categories there is one unfiltered pass.
                                ' Otherwise there is one pass per category, each keeping only
                                ' samples whose layer has that soil type index.
                                If estimationSet.TypeCodes.Count = 0 Then
                                    Dim resd As New List(Of SeriesTools.DataPoint)
                                    resd = GenerateDensitySPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, -1, -1)
                                    If resd.Count > 0 Then per_GTyp.Points.AddRange(resd)
                                Else
                                    For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                        Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)
                                        Dim restr As New List(Of SeriesTools.DataPoint)
                                        restr = GenerateDensitySPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, -1, surchargecat)
                                        If restr.Count > 0 Then per_GTyp.Points.AddRange(restr)

                                    Next
                                End If

                            End If


                        Next
                    End If
                Next
                ' Returns before the derived route, so the two routes never both add points in one
                ' call.
                Exit Sub
            End If


            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(2255) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3434) Then
                    For Each l As SoilSetRegistry.ParameterSet In perSPT
                        For Each x As SeriesTools.DataPoint In l.Points
                            Dim r As New SeriesTools.DataPoint
                            r = x.CloneBasic()
                            ' The clone becomes a density point. Item type and mode are replaced,
                            ' while position, category and boring index are kept from the relative
                            ' density point.
                            r.ItemType = BinaryResources.GetInt(3)
                            r.Mode = estimationSet.GeneralTypes(analysis)
                            Dim SPT As Double = x.VAL
                            ' Input type 0 holds the raw SPT count recorded by the relative
                            ' density pass. It is copied only when the returned input has a
                            ' non-negative type.
                            Dim ipar As SeriesTools.InputValue = x.ReturnInputValByType(0)
                            If ipar.Type >= 0 Then r.Inputs.Add(ipar)

                            ' The relative density value is divided by GetDouble(88), the factor
                            ' GenerateRelativeDensitySPT multiplies into its first-route results,
                            ' and is passed in the Dspt slot. The point's Category is passed as
                            ' the soil type selector.
                            Dim GT As Double = EstimateSoilGTfromSPT(x.Category, ipar.Amount, r.MyXML, SPT / BinaryResources.GetDouble(88), True, unitData.UnitSystem, unitData)

                            ' Estimates not above GetDouble(8) are discarded. Kept points record
                            ' the relative density as input type GetInt(2), next to the copied SPT
                            ' input.
                            If GT > BinaryResources.GetDouble(8) Then
                                Dim respar As New SeriesTools.InputValue
                                respar.Amount = x.VAL
                                respar.Type = BinaryResources.GetInt(2)
                                r.Inputs.Add(respar)
                                r.VAL = GT
                                per_GTyp.Points.Add(r)
                            End If
                        Next
                    Next

                End If
            Next

        End Sub
        ''' <summary>
        ''' Produces one density point per SPT sample whose elevation falls in a soil layer of the
        ''' boring. A sample's elevation is the Layers(1) elevation minus its depth; for example,
        ''' Layers(1).EL 100 and depth 3 give 97. Only the LayerIndex &lt; 0 path exists, so a
        ''' LayerIndex of 0 or more returns an empty list.
        ''' </summary>
        Public Function GenerateDensitySPT(ByRef record As SptAnalysis.BoringRecord, ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim ReturnList As New List(Of SeriesTools.DataPoint)
            ' Receives the Dspt output of EstimateSoilGTfromSPT through ByRef. It is declared once
            ' and shared across all samples.
            Dim dspt As Double

            If LayerIndex < 0 Then


                For SPTindex As Integer = 0 To record.Points.GetUpperBound(0)

                    Dim SPTel As Double = boring.Layers(1).EL - record.Points(SPTindex).Z
                    Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                    Dim ValidData As Boolean = True

                    ' Samples whose elevation maps to a layer index below 1 are skipped.
                    If soilLayerIndex1 >= 1 Then

                        If LayerIndex > 0 Then
                            If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                        End If

                        ' A category of 0 or less disables this filter. A positive category keeps
                        ' only samples in layers with that soil type index.
                        If surchargeloadcategory > 0 Then
                            If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                        End If


                        If ValidData Then
                            Dim density As New SeriesTools.DataPoint
                            ' The SoilType of the layer's soil, reached through its SoilTypeIndex,
                            ' selects the correlation branch. The formula text goes into this
                            ' point's MyXML.
                            Dim dens As Double = EstimateSoilGTfromSPT(soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType, record.Points(SPTindex).SPT, density.MyXML, dspt, True, pinfo.UnitSystem, pinfo)

                            If dens > BinaryResources.GetDouble(8) Then
                                density.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                                density.VAL = dens
                                density.OffsetX = boring.X
                                density.OffsetY = boring.Y
                                density.OffsetZ = SPTel
                                ' Thickness stores the sample depth, and OffsetZ stores its
                                ' elevation.
                                density.Thickness = record.Points(SPTindex).Z
                                density.ItemType = BinaryResources.GetInt(3)
                                density.Mode = BinaryResources.GetInt(2255)
                                density.BoringIndex = BoringIndex

                                Dim sptvaltype1 As SeriesTools.InputValue
                                sptvaltype1.Amount = record.Points(SPTindex).SPT
                                sptvaltype1.Type = 0
                                Dim gamvaltype1 As SeriesTools.InputValue
                                ' The Dspt output, scaled by GetDouble(88), is stored as input
                                ' type GetInt(2), alongside the raw SPT stored as input type 0.
                                gamvaltype1.Amount = dspt * BinaryResources.GetDouble(88)
                                gamvaltype1.Type = BinaryResources.GetInt(2)

                                density.Inputs.Add(sptvaltype1)
                                density.Inputs.Add(gamvaltype1)

                                ReturnList.Add(density)
                            End If

                        End If

                    End If

                Next


            End If


            Return ReturnList
        End Function
        ''' <summary>
        ''' Maps the soil type to the selector passed to EarthPressure.Soil_EST_GT_Nspt. Types 0, 3
        ''' and 4 pass 0, type 2 passes 1, and type 1 passes GetInt(3). For any other soil type the
        ''' default GetDouble(3) is returned without calling the correlation, so Dspt and MyXML are
        ''' not touched.
        ''' </summary>
        Public Function EstimateSoilGTfromSPT(ByRef Soiltype As Integer, ByRef SPT As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Dspt As Double, FromDensitychecks As Boolean, ByRef UnitSystem As Integer, ByRef UnitData As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ggt As Double = BinaryResources.GetDouble(3)
            Dim UnitS As Integer = UnitSystem

            Select Case Soiltype
                Case 0
                    ggt = EarthPressure.Soil_EST_GT_Nspt(SPT, 0, UnitS, Dspt, MyXML, FromDensitychecks, UnitData)
                Case 3, 4
                    ggt = EarthPressure.Soil_EST_GT_Nspt(SPT, 0, UnitS, Dspt, MyXML, FromDensitychecks, UnitData)
                Case 2
                    ggt = EarthPressure.Soil_EST_GT_Nspt(SPT, 1, UnitS, Dspt, MyXML, FromDensitychecks, UnitData)
                Case 1
                    ggt = EarthPressure.Soil_EST_GT_Nspt(SPT, BinaryResources.GetInt(3), UnitS, Dspt, MyXML, FromDensitychecks, UnitData)
            End Select

            Return ggt

        End Function
        ''' <summary>
        ''' Fills the friction group (family 0) for general types from 0 up to but not including
        ''' GetInt(848). The first test type the equation uses picks the data source. The default
        ''' code reads each boring's SPT record, and RangeCode reads the boring's primary laboratory
        ''' tests. Any other test type adds nothing. Surcharge categories work as in the other
        ''' passes: none means one unfiltered call, otherwise one filtered call per category.
        ''' </summary>
        Public Sub PerformFrictionChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef tests As TestDataHolder.ProjectTests)

            Dim res_fr As New SoilSetRegistry.ParameterSet
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = 0 Then
                    res_fr = x
                    Exit For
                End If
            Next


            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                If estimationSet.GeneralTypes(analysis) >= 0 And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(848) Then
                    ' Only the first entry of the equation's test type list is consulted.
                    Dim thetype As Integer = ReferenceData.EquationCatalog.EquationUsesTestType(estimationSet.GeneralTypes(analysis))(0)

                    If thetype = ReferenceData.EquationCatalog.DefaultTestCode Then


                        'check spt
                        For SPTsearch = 0 To num.Count - 1
                            Dim borenumber As Integer = num(SPTsearch)
                            ' A negative SPT index means this boring has no SPT record for the
                            ' set, and the boring is skipped.
                            Dim sptID As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)

                            If sptID >= 0 Then

                                If estimationSet.TypeCodes.Count = 0 Then

                                    Dim frictionPoints As New List(Of SeriesTools.DataPoint)
                                    ' The boring's design section index gives the groundwater
                                    ' elevation at the boring's X. That section is also passed on
                                    ' for pore pressure and the wall groundwater height.
                                    Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)
                                    Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                    ' False turns off the UseETCForFHWA_OCR_Ka adjustments. The
                                    ' two -1 values mean no layer filter and no surcharge filter.
                                    frictionPoints = GenerateFrictionSPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, -1)

                                    If frictionPoints.Count > 0 Then res_fr.Points.AddRange(frictionPoints)
                                Else
                                    For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                        Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                        Dim frictionPoints As New List(Of SeriesTools.DataPoint)
                                        Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)
                                        Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                        frictionPoints = GenerateFrictionSPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, surchargecat)
                                        If frictionPoints.Count > 0 Then res_fr.Points.AddRange(frictionPoints)

                                    Next

                                End If

                            End If
                        Next
                    ElseIf thetype = ReferenceData.EquationCatalog.RangeCode Then

                        For SPTsearch = 0 To num.Count - 1
                            Dim borenumber As Integer = num(SPTsearch)

                            Dim resultsets As New List(Of TestDataModule.TestRecord2)
                            ' The test records are filtered to this boring only, and the -1
                            ' arguments leave the other criteria open.
                            resultsets = TestDataModule.TestRecord2.ReturnListBasedOnCriteria(tests.PrimaryTests, -1, borenumber, -1)


                            If resultsets.Count > 0 Then

                                If estimationSet.TypeCodes.Count = 0 Then
                                    Dim frictionPoints As New List(Of SeriesTools.DataPoint)

                                    estimationSet.ReturnDSindex(borenumber, sections, True)

                                    ' Atterberg-based friction uses only clay layers; that check
                                    ' happens inside GenerateFrictionAtterbergLimits.
                                    frictionPoints = GenerateFrictionAtterbergLimits(resultsets, borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), False, -1, -1)

                                    If frictionPoints.Count > 0 Then res_fr.Points.AddRange(frictionPoints)

                                Else


                                    For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                        Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                        Dim frictionPoints As New List(Of SeriesTools.DataPoint)

                                        frictionPoints = GenerateFrictionAtterbergLimits(resultsets, borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), False, -1, surchargecat)

                                        If frictionPoints.Count > 0 Then res_fr.Points.AddRange(frictionPoints)

                                    Next

                                End If

                            End If

                        Next

                    End If
                End If
            Next


        End Sub

        ''' <summary>
        ''' Produces one friction angle point per SPT sample that lies in a soil layer. For each
        ''' sample it gets the pore pressure from the section and the vertical effective stress from
        ''' the boring's layers. It then gets the angle from EstimateFrictionAngleFromSPT using the
        ''' chosen equation. Points record as inputs, in this order: raw SPT, energy-corrected SPT,
        ''' an optional N60, and the effective stress.
        ''' </summary>
        Public Function GenerateFrictionSPT(ByRef record As SptAnalysis.BoringRecord, ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef Eqautionnumber As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim resfr As New List(Of SeriesTools.DataPoint)
            ' sptCorrected and n1n60 are ByRef outputs of EstimateFrictionAngleFromSPT,
            ' overwritten for every sample.
            Dim sptCorrected As Double
            Dim n1n60 As Double

            For SPTlooop As Integer = 0 To record.Points.GetUpperBound(0)
                ' A sample's elevation is measured down from the Layers(1) elevation by its depth
                ' Z, as in the other SPT generators.
                Dim SPTel As Double = boring.Layers(1).EL - record.Points(SPTlooop).Z
                Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then


                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If

                    ' A positive category keeps only samples in layers with that soil type index;
                    ' 0 or less keeps all samples.
                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If


                    If ValidData Then

                        Dim fr As New SeriesTools.DataPoint
                        Dim frcv1 As Double = BinaryResources.GetDouble(3)
                        ' The pore pressure at the sample, from the section's flow boundary, feeds
                        ' the effective stress on the next line.
                        Dim uz As Double = FlowBoundaryHelpers.Water_UatXYZ(0, ofboring, boring.X, SPTel, boring.Y, ofboring.ProjectInfo)
                        ' This is the effective vertical stress at the sample elevation, using
                        ' groundwater elevation WZ and the first wall's groundwater height. Every
                        ' correlation in EstimateFrictionAngleFromSPT needs it to be positive.
                        Dim svc As Double = SurfaceCalculations.SVE_BASE_BORING(SPTel, WZ, uz, boring, True, Soils, pinfo, ofboring.Walls(0).GroundWater.Height)
                        ' frcv1 starts at GetDouble(3) and is replaced only by the equations that
                        ' compute an N60.
                        Dim frcv As Double = EstimateFrictionAngleFromSPT(record.Points(SPTlooop).SPT, record.nEfficiency, record.Points(SPTlooop).Z, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex), svc, Eqautionnumber, UseETCForFHWA_OCR_Ka, ofboring.ProjectInfo, fr.MyXML, n1n60, sptCorrected, frcv1)

                        If frcv > BinaryResources.GetDouble(8) Then
                            fr.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                            fr.VAL = frcv
                            fr.OffsetX = boring.X
                            fr.OffsetY = boring.Y
                            fr.OffsetZ = SPTel
                            fr.Thickness = record.Points(SPTlooop).Z
                            fr.ItemType = 0
                            fr.Mode = Eqautionnumber
                            fr.BoringIndex = BoringIndex

                            Dim sptvaltype1 As SeriesTools.InputValue
                            sptvaltype1.Amount = record.Points(SPTlooop).SPT
                            sptvaltype1.Type = 0
                            Dim gamvaltype1 As SeriesTools.InputValue
                            Dim n60valtype1 As SeriesTools.InputValue
                            n60valtype1.Amount = sptCorrected
                            n60valtype1.Type = BinaryResources.GetInt(20)
                            gamvaltype1.Amount = svc
                            gamvaltype1.Type = BinaryResources.GetInt(16)
                            fr.Inputs.Add(sptvaltype1)
                            fr.Inputs.Add(n60valtype1)
                            ' The N60 input is recorded only when an equation produced a value
                            ' above GetDouble(8).
                            If frcv1 > BinaryResources.GetDouble(8) Then
                                Dim n60valtype2 As SeriesTools.InputValue
                                n60valtype2.Amount = frcv1
                                n60valtype2.Type = BinaryResources.GetInt(21)
                                fr.Inputs.Add(n60valtype2)
                            End If

                            fr.Inputs.Add(gamvaltype1)

                            resfr.Add(fr)
                        End If

                    End If

                End If

            Next

            Return resfr

        End Function

        ''' <summary>
        ''' Returns a friction angle for one sample, defaulting to the layer's own FrictionAngle
        ''' when no branch sets one. SPT is first raised to at least GetDouble(16), then
        ''' energy-corrected as SPT*Eff/GetDouble(98) into SPTc. Soil types 1 and GetInt(16) keep
        ''' the default. For other soils with positive effective stress, the equation number picks
        ''' the correlation. n1n60, SPTc and n1N60_Cb are ByRef outputs that the caller stores as
        ''' point inputs.
        ''' </summary>
        Public Function EstimateFrictionAngleFromSPT(ByRef SPT As Integer, ByRef Eff As Double, ByRef Depth As Double, ByRef sm As EarthPressure.SoilLayer2, ByRef svc As Double, ByRef Eqautionnumber As Integer, ByRef UseETCForFHWA_OCR_Ka As Boolean, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef frmyxml As FormulaFormatting.FractionBuilder, ByRef n1n60 As Double, ByRef SPTc As Double, ByRef n1N60_Cb As Double) As Double

            Dim ReturnVal As Double = sm.FrictionAngle

            Dim SPTc1 As Double = SPT
            ' This floor keeps zero or tiny blow counts out of the correlations; for example, an
            ' SPT of 0 is raised to GetDouble(16).
            SPTc1 = Math.Max(SPTc1, BinaryResources.GetDouble(16))
            n1n60 = SPTc1
            ' Reset to GetDouble(3), so equations without an N60 step report that default.
            n1N60_Cb = BinaryResources.GetDouble(3)
            ' For example, SPT 20 with Eff equal to GetDouble(98) gives SPTc 20, and a higher
            ' efficiency raises SPTc in proportion.
            SPTc = SPTc1 * Eff / BinaryResources.GetDouble(98)

            If Not sm.SoilType = 1 And Not sm.SoilType = BinaryResources.GetInt(16) Then

                ' The formula text for the clipped count is written before the stress check, so it
                ' appears even when the angle stays at the layer's value.
                frmyxml.Add_SimpleEqual("φ", TextDecoder.Decode("", 59535), Math.Round(SPTc1, BinaryResources.GetInt(2)), "N_spt" & Math.Round(Depth, BinaryResources.GetInt(2)) & pinfo.Panel)

                ' Every correlation below needs a positive effective stress. Otherwise the angle
                ' stays at the layer's value.
                If svc > BinaryResources.GetDouble(8) Then

                    Select Case Eqautionnumber
                        Case 1
                            Dim paRef As Double = BinaryResources.GetDouble(88)
                            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then paRef *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                            ' Equations 1 and 7 use the energy-corrected SPTc. Equations 2, 4, 5
                            ' and 9 use the clipped raw count SPTc1, and equations 3 and 8 pass
                            ' SPTc1 to Liao-Whitman.
                            ReturnVal = MODsoils.EstimateFrictionFromSPT(SPTc, svc, pinfo, UseETCForFHWA_OCR_Ka, frmyxml)
                        Case 2
                            ReturnVal = EarthPressure.EstimateFrictionFromSPT_Ftc(SPTc1, svc, pinfo, UseETCForFHWA_OCR_Ka, frmyxml)
                        Case 3
                            Dim n60 As Double

                            Dim EFFF As Double = BinaryResources.GetDouble(88)
                            ' Computes the Liao-Whitman N60 from the clipped count, the stress and
                            ' the efficiency, with GetDouble(88) as reference. The value is stored
                            ' in n1N60_Cb so the caller can record it.
                            n60 = EarthPressure.Soil_EST_N60_LiaoWhitman(SPTc1, svc, Eff, pinfo.UnitSystem, EFFF, frmyxml)

                            n1N60_Cb = n60
                            ReturnVal = EarthPressure.EstimateFrictionFromSPT_KullhawyChen_2007(n60, UseETCForFHWA_OCR_Ka, frmyxml)
                        Case 4
                            ReturnVal = EarthPressure.Soil_EST_FR_Sand_Nspt(SPTc1)
                            ' Soil type GetInt(3) scales the sand angle by GetDouble(251). The
                            ' flag applies GetDouble(242), the same factor
                            ' Estimate_KreeseFromFrictionAngle applies to input that is not in
                            ' radians.
                            If sm.SoilType = BinaryResources.GetInt(3) Then ReturnVal *= BinaryResources.GetDouble(251)
                            If UseETCForFHWA_OCR_Ka Then ReturnVal *= BinaryResources.GetDouble(242)

                        Case 9
                            ReturnVal = EarthPressure.Soil_EST_FR_Peck1974_Nspt(SPTc1)
                            If UseETCForFHWA_OCR_Ka Then ReturnVal *= BinaryResources.GetDouble(242)

                        Case 5

                            Dim RVal As Double = EarthPressure.Soil_EST_FR_Sand_Nspt(SPTc1)
                            If sm.SoilType = BinaryResources.GetInt(3) Then RVal *= BinaryResources.GetDouble(251)
                            If UseETCForFHWA_OCR_Ka Then RVal *= BinaryResources.GetDouble(242)

                            Dim EFFF As Double = BinaryResources.GetDouble(88)
                            Dim n60 As Double = EarthPressure.Soil_EST_N60_LiaoWhitman(SPTc1, svc, Eff, pinfo.UnitSystem, EFFF, frmyxml)

                            n1N60_Cb = n60
                            Dim Rval_n60 As Double = EarthPressure.EstimateFrictionFromSPT_KullhawyChen_2007(n60, UseETCForFHWA_OCR_Ka, frmyxml)

                            Dim weightF As Double = BinaryResources.GetDouble(22)
                            ' Blends the two estimates as the lower one plus weightF times their
                            ' gap. For example, 30 and 34 give 30 + 4*weightF, and a weightF of
                            ' 0.5 would give their mean, 32.
                            ReturnVal = Math.Min(Rval_n60, RVal) + weightF * Math.Abs(Rval_n60 - RVal)

                        Case 7
                            Dim EFFF As Double = BinaryResources.GetDouble(88)
                            ' For unit systems other than GetInt(3), sigmaref becomes the
                            ' SectionModulus ratio of MaterialTable(1) to the project's entry.
                            ' That ratio scales the reference EFFF passed to the correlation.
                            Dim sigmaref As Double = BinaryResources.GetDouble(9)
                            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                                sigmaref = UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                                EFFF *= sigmaref
                            End If
                            ReturnVal = EarthPressure.EstimateFrictionFromSPT_Kullhawy_Mayne_1990(SPTc, UseETCForFHWA_OCR_Ka, svc, frmyxml, EFFF)
                        Case 8
                            Dim EFFF As Double = BinaryResources.GetDouble(88)
                            Dim sigmaref As Double = BinaryResources.GetDouble(9)
                            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                                sigmaref = UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                                EFFF *= sigmaref
                            End If
                            ' Same reference scaling as equation 7. Here the N60 from Liao-Whitman
                            ' is computed with the scaled reference, then fed to the Sabatini
                            ' correlation and stored in n1N60_Cb.
                            Dim n60 As Double = EarthPressure.Soil_EST_N60_LiaoWhitman(SPTc1, svc, Eff, pinfo.UnitSystem, EFFF, frmyxml)

                            n1N60_Cb = n60
                            ReturnVal = EarthPressure.EstimateFrictionFromSPT_Sabatini_2002(n60, UseETCForFHWA_OCR_Ka, svc, frmyxml, EFFF)
                    End Select

                Else
                    If sm.SoilType = 1 Then

                        Select Case Eqautionnumber
                            Case BinaryResources.GetInt(17)
                                Dim EFFF As Double = BinaryResources.GetDouble(88)
                                Dim n60 As Double = EarthPressure.Soil_EST_N60_LiaoWhitman(SPTc1, svc, Eff, pinfo.UnitSystem, EFFF, frmyxml)

                                ReturnVal = EarthPressure.EstimateFrictionFromSPT_Clays_Perry_1977(n60, svc, pinfo, UseETCForFHWA_OCR_Ka, frmyxml)

                        End Select

                    End If

                End If

            End If

            Return ReturnVal


        End Function

        ''' <summary>
        ''' Produces friction points from laboratory test records, using each record's plasticity
        ''' value (type GetInt(18)). Only records in clay layers (SoilType 1) with a value above
        ''' GetDouble(8) are used. The angle comes from EstimateFRcvFromPIgeneral and is converted
        ''' with ToRadians when the flag is set.
        ''' </summary>
        Public Function GenerateFrictionAtterbergLimits(ByRef theinfo As List(Of TestDataModule.TestRecord2), ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef Eqnum As Integer, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim resfr As New List(Of SeriesTools.DataPoint)

            For SPTlooop As Integer = 0 To theinfo.Count - 1
                ' Test depth is measured down from the Layers(1) elevation, the same way as SPT
                ' depth.
                Dim SPTel As Double = boring.Layers(1).EL - theinfo(SPTlooop).Position.Depth
                Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then
                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If
                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If

                    Dim ATerg As Double = theinfo(SPTlooop).GetValByType(BinaryResources.GetInt(18))

                    ' The clay test clears ValidData independently of the layer and surcharge
                    ' filters, so any one of the three can reject the record.
                    If Not Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = 1 Then ValidData = False

                    If ValidData And (ATerg > BinaryResources.GetDouble(8)) Then

                        Dim fr As New SeriesTools.DataPoint
                        Dim frcv As Double = EstimateFRcvFromPIgeneral(Eqnum, ATerg)

                        ' A selector with no curve yields 0 from EstimateFRcvFromPI, which this
                        ' check drops.
                        If frcv > BinaryResources.GetDouble(8) Then

                            If UseETCForFHWA_OCR_Ka Then
                                frcv = GeometryHelpers.ToRadians(frcv)

                            End If

                            fr.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                            fr.VAL = frcv
                            fr.OffsetX = boring.X
                            fr.OffsetY = boring.Y
                            fr.OffsetZ = SPTel
                            ' Thickness stores the test depth. The plasticity value is recorded as
                            ' the point's only input.
                            fr.Thickness = theinfo(SPTlooop).Position.Depth
                            fr.ItemType = 0
                            fr.Mode = Eqnum
                            fr.BoringIndex = BoringIndex


                            Dim gamvaltype1 As SeriesTools.InputValue
                            gamvaltype1.Amount = ATerg
                            gamvaltype1.Type = BinaryResources.GetInt(18)

                            fr.Inputs.Add(gamvaltype1)

                            resfr.Add(fr)
                        End If


                    End If

                End If

            Next

            Return resfr

        End Function
        ''' <summary>
        ''' Selects the curve for EstimateFRcvFromPI from the equation's offset above GetInt(861).
        ''' Offset 0 passes selector 0, offset 1 passes 1, and offset 2 passes GetInt(3). Any other
        ''' offset returns the default GetDouble(3).
        ''' </summary>
        Public Function EstimateFRcvFromPIgeneral(ByRef Eqnum As Integer, ByRef PI As Double) As Double

            Dim ReturnVal As Double = BinaryResources.GetDouble(3)

            Select Case Eqnum - BinaryResources.GetInt(861)
                Case 0
                    ReturnVal = EstimateFRcvFromPI(PI, 0)
                Case 1
                    ReturnVal = EstimateFRcvFromPI(PI, 1)
                Case 2
                    ReturnVal = EstimateFRcvFromPI(PI, BinaryResources.GetInt(3))
            End Select

            Return ReturnVal

        End Function
        ''' <summary>
        ''' Evaluates a polynomial in PI of the form a*PI^p - b*PI + c. Selector 0 and selector 1
        ''' each have their own coefficients, and selector 2 uses GetDouble(17) times the sum of
        ''' both curves. A PI above GetDouble(88) returns GetDouble(3). A selector outside 0 to 2
        ''' leaves Avg at the Double default of 0, so the result is 0.
        ''' </summary>
        Public Function EstimateFRcvFromPI(ByRef PI As Double, ByRef Normallyconsolidated As Integer) As Double

            Dim ReturnVal As Double

            If PI > BinaryResources.GetDouble(88) Then

                ReturnVal = BinaryResources.GetDouble(3)

            Else
                Dim Avg As Double
                Select Case Normallyconsolidated
                    Case 0
                        Avg = BinaryResources.GetDouble(361) * PI ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(362) * PI + BinaryResources.GetDouble(363)
                    Case 1
                        Avg = BinaryResources.GetDouble(364) * PI ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(365) * PI + BinaryResources.GetDouble(366)

                    Case 2
                        Dim Firstvalue As Double
                        Firstvalue = BinaryResources.GetDouble(361) * PI ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(362) * PI + BinaryResources.GetDouble(363)
                        Dim Secondvalue As Double
                        Secondvalue = BinaryResources.GetDouble(364) * PI ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(365) * PI + BinaryResources.GetDouble(366)
                        Avg = BinaryResources.GetDouble(17) * (Firstvalue + Secondvalue)

                End Select
                ReturnVal = Avg
            End If

            Return ReturnVal

        End Function

        ''' <summary>
        ''' Fills the Su group (family 1) for general types from GetInt(1381) up to but not
        ''' including GetInt(3332). The equation's first test type picks the data. The default code
        ''' uses SPT records, SecondCode uses the boring's OCR profiles, and RangeCode uses
        ''' plasticity tests combined with OCR profiles. Other codes add nothing. Every source
        ''' handles surcharge categories the same way as the other passes.
        ''' </summary>
        Public Sub PerformSuChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef tests As TestDataHolder.ProjectTests)

            Dim res_su As New SoilSetRegistry.ParameterSet
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = 1 Then
                    res_su = x
                    Exit For
                End If
            Next

            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(1381) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3332) Then
                    Dim thetype As Integer = ReferenceData.EquationCatalog.EquationUsesTestType(estimationSet.GeneralTypes(analysis))(0)

                    If thetype = ReferenceData.EquationCatalog.DefaultTestCode Then

                        'check spt
                        For SPTsearch = 0 To num.Count - 1
                            Dim borenumber As Integer = num(SPTsearch)
                            Dim sptID As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)

                            If sptID >= 0 Then


                                If estimationSet.TypeCodes.Count = 0 Then
                                    Dim respar As New List(Of SeriesTools.DataPoint)
                                    ' The boring's design section gives the groundwater elevation
                                    ' and is passed on as ofboring.
                                    Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                    Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                    respar = GenerateSuSPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, -1)


                                    If respar.Count > 0 Then res_su.Points.AddRange(respar)
                                Else

                                    For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                        Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                        Dim respar As New List(Of SeriesTools.DataPoint)
                                        Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                        Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                        respar = GenerateSuSPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, surchargecat)


                                        If respar.Count > 0 Then res_su.Points.AddRange(respar)

                                    Next

                                End If

                            End If
                        Next
                    Else
                        Select Case thetype
                            Case ReferenceData.EquationCatalog.SecondCode

                                'for CU, from ocr
                                For OCRloop = 0 To num.Count - 1
                                    Dim borenumber As Integer = num(OCRloop)
                                    Dim resultsets As New List(Of TestDataModule.TestRecord2)
                                    ' OCR profiles are filtered to this boring, and a boring
                                    ' without any is skipped.
                                    resultsets = TestDataModule.TestRecord2.ReturnListBasedOnCriteria(tests.OCRprofiles, -1, borenumber, -1)

                                    If resultsets.Count > 0 Then

                                        If estimationSet.TypeCodes.Count = 0 Then
                                            Dim respar As New List(Of SeriesTools.DataPoint)
                                            Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                            Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                            respar = GenerateSuFromOCR(resultsets, borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, -1)
                                            If respar.Count > 0 Then res_su.Points.AddRange(respar)
                                        Else

                                            For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                                Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                                Dim respar As New List(Of SeriesTools.DataPoint)
                                                Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                                Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                                respar = GenerateSuFromOCR(resultsets, borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, surchargecat)

                                                If respar.Count > 0 Then res_su.Points.AddRange(respar)
                                            Next

                                        End If

                                    End If
                                Next

                            Case ReferenceData.EquationCatalog.RangeCode

                                'for cu, from pi and ocr

                                For OCRloop = 0 To num.Count - 1
                                    Dim borenumber As Integer = num(OCRloop)
                                    Dim resultsetpi As New List(Of TestDataModule.TestRecord2)
                                    resultsetpi = TestDataModule.TestRecord2.ReturnListBasedOnCriteria(tests.PrimaryTests, -1, borenumber, -1)
                                    Dim resultsetocr As New List(Of TestDataModule.TestRecord2)
                                    resultsetocr = TestDataModule.TestRecord2.ReturnListBasedOnCriteria(tests.OCRprofiles, -1, borenumber, -1)
                                    ' OCR profiles are ordered by depth, and same-depth entries of
                                    ' value type GetInt(25) are reduced. This way the depth lookup
                                    ' in GenerateSuFromPI_OCR sees one value per depth.
                                    resultsetocr = TestDataModule.TestRecord2.SortOnDepth(resultsetocr)
                                    resultsetocr = TestDataModule.TestRecord2.RemoveHigherDuplicatesOnSameDepth(resultsetocr, BinaryResources.GetInt(25))

                                    ' Only the plasticity list decides whether the call is made.
                                    ' An empty OCR list is allowed, because GenerateSuFromPI_OCR
                                    ' then keeps each layer's own OCR.
                                    If resultsetpi.Count > 0 Then


                                        If estimationSet.TypeCodes.Count = 0 Then
                                            Dim resc As New List(Of SeriesTools.DataPoint)
                                            Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                            Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                            resc = GenerateSuFromPI_OCR(resultsetpi, resultsetocr, borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, -1)

                                            If resc.Count > 0 Then res_su.Points.AddRange(resc)
                                        Else

                                            For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                                Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                                Dim resc As New List(Of SeriesTools.DataPoint)
                                                Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                                Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                                resc = GenerateSuFromPI_OCR(resultsetpi, resultsetocr, borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, surchargecat)

                                                If resc.Count > 0 Then res_su.Points.AddRange(resc)
                                            Next

                                        End If
                                    End If
                                Next
                        End Select
                    End If
                End If
            Next


        End Sub
        ''' <summary>
        ''' Produces undrained strength points from SPT samples in clay layers (SoilType 1) only.
        ''' Each kept point records the raw SPT as its only input, and values not above GetDouble(8)
        ''' are dropped.
        ''' </summary>
        Public Function GenerateSuSPT(ByRef Boring_pa As SptAnalysis.BoringRecord, ByRef Boring_ca As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef EQnum As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim resc As New List(Of SeriesTools.DataPoint)

            For SPTlooop As Integer = 0 To Boring_pa.Points.GetUpperBound(0)
                Dim SPTel As Double = Boring_ca.Layers(1).EL - Boring_pa.Points(SPTlooop).Z
                Dim soilLayerIndex1 As Integer = Boring_ca.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then

                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If
                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If

                    ' The clay check is applied on top of the layer and surcharge filters, so
                    ' non-clay samples never reach the correlation.
                    If Not Soils(Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = 1 Then ValidData = False



                    If ValidData Then

                        Dim suPoint As New SeriesTools.DataPoint
                        ' EstimateSuSPT receives the raw blow count, the record's efficiency and
                        ' the sample depth.
                        Dim cuv As Double = EstimateSuSPT(Boring_pa.Points(SPTlooop).SPT, Boring_pa.nEfficiency, Boring_pa.Points(SPTlooop).Z, Soils(Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex), EQnum, pinfo, suPoint.MyXML)
                        If cuv > BinaryResources.GetDouble(8) Then
                            suPoint.Category = Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex
                            suPoint.VAL = cuv
                            suPoint.OffsetX = Boring_ca.X
                            suPoint.OffsetY = Boring_ca.Y
                            suPoint.OffsetZ = SPTel
                            suPoint.Thickness = Boring_pa.Points(SPTlooop).Z
                            suPoint.ItemType = 0
                            suPoint.Mode = EQnum
                            suPoint.BoringIndex = BoringIndex
                            Dim sptvaltype1 As SeriesTools.InputValue
                            sptvaltype1.Amount = Boring_pa.Points(SPTlooop).SPT
                            sptvaltype1.Type = 0

                            suPoint.Inputs.Add(sptvaltype1)
                            resc.Add(suPoint)
                        End If

                    End If

                End If

            Next

            Return resc

        End Function
        ''' <summary>
        ''' Returns GetDouble(8) for soil that is not clay, and the caller's check for values above
        ''' GetDouble(8) then discards it. Equation GetInt(1381) uses Soil_EST_Su_Nspt_KSF. Equation
        ''' GetInt(3489) uses the extended version, with GetDouble(2909) as an extra argument. Both
        ''' results are divided by pinfo.Offset. Any other equation leaves su at its default of 0.
        ''' </summary>
        Public Function EstimateSuSPT(ByRef SPT As Integer, ByRef Eff As Double, ByRef dz As Double, ByRef sm As EarthPressure.SoilLayer2, ByRef eqnum As Integer, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim su As Double
            If Not sm.SoilType = 1 Then
                Return BinaryResources.GetDouble(8)
            End If

            Select Case eqnum
                Case BinaryResources.GetInt(1381)
                    myxml.Add_SimpleText("ASSUMES NORMALLY CONSOLIDATED CLAY")
                    su = EarthPressure.Soil_EST_Su_Nspt_KSF(SPT, pinfo.UnitSystem, myxml, pinfo) / pinfo.Offset
                Case BinaryResources.GetInt(3489)
                    su = EarthPressure.Soil_EST_Su_Nspt_KSF_Extended(SPT, pinfo, myxml, BinaryResources.GetDouble(2909)) / pinfo.Offset
                    ' This note is appended after the correlation runs, so it follows that
                    ' correlation's lines in the formula output.
                    myxml.Add_SimpleText("SPT CLIPPED AT N=50")
            End Select

            Return su

        End Function
        ''' <summary>
        ''' Produces Su points from OCR profile records located in clay layers. Records whose OCR
        ''' value (type GetInt(25)) is below GetDouble(9) are skipped. For the rest, the method
        ''' computes the effective stress at the record's elevation and calls EstimateSuFromOCR_PI.
        ''' The OCR goes in the PIsv slot and GetDouble(3) goes in the OCR slot.
        ''' </summary>
        Public Function GenerateSuFromOCR(ByRef theinfo As List(Of TestDataModule.TestRecord2), ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef EQnum As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim resc As New List(Of SeriesTools.DataPoint)

            For Each ks As TestDataModule.TestRecord2 In theinfo

                Dim SPTel As Double = boring.Layers(1).EL - ks.Position.Depth
                Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then

                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If
                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If

                    If Not Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = 1 Then ValidData = False

                    ' The OCR is read from the record before the validity test, and both
                    ' conditions must hold for a point to be built.
                    Dim gamv As Double = ks.GetValByType(BinaryResources.GetInt(25))

                    If ValidData And gamv >= BinaryResources.GetDouble(9) Then


                        Dim suPoint As New SeriesTools.DataPoint
                        Dim uz As Double = FlowBoundaryHelpers.Water_UatXYZ(0, ofboring, boring.X, WZ, SPTel, ofboring.ProjectInfo)
                        Dim svc As Double = SurfaceCalculations.SVE_BASE_BORING(SPTel, WZ, uz, boring, True, Soils, pinfo, ofboring.Walls(0).GroundWater.Height)
                        ' KnownSoilType, not SoilType, is passed on; it selects the coefficient
                        ' pair in the Ladd branch.
                        Dim cuv As Double = EstimateSuFromOCR_PI(EQnum, svc, gamv, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).KnownSoilType, pinfo, BinaryResources.GetDouble(3), suPoint.MyXML)
                        If cuv > BinaryResources.GetDouble(8) Then
                            suPoint.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                            suPoint.VAL = cuv
                            suPoint.OffsetX = boring.X
                            suPoint.OffsetY = boring.Y
                            suPoint.OffsetZ = SPTel
                            suPoint.Thickness = ks.Position.Depth
                            suPoint.ItemType = 0
                            suPoint.Mode = EQnum
                            suPoint.BoringIndex = BoringIndex

                            ' The OCR value is kept as input type GetInt(25), the same type it was
                            ' read with.
                            Dim gamvaltype1 As SeriesTools.InputValue
                            gamvaltype1.Amount = gamv
                            gamvaltype1.Type = BinaryResources.GetInt(25)
                            suPoint.Inputs.Add(gamvaltype1)

                            resc.Add(suPoint)
                        End If


                    End If
                End If

            Next

            Return resc

        End Function

        ''' <summary>
        ''' Produces Su points from plasticity test records in clay layers, pairing each record with
        ''' an OCR. The OCR starts as the layer's own OCR and is replaced by the profile value at
        ''' the same depth when that value is at least GetDouble(9). Records need a plasticity value
        ''' of at least GetDouble(9). Both plasticity and OCR are stored as inputs.
        ''' </summary>
        Public Function GenerateSuFromPI_OCR(ByRef theinfopi As List(Of TestDataModule.TestRecord2), ByRef theinfoOCR As List(Of TestDataModule.TestRecord2), ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef EQnum As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim resc As New List(Of SeriesTools.DataPoint)

            For Each ks As TestDataModule.TestRecord2 In theinfopi

                Dim SPTel As Double = boring.Layers(1).EL - ks.Position.Depth
                Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then

                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If
                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If

                    If Not Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = 1 Then ValidData = False

                    Dim ATerg As Double = ks.GetValByType(BinaryResources.GetInt(18))


                    Dim ocr As Double = boring.Layers(soilLayerIndex1).OCR
                    ' ReturnValAtDepth reads theinfoOCR, which the caller has sorted and reduced
                    ' to one value per depth.
                    Dim tg As Double = TestDataModule.TestRecord2.ReturnValAtDepth(theinfoOCR, BinaryResources.GetInt(25), ks.Position.Depth)

                    ' For example, a layer OCR of 1.5 and a profile value of 3 at the record's
                    ' depth give ocr 3. A profile value below GetDouble(9) keeps 1.5.
                    If tg >= BinaryResources.GetDouble(9) Then ocr = tg

                    If ValidData And ATerg >= BinaryResources.GetDouble(9) Then

                        Dim suPoint As New SeriesTools.DataPoint
                        Dim cuv As Double

                        Dim Uz As Double = FlowBoundaryHelpers.Water_UatXYZ(0, ofboring, boring.X, boring.Y, SPTel, ofboring.ProjectInfo)
                        Dim svc As Double = SurfaceCalculations.SVE_BASE_BORING(SPTel, WZ, Uz, boring, True, Soils, pinfo, ofboring.Walls(0).GroundWater.Height)

                        ' In this call the OCR goes in the PIsv slot and the plasticity value goes
                        ' in the OCR slot.
                        cuv = EstimateSuFromOCR_PI(EQnum, svc, ocr, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).KnownSoilType, pinfo, ATerg, suPoint.MyXML)

                        If cuv > BinaryResources.GetDouble(8) Then
                            suPoint.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                            suPoint.VAL = cuv
                            suPoint.OffsetX = boring.X
                            suPoint.OffsetY = boring.Y
                            suPoint.OffsetZ = SPTel
                            suPoint.Thickness = ks.Position.Depth
                            suPoint.ItemType = 0
                            suPoint.Mode = EQnum
                            suPoint.BoringIndex = BoringIndex

                            Dim gamvaltype1 As SeriesTools.InputValue
                            gamvaltype1.Amount = ATerg
                            gamvaltype1.Type = BinaryResources.GetInt(18)
                            suPoint.Inputs.Add(gamvaltype1)
                            Dim gamvaltype2 As SeriesTools.InputValue
                            ' The OCR stored is the one actually used, whether it came from the
                            ' layer or from the profile.
                            gamvaltype2.Amount = ocr
                            gamvaltype2.Type = BinaryResources.GetInt(25)
                            suPoint.Inputs.Add(gamvaltype2)

                            resc.Add(suPoint)
                        End If

                    End If
                End If

            Next

            Return resc

        End Function


        ''' <summary>
        ''' Dispatches on the equation number. GetInt(3361) calls EstimateSu_OCR_sv_Ladd_1977 with
        ''' dz as the stress and PIsv as its OCR argument. GetInt(3363) calls
        ''' Estimate_Su_PI_OCR_Koutsoftas_Ladd_1985 with PIsv first, dz as the stress and OCR third.
        ''' A result above GetDouble(8) is scaled by GetDouble(9)/pinfo.Offset. The default
        ''' GetDouble(3) for an unmatched equation goes through the same test.
        ''' </summary>
        Public Function EstimateSuFromOCR_PI(ByRef EQnum As Integer, ByRef dz As Double, ByRef PIsv As Double, ByRef soiltype As Integer, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef OCR As Double, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim su As Double = BinaryResources.GetDouble(3)

            Select Case EQnum
                Case BinaryResources.GetInt(3361)
                    su = EstimateSu_OCR_sv_Ladd_1977(dz, PIsv, soiltype)

                Case BinaryResources.GetInt(3363)
                    su = Estimate_Su_PI_OCR_Koutsoftas_Ladd_1985(PIsv, dz, OCR, myxml, pinfo)

            End Select

            If su > BinaryResources.GetDouble(8) Then
                su *= BinaryResources.GetDouble(9) / pinfo.Offset
            End If

            Return su

        End Function
        ''' <summary>
        ''' Computes A*svc*OCR^m, with A and m chosen by the known soil class. Classes other than 1,
        ''' 2, 3, 4 and 6 keep the default pair. Su is proportional to svc, so doubling svc doubles
        ''' Su. OCR enters through the power m, so an OCR of 1 gives A*svc.
        ''' </summary>
        Public Function EstimateSu_OCR_sv_Ladd_1977(ByRef svc As Double, ByRef OCR As Double, ByRef KnwonSoilClass As Integer) As Double

            Dim A As Double = BinaryResources.GetDouble(618)
            Dim m As Double = BinaryResources.GetDouble(155)
            Select Case KnwonSoilClass

                Case 2
                    A = BinaryResources.GetDouble(488)
                    m = BinaryResources.GetDouble(155)

                Case 3
                    A = BinaryResources.GetDouble(474)
                    m = BinaryResources.GetDouble(2910)

                Case 4
                    A = BinaryResources.GetDouble(2911)
                    m = BinaryResources.GetDouble(2912)
                Case 1

                    A = BinaryResources.GetDouble(82)
                    m = BinaryResources.GetDouble(155)
                Case 6

                    A = BinaryResources.GetDouble(460)
                    m = BinaryResources.GetDouble(2913)

            End Select

            Return A * svc * OCR ^ m

        End Function

        ''' <summary>
        ''' Computes (a + b*ocr) * pi^p * svc and writes the formula text. Any exception gives
        ''' GetDouble(8), and the result is floored at GetDouble(8). Callers that keep only values
        ''' above that floor therefore drop failed or non-positive results.
        ''' </summary>
        Public Function Estimate_Su_PI_OCR_Koutsoftas_Ladd_1985(ByRef pi As Double, ByRef svc As Double, ByRef ocr As Double, ByRef myxml As FormulaFormatting.FractionBuilder, ByRef pif As ProjectInfoHelper.ProjectInfo2) As Double
            Dim su As Double
            Try
                su = (BinaryResources.GetDouble(970) + BinaryResources.GetDouble(2914) * ocr) * pi ^ BinaryResources.GetDouble(155) * svc
                myxml.Add_ThreeParameterMerge("Su", TextDecoder.Decode("", 61320), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62761), "", "", "", TextDecoder.Decode("", 62529), "", "", "", TextDecoder.Decode("", 59914), "", TextDecoder.Decode("", 58448), "", Math.Round(su, pif.Style + BinaryResources.GetInt(3)), pif.Grade & TextDecoder.Decode("", 62032))
            Catch ex As Exception
                su = BinaryResources.GetDouble(8)
            End Try
            Return Math.Max(su, BinaryResources.GetDouble(8))
        End Function
        ''' <summary>
        ''' Fills the elastic modulus group (family GetInt(15)) for general types from GetInt(3809)
        ''' up to but not including GetInt(3820). Only SPT records are used, so an equation whose
        ''' first test type is not the default code adds nothing.
        ''' </summary>
        Public Sub PerformEChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2))

            Dim results_e As New SoilSetRegistry.ParameterSet
            For Each g As SoilSetRegistry.ParameterSet In estimationSet.RES
                If g.TypeCode = BinaryResources.GetInt(15) Then
                    results_e = g
                    Exit For
                End If
            Next

            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(3809) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3820) Then

                    Dim thetype As Integer = ReferenceData.EquationCatalog.EquationUsesTestType(estimationSet.GeneralTypes(analysis))(0)

                    If thetype = ReferenceData.EquationCatalog.DefaultTestCode Then


                        For SPTloop = 0 To num.Count - 1
                            Dim borenumber As Integer = num(SPTloop)
                            ' Borings for which the set finds no SPT record return a negative
                            ' index and are skipped.
                            Dim sptID As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)
                            If sptID >= 0 Then


                                If estimationSet.TypeCodes.Count = 0 Then
                                    Dim respe As New List(Of SeriesTools.DataPoint)
                                    Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                    Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                    respe = GenerateE_SPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, -1)


                                    If respe.Count > 0 Then results_e.Points.AddRange(respe)
                                Else

                                    For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                        Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                        Dim respe As New List(Of SeriesTools.DataPoint)
                                        Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                        Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                        respe = GenerateE_SPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, surchargecat)


                                        If respe.Count > 0 Then results_e.Points.AddRange(respe)
                                    Next


                                End If
                            End If
                        Next

                    End If

                End If
            Next

        End Sub

        ''' <summary>
        ''' Produces elastic modulus points from SPT samples in soil layers, using the correlation
        ''' chosen by EstimateESPT. The frcv variable receives the N1_60 value computed by the
        ''' AASHTO equation. It is stored as input type GetInt(21) when it is at least GetDouble(8).
        ''' </summary>
        Public Function GenerateE_SPT(ByRef Boring_pa As SptAnalysis.BoringRecord, ByRef Boring_ca As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef EQnum As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim ReturnList As New List(Of SeriesTools.DataPoint)

            For SPTlooop As Integer = 0 To Boring_pa.Points.GetUpperBound(0)
                Dim SPTel As Double = Boring_ca.Layers(1).EL - Boring_pa.Points(SPTlooop).Z
                Dim soilLayerIndex1 As Integer = Boring_ca.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then

                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If
                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If

                    If ValidData Then

                        Dim ePoint As New SeriesTools.DataPoint
                        Dim EU As Double

                        ' Starts at GetDouble(3) and is changed only by EstimateESPT's AASHTO
                        ' branch, through ByRef.
                        Dim frcv As Double = BinaryResources.GetDouble(3)
                        Dim uz As Double = FlowBoundaryHelpers.Water_UatXYZ(0, ofboring, Boring_ca.X, WZ, Boring_ca.Y, ofboring.ProjectInfo)
                        Dim svc As Double = SurfaceCalculations.SVE_BASE_BORING(SPTel, WZ, uz, Boring_ca, True, Soils, pinfo, ofboring.Walls(0).GroundWater.Height)

                        ' EstimateESPT receives the raw blow count; only its AASHTO branch reads
                        ' svc and Eff.
                        EU = EstimateESPT(Boring_pa.Points(SPTlooop).SPT, Boring_pa.nEfficiency, Boring_pa.Points(SPTlooop).Z, Soils(Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex), EQnum, pinfo, ePoint.MyXML, svc, frcv)

                        If EU > BinaryResources.GetDouble(8) Then
                            ePoint.Category = Boring_ca.Layers(soilLayerIndex1).SoilTypeIndex
                            ePoint.VAL = EU
                            ePoint.OffsetX = Boring_ca.X
                            ePoint.OffsetY = Boring_ca.Y
                            ePoint.OffsetZ = SPTel
                            ePoint.Thickness = Boring_pa.Points(SPTlooop).Z
                            ePoint.ItemType = BinaryResources.GetInt(15)
                            ePoint.Mode = EQnum
                            ePoint.BoringIndex = BoringIndex

                            Dim sptvaltype1 As SeriesTools.InputValue
                            sptvaltype1.Amount = Boring_pa.Points(SPTlooop).SPT
                            sptvaltype1.Type = 0

                            ePoint.Inputs.Add(sptvaltype1)
                            If frcv >= BinaryResources.GetDouble(8) Then
                                Dim gamvaltype1 As SeriesTools.InputValue
                                gamvaltype1.Amount = frcv
                                gamvaltype1.Type = BinaryResources.GetInt(21)
                                ePoint.Inputs.Add(gamvaltype1)
                            End If

                            ReturnList.Add(ePoint)
                        End If

                    End If
                End If

            Next

            Return ReturnList

        End Function


        ''' <summary>
        ''' Selects the modulus correlation from the equation's offset above GetInt(3809), with each
        ''' correlation limited to certain soil types. An offset or soil type that no branch accepts
        ''' returns the default GetDouble(3). Offset 0 uses the per-soil DEEPEX mapping, 1 and 2 use
        ''' Randolph with GetDouble(103) for soil type 0, and 3 and 4 use the two Bowles sand-gravel
        ''' forms. Offset 5 uses Bowles silty sand for type GetInt(3), and offset 6 uses AASHTO
        ''' after computing N1_60 into frcv.
        ''' </summary>
        Public Function EstimateESPT(ByRef SPT As Integer, ByRef Eff As Double, ByRef dz As Double, ByRef sm As EarthPressure.SoilLayer2, ByRef eqnum As Integer, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder, ByRef svc As Double, ByRef frcv As Double) As Double

            Dim EU As Double = BinaryResources.GetDouble(3)
            Select Case eqnum - BinaryResources.GetInt(3809)
                Case 0
                    myxml.Add_SimpleText(TextDecoder.Decode("", 60815))
                    EU = SetElasticityFromSPT_DEEPEX(sm.SoilType, SPT, pinfo, myxml)
                Case 3
                    If sm.SoilType = 0 Or sm.SoilType = BinaryResources.GetInt(2) Or sm.SoilType = BinaryResources.GetInt(15) Then
                        EU = Soil_EST_E_BowlesSandGravel1(SPT, pinfo, myxml)
                    End If
                Case 4
                    If sm.SoilType = 0 Or sm.SoilType = BinaryResources.GetInt(2) Or sm.SoilType = BinaryResources.GetInt(15) Then
                        EU = Soil_EST_E_BowlesSandGravel2(SPT, pinfo, myxml)
                    End If
                Case 1
                    If sm.SoilType = 0 Then
                        EU = Soil_EST_E_RandolphNSPT(SPT, BinaryResources.GetDouble(103), pinfo, myxml)
                    End If
                Case 2

                    If sm.SoilType = 0 Then EU = Soil_EST_E_RandolphNSPT(SPT, BinaryResources.GetDouble(103), pinfo, myxml)

                Case 5
                    If sm.SoilType = BinaryResources.GetInt(3) Then
                        EU = Soil_EST_E_BowlesSiltySand(SPT, pinfo, myxml)
                    End If
                Case 6
                    ' frcv is a ByRef parameter, so the N1_60 value computed here reaches
                    ' GenerateE_SPT, which stores it as an input.
                    frcv = N1_60_AASHTO(SPT, svc, pinfo, Eff, myxml)
                    EU = SetElasticityFromSPT_AASHTO_LRFD8(sm.SoilType, frcv, pinfo, myxml, sm.SandCharacter)
            End Select

            Return EU

        End Function
        ''' <summary>
        ''' Returns a modulus per soil type. Type 0 takes the smaller of the Randolph and
        ''' D'Apollonia estimates; for example, 40 and 35 give 35. Types 2, 3 and 4 use the Bowles
        ''' forms, and type 1 uses Randolph with GetDouble(22). Type 5 and any other type return the
        ''' Double default of 0.
        ''' </summary>
        Public Function SetElasticityFromSPT_DEEPEX(ByRef soilT As Integer, ByRef SPT As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef frmyXML As FormulaFormatting.FractionBuilder) As Double

            Dim sptc1 As Double = SPT
            Dim ReturnVal As Double
            Select Case soilT
                Case 0
                    frmyXML.Add_SimpleText(TextDecoder.Decode("", 58466))
                    Dim evs As Double = Soil_EST_E_RandolphNSPT(sptc1, BinaryResources.GetDouble(103), pinfo, frmyXML)
                    Dim evs1 As Double = Soil_EST_E_DApollonia1970(sptc1, pinfo, frmyXML)
                    ReturnVal = Math.Min(evs, evs1)
                    frmyXML.Add_TwoParameterMinComma("f'c", "", "f'c", "r10", "f'c", TextDecoder.Decode("", 63043), Math.Round(ReturnVal, pinfo.Style), TextDecoder.Decode("", 62817))

                Case 3
                    frmyXML.Add_SimpleText("REF: BOWLES 1979")
                    ReturnVal = Soil_EST_E_BowlesSandGravel2(sptc1, pinfo, frmyXML)
                Case 2
                    frmyXML.Add_SimpleText("REF: BOWLES 1979")
                    ReturnVal = Soil_EST_E_BowlesSiltySand(sptc1, pinfo, frmyXML)
                Case 4
                    frmyXML.Add_SimpleText("REF: BOWLES")
                    ReturnVal = Soil_EST_E_BowlesSandGravel1(sptc1, pinfo, frmyXML)
                Case 1
                    frmyXML.Add_SimpleText("REF: BOWLES 1979")
                    Dim EF As Double = BinaryResources.GetDouble(22)
                    ReturnVal = Soil_EST_E_RandolphNSPT(sptc1, EF, pinfo, frmyXML)
                Case 5
            End Select

            Return ReturnVal
        End Function
        ''' <summary>
        ''' Uses the same soil type mapping and correlations as SetElasticityFromSPT_DEEPEX. Only
        ''' the formula text written for soil type 0 differs.
        ''' </summary>
        Public Function SetElasticityFromSPT_Equation(ByRef soilT As Integer, ByRef SPT As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef frmyXML As FormulaFormatting.FractionBuilder) As Double

            Dim sptc1 As Double = SPT
            Dim ReturnVal As Double
            Select Case soilT
                Case 0
                    frmyXML.Add_SimpleText(TextDecoder.Decode("", 58270))
                    Dim evs As Double = Soil_EST_E_RandolphNSPT(sptc1, BinaryResources.GetDouble(103), pinfo, frmyXML)
                    Dim evs1 As Double = Soil_EST_E_DApollonia1970(sptc1, pinfo, frmyXML)
                    ReturnVal = Math.Min(evs, evs1)
                    frmyXML.Add_TwoParameterMinComma(TextDecoder.Decode("", 60928), "", TextDecoder.Decode("", 60928), "4730000", TextDecoder.Decode("", 60928), TextDecoder.Decode("", 59873), Math.Round(ReturnVal, pinfo.Style), TextDecoder.Decode("", 59899))

                Case 3
                    frmyXML.Add_SimpleText("REF: BOWLES 1979")
                    ReturnVal = Soil_EST_E_BowlesSandGravel2(sptc1, pinfo, frmyXML)
                Case 2
                    frmyXML.Add_SimpleText("REF: BOWLES 1979")
                    ReturnVal = Soil_EST_E_BowlesSiltySand(sptc1, pinfo, frmyXML)
                Case 4
                    frmyXML.Add_SimpleText("REF: BOWLES")
                    ReturnVal = Soil_EST_E_BowlesSandGravel1(sptc1, pinfo, frmyXML)
                Case 1
                    frmyXML.Add_SimpleText("REF: BOWLES 1979")
                    Dim EF As Double = BinaryResources.GetDouble(22)
                    ReturnVal = Soil_EST_E_RandolphNSPT(sptc1, EF, pinfo, frmyXML)
                Case 5
            End Select

            Return ReturnVal
        End Function

        ''' <summary>
        ''' Chooses the AASHTO modulus correlation by soil type. For type 0 it also uses the sand
        ''' character: 0 or 1 selects fine sand, and GetInt(3) selects coarse sand. Types 3 and 4
        ''' share the gravel correlation. A sand character matching neither case, type 5, or any
        ''' other type falls through and returns 0.
        ''' </summary>
        Public Function SetElasticityFromSPT_AASHTO_LRFD8(ByRef soilT As Integer, ByRef SPT As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef frmyXML As FormulaFormatting.FractionBuilder, ByRef Sandcharacter As Integer) As Double

            Select Case soilT
                Case 0
                    frmyXML.Add_SimpleText(TextDecoder.Decode("", 57736))

                    Select Case Sandcharacter
                        Case 0, 1
                            Return Soil_EST_E_AASHTO8_CLEAN_FINE_SAND(SPT, pinfo, frmyXML)
                        Case BinaryResources.GetInt(3)
                            Return Soil_EST_E_AASHTO8_COARSE_SANDS_SANDS_LITTLE_GRAVEL(SPT, pinfo, frmyXML)
                    End Select

                Case 3
                    frmyXML.Add_SimpleText(TextDecoder.Decode("", 60935))
                    Return Soil_EST_E_AASHTO8_COARSE_SANDY_GRAVEL_GRAVELS(SPT, pinfo, frmyXML)

                Case 2
                    frmyXML.Add_SimpleText(TextDecoder.Decode("", 58448))
                    Return Soil_EST_E_AASHTO8_SILTS(SPT, pinfo, frmyXML)

                Case 4
                    frmyXML.Add_SimpleText(TextDecoder.Decode("", 57461))
                    Return Soil_EST_E_AASHTO8_COARSE_SANDY_GRAVEL_GRAVELS(SPT, pinfo, frmyXML)

                Case 5
            End Select

            Return 0

        End Function
        Public Function EstimateEuFromOCR_PI(ByRef EQnum As Integer, ByRef dz As Double, ByRef PIsv As Double, ByRef OCR As Double, ByRef soiltype As Integer, ByRef pinfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Eu As Double = BinaryResources.GetDouble(3)



            If Eu > BinaryResources.GetDouble(8) Then
                Eu *= BinaryResources.GetDouble(9) / pinfo.Offset
            End If

            Return Eu

        End Function

        ''' <summary>
        ''' Returns a modulus linear in N: N * GetDouble(11)*(GetDouble(9) + Forfinecoarse) *
        ''' GetDouble(86), so doubling N doubles E. The value is computed in MaterialTable(1) units
        ''' and rescaled by the SectionModulus ratio unless the unit system equals GetInt(3).
        ''' </summary>
        Public Function Soil_EST_E_RandolphNSPT(ByRef N As Double, ByRef Forfinecoarse As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim Eval As Double = N * (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + Forfinecoarse)) * BinaryResources.GetDouble(86)
            myxml.Add_TwoParameterMultiply(TextDecoder.Decode("", 63346), "", TextDecoder.Decode("", 62437), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 60540), "", Math.Round(Eval, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59512))

            myxml.Add_SimpleEqual(TextDecoder.Decode("", 59740), TextDecoder.Decode("", 59286), N, TextDecoder.Decode("", 59393))
            myxml.Add_SimpleEqual(TextDecoder.Decode("", 60714), "", Math.Round(Forfinecoarse, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57458))

            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                ' MaterialTable is indexed by UnitSystem - 1, so this ratio converts from entry 1
                ' into the project's entry.
                Eval *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 62372), "", Math.Round(Eval, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Eval

        End Function
        ''' <summary>
        ''' Returns a modulus linear in N, with intercept GetDouble(377) and slope GetDouble(234),
        ''' scaled by GetDouble(86). Unit rescaling is the same as in Soil_EST_E_RandolphNSPT. The
        ''' result is not rounded.
        ''' </summary>
        Public Function Soil_EST_E_DApollonia1970(ByRef N As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim Val As Double = (BinaryResources.GetDouble(377) + BinaryResources.GetDouble(234) * N) * BinaryResources.GetDouble(86)
            myxml.Add_TwoParameterAdd(TextDecoder.Decode("", 63507), "", "377", "", TextDecoder.Decode("", 62638), TextDecoder.Decode("", 61348), Math.Round(Val, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57509))

            myxml.Add_SimpleEqual(TextDecoder.Decode("", 63407), TextDecoder.Decode("", 61348), N, TextDecoder.Decode("", 63294))
            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                Val *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 60681), "", Math.Round(Val, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Val

        End Function
        ''' <summary>
        ''' Computes k*(N + GetDouble(92))*GetDouble(86), with the same unit rescaling as
        ''' Soil_EST_E_RandolphNSPT. Unlike the silty sand form, this result is not rounded.
        ''' </summary>
        Public Function Soil_EST_E_BowlesSandGravel1(ByRef N As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim Eval As Double = BinaryResources.GetDouble(51) * (N + BinaryResources.GetDouble(92)) * BinaryResources.GetDouble(86)
            myxml.Add_TwoParameterAdd(TextDecoder.Decode("", 62360), "", TextDecoder.Decode("", 63208), "*1.94=", TextDecoder.Decode("", 62534), "", Math.Round(Eval, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60096))

            myxml.Add_SimpleEqual(TextDecoder.Decode("", 58562), "*1.94=", N, TextDecoder.Decode("", 63180))
            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                Eval *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 60030), "", Math.Round(Eval, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Eval

        End Function
        ''' <summary>
        ''' Uses one linear form below N = GetDouble(96), and the same form plus GetDouble(11) at or
        ''' above it, so the switch happens exactly at that count.
        ''' </summary>
        Public Function Soil_EST_E_BowlesSandGravel2(ByRef N As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim Eval As Double
            If N < BinaryResources.GetDouble(96) Then
                Eval = BinaryResources.GetDouble(111) * (N + BinaryResources.GetDouble(92)) * BinaryResources.GetDouble(86)
                myxml.Add_TwoParameterAdd(TextDecoder.Decode("", 61361), "", TextDecoder.Decode("", 57951), "*1.94=", TextDecoder.Decode("", 62651), "", Math.Round(Eval, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62895))
            Else
                Eval = (BinaryResources.GetDouble(111) * (N + BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(11)) * BinaryResources.GetDouble(86)
                myxml.Add_TwoParameterAdd(TextDecoder.Decode("", 61361), "", "15800-2300N", "*1.94=", TextDecoder.Decode("", 62651), "", Math.Round(Eval, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59295))
            End If

            myxml.Add_SimpleEqual(TextDecoder.Decode("", 59308), "*1.94=", N, TextDecoder.Decode("", 59000))
            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                Eval *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 61226), "", Math.Round(Eval, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Eval

        End Function
        ''' <summary>
        ''' Uses the same linear form as the sand-gravel correlation, with coefficient GetDouble(5).
        ''' The result is rounded to one decimal after unit rescaling.
        ''' </summary>
        Public Function Soil_EST_E_BowlesSiltySand(ByRef N As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim Eval As Double = BinaryResources.GetDouble(5) * (N + BinaryResources.GetDouble(92)) * BinaryResources.GetDouble(86)
            myxml.Add_TwoParameterAdd(TextDecoder.Decode("", 62159), "", TextDecoder.Decode("", 61349), "*4.88=", TextDecoder.Decode("", 59001), "", Math.Round(Eval, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58160))
            myxml.Add_SimpleEqual(TextDecoder.Decode("", 59141), "*4.88=", N, TextDecoder.Decode("", 63248))
            If Not pinfo.UnitSystem = BinaryResources.GetInt(3) Then
                Eval *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 60495), "", Math.Round(Eval, BinaryResources.GetInt(2)), pinfo.Grade)
            End If


            Return Math.Round(Eval, 1)

        End Function

        ''' <summary>
        ''' Returns a value linear in N, with factor GetDouble(101)*GetDouble(86). It is rescaled
        ''' for unit systems other than GetInt(3), rounded to one decimal, and writes no formula
        ''' text.
        ''' </summary>
        Public Function Soil_EST_E_25NSPT(ByRef N As Double, ByRef UnitSystem As Integer) As Double

            Dim Esoil As Double = N * BinaryResources.GetDouble(101) * BinaryResources.GetDouble(86)
            If Not UnitSystem = BinaryResources.GetInt(3) Then
                Esoil *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(UnitSystem - 1).SectionModulus
            End If
            Return Math.Round(Esoil, 1)

        End Function

        ''' <summary>
        ''' Computes E = GetDouble(2915)*Nav in MaterialTable(0) units and rescales it by the
        ''' SectionModulus ratio for any unit system other than 1. MaterialTable is indexed by
        ''' UnitSystem - 1, so system 1 reads entry 0 and its ratio would be 1 anyway. The result is
        ''' rounded to one decimal.
        ''' </summary>
        Public Function Soil_EST_E_AASHTO8_SILTS(ByRef Nav As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double
            Dim esoil As Double = BinaryResources.GetDouble(2915) * Nav
            myxml.Add_TwoParameterMultiply(TextDecoder.Decode("", 61662), "", TextDecoder.Decode("", 61140), "", TextDecoder.Decode("", 60628), TextDecoder.Decode("", 62668), Math.Round(esoil, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63252))
            myxml.Add_SimpleEqual(TextDecoder.Decode("", 60628), TextDecoder.Decode("", 62668), Nav, TextDecoder.Decode("", 62813))
            If Not pinfo.UnitSystem = 1 Then
                esoil *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 57600), "", Math.Round(esoil, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Math.Round(esoil, 1)
        End Function
        ''' <summary>
        ''' Follows the same pattern as Soil_EST_E_AASHTO8_SILTS, with coefficient GetDouble(2916).
        ''' </summary>
        Public Function Soil_EST_E_AASHTO8_CLEAN_FINE_SAND(ByRef Nav As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double
            Dim esoil As Double = BinaryResources.GetDouble(2916) * Nav
            myxml.Add_TwoParameterMultiply(TextDecoder.Decode("", 61259), "", TextDecoder.Decode("", 58433), "", TextDecoder.Decode("", 61631), TextDecoder.Decode("", 59734), Math.Round(esoil, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58546))
            myxml.Add_SimpleEqual(TextDecoder.Decode("", 61631), TextDecoder.Decode("", 59734), Nav, TextDecoder.Decode("", 61544))
            If Not pinfo.UnitSystem = 1 Then
                esoil *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 61695), "", Math.Round(esoil, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Math.Round(esoil, 1)
        End Function
        ''' <summary>
        ''' Follows the same pattern as Soil_EST_E_AASHTO8_SILTS, with coefficient GetDouble(2917).
        ''' </summary>
        Public Function Soil_EST_E_AASHTO8_COARSE_SANDS_SANDS_LITTLE_GRAVEL(ByRef Nav As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double
            Dim esoil As Double = BinaryResources.GetDouble(2917) * Nav
            myxml.Add_TwoParameterMultiply(TextDecoder.Decode("", 59100), "", TextDecoder.Decode("", 62286), "", TextDecoder.Decode("", 60381), TextDecoder.Decode("", 59573), Math.Round(esoil, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58817))
            myxml.Add_SimpleEqual(TextDecoder.Decode("", 60381), TextDecoder.Decode("", 59573), Nav, TextDecoder.Decode("", 60155))
            If Not pinfo.UnitSystem = 1 Then
                esoil *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 63084), "", Math.Round(esoil, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Math.Round(esoil, 1)
        End Function
        ''' <summary>
        ''' Follows the same pattern as Soil_EST_E_AASHTO8_SILTS, with coefficient GetDouble(2918);
        ''' soil types 3 and 4 both use it.
        ''' </summary>
        Public Function Soil_EST_E_AASHTO8_COARSE_SANDY_GRAVEL_GRAVELS(ByRef Nav As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double
            Dim esoil As Double = BinaryResources.GetDouble(2918) * Nav
            myxml.Add_TwoParameterMultiply(TextDecoder.Decode("", 59924), "", "=", "", TextDecoder.Decode("", 62619), TextDecoder.Decode("", 61638), Math.Round(esoil, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58546))
            myxml.Add_SimpleEqual(TextDecoder.Decode("", 62619), TextDecoder.Decode("", 61638), Nav, TextDecoder.Decode("", 61236))
            If Not pinfo.UnitSystem = 1 Then
                esoil *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
                myxml.Add_SimpleEqual(TextDecoder.Decode("", 58615), "", Math.Round(esoil, BinaryResources.GetInt(2)), pinfo.Grade)
            End If

            Return Math.Round(esoil, 1)
        End Function

        ''' <summary>
        ''' Energy-corrects the blow count as Nspt*Eff/GetDouble(98). It then computes an overburden
        ''' factor Cn = a*log10(b/kd), caps Cn at GetDouble(11) and returns the product of the two.
        ''' For unit systems above 1, kd is the effective stress rescaled by the SectionModulus
        ''' ratio of MaterialTable(UnitSystem) to MaterialTable(0).
        ''' </summary>
        Public Function N1_60_AASHTO(ByRef Nspt As Integer, ByRef svc As Double, ByRef myinfo As ProjectInfoHelper.ProjectInfo2, ByRef Eff As Double, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim N1_60 As Double = Nspt * Eff / BinaryResources.GetDouble(98)

            myxml.Add_FractionTwoByOne(TextDecoder.Decode("", 61505), TextDecoder.Decode("", 61715), TextDecoder.Decode("", 61505), TextDecoder.Decode("", 62079), "", TextDecoder.Decode("", 62771), "", "", TextDecoder.Decode("", 61715), "", "", Math.Round(N1_60, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59179))


            Dim kd As Double = svc
            If myinfo.UnitSystem > 1 Then kd *= UnitConversions.MaterialTable(myinfo.UnitSystem).SectionModulus / UnitConversions.MaterialTable(0).SectionModulus


            Dim Cn As Double = BinaryResources.GetDouble(2919) * Math.Log10(BinaryResources.GetDouble(359) / kd)

            myxml.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57510), TextDecoder.Decode("", 61505), TextDecoder.Decode("", 63577), TextDecoder.Decode("", 58884), "", TextDecoder.Decode("", 61426), "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63294), Math.Round(Cn, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62830))

            ' The cap bounds the correction at low stress, where the logarithm grows without
            ' limit. A zero stress makes b/kd infinite, so Cn lands on the cap instead of failing.
            Cn = Math.Min(Cn, BinaryResources.GetDouble(11))
            myxml.Add_TwoParameterMinComma(TextDecoder.Decode("", 57510), TextDecoder.Decode("", 61505), TextDecoder.Decode("", 57510), TextDecoder.Decode("", 61505), TextDecoder.Decode("", 59361), "", Math.Round(Cn, BinaryResources.GetInt(2)), "")
            Dim avg As Double = N1_60 * Cn

            myxml.Add_TwoParameterMultiply(TextDecoder.Decode("", 58721), TextDecoder.Decode("", 61715), TextDecoder.Decode("", 57510), TextDecoder.Decode("", 61505), TextDecoder.Decode("", 61505), TextDecoder.Decode("", 61715), Math.Round(avg, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62830))

            Return avg

        End Function

#Region "E50"

        ''' <summary>
        ''' Derives e50 points by cloning each Su point and replacing its value with
        ''' Estimate_e50_FromSu. This happens once per general type that contains the e50 equation,
        ''' so two such types add every Su point twice. Without a Su group nothing is added;
        ''' SetResultGroups also removes the e50 group in that case.
        ''' </summary>
        Public Sub PerformE50Checks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2))


            ' A fresh fallback set, as in the other passes. Points added to it are kept only if
            ' RES holds the e50 group.
            Dim g As New SoilSetRegistry.ParameterSet
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = BinaryResources.GetInt(17) Then
                    g = x
                    Exit For
                End If
            Next

            Dim su As SoilSetRegistry.ParameterSet = Nothing
            For Each t As SoilSetRegistry.ParameterSet In estimationSet.RES
                If t.TypeCode = 1 Then
                    su = t
                    Exit For
                End If
            Next

            If Not su Is Nothing Then

                For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                    Dim test As Integer = BinaryResources.GetInt(17)
                    If SoilSetRegistry.SoilEstimationSet.ContainsGeneralTypeEquation(test, estimationSet.GeneralTypes(analysis)) Then
                        For Each xc As SeriesTools.DataPoint In su.Points
                            Dim ge50 As New SeriesTools.DataPoint
                            ge50 = xc.CloneBasic()
                            ' Position, category, mode and the other cloned fields stay as they
                            ' were on the Su point; only VAL changes.
                            ge50.VAL = Estimate_e50_FromSu(xc.VAL, sections(0).ProjectInfo.UnitSystem)
                            g.Points.Add(ge50)
                        Next
                    End If
                Next

            End If


        End Sub
        ''' <summary>
        ''' Rescales Su by the CohesionCoefficient ratio of MaterialTable(0) to the project's entry
        ''' for unit systems above 1. It then reads e50 from a fixed Su-to-e50 table through
        ''' GeometryHelpers.Find_VALatX. If the lookup fails, the result is GetDouble(134), the same
        ''' value as the first two table rows.
        ''' </summary>
        Public Shared Function Estimate_e50_FromSu(ByRef su As Double, ByRef UnitSystem As Integer) As Double

            Dim Su1 As Double = su
            If UnitSystem > 1 Then
                Su1 *= UnitConversions.MaterialTable(0).CohesionCoefficient / UnitConversions.MaterialTable(UnitSystem - 1).CohesionCoefficient
            End If
            ' Both arrays get GetInt(19) entries, and the slots below are filled by indices from
            ' BinaryResources, so the table size and the slot indices must agree.
            Dim X(BinaryResources.GetInt(19) - 1) As Double
            Dim Y(BinaryResources.GetInt(19) - 1) As Double
            X(0) = BinaryResources.GetDouble(8)
            Y(0) = BinaryResources.GetDouble(134)

            X(1) = BinaryResources.GetDouble(137)
            Y(1) = BinaryResources.GetDouble(134)

            X(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(476)
            Y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(456)

            X(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(675)
            Y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(241)

            X(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(2920)
            Y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(2921)

            X(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(871)
            Y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(249)

            X(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(2922)
            Y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(2802)

            X(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(2923)
            Y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(2802)

            Dim VAL As Double
            If Not GeometryHelpers.Find_VALatX(X, Y, Su1, VAL, 0) Then VAL = BinaryResources.GetDouble(134)

            Return VAL

        End Function


#End Region

#Region "Kreese"
        ''' <summary>
        ''' Fills the Kreese group (family GetInt(18)) from two earlier groups. For general type
        ''' GetInt(3813), each friction point in soil type 0, or in types from GetInt(3) to twice
        ''' GetInt(3), goes through Estimate_KreeseFromFrictionAngle. For general type GetInt(3814),
        ''' each relative density point in those soil types goes through
        ''' Estimate_KreeseRelativeDensity, using the groundwater at its boring. Both branches run
        ''' only for general types containing the GetInt(18) equation.
        ''' </summary>
        Public Sub PerformKreeseChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef borings As List(Of BoringHelpers.Boring))

            Dim g As New SoilSetRegistry.ParameterSet
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = BinaryResources.GetInt(18) Then
                    g = x
                    Exit For
                End If
            Next

            Dim fr As SoilSetRegistry.ParameterSet = Nothing
            For Each t As SoilSetRegistry.ParameterSet In estimationSet.RES
                If t.TypeCode = 0 Then
                    fr = t
                    Exit For
                End If
            Next

            If Not fr Is Nothing Then

                For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                    Dim test As Integer = BinaryResources.GetInt(18)
                    If SoilSetRegistry.SoilEstimationSet.ContainsGeneralTypeEquation(test, estimationSet.GeneralTypes(analysis)) Then
                        For Each xc As SeriesTools.DataPoint In fr.Points
                            ' Points need a non-negative category because the category indexes
                            ' soils below.
                            If xc.Category >= 0 Then
                                Dim thetest As Integer = estimationSet.GeneralTypes(analysis)


                                If thetest = BinaryResources.GetInt(3813) Then
                                    Dim gek As New SeriesTools.DataPoint
                                    gek = xc.CloneBasic()
                                    gek.Mode = estimationSet.GeneralTypes(analysis)

                                    ' The category is the soil type index, so soils(xc.Category)
                                    ' gives the soil whose type is tested.
                                    Dim st As Integer = soils(xc.Category).SoilType
                                    If st = 0 OrElse (st >= BinaryResources.GetInt(3) And st <= 2 * BinaryResources.GetInt(3)) Then
                                        ' False tells the function the friction value is not yet
                                        ' in radians.
                                        gek.VAL = Estimate_KreeseFromFrictionAngle(xc.VAL, False, sections(0).ProjectInfo, gek.MyXML)
                                        gek.ItemType = BinaryResources.GetInt(18)
                                        Dim lkrandolphnspt As New SeriesTools.InputValue
                                        lkrandolphnspt.Amount = xc.VAL
                                        ' The friction angle used is recorded as input type
                                        ' GetInt(22).
                                        lkrandolphnspt.Type = BinaryResources.GetInt(22)
                                        gek.Inputs.Add(lkrandolphnspt)

                                        g.Points.Add(gek)
                                    End If

                                End If
                            End If
                        Next
                    End If
                Next

            End If

            Dim dr As SoilSetRegistry.ParameterSet = Nothing
            For Each t As SoilSetRegistry.ParameterSet In estimationSet.RES
                If t.TypeCode = BinaryResources.GetInt(16) Then
                    dr = t
                    Exit For
                End If
            Next

            If Not dr Is Nothing Then

                For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                    Dim test As Integer = BinaryResources.GetInt(18)
                    If SoilSetRegistry.SoilEstimationSet.ContainsGeneralTypeEquation(test, estimationSet.GeneralTypes(analysis)) Then
                        For Each xc As SeriesTools.DataPoint In dr.Points
                            ' Points with boring index 0 are skipped, along with those with a
                            ' negative category; the boring index drives the design section and
                            ' water lookup below.
                            If xc.Category >= 0 And xc.BoringIndex > 0 Then
                                Dim thetest As Integer = estimationSet.GeneralTypes(analysis)
                                If thetest = BinaryResources.GetInt(3814) Then
                                    Dim gek As New SeriesTools.DataPoint
                                    gek = xc.CloneBasic()

                                    Dim GwAbove As Boolean = False
                                    Dim DSindex As Integer = estimationSet.ReturnDSindex(xc.BoringIndex, sections, True)
                                    Dim WZ As Double = FlowBoundaryHelpers.Water_EL(0, borings(xc.BoringIndex).X, sections(DSindex))
                                    ' GwAbove is true when the point's elevation lies below the
                                    ' water elevation at its boring, which selects the first
                                    ' coefficient set.
                                    If gek.OffsetZ < WZ Then GwAbove = True

                                    Dim st As Integer = soils(xc.Category).SoilType
                                    If st = 0 OrElse (st >= BinaryResources.GetInt(3) And st <= 2 * BinaryResources.GetInt(3)) Then
                                        gek.VAL = Estimate_KreeseRelativeDensity(xc.VAL, sections(0).ProjectInfo, gek.MyXML, GwAbove)
                                        gek.ItemType = BinaryResources.GetInt(18)
                                        gek.Mode = estimationSet.GeneralTypes(analysis)
                                        Dim lkre As New SeriesTools.InputValue
                                        lkre.Amount = xc.VAL
                                        lkre.Type = BinaryResources.GetInt(2)
                                        gek.Inputs.Add(lkre)

                                        g.Points.Add(gek)
                                    End If

                                End If
                            End If
                        Next
                    End If
                Next

            End If

        End Sub
        ''' <summary>
        ''' Converts φ with GetDouble(242) when it is not already in radians, then computes a*tan(φ)
        ''' - b. The result is floored at GetDouble(85), with a note in the formula text, and
        ''' rescaled by the PoissonRatio ratio for unit systems above 1. For example, any angle
        ''' whose a*tan(φ) - b falls below GetDouble(85) returns GetDouble(85) before rescaling.
        ''' </summary>
        Public Shared Function Estimate_KreeseFromFrictionAngle(ByVal fr As Double, ByRef Radians As Boolean, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder) As Double

            Dim FrRad As Double = fr
            If Not Radians Then
                FrRad *= BinaryResources.GetDouble(242)
            End If

            Dim VAl As Double = BinaryResources.GetDouble(2924) * Math.Tan(FrRad) - BinaryResources.GetDouble(2925)

            myxml.Add_TwoParameterSubtract("e5", "0.36", "tan" & GeometryHelpers.ConfigTextTwo, "", "φ_rad", "", Math.Round(VAl, BinaryResources.GetInt(2)), "-0.1")

            VAl = Math.Max(VAl, BinaryResources.GetDouble(85))
            ' The note is written only when the floor was reached, which is detected by exact
            ' equality with the floor value.
            If VAl = BinaryResources.GetDouble(85) Then
                myxml.Add_SimpleEqual("e5", "0.36", TextDecoder.Decode("", 63549), TextDecoder.Decode("", 62878))
            End If

            If pinfo.UnitSystem > 1 Then
                VAl *= UnitConversions.MaterialTable(0).PoissonRatio / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).PoissonRatio
                myxml.Add_SimpleEqual("e5", "0.36", Math.Round(VAl, BinaryResources.GetInt(2)), pinfo.Additive)
            End If

            Return VAl

        End Function
        ''' <summary>
        ''' Evaluates a polynomial in DR with three power terms and a linear term. One coefficient
        ''' set is used when GW is true and another when it is false. A case table is written into
        ''' the formula text, the value is floored at GetDouble(9), and it is rescaled by the
        ''' PoissonRatio ratio for unit systems above 1.
        ''' </summary>
        Public Function Estimate_KreeseRelativeDensity(ByVal DR As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef myxml As FormulaFormatting.FractionBuilder, ByVal GW As Boolean) As Double

            Dim theval As Double = DR

            ' Four parallel text columns of GetInt(15) rows for Add_MergeGeneric; c2 is never
            ' filled.
            Dim c0(BinaryResources.GetInt(15) - 1) As String
            Dim c1(BinaryResources.GetInt(15) - 1) As String
            Dim c2(BinaryResources.GetInt(15) - 1) As String
            Dim c3(BinaryResources.GetInt(15) - 1) As String

            Dim VAL As Double
            If GW Then
                c0(0) = TextDecoder.Decode("", 60960)
                c1(0) = "DR > 75%"
                c3(0) = ":"

                c1(1) = "25% < DR < 50%"
                c3(1) = ":"
                c0(1) = TextDecoder.Decode("", 60812)

                c1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61100)
                c3(BinaryResources.GetInt(3)) = ":"
                c0(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60812)

                c1(BinaryResources.GetInt(2)) = "Aw/As"
                c0(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60960)

                VAL = BinaryResources.GetDouble(2926) * theval ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(2927) * theval ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(2928) * theval ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(2929) * theval

                myxml.Add_MergeGeneric("e5", "0.36", c0, c1, c2, c3, Math.Round(VAL, BinaryResources.GetInt(3)), " (do I work with saturated conditions?)")

            Else

                VAL = BinaryResources.GetDouble(2930) * theval ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(2931) * theval ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(2932) * theval ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(2933) * theval
                c0(0) = TextDecoder.Decode("", 60960)
                c1(0) = "DR > 75%"
                c3(0) = ":"

                c1(1) = TextDecoder.Decode("", 62745)
                c3(1) = ":"
                c0(1) = TextDecoder.Decode("", 60812)

                c1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61756)
                c3(BinaryResources.GetInt(3)) = ":"
                c0(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60812)

                c1(BinaryResources.GetInt(2)) = "Aw/As"
                c0(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60960)

                myxml.Add_MergeGeneric("e5", "0.36", c0, c1, c2, c3, Math.Round(VAL, BinaryResources.GetInt(3)), TextDecoder.Decode("", 60176))

            End If

            ' The floor is applied to either coefficient set before unit rescaling, so the
            ' rescaled result can differ from GetDouble(9).
            VAL = Math.Max(VAL, BinaryResources.GetDouble(9))
            If VAL = BinaryResources.GetDouble(127) Then
                myxml.Add_SimpleEqual("e5", "0.36", "0.74511*(e5)", TextDecoder.Decode("", 60475))
            End If

            If pinfo.UnitSystem > 1 Then
                VAL *= UnitConversions.MaterialTable(0).PoissonRatio / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).PoissonRatio
                myxml.Add_SimpleEqual("e5", "0.36", Math.Round(VAL, BinaryResources.GetInt(2)), pinfo.Additive)
            End If

            Return VAL
        End Function


#End Region


#Region "Relative Density"
        ''' <summary>
        ''' Fills the relative density group (family GetInt(16)) for general types from GetInt(2258)
        ''' up to but not including GetInt(3821), one boring at a time from its SPT record. The
        ''' general type is passed on as the route selector. The boring's design section supplies
        ''' the groundwater elevation and the pore pressure. Borings without an SPT record or a
        ''' design section index are skipped.
        ''' </summary>
        Public Sub PerformRelativeDensityChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef soils As List(Of EarthPressure.SoilLayer2))


            Dim PER_DR As New SoilSetRegistry.ParameterSet
            For Each x As SoilSetRegistry.ParameterSet In estimationSet.RES
                If x.TypeCode = BinaryResources.GetInt(16) Then
                    PER_DR = x
                    Exit For
                End If
            Next


            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1

                If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(2258) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3821) Then

                    For Boringanalysisloop As Integer = 0 To num.Count - 1

                        Dim borenumber As Integer = num(Boringanalysisloop)

                        Dim sptID As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)
                        ' The design section index is looked up for every boring and then used
                        ' both for the water elevation and as the section passed to the generator.
                        Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)
                        Dim GWz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                        If SoilIndex >= 0 And sptID >= 0 Then
                            If estimationSet.TypeCodes.Count = 0 Then


                                Dim resd As New List(Of SeriesTools.DataPoint)
                                resd = GenerateRelativeDensitySPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, estimationSet.GeneralTypes(analysis), borenumber, GWz, sections(SoilIndex), -1, -1)
                                If resd.Count > 0 Then PER_DR.Points.AddRange(resd)

                            Else
                                For SurchargeAnalysis As Integer = 0 To estimationSet.TypeCodes.Count - 1
                                    Dim resd As New List(Of SeriesTools.DataPoint)
                                    resd = GenerateRelativeDensitySPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, soils, estimationSet.GeneralTypes(analysis), borenumber, GWz, sections(SoilIndex), -1, estimationSet.TypeCodes(SurchargeAnalysis))
                                    If resd.Count > 0 Then PER_DR.Points.AddRange(resd)

                                Next
                            End If
                        End If


                    Next

                End If

            Next


        End Sub
        ''' <summary>
        ''' Relative density of a granular soil from its N60 (the sand correlation Soil_EST_DR_Sand_Nspt);
        ''' a clay (SoilType 1) has none. N60 has no units, so the unit system changes nothing.
        ''' </summary>
        Private Function EST_RelativeDensity_DeepEX(ByVal UnitSystem As Integer, ByVal N60 As Double, ByVal SoilType As Integer, ByVal SandCharacter As Integer) As Double
            If SoilType = SoilDescriptionModule.ClassificationType.Clay Then Return 0
            Return EarthPressure.Soil_EST_DR_Sand_Nspt(N60)
        End Function

        ''' <summary>
        ''' Produces relative density points from SPT samples in soil layers, with Bib picking the
        ''' route. Route GetInt(2258) corrects the count to N60 with Liao-Whitman using the
        ''' effective stress, converts it through EST_RelativeDensity_DeepEX and multiplies by
        ''' GetDouble(88). Route GetInt(3810) applies the sand correlation to the raw count. Only
        ''' the LayerIndex &lt; 0 path exists, so other LayerIndex values return an empty list.
        ''' </summary>
        Public Function GenerateRelativeDensitySPT(ByRef record As SptAnalysis.BoringRecord, ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Bib As Integer, ByRef BoringIndex As Integer, ByRef WZnow As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            'LayerIndex is an index designating the layer of interest if anly the specific layer is to be calculated.
            '-1 means no selected layer that is to be calculated.

            Dim resd As New List(Of SeriesTools.DataPoint)
            Dim gg As Double
            Dim effRef As Double

            If LayerIndex < 0 Then


                For SPTlooop As Integer = 0 To record.Points.GetUpperBound(0)
                    Dim SPTel As Double = boring.Layers(1).EL - record.Points(SPTlooop).Z
                    Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                    Dim ValidData As Boolean = True

                    If soilLayerIndex1 >= 1 Then

                        If LayerIndex > 0 Then
                            If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                        End If

                        If surchargeloadcategory > 0 Then
                            If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                        End If


                        If ValidData Then

                            Dim dPoint As New SeriesTools.DataPoint
                            Dim n60 As Double = BinaryResources.GetDouble(3)

                            Select Case Bib
                                Case BinaryResources.GetInt(2258)
                                    Dim uz As Double = FlowBoundaryHelpers.Water_UatXYZ(0, ofboring, boring.X, WZnow, boring.Y, ofboring.ProjectInfo)
                                    Dim svc As Double = SurfaceCalculations.SVE_BASE_BORING(SPTel, WZnow, uz, boring, True, Soils, pinfo, ofboring.Walls(0).GroundWater.Height)
                                    n60 = EarthPressure.Soil_EST_N60_LiaoWhitman(record.Points(SPTlooop).SPT, svc, record.nEfficiency, pinfo.UnitSystem, effRef, dPoint.MyXML)

                                    gg = EST_RelativeDensity_DeepEX(pinfo.UnitSystem, n60, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SandCharacter)

                                    ' This scaling applies only to this route;
                                    ' PerformDensityChecks divides by the same GetDouble(88) when
                                    ' it turns these points into densities.
                                    gg *= BinaryResources.GetDouble(88)
                                    dPoint.Mode = BinaryResources.GetInt(2258)

                                Case BinaryResources.GetInt(3810)
                                    ' Because the middle test is negated, this condition holds for
                                    ' every soil type except GetInt(3). That type still passes if
                                    ' it also equals 0 or GetInt(2).
                                    If Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = 0 Or (Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = BinaryResources.GetInt(3)) = False Or Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType = BinaryResources.GetInt(2) Then
                                        gg = EarthPressure.Soil_EST_DR_Sand_Nspt(record.Points(SPTlooop).SPT, dPoint.MyXML)
                                        dPoint.Mode = BinaryResources.GetInt(3810)
                                    End If

                            End Select


                            If gg > BinaryResources.GetDouble(8) Then
                                dPoint.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                                dPoint.VAL = gg
                                dPoint.OffsetX = boring.X
                                dPoint.OffsetY = boring.Y
                                dPoint.OffsetZ = SPTel
                                dPoint.Thickness = record.Points(SPTlooop).Z
                                dPoint.ItemType = BinaryResources.GetInt(16)
                                dPoint.BoringIndex = BoringIndex

                                Dim sptvaltype1 As SeriesTools.InputValue
                                sptvaltype1.Amount = record.Points(SPTlooop).SPT
                                sptvaltype1.Type = 0

                                dPoint.Inputs.Add(sptvaltype1)
                                ' N60 is recorded as input type GetInt(21) only when it is at
                                ' least GetDouble(8). The GetInt(3810) route never sets it, so it
                                ' keeps its start value GetDouble(3).
                                If n60 >= BinaryResources.GetDouble(8) Then
                                    Dim gamvaltype1 As SeriesTools.InputValue
                                    gamvaltype1.Amount = n60
                                    gamvaltype1.Type = BinaryResources.GetInt(21)
                                    dPoint.Inputs.Add(gamvaltype1)
                                End If


                                resd.Add(dPoint)
                            End If

                        End If

                    End If

                Next


            End If

            Return resd

        End Function

#End Region

#Region "OCR"
        ''' <summary>
        ''' Returns, in ascending order, the indices of sections that are not linked to another
        ''' design section and whose SPTindex equals BoringIndex. No match gives an empty list.
        ''' </summary>
        Public Shared Function DS_SPTindex(ByRef BoringIndex As Integer, ByRef sections() As SummaryTableBuilder.DesignSection) As List(Of Integer)
            Dim Soillayerlist As New List(Of Integer)
            For Soillayer = 0 To sections.GetUpperBound(0)
                If Not sections(Soillayer).LinkToDesignSection Then
                    If sections(Soillayer).SPTindex = BoringIndex Then
                        Soillayerlist.Add(Soillayer)
                    End If
                End If
            Next

            Return Soillayerlist

        End Function
        ''' <summary>
        ''' Fills the OCR group (family GetInt(19)) for general types from GetInt(3812) up to but
        ''' not including GetInt(3825), using each boring's SPT record. Surcharge categories are
        ''' handled the same way as in the other passes.
        ''' </summary>
        Public Sub PerformOCRChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef Soils As List(Of EarthPressure.SoilLayer2))

            Dim res_ocr As New SoilSetRegistry.ParameterSet
            For Each g As SoilSetRegistry.ParameterSet In estimationSet.RES
                If g.TypeCode = BinaryResources.GetInt(19) Then
                    res_ocr = g
                    Exit For
                End If
            Next

            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1
                If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(3812) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3825) Then
                    For Boringanalysisloop As Integer = 0 To num.Count - 1
                        Dim borenumber As Integer = num(Boringanalysisloop)


                        Dim SPTIndex As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)
                        If SPTIndex >= 0 Then

                            If estimationSet.TypeCodes.Count = 0 Then

                                Dim resd As New List(Of SeriesTools.DataPoint)
                                Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                resd = GenerateOCR_SPT(sptRecords(SPTIndex), borings(borenumber), sections(0).ProjectInfo, Soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, -1)

                                If resd.Count > 0 Then res_ocr.Points.AddRange(resd)
                            Else

                                For surchargeanalysis = 0 To estimationSet.TypeCodes.Count - 1
                                    Dim surchargecat As Integer = estimationSet.TypeCodes(surchargeanalysis)

                                    Dim resd As New List(Of SeriesTools.DataPoint)
                                    Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                    Dim wz As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                    resd = GenerateOCR_SPT(sptRecords(SPTIndex), borings(borenumber), sections(0).ProjectInfo, Soils, borenumber, estimationSet.GeneralTypes(analysis), wz, sections(SoilIndex), False, -1, surchargecat)

                                    If resd.Count > 0 Then res_ocr.Points.AddRange(resd)
                                Next

                            End If


                        End If


                    Next
                End If


            Next

        End Sub
        ''' <summary>
        ''' Produces OCR points from SPT samples in soil layers. The count is corrected to N60 with
        ''' Liao-Whitman using the effective stress, and Estimate_OCR_FrictionalSoils turns N60 and
        ''' stress into an OCR. Points store raw SPT, N60 and effective stress as inputs.
        ''' </summary>
        Public Function GenerateOCR_SPT(ByRef Boring_pa As SptAnalysis.BoringRecord, ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef EQnum As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)

            Dim resfr As New List(Of SeriesTools.DataPoint)

            For SPTlooop As Integer = 0 To Boring_pa.Points.GetUpperBound(0)
                Dim SPTel As Double = boring.Layers(1).EL - Boring_pa.Points(SPTlooop).Z
                Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then
                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If

                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If

                    If ValidData Then
                        Dim fr As New SeriesTools.DataPoint
                        Dim ocrv As Double
                        Dim frcv1 As Double = BinaryResources.GetDouble(3)
                        ' GetDouble(88) is passed as the Liao-Whitman reference, as in the
                        ' friction equations.
                        Dim EFF As Double = BinaryResources.GetDouble(88)
                        Dim uz As Double = FlowBoundaryHelpers.Water_UatXYZ(0, ofboring, boring.X, WZ, boring.Y, ofboring.ProjectInfo)
                        Dim svc As Double = SurfaceCalculations.SVE_BASE_BORING(SPTel, WZ, uz, boring, True, Soils, pinfo, ofboring.Walls(0).GroundWater.Height)

                        frcv1 = EarthPressure.Soil_EST_N60_LiaoWhitman(Boring_pa.Points(SPTlooop).SPT, svc, Boring_pa.nEfficiency, pinfo.UnitSystem, EFF, fr.MyXML)
                        ' The soil's SoilType and SandCharacter pick the exponent and the gravel
                        ' or sand form inside Estimate_SigmaPast_FromSPT.
                        ocrv = Estimate_OCR_FrictionalSoils(frcv1, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType, svc, fr.MyXML, pinfo, EQnum, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SandCharacter)

                        If ocrv > BinaryResources.GetDouble(8) Then
                            fr.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                            fr.VAL = ocrv
                            fr.OffsetX = boring.X
                            fr.OffsetY = boring.Y
                            fr.OffsetZ = SPTel
                            fr.Thickness = Boring_pa.Points(SPTlooop).Z
                            fr.ItemType = BinaryResources.GetInt(19)
                            fr.Mode = EQnum
                            fr.BoringIndex = BoringIndex

                            Dim sptvaltype1 As SeriesTools.InputValue
                            sptvaltype1.Amount = Boring_pa.Points(SPTlooop).SPT
                            sptvaltype1.Type = 0

                            Dim n60valtype1 As SeriesTools.InputValue
                            Dim gamvaltype2 As SeriesTools.InputValue
                            n60valtype1.Amount = frcv1
                            n60valtype1.Type = BinaryResources.GetInt(21)
                            gamvaltype2.Amount = svc
                            gamvaltype2.Type = BinaryResources.GetInt(16)
                            fr.Inputs.Add(sptvaltype1)
                            fr.Inputs.Add(n60valtype1)
                            fr.Inputs.Add(gamvaltype2)

                            resfr.Add(fr)
                        End If

                    End If
                End If

            Next

            Return resfr

        End Function
        ''' <summary>
        ''' Handles only equation GetInt(3812), through the Mayne SPT route. Any other equation
        ''' returns the Double default of 0, which GenerateOCR_SPT discards.
        ''' </summary>
        Public Function Estimate_OCR_FrictionalSoils(ByRef N1_60_cs As Double, ByRef soiltype As Integer, ByRef svc As Double, ByRef frmyxml As FormulaFormatting.FractionBuilder, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef eqnum As Integer, ByRef SandCharacter As Integer) As Double

            Dim ReturnVal As Double
            Select Case eqnum
                Case BinaryResources.GetInt(3812)
                    ReturnVal = Estimate_OCR_FrictionalSoils_Mayne_SPT(N1_60_cs, soiltype, svc, frmyxml, pinfo, SandCharacter)
            End Select

            Return ReturnVal

        End Function
        ''' <summary>
        ''' OCR is the preconsolidation stress from Estimate_SigmaPast_FromSPT divided by the
        ''' effective stress, floored at GetDouble(9). For example, 300 over 100 gives 3. A stress
        ''' not above GetDouble(8) returns GetDouble(9) without dividing.
        ''' </summary>
        Public Function Estimate_OCR_FrictionalSoils_Mayne_SPT(ByRef N1_60_cs As Double, ByRef soiltype As Integer, ByRef SVC As Double, ByRef frmyxml As FormulaFormatting.FractionBuilder, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Sandcharacter As Integer) As Double


            Dim ReturnVal As Double = BinaryResources.GetDouble(9)
            Dim sigmaPast As Double = Estimate_SigmaPast_FromSPT(N1_60_cs, soiltype, Sandcharacter, frmyxml, pinfo)
            If SVC > BinaryResources.GetDouble(8) Then
                ReturnVal = sigmaPast / SVC
                ReturnVal = Math.Max(ReturnVal, BinaryResources.GetDouble(9))

            End If

            Return ReturnVal

        End Function
        ''' <summary>
        ''' Rescales the reference stress SigmaRef into the project's units for unit systems other
        ''' than 1. It then picks the exponent Alpha from the soil type and sand character and
        ''' dispatches. Soil types GetInt(2) and GetInt(15) use the gravel form, types 1 and
        ''' GetInt(3) use the sand and silt form, and all other types return 0.
        ''' </summary>
        Public Shared Function Estimate_SigmaPast_FromSPT(ByRef N1_60_cs As Double, ByRef soiltype As Integer, ByRef Sandcharacter As Integer, ByRef myxml As FormulaFormatting.FractionBuilder, ByRef pinfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim SigmaRef As Double = BinaryResources.GetDouble(2934)
            If Not pinfo.UnitSystem = 1 Then
                SigmaRef *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(pinfo.UnitSystem - 1).SectionModulus
            End If

            Dim Alpha As Double = BinaryResources.GetDouble(111)
            If soiltype = BinaryResources.GetInt(3) Then Alpha = BinaryResources.GetDouble(155)

            ' For soil type 0 with sand character 0, Alpha is set to GetDouble(111), the same
            ' value as the default.
            If soiltype = 0 And Sandcharacter = 0 Then
                Alpha = BinaryResources.GetDouble(111)
            End If


            If soiltype = BinaryResources.GetInt(2) Or soiltype = BinaryResources.GetInt(15) Then
                Return Estimate_SigmaPast_FromSPT_Gravel(N1_60_cs, SigmaRef, myxml, pinfo)
            ElseIf soiltype = 1 Or soiltype = BinaryResources.GetInt(3) Then
                ' Alpha and SigmaRef are Doubles, so overload resolution picks the Double overload
                ' below rather than calling this Integer overload again.
                Return Estimate_SigmaPast_FromSPT(N1_60_cs, Alpha, SigmaRef, myxml, pinfo)
            End If

            Return 0

        End Function
        ''' <summary>
        ''' Computes k*SigmaRef*N^alpha. With alpha 1 it would be linear in N; a larger alpha makes
        ''' it grow faster with N.
        ''' </summary>
        Public Shared Function Estimate_SigmaPast_FromSPT(ByRef N1_60_cs As Double, ByRef alpha As Double, ByRef SigmaRef As Double, ByRef myxml As FormulaFormatting.FractionBuilder, ByRef pinfo As ProjectInfoHelper.ProjectInfo2) As Double

            myxml.Add_SimpleText("SAND AND NON PLASTIC SILT EQUATION")
            Dim cyp As Double = BinaryResources.GetDouble(2781) * SigmaRef * N1_60_cs ^ alpha
            myxml.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59113), TextDecoder.Decode("", 57742), "", "", "", "", TextDecoder.Decode("", 62221), TextDecoder.Decode("", 59576), "", "", TextDecoder.Decode("", 61389), TextDecoder.Decode("", 59895), Math.Round(alpha, BinaryResources.GetInt(2)), "", Math.Round(cyp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57611) & pinfo.Grade)


            Return cyp
        End Function

        ''' <summary>
        ''' Returns a value linear in N: k*factor*N, where factor is the rescaled reference stress.
        ''' Doubling N doubles the result.
        ''' </summary>
        Public Shared Function Estimate_SigmaPast_FromSPT_Gravel(ByRef N1_60_cs As Double, ByRef factor As Double, ByRef myxml As FormulaFormatting.FractionBuilder, ByRef pinfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim cyp As Double = BinaryResources.GetDouble(286) * factor * N1_60_cs
            myxml.Add_SimpleText("GRAVEL EQUATION")
            myxml.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63708), TextDecoder.Decode("", 60514), TextDecoder.Decode("", 60506), TextDecoder.Decode("", 60598), TextDecoder.Decode("", 63020), Math.Round(cyp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58456) & pinfo.Grade)
            Return cyp

        End Function
#End Region


#Region "SoilBond"
        ''' <summary>
        ''' Fills the bond resistance group (family GetInt(20)) for general types from GetInt(3334)
        ''' up to but not including GetInt(3824), using SPT records. The variable GwAbove holds the
        ''' groundwater elevation as a Double and is passed as WZ.
        ''' </summary>
        Public Sub PerformSoilBondChecks(ByRef num As List(Of Integer), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef borings As List(Of BoringHelpers.Boring), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef estimationSet As SoilSetRegistry.SoilEstimationSet, ByRef Soils As List(Of EarthPressure.SoilLayer2))

            Dim n As New SoilSetRegistry.ParameterSet
            For Each g As SoilSetRegistry.ParameterSet In estimationSet.RES
                If g.TypeCode = BinaryResources.GetInt(20) Then
                    n = g
                    Exit For
                End If
            Next

            For analysis As Integer = 0 To estimationSet.GeneralTypes.Count - 1


                If estimationSet.GeneralTypes(analysis) >= BinaryResources.GetInt(3334) And estimationSet.GeneralTypes(analysis) < BinaryResources.GetInt(3824) Then
                    For BL = 0 To num.Count - 1
                        Dim borenumber As Integer = num(BL)
                        Dim sptID As Integer = estimationSet.GetSPTindexFromBoring(borings(borenumber), borenumber, sections)
                        If sptID >= 0 Then

                            If estimationSet.TypeCodes.Count = 0 Then
                                Dim resd As New List(Of SeriesTools.DataPoint)

                                Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                Dim GwAbove As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                resd = GenerateQbondSPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, Soils, borenumber, estimationSet.GeneralTypes(analysis), GwAbove, sections(SoilIndex), False, -1, -1)


                                If resd.Count > 0 Then n.Points.AddRange(resd)
                            Else

                                For SurchargeAnalysis As Integer = 0 To estimationSet.TypeCodes.Count - 1
                                    Dim surchargecat As Integer = estimationSet.TypeCodes(SurchargeAnalysis)

                                    Dim resd As New List(Of SeriesTools.DataPoint)

                                    Dim SoilIndex As Integer = estimationSet.ReturnDSindex(borenumber, sections, True)

                                    Dim GwAbove As Double = FlowBoundaryHelpers.Water_EL(0, borings(borenumber).X, sections(SoilIndex))

                                    resd = GenerateQbondSPT(sptRecords(sptID), borings(borenumber), sections(0).ProjectInfo, Soils, borenumber, estimationSet.GeneralTypes(analysis), GwAbove, sections(SoilIndex), False, -1, surchargecat)


                                    If resd.Count > 0 Then n.Points.AddRange(resd)

                                Next

                            End If

                        End If

                    Next
                End If
            Next

        End Sub
        ''' <summary>
        ''' Produces bond resistance points. It first estimates a limit pressure from each SPT
        ''' sample with EstimatePLfromSPT, then the bond resistance from
        ''' EstimateBondResistanceFromEQ. A sample is kept only when both values exceed
        ''' GetDouble(8). Inputs record the raw SPT and the limit pressure (type GetInt(23)).
        ''' </summary>
        Public Function GenerateQbondSPT(ByRef Boring_pa As SptAnalysis.BoringRecord, ByRef boring As BoringHelpers.Boring, ByRef pinfo As ProjectInfoHelper.ProjectInfo2, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef BoringIndex As Integer, ByRef EQnum As Integer, ByRef WZ As Double, ByRef ofboring As SummaryTableBuilder.DesignSection, ByVal UseETCForFHWA_OCR_Ka As Boolean, Optional LayerIndex As Integer = -1, Optional surchargeloadcategory As Integer = -1) As List(Of SeriesTools.DataPoint)


            Dim resfr As New List(Of SeriesTools.DataPoint)
            ' Shared across samples and assigned only when the limit pressure is positive. The
            ' combined check below also tests the limit pressure, so a skipped sample is never
            ' emitted.
            Dim qbr As Double
            For SPTlooop As Integer = 0 To Boring_pa.Points.GetUpperBound(0)
                Dim SPTel As Double = boring.Layers(1).EL - Boring_pa.Points(SPTlooop).Z
                Dim soilLayerIndex1 As Integer = boring.LayerIndexAtEL(SPTel)
                Dim ValidData As Boolean = True

                If soilLayerIndex1 >= 1 Then

                    If LayerIndex > 0 Then
                        If Not LayerIndex = soilLayerIndex1 Then ValidData = False
                    End If

                    If surchargeloadcategory > 0 Then
                        If Not surchargeloadcategory = boring.Layers(soilLayerIndex1).SoilTypeIndex Then ValidData = False
                    End If


                    If ValidData Then

                        Dim fr As New SeriesTools.DataPoint
                        Dim plFromSpt As Double = EstimatePLfromSPT(Boring_pa.Points(SPTlooop).SPT, pinfo.UnitSystem, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType)

                        If plFromSpt > BinaryResources.GetDouble(8) Then
                            qbr = EstimateBondResistanceFromEQ(EQnum, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SoilType, Soils(boring.Layers(soilLayerIndex1).SoilTypeIndex).SandCharacter, plFromSpt, pinfo)

                        End If

                        If qbr > BinaryResources.GetDouble(8) And plFromSpt > BinaryResources.GetDouble(8) Then
                            fr.Category = boring.Layers(soilLayerIndex1).SoilTypeIndex
                            fr.VAL = qbr
                            fr.OffsetX = boring.X
                            fr.OffsetY = boring.Y
                            fr.OffsetZ = SPTel
                            fr.Thickness = Boring_pa.Points(SPTlooop).Z
                            fr.ItemType = BinaryResources.GetInt(20)
                            fr.Mode = EQnum
                            fr.BoringIndex = BoringIndex

                            Dim sptv As SeriesTools.InputValue
                            sptv.Amount = Boring_pa.Points(SPTlooop).SPT
                            sptv.Type = 0

                            Dim plv As SeriesTools.InputValue
                            plv.Amount = plFromSpt
                            plv.Type = BinaryResources.GetInt(23)

                            fr.Inputs.Add(sptv)
                            fr.Inputs.Add(plv)

                            resfr.Add(fr)
                        End If
                    End If
                End If

            Next

            Return resfr

        End Function

        ''' <summary>
        ''' Returns a limit pressure linear in SPT. Types 0, 3 and 4 divide by GetDouble(97), types
        ''' 1 and 2 divide by GetDouble(96), and type 5 or any other type gives 0. For unit systems
        ''' other than GetInt(3), the value is rescaled by the d ratio of MaterialTable(1) to the
        ''' project's entry. For example, a type 0 layer and a type 4 layer with the same SPT give
        ''' the same limit pressure.
        ''' </summary>
        Public Function EstimatePLfromSPT(ByRef SPT As Double, ByRef UnitSystem As Integer, ByVal Soiltype As Integer) As Double
            Dim ReturnVal As Double
            Select Case Soiltype
                Case 0, 3
                    ReturnVal = SPT / BinaryResources.GetDouble(97)
                Case 1, 2
                    ReturnVal = SPT / BinaryResources.GetDouble(96)
                Case 4
                    ReturnVal = SPT / BinaryResources.GetDouble(97)
                Case 5
            End Select

            Dim UnitConversion As Double = BinaryResources.GetDouble(9)
            If Not UnitSystem = BinaryResources.GetInt(3) Then
                UnitConversion = UnitConversions.MaterialTable(1).d / UnitConversions.MaterialTable(UnitSystem - 1).d
                ReturnVal *= UnitConversion
            End If

            Return ReturnVal


        End Function
        ''' <summary>
        ''' Chooses the bond correlation from EQNumber's offset above GetInt(3334) and maps the soil
        ''' type to that correlation's own class code STC. Offset 0 uses FHWA 2003 for every soil
        ''' type except GetInt(16). Offsets 1 and 2 use Bustamante, 3 and 4 the XP P 94-240 form,
        ''' and 5 and 6 the France project form, with different class maps within each pair. An
        ''' unmapped soil keeps STC at -1, and an offset outside 0 to 6 matches nothing; both cases
        ''' return 0.
        ''' </summary>
        Public Function EstimateBondResistanceFromEQ(ByRef EQNumber As Integer, ByRef Soiltype As Integer, ByRef Sandcharacter As Integer, ByRef Qp As Double, ByRef pinfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim resf As Double

            Select Case EQNumber - BinaryResources.GetInt(3334)
                Case 0
                    If Not Soiltype = BinaryResources.GetInt(16) Then
                        Return Soil_EST_BondPL_FHWA2003(Qp, pinfo.UnitSystem)
                    End If
                Case 1
                    Dim STC As Integer = -1
                    Select Case Soiltype
                        Case 0, 3
                            STC = BinaryResources.GetInt(3)
                        Case 1, 2
                            STC = BinaryResources.GetInt(15)
                        Case 4
                            STC = BinaryResources.GetInt(17)
                        Case 5
                            STC = BinaryResources.GetInt(19)
                    End Select
                    If Not STC < 0 Then
                        resf = Soil_EST_BondPL_Bustamante(Qp, pinfo.UnitSystem, STC)
                    End If
                Case 2
                    Dim STC As Integer = -1
                    Select Case Soiltype
                        Case 0, 3
                            STC = 1
                        Case 1, 2
                            STC = BinaryResources.GetInt(2)
                        Case 4
                            STC = BinaryResources.GetInt(16)
                        Case 5
                            STC = BinaryResources.GetInt(18)
                    End Select
                    If Not STC < 0 Then
                        resf = Soil_EST_BondPL_Bustamante(Qp, pinfo.UnitSystem, STC)
                    End If
                Case 3
                    Dim STC As Integer = -1
                    Select Case Soiltype
                        Case 0
                            STC = BinaryResources.GetInt(15)
                        Case 3
                            STC = BinaryResources.GetInt(2)
                        Case 1, 2
                            STC = BinaryResources.GetInt(15)
                        Case 4
                            STC = BinaryResources.GetInt(2)
                        Case 5
                            STC = BinaryResources.GetInt(3)
                    End Select
                    If Not STC < 0 Then
                        resf = Soil_EST_BondPL_Xp_P_94_240(Qp, pinfo.UnitSystem, STC)
                    End If
                Case 4
                    Dim STC As Integer = -1
                    Select Case Soiltype
                        Case 0
                            STC = BinaryResources.GetInt(15)
                        Case 3
                            STC = 1
                        Case 1, 2
                            STC = BinaryResources.GetInt(15)
                        Case 4
                            STC = BinaryResources.GetInt(2)
                        Case 5
                            STC = BinaryResources.GetInt(3)
                    End Select
                    If Not STC < 0 Then
                        resf = Soil_EST_BondPL_Xp_P_94_240(Qp, pinfo.UnitSystem, STC)
                    End If
                Case 5
                    Dim STC As Integer = -1
                    Select Case Soiltype
                        Case 2
                            STC = 1
                        Case 1
                            STC = BinaryResources.GetInt(3)
                        Case 0, 3
                            STC = BinaryResources.GetInt(2)
                        Case 4
                            STC = BinaryResources.GetInt(15)
                        Case 5
                    End Select
                    ' This guard is STC > 0, so a class of 0 would also skip the call, whereas the
                    ' Bustamante and XP branches reject only negative classes.
                    If STC > 0 Then resf = Soil_EST_BondPL_FranceProject62(Qp, pinfo.UnitSystem, STC)
                Case 6
                    Dim STC As Integer = -1
                    Select Case Soiltype
                        Case 2
                            STC = BinaryResources.GetInt(15)
                        Case 1
                            STC = BinaryResources.GetInt(16)
                        Case 0
                            STC = BinaryResources.GetInt(16)
                        Case 3
                            STC = BinaryResources.GetInt(17)
                        Case 4
                            STC = BinaryResources.GetInt(16)
                        Case 5
                            STC = BinaryResources.GetInt(18)
                    End Select
                    If STC > 0 Then resf = Soil_EST_BondPL_FranceProject62(Qp, pinfo.UnitSystem, STC)
            End Select

            Return resf

        End Function

        ''' <summary>
        ''' Converts the limit pressure into MaterialTable(1) units and applies a*q*(b - q), floored
        ''' at GetDouble(8), then converts back by unit system. Before the floor, the product is
        ''' zero at q = 0 and at q = b, and reaches its extreme at q = b/2. Exceptions are caught
        ''' and ignored, leaving whatever ReturnVal held. Rounding uses the project table entry's o
        ''' digits.
        ''' </summary>
        Public Function Soil_EST_BondPL_FHWA2003(ByRef PL As Double, ByVal USYS As Integer) As Double

            Dim ReturnVal As Double
            Dim qp1 As Double
            Try
                qp1 = PL
                If Not USYS = BinaryResources.GetInt(3) Then qp1 *= UnitConversions.MaterialTable(USYS - 1).d / UnitConversions.MaterialTable(1).d
                ReturnVal = BinaryResources.GetDouble(368) * qp1 * (BinaryResources.GetDouble(92) - qp1)

                ReturnVal = Math.Max(ReturnVal, BinaryResources.GetDouble(8))

                If USYS > BinaryResources.GetInt(3) Then
                    ReturnVal *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(USYS - 1).SectionModulus

                    ' Unit system GetInt(16) gets a further factor GetDouble(426) on top of the
                    ' SectionModulus conversion.
                    If USYS = BinaryResources.GetInt(16) Then
                        ReturnVal *= BinaryResources.GetDouble(426)
                    End If
                ElseIf USYS = 1 Then
                    ReturnVal *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(USYS - 1).SectionModulus
                    ReturnVal *= BinaryResources.GetDouble(86)
                    ReturnVal *= BinaryResources.GetDouble(892)
                End If

            Catch ex As Exception
            End Try
            Return Math.Round(ReturnVal, UnitConversions.MaterialTable(USYS - 1).o)

        End Function
        ''' <summary>
        ''' Converts PL into MaterialTable(1) units, then branches by soil class. Classes 1 to
        ''' GetInt(15) follow qpmax*r*(GetDouble(11) - r), with r = qp1/qbover, and hold at qpmax
        ''' once r reaches GetDouble(9). Classes GetInt(16) and GetInt(17) floor qp1 and take the
        ''' lower of two straight lines. Class GetInt(18) uses one line floored at GetDouble(8), and
        ''' other classes give 0. The result is scaled by GetDouble(86) and converted for the unit
        ''' system.
        ''' </summary>
        Public Function Soil_EST_BondPL_FranceProject62(ByRef PL As Double, ByVal USYS As Integer, ByVal soiltype As Integer) As Double

            Dim ReturnVal As Double
            Dim qp1 As Double
            Try
                qp1 = PL
                If Not USYS = BinaryResources.GetInt(3) Then qp1 *= UnitConversions.MaterialTable(USYS - 1).d / UnitConversions.MaterialTable(1).d

                If soiltype >= 1 And soiltype <= BinaryResources.GetInt(15) Then

                    ' qpmax and qbover are both linear in the class number, so each class has its
                    ' own cap and its own pressure at which the cap is reached.
                    Dim qpmax As Double = soiltype * BinaryResources.GetDouble(1043)
                    Dim qbover As Double = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(17) * soiltype
                    If qp1 / qbover < BinaryResources.GetDouble(9) Then
                        ReturnVal = qpmax * (qp1 / qbover) * (BinaryResources.GetDouble(11) - qp1 / qbover)
                    Else
                        ReturnVal = qpmax
                    End If
                ElseIf soiltype = BinaryResources.GetInt(16) Then
                    qp1 = Math.Max(BinaryResources.GetDouble(82), qp1)
                    ReturnVal = Math.Min((qp1 - BinaryResources.GetDouble(82)) / BinaryResources.GetDouble(690), (qp1 + BinaryResources.GetDouble(2734)) / BinaryResources.GetDouble(135))

                ElseIf soiltype = BinaryResources.GetInt(17) Then
                    qp1 = Math.Max(BinaryResources.GetDouble(9), qp1)
                    ReturnVal = Math.Min((qp1 + BinaryResources.GetDouble(22)) / BinaryResources.GetDouble(690), (qp1 + BinaryResources.GetDouble(15)) / BinaryResources.GetDouble(135))

                ElseIf soiltype = BinaryResources.GetInt(18) Then
                    ReturnVal = Math.Max((qp1 + BinaryResources.GetDouble(22)) / BinaryResources.GetDouble(85), BinaryResources.GetDouble(8))

                End If

                ReturnVal *= BinaryResources.GetDouble(86)
                If USYS > BinaryResources.GetInt(3) Then
                    ReturnVal *= UnitConversions.MaterialTable(1).PressureRatio / UnitConversions.MaterialTable(USYS - 1).PressureRatio

                ElseIf USYS = 1 Then
                    ReturnVal *= BinaryResources.GetDouble(240)
                    ReturnVal *= UnitConversions.MaterialTable(1).d / UnitConversions.MaterialTable(USYS - 1).d * BinaryResources.GetDouble(86)

                End If

            Catch ex As Exception
            End Try

            ' Rounding sits outside the Try, so it applies even when the calculation threw and
            ' ReturnVal kept a partial value.
            Return Math.Round(ReturnVal, UnitConversions.MaterialTable(USYS - 1).o)

        End Function

        ''' <summary>
        ''' Uses the same unit handling as Soil_EST_BondPL_FranceProject62. Classes 1, 2 and 5 to 8
        ''' are linear in qp, classes 3 and 4 are polynomials in powers of qp, and other classes
        ''' give 0.
        ''' </summary>
        Public Function Soil_EST_BondPL_Bustamante(ByRef PL As Double, ByVal USYS As Integer, ByVal soiltype As Integer) As Double

            Dim ReturnVal As Double
            Dim qp As Double
            Try
                qp = PL

                If Not USYS = BinaryResources.GetInt(3) Then qp *= UnitConversions.MaterialTable(USYS - 1).d / UnitConversions.MaterialTable(1).d

                Select Case soiltype
                    Case 1
                        ReturnVal = BinaryResources.GetDouble(16) * qp + BinaryResources.GetDouble(69)
                    Case 2
                        ReturnVal = BinaryResources.GetDouble(16) * qp
                    Case 3
                        ReturnVal = BinaryResources.GetDouble(2935) * qp ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(2936) * qp ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(2937) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(2938) * qp + BinaryResources.GetDouble(2939)
                    Case 4
                        ReturnVal = BinaryResources.GetDouble(2940) * qp ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(2941) * qp ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(2942) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(2943) * qp - BinaryResources.GetDouble(480)
                    Case 5
                        ReturnVal = BinaryResources.GetDouble(2944) * qp + BinaryResources.GetDouble(2945)
                    Case 6
                        ReturnVal = BinaryResources.GetDouble(2946) * qp + BinaryResources.GetDouble(2947)
                    Case 7
                        ReturnVal = BinaryResources.GetDouble(2948) * qp + BinaryResources.GetDouble(2949)
                    Case 8
                        ReturnVal = BinaryResources.GetDouble(2950) * qp + BinaryResources.GetDouble(2951)
                End Select


                ReturnVal *= BinaryResources.GetDouble(86)
                If USYS > BinaryResources.GetInt(3) Then
                    ReturnVal *= UnitConversions.MaterialTable(1).PressureRatio / UnitConversions.MaterialTable(USYS - 1).PressureRatio
                ElseIf USYS = 1 Then
                    ReturnVal *= BinaryResources.GetDouble(240)
                    ReturnVal *= UnitConversions.MaterialTable(1).d / UnitConversions.MaterialTable(USYS - 1).d * BinaryResources.GetDouble(86)
                End If

            Catch ex As Exception
            End Try


            Return Math.Round(ReturnVal, UnitConversions.MaterialTable(USYS - 1).o)

        End Function
        ''' <summary>
        ''' Caps qp per class before applying a*qp^p + b*qp, so any pressure above a class's cap
        ''' gives that cap's value. Classes outside 1 to 6 give 0. Unit handling and rounding follow
        ''' Soil_EST_BondPL_Bustamante.
        ''' </summary>
        Public Function Soil_EST_BondPL_Xp_P_94_240(ByRef PL As Double, ByVal USYS As Integer, ByVal soiltype As Integer) As Double

            Dim ReturnVal As Double
            Dim qp As Double
            Try
                qp = PL
                If Not USYS = BinaryResources.GetInt(3) Then qp *= UnitConversions.MaterialTable(USYS - 1).d / UnitConversions.MaterialTable(1).d

                Select Case soiltype
                    Case 1
                        qp = Math.Min(qp, BinaryResources.GetDouble(2952))
                        ReturnVal = BinaryResources.GetDouble(2953) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(2954) * qp
                    Case 2
                        qp = Math.Min(qp, BinaryResources.GetDouble(60))
                        ReturnVal = BinaryResources.GetDouble(2955) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1644) * qp
                    Case 3
                        qp = Math.Min(qp, BinaryResources.GetDouble(15))
                        ReturnVal = BinaryResources.GetDouble(2956) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1881) * qp
                    Case 4
                        qp = Math.Min(qp, BinaryResources.GetDouble(43))
                        ReturnVal = BinaryResources.GetDouble(2957) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(2958) * qp
                    Case 5
                        qp = Math.Min(qp, BinaryResources.GetDouble(43))
                        ReturnVal = BinaryResources.GetDouble(2959) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(2960) * qp
                    Case 6
                        qp = Math.Min(qp, BinaryResources.GetDouble(15))
                        ReturnVal = BinaryResources.GetDouble(2961) * qp ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(2962) * qp
                End Select

                ReturnVal *= BinaryResources.GetDouble(86)
                If USYS > BinaryResources.GetInt(3) Then
                    ReturnVal *= UnitConversions.MaterialTable(1).PressureRatio / UnitConversions.MaterialTable(USYS - 1).PressureRatio
                ElseIf USYS = 1 Then
                    ReturnVal *= BinaryResources.GetDouble(240)
                    ReturnVal *= UnitConversions.MaterialTable(1).d / UnitConversions.MaterialTable(USYS - 1).d * BinaryResources.GetDouble(86)
                End If

            Catch ex As Exception
            End Try

            Return Math.Round(ReturnVal, UnitConversions.MaterialTable(USYS - 1).o)

        End Function


#End Region

    End Class


End Module
