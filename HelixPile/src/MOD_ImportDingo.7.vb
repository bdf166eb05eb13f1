' Turns parsed site-investigation data into the project's analysis records, and splits
' comma-separated table text into rows. SPT rows read from a data table by
' ConvertTableToSPTResults become DingoSPTResult objects, which ParseSPTDataFromDingo groups by
' location into borehole records. ImportCPTrecordsToDeepFND rebuilds P3.CptRecords from the CPT
' points. HandleCPTlogSoilCreation then processes those soundings and links design sections to
' them by name, and AddDesignSectionStagesForCPTmethods reads that link to add analysis stages.
' Triaxial tests become undrained-strength profiles per location. ParseTable reads each line
' through TryParseCSVLine, which falls back to ParseComplexCSVLine when the library parser throws.
Imports System.Text

Imports Clipper2Lib.Clipper
Imports Clipper2Lib.ClipperCore
Imports System.IO.StringReader
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop


Partial Module MOD_ImportDingo
    ' the CPT method codes the settings hold (HelicalSettings.CPT_fsSideMethod / CPT_TipMethod:
    ' 0/1 LCPC, 2 FHWA, 3 EC7, 4 LCPC 1982, 5 Eslami-Fellenius, 6 ductile iron, 7 Bustamante)
    Public Enum CPTmethodsEnum
        ''' <summary>
        ''' Only the three codes that AddDesignSectionStagesForCPTmethods assigns have members here;
        ''' the other codes in the list above are not named.
        ''' </summary>
        EC7_Method = 3
        Eslami_Fellenius = 5
        LCPC_BustamanteDoix = 7
    End Enum
    ' the drilling fluid codes RecognizeDrillingFluid gives (Water=0, Bentonite=1, Polymer=2)
    Public Enum DrillingFluidType
        Water = 0
        Bentonite = 1
        Polymer = 2
    End Enum
    ' CPT_TipSearchMethod: 0 none, 1 manual, 2 Eslami-Fellenius, 3 FHWA (minimum over the 8D/0.7-4D range)
    Public Enum CPTtipSearchMethodEnum
        ''' <summary>
        ''' Only code 3 is named, the tip search method every stage added by
        ''' AddDesignSectionStagesForCPTmethods is given.
        ''' </summary>
        AutomaticMinOverDefinedRange = 3
    End Enum

#Region "Dingo Parsers"

    Partial Public Class DingoImporter
        ''' <summary>
        ''' Builds one borehole per distinct LocationId, with samples sorted by depth and blow
        ''' counts split into three increments. It writes flipped depths back into the input
        ''' DingoSPTResult objects, so callers see the changed values afterwards.
        ''' </summary>
        Public Function ParseSPTDataFromDingo(ByVal dingoSPTResults As List(Of DingoSPTResult)) As List(Of SptAnalysis.BoringRecord)
            Dim boreholes As New List(Of SptAnalysis.BoringRecord)

            ' Group SPT results by location ID
            Dim groupedResults = dingoSPTResults.GroupBy(Function(s) s.LocationId)

            ' Convert each group into a SPT_Record object
            For Each group In groupedResults
                Dim locationName As String = group.Key
                ' Results whose location id is blank are dropped here, along with all their
                ' samples.
                If String.IsNullOrWhiteSpace(locationName) Then Continue For

                ' Create a new SPT_Record object for each borehole
                Dim borehole As New SptAnalysis.BoringRecord()

                ' The SPT rows carry no borehole header data, so every borehole gets fixed
                ' placeholders: current time, "Unknown" operator and company, water and top
                ' elevation 0, efficiency 70 and a motorized hammer.
                borehole.Name = locationName
                borehole.MyDate = DateTime.Now
                borehole.MyOperator = "Unknown"
                borehole.MyCompany = "Unknown"
                borehole.WaterEL = 0
                borehole.nEfficiency = 70
                borehole.TopEL = 0
                borehole.IsTexasCone = False
                borehole.HammerType = SptHammerTypeEnum.Motorized

                ' Order samples by depth
                Dim orderedResults = (From s In group
                                      Order By s.Depth).ToList()

                ' small check to ensure that depths are positive
                If orderedResults.Count > 0 AndAlso orderedResults(0).Depth < 0 Then
                    ' Ensure all depths are positive
                    Dim LastDepth As Double = orderedResults(orderedResults.Count - 1).Depth
                    ' Each depth becomes the largest depth minus itself. Example: sorted -3 and -1
                    ' give LastDepth -1, so they become 2 and 0; the list then runs from 2 down to
                    ' 0, not ascending.
                    For Each s In orderedResults
                        s.Depth = LastDepth - s.Depth  ' Convert negative depths to positive
                    Next
                End If

                ' One point per sample; no sample is skipped below, so Points and orderedResults
                ' stay the same length.
                ReDim borehole.Points(orderedResults.Count - 1)

                ' Create a new SPT_Point object for each sample
                For i = 0 To orderedResults.Count - 1
                    Dim point As New SptAnalysis.SPT_Point()
                    ' A missing depth or test value becomes 0.
                    point.Z = If(orderedResults(i).Depth, 0)
                    point.SPT = If(orderedResults(i).TestValue, 0)

                    ' Try to parse the main drive values
                    If Not String.IsNullOrEmpty(orderedResults(i).MainDrive) Then
                        ' Parse comma-separated values like "1, 3, 3"
                        Dim driveSegments = orderedResults(i).MainDrive.Split(","c)

                        ' Only the first three segments are read; a segment that fails to parse
                        ' leaves 0 in its increment, since TryParse writes 0 on failure.
                        If driveSegments.Length >= 3 Then
                            ' We have specific SPT1, SPT2, SPT3 values
                            Integer.TryParse(driveSegments(0).Trim(), point.SPT1)
                            Integer.TryParse(driveSegments(1).Trim(), point.SPT2)
                            Integer.TryParse(driveSegments(2).Trim(), point.SPT3)
                        Else
                            ' Single value or less than 3 values - distribute the total SPT
                            Dim totalSPT = 0
                            ' A single total is split so the increments add back up to it: 10
                            ' gives 3, 3 and 4. Exactly two segments match neither case, so the
                            ' increments are left as the new point holds them.
                            If driveSegments.Length = 1 AndAlso Integer.TryParse(driveSegments(0).Trim(), totalSPT) Then
                                point.SPT1 = totalSPT \ 3
                                point.SPT2 = totalSPT \ 3
                                point.SPT3 = totalSPT - (point.SPT1 + point.SPT2)
                            End If
                        End If
                    Else
                        ' No drive information - distribute the total SPT value equally
                        Dim totalSPT = CInt(point.SPT)
                        point.SPT1 = totalSPT \ 3
                        point.SPT2 = totalSPT \ 3
                        point.SPT3 = totalSPT - (point.SPT1 + point.SPT2)
                    End If

                    ' Set default values for RQD and REC (not typically in SPT data)
                    point.RQD = 0
                    point.REC = 0

                    borehole.Points(i) = point
                Next

                boreholes.Add(borehole)
            Next

            Return boreholes
        End Function

        ''' <summary>
        ''' Maps each row's LOCA_ID, ISPT_TOP, ISPT_CORR and ISPT_SPTN columns into a
        ''' DingoSPTResult; a value that doesn't parse leaves its field unset rather than failing
        ''' the row.
        ''' </summary>
        Public Function ConvertTableToSPTResults(ByVal tableData As Microsoft.Office.Interop.Excel.DataTable) As List(Of DingoSPTResult)
            Dim SPTresults As New List(Of DingoSPTResult)

            For Each row As DataRow In tableData.Rows
                Dim DSPT As New DingoSPTResult

                ' A blank id is kept here but the whole result is later dropped by
                ' ParseSPTDataFromDingo.
                DSPT.LocationId = row("LOCA_ID").ToString()

                Dim depth As Double
                If Double.TryParse(row("ISPT_TOP").ToString(), depth) Then
                    DSPT.Depth = depth
                End If

                Dim correctedSpt As Double
                If Double.TryParse(row("ISPT_CORR").ToString(), correctedSpt) Then
                    DSPT.CorrectedValue = correctedSpt
                End If

                Dim actualSpt As Integer
                ' Integer parsing means a value written with a decimal point, such as "12.0",
                ' fails and leaves TestValue unset.
                If Integer.TryParse(row("ISPT_SPTN").ToString(), actualSpt) Then
                    DSPT.TestValue = actualSpt
                End If

                ' Empty drive strings make ParseSPTDataFromDingo split TestValue into three equal
                ' increments.
                DSPT.SeatingDrive = ""
                DSPT.MainDrive = ""
                DSPT.Remarks = ""

                SPTresults.Add(DSPT)
            Next

            Return SPTresults
        End Function


        ''' <summary>
        ''' Rebuilds P3.CptRecords as one sounding per location, one log point per sorted CPT point.
        ''' Earlier records are cleared first, so an import with no CPT points leaves the list
        ''' empty.
        ''' </summary>
        Public Sub ImportCPTrecordsToDeepFND(ByRef d As DingoFile,
                                             ByRef P3 As CountryLookup.ProjectModel)
            If P3.CptRecords Is Nothing Then
                P3.CptRecords = New List(Of CptAnalysis.CptSounding)
            Else
                P3.CptRecords.Clear()
            End If
            ' Process CPT points
            If d.CPTPoints Is Nothing OrElse d.CPTPoints.Count = 0 Then Exit Sub

            ' Group CPT points by location ID
            Dim groupedCptPoints = d.CPTPoints.GroupBy(Function(p) p.LocationId)

            ' Get global ground water level if available

            Dim GWL As Double = 0
            ' This level, or 0 without one, becomes each sounding's WaterDepth; the stress
            ' estimate further down uses 3 instead when the level is missing.
            If d.ProjectInfo IsNot Nothing AndAlso d.ProjectInfo.GroundWaterLevel.HasValue Then
                GWL = d.ProjectInfo.GroundWaterLevel.Value
            End If


            For Each group In groupedCptPoints
                Dim locationName As String = group.Key
                If String.IsNullOrWhiteSpace(locationName) Then Continue For
                ' Create a new CPT log
                Dim myCPT As New CptAnalysis.CptSounding(2)
                myCPT.Name = locationName
                myCPT.WaterDepth = 0
                ' Every imported sounding gets the same bearing capacity factor of 15.
                myCPT.BearingCapacityFactor = 15

                ' Sort points by depth
                Dim sortedPoints = (From p In group
                                    Order By p.Depth).ToList()

                ' Overrides the WaterDepth of 0 set just above.
                myCPT.WaterDepth = GWL

                ' Ground level from the location, otherwise from the project reference
                Dim EL As Double = 0 ' default ground level

                ' Find location data for elevation
                Dim location As DingoLocation = d.Locations.Find(Function(L) L.Id = locationName)

                ' A ground level that is present but doesn't parse gives 0, not the project
                ' reference, because TryParse writes 0 on failure.
                If location IsNot Nothing AndAlso Not String.IsNullOrEmpty(location.GroundLevel) Then
                    ' If ground level is defined in location, use it
                    Double.TryParse(location.GroundLevel, EL)
                ElseIf d.ProjectInfo IsNot Nothing AndAlso d.ProjectInfo.Reference IsNot Nothing Then
                    Double.TryParse(d.ProjectInfo.Reference, EL)
                End If
                myCPT.CoordinateZ = EL

                ' Create samples for CPT log
                ReDim myCPT.LogPoints(sortedPoints.Count - 1)

                For i As Integer = 0 To sortedPoints.Count - 1
                    Dim point = sortedPoints(i)

                    ' Skip if essential data is missing
                    If Not point.Depth.HasValue OrElse Not point.QtValue.HasValue Then
                        If Not point.QcValue.HasValue Then
                            Continue For
                        End If
                    End If

                    myCPT.LogPoints(i) = New CptAnalysis.SoilLayer2()
                    myCPT.LogPoints(i).Correlations = New CptAnalysis.CptSample

                    ' Map  CPT values
                    If point.QcValue.HasValue Then myCPT.LogPoints(i).Correlations.ConeResistance = point.QcValue.Value
                    myCPT.LogPoints(i).Correlations.SleeveFriction = If(point.FsValue.HasValue, point.FsValue.Value, 0)
                    myCPT.LogPoints(i).Correlations.qt = If(point.QtValue.HasValue, point.QtValue.Value, 0)
                    ' Pore pressure is taken from u2 first, then u0, then u1, and is 0 when none
                    ' is given.
                    myCPT.LogPoints(i).Correlations.PoreWaterPressure = If(point.U2Value.HasValue, point.U2Value.Value, 0)
                    If Not point.U2Value.HasValue Then
                        If point.U0Value.HasValue Then
                            myCPT.LogPoints(i).Correlations.PoreWaterPressure = point.U0Value.Value
                        ElseIf point.U1Value.HasValue Then
                            myCPT.LogPoints(i).Correlations.PoreWaterPressure = point.U1Value.Value
                        End If
                    End If


                    ' Handle qc calculation
                    If point.QcValue.HasValue Then
                        myCPT.LogPoints(i).Correlations.ConeResistance = point.QcValue.Value
                    Else
                        ' Without measured qc it is derived from qt and the pore pressure with the
                        ' factor 0.775, the same factor the reverse qt calculation below uses, so
                        ' either value can be filled from the other.
                        myCPT.LogPoints(i).Correlations.ConeResistance = CptAnalysis.SoilLayer2.Calculate_qc(myCPT.LogPoints(i).Correlations.qt, myCPT.LogPoints(i).Correlations.PoreWaterPressure, 0.775)
                    End If

                    ' Set depth
                    myCPT.LogPoints(i).StartDepth = point.Depth.Value
                    myCPT.LogPoints(i).EndDepth = point.Depth.Value ' Will be updated when we sort the next point

                    myCPT.LogPoints(i).ConvertUnitsFromImportToLocal(0, 4, 0, 4, P3.GeneralInfo)
                    ' Calculate end depth based on next point or interval
                    If i > 0 AndAlso myCPT.LogPoints(i - 1) IsNot Nothing Then
                        ' Each sample ends where the next begins; one before a skipped point keeps
                        ' EndDepth equal to StartDepth, and so does the last one unless the block
                        ' after the loop extends it.
                        myCPT.LogPoints(i - 1).EndDepth = myCPT.LogPoints(i).StartDepth
                    End If

                    ' Handle friction ratio (Rf)
                    If point.RfValue.HasValue Then
                        myCPT.LogPoints(i).Correlations.FrictionRatio = point.RfValue.Value
                    ElseIf myCPT.LogPoints(i).Correlations.ConeResistance > 0 Then
                        myCPT.LogPoints(i).Correlations.FrictionRatio = (myCPT.LogPoints(i).Correlations.SleeveFriction / myCPT.LogPoints(i).Correlations.ConeResistance) * 100
                    End If

                    ' Handle qt calculation if needed
                    If Not point.QtValue.HasValue Then
                        myCPT.LogPoints(i).Correlations.qt = CptAnalysis.SoilLayer2.Calculate_qt(myCPT.LogPoints(i).Correlations.ConeResistance, myCPT.LogPoints(i).Correlations.PoreWaterPressure, 0.775)
                    End If

                    ' Process the data point to calculate soil properties
                    Dim ActualDepth As Double = point.Depth
                    ' Depth of water for the stress estimate; 3 is used when the project has no
                    ' ground water level.
                    Dim GW As Double = 3
                    If d.ProjectInfo.GroundWaterLevel.HasValue Then
                        GW = d.ProjectInfo.GroundWaterLevel.Value
                    End If

                    ' Default estimates for total and effective vertical stress
                    Dim TotalStresses As Double = 19 * ActualDepth
                    Dim EffectiveStresses As Double = TotalStresses - 10 * Math.Max(0, ActualDepth - GW)
                    myCPT.LogPoints(i).SVt = TotalStresses
                    myCPT.LogPoints(i).SVeffect = EffectiveStresses
                    myCPT.LogPoints(i).Ustatic = 10 * Math.Max(0, ActualDepth - GW)
                    ' A failure while processing a point is only written to the console; the point
                    ' stays in LogPoints with the values set so far.
                    Try
                        Dim NetArea As Double = 10 'does not really matter in this case
                        Dim Igw As Double = 15
                        myCPT.LogPoints(i).ProcessDataPoint(myCPT.LogPoints(i).Correlations,
                                                          EffectiveStresses, TotalStresses,
                                                          P3.GeneralInfo,
                                                          NetArea, Igw)
                    Catch ex As Exception
                        Console.WriteLine("Error processing CPT data point: " & ex.Message)
                    End Try

                Next

                ' Set the test depth based on the last sample
                If myCPT.LogPoints.Count > 2 AndAlso myCPT.LogPoints(myCPT.LogPoints.Count - 1) IsNot Nothing AndAlso myCPT.LogPoints(myCPT.LogPoints.Count - 2) IsNot Nothing Then
                    Dim lastIndex As Integer = myCPT.LogPoints.Count - 1
                    ' Calculate a reasonable end depth for the last sample
                    Dim deltaZ As Double = myCPT.LogPoints(lastIndex).StartDepth - myCPT.LogPoints(lastIndex - 1).StartDepth
                    myCPT.LogPoints(lastIndex).EndDepth = myCPT.LogPoints(lastIndex).StartDepth + deltaZ

                    ' Set the test depth to the end of the last interval
                    myCPT.Test_Depth = myCPT.LogPoints(lastIndex).EndDepth
                End If


                ' Add to project if we have samples
                If myCPT.LogPoints.Length > 0 Then
                    P3.CptRecords.Add(myCPT)
                End If
            Next


        End Sub

        ''' <summary>
        ''' Chooses between automatic processing of the imported soundings and the FRM_CPT2 form,
        ''' then links design sections to soundings. Automatic processing is only used when asked
        ''' for and the project has a global ground water level.
        ''' </summary>
        Private Sub HandleCPTlogSoilCreation(ByRef d As DingoFile, ByRef P3 As CountryLookup.ProjectModel, Optional AutomaticGeneration As Boolean = True)
            If P3.CptRecords Is Nothing OrElse P3.CptRecords.Count = 0 Then Exit Sub

            Dim ShouldAutoGenerate As Boolean = AutomaticGeneration
            If ShouldAutoGenerate Then
                If Not d.ProjectInfo.GroundWaterLevel.HasValue Then
                    ShouldAutoGenerate = False ' If no global GWL is set, do not auto-generate
                End If
            End If

            Dim DoneCPTprocessing As Boolean = False
            If Not ShouldAutoGenerate Then
                Dim fRM_CPT = New FRM_CPT2(0)
                ' With the form route, section linking runs only when GetvaluesB returns True.
                If fRM_CPT.GetvaluesB Then DoneCPTprocessing = True
            Else
                P3.ImportCPTautomaticIntoProject(0)
                DoneCPTprocessing = True
            End If

            ' Assign CPT index to design sections
            If P3.CptRecords.Count > 0 And DoneCPTprocessing Then
                ' The index is the log's position in P3.CptRecords, so reordering or removing logs
                ' afterwards leaves section indices pointing at a different log.
                Dim AddedCPTindex As Integer = -1
                For Each myCPT In P3.CptRecords
                    AddedCPTindex += 1
                    For Each section In P3.DesignSections
                        ' Matching is a case-insensitive substring test, so one section can match
                        ' several soundings and keeps the last in list order: a section "BH10
                        ' pier" contains both "BH1" and "BH10".
                        If section.Name.ToLower.Contains(myCPT.Name.ToLower) Then
                            section.CPTindex = AddedCPTindex
                        End If
                    Next
                Next
            End If

        End Sub

        ''' <summary>
        ''' For each section linked to an existing sounding with log points, appends three stages in
        ''' the order Eslami-Fellenius, LCPC and EC7, each with tip search code 3 and a geometric
        ''' average tip. Calling it again appends three more per section.
        ''' </summary>
        Public Shared Sub AddDesignSectionStagesForCPTmethods(ByRef P3 As CountryLookup.ProjectModel)
            For Each section In P3.DesignSections
                If section.CPTindex >= 0 Then
                    ' An index past the end of P3.CptRecords is cleared to -1 so that section gets
                    ' no CPT stages.
                    If section.CPTindex > P3.CptRecords.Count - 1 Then
                        section.CPTindex = -1 ' Invalid CPT index, reset it
                    Else
                        Dim CPT = P3.CptRecords(section.CPTindex)
                        ' GetUpperBound(0) >= 0 only requires at least one slot, even if it holds
                        ' Nothing.
                        If CPT.LogPoints IsNot Nothing AndAlso CPT.LogPoints.GetUpperBound(0) >= 0 Then
                            Dim currentStageCount = section.GetNumberOfStages
                            ' The new stage is addressed at the old count plus one, and its name
                            ' is prefixed to whatever name AddStage gave it.
                            section.AddStage(section.Stages, currentStageCount + 1)
                            currentStageCount += 1
                            section.Stages(currentStageCount).Name = "CPT Eslami - " & section.Stages(currentStageCount).Name
                            section.Stages(currentStageCount).GeneralInfo.CPT_fsSideMethod = CPTmethodsEnum.Eslami_Fellenius
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipMethod = CPTmethodsEnum.Eslami_Fellenius
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipSearchMethod = CPTtipSearchMethodEnum.AutomaticMinOverDefinedRange
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipUseGeometricAverage = True

                            section.AddStage(section.Stages, currentStageCount + 1)
                            currentStageCount += 1
                            section.Stages(currentStageCount).Name = "CPT LCPC - " & section.Stages(currentStageCount).Name
                            section.Stages(currentStageCount).GeneralInfo.CPT_fsSideMethod = CPTmethodsEnum.LCPC_BustamanteDoix
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipMethod = CPTmethodsEnum.LCPC_BustamanteDoix
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipSearchMethod = CPTtipSearchMethodEnum.AutomaticMinOverDefinedRange
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipUseGeometricAverage = True

                            section.AddStage(section.Stages, currentStageCount + 1)
                            currentStageCount += 1
                            section.Stages(currentStageCount).Name = "CPT EC7 - " & section.Stages(currentStageCount).Name
                            section.Stages(currentStageCount).GeneralInfo.CPT_fsSideMethod = CPTmethodsEnum.EC7_Method
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipMethod = CPTmethodsEnum.EC7_Method
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipSearchMethod = CPTtipSearchMethodEnum.AutomaticMinOverDefinedRange
                            section.Stages(currentStageCount).GeneralInfo.CPT_TipUseGeometricAverage = True
                        End If
                    End If
                End If

            Next
        End Sub

        Public Sub ImportTriaxialTests(ByRef d As DingoFile,
                                       ByRef P3 As CountryLookup.ProjectModel)
            ' The old profiles are replaced before any check, so an import without triaxial tests,
            ' or one whose parsing throws, leaves P3.SuProfiles as an empty list.
            P3.SuProfiles = New List(Of ProfileStore.Profile)
            ' Import Triaxial Test results to SuProfile
            If d.TriaxialTests Is Nothing OrElse d.TriaxialTests.Count = 0 Then Exit Sub
            Try
                P3.SuProfiles = ParseTriaxialTestDataFromDingo(d.TriaxialTests, d)

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds one undrained-strength profile per location, turning each sample depth into an
        ''' elevation below the project reference. Like the SPT parser it flips negative depths in
        ''' place on the input objects.
        ''' </summary>
        Public Function ParseTriaxialTestDataFromDingo(ByVal dingoTriaxialResults As List(Of DingoTriaxialTest), ByRef d As DingoFile) As List(Of ProfileStore.Profile)
            Dim LocationsReference As Double = 0
            If d.ProjectInfo IsNot Nothing Then
                If d.ProjectInfo.Reference IsNot Nothing Then
                    ' Reference is converted to a number here; a value that can't convert throws,
                    ' and ImportTriaxialTests catches that.
                    LocationsReference = d.ProjectInfo.Reference
                End If
            End If

            Dim SuProfiles As New List(Of ProfileStore.Profile)

            ' Group samples by location ID
            Dim groupedResults = dingoTriaxialResults.GroupBy(Function(s) s.LocationId)
            ' Convert each group into a sample profile object
            For Each group In groupedResults
                Dim locationName As String = group.Key
                If String.IsNullOrWhiteSpace(locationName) Then Continue For

                ' Create a new profile for each borehole
                Dim SuProfile As New ProfileStore.Profile(True)
                SuProfile.Name = locationName


                ' Order samples by depth
                Dim orderedResults = (From s In group
                                      Order By s.Depth).ToList()

                ' small check to ensure that depths are positive
                If orderedResults.Count > 0 AndAlso orderedResults(0).Depth < 0 Then
                    ' Ensure all depths are positive
                    Dim LastDepth As Double = orderedResults(orderedResults.Count - 1).Depth
                    For Each s In orderedResults
                        s.Depth = LastDepth - s.Depth  ' Convert negative depths to positive
                    Next
                End If

                ' Create a new SuProfilePoint object for each sample
                For i = 0 To orderedResults.Count - 1
                    Dim point As New ProfileStore.ProfilePoint()

                    ' Samples without undrained strength are left out; a location whose samples
                    ' all lack it still gets an empty profile. Elevation is reference minus depth,
                    ' e.g. reference 12.5 and depth 3 give 9.5.
                    If orderedResults(i).UndrainedShearStrength.HasValue Then
                        point.Elevation = LocationsReference - orderedResults(i).Depth
                        point.SuValue = orderedResults(i).UndrainedShearStrength
                        SuProfile.Points.Add(point)
                    End If
                Next
                SuProfiles.Add(SuProfile)
            Next

            Return SuProfiles
        End Function

        ''' <summary>
        ''' Blank lines are removed first; of the rest, the first line is not read here, the next
        ''' three give headers, field ids and units, and every later line becomes a row keyed by
        ''' field id.
        ''' </summary>
        Private Function ParseTable(ByVal tableLines As String(), ByVal tableName As String) As DingoDataTable
            Dim table As New DingoDataTable()
            table.TableName = tableName

            ' Keep only the non-empty lines
            Dim lines As New List(Of String)
            Dim headers As String()
            Dim fieldIds As String()
            Dim units As String()
            For Each line As String In tableLines
                If Not String.IsNullOrWhiteSpace(line) Then lines.Add(line)
            Next

            ' With fewer than four non-blank lines only TableName is set; Headers, FieldIds and
            ' Units are left unset.
            If lines.Count < 4 Then
                Return table
            Else
                ' These three lines are parsed outside the row Try, so a line neither parser can
                ' read throws out of ParseTable.
                headers = TryParseCSVLine(lines(1))
                fieldIds = TryParseCSVLine(lines(2))
                units = TryParseCSVLine(lines(3))
                table.Headers = headers
                table.FieldIds = fieldIds
                table.Units = units

                ' Data rows start after the header, field id and unit lines
                For i As Integer = 4 To lines.Count - 1
                    Try
                        Dim values As String() = TryParseCSVLine(lines(i))
                        Dim row As New Dictionary(Of String, String)
                        ' Values beyond the field ids, and ids beyond the values, are dropped: ids
                        ' A, B, C with values 1, 2 give {A:1, B:2} with no C key. Empty ids are
                        ' skipped and a repeated id keeps its last value.
                        For j As Integer = 0 To Math.Min(fieldIds.Length, values.Length) - 1
                            If Not String.IsNullOrEmpty(fieldIds(j)) Then
                                row(fieldIds(j)) = If(j < values.Length, values(j), "")
                            End If
                        Next
                        ' A row that fails to parse is skipped silently while the remaining rows
                        ' are still read.
                        table.Rows.Add(row)
                    Catch ex As Exception

                    End Try
                Next
                Return table
            End If
        End Function

        ''' <summary>
        ''' Reads one line with the library's delimited parser, honouring quoted fields; an empty
        ''' line gives an empty array.
        ''' </summary>
        Private Function ParseCSVLine(ByVal line As String) As String()
            Using parser As New FileIO.TextFieldParser(New IO.StringReader(line))
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                If parser.EndOfData Then Return New String() {}
                Return parser.ReadFields()
            End Using
        End Function

        ''' <summary>
        ''' Splits on commas outside quotes, dropping the quote characters that open and close a
        ''' quoted part, so a,"b,c",d gives a, b,c and d. An empty line gives one empty field, and a
        ''' trailing comma adds an empty last field.
        ''' </summary>
        Private Function ParseComplexCSVLine(ByVal line As String) As String()
            Dim fields As New List(Of String)
            Dim currentField As New StringBuilder()
            Dim inQuotes As Boolean = False
            Dim i As Integer
            Dim c As Char
            For i = 0 To line.Length - 1
                c = line(i)
                ' A doubled quote appends one literal quote whether or not the parser is inside
                ' quotes, and does not toggle the quoted state.
                If c = """"c Then
                    If i < line.Length - 1 AndAlso line(i + 1) = """"c Then
                        ' Escaped quote
                        currentField.Append(c)
                        ' Advancing i here makes the loop step past the second quote of the pair.
                        i += 1
                    Else
                        inQuotes = Not inQuotes
                    End If
                ElseIf c = ","c AndAlso Not inQuotes Then
                    fields.Add(currentField.ToString())
                    currentField.Clear()
                Else
                    currentField.Append(c)
                End If
            Next
            fields.Add(currentField.ToString())

            ' Remove surrounding quotes
            For j As Integer = 0 To fields.Count - 1
                Dim field As String = fields(j)
                If field.Length >= 2 AndAlso field.StartsWith("""") AndAlso field.EndsWith("""") Then
                    fields(j) = field.Substring(1, field.Length - 2)
                End If
            Next
            Return fields.ToArray()
        End Function

        ''' <summary>
        ''' Uses the library parser first and, if it throws, the manual splitter; when both throw it
        ''' logs both messages and throws with the line text. ParseTable swallows that for data rows
        ''' but not for its three header lines.
        ''' </summary>
        Private Function TryParseCSVLine(ByVal line As String) As String()
            Try
                Using parser As New FileIO.TextFieldParser(New IO.StringReader(line))
                    parser.TextFieldType = FileIO.FieldType.Delimited
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = True
                    ' An empty line gives an empty array here, while the fallback parser would
                    ' give one empty field.
                    If parser.EndOfData Then Return New String() {}
                    Return parser.ReadFields()
                End Using
            Catch ex As Exception
                ' Fall back to the manual parser
                Try
                    Return ParseComplexCSVLine(line)
                Catch ex2 As Exception
                    Console.WriteLine("Primary parsing error: " & ex.Message)
                    Console.WriteLine("Secondary parsing error: " & ex2.Message)
                    Throw New Exception("Failed to parse CSV line using both methods: " & line, ex2)
                End Try
            End Try
        End Function

    End Class

#End Region ' Dingo Parsers

End Module
