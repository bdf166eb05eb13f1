Option Explicit On

Imports System.Data.OleDb

Partial Module LoadTestHelpers

#Region "Load Test"
    ''' <summary>
    ''' Reads one row of StaticLoadTestView by ID into a new ImportContext, resolves three lookup
    ''' ids to names, then attaches the result, soil-profile and SPT rows for the same ID. It either
    ''' returns a filled context or throws; it never returns a partial object. Callers that import
    ''' many tests, such as ImportFilteredPILOTLoadTests and ImportSpecificPILOTTests, load the
    ''' three dictionaries once and pass them in for every ID.
    ''' </summary>
    Public Function ImportPILOTLoadTest(conn As OleDbConnection, testId As Integer,
                                 Optional pileTypes As Dictionary(Of Integer, String) = Nothing,
                                 Optional soilClasses As Dictionary(Of Integer, String) = Nothing,
                                 Optional counties As Dictionary(Of Integer, String) = Nothing) As ImportContext
        ' Each lookup table is queried only when the caller passed Nothing, so a single call still
        ' works, while batch callers avoid re-reading the same tables for every test.
        If pileTypes Is Nothing Then pileTypes = LoadPileTypes(conn)
        If soilClasses Is Nothing Then soilClasses = LoadSoilClassifications(conn)
        If counties Is Nothing Then counties = LoadIowaCounties(conn)

        ' Created outside the Try so the Step 2 loads can add to it, but it is returned only from
        ' inside the Try, after every load has succeeded.
        Dim test As New ImportContext

        Try
            ' Columns are later read by name, not by position, so the order of this list does not
            ' matter. A column that is read below but left out of this list would make that read
            ' fail and abort the import.
            Dim queryTest As String = "SELECT DISTINCT ID, TestNumber, TestModifier, Contractor, ProjectName, ProjectNumber, ProjectCounty, LoadingCode, StructName, SubStructType, NorthingLat, EastingLong, TestDateBegin, TestDateEnd, PileType, PileInstallDate, CrushedStoneType, TipElevation, Length, MaxLoad, Diameter, CompressiveStrength, PileResult, SpliceType1, SpliceType2, SpliceType3, DynamicTestAlsoWeTested, MethodStatic, MethodDynamicOther, SpecOther, WeepholesPresent, WingsPresent, LeadTieBackAmount, HammerType, RamWeight, DropType, DropHeight, EFA, BlowsFoot_1, BlowsFoot_2, BlowsFoot_3, BlowsFoot_4, BlowsFoot_5, TimeOfDay, NetSetLast1Foot, NetSetNext4Feet, HammerEnergy, PileNotSecuredMethod, Spec, TestResult, CalculatedBy, CalculatedDate, InterpretedBy, EBBL, InterpretedDate, DividedBy, DividedByDate, SealedBy, SealedDate, ConcurrenceBy, ConcurrenceDate, AddedBy, AddedDate, ModifiedBy, ModifiedDate, SoilClass, ReportDraftBy, ReportDraftDate, ReportCheckBy, ReportCheckDate, ReportFinalBy, ReportFinalDate, TerminationCriteria, ReportFinalByBureau, ReportFinalByBureauDate, GenConstructNotesOrComments, DividedByBureau, GotoPurdue, BackAnalysisFlag, Borings_1_ID, Borings_2_ID, Borings_3_ID, Borings_4_ID, TipElevationLockedFlag, HPA, PacketCreatedBy, PacketCreated, PromoteTestFrom, ResubmittalReason, SubSubStructureType, CASAlertSent, CASGeotechReviewDateSet, CASDesignDataExistsDateSet, CASFieldDateSet, CASLabDateSet, ComponentDateSet, ComputationsDateSet, ComputationsPreviewedDateSet, AnalysisDateSet, PVIDAnalysisDateSet, PVIDReportDateSet, StaticAnalysisID, dynAnalysisID, FieldID, DrilledShaftID, PrestressBroomed, PrestressBroomedDepth, PrestressScabbling, PrestressScablingDepth, EotInGroundLockedFlag, Length_Locked, MaxLoad_Locked, Diameter_Locked, CompressiveStrength_Locked FROM StaticLoadTestView WHERE ID=@p1"
            Using cmdTest As New OleDbCommand(queryTest, conn)
                ' OleDbCommand binds parameters by position rather than by name, so this single
                ' value fills the one placeholder no matter what it is called.
                cmdTest.Parameters.AddWithValue("@p1", testId)
                Using readerTest As OleDbDataReader = cmdTest.ExecuteReader()
                    ' Only the first row is read. The filter on ID normally yields at most one
                    ' row, and no row at all falls to the Else branch.
                    If readerTest.Read() Then
                        ' The ID comes from the argument, not from the ID column, so it always
                        ' matches what the caller asked for.
                        test.ID = testId ' ID column
                        ' Values land in ImportContext properties whose names differ from their
                        ' source columns, and the trailing comments give the source. Later steps
                        ' read these properties, so changing a target here changes their input.
                        ' For example, ProjectNumber (TestModifier) becomes the boring name suffix
                        ' in ImportBoringDataFromPILOT, and ClientName (ProjectNumber) becomes the
                        ' project name taken from the first test.
                        test.ProjectName = GetStringValue(readerTest, "TestNumber") ' TestNumber column
                        test.ProjectNumber = GetStringValue(readerTest, "TestModifier") ' TestModifier
                        test.Contractor = GetStringValue(readerTest, "Contractor") ' Contractor
                        test.ClientName = GetStringValue(readerTest, "ProjectNumber") ' ProjectNumber
                        test.SiteAddress = GetStringValue(readerTest, "ProjectName") ' ProjectName
                        ' The county is stored as an id and resolved through the counties
                        ' dictionary. An id missing from the dictionary gives an empty string
                        ' instead of throwing.
                        Dim countyId As Integer = GetIntValue(readerTest, "ProjectCounty") ' ProjectCounty
                        ' Engineer holds the county name, and Checker (LoadingCode) comes next.
                        ' ImportPILOTProjectData joins them as Checker & " County, " & Engineer in
                        ' the project remarks.
                        test.Engineer = If(counties.ContainsKey(countyId), counties(countyId), "")
                        test.Checker = GetStringValue(readerTest, "LoadingCode") ' LoadingCode
                        test.Section = GetStringValue(readerTest, "StructName") ' StructName
                        test.DrawingNumber = GetStringValue(readerTest, "SubStructType") ' SubStructType
                        test.RevisionNote = GetStringValue(readerTest, "NorthingLat") ' NorthingLat
                        ' StartDate is later tested with HasValue and copied into the project
                        ' author field when a value is present.
                        test.StartDate = GetDateValue(readerTest, "TestDateBegin") ' TestDateBegin
                        test.EndDate = GetDateValue(readerTest, "TestDateEnd") ' TestDateEnd
                        ' Resolved to a name the same way as the county, missing ids giving "".
                        ' ImportFilteredPILOTLoadTests compares this PileType string with its
                        ' allowedPileTypes list, so an unresolved id only passes when that list is
                        ' empty or Nothing.
                        Dim pileTypeId As Integer = GetIntValue(readerTest, "PileType") ' PileType
                        test.PileType = If(pileTypes.ContainsKey(pileTypeId), pileTypes(pileTypeId), "")
                        test.InstallDate = GetDateValue(readerTest, "PileInstallDate") ' PileInstallDate
                        test.Position = GetStringValue(readerTest, "CrushedStoneType") ' CrushedStoneType
                        test.Orientation = GetStringValue(readerTest, "TipElevation") ' TipElevation
                        test.Foundation = GetStringValue(readerTest, "Length") ' Length
                        ' Length (MaxLoad) is added to the parsed Material (Diameter) text to give
                        ' the boring top elevation in ImportBoringDataFromPILOT. For example,
                        ' Material "850.2" and Length 30 give Z = 880.2. Non-numeric Material text
                        ' leaves the elevation at 0.
                        test.Length = GetDoubleValue(readerTest, "MaxLoad") ' MaxLoad
                        ' Material is kept as text and parsed only later with Double.TryParse, so
                        ' a blank or non-numeric value is tolerated here.
                        test.Material = GetStringValue(readerTest, "Diameter") ' Diameter
                        test.Grade = GetStringValue(readerTest, "CompressiveStrength") ' CompressiveStrength
                        test.Thickness2 = GetDoubleValue(readerTest, "PileResult") ' PileResult
                        test.PileCount = GetIntValue(readerTest, "SpliceType1") ' SpliceType1
                        test.Status = GetStringValue(readerTest, "SpliceType2") ' SpliceType2
                        test.Notes = GetStringValue(readerTest, "SpliceType3") ' SpliceType3
                        test.Depth6 = GetDoubleValue(readerTest, "DynamicTestAlsoWeTested") ' DynamicTestAlsoWeTested
                        test.Method = GetStringValue(readerTest, "MethodStatic") ' MethodStatic
                        test.Capacity = GetDoubleValue(readerTest, "MethodDynamicOther") ' MethodDynamicOther
                        test.Rows = GetIntValue(readerTest, "SpecOther") ' SpecOther
                        test.Easting = GetDoubleValue(readerTest, "WeepholesPresent") ' WeepholesPresent
                        test.Northing = GetDoubleValue(readerTest, "WingsPresent") ' WingsPresent
                        test.Zone = GetStringValue(readerTest, "LeadTieBackAmount") ' LeadTieBackAmount
                        test.Unit = GetStringValue(readerTest, "HammerType") ' HammerType
                        test.Sequence = GetIntValue(readerTest, "RamWeight") ' RamWeight
                        test.SectionCalculator = GetStringValue(readerTest, "DropType") ' DropType
                        test.Category = GetStringValue(readerTest, "DropHeight") ' DropHeight
                        test.Owner = GetStringValue(readerTest, "EFA") ' EFA
                        test.Supplier = GetStringValue(readerTest, "BlowsFoot_1") ' BlowsFoot_1
                        test.Weight = GetStringValue(readerTest, "BlowsFoot_2") ' BlowsFoot_2
                        test.Finish = GetStringValue(readerTest, "BlowsFoot_3") ' BlowsFoot_3
                        test.Coating = GetStringValue(readerTest, "BlowsFoot_4") ' BlowsFoot_4
                        test.Standard2 = GetStringValue(readerTest, "BlowsFoot_5") ' BlowsFoot_5
                        test.Reference = GetStringValue(readerTest, "TimeOfDay") ' TimeOfDay
                        test.Batch = GetStringValue(readerTest, "NetSetLast1Foot") ' NetSetLast1Foot
                        test.Heat = GetStringValue(readerTest, "NetSetNext4Feet") ' NetSetNext4Feet
                        test.Inspector = GetStringValue(readerTest, "HammerEnergy") ' HammerEnergy
                        test.Comments = GetStringValue(readerTest, "PileNotSecuredMethod") ' PileNotSecuredMethod
                        test.Keywords = GetStringValue(readerTest, "Spec") ' Spec
                        test.Revision = GetStringValue(readerTest, "TestResult") ' TestResult
                        test.Approval = GetStringValue(readerTest, "CalculatedBy") ' CalculatedBy
                        test.Symbol = GetStringValue(readerTest, "CalculatedDate") ' CalculatedDate
                        test.Label = GetStringValue(readerTest, "InterpretedBy") ' InterpretedBy
                        test.Mark = GetStringValue(readerTest, "EBBL") ' EBBL
                        test.Tolerance = GetStringValue(readerTest, "InterpretedDate") ' InterpretedDate
                        test.ReportTitle = GetStringValue(readerTest, "DividedBy") ' DividedBy
                        test.ClientName2 = GetStringValue(readerTest, "DividedByDate") ' DividedByDate
                        test.SiteAddress2 = GetStringValue(readerTest, "SealedBy") ' SealedBy
                        test.SiteCode = GetStringValue(readerTest, "SealedDate") ' SealedDate
                        test.Location = GetStringValue(readerTest, "ConcurrenceBy") ' ConcurrenceBy
                        test.Engineer2 = GetStringValue(readerTest, "ConcurrenceDate") ' ConcurrenceDate
                        test.Contractor2 = GetStringValue(readerTest, "AddedBy") ' AddedBy
                        test.Status2 = GetStringValue(readerTest, "AddedDate") ' AddedDate
                        test.IsApproved = GetBoolValue(readerTest, "ModifiedBy") ' ModifiedBy
                        test.Remarks = GetStringValue(readerTest, "ModifiedDate") ' ModifiedDate
                        test.CreatedDate = GetDateValue(readerTest, "ReportDraftBy") ' ReportDraftBy
                        test.CreatedBy = GetStringValue(readerTest, "ReportDraftDate") ' ReportDraftDate
                        test.ModifiedDate = GetDateValue(readerTest, "ReportCheckBy") ' ReportCheckBy
                        test.ModifiedBy = GetStringValue(readerTest, "ReportCheckDate") ' ReportCheckDate
                        test.SubmittedDate = GetDateValue(readerTest, "ReportFinalBy") ' ReportFinalBy
                        test.SubmittedBy = GetStringValue(readerTest, "ReportFinalDate") ' ReportFinalDate
                        test.ApprovedDate = GetDateValue(readerTest, "TerminationCriteria") ' TerminationCriteria
                        test.ApprovedBy = GetStringValue(readerTest, "ReportFinalByBureau") ' ReportFinalByBureau
                        test.ReviewDate = GetDateValue(readerTest, "ReportFinalByBureauDate") ' ReportFinalByBureauDate
                        test.ReviewedBy = GetStringValue(readerTest, "GenConstructNotesOrComments") ' GenConstructNotesOrComments
                        test.IssueDate = GetDateValue(readerTest, "DividedByBureau") ' DividedByBureau
                        test.IssuedBy = GetStringValue(readerTest, "GotoPurdue") ' GotoPurdue
                        test.ClosedDate = GetDateValue(readerTest, "BackAnalysisFlag") ' BackAnalysisFlag
                        ' Soil class follows the same id-to-name lookup, with "" when the id is
                        ' not in soilClasses.
                        Dim soilClassId As Integer = GetIntValue(readerTest, "SoilClass") ' SoilClass
                        ' ClosedBy carries the soil-class name, and it is the field
                        ' ImportFilteredPILOTLoadTests checks against its allowedCounties list.
                        test.ClosedBy = If(soilClasses.ContainsKey(soilClassId), soilClasses(soilClassId), "")
                        test.Notes2 = GetStringValue(readerTest, "Borings_1_ID") ' Borings_1_ID
                        test.Tag = GetStringValue(readerTest, "Borings_2_ID") ' Borings_2_ID
                        test.Code = GetStringValue(readerTest, "Borings_3_ID") ' Borings_3_ID
                        test.Reference2 = GetStringValue(readerTest, "Borings_4_ID") ' Borings_4_ID
                        test.SiteArea = GetDoubleValue(readerTest, "TipElevationLockedFlag") ' TipElevationLockedFlag
                        ' Unit2 (HPA) is later stripped to digits and dots and parsed as a water
                        ' depth. For example, "12.5 ft" becomes 12.5, and when it is positive the
                        ' boring's water table is set to initialElevation − 12.5. Otherwise the
                        ' default of 60 stays.
                        test.Unit2 = GetStringValue(readerTest, "HPA") ' HPA
                        test.Grade2 = GetStringValue(readerTest, "PacketCreatedBy") ' PacketCreatedBy
                        test.Category2 = GetStringValue(readerTest, "PacketCreated") ' PacketCreated
                        test.IsActive = GetBoolValue(readerTest, "PromoteTestFrom") ' PromoteTestFrom
                        test.Comment = GetStringValue(readerTest, "ResubmittalReason") ' ResubmittalReason
                        test.Version = GetStringValue(readerTest, "SubSubStructureType") ' SubSubStructureType
                        test.IsLocked = GetBoolValue(readerTest, "CASAlertSent") ' CASAlertSent
                        test.IsDraft = GetBoolValue(readerTest, "CASGeotechReviewDateSet") ' CASGeotechReviewDateSet
                        test.IsArchived = GetBoolValue(readerTest, "CASDesignDataExistsDateSet") ' CASDesignDataExistsDateSet
                        test.Owner2 = GetStringValue(readerTest, "CASFieldDateSet") ' CASFieldDateSet
                        test.Region = GetStringValue(readerTest, "CASLabDateSet") ' CASLabDateSet
                        test.District = GetStringValue(readerTest, "ComponentDateSet") ' ComponentDateSet
                        test.Province = GetStringValue(readerTest, "ComputationsDateSet") ' ComputationsDateSet
                        test.Country = GetStringValue(readerTest, "ComputationsPreviewedDateSet") ' ComputationsPreviewedDateSet
                        test.PostCode = GetStringValue(readerTest, "AnalysisDateSet") ' AnalysisDateSet
                        test.Phone = GetStringValue(readerTest, "PVIDAnalysisDateSet") ' PVIDAnalysisDateSet
                        test.Email = GetStringValue(readerTest, "PVIDReportDateSet") ' PVIDReportDateSet
                        test.Fax = GetStringValue(readerTest, "StaticAnalysisID") ' StaticAnalysisID
                        test.IsVerified = GetBoolValue(readerTest, "dynAnalysisID") ' dynAnalysisID
                        test.Colour = GetStringValue(readerTest, "FieldID") ' FieldID
                        test.IsPublic = GetBoolValue(readerTest, "DrilledShaftID") ' DrilledShaftID
                        test.IsTest = GetBoolValue(readerTest, "PrestressBroomed") ' PrestressBroomed
                        test.IsExported = GetBoolValue(readerTest, "PrestressBroomedDepth") ' PrestressBroomedDepth
                        test.Label2 = GetStringValue(readerTest, "PrestressScabbling") ' PrestressScabbling
                        test.Subtitle = GetStringValue(readerTest, "PrestressScablingDepth") ' PrestressScablingDepth
                        test.Footer = GetStringValue(readerTest, "EotInGroundLockedFlag") ' EotInGroundLockedFlag
                        test.Header = GetStringValue(readerTest, "Length_Locked") ' Length_Locked
                        test.Prefix = GetStringValue(readerTest, "MaxLoad_Locked") ' MaxLoad_Locked
                        test.Suffix = GetStringValue(readerTest, "Diameter_Locked") ' Diameter_Locked
                    Else
                        ' Raised inside the Try, so the Catch below wraps it. A missing ID 42
                        ' surfaces as "Error loading load test with ID 42: No load test found with
                        ' ID: 42".
                        Throw New Exception($"No load test found with ID: {testId}")
                    End If
                End Using
            End Using

            ' Step 2: Load related data
            test.Samples = LoadStaticLoadTestResults(conn, testId)
            ' These related loads run only after both Using blocks have closed the reader and
            ' command, so the shared connection has no open reader while they query. Layers are
            ' later sorted by SoilLayer and their Thickness values are stacked downward from the
            ' boring top.
            test.Layers = LoadAverageSoilProfile(conn, testId)
            ' Any failure in these loads also reaches the Catch, so a test whose main row exists
            ' but whose related rows fail is rejected as a whole rather than returned half filled.
            test.Intervals = LoadBoreholeSPTInformation(conn, testId)

            ' Reached only when the row was found and all three related loads completed without an
            ' exception.
            Return test

        Catch ex As Exception
            ' Every exception is rewrapped with the test ID in the message and the original kept
            ' as the inner exception. The batch callers catch this per test, log the message to
            ' the console and move on to the next ID.
            Throw New Exception($"Error loading load test with ID {testId}: {ex.Message}", ex)
        End Try
    End Function
#End Region

End Module
