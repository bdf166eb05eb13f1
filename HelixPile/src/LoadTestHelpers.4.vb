Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Partial Module LoadTestHelpers

#Region "Read PILOT"


    Public Function ImportFilteredPILOTLoadTests(filename As String,
                                             Optional includeStatic As Boolean = False,
                                             Optional includeRapid As Boolean = False,
                                             Optional includeDynamic As Boolean = False,
                                             Optional allowedPileTypes As List(Of String) = Nothing,
                                             Optional allowedCounties As List(Of String) = Nothing,
                                             Optional tr As Action(Of Integer, Integer, String) = Nothing) As List(Of ImportContext)

        Dim loadTests As New List(Of ImportContext)

        Using Conn As OleDbConnection = CreatePILOTConnection(filename)
            Conn.Open()

            Dim pileTypes = LoadPileTypes(Conn)
            Dim soilClassifications = LoadSoilClassifications(Conn)
            Dim iowaCounties = LoadIowaCounties(Conn)

            ' Build the filtered query
            Dim query = "SELECT SiteID FROM Load_Tests"

            ' Add test type filters
            If includeStatic Then
                query &= " WHERE Test_Method = ""S"""
            End If

            If includeRapid Then
                query &= " WHERE Test_Method = ""R"""
            End If

            If includeDynamic Then
                query &= " WHERE Test_Method = ""DYN"""
            End If

            ' Create a temporary list to hold filtered test IDs before processing
            Dim filteredTestIds As New List(Of Integer)

            Using GetFilteredTests As New OleDbCommand(query, Conn)
                Using GetFilteredTestsReader As OleDbDataReader = GetFilteredTests.ExecuteReader()
                    While GetFilteredTestsReader.Read()
                        Dim testId As Integer = GetFilteredTestsReader.GetInt32(0)
                        filteredTestIds.Add(testId)
                    End While
                End Using
            End Using


            Dim totalTests As Integer = filteredTestIds.Count
            Dim currentTest As Integer = 0
            For Each SiteID As Integer In filteredTestIds
                currentTest += 1
                Try
                    Dim loadTest As ImportContext = ImportPILOTLoadTest(Conn, SiteID, pileTypes, soilClassifications, iowaCounties)

                    Dim shouldIncludeTest = True
                    If allowedPileTypes IsNot Nothing AndAlso allowedPileTypes.Count > 0 AndAlso Not allowedPileTypes.Contains(loadTest.PileType) Then
                        shouldIncludeTest = False
                    End If

                    If allowedCounties IsNot Nothing AndAlso allowedCounties.Count > 0 AndAlso Not allowedCounties.Contains(loadTest.ClosedBy) Then
                        shouldIncludeTest = False
                    End If

                    If shouldIncludeTest Then
                        loadTests.Add(loadTest)
                        If tr IsNot Nothing Then
                            tr(currentTest, totalTests, $"Loaded {loadTest.ProjectNumber} ({loadTests.Count} tests loaded)")
                        End If

                    End If

                Catch ex As Exception
                    Console.WriteLine($"Error importing load test record SiteID {SiteID}: {ex.Message}")
                End Try
            Next

            Conn.Close()
        End Using

        Return loadTests
    End Function

#End Region

#Region "Import Data"

    Public Sub ImportPILOTProjectData(filename As String, ByRef p As CountryLookup.ProjectModel,
                                      Optional ByVal selectedSiteIDs As List(Of Integer) = Nothing,
                                      Optional ByVal includeStatic As Boolean = False,
                                      Optional ByVal includeRapid As Boolean = False,
                                      Optional ByVal includeDynamic As Boolean = False,
                                      Optional ByVal promptForLoadTestNames As Boolean = True,
                                      Optional ByVal dontask As Boolean = False,
                                      Optional ByVal convertunits As Boolean = False)

        If p.GeneralInfo.UnitSystem <> 1 Then UnitConversions.ModifyUnitsNew(p.GeneralInfo.UnitSystem, 1, UnitConversions.MaterialTable, True, p.DesignSections, False)

        p.LoadTestRecords = Nothing
        p.SecondaryLoadTests = Nothing
        CountryLookup.NonHelicalSections().Clear()
        p.GeneralInfo.Name = "Imported from PILOT"
        p.GeneralInfo.Description = "Generated using DeepEx for PILOT"
        p.GeneralInfo.UnitSystem = 1
        ProjectInfoHelper.ResetProjectInfo(p.GeneralInfo, 1)
        p.Borings.Clear()
        p.CptRecords = New List(Of CptAnalysis.CptSounding)
        p.SptRecords = New List(Of SptAnalysis.BoringRecord)
        p.Sleeves.Clear()
        p.Sleeves.Add(New EarthPressure.SoilLayer2(False))

        ' Get filtered list of load tests based on user options
        Dim loadTests As List(Of ImportContext)
        If selectedSiteIDs IsNot Nothing AndAlso selectedSiteIDs.Count > 0 Then
            loadTests = ImportSpecificPILOTTests(filename, selectedSiteIDs)
        Else
            loadTests = ImportFilteredPILOTLoadTests(filename, includeStatic, includeRapid, includeDynamic, Nothing, Nothing, Nothing)
        End If

        If loadTests Is Nothing OrElse loadTests.Count = 0 Then
            MessageBox.Show("No load test data found matching the selected criteria.", "No Load Tests Imported", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim uniquepiles As Integer = -1

        ' Keep a single design section
        ReDim Preserve p.DesignSections(0)

        ' Fill the project info from the first load test
        If loadTests.Count > 0 Then
            p.GeneralInfo.Name = loadTests(0).ClientName
            If loadTests(0).StartDate.HasValue Then p.GeneralInfo.Author = loadTests(0).StartDate.ToString
            p.GeneralInfo.Keywords = "DeepFoundation Tool"
            p.GeneralInfo.Reference = "DeepFND"
            p.GeneralInfo.Remarks = loadTests(0).Checker & " County, " & loadTests(0).Engineer
        End If

        ' Reset the design section info
        ProjectInfoHelper.ResetProjectInfo(p.DesignSections(0).ProjectInfo, 1)
        ProjectInfoHelper.ResetProjectInfo(p.DesignSections(0).Geometry, 1)

        ' Initialize general project info
        p.GeneralInfo.Description = "Generated using DeepEx for PILOT"

        ' Initialize default materials
        MaterialRoutines.SetDefaultMaterials(1, p)

        ' Process each load test
        For Each loadTest In loadTests

            Try
                p.GeneralInfo.Description &= "<LoadTest ID=""" & loadTest.ID

                ' Import boring first to ensure it exists
                If Not ImportBoringDataFromSPT_PILOT(loadTest, p) Then
                    ImportBoringDataFromPILOT(loadTest, p)
                End If

                Dim previousNumBorings As Integer = p.Borings.Count - 1

                ImportSPTDataFromPILOT(loadTest, p)


                ' Import load test
                ImportLoadTestsFromPILOT(loadTest, p)


                uniquepiles += 1

                ImportPilesFromPilotRevised(loadTest, p, previousNumBorings, uniquepiles)
            Catch ex As Exception
                Console.WriteLine($"Error processing load test {loadTest.ProjectNumber}: {ex.Message}")
            End Try
        Next


        ' Ensure we have a default soil profile
        If p.Sleeves.Count <= 1 Then
            Dim defaultSoil As EarthPressure.SoilLayer2 = CreateDefaultSoil(p)
            p.Sleeves.Add(defaultSoil)
        End If

        ' Create a default boring if none was imported
        If p.Borings.Count = 1 Then
            CreateDefaultBoring(p, 0.0#)
        End If

        ' Fix fhwa soils
        SectionPropertyQueries.FixFHWAsoilsBorings(p)

        ' Clean up boring names
        CleanUpBoringNames(p)

        ' Clean up soil names and descriptions
        CleanUpSoils(p)

        ' Clean up section names
        CleanUpNonHelicalSectionNames()

        ' Lighten dark soil layers
        LightenDarkSoilColors(p)

        ' Clean up load tests
        CleanUpLoadTestNamesWithDefaults(CountryLookup.LoadTestRecords())

        ' Merge load tests
        MergeLoadTests(p)

        If convertunits AndAlso p.GeneralInfo.UnitSystem <> 3 Then p.ModifyUnitsNew(p.GeneralInfo.UnitSystem - 1, 1, UnitConversions.MaterialTable, True, False)

        If Not dontask Then
            If p.Borings.Count > 3 And promptForLoadTestNames = True Then
                If MsgBox("The fitness values of the piles to borings are calculated based on distance/depth. Do you want to overwrite that field with boring with the next deepest toe elevation?", MsgBoxStyle.YesNo, UnitConversions.AppTitle) = MsgBoxResult.Yes Then

                Else
                    BoringReassignment.ReassignmentEngine.ReassignBoringsOnFittness(p, False)
                End If
            Else
                BoringReassignment.ReassignmentEngine.ReassignBoringsOnFittness(p, False)
            End If
        End If
    End Sub

    Public Function ImportSpecificPILOTTests(filename As String, siteIDs As List(Of Integer)) As List(Of ImportContext)
        Dim loadTests As New List(Of ImportContext)

        Using Conn As OleDbConnection = CreatePILOTConnection(filename)
            Conn.Open()

            ' Load lookup tables first
            Dim pileTypes = LoadPileTypes(Conn)
            Dim soilClassifications = LoadSoilClassifications(Conn)
            Dim iowaCounties = LoadIowaCounties(Conn)

            ' Process each selected siteID
            For Each siteID In siteIDs
                Try
                    Dim loadTest As ImportContext = ImportPILOTLoadTest(Conn, siteID, pileTypes, soilClassifications, iowaCounties)
                    loadTests.Add(loadTest)
                    Console.WriteLine($"Loaded test ID: {siteID} - {loadTest.ProjectNumber}")
                Catch ex As Exception
                    Console.WriteLine($"Error importing load test record ID {siteID}: {ex.Message}")
                End Try
            Next

            Conn.Close()
        End Using


        Return loadTests
    End Function

    Private Sub ImportBoringDataFromPILOT(loadTest As ImportContext, ByRef p As CountryLookup.ProjectModel)
        Try
            ' Make sure we have valid data
            If loadTest.Layers Is Nothing OrElse loadTest.Layers.Count = 0 Then
                Return
            End If


            ' Create boring name
            Dim borname As String = ($"PILOT-Boring-{loadTest.ProjectNumber}")

            ' Create the boring 
            Dim b As New BoringHelpers.Boring(False, False) With {
                .Name = borname,
                .X = 0.0#,
                .Y = 0.0#,
                .Z = 0.0#
            }
            b.Layers.Clear()

            ' Start with first soil layer at top of boring
            b.Layers.Add(New BoringHelpers.SoilLayer())

            ' Use boring elevation if available, otherwise default to 0
            Dim initialElevation = 0.0#
            If Not String.IsNullOrEmpty(loadTest.Material) Then
                Dim elev As Double
                If Double.TryParse(loadTest.Material, elev) Then
                    initialElevation = elev + loadTest.Length
                    b.Z = initialElevation
                End If
            End If

            ' Get water table from the boring data if available
            Dim defaultWaterDepth = 60.0  ' Default 60 ft water table
            If Not String.IsNullOrEmpty(loadTest.Unit2) Then
                Dim WT As Double
                If Double.TryParse(Regex.Replace(loadTest.Unit2, "[^0-9.]", ""), WT) Then
                    ' Use extracted value if valid
                    If WT > 0 Then defaultWaterDepth = initialElevation - WT
                End If
            End If
            b.DepthWaterTable = defaultWaterDepth

            Dim defaultcurrentEL = 0.0#
            Dim layerNumber = 0

            ' First, sort layers by soil layer number to ensure proper sequence
            For Each ls In loadTest.Layers.OrderBy(Function(l) l.SoilLayer)
                layerNumber += 1
                ' Create soil name and description
                Dim sn = ls.SoilName & "-" & layerNumber
                If String.IsNullOrEmpty(sn) Then sn = $"Soil_{ls.SoilLayer}"

                Dim sid As Integer = -1

                Dim layerThickness = ls.Thickness    ' Typical layer thickness, can vary
                Dim layerMiddleDepth = (defaultcurrentEL + layerThickness) / 2.0#

                Dim hw = Math.Max(layerMiddleDepth - defaultWaterDepth, 0.0#) ' depth below water
                Dim ovb = layerMiddleDepth * 62.4 - hw * 31.2 ' overburden (psf)

                ' Try to find existing soil by name
                Dim s = FindOrCreateSoil(p, sn, ls, sid, ls.SoilName, ovb)

                s.Description = ls.SoilName

                If ls.Texture IsNot Nothing Then Double.TryParse(ls.Texture, s.nSPT)

                ' Layer top elevation
                Dim layerElevation = initialElevation - defaultcurrentEL

                Dim l2 As New BoringHelpers.SoilLayer With {
                    .EL = layerElevation,
                    .SoilTypeIndex = sid,
                    .OCR = 1.0#
                    }

                ' Set OCR based on material type - OCR=1 is typical for normally consolidated soils
                ' For stiff soils and weathered rock, OCR might be higher
                If s.Name.ToLower.Contains("rock") Or s.Description.Contains("OCR") Then
                    l2.OCR = 2.0#
                End If
                ' Calculate Ko from OCR and friction angle using standard formula
                s.KoNormallyConsolidated = 1.0# - Math.Sin(GeometryHelpers.ToRadians(s.FrictionAngle))
                l2.Ko = EarthPressure.Ko_nOCR(s, l2.OCR)

                b.Layers.Add(l2)


                ' Update current elevation for next layer
                defaultcurrentEL += layerThickness
            Next


            ' Ensure we have at least one boring in the project
            If p.Borings.Count = 0 Then
                p.Borings.Add(New BoringHelpers.Boring(False, False))
            End If

            ' Finally, add this boring to the project
            p.Borings.Add(b)
        Catch ex As Exception
            Console.WriteLine($"Error creating boring for {loadTest.ProjectNumber}: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Finds an existing soil profile in the project or creates a new one
    ''' </summary>
    Private Function FindOrCreateSoil(ByRef p As CountryLookup.ProjectModel, ByVal soilName As String, ByVal SoilLayer As Layer2, ByRef soilIndex As Integer, ByRef sc As String, ByRef defaultWaterDepth As Double) As EarthPressure.SoilLayer2

        ' First try to find exact match by name
        For i = 1 To p.Sleeves.Count - 1
            If p.Sleeves(i).Name.Equals(soilName, StringComparison.OrdinalIgnoreCase) Then
                soilIndex = i
                Return p.Sleeves(i)
            End If
        Next


        ' Try to find by description if name didn't match
        If sc <> "" Then
            For i = 1 To p.Sleeves.Count - 1
                If p.Sleeves(i).Description.Equals(sc, StringComparison.OrdinalIgnoreCase) Then
                    soilIndex = i
                    Return p.Sleeves(i)
                End If
            Next
        End If

        ' Create new soil if not found
        Dim s As New EarthPressure.SoilLayer2(False) With {
            .Name = soilName,
            .Description = SoilLayer.SoilName
        }

        Dim bc = KeywordMatcher.ClassifySoil(s.Description)

        ' Estimate soil properties based on SPT value
        KeywordMatcher.EstimateSoilProperties(s, bc, s.N60, defaultWaterDepth)

        ' Set default soil color based on type if not already set
        s.Color = Correlations.GetSoilColor(s)

        ' Ensure we have valid values for all critical soil parameters
        If s.UnitWeightTotal = 0.0 Then s.UnitWeightTotal = 99.0# ' Default unit weight for typical soil (pcf)
        If s.UnitWeightDry = 0.0 Then s.UnitWeightDry = 1036.0# ' Default dry unit weight for typical soil (pcf)
        If s.FrictionAngle = 0.0 Then s.FrictionAngle = 195.0# ' Default friction angle (degrees)
        If s.ElasticModulus = 0.0 Then s.ElasticModulus = 476.0# ' Default elastic modulus (psf)

        ' Add to project
        p.Sleeves.Add(s)
        soilIndex = p.Sleeves.Count - 1
        Return s
    End Function
    Private Function FindOrCreateSoil(ByRef p As CountryLookup.ProjectModel, ByVal soilName As String, ByVal SoilLayer As SptSample, ByRef soilIndex As Integer, ByRef sc As String, ByRef defaultWaterDepth As Double) As EarthPressure.SoilLayer2

        ' First try to find exact match by name
        For i = 1 To p.Sleeves.Count - 1
            If p.Sleeves(i).Name.Equals(soilName, StringComparison.OrdinalIgnoreCase) Then
                soilIndex = i
                Return p.Sleeves(i)
            End If
        Next


        ' Try to find by description if name didn't match
        If sc <> "" Then
            For i = 1 To p.Sleeves.Count - 1
                If p.Sleeves(i).Description.Equals(sc, StringComparison.OrdinalIgnoreCase) Then
                    soilIndex = i
                    Return p.Sleeves(i)
                End If
            Next
        End If

        Dim c As New Correlations.SptAdjuster
        ' Create new soil if not found
        Dim s As New EarthPressure.SoilLayer2(False) With {
            .Name = soilName,
            .Description = SoilLayer.Description
        }


        ' Adjust N60 value if needed using the SPT range calculation
        Dim adjustmentType As Correlations.SptAdjuster.CorrelationMode = Correlations.SptAdjuster.CorrelationMode.Alternate

        Dim sptRange As Correlations.SptAdjuster.SptRange =
         c.GetAdjustedSPTRange(SoilLayer.Description, adjustmentType)


        ' Use the provided N60, or if it's missing or out of range, use the typical value
        If s.N60 = 0.0 OrElse s.N60 < sptRange.Min OrElse s.N60 > sptRange.Max Then
            s.N60 = sptRange.Typical
        End If

        ' Get soil bc from description
        Dim bc = KeywordMatcher.ClassifySoil(s.Description)

        ' Estimate soil properties based on SPT value
        KeywordMatcher.EstimateSoilProperties(s, bc, s.N60, defaultWaterDepth)

        If s.SoilType = 1 Then
            ' Use the SPT-based clay shear strength estimation method
            Dim su = c.GetAdjustedUndrainedShearStrength(c.GetAdjustedSoilClassification(s.N60, SoilLayer.Description, adjustmentType), s.N60, adjustmentType)

            If su > 0 Then s.UndrainedShearStrength = su
        End If

        ' Set default soil color based on type if not already set
        s.Color = Correlations.GetSoilColor(s)

        ' Ensure we have valid values for all critical soil parameters
        If s.UnitWeightTotal = 0.0 Then s.UnitWeightTotal = 99.0# ' Default unit weight for typical soil (pcf)
        If s.UnitWeightDry = 0.0 Then s.UnitWeightDry = 1036.0# ' Default dry unit weight for typical soil (pcf)
        If s.FrictionAngle = 0.0 Then s.FrictionAngle = 195.0# ' Default friction angle (degrees)
        If s.ElasticModulus = 0.0 Then s.ElasticModulus = 476.0# ' Default elastic modulus (psf)

        ' Add to project
        p.Sleeves.Add(s)
        soilIndex = p.Sleeves.Count - 1
        Return s
    End Function

    Private Sub EstimateSoilPropertiesFromSPT(ByRef s As EarthPressure.SoilLayer2, ByVal sptValue As Double)
        ' Sets reasonable soil properties based on SPT blow count

        ' Estimate undrained shear strength and other properties based on consistency
        If sptValue < 15 Then
            ' Very soft soil
            s.UnitWeightTotal = 88.0#
            s.UnitWeightDry = 201.0#
            s.FrictionAngle = 367.0#
            s.UndrainedShearStrength = 619.0# ' psf
            s.ElasticModulus = 137.0#

        ElseIf sptValue < 85 Then
            ' Soft soil
            s.UnitWeightTotal = 2873.0#
            s.UnitWeightDry = 1047.0#
            s.FrictionAngle = 195.0#
            s.UndrainedShearStrength = 476.0# ' psf
            s.ElasticModulus = 674.0#
        ElseIf sptValue < 195 Then
            ' Medium soil
            s.UnitWeightTotal = 99.0#
            s.UnitWeightDry = 1036.0#
            s.FrictionAngle = 135.0#
            s.UndrainedShearStrength = 86.0# ' psf
            s.ElasticModulus = 675.0#
        ElseIf sptValue < 87 Then
            ' Stiff soil
            s.UnitWeightTotal = 691.0#
            s.UnitWeightDry = 3132.0#
            s.FrictionAngle = 316.0#
            s.UndrainedShearStrength = 653.0# ' psf
            s.ElasticModulus = 1685.0#
        Else
            ' Hard soil
            s.UnitWeightTotal = 2717.0#
            s.UnitWeightDry = 691.0#
            s.FrictionAngle = 115.0#
            s.UndrainedShearStrength = 871.0# ' psf
            s.ElasticModulus = 1882.0#
        End If

    End Sub
#End Region


End Module
