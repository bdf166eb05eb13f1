' Builds the deep-foundation list for one project from the FHWA database. GetDeepFoundations reads
' the project's rows from tbl_DeepFoundation and fills an FHWAFoundation from each one. For each
' row it then runs more queries on the same connection, while the outer reader is still open:
' description text from the lookup tables, a section-property dictionary chosen by pile type, and
' bottom cleanout data for "BC" piles. The lookup helpers turn any failure into an empty string.
' The section-property readers record a failure under an "Error" key instead of throwing. Every
' query uses positional "?" placeholders, so parameters must be added in the same order as the
' placeholders appear.
Imports HelixPile
Namespace Global.HelixPile
Partial Module MOD_ImportFHWAdatabase

    Partial Public Class FHWADataRetriever


        ''' <summary>
        ''' Maps FHWA country codes to our internal country names
        ''' </summary>
        Private Function MapCountryCodeToName(countryCode As String) As String
            ' A null or empty code gives an empty name rather than echoing the input back.
            If String.IsNullOrEmpty(countryCode) Then Return ""

            ' Matching happens on a trimmed, upper-cased copy, so " us " and "Us" both map to
            ' United States. The fallthrough returns the caller's original string unchanged, so "
            ' nz " comes back as " nz ", with its spaces and case kept.
            Select Case countryCode.ToUpper().Trim()
                Case "USA", "US" : Return "United States"
                Case "CAN", "CA", "CANADA" : Return "Canada"
                Case "MEX", "MX", "MEXICO" : Return "Mexico"
                Case "GBR", "GB", "UK" : Return "United Kingdom"
                Case "FRA", "FR" : Return "France"
                Case "DEU", "DE", "GER" : Return "Germany"
                Case "JPN", "JP" : Return "Japan"
                Case "AUS", "AU" : Return "Australia"
                Case "BRA", "BR" : Return "Brazil"
                Case "CHN", "CN" : Return "China"
                Case "IND", "IN" : Return "India"
                Case "RUS", "RU" : Return "Russia"
                Case Else : Return countryCode ' Return code if we don't recognize it
            End Select
        End Function

        ''' <summary>
        ''' Returns one FHWAFoundation per tbl_DeepFoundation row of the project, ordered by pile
        ''' designation. A project with no rows gives an empty list. The main query has no Try
        ''' block, so a failure there reaches the caller, while the per-row lookups handle their own
        ''' errors.
        ''' </summary>
        Private Function GetDeepFoundations(connection As IDbConnection, projectKey As Integer) As List(Of FHWAFoundation)
            Dim foundations As New List(Of FHWAFoundation)

            ' The single "?" is the project key. The column aliases here must match the names
            ' passed to the SafeGet helpers below, or those reads fall back to their defaults.
            Dim query = "
SELECT 
    lng_KeyProject,
    lng_KeyDeepFoundation,
    txt_PileDesignation,
    txt_PileType,
    txt_ConstructionMethodCode,
    txt_GeometryCode,
    txt_TipTreatmentCode,
    dbl_GroundElevation,
    dbl_TopElevation,
    dbl_TipElevation,
    dbl_TotalLength,
    dbl_EmbeddedLength,
    dbl_PermanentCasedLength,
    dbl_PermanentCasingBottomElevation,
    dte_InstallStartDate,
    dte_InstallEndDate,
    txt_InstallationSubcontractor,
    dbl_Latitude,
    dbl_Longitude,
    txt_Remarks
FROM tbl_DeepFoundation 
WHERE lng_KeyProject = ?
ORDER BY txt_PileDesignation"

            ' Binding to "?" goes by position, so what counts is that this is the only parameter
            ' and matches the one placeholder.
            Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                Using reader As IDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim foundation As New FHWAFoundation()

                        ' Basic identifiers
                        foundation.FoundationKey = SafeGetInt32(reader, "lng_KeyDeepFoundation", 0)
                        ' Both keys default to 0 when the column is null. These keys are then
                        ' passed to every per-row sub-query, so a 0 key would match no description
                        ' rows.
                        foundation.ProjectKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                        foundation.PileDesignation = SafeGetString(reader, "txt_PileDesignation", "")
                        foundation.PileType = SafeGetString(reader, "txt_PileType", "")
                        foundation.ConstructionMethod = SafeGetString(reader, "txt_ConstructionMethodCode", "")

                        ' Length and elevation columns come directly from tbl_DeepFoundation
                        ' These values exist in the main foundation table, not the description tables
                        foundation.Length = SafeGetDouble(reader, "dbl_TotalLength", Nothing)
                        ' EmbeddedLength is nullable and is tested with HasValue below, so a
                        ' missing database value has to stay distinct from a real zero.
                        foundation.EmbeddedLength = SafeGetDouble(reader, "dbl_EmbeddedLength", Nothing)
                        foundation.GroundElevation = SafeGetDouble(reader, "dbl_GroundElevation", Nothing)
                        foundation.TipElevation = SafeGetDouble(reader, "dbl_TipElevation", Nothing)

                        ' Dates and location - basic foundation data that should always be available
                        foundation.InstallDate = SafeGetDateTime(reader, "dte_InstallStartDate")
                        foundation.Latitude = SafeGetDouble(reader, "dbl_Latitude", Nothing)
                        foundation.Longitude = SafeGetDouble(reader, "dbl_Longitude", Nothing)
                        foundation.Remarks = SafeGetString(reader, "txt_Remarks", "")

                        ' Geometry and tip treatment codes
                        foundation.GeometryCode = SafeGetString(reader, "txt_GeometryCode", "")
                        foundation.TipTreatmentCode = SafeGetString(reader, "txt_TipTreatmentCode", "")
                        foundation.PermanentCasedLength = SafeGetDouble(reader, "dbl_PermanentCasedLength", Nothing)

                        ' Additional foundation fields that are always available
                        foundation.InstallationSubcontractor = SafeGetString(reader, "txt_InstallationSubcontractor", "")

                        ' Get descriptive text from lookup tables
                        foundation.PileTypeDescription = GetPileTypeDescription(connection, foundation.PileType)
                        foundation.ConstructionMethodDescription = GetConstructionMethodDescription(connection, foundation.ConstructionMethod)
                        ' Tip treatment codes are looked up together with the pile type, because
                        ' lkp_PileTipTreatment is keyed on both columns.
                        foundation.TipTreatmentDescription = GetTipTreatmentDescription(connection, foundation.PileType, foundation.TipTreatmentCode)

                        ' Enhanced section properties - call once and store result
                        foundation.SectionProperties = GetPileSectionProperties(connection, foundation.FoundationKey, foundation.PileType, foundation.ProjectKey)

                        ' Verify data is being read correctly
                        If foundation.EmbeddedLength.HasValue Then
                            ' This is console diagnostics only and changes nothing in the returned
                            ' data. The "mm" label is just text in the message.
                            Console.WriteLine($"Foundation {foundation.PileDesignation}: Total={foundation.Length} mm, Embedded={foundation.EmbeddedLength} mm")
                        Else
                            Console.WriteLine($"Foundation {foundation.PileDesignation}: Total={foundation.Length} mm, Embedded=NULL")
                        End If

                        ' Enhanced data retrieval for drilled shafts with bells
                        If foundation.PileType?.ToUpper() = "BC" Then
                            ' Add bottom cleanout information for bell components
                            Dim cleanoutInfo = GetBottomCleanOutMethod(connection, foundation.ProjectKey, foundation.FoundationKey)
                            ' Item1 holds the cleanout method code and Item2 holds its
                            ' description, in that order.
                            foundation.BottomCleanOutMethod = cleanoutInfo.Item1
                            foundation.BottomCleanOutDescription = cleanoutInfo.Item2
                            Console.WriteLine($"Enhanced foundation {foundation.PileDesignation} with cleanout: {cleanoutInfo.Item1}")
                        End If

                        foundations.Add(foundation)
                    End While
                End Using
            End Using

            Return foundations
        End Function

        ''' <summary>
        ''' Returns "" in three cases: the code is empty, no lookup row matches, or the query
        ''' throws. Callers therefore cannot tell a missing description apart from a database error.
        ''' </summary>
        Private Function GetPileTypeDescription(connection As IDbConnection, pileType As String) As String
            If String.IsNullOrEmpty(pileType) Then Return ""

            Try
                Dim query = "SELECT txt_FoundationTypeDescription FROM lkp_DeepFoundationType WHERE txt_FoundationTypeCode = ?"

                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@PileType", pileType, command)
                    ' ExecuteScalar gives the first column of the first row, or Nothing when there
                    ' is no row. A DBNull result turns into "" through ToString.
                    Dim result = command.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Follows the same lookup pattern as GetPileTypeDescription, against
        ''' lkp_ConstructionMethod. Empty input, no match and any exception all give "".
        ''' </summary>
        Private Function GetConstructionMethodDescription(connection As IDbConnection, constructionMethod As String) As String
            If String.IsNullOrEmpty(constructionMethod) Then Return ""

            Try
                Dim query = "SELECT txt_ConstrMethodDescription FROM lkp_ConstructionMethod WHERE txt_ConstrMethodCode = ?"

                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ConstructionMethod", constructionMethod, command)
                    Dim result = command.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            Catch
                Return ""
            End Try
        End Function

        Private Function GetTipTreatmentDescription(connection As IDbConnection, pileType As String, tipTreatmentCode As String) As String
            ' Both parts of the composite key are needed. With either one missing, the query is
            ' skipped entirely.
            If String.IsNullOrEmpty(pileType) OrElse String.IsNullOrEmpty(tipTreatmentCode) Then Return ""

            Try
                Dim query = "SELECT txt_TipTreatmentDescription FROM lkp_PileTipTreatment WHERE txt_FoundationTypeCode = ? AND txt_TipTreatmentCode = ?"

                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@PileType", pileType, command)
                    ' Parameters are added in placeholder order, pile type first and then tip
                    ' treatment code. Swapping these two lines would search with the values
                    ' reversed.
                    dbConnection.CreateParameter("@TipTreatmentCode", tipTreatmentCode, command)
                    Dim result = command.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Chooses the type-specific reader from the pile type and always returns a dictionary,
        ''' never Nothing. An unknown type gives a single "Error" entry. For example, "XX" gives
        ''' {"Error": "Unknown pile type: XX"}, and a null type gives the same message with nothing
        ''' after the colon.
        ''' </summary>
        Private Function GetPileSectionProperties(connection As IDbConnection, foundationKey As Integer, pileType As String, projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionProps As New Dictionary(Of String, Object)

            Try
                Select Case pileType?.ToUpper()
                    Case "SH"  ' H-Pile
                        sectionProps = GetHPileSectionProperties(connection, foundationKey, projectKey)
                    Case "SPC", "SPO"  ' Steel Pipe
                        sectionProps = GetSteelPipeSectionProperties(connection, foundationKey, projectKey)
                    Case "BC", "MI", "FC"  ' Drilled Shaft
                        sectionProps = GetDrilledShaftSectionProperties(connection, foundationKey, projectKey)
                    Case "AC"  ' Auger Cast
                        sectionProps = GetAugerCastSectionProperties(connection, foundationKey, projectKey)
                    Case "M"   ' Monotube
                        sectionProps = GetMonotubeSectionProperties(connection, foundationKey, projectKey)
                    Case "ST"  ' Step Taper
                        sectionProps = GetStepTaperSectionProperties(connection, foundationKey, projectKey)
                    Case "T"   ' Timber
                        sectionProps = GetTimberSectionProperties(connection, foundationKey, projectKey)
                    Case "SC"  ' Polyconcrete
                        sectionProps = GetPolyconcreteSectionProperties(connection, foundationKey, projectKey)
                    Case "CC"  ' Concrete Cylinder
                        sectionProps = GetConcreteCylinderSectionProperties(connection, foundationKey, projectKey)
                    Case Else
                        ' Unrecognised types still return a dictionary, so callers check for the
                        ' "Error" key rather than for an empty result.
                        sectionProps("Error") = $"Unknown pile type: {pileType}"
                End Select
            Catch ex As Exception
                ' This catches failures that escape a type-specific reader. The new dictionary
                ' holds only this "Error" entry.
                sectionProps("Error") = $"Error getting section properties: {ex.Message}"
            End Try

            Return sectionProps
        End Function

        ''' <summary>
        ''' Reads the H-pile row that matches both the foundation key and the project key. No
        ''' matching row gives an empty dictionary. If a read fails partway, the keys already stored
        ''' stay in the dictionary alongside "Error".
        ''' </summary>
        Private Function GetHPileSectionProperties(connection As IDbConnection, foundationKey As Integer, projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionProps As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            txt_HpileCode,
            dbl_WeightPerUnitLength,
            dbl_CrossSectionArea,
            dbl_DepthSection,
            dbl_FlangeWidth,
            dbl_FlangeDepth,
            dbl_WebThickness,
            dbl_MomentInertiaXX,
            dbl_MomentInertiaYY,
            dbl_SteelModulus,
            dbl_SteelYieldStrength
        FROM tbl_DescriptionHPile
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    ' The foundation key is added before the project key, matching the order of
                    ' the two placeholders in the WHERE clause.
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        ' Only the first matching row is read. Any further rows for the same keys
                        ' are ignored.
                        If reader.Read() Then
                            sectionProps("HpileCode") = SafeGetString(reader, "txt_HpileCode", "")
                            sectionProps("WeightPerUnitLength") = SafeGetDouble(reader, "dbl_WeightPerUnitLength", Nothing)
                            sectionProps("CrossSectionArea") = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionProps("DepthSection") = SafeGetDouble(reader, "dbl_DepthSection", Nothing)
                            sectionProps("FlangeWidth") = SafeGetDouble(reader, "dbl_FlangeWidth", Nothing)
                            sectionProps("FlangeDepth") = SafeGetDouble(reader, "dbl_FlangeDepth", Nothing)
                            sectionProps("WebThickness") = SafeGetDouble(reader, "dbl_WebThickness", Nothing)
                            sectionProps("MomentInertiaXX") = SafeGetDouble(reader, "dbl_MomentInertiaXX", Nothing)
                            sectionProps("MomentInertiaYY") = SafeGetDouble(reader, "dbl_MomentInertiaYY", Nothing)
                            sectionProps("SteelModulus") = SafeGetDouble(reader, "dbl_SteelModulus", Nothing)
                            sectionProps("SteelYieldStrength") = SafeGetDouble(reader, "dbl_SteelYieldStrength", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' A failure here comes back as an "Error" entry in the dictionary, so
                ' GetPileSectionProperties never sees an exception from this reader.
                sectionProps("Error") = $"H-Pile properties error: {ex.Message}"
            End Try

            Return sectionProps
        End Function

        ''' <summary>
        ''' Serves both "SPC" and "SPO" piles with one query against tbl_DescriptionSteelPipe. The
        ''' row and error handling match the H-pile reader.
        ''' </summary>
        Private Function GetSteelPipeSectionProperties(connection As IDbConnection, foundationKey As Integer, projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionProps As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            dbl_WallThickness,
            dbl_OuterDiameter,
            dbl_InnerDiameter,
            dbl_CrossSectionArea,
            dbl_EndArea,
            dbl_MomentInertia,
            dbl_WeightPerUnitLength,
            dbl_SteelModulus,
            dbl_SteelYieldStrength,
            txt_ConcreteFilledYN,
            dbl_ConcreteDepth,
            dbl_ConcreteStrength,
            txt_ArtificialPlugYN
        FROM tbl_DescriptionSteelPipe
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            sectionProps("WallThickness") = SafeGetDouble(reader, "dbl_WallThickness", Nothing)
                            sectionProps("OuterDiameter") = SafeGetDouble(reader, "dbl_OuterDiameter", Nothing)
                            sectionProps("InnerDiameter") = SafeGetDouble(reader, "dbl_InnerDiameter", Nothing)
                            sectionProps("CrossSectionArea") = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionProps("EndArea") = SafeGetDouble(reader, "dbl_EndArea", Nothing)
                            sectionProps("MomentInertia") = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionProps("WeightPerUnitLength") = SafeGetDouble(reader, "dbl_WeightPerUnitLength", Nothing)
                            sectionProps("SteelModulus") = SafeGetDouble(reader, "dbl_SteelModulus", Nothing)
                            sectionProps("SteelYieldStrength") = SafeGetDouble(reader, "dbl_SteelYieldStrength", Nothing)
                            ' The YN columns are stored as raw strings and not converted to
                            ' Boolean, so consumers compare the text themselves.
                            sectionProps("ConcreteFilledYN") = SafeGetString(reader, "txt_ConcreteFilledYN", "")
                            sectionProps("ConcreteDepth") = SafeGetDouble(reader, "dbl_ConcreteDepth", Nothing)
                            sectionProps("ConcreteStrength") = SafeGetDouble(reader, "dbl_ConcreteStrength", Nothing)
                            sectionProps("ArtificialPlugYN") = SafeGetString(reader, "txt_ArtificialPlugYN", "")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                sectionProps("Error") = $"Steel pipe properties error: {ex.Message}"
            End Try

            Return sectionProps
        End Function

        ''' <summary>
        ''' Serves the "BC", "MI" and "FC" pile types with one query against
        ''' tbl_DescriptionDrilledShaft. No matching row gives an empty dictionary, and a failure
        ''' gives an "Error" entry.
        ''' </summary>
        Private Function GetDrilledShaftSectionProperties(connection As IDbConnection, foundationKey As Integer, projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionProps As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            dbl_DiameterMain,
            dbl_DiameterSocket,
            dbl_PermanentCasingInnerDiameter,
            dbl_PermanentCasingThickness,
            dbl_CrossSectionArea,
            dbl_MomentInertia,
            dbl_ConcreteStrength,
            dbl_ConcreteModulus,
            dbl_WeightPerUnitLength,
            txt_ReinforcementCode,
            dbl_ReinforcementTotalXArea,
            dbl_ReinforcementYieldStrength
        FROM tbl_DescriptionDrilledShaft
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            ' Diameter, casing and reinforcement values are copied exactly as
                            ' stored, with no unit conversion or derived quantities.
                            sectionProps("DiameterMain") = SafeGetDouble(reader, "dbl_DiameterMain", Nothing)
                            sectionProps("DiameterSocket") = SafeGetDouble(reader, "dbl_DiameterSocket", Nothing)
                            sectionProps("PermanentCasingInnerDiameter") = SafeGetDouble(reader, "dbl_PermanentCasingInnerDiameter", Nothing)
                            sectionProps("PermanentCasingThickness") = SafeGetDouble(reader, "dbl_PermanentCasingThickness", Nothing)
                            sectionProps("CrossSectionArea") = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionProps("MomentInertia") = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionProps("ConcreteStrength") = SafeGetDouble(reader, "dbl_ConcreteStrength", Nothing)
                            sectionProps("ConcreteModulus") = SafeGetDouble(reader, "dbl_ConcreteModulus", Nothing)
                            sectionProps("WeightPerUnitLength") = SafeGetDouble(reader, "dbl_WeightPerUnitLength", Nothing)
                            sectionProps("ReinforcementCode") = SafeGetString(reader, "txt_ReinforcementCode", "")
                            sectionProps("ReinforcementTotalXArea") = SafeGetDouble(reader, "dbl_ReinforcementTotalXArea", Nothing)
                            sectionProps("ReinforcementYieldStrength") = SafeGetDouble(reader, "dbl_ReinforcementYieldStrength", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' The error text names the drilled-shaft reader, so it can be told apart from the
                ' dispatcher's own "Error" messages.
                sectionProps("Error") = $"Drilled shaft properties error: {ex.Message}"
            End Try

            Return sectionProps
        End Function

    End Class
End Module
End Namespace
