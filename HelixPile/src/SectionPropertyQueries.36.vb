' Reads capacity-test rows for one pile, phase and stage from tblCapacityTest and turns each row
' into a LoadTestRecord. For every row the loader fills two dictionaries keyed Qmz, P, Qtz, Qbz
' and Qsz. SelectBestStatnamicValue maps the chosen preference to a key order, and
' SelectByPriority walks that order to return the first non-null value with its key. The selected
' value is passed through FieldConverter, made non-negative and stored, and a missing value gets
' BinaryResources.GetDouble(8) instead. Any exception is caught and logged, so callers receive
' whatever records were read before the failure.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        Private Function GetStatnamicLoadTestDataWithPreferences(con As IDbConnection, jcsPileID As Integer, iPhase As Integer, iStage As Integer,
                                                              Optional preference As StatnamicAnalysisPreference = StatnamicAnalysisPreference.Conservative) As List(Of LoadTestRecord)
            Dim tests As New List(Of LoadTestRecord)
            ' The AS aliases give the corrected load and displacement columns new names, and the
            ' reads below look those columns up by the alias, not by the table name. The three @
            ' parameters are bound by name just after the command is created.
            Dim query As String = "SELECT [Test Depth No], [Station from CL Pile], [DL_Elev (ft)],[LL_Elev (ft)],
                                       [DL_Max_Load],  [LL_Max_Load],
                                       DL_Max_Load_Corr AS [Pile_Head_pt_Load_Jack_(tons)],  LL_Max_Load_Corr AS [Average_Load_Jack_(tons)] ,
                                       [DL_Max_Disp] ,  [LL_Max_Disp],
                                       Pile_Head_pt_Disp AS [Pile_Head_pt_Disp_(in)],  Average_Disp AS [Average_Displacement_(in)] ,
                                       [Temperature ­(Â°F)] AS [Temperature Fahrenheit]
                                       FROM tblCapacityTest WHERE [Pile No] = @jcsPileID AND Phase = @Phase AND Stage = @Stage;"
            Try
                ' Both Using blocks dispose the command and the reader even when a read throws
                ' into the Catch below.
                Using cmd As IDbCommand = Me._database.CreateCommand(query, con)
                    Me._database.CreateParameter("@jcsPileID", jcsPileID, cmd)
                    Me._database.CreateParameter("@Phase", iPhase, cmd)
                    Me._database.CreateParameter("@Stage", iStage, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim test As New LoadTestRecord()
                            ' A row whose step column holds no value gets step 0, so several
                            ' records can share step 0.
                            test.StepNumber = SafeGetInt32(reader, "Test Depth No", 0)

                            ' Load data with preference logic
                            Dim DLLoads As New Dictionary(Of String, Double?)
                            ' These keys must match the strings in the priority arrays exactly,
                            ' because SelectByPriority ignores any key it does not find.
                            DLLoads("Qmz") = SafeGetDouble(reader, "DL_Max_Load", Nothing)
                            DLLoads("P") = SafeGetDouble(reader, "Pile_Head_pt_Load_Jack_(tons)", Nothing)
                            DLLoads("Qtz") = SafeGetDouble(reader, "Pile Head Interpolated Load", Nothing)
                            DLLoads("Qbz") = SafeGetDouble(reader, "Tip Interpolated Load", Nothing)
                            DLLoads("Qsz") = SafeGetDouble(reader, "Side Interpolated Load", Nothing)

                            Dim LLLoads As New Dictionary(Of String, Double?)
                            LLLoads("Qmz") = SafeGetDouble(reader, "LL_Max_Load", Nothing)
                            LLLoads("P") = SafeGetDouble(reader, "Average_Load_Jack_(tons)", Nothing)
                            LLLoads("Qtz") = SafeGetDouble(reader, "Pile Head Ultimate Load", Nothing)
                            LLLoads("Qbz") = SafeGetDouble(reader, "Tip Ultimate Load", Nothing)
                            LLLoads("Qsz") = SafeGetDouble(reader, "Side Ultimate Load", Nothing)

                            ' The same preference drives both picks, and each pick returns (value,
                            ' key) or (Nothing, "None").
                            Dim selectedDL = SelectBestStatnamicValue(DLLoads, preference, "Load")
                            Dim selectedLL = SelectBestStatnamicValue(LLLoads, preference, "Load")

                            ' With Conservative, Qmz null and P = -12.5, P is selected and
                            ' labelled "raw value from P". If the converter returns -12.5, Load
                            ' becomes 12.5 after Math.Abs.
                            If selectedDL.Item1.HasValue Then
                                Dim convertedDL = FieldConverter.ConvertFHWALoadTestValue(selectedDL.Item1, $"raw value from {selectedDL.Item2}", "Q", "Load")
                                test.Load = If(convertedDL.HasValue, Math.Abs(convertedDL.Value), BinaryResources.GetDouble(8))
                            Else
                                test.Load = BinaryResources.GetDouble(8)
                            End If

                            ' This branch passes "QL" instead of "Q" to the converter and stores
                            ' its result in Displacement, with the same absolute-value and
                            ' fallback handling as the load branch.
                            If selectedLL.Item1.HasValue Then
                                Dim convertedLL = FieldConverter.ConvertFHWALoadTestValue(selectedLL.Item1, $"raw value from {selectedLL.Item2}", "QL", "Load")
                                test.Displacement = If(convertedLL.HasValue, Math.Abs(convertedLL.Value), BinaryResources.GetDouble(8))
                            Else
                                test.Displacement = BinaryResources.GetDouble(8)
                            End If

                            ' Temperature
                            test.Time = SafeGetDouble(reader, "Temperature Fahrenheit", Nothing)

                            tests.Add(test)
                        End While
                    End Using
                End Using

                ' The count is logged only when the whole read succeeds, because an exception
                ' jumps past this line.
                Console.WriteLine($"Smart Statnamic (Load) Data: {tests.Count} records with {preference} preference")
            Catch ex As Exception
                ' The exception is not rethrown, so the caller cannot tell a failed read from a
                ' pile that has fewer rows.
                Console.WriteLine($"Error retrieving Statnamic load data: {ex.Message}")
            End Try

            Return tests
        End Function

        ''' <summary>
        ''' Selects the best Statnamic value based on user preference and availability
        ''' </summary>
        ''' <param name="loadValues">Dictionary of load values for each method</param>
        ''' <param name="preference">Statnamic analysis preference</param>
        ''' <returns>Tuple of (selected value, selected key)</returns>
        Private Function SelectBestStatnamicValue(loadValues As Dictionary(Of String, Double?),
                                                  preference As StatnamicAnalysisPreference,
                                                  valueType As String) As (Double?, String)
            ' Define preference order based on user choice
            Select Case preference
                Case StatnamicAnalysisPreference.Conservative
                    ' Conservative: Qmz > P > Qtz > Qbz > Qsz (raw Statnamic first)
                    Return SelectByPriority(loadValues, {"Qmz", "P", "Qtz", "Qbz", "Qsz"})

                Case StatnamicAnalysisPreference.ProrationInterpolation
                    ' Proration: P > Qtz > Qmz > Qsz > Qbz (proration first)
                    Return SelectByPriority(loadValues, {"P", "Qtz", "Qmz", "Qsz", "Qbz"})

                Case StatnamicAnalysisPreference.RaymondInterpolation
                    ' Raymond: Qtz > P > Qmz > Qsz > Qbz (interpolation first)
                    Return SelectByPriority(loadValues, {"Qtz", "P", "Qmz", "Qsz", "Qbz"})

                Case StatnamicAnalysisPreference.SmithMullins
                    ' Smith-Mullins: Qsz > P > Qtz > Qmz > Qbz (side resistance first)
                    Return SelectByPriority(loadValues, {"Qsz", "P", "Qtz", "Qmz", "Qbz"})

                ' All uses the same order as ProrationInterpolation, so the two preferences always
                ' select the same value.
                Case StatnamicAnalysisPreference.All
                    ' ALL: P > Qtz > Qmz > Qsz > Qbz
                    Return SelectByPriority(loadValues, {"P", "Qtz", "Qmz", "Qsz", "Qbz"})

                ' Any preference value not listed above falls back to the Conservative order.
                Case Else
                    ' Default to conservative
                    Return SelectByPriority(loadValues, {"Qmz", "P", "Qtz", "Qbz", "Qsz"})
            End Select
        End Function

        ''' <summary>
        ''' Selects value based on priority order, returns value and source
        ''' </summary>
        ''' <param name="values">Dictionary of values by method</param>
        ''' <param name="priorityOrder">Array of method names in priority order</param>
        ''' <returns>Tuple of (selected value, selected method)</returns>
        Private Function SelectByPriority(values As Dictionary(Of String, Double?), priorityOrder As String()) As (Double?, String)
            ' Only the position in the order decides the result, not the size of the value. For
            ' example, with {Qmz: Nothing, P: 3.0, Qtz: 5.0} and the Conservative order, the loop
            ' returns (3.0, "P").
            For Each method As String In priorityOrder
                If values.ContainsKey(method) AndAlso values(method).HasValue Then
                    Return (values(method), method)
                End If
            Next

            ' The "None" key signals that no listed key was present with a value, which includes
            ' an empty dictionary. The caller tests Item1.HasValue and not this key.
            Return (Nothing, "None")
        End Function

        ' Helper function to add this to debug/verify the integration
        Private Function GetStatnamicDataWithLogging(con As IDbConnection, jcsPileID As Integer, iPhase As Integer, iStage As Integer) As List(Of LoadTestRecord)
            ' The preference is omitted here, so the loader uses its Conservative default.
            Dim results As List(Of LoadTestRecord) = GetStatnamicLoadTestDataWithPreferences(con, jcsPileID, iPhase, iStage)

            Console.WriteLine($"Retrieved Statnamic capacity tests for Stage {iStage} (Resistance-based)")
            Console.WriteLine($"Record count: {results.Count}")
            ' This hierarchy text is a fixed string that matches the Conservative order. It is not
            ' read from the call, so it must be edited by hand if the default changes.
            Console.WriteLine("Method hierarchy: Qmz > P > Qtz > Qbz > Qsz - Uses correct Statnamic load values (Qs)")
            Console.WriteLine("Phase types: A=1, S=2, R=3, L=4")

            Return results
        End Function

    End Class

End Module
