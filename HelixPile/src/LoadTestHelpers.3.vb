' Reads static load test data for one StaticLoadTestID at a time from an OLE DB connection into
' lists of DataPoint, Layer2 and SptSample objects. Each loader runs one parameterized query and
' maps each row through the Get*Value helpers, which turn null, absent or unconvertible columns
' into defaults instead of throwing. ImportAllPILOTLoadTests opens one connection to the given
' database file and loads the lookup dictionaries once. It then imports every test returned by
' GetPILOTTestList over that shared connection, reporting progress and skipping tests that fail.
Partial Friend Module LoadTestHelpers

    Public Function LoadStaticLoadTestResults(pOLEConn As System.Data.OleDb.OleDbConnection, LoadTestID As Integer) As List(Of DataPoint)

        Dim pResults As New List(Of DataPoint)

        ' Any error is caught below, so this function never throws and returns whatever rows were
        ' added before the failure.
        Try
            ' OleDb binds parameters by position, not by name, so the single Add below fills this
            ' lone ? placeholder.
            Dim sql As String = "SELECT ID, NumberOfIncrements, LoadAtPoint, DisplacementAtPoint FROM SPLResults " &
                           "WHERE StaticLoadTestID = ?"

            Using pOleCmd As New System.Data.OleDb.OleDbCommand(sql, pOLEConn)
                pOleCmd.Parameters.Add("?", OleDb.OleDbType.Integer).Value = LoadTestID

                Using reader As System.Data.OleDb.OleDbDataReader = pOleCmd.ExecuteReader()
                    While reader.Read()
                        Dim result As New DataPoint()
                        ' Load and displacement go into TopDepth and BottomDepth, and the
                        ' increment count into SampleNumber, so readers of this list must use
                        ' those members.
                        result.ID = GetIntValue(reader, "ID")
                        result.SampleNumber = GetIntValue(reader, "NumberOfIncrements")
                        result.TopDepth = GetDoubleValue(reader, "LoadAtPoint")
                        result.BottomDepth = GetDoubleValue(reader, "DisplacementAtPoint")
                        pResults.Add(result)
                    End While
                End Using
            End Using

        Catch ex As Exception
            ' The error is only written to the console, so a caller cannot tell a partial or empty
            ' list caused by an error from a test that simply has fewer rows.
            Console.WriteLine($"Error loading SPL results for test {LoadTestID}: {ex.Message}")
        End Try

        Return pResults
    End Function

    Public Function LoadAverageSoilProfile(pOLEConn As System.Data.OleDb.OleDbConnection, LoadTestID As Integer) As List(Of Layer2)

        Dim pSoilLayers As New List(Of Layer2)

        Try
            Dim sql As String = "SELECT ID, AverageSPTID, SoilLayer, SoilClass, Thickness, Description, " &
                           "GroundWater, WaterGrade, PermeabilityGroup FROM SPTProfile " &
                           "WHERE StaticLoadTestID = @LoadTestID"

            Using pOleCmd As New System.Data.OleDb.OleDbCommand(sql, pOLEConn)
                ' The provider ignores the @LoadTestID name and binds by order, which works here
                ' because this is the only parameter.
                pOleCmd.Parameters.AddWithValue("@LoadTestID", LoadTestID)

                Using reader As System.Data.OleDb.OleDbDataReader = pOleCmd.ExecuteReader()
                    While reader.Read()
                        Dim soilLayer As New Layer2()
                        soilLayer.ID = GetIntValue(reader, "ID")
                        ' AverageSPTID is stored as LayerIndex, and the text columns that follow
                        ' land in SoilName, Texture, Moisture and Consistency.
                        soilLayer.LayerIndex = GetIntValue(reader, "AverageSPTID")
                        soilLayer.SoilLayer = GetIntValue(reader, "SoilLayer")
                        soilLayer.SoilName = GetStringValue(reader, "SoilClass")
                        soilLayer.Thickness = GetDoubleValue(reader, "Thickness")
                        soilLayer.Texture = GetStringValue(reader, "Description")
                        soilLayer.Moisture = GetStringValue(reader, "GroundWater")
                        soilLayer.Consistency = GetStringValue(reader, "WaterGrade")
                        pSoilLayers.Add(soilLayer)
                    End While
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine($"Error loading average soil profile for test {LoadTestID}: {ex.Message}")
        End Try

        Return pSoilLayers
    End Function

    Public Function LoadBoreholeSPTInformation(pOLEConn As System.Data.OleDb.OleDbConnection, LoadTestID As Integer) As List(Of SptSample)

        Dim pBoreholeInfos As New List(Of SptSample)

        Try
            Dim sql As String = "SELECT ID, BoreholeProfileID, SPTSheet, SoilLayer, Description, " &
                           "SPTDepth, PlotTheoreticalEquation FROM BoreholeSPTWLInfo " &
                           "WHERE StaticLoadTestID = @LoadTestID"

            Using pOleCmd As New System.Data.OleDb.OleDbCommand(sql, pOLEConn)
                pOleCmd.Parameters.AddWithValue("@LoadTestID", LoadTestID)

                Using reader As System.Data.OleDb.OleDbDataReader = pOleCmd.ExecuteReader()
                    While reader.Read()
                        Dim boreholeInfo As New SptSample()
                        boreholeInfo.ID = GetIntValue(reader, "ID")
                        boreholeInfo.IntervalIndex = GetIntValue(reader, "BoreholeProfileID")
                        boreholeInfo.IntervalCode = GetStringValue(reader, "SPTSheet")
                        boreholeInfo.SoilLayer = GetIntValue(reader, "SoilLayer")
                        boreholeInfo.Description = GetStringValue(reader, "Description")
                        boreholeInfo.Depth = GetDoubleValue(reader, "SPTDepth")
                        ' A non-numeric PlotTheoreticalEquation value falls back to 0.0 through
                        ' GetDoubleValue rather than aborting the row.
                        boreholeInfo.Permeability = GetDoubleValue(reader, "PlotTheoreticalEquation")
                        pBoreholeInfos.Add(boreholeInfo)
                    End While
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine($"Error loading borehole SPT info for test {LoadTestID}: {ex.Message}")
        End Try

        Return pBoreholeInfos
    End Function

    Private Function GetStringValue(reader As System.Data.OleDb.OleDbDataReader, fieldName As String) As String
        Try
            ' GetOrdinal throws for a column absent from the SELECT, and the Catch turns that, or
            ' GetString failing on a non-text column, into an empty string.
            Dim ordinal As Integer = reader.GetOrdinal(fieldName)
            If reader.IsDBNull(ordinal) Then Return ""
            Return reader.GetString(ordinal).Trim()
        Catch
            Return ""
        End Try
    End Function

    Private Function GetIntValue(reader As System.Data.OleDb.OleDbDataReader, fieldName As String) As Integer
        Try
            Dim ordinal As Integer = reader.GetOrdinal(fieldName)
            If reader.IsDBNull(ordinal) Then Return 0
            ' Convert.ToInt32 rounds fractional values to the nearest even integer, so 2.5 becomes
            ' 2 and 3.5 becomes 4, while overflowing or non-numeric values return 0.
            Return Convert.ToInt32(reader(ordinal))
        Catch
            Return 0
        End Try
    End Function

    Private Function GetDoubleValue(reader As System.Data.OleDb.OleDbDataReader, fieldName As String) As Double
        Try
            Dim ordinal As Integer = reader.GetOrdinal(fieldName)
            If reader.IsDBNull(ordinal) Then Return 0.0
            ' A null column, an unknown name and an unconvertible value all give 0.0, which is
            ' indistinguishable from a stored zero.
            Return Convert.ToDouble(reader(ordinal))
        Catch
            Return 0.0
        End Try
    End Function

    Private Function GetBoolValue(reader As System.Data.OleDb.OleDbDataReader, fieldName As String) As Boolean
        Try
            Dim ordinal As Integer = reader.GetOrdinal(fieldName)
            If reader.IsDBNull(ordinal) Then Return False
            ' Convert.ToBoolean treats any nonzero number as True and parses "True" or "False"
            ' text, while other text returns False.
            Return Convert.ToBoolean(reader(ordinal))
        Catch
            Return False
        End Try
    End Function

    Private Function GetDateValue(reader As System.Data.OleDb.OleDbDataReader, fieldName As String) As DateTime?
        Try
            Dim ordinal As Integer = reader.GetOrdinal(fieldName)
            ' Null and a failed read both give Nothing, so callers see no difference between them.
            If reader.IsDBNull(ordinal) Then Return Nothing
            Return reader.GetDateTime(ordinal)
        Catch
            Return Nothing
        End Try
    End Function

    Public Function ImportAllPILOTLoadTests(mdbFilePath As String, Optional progressCallback As Action(Of Integer, Integer, String) = Nothing) As List(Of ImportContext)

        Dim allTests As New List(Of ImportContext)

        ' Exceptions from Open, the lookup loads or the test list propagate to the caller, unlike
        ' per-test errors, and the Using still disposes the connection.
        Using oleConn As System.Data.OleDb.OleDbConnection = CreatePILOTConnection(mdbFilePath)
            oleConn.Open()

            ' Load lookup tables
            Dim pileTypes As Dictionary(Of Integer, String) = LoadPileTypes(oleConn)
            ' The lookup dictionaries are read once and shared across all tests instead of being
            ' requeried per test.
            Dim soilClassifications As Dictionary(Of Integer, String) = LoadSoilClassifications(oleConn)
            Dim iowaCounties As Dictionary(Of Integer, String) = LoadIowaCounties(oleConn)

            ' Get list of all load tests
            Dim testListTable As DataTable = GetPILOTTestList(oleConn)

            Dim totalTests As Integer = testListTable.Rows.Count
            Dim processedCount As Integer = 0

            For Each row As DataRow In testListTable.Rows
                ' The count rises before the Try, so failed tests still advance progress; with 3
                ' tests where the second fails, the callback sees 1/3, 2/3 and 3/3 while the
                ' result holds 2 tests.
                processedCount += 1
                ' These reads sit outside the Try, so a row whose ID cannot be converted ends the
                ' whole import rather than being skipped.
                Dim loadTestID As Integer = CInt(row("ID"))
                Dim shtName As String = If(IsDBNull(row("SHTNAME")), "", row("SHTNAME").ToString())

                Try
                    If progressCallback IsNot Nothing Then
                        progressCallback(processedCount, totalTests, $"Loading test: {shtName} ({processedCount}/{totalTests})")
                    End If

                    ' Every test reuses the one open connection, so the import function must not
                    ' close it.
                    Dim test As ImportContext = ImportPILOTLoadTest(oleConn, loadTestID, pileTypes, soilClassifications, iowaCounties)
                    allTests.Add(test)
                Catch ex As Exception
                    Console.WriteLine($"Error loading test ID {loadTestID} ({shtName}): {ex.Message}")
                End Try
            Next

            oleConn.Close()
        End Using

        Return allTests
    End Function

End Module
