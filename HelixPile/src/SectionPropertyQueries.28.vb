' Looks up one steel pipe section by its tube id and section id through the repository's database
' helper, and returns the section's geometric and mass properties, plus the tube and section
' codes, as a string-keyed dictionary rather than a typed object.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

#Region "Hàm truy xuất dữ liệu thép theo mã"

        ''' <summary>
        ''' Returns an empty dictionary when no row matches both ids, so callers should check for
        ''' missing keys and for an "Error" key instead of expecting an exception.
        ''' </summary>
        Private Function GetSteelPipeSectionProperties(cnn As IDbConnection, ThepTubeId As Integer, SectionId As Integer) As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)
            ' Because of the inner join, a section whose tube row is missing returns no row; the
            ' aliases TubeCode, SectionCode and Sectional_Area are the names the reader lookups
            ' below use.
            Dim sql As String = "SELECT t.Code AS TubeCode, s.Code AS SectionCode, " &
                                "s.Od, s.A AS Sectional_Area, s.T, s.D, s.H, s.Ix, s.Iy, s.WeightPerM, s.G " &
                                "FROM SteelPipeSection s " &
                                "INNER JOIN SteelPipeTube t ON s.ThepTubeId = t.Id " &
                                "WHERE s.ThepTubeId = @ThepTubeId AND s.Id = @SectionId"
            Try
                Using cmd As IDbCommand = Me._database.CreateCommand(sql, cnn)
                    Me._database.CreateParameter("@ThepTubeId", ThepTubeId, cmd)
                    Me._database.CreateParameter("@SectionId", SectionId, cmd)
                    Using reader As IDataReader = cmd.ExecuteReader()
                        ' Only the first row is read, since the filter on the section id is
                        ' expected to match at most one.
                        If reader.Read Then
                            result("Od") = SafeGetDouble(reader, "Od", Nothing)
                            result("Sectional_Area") = SafeGetDouble(reader, "Sectional_Area", Nothing)
                            result("T") = SafeGetDouble(reader, "T", Nothing)
                            result("D") = SafeGetDouble(reader, "D", Nothing)
                            result("H") = SafeGetDouble(reader, "H", Nothing)
                            result("Ix") = SafeGetDouble(reader, "Ix", Nothing)
                            result("Iy") = SafeGetDouble(reader, "Iy", Nothing)
                            result("WeightPerM") = SafeGetDouble(reader, "WeightPerM", Nothing)
                            result("G") = SafeGetDouble(reader, "G", Nothing)
                            result("TubeCode") = SafeGetString(reader, "TubeCode", "")
                            result("ExtraValue1") = SafeGetDouble(reader, "ExtraValue1", Nothing)
                            result("ExtraValue2") = SafeGetDouble(reader, "ExtraValue2", Nothing)
                            result("SectionCode") = SafeGetString(reader, "SectionCode", "")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Any failure during command creation or reading ends up here, so keys filled
                ' before the failure stay in the result next to this message.
                result("Error") = $"Lỗi GetSteelPipeSectionProperties: {ex.Message}"
            End Try
            Return result
        End Function
#End Region

    End Class

End Module
