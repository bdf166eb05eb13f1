' Reads every .json file in one directory and flattens each through DeepFNDDataFlattener into
' named DataTables. It appends their rows into a fixed set of consolidated tables, tagging each
' row with the file it came from. A second stage picks one of three dataset builders by task name.
' Each builder walks a driving table and joins the other tables on PileNumber and LoadTestNo
' through DataTable.Select, producing one wide row per driving row. SafeDouble and SafeAdd turn
' missing or unparsable cells into NaN or zero so that aggregates can skip them.
' ProcessDirectoryToSingleFile chains consolidation, dataset building and CSV export in that
' order, and every member is Shared, so no state is kept between calls.
Imports System.IO

''' <summary>
''' The consolidated dictionary returned by ProcessMultipleJSONFiles is the only data handed from
''' the merge stage to the dataset builders; its keys are the contract between them.
''' </summary>
Public Class BatchDeepFNDProcessor

    ''' <summary>
    ''' Process all JSON files in a directory and consolidate into one ML-ready dataset
    ''' </summary>
    Public Shared Function ProcessMultipleJSONFiles(jsonDirectory As String) As Dictionary(Of String, DataTable)
        ' Any exception outside the per-file handler, such as a missing directory in GetFiles, is
        ' rethrown as a plain Exception that carries only the message text.
        Try
            ' ایجاد جداول نهایی برای تجمیع داده‌ها
            Dim consolidatedTables As New Dictionary(Of String, DataTable)

            ' ایجاد جداول اصلی
            consolidatedTables.Add("Projects", CreateProjectsTable())
            consolidatedTables.Add("DesignSections", CreateDesignSectionsTable())
            consolidatedTables.Add("Piles", CreatePilesTable())
            consolidatedTables.Add("SoilLayers", CreateSoilLayersTable())
            consolidatedTables.Add("Stages", CreateStagesTable())
            consolidatedTables.Add("LoadTests", CreateLoadTestsTable())
            consolidatedTables.Add("LoadDisplacement", CreateLoadDisplacementTable())
            consolidatedTables.Add("SettlementReadings", CreateSettlementTable())
            consolidatedTables.Add("AnalysisResults", CreateAnalysisResultsTable())
            ' TestSoilLayers reuses the soil layer schema, so its DataTable is also named
            ' SoilLayers even though its dictionary key differs.
            consolidatedTables.Add("TestSoilLayers", CreateSoilLayersTable())

            ' دریافت لیست فایل‌های JSON
            Dim jsonFiles = Directory.GetFiles(jsonDirectory, "*.json", SearchOption.TopDirectoryOnly)

            Console.WriteLine($"Found {jsonFiles.Length} JSON files to process")

            Dim successCount As Integer = 0
            Dim errorCount As Integer = 0

            ' پردازش هر فایل JSON
            For Each jsonFile In jsonFiles
                ' Each file gets its own handler, so one bad file is counted and skipped while the
                ' rest still load. Rows that file merged before the exception stay in the tables.
                Try
                    Console.WriteLine($"Processing: {Path.GetFileName(jsonFile)}")

                    ' فلت کردن فایل JSON فعلی
                    Dim singleFileTables = DeepFNDDataFlattener.FlattenDeepFNDJSON(File.ReadAllText(jsonFile))

                    ' اضافه کردن داده‌ها به جداول اصلی
                    Dim sourceFileName = Path.GetFileNameWithoutExtension(jsonFile)

                    For Each tableEntry In singleFileTables
                        ' Tables the flattener returns under any other key are silently discarded.
                        If consolidatedTables.ContainsKey(tableEntry.Key) Then
                            MergeDataTables(consolidatedTables(tableEntry.Key), tableEntry.Value, sourceFileName)
                        End If
                    Next

                    ' A file counts as a success only when flattening and every merge for it
                    ' completed without throwing.
                    successCount += 1

                Catch ex As Exception
                    Console.WriteLine($"Error processing {Path.GetFileName(jsonFile)}: {ex.Message}")
                    errorCount += 1
                End Try
            Next

            Console.WriteLine($"Processing complete. Success: {successCount}, Errors: {errorCount}")

            ' نمایش آمار نهایی
            For Each tableEntry In consolidatedTables
                ' Printed counts include rows from every file that reached the merge, including
                ' rows from files that later failed mid-merge.
                Console.WriteLine($"{tableEntry.Key}: {tableEntry.Value.Rows.Count} rows")
            Next

            Return consolidatedTables

        Catch ex As Exception
            Throw New Exception($"Error processing multiple JSON files: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Appends every source row to the target, copying only columns whose names exist in both
    ''' tables. Source-only columns are dropped and target-only columns stay DBNull. For example, a
    ''' source with PileNumber and Depth merged into a target with PileNumber and Length copies just
    ''' PileNumber.
    ''' </summary>
    Private Shared Sub MergeDataTables(targetTable As DataTable, sourceTable As DataTable, sourceFileName As String)
        ' اضافه کردن ستون منبع
        If Not targetTable.Columns.Contains("SourceFile") Then
            targetTable.Columns.Add("SourceFile", GetType(String))
        End If

        ' اضافه کردن ردیف‌های جدید
        For Each sourceRow As DataRow In sourceTable.Rows
            Dim newRow = targetTable.NewRow()

            ' کپی ستون‌های مشترک
            For Each col As DataColumn In sourceTable.Columns
                If targetTable.Columns.Contains(col.ColumnName) Then
                    ' Assignment converts the value to the target column's type. A value that
                    ' cannot convert throws, and the caller then counts the whole file as an
                    ' error.
                    newRow(col.ColumnName) = sourceRow(col.ColumnName)
                End If
            Next

            ' اضافه کردن ستون منبع
            newRow("SourceFile") = sourceFileName

            ' Rows are appended without any duplicate check, so the same record in two files
            ' appears twice, distinguished only by SourceFile.
            targetTable.Rows.Add(newRow)
        Next
    End Sub

    ''' <summary>
    ''' Create comprehensive ML dataset from consolidated tables
    ''' </summary>
    Public Shared Function CreateConsolidatedMLDataset(consolidatedTables As Dictionary(Of String, DataTable), targetTask As String) As DataTable
        ' Lowercasing makes the task name case-insensitive, so Capacity_Prediction and
        ' capacity_prediction pick the same builder. Any other text raises ArgumentException.
        Select Case targetTask.ToLower()
            Case "capacity_prediction"
                Return CreateCapacityMLDataset(consolidatedTables)
            Case "load_displacement_curves"
                Return CreateLoadDisplacementMLDataset(consolidatedTables)
            Case "complete_dataset"
                Return CreateCompleteMLDataset(consolidatedTables)
            Case Else
                Throw New ArgumentException($"Unknown target task: {targetTask}")
        End Select
    End Function

    ''' <summary>
    ''' Builds one row per LoadTests row, attaching load, stage-check, settlement and analysis
    ''' summaries found under the same PileNumber and LoadTestNo. Test rows with no match in a
    ''' joined table are still emitted, with those columns left DBNull.
    ''' </summary>
    Private Shared Function CreateCapacityMLDataset(consolidatedTables As Dictionary(Of String, DataTable)) As DataTable
        Dim mlTable = New DataTable("CapacityPredictionDataset")

        ' Columns
        mlTable.Columns.Add("ProjectNumber", GetType(String))
        mlTable.Columns.Add("PileNumber", GetType(String))
        mlTable.Columns.Add("LoadTestNo", GetType(String))
        mlTable.Columns.Add("PileLength", GetType(Double))
        mlTable.Columns.Add("PileDiameter", GetType(Double))
        mlTable.Columns.Add("InstallationMethod", GetType(String))
        mlTable.Columns.Add("InstallationMethodCode", GetType(Integer))
        mlTable.Columns.Add("IsFailed", GetType(Boolean))
        mlTable.Columns.Add("IsReaction", GetType(Boolean))
        mlTable.Columns.Add("LoadReadingActual", GetType(Double))
        mlTable.Columns.Add("NumberLoadSteps", GetType(Integer))
        mlTable.Columns.Add("LoadStep", GetType(Double))
        mlTable.Columns.Add("LoadStepLast", GetType(Double))
        mlTable.Columns.Add("Emax", GetType(Double))
        mlTable.Columns.Add("TotalDisplacement", GetType(Double))
        mlTable.Columns.Add("AL_Ratio", GetType(Double))

        mlTable.Columns.Add("LoadMin", GetType(Double))
        mlTable.Columns.Add("LoadMax", GetType(Double))
        mlTable.Columns.Add("LoadCV", GetType(Double))

        mlTable.Columns.Add("AdmissibleDisplacement", GetType(Double))
        mlTable.Columns.Add("CreepLimitLoad", GetType(Double))
        mlTable.Columns.Add("DisplacementType", GetType(Integer))

        mlTable.Columns.Add("HasSettlementData", GetType(Boolean))
        mlTable.Columns.Add("AnalysisDisplacement", GetType(Double))
        mlTable.Columns.Add("AnalysisDisplacementType", GetType(String))
        mlTable.Columns.Add("AL", GetType(Double))
        mlTable.Columns.Add("CreepLimitDisplacement", GetType(Double))
        mlTable.Columns.Add("CL_AL_Ratio", GetType(Double))

        ' Get source tables
        Dim loadTests = consolidatedTables("LoadTests")
        Dim stageChecks = consolidatedTables("ProjectStageChecks")
        Dim loadDisplacement = consolidatedTables("LoadDisplacement")
        Dim settlements = consolidatedTables("SettlementReadings")
        Dim analysisResults = consolidatedTables("AnalysisResults")

        For Each testRow As DataRow In loadTests.Rows
            Dim newRow = mlTable.NewRow()
            Dim pileNumber = testRow("PileNumber").ToString()
            Dim loadTestNo = testRow("LoadTestNo").ToString()

            ' Project info
            newRow("ProjectNumber") = loadTestNo
            newRow("PileNumber") = pileNumber
            newRow("LoadTestNo") = testRow("LoadTestNo")

            ' Pile properties
            newRow("PileLength") = SafeAdd(testRow("Length"), testRow("LengthAboveGroutHeight"))
            newRow("PileDiameter") = 0.6
            newRow("InstallationMethod") = testRow("InstallationMethod")
            newRow("InstallationMethodCode") = CodeTables.EncodeInstallationMethod(testRow("InstallationMethod").ToString())

            ' Load test characteristics
            newRow("IsFailed") = testRow("IsFailed")
            newRow("IsReaction") = testRow("IsReaction")

            ' Load reading data
            Dim loadReadings = loadDisplacement.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If loadReadings.Length > 0 Then
                Dim loadValue = SafeDouble(loadReadings(0)("LoadValue"))
                Dim nextLoadValue = SafeDouble(loadReadings(0)("NextLoadValue"))
                ' The value is the first match's LoadValue minus NextLoadValue, so 400 and 350
                ' give 50. A missing NextLoadValue stores 0, while a missing LoadValue with a
                ' present next value stores NaN.
                newRow("LoadReadingActual") = If(Double.IsNaN(nextLoadValue), 0.0, loadValue - nextLoadValue)
            End If

            Dim projectStageChecks = stageChecks.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")

            If projectStageChecks.Length > 0 Then
                ' The step count includes every matching row, even rows whose numeric fields are
                ' unparsable and are therefore left out of the averages below.
                Dim readingTypeCount = projectStageChecks.Length
                newRow("NumberLoadSteps") = readingTypeCount

                ' Load Step Statistics
                Dim loadStepValues = projectStageChecks.Select(Function(r) SafeDouble(r("LoadStep"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim loadStep2Values = projectStageChecks.Select(Function(r) SafeDouble(r("LoadStepLast"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim emaxValues = projectStageChecks.Select(Function(r) SafeDouble(r("Emax"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim AdmissibleDisplacement = projectStageChecks.Select(Function(r) SafeDouble(r("AdmissibleDisplacement"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim AL_RatioValues = projectStageChecks.Select(Function(r) SafeDouble(r("AL_Ratio"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                If loadStepValues.Length > 0 Then
                    newRow("LoadStep") = loadStepValues.Average()
                    newRow("LoadMin") = loadStepValues.Min()
                    newRow("LoadMax") = loadStepValues.Max()
                    ' The coefficient of variation is the standard deviation divided by the mean,
                    ' and a mean of zero or less stores 0 instead of dividing.
                    newRow("LoadCV") = If(loadStepValues.Average() > 0, Extensions.StandardDeviation(loadStepValues) / loadStepValues.Average(), 0.0)
                End If

                If loadStep2Values.Length > 0 Then
                    newRow("LoadStepLast") = loadStep2Values.Average()
                End If

                If emaxValues.Length > 0 Then
                    newRow("Emax") = emaxValues.Average()
                End If

                If AdmissibleDisplacement.Length > 0 Then
                    newRow("TotalDisplacement") = AdmissibleDisplacement.Average()
                End If

                If AL_RatioValues.Length > 0 Then
                    newRow("AL_Ratio") = AL_RatioValues.Average()
                End If

                ' The ascending sort takes the row with the smallest LoadStep. Double ordering
                ' places NaN before every number, so a row with an unparsable LoadStep is picked
                ' first.
                Dim lastRow = projectStageChecks.OrderBy(Function(r) SafeDouble(r("LoadStep"))).FirstOrDefault()
                If lastRow IsNot Nothing Then
                    newRow("AdmissibleDisplacement") = lastRow("Displacement")
                    newRow("CreepLimitLoad") = lastRow("CreepLimitLoad")
                    newRow("DisplacementType") = lastRow("DisplacementType")
                End If
            End If

            ' Settlement data
            Dim settlement = settlements.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If settlement.Length > 0 Then
                ' The flag is set whenever at least one settlement row matches, regardless of
                ' whether its values are filled.
                newRow("HasSettlementData") = True
                newRow("AnalysisDisplacement") = settlement(0)("AnalysisDisplaceme")
                newRow("AnalysisDisplacementType") = settlement(0)("AnalysisDisplaceme")
            Else
                newRow("HasSettlementData") = False
            End If

            ' Analysis results
            Dim analysis = analysisResults.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If analysis.Length > 0 Then
                Dim DisplacementLimit = SafeDouble(analysis(0)("DisplacementLimit"))
                ' Reading back through SafeDouble turns a cell the settlement step left DBNull
                ' into NaN, which makes the ratio below skip itself.
                Dim AnalysisDisplacement = SafeDouble(newRow("AnalysisDisplacement"))
                newRow("AL") = DisplacementLimit
                newRow("CreepLimitDisplacement") = analysis(0)("CreepLimitDisplacement")

                ' The ratio is stored only when both values are numbers and the limit is positive,
                ' so 6 over 24 gives 0.25. Every operand here is safe to evaluate, so the
                ' non-short-circuit And behaves like AndAlso.
                If Not Double.IsNaN(DisplacementLimit) And DisplacementLimit > 0 And Not Double.IsNaN(AnalysisDisplacement) Then
                    newRow("CL_AL_Ratio") = AnalysisDisplacement / DisplacementLimit
                End If
            End If

            mlTable.Rows.Add(newRow)
        Next

        Return mlTable
    End Function

    ''' <summary>
    ''' Builds one row per LoadDisplacement row, linking stage, settlement and analysis data for the
    ''' same pile and test. Each row also finds the same test's row one load step lower, to derive
    ''' increments between consecutive steps.
    ''' </summary>
    Private Shared Function CreateLoadDisplacementMLDataset(consolidatedTables As Dictionary(Of String, DataTable)) As DataTable
        Dim mlTable = New DataTable("LoadDisplacementDataset")

        ' ستون‌های اصلی
        mlTable.Columns.Add("LoadTestNo", GetType(String))
        mlTable.Columns.Add("PileNumber", GetType(String))
        mlTable.Columns.Add("ProjectStage", GetType(String))
        mlTable.Columns.Add("ReadingType", GetType(String))
        mlTable.Columns.Add("LoadStep", GetType(Integer))

        ' ویژگی‌های بار
        mlTable.Columns.Add("LoadValue", GetType(Double))
        mlTable.Columns.Add("LoadDirection", GetType(String))
        mlTable.Columns.Add("LoadUnloadOrReload", GetType(Boolean))

        ' ویژگی‌های جابجایی
        mlTable.Columns.Add("SettlementGauge1", GetType(Double))
        mlTable.Columns.Add("SettlementGauge2", GetType(Double))
        mlTable.Columns.Add("SettlementGauge3", GetType(Double))
        mlTable.Columns.Add("Inclinometer_Average", GetType(Double))

        mlTable.Columns.Add("DisplacementLast", GetType(Double))
        mlTable.Columns.Add("ISI_Displacement", GetType(Double))
        mlTable.Columns.Add("ELD_Displacement", GetType(Double))
        mlTable.Columns.Add("ResidualDisplacement", GetType(Double))
        mlTable.Columns.Add("ElasticDisplacement", GetType(Double))
        mlTable.Columns.Add("TangentDisplacement", GetType(Double))

        mlTable.Columns.Add("CreepMeasurementNumber", GetType(Double))
        mlTable.Columns.Add("DisplacementType", GetType(String))
        mlTable.Columns.Add("IsOverThreshold", GetType(Boolean))
        mlTable.Columns.Add("CreepDisplacementSlope", GetType(Double))
        mlTable.Columns.Add("CreepLogarithmicSlope", GetType(Double))

        Dim loadDisplacement = consolidatedTables("LoadDisplacement")
        ' These lookups throw KeyNotFoundException when a key is absent, before any row is built.
        Dim stageChecks = consolidatedTables("ProjectStageChecks")
        Dim settlements = consolidatedTables("SettlementReadings")
        Dim analysisResults = consolidatedTables("AnalysisResults")

        For Each ldRow As DataRow In loadDisplacement.Rows
            Dim pileNumber = ldRow("PileNumber").ToString()
            Dim loadTestNo = ldRow("LoadTestNo").ToString()
            Dim readingType = ldRow("ReadingType").ToString()
            ' CInt throws on DBNull or non-numeric text, and nothing in this method catches it, so
            ' one such row stops the whole dataset build.
            Dim loadStep = CInt(ldRow("LoadStep"))

            Dim newRow = mlTable.NewRow()
            newRow("LoadTestNo") = loadTestNo
            newRow("PileNumber") = pileNumber
            newRow("ReadingType") = readingType
            newRow("LoadStep") = loadStep

            ' Link with stage checks
            Dim stageCheck = stageChecks.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If stageCheck.Length > 0 Then
                newRow("ProjectStage") = stageCheck(0)("ProjectStage")
                newRow("LoadValue") = SafeAdd(stageCheck(0)("Load"), stageCheck(0)("Load"))
                newRow("LoadDirection") = stageCheck(0)("LoadDirection")
                newRow("LoadUnloadOrReload") = stageCheck(0)("LoadUnloadOrReload")
            End If

            ' Settlement data
            Dim settlementData = settlements.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If settlementData.Length > 0 Then
                ' The settlement queries are deferred and run twice, once for Any and once for
                ' Average. Each gauge is averaged over all matching settlement rows with
                ' unparsable cells dropped.
                Dim readings = settlementData.Select(Function(r) SafeDouble(r("SecondGaugeDisplacement"))).Where(Function(x) Not Double.IsNaN(x))
                Dim readings1 = settlementData.Select(Function(r) SafeDouble(r("FirstGaugeDisplacement"))).Where(Function(x) Not Double.IsNaN(x))
                Dim readings2 = settlementData.Select(Function(r) SafeDouble(r("AverageInclinometer1"))).Where(Function(x) Not Double.IsNaN(x))
                Dim readings3 = settlementData.Select(Function(r) SafeDouble(r("AverageSteelGaugeDisplacement"))).Where(Function(x) Not Double.IsNaN(x))
                If readings.Any() Then newRow("SettlementGauge1") = readings.Average()
                If readings1.Any() Then newRow("SettlementGauge2") = readings1.Average()
                If readings2.Any() Then newRow("SettlementGauge3") = readings2.Average()
                If readings3.Any() Then newRow("Inclinometer_Average") = readings3.Average()
            End If

            newRow("DisplacementLast") = ldRow("DisplacementLast")
            newRow("CreepDisplacementSlope") = ldRow("CreepDisplacementSlope")

            ' Creep analysis
            Dim creepMeasurementNumber = ldRow("CreepMeasurementNumber").ToString()
            ' This join narrows the analysis rows further to those whose ReadingType text equals
            ' this row's CreepMeasurementNumber text.
            Dim creepRows = analysisResults.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}' AND ReadingType = '{creepMeasurementNumber}'")
            If creepRows.Length > 0 Then
                Dim creepValue = SafeDouble(creepRows(0)("ISI_Displacement"))
                Dim displacementLast = SafeDouble(ldRow("DisplacementLast"))
                newRow("CreepMeasurementNumber") = creepValue
                newRow("DisplacementType") = creepRows(0)("ELD_Displacement")
                ' The ratio divides the last displacement by the creep value, so 3.0 over 1.5
                ' gives 2.0. A NaN or non-positive creep value fails the test and stores 0.
                newRow("ISI_Displacement") = If(creepValue > 0, displacementLast / creepValue, 0.0)
            End If

            ' Previous load step
            Dim previousRows = loadDisplacement.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}' AND ProjectStage = '{readingType}' AND LoadStep = {loadStep - 1}")
            If previousRows.Length > 0 Then
                Dim previousDisplacement = SafeDouble(previousRows(0)("DisplacementLast"))
                Dim previousSlope = SafeDouble(previousRows(0)("CreepDisplacementSlope"))
                Dim currentDisplacement = SafeDouble(ldRow("DisplacementLast"))
                Dim currentSlope = SafeDouble(ldRow("CreepDisplacementSlope"))
                newRow("ElasticDisplacement") = previousSlope
                ' The increment is the current minus the previous displacement, so 2.4 after 1.9
                ' gives 0.5.
                newRow("ELD_Displacement") = currentDisplacement - previousDisplacement
                newRow("TangentDisplacement") = currentSlope - previousSlope
                Dim slopeChange = currentSlope - previousSlope
                ' Slope changes at or below 1e-9 in size leave CreepLogarithmicSlope DBNull rather
                ' than dividing by almost zero.
                If Math.Abs(slopeChange) > 1.0E-09 Then
                    newRow("CreepLogarithmicSlope") = (currentDisplacement - previousDisplacement) / slopeChange
                End If
                ' The flag is True when displacement did not decrease. Any NaN operand makes the
                ' comparison False.
                newRow("IsOverThreshold") = currentDisplacement >= previousDisplacement
            Else
                ' With no lower step, the current displacement and slope are taken as the whole
                ' increment from zero, and the flag is set True.
                newRow("ElasticDisplacement") = 0
                newRow("ELD_Displacement") = SafeDouble(ldRow("DisplacementLast"))
                newRow("TangentDisplacement") = SafeDouble(ldRow("CreepDisplacementSlope"))
                newRow("IsOverThreshold") = True
            End If

            mlTable.Rows.Add(newRow)
        Next

        Return mlTable
    End Function


    ''' <summary>
    ''' Builds one row per LoadTests row like the capacity builder, adding min, max and CV spreads
    ''' for LoadStepLast and Emax, plus the first settlement, load-displacement and analysis rows of
    ''' each test.
    ''' </summary>
    Private Shared Function CreateCompleteMLDataset(consolidatedTables As Dictionary(Of String, DataTable)) As DataTable
        Dim mlTable = New DataTable("CompleteMLDataset")

        ' افزودن ستون‌های کامل از هر دو دیتاست
        mlTable.Columns.Add("ProjectNumber", GetType(String))
        mlTable.Columns.Add("PileNumber", GetType(String))
        mlTable.Columns.Add("LoadTestNo", GetType(String))
        mlTable.Columns.Add("OrderNumber", GetType(Integer))
        mlTable.Columns.Add("PileLength", GetType(Double))
        mlTable.Columns.Add("InstallationMethod", GetType(String))
        mlTable.Columns.Add("Line", GetType(Integer))
        mlTable.Columns.Add("FoundationLevel", GetType(Double))
        mlTable.Columns.Add("IsFailed", GetType(Boolean))
        mlTable.Columns.Add("IsReaction", GetType(Boolean))

        ' ستون‌های مربوط به load readings
        mlTable.Columns.Add("LoadReadingActual", GetType(Double))
        mlTable.Columns.Add("LoadReading", GetType(Double))

        ' ستون‌های load-step quality
        mlTable.Columns.Add("NumberLoadSteps", GetType(Integer))
        mlTable.Columns.Add("LoadStep", GetType(Double))
        mlTable.Columns.Add("LoadMin", GetType(Double))
        mlTable.Columns.Add("LoadMax", GetType(Double))
        mlTable.Columns.Add("LoadStepLast", GetType(Double))
        mlTable.Columns.Add("LoadStepLastMin", GetType(Double))
        mlTable.Columns.Add("LoadStepLastMax", GetType(Double))
        mlTable.Columns.Add("LoadAverage", GetType(Double))
        mlTable.Columns.Add("Emax", GetType(Double))
        mlTable.Columns.Add("EmaxMin", GetType(Double))
        mlTable.Columns.Add("EmaxMax", GetType(Double))
        mlTable.Columns.Add("AL_Ratio", GetType(Double))

        ' ستون‌های load-displacement
        mlTable.Columns.Add("AdmissibleDisplacement", GetType(Double))
        mlTable.Columns.Add("CreepLimitLoad", GetType(Double))
        mlTable.Columns.Add("TotalDisplacement", GetType(Double))

        ' ستون‌های کامل settlement
        mlTable.Columns.Add("HasSettlementData", GetType(Boolean))
        mlTable.Columns.Add("AnalysisDisplacementType", GetType(String))
        mlTable.Columns.Add("AnalysisDisplacement", GetType(Double))
        mlTable.Columns.Add("SettlementGauge1", GetType(Double))
        mlTable.Columns.Add("SettlementGauge2", GetType(Double))
        mlTable.Columns.Add("AverageSteelGaugeDisplacement", GetType(Double))
        mlTable.Columns.Add("AverageRingDisplacement", GetType(Double))

        mlTable.Columns.Add("StrainGauge_Average", GetType(Double))
        mlTable.Columns.Add("Inclinometer_Average", GetType(Double))
        mlTable.Columns.Add("VerticalSG_External_Average", GetType(Double))
        mlTable.Columns.Add("VerticalSG_Internal_Average", GetType(Double))

        mlTable.Columns.Add("AL", GetType(Double))
        mlTable.Columns.Add("CreepLimitDisplacement", GetType(Double))
        mlTable.Columns.Add("CL_AL_Ratio", GetType(Double))
        mlTable.Columns.Add("TotalResidual", GetType(Double))
        mlTable.Columns.Add("AnalysisDisplacementRatio", GetType(Double))

        mlTable.Columns.Add("LoadCV", GetType(Double))
        mlTable.Columns.Add("EmaxCV", GetType(Double))

        ' Get source tables
        Dim loadTests = consolidatedTables("LoadTests")
        Dim stageChecks = consolidatedTables("ProjectStageChecks")
        ' This builder also needs a LoadReadings table; a missing key throws KeyNotFoundException.
        Dim loadReadings = consolidatedTables("LoadReadings")
        Dim settlements = consolidatedTables("SettlementReadings")
        Dim loadDisplacement = consolidatedTables("LoadDisplacement")
        Dim analysisResults = consolidatedTables("AnalysisResults")

        For Each testRow As DataRow In loadTests.Rows
            Dim newRow = mlTable.NewRow()
            Dim pileNumber = testRow("PileNumber").ToString()
            Dim loadTestNo = testRow("LoadTestNo").ToString()

            ' Add project info
            newRow("ProjectNumber") = loadTestNo
            newRow("PileNumber") = pileNumber
            newRow("LoadTestNo") = testRow("LoadTestNo")
            newRow("OrderNumber") = testRow("OrderNumber")

            ' Add pile properties
            newRow("PileLength") = SafeAdd(testRow("Length"), testRow("LengthAboveGroutHeight"))
            newRow("InstallationMethod") = testRow("InstallationMethod")
            newRow("Line") = testRow("Line")
            newRow("FoundationLevel") = testRow("FoundationLevel")

            ' Add load test characteristics
            newRow("IsFailed") = testRow("IsFailed")
            newRow("IsReaction") = testRow("IsReaction")

            ' Add load readings data
            Dim readingSummary = loadReadings.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If readingSummary.Length > 0 Then
                newRow("LoadReadingActual") = readingSummary(0)("LoadReadingActual")
                Dim loadValue = SafeDouble(readingSummary(0)("LoadReadingActual"))
                Dim nextLoadValue = SafeDouble(readingSummary(0)("NextLoadValue"))
                ' The reading is LoadReadingActual minus NextLoadValue from the first match, so
                ' 400 and 350 give 50, and a missing next value stores 0.
                newRow("LoadReading") = If(Double.IsNaN(nextLoadValue), 0.0, loadValue - nextLoadValue)
            End If

            Dim projectStageChecks = stageChecks.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If projectStageChecks.Length > 0 Then
                ' Load Step Statistics
                Dim loadStepValues = projectStageChecks.Select(Function(r) SafeDouble(r("LoadStep"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim loadStep2Values = projectStageChecks.Select(Function(r) SafeDouble(r("LoadStepLast"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim emaxValues = projectStageChecks.Select(Function(r) SafeDouble(r("Emax"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()
                Dim AL_RatioValues = projectStageChecks.Select(Function(r) SafeDouble(r("AL_Ratio"))).Where(Function(x) Not Double.IsNaN(x)).ToArray()

                Dim readingTypeCount = projectStageChecks.Length
                ' The count covers all matching stage-check rows, including ones whose numeric
                ' fields could not be parsed.
                newRow("NumberLoadSteps") = readingTypeCount

                If loadStepValues.Length > 0 Then
                    newRow("LoadStep") = loadStepValues.Average()
                    newRow("LoadMin") = loadStepValues.Min()
                    newRow("LoadMax") = loadStepValues.Max()
                    ' The CVs here and for Emax are standard deviation over mean, with 0 stored
                    ' when the mean is not positive.
                    newRow("LoadCV") = If(loadStepValues.Average() > 0, Extensions.StandardDeviation(loadStepValues) / loadStepValues.Average(), 0.0)
                End If

                If loadStep2Values.Length > 0 Then
                    newRow("LoadStepLast") = loadStep2Values.Average()
                    newRow("LoadStepLastMin") = loadStep2Values.Min()
                    newRow("LoadStepLastMax") = loadStep2Values.Max()
                End If

                If emaxValues.Length > 0 Then
                    newRow("Emax") = emaxValues.Average()
                    newRow("EmaxMin") = emaxValues.Min()
                    newRow("EmaxMax") = emaxValues.Max()
                    newRow("EmaxCV") = If(emaxValues.Average() > 0, Extensions.StandardDeviation(emaxValues) / emaxValues.Average(), 0.0)
                End If

                If AL_RatioValues.Length > 0 Then
                    newRow("AL_Ratio") = AL_RatioValues.Average()
                End If
            End If

            ' Add settlement data summary
            Dim settlement = settlements.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            ' Only the first matching settlement row is copied; the load-displacement builder
            ' averages over all matching rows instead.
            If settlement.Length > 0 Then
                newRow("HasSettlementData") = True
                newRow("AnalysisDisplacementType") = settlement(0)("AnalysisDisplaceme")
                newRow("AnalysisDisplacement") = settlement(0)("AnalysisDisplaceme")
                newRow("SettlementGauge1") = settlement(0)("FirstGaugeDisplacement")
                newRow("SettlementGauge2") = settlement(0)("SecondGaugeDisplacement")
                newRow("AverageSteelGaugeDisplacement") = settlement(0)("AverageSteelGaugeDisplacement")
                newRow("AverageRingDisplacement") = settlement(0)("AverageRingDisplacement")
            Else
                newRow("HasSettlementData") = False
            End If

            ' Add load-displacement data
            Dim displacementData = loadDisplacement.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            ' Only the first load-displacement row of the test is copied into these columns.
            If displacementData.Length > 0 Then
                newRow("StrainGauge_Average") = displacementData(0)("AnalysisDisplaceme")
                newRow("Inclinometer_Average") = displacementData(0)("LoadValue")
                newRow("VerticalSG_External_Average") = displacementData(0)("NextLoadValue")
                newRow("VerticalSG_Internal_Average") = displacementData(0)("DisplacementLast")
            End If

            ' Add analysis results
            Dim analysis = analysisResults.Select($"PileNumber = '{pileNumber}' AND LoadTestNo = '{loadTestNo}'")
            If analysis.Length > 0 Then
                Dim DisplacementLimit = SafeDouble(analysis(0)("DisplacementLimit"))
                Dim AnalysisDisplacement = SafeDouble(newRow("AnalysisDisplacement"))
                newRow("AL") = DisplacementLimit
                newRow("CreepLimitDisplacement") = analysis(0)("CreepLimitDisplacement")
                ' CL_AL_Ratio is copied as stored in the analysis row, while
                ' AnalysisDisplacementRatio below is computed here from the displacement and the
                ' limit.
                newRow("CL_AL_Ratio") = analysis(0)("CL_AL_Ratio")
                newRow("TotalResidual") = analysis(0)("TotalResidual")

                If Not Double.IsNaN(DisplacementLimit) And DisplacementLimit > 0 And Not Double.IsNaN(AnalysisDisplacement) Then
                    ' For example, an analysis displacement of 5 against a limit of 20 gives 0.25.
                    ' The ratio is skipped when either value is NaN or the limit is not positive.
                    newRow("AnalysisDisplacementRatio") = AnalysisDisplacement / DisplacementLimit
                End If
            End If

            mlTable.Rows.Add(newRow)
        Next

        Return mlTable
    End Function


    ''' <summary>
    ''' Helper function to safely convert to Double
    ''' </summary>
    Private Shared Function SafeDouble(a As Object) As Double
        If IsDBNull(a) OrElse a Is Nothing Then
            Return Double.NaN
        End If
        Dim result As Double
        If Double.TryParse(a.ToString(), result) Then
            Return result
        End If
        Return Double.NaN
    End Function

    ''' <summary>
    ''' Each NaN operand is replaced with zero before adding, so missing data cannot be told apart
    ''' from a real zero. For example, 10 plus DBNull gives 10, and two empty cells give 0.
    ''' </summary>
    Private Shared Function SafeAdd(a As Object, b As Object) As Double
        Dim x = SafeDouble(a)
        Dim y = SafeDouble(b)
        If Double.IsNaN(x) Then
            x = 0.0
        End If
        If Double.IsNaN(y) Then
            y = 0.0
        End If
        Return x + y
    End Function


    ''' <summary>
    ''' Process entire directory and create single CSV output
    ''' </summary>
    Public Shared Sub ProcessDirectoryToSingleFile(jsonDirectory As String,
                                                   outputFile As String,
                                                   Optional targetTask As String = "complete_dataset")
        ' Every exception is caught and only printed, so the caller cannot detect failure, and no
        ' CSV is written when consolidation or dataset building throws.
        Try
            Console.WriteLine($"Processing directory: {jsonDirectory}")

            ' مرحله 1: پردازش تمام فایل‌های JSON
            Dim consolidatedTables = ProcessMultipleJSONFiles(jsonDirectory)

            ' مرحله 2: Create consolidated dataSet
            Dim mlDataset = CreateConsolidatedMLDataset(consolidatedTables, targetTask)

            ' مرحله 3: Save to CSV
            DeepFNDDataFlattener.ExportDataTableToCSV(mlDataset, outputFile)

            Console.WriteLine($"Machine learning dataset saved to: {outputFile}")
            Console.WriteLine($"Total rows: {mlDataset.Rows.Count}")
            ' The column count includes every column the chosen builder declares, even ones no
            ' input row filled.
            Console.WriteLine($"Total columns: {mlDataset.Columns.Count}")

        Catch ex As Exception
            Console.WriteLine($"Error processing directory: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' ایجاد جداول اصلی
    ''' </summary>
    Private Shared Function CreateProjectsTable() As DataTable
        ' The schemas here act as filters for MergeDataTables: only flattened columns with these
        ' exact names are kept, and each value must convert to the column type given.
        Dim table As New DataTable("Projects")
        table.Columns.Add("ProjectStage", GetType(String))
        table.Columns.Add("ProjectNumber", GetType(String))
        table.Columns.Add("ProjectName", GetType(String))
        table.Columns.Add("ProjectLocation", GetType(String))
        table.Columns.Add("ProjectClient", GetType(String))
        ' NumberOfPiles is typed Double, so fractional values from the flattener convert on merge
        ' without error.
        table.Columns.Add("NumberOfPiles", GetType(Double))
        table.Columns.Add("DesignLoadCoefficient", GetType(Double))
        Return table
    End Function

    Private Shared Function CreateDesignSectionsTable() As DataTable
        Dim table As New DataTable("DesignSections")
        table.Columns.Add("StartPile", GetType(Integer))
        table.Columns.Add("LocationDescription", GetType(String))
        table.Columns.Add("FromPile", GetType(Integer))
        table.Columns.Add("ToPile", GetType(Integer))
        Return table
    End Function

    Private Shared Function CreatePilesTable() As DataTable
        Dim table As New DataTable("Piles")
        table.Columns.Add("Line", GetType(Integer))
        table.Columns.Add("PileNumber", GetType(String))
        table.Columns.Add("PileClosestNumber", GetType(String))
        table.Columns.Add("Station", GetType(Integer))
        table.Columns.Add("DepartureDirection", GetType(String))
        table.Columns.Add("NewPileNumber", GetType(String))
        ' A merged InstallationMethod value must convert to Double here, or the merge throws and
        ' the whole file is counted as an error.
        table.Columns.Add("InstallationMethod", GetType(Double))
        table.Columns.Add("Length", GetType(Double))
        table.Columns.Add("LengthAboveGroutHeight", GetType(Double))
        table.Columns.Add("RingDepth", GetType(Double))
        table.Columns.Add("SG1Depth", GetType(Double))
        table.Columns.Add("SG2Depth", GetType(Double))
        table.Columns.Add("SG3Depth", GetType(Double))
        table.Columns.Add("IsReaction", GetType(Boolean))
        table.Columns.Add("IsFailed", GetType(Boolean))
        table.Columns.Add("LoadTestUnit", GetType(Integer))
        table.Columns.Add("LoadTestNum", GetType(Integer))
        table.Columns.Add("LoadUnit", GetType(String))
        table.Columns.Add("LoadNum", GetType(String))
        table.Columns.Add("Layer", GetType(Integer))
        table.Columns.Add("LoadDirection", GetType(String))
        Return table
    End Function

    ''' <summary>
    ''' This builder is called twice, for SoilLayers and TestSoilLayers, and each call returns a
    ''' separate table instance.
    ''' </summary>
    Private Shared Function CreateSoilLayersTable() As DataTable
        Dim table As New DataTable("SoilLayers")
        table.Columns.Add("Line", GetType(Integer))
        table.Columns.Add("PileNumber", GetType(String))
        table.Columns.Add("LayerNumber", GetType(Integer))
        table.Columns.Add("LayerType", GetType(String))
        table.Columns.Add("StartDepth", GetType(Double))
        table.Columns.Add("SoilType", GetType(String))
        table.Columns.Add("Group", GetType(String))
        table.Columns.Add("Flag1", GetType(Integer))
        table.Columns.Add("Zone", GetType(String))
        table.Columns.Add("LiquidLimit", GetType(Double))
        table.Columns.Add("PlasticLimit", GetType(Double))
        table.Columns.Add("PlasticIndex", GetType(Double))
        table.Columns.Add("FineContent", GetType(Double))
        table.Columns.Add("GravelContent", GetType(Double))
        table.Columns.Add("LayerSampleDepth", GetType(Double))
        table.Columns.Add("Density", GetType(Double))
        table.Columns.Add("FrictionAngle", GetType(Double))
        table.Columns.Add("StaticUndrainedShearStrength", GetType(Double))
        table.Columns.Add("DesignUndrainedShearStrength", GetType(Double))
        table.Columns.Add("AdhesionFactor", GetType(Double))
        table.Columns.Add("FreeSwellPercent", GetType(Double))
        table.Columns.Add("AdhesionCohesion", GetType(Double))
        table.Columns.Add("GroundWaterDepth", GetType(Integer))
        table.Columns.Add("Description", GetType(String))
        Return table
    End Function

    Private Shared Function CreateStagesTable() As DataTable
        Dim table As New DataTable("Stages")
        table.Columns.Add("StageLine", GetType(Integer))
        table.Columns.Add("StageNumber", GetType(String))
        table.Columns.Add("StageName", GetType(String))
        table.Columns.Add("MaxNumberPileTime", GetType(Double))
        table.Columns.Add("MaxNumberPileLoad", GetType(Double))
        table.Columns.Add("MaxNumberPileDisplacement", GetType(String))
        table.Columns.Add("StageReading", GetType(Boolean))
        table.Columns.Add("SoilReading", GetType(Boolean))
        table.Columns.Add("LoadTest", GetType(Boolean))
        table.Columns.Add("SettlementReading", GetType(Boolean))
        Return table
    End Function

    ''' <summary>
    ''' LoadTests is the driving table for the capacity and complete builders: each of its rows
    ''' becomes exactly one dataset row.
    ''' </summary>
    Private Shared Function CreateLoadTestsTable() As DataTable
        Dim table As New DataTable("LoadTests")
        table.Columns.Add("Line", GetType(Integer))
        table.Columns.Add("ProjectStage", GetType(String))
        table.Columns.Add("PileNumber", GetType(String))
        table.Columns.Add("LoadTestNo", GetType(String))
        table.Columns.Add("TestStartDate", GetType(String))
        table.Columns.Add("OrderNumber", GetType(Integer))
        table.Columns.Add("LoadGaugeCode", GetType(String))
        table.Columns.Add("OperatorName", GetType(String))
        table.Columns.Add("IsFailed", GetType(Boolean))
        table.Columns.Add("IsReaction", GetType(Boolean))
        table.Columns.Add("ReactionPile1Model", GetType(Double))
        table.Columns.Add("ReactionPile2ModelNo", GetType(Double))
        table.Columns.Add("ReactionBeamNo", GetType(Double))
        table.Columns.Add("Reaction2BeamNo", GetType(Double))
        table.Columns.Add("FoundationLevel", GetType(Double))
        table.Columns.Add("QualityControlLevel", GetType(Double))
        Return table
    End Function

    ''' <summary>
    ''' LoadDisplacement drives the load-displacement builder, which emits one dataset row for each
    ''' row merged into this table.
    ''' </summary>
    Private Shared Function CreateLoadDisplacementTable() As DataTable
        Dim table As New DataTable("LoadDisplacement")
        table.Columns.Add("LineNumber", GetType(Integer))
        table.Columns.Add("PileNumber", GetType(String))
        table.Columns.Add("LoadTestNo", GetType(String))
        table.Columns.Add("CreepMeasurementNumber", GetType(String))
        table.Columns.Add("LoadStep", GetType(Integer))
        table.Columns.Add("LoadValue", GetType(Double))
        table.Columns.Add("NextLoadValue", GetType(Double))
        Return table
    End Function

    ''' <summary>
    ''' Settlement rows are matched by PileNumber and LoadTestNo, so several readings per test are
    ''' possible, and the builders either average them or take the first.
    ''' </summary>
    Private Shared Function CreateSettlementTable() As DataTable
        Dim table As New DataTable("SettlementReadings")
        table.Columns.Add("LineNumber", GetType(Integer))
        table.Columns.Add("PileNumber", GetType(String))
        table.Columns.Add("LoadTestNo", GetType(String))
        table.Columns.Add("CreepMeasurementNumber", GetType(String))
        table.Columns.Add("FirstGaugeDisplacement", GetType(Double))
        table.Columns.Add("SecondGaugeDisplacement", GetType(Double))
        table.Columns.Add("AverageInclinometer1", GetType(Double))
        table.Columns.Add("AverageInclinometer2", GetType(Double))
        table.Columns.Add("AverageSteelGaugeDisplacement", GetType(Double))
        table.Columns.Add("AverageRingDisplacement", GetType(Double))
        Return table
    End Function

    ''' <summary>
    ''' The builders join analysis rows on PileNumber and LoadTestNo, so only merged values under
    ''' those exact column names can match.
    ''' </summary>
    Private Shared Function CreateAnalysisResultsTable() As DataTable
        Dim table As New DataTable("AnalysisResults")
        table.Columns.Add("ReadNumber", GetType(Integer))
        table.Columns.Add("LoadTestNo", GetType(String))
        table.Columns.Add("AdmissibleConstructionDisplacement", GetType(Double))
        table.Columns.Add("TotalDisplacement", GetType(Double))
        table.Columns.Add("ElasticDisplacement", GetType(Double))
        table.Columns.Add("ResidualDisplacement", GetType(Double))
        table.Columns.Add("L_SLine", GetType(Integer))
        table.Columns.Add("L_ELine", GetType(Integer))
        Return table
    End Function

End Class
