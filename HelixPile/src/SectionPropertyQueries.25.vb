' Builds display data for a project from a single database row: GetProjectInfo runs one
' parameterised query for the project id, copies columns into a ProjectInfo2, and assembles
' composite location and engineer strings from whichever parts are non-empty.
' GetExplorationTypeDescription maps an exploration type code to its description text and falls
' back to the raw code. Both members belong to ProjectRepository and use its shared _database
' helper and the SafeGet* readers. The caller owns the open connection, which is neither opened
' nor disposed here.
Partial Module SectionPropertyQueries

    ''' <summary>
    ''' Υπηρεσία δεδομένων γεώτρησης - Διαχειρίζεται τη βάση δεδομένων και τις CRUD λειτουργίες
    ''' Services tier που περιλαμβάνει όλες τις λειτουργίες βάσης δεδομένων
    ''' </summary>
    Partial Public Class ProjectRepository

#Region "Βοηθητικές Μέθοδοι"

        ''' <summary>
        ''' Επιστρέφει την περιγραφή ενός τύπου κατασκευαστικής αποτύπωσης
        ''' </summary>
        Private Function GetExplorationTypeDescription(exType As String) As String
            ' The input is upper-cased before comparison, and the null-conditional operator means
            ' a Nothing argument reaches Select Case without throwing.
            Select Case exType?.ToUpper()
                Case TextDecoder.Decode("", 63679)
                    Return TextDecoder.Decode("", 58055)
                Case TextDecoder.Decode("", 63452)
                    Return TextDecoder.Decode("", 63260)
                Case TextDecoder.Decode("", 62769)
                    Return TextDecoder.Decode("", 58128)
                Case TextDecoder.Decode("", 62922)
                    Return TextDecoder.Decode("", 59413)
                Case TextDecoder.Decode("", 58797)
                    Return TextDecoder.Decode("", 57918)
                Case TextDecoder.Decode("", 63012)
                    Return TextDecoder.Decode("", 60760)
                Case TextDecoder.Decode("", 61076)
                    Return TextDecoder.Decode("", 57740)
                Case Else
                    ' Unmatched input is returned with its original casing, and only null or empty
                    ' input gets the fallback text.
                    Return If(String.IsNullOrEmpty(exType), TextDecoder.Decode("", 61279), exType)
            End Select
        End Function

#End Region

#Region "Project Info Operations"

        ''' <summary>
        ''' Φόρτωση στοιχείων έργου - για από την βάση δεδομένων 
        ''' </summary>
        Private Function GetProjectInfo(connection As IDbConnection, projectId As Integer) As ProjectInfo2
            ' ProjectNumber is set before querying, so a missing row still returns an object
            ' carrying the requested id with every other field left at its default.
            Dim project As New ProjectInfo2()
            project.ProjectNumber = projectId

            Dim sql As String = TextDecoder.Decode("", 57925)

            Using command As IDbCommand = _database.CreateCommand(sql, connection)
                ' projectId goes through _database.CreateParameter on this command instead of
                ' being concatenated into sql.
                _database.CreateParameter(TextDecoder.Decode("", 58866), projectId, command)

                Using reader As IDataReader = command.ExecuteReader()
                    ' Only the first row is read; any further rows are ignored.
                    If reader.Read() Then

                        ' Φόρτωση ονομασίας έργου
                        project.Client = SafeGetString(reader, TextDecoder.Decode("", 63400), "")
                        If String.IsNullOrEmpty(project.Client) Then
                            ' Client falls back to the same column that Title reads, so both hold
                            ' that value when the first column is empty.
                            project.Client = SafeGetString(reader, TextDecoder.Decode("", 57703), "")
                        End If
                        project.Title = SafeGetString(reader, TextDecoder.Decode("", 57703), "")
                        project.ProjectID = SafeGetString(reader, TextDecoder.Decode("", 59731), "")
                        project.Description = SafeGetString(reader, TextDecoder.Decode("", 57990), "")

                        project.Province = SafeGetString(reader, TextDecoder.Decode("", 61680), "")
                        project.PostalCode = SafeGetString(reader, TextDecoder.Decode("", 62396), "")
                        project.Country = SafeGetString(reader, TextDecoder.Decode("", 59376), "")
                        ' This is the same column that ContactName reads later, so ContactName
                        ' holds the raw code and Phone holds the result of MapCountryCodeToName.
                        Dim countryCode As String = SafeGetString(reader, TextDecoder.Decode("", 62425), "")
                        project.Phone = MapCountryCodeToName(countryCode)
                        Dim yearCreation As Nullable(Of Date) = SafeGetDateTime(reader, TextDecoder.Decode("", 61607))
                        ' ReportDate is assigned only when a date exists; otherwise it keeps its
                        ' default while Fax becomes an empty string.
                        If yearCreation.HasValue Then
                            project.Fax = yearCreation.Value.Year.ToString()
                            project.ReportDate = yearCreation
                        Else
                            project.Fax = ""
                        End If
                        project.Email = SafeGetString(reader, TextDecoder.Decode("", 58403), "")
                        ' Website reads the same column as Country.
                        project.Website = SafeGetString(reader, TextDecoder.Decode("", 59376), "")
                        project.ContactName = SafeGetString(reader, TextDecoder.Decode("", 62425), "")

                        ' Each part is added only when non-empty, so separators never surround
                        ' blanks; for example Province "A", empty PostalCode, Email "B" and
                        ' Country "C" give A, B plus its suffix, and C joined in that order.
                        Dim locationParts As New List(Of String)
                        If Not String.IsNullOrEmpty(project.Province) Then
                            locationParts.Add(project.Province)
                        End If
                        If Not String.IsNullOrEmpty(project.PostalCode) Then
                            locationParts.Add(project.PostalCode)
                        End If
                        If Not String.IsNullOrEmpty(project.Email) Then
                            locationParts.Add(project.Email & TextDecoder.Decode("", 60985))
                        End If
                        If Not String.IsNullOrEmpty(project.Country) Then
                            locationParts.Add(project.Country)
                        End If
                        ' Phone, the mapped country name, is included only if its upper-cased form
                        ' matches neither of the two excluded values.
                        If Not String.IsNullOrEmpty(project.Phone) AndAlso project.Phone.ToUpper() <> TextDecoder.Decode("", 59859) AndAlso project.Phone.ToUpper() <> TextDecoder.Decode("", 57421) Then
                            locationParts.Add(project.Phone)
                        End If
                        project.Location = String.Join(TextDecoder.Decode("", 58065), locationParts)

                        ' Συγκέντρωση πληροφοριών Μηχανικού
                        Dim engineerParts As New List(Of String)
                        project.Status = SafeGetString(reader, TextDecoder.Decode("", 59703), "")
                        project.Department = SafeGetString(reader, TextDecoder.Decode("", 61758), "")
                        project.Notes = SafeGetString(reader, TextDecoder.Decode("", 58518), "")
                        Dim engineerInChargeTel As String = SafeGetString(reader, TextDecoder.Decode("", 62067), "")

                        ' Each engineer line gets its own label prefix and appears only when its
                        ' value is present.
                        If Not String.IsNullOrEmpty(project.Status) Then
                            engineerParts.Add(TextDecoder.Decode("", 58368) & project.Status)
                        End If
                        If Not String.IsNullOrEmpty(engineerInChargeTel) Then
                            engineerParts.Add(TextDecoder.Decode("", 60670) & engineerInChargeTel)
                        End If
                        If Not String.IsNullOrEmpty(project.Department) Then
                            engineerParts.Add(TextDecoder.Decode("", 58360) & project.Department)
                        End If

                        Dim ProjectOwnerCompany As String = SafeGetString(reader, TextDecoder.Decode("", 61759), "")
                        Dim ProjectOwnerContact As String = SafeGetString(reader, TextDecoder.Decode("", 62162), "")
                        Dim ProjectOwnerTel As String = SafeGetString(reader, TextDecoder.Decode("", 59636), "")
                        Dim ProjectOwnerEmail As String = SafeGetString(reader, TextDecoder.Decode("", 60799), "")

                        ' The owner entry needs a company or a contact; telephone and email alone
                        ' add nothing.
                        If Not String.IsNullOrEmpty(ProjectOwnerCompany) OrElse Not String.IsNullOrEmpty(ProjectOwnerContact) Then
                            ' Trim strips whitespace at either end of the joined text, which
                            ' covers an empty company or contact next to the separator.
                            Dim ownerInfo As String = (ProjectOwnerCompany & TextDecoder.Decode("", 60385) & ProjectOwnerContact).Trim()
                            If Not String.IsNullOrEmpty(ProjectOwnerTel) Then
                                ownerInfo &= TextDecoder.Decode("", 59975) & ProjectOwnerTel & TextDecoder.Decode("", 60518)
                            End If
                            If Not String.IsNullOrEmpty(ProjectOwnerEmail) Then
                                ownerInfo &= TextDecoder.Decode("", 60385) & ProjectOwnerEmail
                            End If
                            ' Telephone and email are appended only after company and contact, so
                            ' the order within the owner text is fixed.
                            engineerParts.Add(TextDecoder.Decode("", 60924) & ownerInfo)
                        End If

                        If Not String.IsNullOrEmpty(project.Notes) Then
                            engineerParts.Add(TextDecoder.Decode("", 59207) & project.Notes)
                        End If
                        ' Order in engineerParts is fixed: status, telephone, department, owner,
                        ' notes.
                        project.Engineer = String.Join(TextDecoder.Decode("", 62431), engineerParts)

                        ' Προσθήκη εργολάβου
                        project.Address = SafeGetString(reader, TextDecoder.Decode("", 57434), "")
                        project.City = SafeGetString(reader, TextDecoder.Decode("", 58922), "")

                        Try
                            ' A null result from SafeGetDouble leaves Latitude as Nothing rather
                            ' than an empty string; only an exception gives the empty string.
                            project.Latitude = SafeGetDouble(reader, TextDecoder.Decode("", 59579), Nothing)?.ToString()
                            project.Longitude = SafeGetDouble(reader, TextDecoder.Decode("", 59020), Nothing)?.ToString()
                        Catch ex As Exception
                            project.Latitude = ""
                            project.Longitude = ""
                        End Try

                        ' UnitSystem comes from BinaryResources.GetInt(0) and does not depend on
                        ' the row.
                        project.UnitSystem = BinaryResources.GetInt(0)
                        ' These console lines run only when a row was found, and their labels name
                        ' the columns behind each field.
                        Console.WriteLine($"   Φορτώθηκαν στοιχεία έργου ID: {projectId}")
                        Console.WriteLine($"   - Όνομα έργου: {project.Client}")
                        Console.WriteLine($"   - Byproject_CountryOfProject: {project.Province}")
                        Console.WriteLine($"   - Byproject_RegionInCountryOfProject: {project.PostalCode}")
                        Console.WriteLine($"   - Byproject_MunicipalityOrCommunity: {project.Country}")
                        Console.WriteLine($"   - byProject_CountryOfProjectFullName: {project.Phone}")
                        Console.WriteLine($"   - DateCreated: {project.Fax}")

                    End If
                End Using
            End Using

            ' The reader and command are disposed by their Using blocks before returning; the
            ' connection stays open for the caller.
            Return project
        End Function

#End Region

    End Class

End Module
