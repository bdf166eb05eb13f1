' Looks up display text and engineering section data for piles, using a database connection the
' caller supplies. Three lookup helpers each turn a code into a description from a lookup table.
' They return an empty string when the input is blank, no row matches or the query fails.
' GetPileSectionProperties reads a pile-type name and hands the two section ids to a type-specific
' reader, which fills a dictionary with the row's values. Failures come back as a "MESSAGE" entry,
' not as exceptions.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Helper method to get pile type description
        ''' </summary>
        Private Function GetPileTypeDescription(conn As IDbConnection, typeId As String) As String
            ' A blank id skips the query entirely, so callers get the same "" as for an unknown
            ' id.
            If String.IsNullOrEmpty(typeId) Then Return ""
            Try
                Dim tsql As String = "SELECT STL_TYPE_DESC FROM LKP_Pile_Types WHERE STL_TYPE_NO = ?"
                Using cmd As IDbCommand = _database.CreateCommand(tsql, conn)
                    _database.CreateParameter("@TYPE_ID", typeId, cmd)
                    Dim result = cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing when no row matches; a NULL column comes back as
                    ' DBNull, whose ToString is "", so both cases yield "".
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            Catch
                ' Every error is swallowed here, so a broken connection looks the same to the
                ' caller as a missing description.
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Helper method to get construction method description
        ''' </summary>
        Private Function GetConstructionMethodDescription(conn As IDbConnection, construids As String) As String
            If String.IsNullOrEmpty(construids) Then Return ""
            Try
                ' Same pattern as the pile-type lookup: one positional placeholder bound from
                ' construids.
                Dim tsql As String = "SELECT CONSTRUCTION_METHOD_DESC FROM LKP_Construction_Codes WHERE CONSTRUC_NO = ?"
                Using cmd As IDbCommand = _database.CreateCommand(tsql, conn)
                    _database.CreateParameter("@CONSTRUCTION_METHOD", construids, cmd)
                    Dim result = cmd.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Helper method to get tip treatment description from LKP_Pile_Tip_Details table
        ''' </summary>
        Private Function GetTipTreatmentDescription(conn As IDbConnection, tipId As String, crossSectionId As String) As String
            ' The tip description is keyed by both tip and cross-section, so both must be present
            ' or nothing is queried.
            If String.IsNullOrEmpty(tipId) OrElse String.IsNullOrEmpty(crossSectionId) Then Return ""
            Try
                Dim tsql As String = "SELECT TIP_DESC FROM LKP_Pile_Tip_Details WHERE TIP_NO = ? AND PILE_SECTION_NO = ?"
                Using cmd As IDbCommand = _database.CreateCommand(tsql, conn)
                    ' The query uses positional ? placeholders, so parameters are added in the
                    ' same order as TIP_NO and PILE_SECTION_NO appear.
                    _database.CreateParameter("@TIP_NO", tipId, cmd)
                    _database.CreateParameter("@PILE_SECTION_NO", crossSectionId, cmd)
                    Dim result = cmd.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Helper method to get pile section properties from specific pile type tables
        ''' </summary>
        Private Function GetPileSectionProperties(conn As IDbConnection, CrossSectionID As Integer, pileType As String, secid As Integer) As Dictionary(Of String, Object)
            Dim properties As New Dictionary(Of String, Object)
            Try
                ' Map pile types to their section property queries
                Select Case pileType?.ToUpper()
                    Case "H-PILE", "HP", "H"
                        ' The dictionary created above is replaced by the one the reader returns,
                        ' so any "MESSAGE" it holds comes from that reader.
                        properties = GetHPileSectionProperties(conn, CrossSectionID, secid)

                    Case "STEEL PIPES", "PIPE", "STEEL PIPE"
                        properties = GetSteelPipeSectionProperties(conn, CrossSectionID, secid)

                    Case "DRILLED_SHAFTS", "DRILLED SHAFT", "CIDH", "PIDH"
                        properties = GetDrilledShaftSectionProperties(conn, CrossSectionID, secid)

                    Case "AUGER_CAST_PILES", "AUGER CAST", "ACIP"
                        properties = GetAugerCastSectionProperties(conn, CrossSectionID, secid)

                    Case "MONOTUBE", "MIP", "MONO"
                        properties = GetMonotubeSectionProperties(conn, CrossSectionID, secid)

                    Case "STEP_TAPER", "STEP TAPER", "STEP"
                        properties = GetStepTaperSectionProperties(conn, CrossSectionID, secid)

                    Case "TIMBER", "WOOD"
                        properties = GetTimberSectionProperties(conn, CrossSectionID, secid)

                    Case "POLYCONCRETE", "POLY"
                        properties = GetPolyconcreteSectionProperties(conn, CrossSectionID, secid)

                    Case "CONCRETE CYLINDER", "CONCRETE", "CYLINDER"
                        properties = GetConcreteCylinderSectionProperties(conn, CrossSectionID, secid)

                    Case Else
                        ' An unrecognised type returns a dictionary whose only key is "MESSAGE",
                        ' which callers can test for.
                        properties("MESSAGE") = $"Section data not available for pile type: {pileType}"
                End Select
            Catch ex As Exception
                ' Only exceptions the type-specific reader lets escape reach here; the H-pile
                ' reader catches its own.
                properties("MESSAGE") = $"Error accessing pile section data: {ex.Message}"
            End Try
            Return properties
        End Function

        ''' <summary>
        ''' Get H-Pile section properties from database for specific material and section
        ''' </summary>
        Private Function GetHPileSectionProperties(conn As IDbConnection, pmtId As Integer, pbdno As Integer) As Dictionary(Of String, Object)
            Dim properties As New Dictionary(Of String, Object)
            ' CrossSectionID from the dispatcher arrives as pmtId and binds to PMT_NO; secid
            ' arrives as pbdno and binds to PBD_NO.
            Dim tsql As String = "SELECT DESCRIPTION, Depth, Weight, Dbf, Tf, Tw, Af, Sx, Ix, Rx, Area FROM H_PILE WHERE PMT_NO = ? AND PBD_NO = ?"
            Try
                Using cmd As IDbCommand = _database.CreateCommand(tsql, conn)
                    _database.CreateParameter("@PMT_NO", pmtId, cmd)
                    _database.CreateParameter("@PBD_NO", pbdno, cmd)
                    Using reader As IDataReader = cmd.ExecuteReader()
                        ' Only the first matching row is used. If none matches, the dictionary is
                        ' returned empty, without a "MESSAGE" key.
                        If reader.Read() Then
                            properties("DESCRIPTION") = SafeGetString(reader, "DESCRIPTION", "")
                            properties("Depth") = SafeGetDouble(reader, "Depth", Nothing)
                            properties("Weight") = SafeGetDouble(reader, "Weight", Nothing)
                            ' The key is stored as "DBF" while the column is "Dbf"; Dictionary
                            ' keys are case-sensitive by default, so callers must use "DBF".
                            properties("DBF") = SafeGetDouble(reader, "Dbf", Nothing)
                            properties("Tf") = SafeGetDouble(reader, "Tf", Nothing)
                            properties("Tw") = SafeGetDouble(reader, "Tw", Nothing)
                            properties("Af") = SafeGetDouble(reader, "Af", Nothing)
                            properties("Sx") = SafeGetDouble(reader, "Sx", Nothing)
                            properties("Ix") = SafeGetDouble(reader, "Ix", Nothing)
                            properties("Rx") = SafeGetDouble(reader, "Rx", Nothing)
                            properties("Area") = SafeGetDouble(reader, "Area", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' A failure partway through reading leaves the values already stored, alongside
                ' this message.
                properties("MESSAGE") = $"Error reading H-pile data: {ex.Message}"
            End Try
            Return properties
        End Function

    End Class

End Module
