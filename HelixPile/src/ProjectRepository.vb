' Loads the SoilLayer rows belonging to a set of pile records and copies each row's columns into a
' FhwaProperties object, one object per row.
Partial Friend Module SectionPropertyQueries
    Partial Public Class ProjectRepository
        Private _database As DatabaseAccess

        ''' <summary>
        ''' Returns an empty list without running a query when no boreholes are given; conn belongs
        ''' to the caller and is neither opened nor closed here.
        ''' </summary>
        Private Function GetSoilLayers(conn As IDbConnection, boreholes As List(Of PileRecord)) As List(Of FhwaProperties)
            Dim layers As New List(Of FhwaProperties)
            If boreholes.Count = 0 Then Return layers

            Dim projectId As Integer = boreholes(BinaryResources.GetInt(1)).SectionCount
            ' Each PileNumber becomes one entry of the IN list, so PileNumbers 4 and 9 give "4,9";
            ' a repeated number only repeats in the list.
            Dim idsAllStr As String = String.Join(",", boreholes.Select(Function(f) f.PileNumber.ToString()))
            Dim sql As String = String.Format("SELECT * FROM SoilLayer WHERE BoreHoleID IN ({0})", idsAllStr)

            Using cmd As IDbCommand = Me._database.CreateCommand(sql, conn)
                Me._database.CreateParameter("projectId", projectId, cmd)
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim layer As New FhwaProperties
                        layer.ReadingId = Me.SafeGetInt32(reader, "Order", BinaryResources.GetInt(1))
                        layer.ReadingIndex = Me.SafeGetInt32(reader, "CaseType", BinaryResources.GetInt(1))
                        ' ReadingValue unwraps the result with .Value, whereas Minimum through
                        ' StdDeviation store the result as returned, with Nothing as their
                        ' fallback argument.
                        layer.ReadingValue = Me.SafeGetDouble(reader, "StratumHeight", BinaryResources.GetDouble(8)).Value
                        layer.Remarks2 = Me.SafeGetString(reader, "SoilName", "")
                        layer.SampleCode = Me.SafeGetString(reader, "GroundWaterStatus", "")
                        layer.SourceName = Me.SafeGetString(reader, "GeoWaterStatus", "")
                        layer.Minimum = Me.SafeGetDouble(reader, "ES", Nothing)
                        layer.Maximum = Me.SafeGetDouble(reader, "PoissonsRatio", Nothing)
                        layer.Average = Me.SafeGetDouble(reader, "XRotation", Nothing)
                        layer.StdDeviation = Me.SafeGetDouble(reader, "YRotation", Nothing)
                        ' The SQL has no ORDER BY, so the list follows whatever order the database
                        ' returns.
                        layers.Add(layer)
                    End While
                End Using
            End Using

            ' The Using blocks dispose the reader and command first; a query matching no rows
            ' yields an empty list.
            Return layers
        End Function

    End Class
End Module
