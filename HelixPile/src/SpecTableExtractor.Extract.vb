' Turns each already-parsed borehole table (a BoringTable whose rows map column keys to cell text)
' into a typed list of records: piezometric readings, test parameters, SPT, CPT, Atterberg and
' triaxial data. Every extractor follows the same path: it returns an empty list for a missing or
' empty table, builds one record per row, copies each cell whose decoded column key exists in that
' row, and parses numeric cells with SafeParseDouble or SafeParseInteger. A record is kept only
' when its identifying text field is non-empty, so rows without that field are skipped rather than
' reported. The methods share no state, and they can be called in any order.
Partial Friend Module BoreholeImport
Partial Public Class DingoExcelImporter

        ' ===================================================
        ' PHÂN TÍCH VÀ TRÍCH XUẤT DỮ LIỆU THEO SPEC
        ' ===================================================
        Private Function ExtractPiezometricHead(pb As BoringTable) As List(Of LayerRecord)
            Dim result As New List(Of LayerRecord)

            ' A Nothing table and a table with zero rows both give a fresh empty list, so callers
            ' never receive Nothing.
            If pb Is Nothing OrElse pb.Rows.Count = 0 Then Return result

            For Each row In pb.Rows
                Dim item As New LayerRecord()

                ' When the label column is absent, Label stays Nothing, and the check further down
                ' treats that the same as an empty label.
                If row.ContainsKey(TextDecoder.Decode("", 61740)) Then item.Label = row(TextDecoder.Decode("", 61740))
                If row.ContainsKey(TextDecoder.Decode("", 57437)) Then item.Pressure = SafeParseDouble(row(TextDecoder.Decode("", 57437)))
                If row.ContainsKey(TextDecoder.Decode("", 62602)) Then item.Unit = row(TextDecoder.Decode("", 62602))
                ' Unlike the other fields, the temperature is parsed inside this block: any
                ' failure jumps to the Catch, which skips the rest of the row, so the record is
                ' not added.
                Try
                    If row.ContainsKey(TextDecoder.Decode("", 60183)) Then
                        Dim kl As String = row(TextDecoder.Decode("", 60183))
                        Dim parsed As Double
                        ' Double.TryParse without a format provider uses the current culture's
                        ' decimal separator. For example, text "abc" returns False, the throw
                        ' lands in the Catch, and that row is dropped even if it has a label.
                        If Not Double.TryParse(kl, parsed) Then
                            Throw New Exception()
                        End If
                        item.Temperature = parsed
                        ' The Add sits inside the temperature branch, so a row is kept only when
                        ' the temperature column exists and parses. For example, Label "P1" with
                        ' temperature "12.5" is added, Label "P1" with no temperature column is
                        ' not, and Label "" with "12.5" is not.
                        If item.Label IsNot Nothing AndAlso item.Label <> "" Then result.Add(item)
                    End If
                Catch ex As Exception


                End Try


            Next

            ' Records keep the order of their rows in the table.
            Return result
        End Function

        Private Function ExtractParameters(pb As BoringTable) As List(Of BoreholeData)
            Dim result As New List(Of BoreholeData)

            If pb Is Nothing OrElse pb.Rows.Count = 0 Then Return result

            For Each row In pb.Rows
                Dim item As New BoreholeData()

                ' These parameter fields are copied as raw cell text, with no numeric parsing, so
                ' the text is stored exactly as read from the row.
                If row.ContainsKey(TextDecoder.Decode("", 62992)) Then item.Test = row(TextDecoder.Decode("", 62992))
                If row.ContainsKey(TextDecoder.Decode("", 60641)) Then item.Batch = row(TextDecoder.Decode("", 60641))
                If row.ContainsKey(TextDecoder.Decode("", 59230)) Then item.[Operator] = row(TextDecoder.Decode("", 59230))
                If row.ContainsKey(TextDecoder.Decode("", 61115)) Then item.Machine = row(TextDecoder.Decode("", 61115))
                If row.ContainsKey(TextDecoder.Decode("", 62038)) Then item.Sieve = row(TextDecoder.Decode("", 62038))
                If row.ContainsKey(TextDecoder.Decode("", 62497)) Then item.Moisture = row(TextDecoder.Decode("", 62497))
                If row.ContainsKey(TextDecoder.Decode("", 60194)) Then item.Density = row(TextDecoder.Decode("", 60194))
                If row.ContainsKey(TextDecoder.Decode("", 62830)) Then item.Porosity = row(TextDecoder.Decode("", 62830))
                If row.ContainsKey(TextDecoder.Decode("", 61825)) Then item.Saturation = row(TextDecoder.Decode("", 61825))
                If row.ContainsKey(TextDecoder.Decode("", 59331)) Then item.VoidRatio = row(TextDecoder.Decode("", 59331))
                If row.ContainsKey(TextDecoder.Decode("", 58105)) Then item.Plasticity = row(TextDecoder.Decode("", 58105))
                If row.ContainsKey(TextDecoder.Decode("", 63213)) Then item.Organic = row(TextDecoder.Decode("", 63213))
                If row.ContainsKey(TextDecoder.Decode("", 58929)) Then item.Remarks = row(TextDecoder.Decode("", 58929))
                ' Only rows with a non-empty Test value become records; a row whose other columns
                ' are filled but whose Test cell is missing or blank is left out.
                If item.Test IsNot Nothing AndAlso item.Test <> "" Then result.Add(item)

            Next

            Return result
        End Function

        Private Function ExtractSPTData(pb As BoringTable) As List(Of SptRecord)
            Dim result As New List(Of SptRecord)

            If pb Is Nothing OrElse pb.Rows.Count = 0 Then Return result

            For Each row In pb.Rows
                Dim item As New SptRecord()

                If row.ContainsKey(TextDecoder.Decode("", 63447)) Then item.Label = row(TextDecoder.Decode("", 63447))
                If row.ContainsKey(TextDecoder.Decode("", 58472)) Then item.Depth = SafeParseDouble(row(TextDecoder.Decode("", 58472)))
                ' When a row has both depth columns, this second read replaces the depth set just
                ' above; when it has only one, that one is used.
                If row.ContainsKey(TextDecoder.Decode("", 62131)) Then item.Depth = SafeParseDouble(row(TextDecoder.Decode("", 62131)))
                If row.ContainsKey(TextDecoder.Decode("", 62687)) Then item.Sequence = SafeParseInteger(row(TextDecoder.Decode("", 62687)))
                If row.ContainsKey(TextDecoder.Decode("", 61981)) Then item.Sequence = SafeParseDouble(row(TextDecoder.Decode("", 61981)))
                If row.ContainsKey(TextDecoder.Decode("", 60125)) Then item.Thickness = SafeParseDouble(row(TextDecoder.Decode("", 60125)))
                If row.ContainsKey(TextDecoder.Decode("", 63083)) Then item.Method = row(TextDecoder.Decode("", 63083))
                If row.ContainsKey(TextDecoder.Decode("", 63714)) Then item.Notes = row(TextDecoder.Decode("", 63714))
                If row.ContainsKey(TextDecoder.Decode("", 57566)) Then item.Remarks = row(TextDecoder.Decode("", 57566))
                ' Records without a non-empty Label are dropped here, whatever their depth or
                ' sequence values hold.
                If item.Label IsNot Nothing AndAlso item.Label <> "" Then result.Add(item)

            Next

            Return result
        End Function

        Private Function ExtractCPTData(pb As BoringTable) As List(Of CptReading)
            Dim result As New List(Of CptReading)

            If pb Is Nothing OrElse pb.Rows.Count = 0 Then Return result

            For Each row In pb.Rows
                Dim item As New CptReading()

                If row.ContainsKey(TextDecoder.Decode("", 62406)) Then item.Designation = row(TextDecoder.Decode("", 62406))
                If row.ContainsKey(TextDecoder.Decode("", 60417)) Then item.Depth = SafeParseDouble(row(TextDecoder.Decode("", 60417)))
                If row.ContainsKey(TextDecoder.Decode("", 58577)) Then item.PlasticLimit = SafeParseDouble(row(TextDecoder.Decode("", 58577)))
                If row.ContainsKey(TextDecoder.Decode("", 61092)) Then item.LiquidLimit = SafeParseDouble(row(TextDecoder.Decode("", 61092)))
                If row.ContainsKey(TextDecoder.Decode("", 61431)) Then item.Passing = SafeParseDouble(row(TextDecoder.Decode("", 61431)))
                If row.ContainsKey(TextDecoder.Decode("", 60450)) Then item.Cohesion = SafeParseDouble(row(TextDecoder.Decode("", 60450)))
                ' As with depth in the SPT extractor, a row holding both cohesion columns ends up
                ' with the value from this later column.
                If row.ContainsKey(TextDecoder.Decode("", 60122)) Then item.Cohesion = SafeParseDouble(row(TextDecoder.Decode("", 60122)))
                If row.ContainsKey(TextDecoder.Decode("", 59211)) Then item.Porosity = SafeParseDouble(row(TextDecoder.Decode("", 59211)))
                If row.ContainsKey(TextDecoder.Decode("", 63550)) Then item.Friction = SafeParseDouble(row(TextDecoder.Decode("", 63550)))
                If row.ContainsKey(TextDecoder.Decode("", 60775)) Then item.SoilType = row(TextDecoder.Decode("", 60775))
                If row.ContainsKey(TextDecoder.Decode("", 57517)) Then item.Remarks = row(TextDecoder.Decode("", 57517))
                ' A CPT record needs both a non-empty Designation and a depth value; either one
                ' missing drops the row.
                If item.Designation IsNot Nothing AndAlso item.Designation <> "" Then

                    ' Rows that carry a designation but whose Depth has no value, for example
                    ' because the depth column is absent, are not added.
                    If item.Depth.HasValue Then result.Add(item)
                End If


            Next

            Return result
        End Function

        Private Function ExtractAtterbergLimits(pb As BoringTable) As List(Of AtterbergRecord)
            Dim result As New List(Of AtterbergRecord)

            If pb Is Nothing OrElse pb.Rows.Count = 0 Then Return result

            For Each row In pb.Rows
                Dim item As New AtterbergRecord()

                If row.ContainsKey(TextDecoder.Decode("", 61717)) Then item.Name2 = row(TextDecoder.Decode("", 61717))
                ' Depth, modulus, Poisson's ratio and the two limits go through SafeParseDouble,
                ' while Description is kept as text.
                If row.ContainsKey(TextDecoder.Decode("", 63355)) Then item.Depth = SafeParseDouble(row(TextDecoder.Decode("", 63355)))
                If row.ContainsKey(TextDecoder.Decode("", 62131)) Then item.Modulus = SafeParseDouble(row(TextDecoder.Decode("", 62131)))
                If row.ContainsKey(TextDecoder.Decode("", 58065)) Then item.Poisson = SafeParseDouble(row(TextDecoder.Decode("", 58065)))
                If row.ContainsKey(TextDecoder.Decode("", 59558)) Then item.LiquidLimit = SafeParseDouble(row(TextDecoder.Decode("", 59558)))
                If row.ContainsKey(TextDecoder.Decode("", 61006)) Then item.PlasticLimit = SafeParseDouble(row(TextDecoder.Decode("", 61006)))
                If row.ContainsKey(TextDecoder.Decode("", 59272)) Then item.Description = row(TextDecoder.Decode("", 59272))
                ' Name2 is the only field checked, so a row with blank numeric cells but a
                ' non-empty Name2 is still added.
                If item.Name2 IsNot Nothing AndAlso item.Name2 <> "" Then result.Add(item)

            Next

            Return result
        End Function

        Private Function ExtractTriaxialTests(pb As BoringTable) As List(Of TriaxialTest)
            Dim result As New List(Of TriaxialTest)

            If pb Is Nothing OrElse pb.Rows.Count = 0 Then Return result

            For Each row In pb.Rows
                Dim item As New TriaxialTest()

                If row.ContainsKey(TextDecoder.Decode("", 59051)) Then item.LocationName = row(TextDecoder.Decode("", 59051))
                ' Each numeric triaxial field is read only when its column exists in the row;
                ' otherwise that field keeps the default from the new TriaxialTest.
                If row.ContainsKey(TextDecoder.Decode("", 62077)) Then item.Depth = SafeParseDouble(row(TextDecoder.Decode("", 62077)))
                If row.ContainsKey(TextDecoder.Decode("", 61381)) Then item.MoistureContent = SafeParseDouble(row(TextDecoder.Decode("", 61381)))
                If row.ContainsKey(TextDecoder.Decode("", 62429)) Then item.DryDensity = SafeParseDouble(row(TextDecoder.Decode("", 62429)))
                If row.ContainsKey(TextDecoder.Decode("", 59797)) Then item.VoidRatio = SafeParseDouble(row(TextDecoder.Decode("", 59797)))
                If row.ContainsKey(TextDecoder.Decode("", 61488)) Then item.TestType = row(TextDecoder.Decode("", 61488))
                If row.ContainsKey(TextDecoder.Decode("", 58898)) Then item.Remarks = row(TextDecoder.Decode("", 58898))
                ' For example, a row with LocationName "BH-2" and no depth column is added with
                ' its default depth, while a row with an empty LocationName is skipped.
                If item.LocationName IsNot Nothing AndAlso item.LocationName <> "" Then result.Add(item)


            Next

            ' The list holds at most one record per row, in table order, and is empty when no row
            ' passes the LocationName check.
            Return result
        End Function


End Class
End Module
