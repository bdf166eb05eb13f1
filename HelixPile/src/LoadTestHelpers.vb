' Opens a PILOT Access database and reads its test table and lookup tables into memory.
' CreatePILOTConnection finds a working OLE DB provider and returns an unopened connection, which
' the other functions take as input. GetPILOTTestList fills a DataTable from the Test table and
' wraps any failure in a new exception. The three Load functions each read an ID-to-text table
' into a dictionary, print any error to the console, and return the rows read before the failure.
' The reader-based Load functions need the connection already open, while the adapter in
' GetPILOTTestList opens and closes a closed connection itself.
Imports System.Data.OleDb

Partial Module LoadTestHelpers

    ' Method creates connection to PILOT access DB
    Public Function CreatePILOTConnection(ByVal PILOTDBName As String) As OleDbConnection
        Try
            Dim PILOTconnectionString As String =
                String.Format(TextDecoder.Decode("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};", 58314),
                              PILOTDBName)
            ' The ACE provider is tried first. The probe connection is opened and closed only to
            ' confirm that the provider and file work, and a fresh, unopened connection is
            ' returned so the caller controls its lifetime.
            Try
                Dim startupConnection As New OleDbConnection(PILOTconnectionString)
                startupConnection.Open()
                startupConnection.Close()
                Return New OleDbConnection(PILOTconnectionString)
            Catch ex As Exception
                ' Update the connection string for Access 97~2003 and open the connection
                PILOTconnectionString =
                    String.Format(TextDecoder.Decode("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};", 62091),
                                  PILOTDBName)
                ' This fallback to Jet runs after any failure of the ACE attempt, not only a
                ' missing provider. If Jet also fails, its exception goes to the outer handler.
                Dim startupConnection As New OleDbConnection(PILOTconnectionString)
                startupConnection.Open()
                startupConnection.Close()
                Return New OleDbConnection(PILOTconnectionString)
            End Try
        Catch ex As Exception
            ' When both providers fail, only the Jet error's message is kept in the text, and that
            ' exception is attached as the inner exception.
            Throw New Exception(String.Format(TextDecoder.Decode("Error creating database connection: {0}", 58341), ex.Message),
                                ex)
        End Try
    End Function

    ' Method retrieves the list of tests from PILOT access DB
    Public Function GetPILOTTestList(ByVal connection As OleDbConnection) As DataTable
        Try
            Dim resultTable As New DataTable()
            Dim resultsQuery As String =
                    TextDecoder.Decode("SELECT Test.* FROM Test ORDER BY Test.Test_No;", 62335)
            Using cmd As New OleDbCommand(resultsQuery, connection)
                Using adapter As New OleDbDataAdapter(cmd)
                    ' The columns come from Test.*, so the table's schema follows whatever columns
                    ' the Test table has, and rows arrive sorted by Test_No.
                    adapter.Fill(resultTable)
                End Using
            End Using
            Return resultTable
        Catch ex As Exception
            ' Unlike the Load functions, this function rethrows failures, so callers must handle
            ' them.
            Throw New Exception(String.Format(TextDecoder.Decode("Error retrieving test results: {0}", 61966), ex.Message),
                                ex)
        End Try
    End Function

    ''' <summary>
    ''' Load pile types from PILOT Access database
    ''' </summary>
    Public Function LoadPileTypes(ByVal pilotConnection As OleDbConnection) _
        As Dictionary(Of Integer, String)

        Dim pileTypeslu As New Dictionary(Of Integer, String)

        Try
            Dim pileTypesQuery As String =
                    TextDecoder.Decode("SELECT * FROM Pile_Type ORDER BY Pile_Type;", 60209)

            Using pileTypesCommand As New OleDbCommand(pileTypesQuery, pilotConnection)
                ' ExecuteReader needs an open connection. A closed one throws, which the catch
                ' below turns into an empty dictionary.
                Using readerResults As OleDbDataReader = pileTypesCommand.ExecuteReader()

                    Dim pileTypeID As Integer
                    Dim pileTypeName As String

                    While readerResults.Read()
                        ' A null ID is replaced by the value of BinaryResources.GetInt(1). Every
                        ' null-ID row therefore shares one key, and only the last such row read
                        ' survives.
                        pileTypeID = If(IsDBNull(readerResults(TextDecoder.Decode("Pile_Type_ID", 57403))), BinaryResources.GetInt(1),
                                        CInt(readerResults(TextDecoder.Decode("Pile_Type_ID", 57403))))
                        pileTypeName = If(IsDBNull(readerResults(TextDecoder.Decode("Pile_Type", 63533))), "",
                                          readerResults(TextDecoder.Decode("Pile_Type", 63533)).ToString())

                        ' Indexer assignment overwrites a duplicate key instead of throwing. For
                        ' example, two rows with ID 3, "A" then "B", leave 3 mapped to "B", the
                        ' later row in the query's order.
                        pileTypeslu(pileTypeID) = pileTypeName
                    End While
                End Using
            End Using

        Catch ex As Exception
            ' The error is only logged, so the dictionary returned below may hold the rows read
            ' before the failure.
            Console.WriteLine(String.Format(TextDecoder.Decode("Error loading Pile Types from PILOT database: {0}", 60106),
                                            ex.Message))
        End Try

        Return pileTypeslu

    End Function

    ''' <summary>
    ''' Load soil classifications from PILOT Access database
    ''' </summary>
    Public Function LoadSoilClassifications(ByVal pilotConnection As OleDbConnection) _
        As Dictionary(Of Integer, String)

        Dim soilClassificationslu As New Dictionary(Of Integer, String)

        Try
            Dim soilClassificationQuery As String =
                    TextDecoder.Decode("SELECT * FROM Classification_Type ORDER BY Classification_Number;", 57598)

            Using soilClassificationCommand As New OleDbCommand(soilClassificationQuery, pilotConnection)
                Using soilClassificationReader As OleDbDataReader = soilClassificationCommand.ExecuteReader()

                    Dim classificationID As Integer
                    Dim classificationDescription As String

                    While soilClassificationReader.Read()
                        ' Null and duplicate handling matches LoadPileTypes. Null numbers fall
                        ' back to the GetInt(1) key, null descriptions become empty strings, and
                        ' later rows overwrite earlier ones with the same number.
                        classificationID = If(IsDBNull(soilClassificationReader(TextDecoder.Decode("Classification_Number", 62208))), BinaryResources.GetInt(1),
                                              CInt(soilClassificationReader(TextDecoder.Decode("Classification_Number", 62208))))
                        classificationDescription =
                            If(IsDBNull(soilClassificationReader(TextDecoder.Decode("Soil_Classification", 59737))), "",
                               soilClassificationReader(TextDecoder.Decode("Soil_Classification", 59737)).ToString())

                        soilClassificationslu(classificationID) = classificationDescription
                    End While
                End Using
            End Using

        Catch ex As Exception
            ' Failures are printed and swallowed, so an empty or partial dictionary is the only
            ' sign of trouble that callers see.
            Console.WriteLine(
                String.Format(
                    TextDecoder.Decode("Error loading soil classifications from PILOT database: {0}", 60119),
                    ex.Message))
        End Try

        Return soilClassificationslu

    End Function

    ''' <summary>
    ''' Load Iowa counties from PILOT Access database
    ''' </summary>
    Public Function LoadIowaCounties(ByVal pilotConnection As OleDbConnection) _
        As Dictionary(Of Integer, String)

        Dim iowaCountieslu As New Dictionary(Of Integer, String)

        Try
            Dim iowaCountiesQuery As String =
                    TextDecoder.Decode("SELECT * FROM Iowa_Counties ORDER BY County_Number;", 61635)

            Using iowaCountiesCommand As New OleDbCommand(iowaCountiesQuery, pilotConnection)
                Using iowaCountiesReader As OleDbDataReader = iowaCountiesCommand.ExecuteReader()

                    Dim countyID As Integer
                    Dim countyName As String

                    While iowaCountiesReader.Read()
                        ' County number is the key and county name the value. A null number uses
                        ' the same shared fallback key, and a later duplicate overwrites an
                        ' earlier one.
                        countyID = If(IsDBNull(iowaCountiesReader(TextDecoder.Decode("County_Number", 58576))), BinaryResources.GetInt(1),
                                      CInt(iowaCountiesReader(TextDecoder.Decode("County_Number", 58576))))
                        countyName = If(IsDBNull(iowaCountiesReader(TextDecoder.Decode("County", 61477))), "",
                                        iowaCountiesReader(TextDecoder.Decode("County", 61477)).ToString())

                        iowaCountieslu(countyID) = countyName
                    End While
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(
                String.Format(
                    TextDecoder.Decode("Error loading Iowa counties from PILOT database: {0}", 60526),
                    ex.Message))
        End Try

        ' The dictionary is returned even after an error, so callers get an empty or partial
        ' dictionary rather than Nothing.
        Return iowaCountieslu

    End Function

End Module
