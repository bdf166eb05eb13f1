' Reads pile cross-section descriptions, the drilled-shaft bottom clean-out method and load-test
' records from the FHWA database tables, using queries with ? placeholders on a connection the
' caller supplies. Each section reader runs one query keyed by foundation and project and copies
' the first matching row into a dictionary with string keys. If the read fails, it records an
' "Error" entry instead of throwing. Only the step-taper reader passes its numbers through
' ConvertFHWAFieldToDeepFND; the others store values as read. GetLoadTests builds FHWALoadTest
' objects for a list of foundations and fills their steps only after its reader is closed. The two
' test-type helpers classify load-test codes by matching substrings in upper case.
Option Explicit On

Imports HelixPile
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Math
Imports System.Runtime.InteropServices.ComTypes
Imports System.Data.OleDb
Imports HelixPile.MOD_ImportFHWAdatabase.FHWAUnitConverter
Imports Clipper2Lib
Imports SolleNia.ClpPile
Imports netDxf.Entities

Namespace Global.HelixPile
Partial Module MOD_ImportFHWAdatabase

    Partial Public Class FHWADataRetriever

        ''' <summary>
        ''' Reads the auger-cast description row for one foundation and returns its fields under
        ''' keys that drop the column prefixes. When no row matches, the dictionary comes back
        ''' empty. When the command or a read throws, the dictionary holds an "Error" entry plus any
        ''' fields set before the failure, so callers should check for the "Error" key before using
        ''' the values.
        ''' </summary>
        Private Function GetAugerCastSectionProperties(connection As IDbConnection, foundationKey As Integer,
                                                      projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionData As New Dictionary(Of String, Object)

            ' The ? placeholders are positional, so the order of the WHERE conditions decides the
            ' order in which parameters must be added below.
            Dim query As String = "
        SELECT 
            dbl_Diameter,
            dbl_CrossSectionArea,
            dbl_MomentInertia,
            dbl_ConcreteStrength,
            dbl_ConcreteModulus,
            dbl_WeightPerUnitLength,
            txt_ReinforcementCode,
            dbl_ReinforcementTotalXArea,
            dbl_ReinforcementYieldStrength,
            dbl_ReinforcementModulus
        FROM tbl_DescriptionAugerCast
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                ' The command runs on the caller's connection, which must already be open; this
                ' method neither opens nor closes it.
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    ' With positional placeholders, as in OLE DB, parameter names are not matched,
                    ' so the foundation key has to be added before the project key to line up with
                    ' the WHERE clause.
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        ' Only the first matching row is read; any further rows for the same pair
                        ' of keys are ignored.
                        If reader.Read() Then
                            sectionData("Diameter") = SafeGetDouble(reader, "dbl_Diameter", Nothing)
                            sectionData("CrossSectionArea") = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionData("MomentInertia") = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionData("ConcreteStrength") = SafeGetDouble(reader, "dbl_ConcreteStrength", Nothing)
                            sectionData("ConcreteModulus") = SafeGetDouble(reader, "dbl_ConcreteModulus", Nothing)
                            sectionData("WeightPerUnitLength") = SafeGetDouble(reader, "dbl_WeightPerUnitLength", Nothing)
                            ' The reinforcement code falls back to an empty string, so consumers
                            ' get a string rather than a missing value.
                            sectionData("ReinforcementCode") = SafeGetString(reader, "txt_ReinforcementCode", "")
                            sectionData("ReinforcementTotalXArea") = SafeGetDouble(reader, "dbl_ReinforcementTotalXArea", Nothing)
                            sectionData("ReinforcementYieldStrength") = SafeGetDouble(reader, "dbl_ReinforcementYieldStrength", Nothing)
                            sectionData("ReinforcementModulus") = SafeGetDouble(reader, "dbl_ReinforcementModulus", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' The exception is turned into a dictionary entry so the caller can go on; unlike
                ' the step-taper and timber readers, nothing is written to the console.
                sectionData("Error") = $"Auger cast properties error: {ex.Message}"
            End Try

            Return sectionData
        End Function

        ''' <summary>
        ''' Reads the monotube row with top and tip diameters, gauge, taper angle and modulus,
        ''' following the same pattern as the auger-cast reader: an empty dictionary when there is
        ''' no row, and an "Error" key on failure. Values are stored without unit conversion.
        ''' </summary>
        Private Function GetMonotubeSectionProperties(connection As IDbConnection, foundationKey As Integer,
                                                     projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionData As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            dbl_TopDiameter,
            dbl_TipDiameter,
            dbl_Gauge,
            dbl_TaperAngle,
            dbl_Modulus
        FROM tbl_DescriptionMonotube
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        ' A foundation with no monotube row yields an empty dictionary rather than
                        ' one with default values.
                        If reader.Read() Then
                            sectionData("TopDiameter") = SafeGetDouble(reader, "dbl_TopDiameter", Nothing)
                            sectionData("TipDiameter") = SafeGetDouble(reader, "dbl_TipDiameter", Nothing)
                            sectionData("Gauge") = SafeGetDouble(reader, "dbl_Gauge", Nothing)
                            sectionData("TaperAngle") = SafeGetDouble(reader, "dbl_TaperAngle", Nothing)
                            sectionData("Modulus") = SafeGetDouble(reader, "dbl_Modulus", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                sectionData("Error") = $"Monotube properties error: {ex.Message}"
            End Try

            Return sectionData
        End Function

        ''' <summary>
        ''' Reads the step-taper row and, unlike the other section readers, converts each numeric
        ''' property with ConvertFHWAFieldToDeepFND, keyed by table and column name. It also returns
        ''' both keys and the audit fields, and prints a trace of the converted values to the
        ''' console.
        ''' </summary>
        Private Function GetStepTaperSectionProperties(connection As IDbConnection, foundationKey As Integer,
                                                      projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionData As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            lng_KeyProject,
            lng_KeyDeepFoundation,
            dbl_Diameter,
            dbl_Gauge,
            txt_ConcreteFilledYN,
            dbl_SurfaceArea,
            dbl_CrossSectionArea,
            dbl_MomentInertia,
            dbl_Modulus,
            txt_CreatedBy,
            dte_AddDate,
            txt_ModifiedBy,
            dte_ModifiedDate
        FROM tbl_DescriptionStepTaper
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            ' The keys are echoed back from the row itself, falling back to 0, so
                            ' the dictionary carries its own identity when it is passed on.
                            sectionData("KeyProject") = SafeGetInt32(reader, "lng_KeyProject", 0)
                            sectionData("KeyDeepFoundation") = SafeGetInt32(reader, "lng_KeyDeepFoundation", 0)

                            ' The raw value is kept in its own variable so the log lines can show
                            ' it beside the converted value. Conversion is chosen by the table and
                            ' column strings, so these must match the column names in the query
                            ' exactly.
                            Dim rawDiameter = SafeGetDouble(reader, "dbl_Diameter", Nothing)
                            sectionData("Diameter") = ConvertFHWAFieldToDeepFND(rawDiameter, "tbl_DescriptionStepTaper", "dbl_Diameter")

                            Dim rawGauge = SafeGetDouble(reader, "dbl_Gauge", Nothing)
                            sectionData("Gauge") = ConvertFHWAFieldToDeepFND(rawGauge, "tbl_DescriptionStepTaper", "dbl_Gauge")

                            Dim rawSurfaceArea = SafeGetDouble(reader, "dbl_SurfaceArea", Nothing)
                            sectionData("SurfaceArea") = ConvertFHWAFieldToDeepFND(rawSurfaceArea, "tbl_DescriptionStepTaper", "dbl_SurfaceArea")

                            Dim rawCrossSectionArea = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionData("CrossSectionArea") = ConvertFHWAFieldToDeepFND(rawCrossSectionArea, "tbl_DescriptionStepTaper", "dbl_CrossSectionArea")

                            Dim rawMomentInertia = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionData("MomentInertia") = ConvertFHWAFieldToDeepFND(rawMomentInertia, "tbl_DescriptionStepTaper", "dbl_MomentInertia")

                            Dim rawModulus = SafeGetDouble(reader, "dbl_Modulus", Nothing)
                            sectionData("Modulus") = ConvertFHWAFieldToDeepFND(rawModulus, "tbl_DescriptionStepTaper", "dbl_Modulus")

                            ' The concrete-filled flag stays as the stored text and is not turned
                            ' into a Boolean, so callers must interpret its values themselves.
                            sectionData("ConcreteFilledYN") = SafeGetString(reader, "txt_ConcreteFilledYN", "")
                            sectionData("CreatedBy") = SafeGetString(reader, "txt_CreatedBy", "")
                            ' Dates are read with no fallback argument, unlike the numeric and
                            ' text fields.
                            sectionData("AddDate") = SafeGetDateTime(reader, "dte_AddDate")
                            sectionData("ModifiedBy") = SafeGetString(reader, "txt_ModifiedBy", "")
                            sectionData("ModifiedDate") = SafeGetDateTime(reader, "dte_ModifiedDate")

                            ' Diagnostic output runs only when a row was found, after every field
                            ' has been set.
                            Console.WriteLine($"Step Taper properties for foundation {foundationKey}:")
                            Console.WriteLine($"  Diameter: {sectionData("Diameter")} (converted from {rawDiameter})")
                            Console.WriteLine($"  Gauge: {sectionData("Gauge")} (converted from {rawGauge})")
                            Console.WriteLine($"  Concrete Filled: {sectionData("ConcreteFilledYN")}")
                            Console.WriteLine($"  Cross Section Area: {sectionData("CrossSectionArea")}")
                            Console.WriteLine($"  Modulus: {sectionData("Modulus")}")

                            Console.WriteLine($"  Raw diameter from DB: {rawDiameter} -> Converted: {sectionData("Diameter")}")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Besides the "Error" entry, the failure is logged with the foundation key so it
                ' can be traced from console output.
                sectionData("Error") = $"Step taper properties error: {ex.Message}"
                Console.WriteLine($"Error retrieving step taper properties for foundation {foundationKey}: {ex.Message}")
            End Try

            Return sectionData
        End Function

        ''' <summary>
        ''' Reads the timber row with diameters, stiffness, taper, wood type code, strength and unit
        ''' weight. Values are stored as read, without conversion. It logs a one-line summary on
        ''' success and a message on failure, and returns an empty dictionary when no row exists.
        ''' </summary>
        Private Function GetTimberSectionProperties(connection As IDbConnection, foundationKey As Integer,
                                                   projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionData As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            dbl_TopDiameter,
            dbl_TipDiameter,
            dbl_MomentInertia,
            dbl_Modulus,
            dbl_TaperAngle,
            txt_WoodTypeCode,
            dbl_Strength,
            dbl_UnitWeight
        FROM tbl_DescriptionTimber
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            sectionData("TopDiameter") = SafeGetDouble(reader, "dbl_TopDiameter", Nothing)
                            sectionData("TipDiameter") = SafeGetDouble(reader, "dbl_TipDiameter", Nothing)
                            sectionData("MomentInertia") = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionData("Modulus") = SafeGetDouble(reader, "dbl_Modulus", Nothing)
                            sectionData("TaperAngle") = SafeGetDouble(reader, "dbl_TaperAngle", Nothing)
                            ' The wood type is kept as its code; no lookup to a description
                            ' happens here.
                            sectionData("WoodTypeCode") = SafeGetString(reader, "txt_WoodTypeCode", "")
                            sectionData("Strength") = SafeGetDouble(reader, "dbl_Strength", Nothing)
                            sectionData("UnitWeight") = SafeGetDouble(reader, "dbl_UnitWeight", Nothing)

                            ' Only the two diameters are echoed, as a quick check that the row was
                            ' found and read.
                            Console.WriteLine($"Retrieved timber properties for foundation {foundationKey}, project {projectKey}: TopDia={sectionData("TopDiameter")}, TipDia={sectionData("TipDiameter")}")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                sectionData("Error") = $"Timber properties error: {ex.Message}"
                Console.WriteLine($"Error retrieving timber properties for foundation {foundationKey}, project {projectKey}: {ex.Message}")
            End Try

            Return sectionData
        End Function

        ''' <summary>
        ''' Reads the polygonal prestressed-concrete row: core and equivalent diameters, number and
        ''' length of sides, perimeter, area, inertia, weight, concrete properties, prestress, and
        ''' two legacy text fields. Values are stored unconverted, and the reader returns an empty
        ''' dictionary when no row matches.
        ''' </summary>
        Private Function GetPolyconcreteSectionProperties(connection As IDbConnection, foundationKey As Integer,
                                                         projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionData As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            dbl_CoreDiameter,
            lng_NumberOfSides,
            dbl_SideLength,
            dbl_EquivalentDiameter,
            dbl_Perimeter,
            dbl_CrossSectionArea,
            dbl_MomentInertia,
            dbl_WeightPerUnitLength,
            dbl_ConcreteModulus,
            dbl_ConcreteStrength,
            dbl_PrestressPressure,
            txt_PrestressLegacy,
            txt_ReinforceLegacy
        FROM tbl_DescriptionPolyconcrete
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            sectionData("CoreDiameter") = SafeGetDouble(reader, "dbl_CoreDiameter", Nothing)
                            ' The number of sides is the only integer geometry field here; it
                            ' falls back to 0.
                            sectionData("NumberOfSides") = SafeGetInt32(reader, "lng_NumberOfSides", 0)
                            sectionData("SideLength") = SafeGetDouble(reader, "dbl_SideLength", Nothing)
                            sectionData("EquivalentDiameter") = SafeGetDouble(reader, "dbl_EquivalentDiameter", Nothing)
                            sectionData("Perimeter") = SafeGetDouble(reader, "dbl_Perimeter", Nothing)
                            sectionData("CrossSectionArea") = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionData("MomentInertia") = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionData("WeightPerUnitLength") = SafeGetDouble(reader, "dbl_WeightPerUnitLength", Nothing)
                            sectionData("ConcreteModulus") = SafeGetDouble(reader, "dbl_ConcreteModulus", Nothing)
                            sectionData("ConcreteStrength") = SafeGetDouble(reader, "dbl_ConcreteStrength", Nothing)
                            sectionData("PrestressPressure") = SafeGetDouble(reader, "dbl_PrestressPressure", Nothing)
                            ' The legacy prestress and reinforcement fields are passed through as
                            ' raw text, with empty strings when absent.
                            sectionData("PrestressLegacy") = SafeGetString(reader, "txt_PrestressLegacy", "")
                            sectionData("ReinforceLegacy") = SafeGetString(reader, "txt_ReinforceLegacy", "")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                sectionData("Error") = $"Polyconcrete properties error: {ex.Message}"
            End Try

            Return sectionData
        End Function

        ''' <summary>
        ''' Reads the concrete-cylinder row: outer and inner diameters, wall thickness, section
        ''' properties, composite modulus, prestress and post-tension values, three Y/N text flags
        ''' and the audit fields. Values are stored unconverted. The dictionary is empty when no row
        ''' exists and has an "Error" key on failure.
        ''' </summary>
        Private Function GetConcreteCylinderSectionProperties(connection As IDbConnection, foundationKey As Integer,
                                                            projectKey As Integer) As Dictionary(Of String, Object)
            Dim sectionData As New Dictionary(Of String, Object)

            Dim query As String = "
        SELECT 
            lng_KeyProject,
            lng_KeyDeepFoundation,
            dbl_OuterDiameter,
            dbl_InnerDiameter,
            dbl_WallThickness,
            dbl_CrossSectionArea,
            dbl_MomentInertia,
            dbl_WeightPerUnitLength,
            dbl_CompositeModulus,
            dbl_ConcreteStrength,
            dbl_PrestressPressure,
            dbl_PostTensionStress,
            txt_PrestressYN,
            txt_PostTensionYN,
            txt_ReinforcementYN,
            txt_CreatedBy,
            dte_AddDate,
            txt_ModifiedBy,
            dte_ModifiedDate
        FROM tbl_DescriptionCylinderConcrete
        WHERE lng_KeyDeepFoundation = ? AND lng_KeyProject = ?"

            Try
                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            sectionData("KeyProject") = SafeGetInt32(reader, "lng_KeyProject", 0)
                            sectionData("KeyDeepFoundation") = SafeGetInt32(reader, "lng_KeyDeepFoundation", 0)
                            sectionData("OuterDiameter") = SafeGetDouble(reader, "dbl_OuterDiameter", Nothing)
                            sectionData("InnerDiameter") = SafeGetDouble(reader, "dbl_InnerDiameter", Nothing)
                            sectionData("WallThickness") = SafeGetDouble(reader, "dbl_WallThickness", Nothing)
                            sectionData("CrossSectionArea") = SafeGetDouble(reader, "dbl_CrossSectionArea", Nothing)
                            sectionData("MomentInertia") = SafeGetDouble(reader, "dbl_MomentInertia", Nothing)
                            sectionData("WeightPerUnitLength") = SafeGetDouble(reader, "dbl_WeightPerUnitLength", Nothing)
                            sectionData("CompositeModulus") = SafeGetDouble(reader, "dbl_CompositeModulus", Nothing)
                            sectionData("ConcreteStrength") = SafeGetDouble(reader, "dbl_ConcreteStrength", Nothing)
                            sectionData("PrestressPressure") = SafeGetDouble(reader, "dbl_PrestressPressure", Nothing)
                            sectionData("PostTensionStress") = SafeGetDouble(reader, "dbl_PostTensionStress", Nothing)
                            ' The Y/N flags are kept as text, matching how the step-taper reader
                            ' handles its concrete-filled flag.
                            sectionData("PrestressYN") = SafeGetString(reader, "txt_PrestressYN", "")
                            sectionData("PostTensionYN") = SafeGetString(reader, "txt_PostTensionYN", "")
                            sectionData("ReinforcementYN") = SafeGetString(reader, "txt_ReinforcementYN", "")
                            sectionData("CreatedBy") = SafeGetString(reader, "txt_CreatedBy", "")
                            sectionData("AddDate") = SafeGetDateTime(reader, "dte_AddDate")
                            sectionData("ModifiedBy") = SafeGetString(reader, "txt_ModifiedBy", "")
                            sectionData("ModifiedDate") = SafeGetDateTime(reader, "dte_ModifiedDate")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                sectionData("Error") = $"Concrete cylinder properties error: {ex.Message}"
            End Try

            Return sectionData
        End Function

        ''' <summary>
        ''' Returns the bottom clean-out code and its description for one drilled shaft as a named
        ''' tuple. Note that the parameter order is project then foundation, the reverse of the
        ''' section readers.
        ''' </summary>
        Public Function GetBottomCleanOutMethod(connection As IDbConnection, projectKey As Integer, foundationKey As Integer) As (Code As String, Description As String)
            Try
                ' The LEFT JOIN keeps the drilled-shaft row even when its code has no lookup
                ' entry. In that case the description column is null and comes back as an empty
                ' string through the fallback.
                Dim bottomCleanOutQuery As String = "
        SELECT 
            ids.txt_BottomCleanOutCode,
            lkp.txt_BottomCleanOutDescription
        FROM tbl_InstallDrilledShaft ids
        LEFT JOIN lkp_BottomCleanOut lkp ON ids.txt_BottomCleanOutCode = lkp.txt_BottomCleanOutCode
        WHERE ids.lng_KeyProject = ? AND ids.lng_KeyDeepFoundation = ?"

                Using command As IDbCommand = dbConnection.CreateCommand(bottomCleanOutQuery, connection)

                    ' The project key is added first here because the WHERE clause tests
                    ' lng_KeyProject before lng_KeyDeepFoundation.
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)

                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            Dim bottomCleanOutCode As String = SafeGetString(reader, "txt_BottomCleanOutCode", "")
                            Dim bottomCleanOutDescription As String = SafeGetString(reader, "txt_BottomCleanOutDescription", "")

                            ' Returning from inside the Using blocks still disposes the reader and
                            ' the command.
                            Return (bottomCleanOutCode, bottomCleanOutDescription)
                        End If
                    End Using
                End Using

            Catch ex As Exception
                Console.WriteLine($"Error getting bottom cleanout method: {ex.Message}")
            End Try

            ' A missing row and a caught error both end here, so ("", "") cannot tell the two
            ' apart.
            Return ("", "")
        End Function

        ''' <summary>
        ''' A convenience wrapper that opens its own connection for callers that do not have one. It
        ''' takes foundation before project and swaps them when forwarding.
        ''' </summary>
        Public Function GetFoundationBottomCleanOut(foundationKey As Integer, projectKey As Integer) As (Code As String, Description As String)
            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    ' The keys are passed in project, foundation order to match
                    ' GetBottomCleanOutMethod's signature. The connection is disposed once the
                    ' call returns.
                    Return GetBottomCleanOutMethod(connection, projectKey, foundationKey)
                End Using

            Catch ex As Exception
                Console.WriteLine($"Error getting foundation bottom cleanout: {ex.Message}")
                ' Errors from opening the connection are caught here, while errors from the query
                ' itself are already handled inside GetBottomCleanOutMethod.
                Return ("", "")
            End Try
        End Function

        ''' <summary>
        ''' Loads every load test for the given foundations in one query, then loads each test's
        ''' steps with GetLoadTestSteps. Unlike the section readers there is no Try, so database
        ''' errors reach the caller.
        ''' </summary>
        Private Function GetLoadTests(connection As IDbConnection, foundations As List(Of FHWAFoundation)) As List(Of FHWALoadTest)
            Dim results As New List(Of FHWALoadTest)()

            ' Returning early also avoids building an empty IN () list, which is not valid SQL.
            If foundations.Count = 0 Then Return results

            ' The project key comes from the first foundation only. Tests for any foundation in
            ' the list that belongs to a different project will not match.
            Dim projectKey As Integer = foundations(0).ProjectKey
            ' For example, foundations with keys 101 and 205 give "101,205", which is written
            ' straight into the IN clause. Since the keys are integers, only digits and minus
            ' signs can appear there.
            Dim foundationKeys As String = String.Join(",", foundations.Select(Function(f) f.FoundationKey.ToString()))

            ' This is an interpolated string: the foundation list is part of the SQL text, and
            ' only the project key is bound as a parameter.
            Dim query As String = $"
SELECT 
    lng_KeyProject,
    lng_KeyDeepFoundation,
    lng_KeyLoadTest,
    dte_TestDate,
    txt_LoadTestCode,
    txt_LoadDirectionCode,
    dbl_StaticTotalLoadApplied,
    dbl_StaticTotalDisplacement,
    txt_ASTMProcedureCode,
    txt_LoadTestSubcontractor
FROM tbl_LoadTest 
WHERE lng_KeyProject = ? AND lng_KeyDeepFoundation IN ({foundationKeys})
ORDER BY lng_KeyDeepFoundation, lng_KeyLoadTest"

            Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, command)

                Using reader As IDataReader = command.ExecuteReader()
                    ' The ORDER BY keeps results grouped by foundation and, within each
                    ' foundation, in test-key order.
                    While reader.Read()
                        Dim loadTest As New FHWALoadTest
                        ' Primary Key Fields 
                        loadTest.LoadTestKey = SafeGetInt32(reader, "lng_KeyLoadTest", 0)
                        loadTest.FoundationKey = SafeGetInt32(reader, "lng_KeyDeepFoundation", 0)
                        loadTest.TestDate = SafeGetDateTime(reader, "dte_TestDate")
                        loadTest.TestType = SafeGetString(reader, "txt_LoadTestCode", "")
                        loadTest.LoadDirection = SafeGetString(reader, "txt_LoadDirectionCode", "")
                        ' The maximum load and displacement come from the static total columns,
                        ' whatever the test type.
                        loadTest.MaxLoad = SafeGetDouble(reader, "dbl_StaticTotalLoadApplied", Nothing)
                        loadTest.MaxDisplacement = SafeGetDouble(reader, "dbl_StaticTotalDisplacement", Nothing)
                        loadTest.TestProcedure = SafeGetString(reader, "txt_ASTMProcedureCode", "")
                        loadTest.Contractor = SafeGetString(reader, "txt_LoadTestSubcontractor", "")
                        results.Add(loadTest)
                    End While
                End Using
            End Using

            ' Steps are fetched only after the reader above has been disposed, so the queries in
            ' GetLoadTestSteps do not run while that reader is still open on the same connection.
            ' The test code is passed along with the key.
            For Each loadTest In results
                loadTest.LoadSteps = GetLoadTestSteps(connection, loadTest.LoadTestKey, loadTest.TestType)
            Next

            Return results
        End Function

        ''' <summary>
        ''' Looks up the code of one load test by project, foundation and test key, returning "STD"
        ''' when there is no row or the query fails.
        ''' </summary>
        Private Function GetLoadTestType(connection As IDbConnection, projectKey As Integer, foundationKey As Integer, loadTestKey As Integer) As String

            Try
                Dim query As String = "
            SELECT txt_LoadTestCode 
            FROM tbl_LoadTest 
            WHERE lng_KeyProject = ? 
            AND lng_KeyDeepFoundation = ? 
            AND lng_KeyLoadTest = ?"

                Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, command)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, command)
                    dbConnection.CreateParameter("@LoadTestKey", loadTestKey, command)

                    ' ExecuteScalar returns the first column of the first row, or Nothing when no
                    ' row matches.
                    Dim result = command.ExecuteScalar()
                    ' A row whose code is null returns DBNull, which is not Nothing, so its
                    ' ToString gives an empty string rather than "STD".
                    Return If(result IsNot Nothing, result.ToString(), "STD")
                End Using

            Catch ex As Exception
                Console.WriteLine($"Error getting load test type: {ex.Message}")
                Return "STD"
            End Try

        End Function

        ''' <summary>
        ''' Classifies a test code without regard to case. For example, "statnamic" and "STN" give
        ''' True through the substring checks, while "STD" and an empty string give False.
        ''' </summary>
        Private Function IsStatnamicTest(testType As String) As Boolean
            If String.IsNullOrEmpty(testType) Then Return False

            Dim upperType As String = testType.ToUpper()
            ' The exact match on "STA" is needed because that code contains neither "STAT" nor
            ' "STN".
            Return upperType.Contains("STAT") OrElse
           upperType.Contains("STN") OrElse
           upperType = "STA"
        End Function

        ''' <summary>
        ''' Classifies a test code as an Osterberg type without regard to case. For example,
        ''' "o-cell" becomes "O-CELL" and gives True, "O" gives True only as the whole code, and
        ''' "OC" gives False.
        ''' </summary>
        Private Function IsOsterbergTest(testType As String) As Boolean
            If String.IsNullOrEmpty(testType) Then Return False

            Dim upperType As String = testType.ToUpper()
            Return upperType.Contains("OST") OrElse
           upperType.Contains("OCELL") OrElse
           upperType.Contains("O-CELL") OrElse
           upperType = "O"
        End Function

    End Class

End Module
End Namespace
