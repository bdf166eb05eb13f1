Public Class DeepFNDFlattenerExample

    ''' <summary>
    ''' Example of how to use the DeepFND data flattener
    ''' </summary>
    Public Shared Sub ProcessDeepFNDJSONFile(jsonFilePath As String, outputDirectory As String)
        Try
            ' Read the JSON file
            Dim jsonContent As String = IO.File.ReadAllText(jsonFilePath)

            ' Create flattener instance
            Dim flattener As New DeepFNDDataFlattener()

            ' Flatten the JSON into tables
            Dim tables As Dictionary(Of String, DataTable) = DeepFNDDataFlattener.FlattenDeepFNDJSON(jsonContent)

            ' Ensure output directory exists
            If Not IO.Directory.Exists(outputDirectory) Then
                IO.Directory.CreateDirectory(outputDirectory)
            End If

            ' Export tables to CSV
            DeepFNDDataFlattener.ExportTablesToCSV(tables, outputDirectory)

            Console.WriteLine($"CSV files exported to: {outputDirectory}")
            For Each table As KeyValuePair(Of String, DataTable) In tables
                Console.WriteLine($"- {table.Key}.csv ({table.Value.Rows.Count} rows)")
            Next

        Catch ex As Exception
            Console.WriteLine($"Error processing DeepFND JSON file: {ex.Message}")
        End Try
    End Sub

End Class
