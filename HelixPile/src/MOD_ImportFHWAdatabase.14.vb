' Reads pile load-test and site-investigation records from the FHWA deep foundation database and
' turns each row into the program's load-step, CPT, SPT or soil-layer objects. The Statnamic and
' Osterberg readers pick one force and one displacement per load step from several candidate
' columns. They convert the chosen values to newtons and millimetres through FHWAUnitConverter and
' store magnitudes only. The public entry points open and dispose their own connection and hand it
' to GetStatnamicLoadTestDataWithCleaning, while the private readers expect the caller to pass an
' already open connection. The load-test readers catch errors, log them to the console and return
' whatever rows were collected; the CPT, SPT and soil-layer readers let exceptions reach the
' caller.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math

Partial Module MOD_ImportFHWAdatabase

    ' =============================================================================
    ' UPDATED FHWADataRetriever CLASS - COMPLETE REPLACEMENT
    ' =============================================================================

    Partial Public Class FHWADataRetriever

        ' Updated GetRawStatnamicData to return multi-source results
        Private Function GetRawStatnamicData(connection As IDbConnection, projectKey As Integer, foundationKey As Integer, loadTestKey As Integer, preference As StatnamicAnalysisPreference) As List(Of FHWALoadTestStep)
            ' Created before the Try so that the steps read before an exception are still
            ' returned.
            Dim rawData As New List(Of FHWALoadTestStep)

            ' The three ? placeholders are bound by position, so parameters must be added in
            ' project, foundation, load-test order; ordering by step keeps the returned list in
            ' step sequence.
            Dim query As String = "
        SELECT 
            lng_KeyLoadStep,
            dte_ReadTime,
            dbl_ElapsedTIme,
            dbl_StatnamicForce,
            dbl_StatnamicDisplacement,
            dbl_StatnamicForceMiddendorp,
            dbl_StatnamicDisplacementMiddendorp,
            dbl_StatnamicForceSUP,
            dbl_StatnamicDisplacementSUP,
            dbl_StatnamicForceMUP,
            dbl_StatnamicDisplacementMUP,
            dbl_StatnamicForceBase,
            dbl_StatnamicDisplacementBase
        FROM tbl_LoadTestStatnamic 
        WHERE lng_KeyProject = ? 
        AND lng_KeyDeepFoundation = ? 
        AND lng_KeyLoadTest = ?
        ORDER BY lng_KeyLoadStep"

            Try
                ' The names given to the parameters do not affect binding; only the order of the
                ' three CreateParameter calls does.
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@LoadTestKey", loadTestKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        While reader.Read()
                            Dim [step] As New FHWALoadTestStep
                            ' A row without a step key gets step number 0 instead of being
                            ' skipped.
                            [step].StepNumber = SafeGetInt32(reader, "lng_KeyLoadStep", 0)

                            ' Collect ALL force sources at this load step
                            Dim availableForces As New Dictionary(Of String, Double?)
                            ' All five source labels are always added, even when a column is
                            ' empty, so SelectBestStatnamicValue receives the same set of keys for
                            ' every step and can tell which sources carry data.
                            availableForces("Standard") = SafeGetDouble(reader, "dbl_StatnamicForce", Nothing)
                            availableForces("Middendorp") = SafeGetDouble(reader, "dbl_StatnamicForceMiddendorp", Nothing)
                            availableForces("SUP") = SafeGetDouble(reader, "dbl_StatnamicForceSUP", Nothing)
                            availableForces("MUP") = SafeGetDouble(reader, "dbl_StatnamicForceMUP", Nothing)
                            availableForces("Base") = SafeGetDouble(reader, "dbl_StatnamicForceBase", Nothing)

                            ' Collect ALL displacement sources at this load step
                            Dim availableDisplacements As New Dictionary(Of String, Double?)
                            availableDisplacements("Standard") = SafeGetDouble(reader, "dbl_StatnamicDisplacement", Nothing)
                            availableDisplacements("Middendorp") = SafeGetDouble(reader, "dbl_StatnamicDisplacementMiddendorp", Nothing)
                            availableDisplacements("SUP") = SafeGetDouble(reader, "dbl_StatnamicDisplacementSUP", Nothing)
                            availableDisplacements("MUP") = SafeGetDouble(reader, "dbl_StatnamicDisplacementMUP", Nothing)
                            availableDisplacements("Base") = SafeGetDouble(reader, "dbl_StatnamicDisplacementBase", Nothing)

                            ' Select best value based on preference for THIS load step
                            Dim bestForce As (value As Double?, source As String) = SelectBestStatnamicValue(availableForces, preference, "Force")
                            ' Force and displacement are selected separately, so one step's load
                            ' and displacement may come from different sources when their columns
                            ' are filled differently.
                            Dim bestDisplacement As (value As Double?, source As String) = SelectBestStatnamicValue(availableDisplacements, preference, "Displacement")

                            ' Use the best force value
                            If bestForce.value.HasValue Then
                                ' The chosen source label is appended to "dbl_Statnamic" to give
                                ' the converter a field name, e.g. source "SUP" yields
                                ' "dbl_StatnamicSUP". Math.Abs stores only the magnitude, so the
                                ' sign of the reading is dropped. If the converter returns no
                                ' value, the load becomes 0.
                                Dim convertedForce = FHWAUnitConverter.ConvertFHWALoadTestValue(bestForce.value, $"dbl_Statnamic{bestForce.source}", "N", "Force")
                                [step].Load = If(convertedForce.HasValue, Math.Abs(convertedForce.Value), 0)
                            Else
                                [step].Load = 0
                            End If

                            ' Use the best displacement value (taking absolute value)
                            If bestDisplacement.value.HasValue Then
                                ' Same pattern as the force, but the target unit is mm in the
                                ' SmallLength category. A negative settlement such as -3.2 mm is
                                ' stored as 3.2.
                                Dim convertedDisp = FHWAUnitConverter.ConvertFHWALoadTestValue(bestDisplacement.value, $"dbl_Statnamic{bestDisplacement.source}", "mm", "SmallLength")
                                [step].Displacement = If(convertedDisp.HasValue, Math.Abs(convertedDisp.Value), 0)
                            Else
                                [step].Displacement = 0
                            End If

                            ' Time (no conversion needed)
                            [step].Time = SafeGetDouble(reader, "dbl_ElapsedTIme", Nothing)

                            ' Only add if we have at least force OR displacement data
                            If [step].Load > 0 OrElse [step].Displacement > 0 Then
                                ' Because both values are magnitudes, only steps where load and
                                ' displacement are both exactly 0 are dropped. This covers rows
                                ' with no usable source and rows whose conversion failed. A step
                                ' with load 0 and displacement 1.2 mm is kept.
                                rawData.Add([step])
                            End If
                        End While
                    End Using
                End Using
            Catch ex As Exception
                ' The error is swallowed, so callers receive a partial or empty list and cannot
                ' tell it apart from a test with fewer steps.
                Console.WriteLine($"Error getting raw Statnamic data: {ex.Message}")
            End Try

            Return rawData
        End Function

        ' Helper function methods for configurable threshold
        Private Function GetMaxPointsForProject(projectKey As Integer) As Integer
            ' User configurable maximum points threshold
            Return 10                ' Change this value as needed
        End Function

        ''' <summary>
        ''' As with the other per-project helpers here, projectKey is not read, so every project
        ''' gets the same fixed value.
        ''' </summary>
        Private Function GetForceToleranceForProject(projectKey As Integer) As Double
            ' Get force tolerance percentage for this project - default 2% (changed for better noise reduction)
            ' Could be project-specific based on test type
            Return 2.0  ' 2% tolerance for better noise reduction while preserving key features
        End Function

        Private Function GetDisplacementToleranceForProject(projectKey As Integer) As Double
            ' Get displacement tolerance for this project - default 0.1mm
            Return 0.1  ' 0.1mm displacement tolerance (reasonable for most load tests)
        End Function

        ''' <summary>
        ''' Returned in millimetres, the same unit the load-test readers convert displacements to.
        ''' </summary>
        Private Function GetMaxReasonableDisplacementForProject(projectKey As Integer) As Double
            ' Maximum reasonable displacement for this project - default 50mm
            Return 50.0
        End Function

        ' Public interface function for easy access to all Statnamic processing
        Public Function GetStatnamicLoadTestDataCleaned(foundationKey As Integer, loadTestKey As Integer, projectKey As Integer, Optional enableCleaning As Boolean = True, Optional preference As StatnamicAnalysisPreference = StatnamicAnalysisPreference.Conservative) As List(Of FHWALoadTestStep)
            ' The Try also covers creating and opening the connection, so a connection failure
            ' returns an empty list rather than throwing.
            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()
                    ' Returning inside the Using block still disposes the connection after
                    ' GetStatnamicLoadTestDataWithCleaning finishes.
                    Return GetStatnamicLoadTestDataWithCleaning(connection, projectKey, foundationKey, loadTestKey, preference, enableCleaning)
                End Using
            Catch ex As Exception
                Console.WriteLine($"Error getting cleaned Statnamic data: {ex.Message}")
                Return New List(Of FHWALoadTestStep)
            End Try
        End Function

        ' Function to compare raw vs cleaned data (useful for debugging/validation)
        Public Function CompareRawVsCleanedStatnamicData(foundationKey As Integer, loadTestKey As Integer, projectKey As Integer) As (raw As List(Of FHWALoadTestStep), cleaned As List(Of FHWALoadTestStep))
            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()
                    ' Both passes share one open connection and the Conservative preference. The
                    ' raw and cleaned lists therefore differ only in whether cleaning is enabled.
                    Dim rawData = GetStatnamicLoadTestDataWithCleaning(connection, projectKey, foundationKey, loadTestKey, StatnamicAnalysisPreference.Conservative, False)
                    Dim cleanedData = GetStatnamicLoadTestDataWithCleaning(connection, projectKey, foundationKey, loadTestKey, StatnamicAnalysisPreference.Conservative, True)

                    Console.WriteLine($"Statnamic Data Comparison for Test {loadTestKey}:")
                    Console.WriteLine($"  Raw data points: {rawData.Count}")
                    Console.WriteLine($"  Cleaned data points: {cleanedData.Count}")
                    ' Worked example: 200 raw points and 50 cleaned give (150 / 200) * 100 =
                    ' 75.0%. CDbl forces floating division, so a raw count of 0 prints NaN instead
                    ' of throwing.
                    Console.WriteLine($"  Reduction: {((rawData.Count - cleanedData.Count) / CDbl(rawData.Count) * 100):F1}%")

                    Return (rawData, cleanedData)
                End Using
            Catch ex As Exception
                Console.WriteLine($"Error comparing Statnamic data: {ex.Message}")
                ' On any failure, both lists in the tuple come back empty.
                Return (New List(Of FHWALoadTestStep), New List(Of FHWALoadTestStep))
            End Try
        End Function

        ''' <summary>
        ''' Reads top-of-pile records for an Osterberg test, with the same positional parameter
        ''' order as the Statnamic reader.
        ''' </summary>
        Private Function GetOsterbergLoadTestData(connection As IDbConnection, projectKey As Integer, foundationKey As Integer, loadTestKey As Integer) As List(Of FHWALoadTestStep)
            Dim osterbergData As New List(Of FHWALoadTestStep)

            Dim query As String = "
        SELECT 
            lng_KeyLoadStep,
            dbl_ElapsedTime,
            dbl_TopLoad,
            dbl_TopDisplacement,
            dbl_EquivalentMaxTopLoad,
            dbl_EquivalentMaxTopDisplacement
        FROM tbl_LoadTestOsterberg 
        WHERE lng_KeyProject = ? 
        AND lng_KeyDeepFoundation = ? 
        AND lng_KeyLoadTest = ?
        ORDER BY lng_KeyLoadStep"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@LoadTestKey", loadTestKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        While reader.Read()
                            Dim [step] As New FHWALoadTestStep
                            [step].StepNumber = SafeGetInt32(reader, "lng_KeyLoadStep", 0)

                            ' Try dbl_TopLoad first, fall back to dbl_EquivalentMaxTopLoad (load test principle)
                            Dim topLoad As Double? = SafeGetDouble(reader, "dbl_TopLoad", Nothing)
                            Dim equivalentLoad As Double? = SafeGetDouble(reader, "dbl_EquivalentMaxTopLoad", Nothing)
                            Dim forceValue As Double? = Nothing
                            Dim sourceField As String = ""

                            ' A stored 0 counts as missing, just like a null. With topLoad = 0 and
                            ' equivalentLoad = 1500, the value 1500 is used and tagged
                            ' "dbl_EquivalentMaxTopLoad". When both are null or 0, forceValue
                            ' stays Nothing and the load becomes 0.
                            If topLoad.HasValue AndAlso topLoad.Value <> 0 Then
                                forceValue = topLoad.Value
                                sourceField = "dbl_TopLoad"
                            ElseIf equivalentLoad.HasValue AndAlso equivalentLoad.Value <> 0 Then
                                ' Load test data: use equivalent load when top load is not available
                                forceValue = equivalentLoad.Value
                                sourceField = "dbl_EquivalentMaxTopLoad"
                            End If

                            ' sourceField tells the converter which column the value came from, so
                            ' each column's own conversion rule applies.
                            If forceValue.HasValue Then
                                ' Convert force to newtons (N)
                                Dim convertedForce = FHWAUnitConverter.ConvertFHWALoadTestValue(forceValue, sourceField, "N", "Force")
                                [step].Load = If(convertedForce.HasValue, Math.Abs(convertedForce.Value), 0)
                            Else
                                [step].Load = 0
                            End If

                            ' Try dbl_TopDisplacement first, fall back to dbl_EquivalentMaxTopDisplacement
                            Dim topDisp As Double? = SafeGetDouble(reader, "dbl_TopDisplacement", Nothing)
                            Dim equivalentDisp As Double? = SafeGetDouble(reader, "dbl_EquivalentMaxTopDisplacement", Nothing)
                            Dim displacementValue As Double? = Nothing
                            Dim dispSourceField As String = ""

                            ' Displacement is chosen independently of the load, so a step can pair
                            ' dbl_TopLoad with dbl_EquivalentMaxTopDisplacement.
                            If topDisp.HasValue AndAlso topDisp.Value <> 0 Then
                                displacementValue = topDisp.Value
                                dispSourceField = "dbl_TopDisplacement"
                            ElseIf equivalentDisp.HasValue AndAlso equivalentDisp.Value <> 0 Then
                                ' Load test data: use equivalent displacement when top displacement is not available
                                displacementValue = equivalentDisp.Value
                                dispSourceField = "dbl_EquivalentMaxTopDisplacement"
                            End If

                            If displacementValue.HasValue Then
                                ' Convert displacement to millimeters (mm)
                                Dim convertedDisp = FHWAUnitConverter.ConvertFHWALoadTestValue(displacementValue, dispSourceField, "mm", "SmallLength")
                                [step].Displacement = If(convertedDisp.HasValue, Math.Abs(convertedDisp.Value), 0)
                            Else
                                [step].Displacement = 0
                            End If

                            [step].Time = SafeGetDouble(reader, "dbl_ElapsedTime", Nothing)

                            ' Every row is kept here, even when load and displacement are both 0,
                            ' unlike the Statnamic reader's filter.
                            osterbergData.Add([step])
                        End While
                    End Using
                End Using

                ' The count is logged only when reading completes without an exception.
                Console.WriteLine($"Retrieved {osterbergData.Count} Osterberg load test data points for foundation {foundationKey}, test {loadTestKey}")

            Catch ex As Exception
                ' As in the Statnamic reader, steps read before the failure are still returned.
                Console.WriteLine($"Error getting Osterberg load test data: {ex.Message}")
            End Try

            Return osterbergData
        End Function
        ''' <summary>
        ''' There is no Try here, so query or read errors propagate to the caller. Rows come grouped
        ''' by sounding name and ordered by increasing depth within each sounding.
        ''' </summary>
        Private Function GetCPTData(connection As IDbConnection, projectKey As Integer) As List(Of FHWACPTPoint)
            Dim cptData As New List(Of FHWACPTPoint)

            ' Query using correct field names from database analysis
            Dim query As String = "
SELECT 
    lng_KeyProject,
    txt_KeyExplorationName,
    dbl_KeyDepth,
    dbl_UncorrectedTipResistance,
    dbl_SleeveFriction,
    dbl_MeasuredPorePressure,
    dbl_RFFrictionRatio,
    dbl_qtCorrectedConeTipResistance,
    dbl_SBTSoilBehaviorType,
    lng_EquivalentSPTBlowCount,
    txt_USCSCodeLegacy
FROM tbl_ExplorationCPT
WHERE lng_KeyProject = ?
ORDER BY txt_KeyExplorationName, dbl_KeyDepth"

            Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                Using reader As IDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim cpt As New FHWACPTPoint
                        cpt.ProjectKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                        cpt.ExplorationName = SafeGetString(reader, "txt_KeyExplorationName", "")
                        ' Passing 0 as the default and taking .Value makes a null depth read as 0
                        ' m rather than an empty value.
                        cpt.Depth = SafeGetDouble(reader, "dbl_KeyDepth", 0).Value
                        cpt.ConeResistance = SafeGetDouble(reader, "dbl_UncorrectedTipResistance", Nothing)
                        cpt.CorrectedQT = SafeGetDouble(reader, "dbl_qtCorrectedConeTipResistance", Nothing)
                        cpt.SleeveFriction = SafeGetDouble(reader, "dbl_SleeveFriction", Nothing)
                        cpt.PorePressure = SafeGetDouble(reader, "dbl_MeasuredPorePressure", Nothing)
                        cpt.FrictionRatio = SafeGetDouble(reader, "dbl_RFFrictionRatio", Nothing)
                        ' The soil type comes from the legacy USCS code column, not from the
                        ' behaviour-type column.
                        cpt.SoilType = SafeGetString(reader, "txt_USCSCodeLegacy", "")

                        cptData.Add(cpt)
                    End While
                End Using
            End Using

            Return cptData
        End Function


        ''' <summary>
        ''' The WHERE clause excludes rows without a field blow count, so every returned point
        ''' started with a recorded blow count.
        ''' </summary>
        Private Function GetSPTData(connection As IDbConnection, projectKey As Integer) As List(Of FHWASPTPoint)
            Dim sptData As New List(Of FHWASPTPoint)

            ' Updated query using webcores table structure and field names
            Dim query As String = "
SELECT 
    lng_KeyProject,
    txt_KeyExplorationName,
    dbl_KeyDepth,
    dbl_FieldBlowCount,
    dbl_BlowEquivalent,
    dbl_RQD,
    txt_USCSCodeLegacy
FROM tbl_ExplorationBoring
WHERE lng_KeyProject = ? AND dbl_FieldBlowCount IS NOT NULL
ORDER BY txt_KeyExplorationName, dbl_KeyDepth"

            Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                Using reader As IDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim spt As New FHWASPTPoint
                        spt.ProjectKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                        spt.ExplorationName = SafeGetString(reader, "txt_KeyExplorationName", "")
                        spt.Depth = SafeGetDouble(reader, "dbl_KeyDepth", 0).Value
                        ' CInt rounds halves to the nearest even integer, so 12.5 becomes 12 and
                        ' 13.5 becomes 14.
                        spt.SPTValue = CInt(SafeGetDouble(reader, "dbl_FieldBlowCount", 0).Value)

                        ' Add RQD from boring table (matches webcores export)
                        spt.RQD = SafeGetDouble(reader, "dbl_RQD", 0).Value

                        ' Also check if we have an equivalent SPT value
                        Dim equivalentSPT = SafeGetDouble(reader, "dbl_BlowEquivalent", Nothing)
                        ' When the equivalent column yields a value, it replaces the field blow
                        ' count already stored, so SPTValue reflects the equivalent value for
                        ' those rows.
                        If equivalentSPT.HasValue Then spt.SPTValue = CInt(equivalentSPT.Value)

                        sptData.Add(spt)
                    End While
                End Using
            End Using


            Return sptData
        End Function

        ''' <summary>
        ''' Loads the interpreted soil layers for a set of foundations in one query.
        ''' </summary>
        Private Function GetSoilLayers(connection As IDbConnection, foundations As List(Of FHWAFoundation)) As List(Of FHWASoilLayer)
            Dim allLayers As New List(Of FHWASoilLayer)

            ' Returning early avoids building an empty IN () clause, which would not be valid SQL.
            If foundations.Count = 0 Then Return allLayers

            ' The project key is taken from the first foundation, so only layers belonging to that
            ' project are returned for the whole list.
            Dim projectKey = foundations(0).ProjectKey
            ' The integer keys are joined and written into the SQL text, because a single
            ' positional parameter cannot hold a list. For example, keys 12 and 15 give "IN
            ' (12,15)".
            Dim foundationKeys = String.Join(",", foundations.Select(Function(f) f.FoundationKey.ToString()))

            Dim query = $"
SELECT 
    lng_KeyProject,
    lng_KeyDeepFoundation,
    dbl_KeyDepthToBottom,
    dbl_DepthToWater,
    txt_USCSCodeInterpreted,
    txt_ASTMCodeInterpreted,
    txt_PrimarySoilDescriptionCode,
    txt_SecondarySoilDescriptionCode,
    mem_LayerDescription,
    dbl_BlowCountInterpreted,
    dbl_CohesionInterpreted,
    dbl_FrictionAngleInterpreted,
    dbl_UnitWeightInterpreted,
    dbl_CptqcInterpreted,
    dbl_CptfsInterpreted,
    dbl_WaterContentInterpreted,
    dbl_LLInterpreted,
    dbl_PLInterpreted,
    dbl_PIInterpreted
FROM tbl_DeepFoundationSoilLayer 
WHERE lng_KeyProject = ? AND lng_KeyDeepFoundation IN ({foundationKeys})
ORDER BY lng_KeyDeepFoundation, dbl_KeyDepthToBottom"

            ' Only the project key is a bound parameter; the foundation keys are already part of
            ' the query text.
            Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                Using reader As IDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim layer As New FHWASoilLayer
                        ' LayerKey is filled from the lng_KeyProject column, so all layers from
                        ' one call carry the same LayerKey.
                        layer.LayerKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                        layer.FoundationKey = SafeGetInt32(reader, "lng_KeyDeepFoundation", 0)
                        layer.DepthToBottom = SafeGetDouble(reader, "dbl_KeyDepthToBottom", 0).Value
                        layer.USCSCode = SafeGetString(reader, "txt_USCSCodeInterpreted", "")
                        layer.PrimarySoilDescriptionCode = SafeGetString(reader, "txt_PrimarySoilDescriptionCode", "")
                        layer.SoilDescription = SafeGetString(reader, "mem_LayerDescription", "")
                        layer.UnitWeight = SafeGetDouble(reader, "dbl_UnitWeightInterpreted", Nothing)
                        layer.FrictionAngle = SafeGetDouble(reader, "dbl_FrictionAngleInterpreted", Nothing)
                        layer.Cohesion = SafeGetDouble(reader, "dbl_CohesionInterpreted", Nothing)
                        ' Undrained shear strength is never read from the database and is always
                        ' left empty here.
                        layer.UndrainedShearStrength = Nothing

                        allLayers.Add(layer)
                    End While
                End Using
            End Using

            ' Layers are ordered by foundation and then by bottom depth, so each foundation's
            ' layers are contiguous and run from top to bottom.
            Return allLayers
        End Function

    End Class

End Module
