' Reads one ConcreteCylinderSection row, selected by its DH and ID columns, through the shared
' _database helper, either as a full property dictionary or as a pair of bottom clean-out method
' values. The row is found by DH = @borID and ID = @subsectionID, and both values are bound as
' named parameters. The dictionary loader and GetBottomCleanOutMethod both take a connection the
' caller has already opened. GetFoundationBottomCleanOut opens and disposes its own connection
' around GetBottomCleanOutMethod. Every failure is caught, so callers get an Error entry or an
' empty pair instead of an exception.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Returns an empty dictionary when no row matches. The keys are display labels rather than
        ''' column names, so callers must look up values by those labels.
        ''' </summary>
        Private Function GetConcreteCylinderSectionProperties(conn As IDbConnection, id As Integer, subsectionID As Integer) As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)

            Dim query = $"
SELECT 
    ConcreteCylinderSection.Column_Qty,
    ConcreteCylinderSection.Column_Spacing,
    ConcreteCylinderSection.Diameter,
    ConcreteCylinderSection.Pile_Cap_Depth,
    ConcreteCylinderSection.Width,
    ConcreteCylinderSection.Length,
    ConcreteCylinderSection.O_Depth,
    ConcreteCylinderSection.U_Depth,
    ConcreteCylinderSection.GWT_To_Pile_Tip,
    ConcreteCylinderSection.Pile_Tip_Elevation,
    ConcreteCylinderSection.O_Dia,
    ConcreteCylinderSection.U_Dia,
    ConcreteCylinderSection.BC_Method,
    ConcreteCylinderSection.BC_Method1,
    ConcreteCylinderSection.BC_Method_Text,
    ConcreteCylinderSection.BC_Method1_Text,
    ConcreteCylinderSection.DataEntry,
    ConcreteCylinderSection.Time,
    ConcreteCylinderSection.User,
    ConcreteCylinderSection.[Last Modified]
FROM ConcreteCylinderSection
WHERE ConcreteCylinderSection.DH = @borID
AND ConcreteCylinderSection.ID = @subsectionID;"

            Try
                ' The CreateParameter names must match the @borID and @subsectionID placeholders
                ' in the query text.
                Using cmd As IDbCommand = Me._database.CreateCommand(query, conn)
                    Me._database.CreateParameter("@borID", id, cmd)
                    Me._database.CreateParameter("@subsectionID", subsectionID, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        If reader.Read Then
                            ' Null column quantity and spacing fall back to 1, while the numeric
                            ' dimensions pass Nothing as their fallback.
                            result("Column Qty") = SafeGetInt32(reader, "Column_Qty", 1)
                            result("Column Spacing") = SafeGetInt32(reader, "Column_Spacing", 1)
                            result("Diameter") = SafeGetDouble(reader, "Diameter", Nothing)
                            result("Pile Cap Depth") = SafeGetDouble(reader, "Pile_Cap_Depth", Nothing)
                            result("Width") = SafeGetDouble(reader, "Width", Nothing)
                            result("Length") = SafeGetDouble(reader, "Length", Nothing)
                            ' O_Depth and U_Depth are stored under "O to C Depth" and "U to C
                            ' Depth". These labels differ from the column names.
                            result("O to C Depth") = SafeGetDouble(reader, "O_Depth", Nothing)
                            result("U to C Depth") = SafeGetDouble(reader, "U_Depth", Nothing)
                            result("GWT to Pile Tip") = SafeGetDouble(reader, "GWT_To_Pile_Tip", Nothing)
                            result("Pile Tip Elevation") = SafeGetDouble(reader, "Pile_Tip_Elevation", Nothing)
                            result("O Dia") = SafeGetDouble(reader, "O_Dia", Nothing)
                            result("U Dia") = SafeGetDouble(reader, "U_Dia", Nothing)
                            result("BC Method") = SafeGetString(reader, "BC_Method", "")
                            result("BC Method1") = SafeGetString(reader, "BC_Method1", "")
                            result("BC Method_Text") = SafeGetString(reader, "BC_Method_Text", "")
                            result("BC Method1_Text") = SafeGetString(reader, "BC_Method1_Text", "")
                            ' The two date fields are read without a fallback argument, and [Last
                            ' Modified] is selected but never copied into the dictionary.
                            result("DataEntry") = SafeGetDateTime(reader, "DataEntry")
                            result("User") = SafeGetString(reader, "User", "")
                            result("Time") = SafeGetDateTime(reader, "Time")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' If the exception happens partway through reading, any keys already filled stay
                ' in the dictionary next to this Error entry.
                result("Error") = $"Error loading retaining wall section properties: {ex.Message}"
            End Try

            Return result
        End Function

        '==============================================================================================
        Public Function GetBottomCleanOutMethod(conn As IDbConnection, id As Integer, subId As Integer) As (BC_method As String, BC_method_text As String)
            ' The caller must pass an open connection, and only the first matching row is used.
            Try
                Dim query As String = "SELECT BC_Method, BC_Method1, BC_Method_Text, BC_Method1_Text " &
                              "FROM [ConcreteCylinderSection] WHERE [DH] = @borID AND [ID] = @subId"

                Using cmd As IDbCommand = Me._database.CreateCommand(query, conn)
                    Me._database.CreateParameter("@borID", id, cmd)
                    Me._database.CreateParameter("@subId", subId, cmd)
                    Using reader As IDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            Dim bc_method As String = SafeGetString(reader, "BC_Method", "")
                            Dim bc_method1 As String = SafeGetString(reader, "BC_Method1", "")
                            ' The first element holds the BC_Method column and the second holds
                            ' the BC_Method1 column.
                            Return (bc_method, bc_method1)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' A failure is only logged to the console, then falls through to the same empty
                ' pair returned when no row matches.
                Console.WriteLine($"Error in GetBottomCleanOutMethod: {ex.Message}")
            End Try
            Return ("", "")
        End Function

        '==============================================================================================
        Public Function GetFoundationBottomCleanOut(subID As Integer, id As Integer) As (BC_method As String, BC_method_text As String)
            Try
                ' The Using block disposes the connection even when the Return inside it runs.
                Using conn As IDbConnection = Me._database.CreateConnection()
                    conn.Open()
                    ' The arguments are reordered here: this method's first parameter, subID,
                    ' becomes the ID filter, and id becomes the DH filter.
                    Return GetBottomCleanOutMethod(conn, id, subID)
                End Using
            Catch ex As Exception
                Console.WriteLine($"Error in GetFoundationBottomCleanOut: {ex.Message}")
                ' A connection or open failure yields ("", ""), which callers cannot tell apart
                ' from a missing row.
                Return ("", "")
            End Try
        End Function

    End Class

End Module
