' Reads pile load-test readings from an FHWA load-test database and turns each row into an
' FHWALoadTestStep with a step number, load, displacement and elapsed time. GetLoadTestDataPoints
' is the public entry point: it opens a connection, looks up the test type, and hands off to a
' static, Osterberg or Statnamic reader. The static and Statnamic readers pick one load source and
' one displacement source per row from several instrument columns, using either a fixed priority
' chain or a preference order resolved by SelectBestStatnamicValue and SelectByPriority. They then
' convert the values to newtons and millimetres and store absolute values. The shared dbConnection
' helper builds every connection, command and parameter, so it must be set before any of these
' methods runs. Exceptions are caught inside each reader, which returns whatever rows it had
' collected.
Partial Module MOD_ImportFHWAdatabase

#Region "FHWADataRetriever"

    ' ========================================================================
    ' FHWA DATA RETRIEVER - Database interface for load test data
    ' ========================================================================
    Partial Public Class FHWADataRetriever

#Region "Database Connection Setup"

        ''' <summary>
        ''' Builds the connections, commands and positional parameters for every query here. The
        ''' shown code only reads it and never assigns it.
        ''' </summary>
        Private dbConnection As UniversalDatabaseConnection

#End Region

#Region "Load Test Data Retrieval"

        ''' <summary>
        ''' Get load test steps for a specific test
        ''' </summary>
        ''' <param name="connection">Database connection</param>
        ''' <param name="loadTestKey">Load test key</param>
        ''' <param name="testType">Type of load test ("STAT" or "STATNAMIC")</param>
        ''' <returns>List of load test steps</returns>
        Private Function GetLoadTestSteps(connection As IDbConnection, loadTestKey As Integer, testType As String) As List(Of FHWALoadTestStep)
            ' Steps are filtered by the load-test key alone, with no project or foundation filter,
            ' and come back in step-key order.
            Dim steps As New List(Of FHWALoadTestStep)

            ' Determine table and field names based on test type
            Dim tableName As String = "tbl_LoadTestStatic"
            ' These static-table defaults stay in effect unless the test-type check below switches
            ' to the Statnamic table.
            Dim forceField As String = "dbl_TotalAppliedLoadGeneric"
            Dim displacementField As String = "dbl_DisplGeneric"

            ' With null propagation, a Nothing testType gives a Nothing Boolean, which If treats
            ' as False, so the static defaults stay. Any text whose upper case contains "STA"
            ' switches tables, and the "STAT" test never changes the outcome. Example: "Statnamic"
            ' becomes "STATNAMIC", which contains "STA", so the Statnamic table is used.
            If testType?.ToUpper().Contains("STA") OrElse testType?.ToUpper().Contains("STAT") Then
                tableName = "tbl_LoadTestStatnamic"
                forceField = "dbl_StatnamicForce"
                displacementField = "dbl_StatnamicDisplacement"
            End If

            ' Build SQL query using safer parameter approach
            Dim sql As String = $"
        SELECT 
            lng_KeyLoadStep,
            dbl_ElapsedTime,
            {forceField} as LoadValue,
            {displacementField} as DisplacementValue
        FROM {tableName}
        WHERE lng_KeyLoadTest = ?
        ORDER BY lng_KeyLoadStep"

            ' Table and column names reach the SQL text only from the fixed literals above; the
            ' key is bound through the ? placeholder. The LoadValue and DisplacementValue aliases
            ' let the loop below read either table with the same names.
            Try
                Using cmd As IDbCommand = dbConnection.CreateCommand(sql,
    connection)
                    ' Add parameter for Access databases (Access uses Jet/ACE provider)
                    dbConnection.CreateParameter(
    "@LoadTestKey",
    loadTestKey,
    cmd)

                    ' The Using blocks dispose the reader and command even when an exception
                    ' leaves the loop early.
                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            ' StepNumber falls back to 0 for a null key. Load and Displacement
                            ' pass 0 as the fallback and unwrap .Value, while Time passes Nothing
                            ' so a missing time stays empty. Unlike the other readers, no unit
                            ' conversion or absolute value is applied here.
                            Dim step_val As New FHWALoadTestStep() With {
            .StepNumber = SafeGetInt32(
    reader,
    "lng_KeyLoadStep",
    0)
        }

                            ' Force value (load step)
                            step_val.Load = SafeGetDouble(
    reader,
    "LoadValue",
    0).Value

                            ' Displacement value
                            step_val.Displacement = SafeGetDouble(
    reader,
    "DisplacementValue",
    0).Value

                            ' Elapsed time
                            step_val.Time = SafeGetDouble(
    reader,
    "dbl_ElapsedTime",
    Nothing)

                            steps.Add(step_val)
                        End While
                    End Using
                End Using

            Catch ex As Exception
            End Try

            ' The exception handler is empty, so after a failure this returns the steps read so
            ' far (possibly none) and logs nothing.
            Return steps
        End Function

        ' ============================================================================
        Public Function GetLoadTestDataPoints(foundationKey As Integer, loadTestKey As Integer, projectKey As Integer) As List(Of FHWALoadTestStep)
            ' Result starts empty and is replaced only when a branch returns, so a failure before
            ' that point yields an empty list.
            Dim result As New List(Of FHWALoadTestStep)

            Try

                ' Get database connection
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    ' The connection must be open before GetLoadTestType, because the type lookup
                    ' and the Osterberg and static readers all query through it. Using closes it
                    ' after the dispatch.
                    connection.Open()

                    ' Determine test type first
                    Dim testType As String = GetLoadTestType(
                connection,
                projectKey,
                foundationKey,
                loadTestKey)

                    ' The Statnamic branch is given only the keys, True and the Conservative
                    ' preference, not this connection.
                    If IsStatnamicTest(testType) Then
                        result = GetStatnamicLoadTestDataCleaned(
                    foundationKey,
                    loadTestKey,
                    projectKey,
                    True,
                    StatnamicAnalysisPreference.Conservative)

                    ElseIf IsOsterbergTest(testType) Then
                        result = GetOsterbergLoadTestData(
                    connection,
                    projectKey,
                    foundationKey,
                    loadTestKey)

                    Else ' Static or Rapid load test
                        ' Every test type not matched by the Statnamic or Osterberg checks is read
                        ' from the static table.
                        result = GetStaticLoadTestData(
                    connection,
                    projectKey,
                    foundationKey,
                    loadTestKey)
                    End If
                End Using

            Catch ex As Exception
                ' Errors go only to the console, so a caller cannot tell a failure from a test
                ' that has no rows.
                Console.WriteLine($"Error getting load test data points: {ex.Message}")
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Reads one test's static rows, filtered by project, foundation and test keys. For each
        ''' row it chooses a single load source and a single displacement source, converts them, and
        ''' stores their magnitudes.
        ''' </summary>
        Private Function GetStaticLoadTestData(connection As IDbConnection, projectKey As Integer,
  foundationKey As Integer, loadTestKey As Integer) As List(Of FHWALoadTestStep)

            Dim dataPoints As New List(Of FHWALoadTestStep)

            ' Query with DataAvailability preference behavior
            Dim query As String = "
        SELECT 
            lng_KeyLoadStep,
            dbl_ElapsedTime,
            dbl_TotalAppliedLoadGeneric,
            dbl_TotalAppliedLoadCell,
            dbl_TotalAppliedLoadJack,
            dbl_TotalAppliedLoadStrainGage,
            dbl_DisplGeneric,
            dbl_DisplPileHeadSurvey,
            dbl_DisplDialGage,
            dbl_DisplWireLine,
            dbl_DisplLiquidLevelGage
        FROM tbl_LoadTestStatic 
        WHERE lng_KeyProject = ? 
        AND lng_KeyDeepFoundation = ? 
        AND lng_KeyLoadTest = ?
        ORDER BY lng_KeyLoadStep"

            Try
                ' The ? placeholders are positional, so the values bind in the order the
                ' parameters are added: project, foundation, then test. The names are only labels.
                Using cmd As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, cmd)
                    dbConnection.CreateParameter("@LoadTestKey", loadTestKey, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            ' A fresh step per row, so no value carries over from the previous
                            ' reading.
                            Dim dataPoint As New FHWALoadTestStep()

                            ' Basic step identifier
                            dataPoint.StepNumber = SafeGetInt32(reader, "lng_KeyLoadStep", 0)

                            ' LOAD APPLICATION DATA - Apply "DataAvailability" preference: use first 
                            ' available load source in priority order: Cell, StrainGage, Jack, Generic
                            Dim cellLoad As Double? = SafeGetDouble(reader, "dbl_TotalAppliedLoadCell", Nothing)
                            ' Each load column is read as a nullable Double, so a null column can
                            ' be told apart from a recorded zero.
                            Dim jackLoad As Double? = SafeGetDouble(reader, "dbl_TotalAppliedLoadJack", Nothing)
                            Dim strainLoad As Double? = SafeGetDouble(reader, "dbl_TotalAppliedLoadStrainGage", Nothing)
                            Dim genericLoad As Double? = SafeGetDouble(reader, "dbl_TotalAppliedLoadGeneric", Nothing)

                            ' bestLoad stays Nothing only when all four load columns are null.
                            Dim bestLoad As Double? = Nothing
                            Dim loadType As String = ""

                            ' DataAvailability preference: Cell -> StrainGage -> Jack -> Generic
                            If cellLoad.HasValue AndAlso cellLoad.Value <> 0 Then
                                ' Zero counts as missing for Cell, StrainGage and Jack, so the
                                ' chain falls through to the next source; Generic is taken even
                                ' when it is 0. Example: Cell 0, StrainGage Nothing, Jack 12.5
                                ' gives Jack, with loadType "dbl_TotalAppliedLoadJack".
                                bestLoad = cellLoad.Value
                                loadType = "dbl_TotalAppliedLoadCell"
                            ElseIf strainLoad.HasValue AndAlso strainLoad.Value <> 0 Then
                                bestLoad = strainLoad.Value
                                loadType = "dbl_TotalAppliedLoadStrainGage"
                            ElseIf jackLoad.HasValue AndAlso jackLoad.Value <> 0 Then
                                bestLoad = jackLoad.Value
                                loadType = "dbl_TotalAppliedLoadJack"
                            ElseIf genericLoad.HasValue Then
                                bestLoad = genericLoad.Value
                                loadType = "dbl_TotalAppliedLoadGeneric"
                            End If

                            ' Store load value with unit conversion
                            If bestLoad.HasValue Then
                                ' The chosen column name travels with the value, and the target is
                                ' newtons of quantity Force. The nullable result falls back to a
                                ' load of 0 when no value comes back.
                                Dim convertedLoad = FHWAUnitConverter.ConvertFHWALoadTestValue(
          bestLoad,
          loadType,
          "N",
          "Force")

                                ' Store absolute value (tension/compression handled by load test direction)
                                dataPoint.Load = If(convertedLoad.HasValue,
          Math.Abs(convertedLoad.Value),
          0)
                            Else
                                ' Only reached when every load column is null.
                                dataPoint.Load = 0
                            End If

                            ' DISPLACEMENT DATA - Use priority order like other functions
                            ' DataAvailability preference: PileHeadSurvey -> WireLine -> DialGage -> LiquidLevelGage -> Generic
                            Dim pileHeadDisp As Double? = SafeGetDouble(reader, "dbl_DisplPileHeadSurvey", Nothing)
                            ' As with load, each displacement column stays nullable so that null
                            ' and zero are handled differently in the chain below.
                            Dim wireDisp As Double? = SafeGetDouble(reader, "dbl_DisplWireLine", Nothing)
                            Dim dialDisp As Double? = SafeGetDouble(reader, "dbl_DisplDialGage", Nothing)
                            Dim liquidDisp As Double? = SafeGetDouble(reader, "dbl_DisplLiquidLevelGage", Nothing)
                            Dim genericDisp As Double? = SafeGetDouble(reader, "dbl_DisplGeneric", Nothing)

                            Dim bestDisp As Double? = Nothing
                            Dim dispType As String = ""

                            ' Use first non-zero displacement value in DataAvailability priority order
                            If pileHeadDisp.HasValue AndAlso pileHeadDisp.Value <> 0 Then
                                ' PileHeadSurvey, WireLine, DialGage and LiquidLevelGage are
                                ' skipped at 0, while Generic is accepted at 0. Example:
                                ' PileHeadSurvey 0, WireLine Nothing, DialGage -3.2 gives
                                ' DialGage, and the stored value is the absolute value of the
                                ' converted -3.2.
                                bestDisp = pileHeadDisp.Value
                                dispType = "dbl_DisplPileHeadSurvey"
                            ElseIf wireDisp.HasValue AndAlso wireDisp.Value <> 0 Then
                                bestDisp = wireDisp.Value
                                dispType = "dbl_DisplWireLine"
                            ElseIf dialDisp.HasValue AndAlso dialDisp.Value <> 0 Then
                                bestDisp = dialDisp.Value
                                dispType = "dbl_DisplDialGage"
                            ElseIf liquidDisp.HasValue AndAlso liquidDisp.Value <> 0 Then
                                bestDisp = liquidDisp.Value
                                dispType = "dbl_DisplLiquidLevelGage"
                            ElseIf genericDisp.HasValue Then
                                bestDisp = genericDisp.Value
                                dispType = "dbl_DisplGeneric"
                            End If

                            ' Store displacement value with unit conversion
                            If bestDisp.HasValue Then
                                ' Displacement is converted to millimetres as a SmallLength
                                ' quantity, using the chosen column name.
                                Dim convertedDisp = FHWAUnitConverter.ConvertFHWALoadTestValue(
          bestDisp,
          dispType,
          "mm",
          "SmallLength")

                                ' Store absolute value
                                dataPoint.Displacement = If(convertedDisp.HasValue,
          Math.Abs(convertedDisp.Value),
          0)
                            Else
                                ' Only reached when all five displacement columns are null.
                                dataPoint.Displacement = 0
                            End If

                            ' TEMPORAL DATA
                            dataPoint.Time = SafeGetDouble(reader, "dbl_ElapsedTime", Nothing)

                            ' Add to results
                            dataPoints.Add(dataPoint)
                        End While
                    End Using
                End Using

                ' The count is logged only when the whole read succeeds.
                Console.WriteLine($"Retrieved {dataPoints.Count} static load test data points for foundation {foundationKey}, test {loadTestKey}")

            Catch ex As Exception
                ' After a failure, the rows read before the exception are still returned.
                Console.WriteLine($"Error getting static load test data: {ex.Message}")
            End Try

            Return dataPoints
        End Function

        ''' <summary>
        ''' Mirrors the static reader for the Statnamic table, with a fixed Standard, Middendorp,
        ''' SUP, MUP, Base fallback order for both force and displacement.
        ''' </summary>
        Private Function GetStatnamicLoadTestData(connection As IDbConnection, projectKey As Integer, foundationKey As Integer, loadTestKey As Integer) As List(Of FHWALoadTestStep)
            Dim dataPoints As New List(Of FHWALoadTestStep)

            ' Updated SQL query to match the new FHWA specification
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
                ' Parameters must be added in the same project, foundation, test order as the
                ' positional placeholders.
                Using cmd As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, cmd)
                    dbConnection.CreateParameter("@LoadTestKey", loadTestKey, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim dataPoint As New FHWALoadTestStep()

                            ' Basic step identifier
                            dataPoint.StepNumber = SafeGetInt32(reader, "lng_KeyLoadStep", 0)

                            ' Check Standard Statnamic values
                            Dim statnamicForce As Double? = SafeGetDouble(reader, "dbl_StatnamicForce", Nothing)
                            Dim statnamicDisp As Double? = SafeGetDouble(reader, "dbl_StatnamicDisplacement", Nothing)

                            ' Check Middendorp values  
                            Dim middendorpForce As Double? = SafeGetDouble(reader, "dbl_StatnamicForceMiddendorp", Nothing)
                            Dim middendorpDisp As Double? = SafeGetDouble(reader, "dbl_StatnamicDisplacementMiddendorp", Nothing)

                            ' Check SUP values
                            Dim supForce As Double? = SafeGetDouble(reader, "dbl_StatnamicForceSUP", Nothing)
                            Dim supDisp As Double? = SafeGetDouble(reader, "dbl_StatnamicDisplacementSUP", Nothing)

                            ' Check MUP values
                            Dim mupForce As Double? = SafeGetDouble(reader, "dbl_StatnamicForceMUP", Nothing)
                            Dim mupDisp As Double? = SafeGetDouble(reader, "dbl_StatnamicDisplacementMUP", Nothing)

                            ' Check Base Resistance values
                            Dim baseForce As Double? = SafeGetDouble(reader, "dbl_StatnamicForceBase", Nothing)
                            Dim baseDisp As Double? = SafeGetDouble(reader, "dbl_StatnamicDisplacementBase", Nothing)

                            ' Standard, Middendorp, SUP and MUP are skipped when 0, but Base is
                            ' accepted even at 0. bestForce stays Nothing only if all five are
                            ' null.
                            Dim bestForce As Double? = Nothing
                            Dim forceType As String = ""

                            ' Priority order for force: Standard -> Middendorp -> SUP -> MUP -> Base
                            If statnamicForce.HasValue AndAlso statnamicForce.Value <> 0 Then
                                bestForce = statnamicForce.Value
                                forceType = "dbl_StatnamicForce"
                            ElseIf middendorpForce.HasValue AndAlso middendorpForce.Value <> 0 Then
                                bestForce = middendorpForce.Value
                                forceType = "dbl_StatnamicForceMiddendorp"
                            ElseIf supForce.HasValue AndAlso supForce.Value <> 0 Then
                                bestForce = supForce.Value
                                forceType = "dbl_StatnamicForceSUP"
                            ElseIf mupForce.HasValue AndAlso mupForce.Value <> 0 Then
                                bestForce = mupForce.Value
                                forceType = "dbl_StatnamicForceMUP"
                            ElseIf baseForce.HasValue Then
                                bestForce = baseForce.Value
                                forceType = "dbl_StatnamicForceBase"
                            End If

                            ' Store load value with unit conversion
                            If bestForce.HasValue Then
                                Dim convertedLoad = FHWAUnitConverter.ConvertFHWALoadTestValue(
          bestForce,
          forceType,
          "N",
          "Force")
                                dataPoint.Load = If(convertedLoad.HasValue,
          Math.Abs(convertedLoad.Value),
          0)
                            Else
                                dataPoint.Load = 0
                            End If

                            ' DISPLACEMENT DATA - Similar priority approach
                            Dim bestDisp As Double? = Nothing
                            ' Displacement is chosen independently of force. Example: Standard
                            ' force 850 with Standard displacement 0 and Middendorp displacement
                            ' 4.1 gives a row combining the Standard force and the Middendorp
                            ' displacement.
                            Dim dispType As String = ""

                            ' Priority order for displacement: Standard -> Middendorp -> SUP -> MUP -> Base
                            If statnamicDisp.HasValue AndAlso statnamicDisp.Value <> 0 Then
                                bestDisp = statnamicDisp.Value
                                dispType = "dbl_StatnamicDisplacement"
                            ElseIf middendorpDisp.HasValue AndAlso middendorpDisp.Value <> 0 Then
                                bestDisp = middendorpDisp.Value
                                dispType = "dbl_StatnamicDisplacementMiddendorp"
                            ElseIf supDisp.HasValue AndAlso supDisp.Value <> 0 Then
                                bestDisp = supDisp.Value
                                dispType = "dbl_StatnamicDisplacementSUP"
                            ElseIf mupDisp.HasValue AndAlso mupDisp.Value <> 0 Then
                                bestDisp = mupDisp.Value
                                dispType = "dbl_StatnamicDisplacementMUP"
                            ElseIf baseDisp.HasValue Then
                                bestDisp = baseDisp.Value
                                dispType = "dbl_StatnamicDisplacementBase"
                            End If

                            ' Store displacement with unit conversion
                            If bestDisp.HasValue Then
                                ' The same millimetre and SmallLength conversion as the static
                                ' reader, keyed by the chosen Statnamic column name.
                                Dim convertedDisp = FHWAUnitConverter.ConvertFHWALoadTestValue(
          bestDisp,
          dispType,
          "mm",
          "SmallLength")
                                dataPoint.Displacement = If(convertedDisp.HasValue,
          Math.Abs(convertedDisp.Value),
          0)
                            Else
                                dataPoint.Displacement = 0
                            End If

                            ' TEMPORAL DATA
                            dataPoint.Time = SafeGetDouble(reader, "dbl_ElapsedTIme", Nothing)

                            ' Add to results
                            dataPoints.Add(dataPoint)
                        End While
                    End Using
                End Using

                ' Reached only when the whole read succeeds; a failure logs below and returns the
                ' partial list.
                Console.WriteLine($"Retrieved {dataPoints.Count} Statnamic load test data points for foundation {foundationKey}, test {loadTestKey}")

            Catch ex As Exception
                Console.WriteLine($"Error getting Statnamic load test data: {ex.Message}")
            End Try

            Return dataPoints
        End Function

        ''' <summary>
        ''' Same query and keys as GetStatnamicLoadTestData, but the source for each row is picked
        ''' by the given preference order instead of a fixed chain.
        ''' </summary>
        Private Function GetStatnamicLoadTestDataWithPreferences(connection As IDbConnection, projectKey As Integer, foundationKey As Integer, loadTestKey As Integer, Optional preference As StatnamicAnalysisPreference = StatnamicAnalysisPreference.Conservative) As List(Of FHWALoadTestStep)
            Dim dataPoints As New List(Of FHWALoadTestStep)

            ' Enhanced SQL query with all sub-table fields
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
                Using cmd As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, cmd)
                    dbConnection.CreateParameter("@LoadTestKey", loadTestKey, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim dataPoint As New FHWALoadTestStep()

                            ' Basic step identifier
                            dataPoint.StepNumber = SafeGetInt32(reader, "lng_KeyLoadStep", 0)

                            ' Extract all values from sub-tables
                            Dim forceValues As New Dictionary(Of String, Double?) From {
            {"Standard", SafeGetDouble(reader, "dbl_StatnamicForce", Nothing)},
            {"Middendorp", SafeGetDouble(reader, "dbl_StatnamicForceMiddendorp", Nothing)},
            {"SUP", SafeGetDouble(reader, "dbl_StatnamicForceSUP", Nothing)},
            {"MUP", SafeGetDouble(reader, "dbl_StatnamicForceMUP", Nothing)},
            {"Base", SafeGetDouble(reader, "dbl_StatnamicForceBase", Nothing)}
        }

                            ' Both dictionaries use the same five keys, which must match the names
                            ' in SelectBestStatnamicValue's priority arrays. A key the arrays name
                            ' but the dictionary lacks is simply skipped.
                            Dim displacementValues As New Dictionary(Of String, Double?) From {
            {"Standard", SafeGetDouble(reader, "dbl_StatnamicDisplacement", Nothing)},
            {"Middendorp", SafeGetDouble(reader, "dbl_StatnamicDisplacementMiddendorp", Nothing)},
            {"SUP", SafeGetDouble(reader, "dbl_StatnamicDisplacementSUP", Nothing)},
            {"MUP", SafeGetDouble(reader, "dbl_StatnamicDisplacementMUP", Nothing)},
            {"Base", SafeGetDouble(reader, "dbl_StatnamicDisplacementBase", Nothing)}
        }

                            ' Select best values based on preference
                            Dim selectedForce As (Value As Double?, Source As String) = SelectBestStatnamicValue(forceValues, preference, "Force")
                            ' Force and displacement are chosen separately with the same
                            ' preference. Unlike the fixed chains, a stored 0 counts as present
                            ' here, so it is selected.
                            Dim selectedDisp As (Value As Double?, Source As String) = SelectBestStatnamicValue(displacementValues, preference, "Displacement")

                            ' Set processed values with unit conversion
                            If selectedForce.Value.HasValue Then
                                ' The converter's column label is built from the source key.
                                ' Example: Source "Middendorp" gives "dbl_StatnamicMiddendorp".
                                Dim convertedLoad = FHWAUnitConverter.ConvertFHWALoadTestValue(
          selectedForce.Value, $"dbl_Statnamic{selectedForce.Source}", "N", "Force")
                                dataPoint.Load = If(convertedLoad.HasValue, Math.Abs(convertedLoad.Value), 0)
                            Else
                                dataPoint.Load = 0
                            End If

                            ' When nothing is found the Source is "None", but HasValue is False,
                            ' so no conversion is attempted and the displacement is set to 0.
                            If selectedDisp.Value.HasValue Then
                                Dim convertedDisp = FHWAUnitConverter.ConvertFHWALoadTestValue(
          selectedDisp.Value, $"dbl_Statnamic{selectedDisp.Source}", "mm", "SmallLength")
                                dataPoint.Displacement = If(convertedDisp.HasValue, Math.Abs(convertedDisp.Value), 0)
                            Else
                                dataPoint.Displacement = 0
                            End If

                            ' TEMPORAL DATA
                            dataPoint.Time = SafeGetDouble(reader, "dbl_ElapsedTIme", Nothing)

                            ' Add to results
                            dataPoints.Add(dataPoint)
                        End While
                    End Using
                End Using

                ' Logs the preference name with the count, on success only.
                Console.WriteLine($"Retrieved {dataPoints.Count} Statnamic data points using {preference} preference")

            Catch ex As Exception
                Console.WriteLine($"Error getting Statnamic load test data: {ex.Message}")
            End Try

            Return dataPoints
        End Function

        ''' <summary>
        ''' Maps a preference to a fixed five-key order and delegates the search to
        ''' SelectByPriority.
        ''' </summary>
        Private Function SelectBestStatnamicValue(
    values As Dictionary(Of String, Double?),
    preference As StatnamicAnalysisPreference,
    valueType As String) As (Value As Double?, Source As String)

            ' Define fallback hierarchy based on preference
            Select Case preference
                ' Conservative puts SUP first and MUP last.
                Case StatnamicAnalysisPreference.Conservative
                    ' Conservative: SUP -> Standard -> Middendorp -> Base -> MUP
                    Return SelectByPriority(values,
        New String() {"SUP", "Standard", "Middendorp", "Base", "MUP"})

                ' Standard and DataAvailability below produce the same order, so they give
                ' identical results.
                Case StatnamicAnalysisPreference.Standard
                    ' Standard: Standard -> Middendorp -> SUP -> MUP -> Base
                    Return SelectByPriority(values,
        New String() {"Standard", "Middendorp", "SUP", "MUP", "Base"})

                Case StatnamicAnalysisPreference.Middendorp
                    ' Middendorp: Middendorp -> Standard -> SUP -> MUP -> Base
                    Return SelectByPriority(values,
        New String() {"Middendorp", "Standard", "SUP", "MUP", "Base"})

                ' MaximumCapacity puts MUP first and keeps Base last.
                Case StatnamicAnalysisPreference.MaximumCapacity
                    ' Maximum: MUP -> Standard -> Middendorp -> SUP -> Base
                    Return SelectByPriority(values,
        New String() {"MUP", "Standard", "Middendorp", "SUP", "Base"})

                Case StatnamicAnalysisPreference.DataAvailability
                    ' Data Availability: Standard -> Middendorp -> SUP -> MUP -> Base
                    Return SelectByPriority(values,
        New String() {"Standard", "Middendorp", "SUP", "MUP", "Base"})

                ' Any enum value not listed above falls back to the Conservative order.
                Case Else
                    ' Default to Conservative
                    Return SelectByPriority(values,
        New String() {"SUP", "Standard", "Middendorp", "Base", "MUP"})
            End Select
        End Function

        ''' <summary>
        ''' Returns the first key in priority order that has a non-null value, together with that
        ''' key as the source label.
        ''' </summary>
        Private Function SelectByPriority(values As Dictionary(Of String, Double?),
  priorities As String()) As (Value As Double?, Source As String)

            ' Iterate through priorities and return first non-null value
            For Each priority In priorities
                ' ContainsKey avoids a KeyNotFoundException for names missing from the dictionary.
                ' Only null is skipped, so 0 wins. Example: with Conservative and SUP Nothing,
                ' Standard 0, the result is (0, "Standard").
                If values.ContainsKey(priority) AndAlso values(priority).HasValue Then
                    Return (values(priority), priority)
                End If
            Next

            ' Returned when no listed key holds a value; callers check HasValue before using
            ' Source.
            Return (Nothing, "None")
        End Function

        ''' <summary>
        ''' Runs the preference-driven reader with the Conservative preference and prints a summary
        ''' afterward.
        ''' </summary>
        Private Function GetStatnamicDataWithLogging(connection As IDbConnection, projectKey As Integer, foundationKey As Integer, loadTestKey As Integer) As List(Of FHWALoadTestStep)

            ' Call the main function and add logging
            Dim dataPoints = GetStatnamicLoadTestDataWithPreferences(connection, projectKey, foundationKey, loadTestKey, StatnamicAnalysisPreference.Conservative)

            ' Add summary information for debugging
            Console.WriteLine($"Statnamic Load Test {loadTestKey} Analysis Summary:")
            Console.WriteLine($"  - Total data points: {dataPoints.Count}")
            Console.WriteLine($"  - Using Conservative preference (SUP preferred)")
            ' This text repeats the Conservative array in SelectBestStatnamicValue, so the two
            ' must be changed together.
            Console.WriteLine($"  - Fallback hierarchy: SUP -> Standard -> Middendorp -> Base -> MUP")

            Return dataPoints
        End Function

        ' Enhanced function that combines raw data extraction with cleaning
        Private Function GetStatnamicLoadTestDataWithCleaning(connection As IDbConnection,
                                                             projectKey As Integer,
                                                             foundationKey As Integer,
                                                             loadTestKey As Integer,
                                                             Optional preference As StatnamicAnalysisPreference = StatnamicAnalysisPreference.Conservative,
                                                             Optional enableCleaning As Boolean = True) As List(Of FHWALoadTestStep)

            ' First, get the raw data using existing function
            Dim rawDataPoints As List(Of FHWALoadTestStep) = GetRawStatnamicData(connection, projectKey, foundationKey, loadTestKey, preference)

            ' Check if we got any data
            If rawDataPoints.Count = 0 Then
                ' Stops before cleaning, so the cleaner never receives an empty list. Returns a
                ' new empty list rather than the raw one.
                Console.WriteLine($"No Statnamic data found for test {loadTestKey}")
                Return New List(Of FHWALoadTestStep)
            End If

            ' If cleaning is enabled, apply the cleaning algorithm
            If enableCleaning Then
                Console.WriteLine($"Raw Statnamic data: {rawDataPoints.Count} points before cleaning")

                ' Convert to cleaner's expected format
                Dim cleanerInput As New List(Of StatnamicDataPoint)
                ' Only Load and Displacement go to the cleaner, so step numbers and elapsed times
                ' are dropped in this path.
                For Each point In rawDataPoints
                    cleanerInput.Add(New StatnamicDataPoint(point.Load, point.Displacement))
                Next

                ' Get cleaning parameters based on project type
                Dim cleaningResult As List(Of StatnamicDataPoint) = StatnamicDataCleaner.CleanData(
        cleanerInput,
        GetMaxPointsForProject(projectKey),
        GetForceToleranceForProject(projectKey),
        GetDisplacementToleranceForProject(projectKey),
        GetMaxReasonableDisplacementForProject(projectKey)
    )

                ' The cleaner receives a maximum point count, force and displacement tolerances
                ' and a largest reasonable displacement, each looked up by project key. It can
                ' return fewer points than it was given.
                Console.WriteLine($"Cleaned Statnamic data: {cleaningResult.Count} points after cleaning")

                ' Convert back to FHWALoadTestStep format
                Dim cleanedDataPoints As New List(Of FHWALoadTestStep)
                ' Cleaned points are renumbered from 1 in output order, and Time is set to
                ' Nothing. Example: three cleaned points become steps 1, 2 and 3.
                For i = 0 To cleaningResult.Count - 1
                    cleanedDataPoints.Add(New FHWALoadTestStep() With {
                    .StepNumber = i + 1,
                    .Load = cleaningResult(i).Force,
                    .Displacement = cleaningResult(i).Displacement,
                    .Time = Nothing
                })
                Next

                Return cleanedDataPoints
            Else
                Console.WriteLine($"Raw Statnamic data: {rawDataPoints.Count} points (cleaning disabled)")
                ' With cleaning off, the raw list is returned unchanged, keeping its original step
                ' numbers and times.
                Return rawDataPoints
            End If

        End Function

#End Region

    End Class
#End Region

End Module
