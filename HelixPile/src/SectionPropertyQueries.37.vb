Partial Module SectionPropertyQueries
    ' Value of a load test reading the database does not give; 0.0 as the step readers default it.
    Private Const NullReal As Double = 0.0
    Partial Public Class ProjectRepository

        Private Function GetStatnamicLoadTestDataWithCleaning(connection As IDbConnection, pileProgressId As Integer, projectId As Integer, testId As Integer, Optional preference As StatnamicAnalysisPreference = StatnamicAnalysisPreference.Conservative,
                                                             Optional performCleaning As Boolean = True) As List(Of LoadTestRecord)
            Dim rawData As List(Of LoadTestRecord) = GetRawStatnamicData(connection, pileProgressId, projectId, testId, preference)
            If rawData.Count = 0 Then
                Console.WriteLine($"WARNING: No Statnamic data found for PileID={testId}")
                Return New List(Of LoadTestRecord)
            End If
#Region "Perform data cleaning if requested"
            If performCleaning Then
                Console.WriteLine($"Performing data cleaning on {rawData.Count} Statnamic data points...")
                Dim points As New List(Of ForceDataTools.MeasurementPoint)
                For Each item In rawData
                    points.Add(New ForceDataTools.MeasurementPoint(item.Load, item.Displacement))
                Next
                Dim cleanedPoints As List(Of ForceDataTools.MeasurementPoint) = ForceDataTools.DataCleaner.CleanData(points, GetMaxPointsForProject(pileProgressId),
                                                                   GetForceToleranceForProject(pileProgressId),
                                                                   GetDisplacementToleranceForProject(pileProgressId),
                                                                   GetMaxReasonableDisplacementForProject(pileProgressId))
                Console.WriteLine($"After data cleaning: {cleanedPoints.Count} Statnamic data points")
                Dim cleanedData As New List(Of LoadTestRecord)
                For k As Integer = 0 To cleanedPoints.Count - 1
                    Dim statnamicData As New LoadTestRecord With {
                        .StepNumber = k + 1,
                        .Load = cleanedPoints(k).Force,
                        .Displacement = cleanedPoints(k).Displacement,
                        .Time = Nothing
                    }
                    cleanedData.Add(statnamicData)
                Next
                Return cleanedData
            Else
                Console.WriteLine($"Data cleaning disabled - returning {rawData.Count} raw data points")
                Return rawData
            End If
#End Region
        End Function

        ''' <summary>
        ''' Gets raw Statnamic data from database without any cleaning applied
        ''' </summary>
        Private Function GetRawStatnamicData(cy As IDbConnection, pileProgressId As Integer, projectId As Integer, testId As Integer, preference As StatnamicAnalysisPreference) As List(Of LoadTestRecord)
            Dim statnamicDataList As New List(Of LoadTestRecord)
            Dim query As String = $"SELECT * FROM [StatnamicLoadTestData] WHERE [SubLoadTest_ID] = @SubLoadTestID AND [Pile_ID] = @PileID AND [Project_ID] = @ProjectID ORDER BY [ID]"
            Try
                Using command As IDbCommand = Me._database.CreateCommand(query, cy)
                    Me._database.CreateParameter("@PileID", pileProgressId, command)
                    Me._database.CreateParameter("@ProjectID", projectId, command)
                    Me._database.CreateParameter("@SubLoadTestID", testId, command)
                    Using reader As IDataReader = command.ExecuteReader()
                        While reader.Read()
                            Dim statnamicData As New LoadTestRecord
                            ' Get the ID directly from database
                            statnamicData.StepNumber = SafeGetInt32(reader, "ID", 0)
                            ' Store all variants as dictionaries for the selector function
                            Dim forceVariants As New Dictionary(Of String, Double?)
                            forceVariants("FH") = SafeGetDouble(reader, "ForceH", Nothing)
                            forceVariants("FHD") = SafeGetDouble(reader, "ForceHD", Nothing)
                            forceVariants("FI") = SafeGetDouble(reader, "ForceI", Nothing)
                            forceVariants("FID") = SafeGetDouble(reader, "ForceID", Nothing)
                            forceVariants("FJ") = SafeGetDouble(reader, "ForceJ", Nothing)
                            Dim displacementVariants As New Dictionary(Of String, Double?)
                            displacementVariants("FH") = SafeGetDouble(reader, "DispH_Top", Nothing)
                            displacementVariants("FHD") = SafeGetDouble(reader, "DispHD_Top", Nothing)
                            displacementVariants("FI") = SafeGetDouble(reader, "DispI_Top", Nothing)
                            displacementVariants("FID") = SafeGetDouble(reader, "DispID_Top", Nothing)
                            displacementVariants("FJ") = SafeGetDouble(reader, "DispJ_Top", Nothing)
                            Dim forceResult = SelectBestStatnamicValue(forceVariants, preference, "FORCE")
                            Dim displacementResult = SelectBestStatnamicValue(displacementVariants, preference, "DISPLACEMENT")
                            If forceResult.Item1.HasValue Then
                                Dim convertedForce = FieldConverter.ConvertFHWALoadTestValue(forceResult.Item1, $"Statnamic_{forceResult.Item2}", "Force", "FORCE")
                                statnamicData.Load = If(convertedForce.HasValue, Math.Abs(convertedForce.Value), NullReal)
                            Else
                                statnamicData.Load = NullReal
                            End If
                            If displacementResult.Item1.HasValue Then
                                Dim convertedDisplacement = FieldConverter.ConvertFHWALoadTestValue(displacementResult.Item1, $"Statnamic_{displacementResult.Item2}", "displacement", "VR-DISPLACEMENT")
                                statnamicData.Displacement = If(convertedDisplacement.HasValue, Math.Abs(convertedDisplacement.Value), NullReal)
                            Else
                                statnamicData.Displacement = NullReal
                            End If
                            ' Get axial load from database
                            statnamicData.Time = SafeGetDouble(reader, "AxialLoad", Nothing)
                            ' Raw data only - include all valid data
                            If statnamicData.Load > NullReal OrElse statnamicData.Displacement > NullReal Then
                                statnamicDataList.Add(statnamicData)
                            End If
                        End While
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine($"ERROR: Failed to get raw Statnamic data: {ex.Message}")
            End Try
            Return statnamicDataList
        End Function

        ''' <summary>
        ''' Gets max allowable data points for a project
        ''' </summary>
        Private Function GetMaxPointsForProject(projectId As Integer) As Integer
            Return 21
        End Function

        '''<summary>
        ''' These 3 functions: GetMaxPointsForProject, GetForceToleranceForProject and GetDisplacementToleranceForProject
        ''' set the tolerance for the data cleaning. This configuration should not allow to have more than the value set
        ''' in the settings (ex: by GetMaxPointsForProject function -> set as 21).
        ''' </summary>
        Private Function GetForceToleranceForProject(projectId As Integer) As Double
            Return 0.1  ' 10% - best to remove most identical duplicate force points that can have misleading R2 values
        End Function

        '''<summary>
        ''' These 3 functions: GetMaxPointsForProject, GetForceToleranceForProject and GetDisplacementToleranceForProject
        ''' set the tolerance for the data cleaning. This configuration should not allow to have more than the value set
        ''' in the settings (ex: by GetMaxPointsForProject function -> set as 21).
        ''' </summary>
        Private Function GetDisplacementToleranceForProject(projectId As Integer) As Double
            Return 0.1  ' 10% - removes duplicated displacement values in the data
        End Function

        ''' <summary>
        ''' Gets the Maximum reasonable displacement for a project and test type
        ''' </summary>
        Private Function GetMaxReasonableDisplacementForProject(projectId As Integer) As Double
            Return 1200  ' 1200mm - accommodates large pile tests
        End Function

#Region "Public compare utility functions"
        ''' <summary>
        ''' Public function returning cleaned or not cleaned Statnamic data
        ''' </summary>
        ''' <param name="projectId">Project ID</param>
        ''' <param name="testId">Test ID (SubLoadTest ID)</param>
        ''' <param name="pileProgressId">Pile progress ID</param>
        ''' <param name="performCleaning">Whether data cleaning is applied</param>
        ''' <param name="preference">Statnamic analysis preference (Conservative, Medium, Ultimate)</param>
        ''' <returns>Statnamic Load Test data</returns>
        Public Function GetStatnamicLoadTestDataCleaned(projectId As Integer,
                                                        testId As Integer,
                                                        pileProgressId As Integer,
                                                        Optional performCleaning As Boolean = True,
                                                        Optional preference As StatnamicAnalysisPreference = StatnamicAnalysisPreference.Conservative) As List(Of LoadTestRecord)
            Try
                ' Use a single database connection
                Using cy As IDbConnection = Me._database.CreateConnection()
                    cy.Open()
                    Return GetStatnamicLoadTestDataWithCleaning(cy, pileProgressId, projectId, testId, preference, performCleaning)
                End Using
            Catch ex As Exception
                Console.WriteLine($"ERROR: Failed to get cleaned Statnamic data: {ex.Message}")
                Return New List(Of LoadTestRecord)
            End Try
        End Function

        ''' <summary>
        ''' Public comparison function: Raw vs Cleaned Statnamic data
        ''' Useful for debugging and seeing cleaning impact
        ''' </summary>
        ''' <param name="projectId">Project ID</param>
        ''' <param name="testId">Test ID (SubLoadTest ID)</param>
        ''' <param name="pileProgressId"> Pile progress ID</param>
        ''' <returns>Tuple containing (rawData, cleanedData)</returns>
        Public Function CompareRawVsCleanedStatnamicData(projectId As Integer,
                                                         testId As Integer,
                                                         pileProgressId As Integer) As (rawData As List(Of LoadTestRecord), cleanedData As List(Of LoadTestRecord))
            Try
                ' Use a single database connection
                Using cy As IDbConnection = Me._database.CreateConnection()
                    cy.Open()

                    ' Get raw data (no cleaning)
                    Dim pileprogress_rawData = GetStatnamicLoadTestDataWithCleaning(cy, pileProgressId, projectId, testId, StatnamicAnalysisPreference.Conservative, False)

                    ' Get cleaned data (with cleaning)
                    Dim pileprogress_cleanedData = GetStatnamicLoadTestDataWithCleaning(cy, pileProgressId, projectId, testId, StatnamicAnalysisPreference.Conservative, True)

                    Console.WriteLine($"Data Comparison Summary for PileID={pileProgressId} Pile Progressid")
                    Console.WriteLine($"Raw data points: {pileprogress_rawData.Count}")
                    Console.WriteLine($"Cleaned data points: {pileprogress_cleanedData.Count}")
                    Console.WriteLine($"Data reduction: {((pileprogress_rawData.Count - pileprogress_cleanedData.Count) / pileprogress_rawData.Count * 100)}%")

                    Return (pileprogress_rawData, pileprogress_cleanedData)
                End Using
            Catch ex As Exception
                Console.WriteLine($"ERROR: Failed to compare raw vs cleaned data: {ex.Message}")
                Return (New List(Of LoadTestRecord), New List(Of LoadTestRecord))
            End Try
        End Function
#End Region

    End Class

End Module
