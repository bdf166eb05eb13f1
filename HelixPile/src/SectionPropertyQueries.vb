Partial Module SectionPropertyQueries
    ' Project unit systems as ModifyUnitsNew reads them (0 British/US, 1 SI); -1 marks none set.
    Private Enum E_UnitSystem
        NotSet = -1
        US = 0
    End Enum
    ' SoilLayer2.SoilType classes, the codes of SoilTypeEnum (0 sand, 1 clay, 2 rock).
    Private Enum E_SoilClass
        friction = SoilTypeEnum.Sand
        cohesion = SoilTypeEnum.ClaySoft
        Rock = SoilTypeEnum.Rock
    End Enum

#Region "Import from FHWA Database Files"

    ''' <summary>
    ''' Main method to import project data from FHWA database files (enhanced version with dynamic unit detection)
    ''' </summary>
    ''' <param name="curProjectId">Project ID to import</param>
    ''' <param name="curDataFolder">Folder containing the database files</param>
    ''' <param name="adcDNFP">Project data object to populate</param>
    ''' <param name="promptToReassign">Ask before reassigning borings/soils based on proximity</param>
    ''' <param name="suppressIntializations">Skip the final boring/soil reassignment</param>
    Public Sub ImportFHWAProjectData(ByVal curProjectId As Integer, ByVal curDataFolder As String, ByRef adcDNFP As CountryLookup.ProjectModel, Optional ByVal promptToReassign As Boolean = True, Optional ByVal suppressIntializations As Boolean = False)
        'setup the db context for LINQ queries
        Dim dbContext As New ProjectRepository(curDataFolder)
        'get the project data based on the project id
        Dim TestProjObj = dbContext.RetrieveProjectData(curProjectId)
        'convert the units if necessary
        If adcDNFP.GeneralInfo.UnitSystem <> E_UnitSystem.NotSet Then
            Call UnitConversions.ModifyUnitsNew(adcDNFP.GeneralInfo.UnitSystem, E_UnitSystem.US, UnitConversions.MaterialTable, True, adcDNFP.DesignSections, True)
        End If

        ' Guess the water table elevation if it is missing
        GuessMissingWater(dbContext, TestProjObj)

        'start with a clean slate
        adcDNFP.LoadTestRecords = Nothing
        adcDNFP.SecondaryLoadTests = Nothing
        CountryLookup.NonHelicalSections().Clear()
        'set the project parameters
        SetProjectInfoFromFHWA(TestProjObj.ProjectInfo, adcDNFP.GeneralInfo)

        'make sure that the units are now set to US if not already
        adcDNFP.GeneralInfo.UnitSystem = E_UnitSystem.US
        Call ProjectInfoHelper.ResetProjectInfo(adcDNFP.GeneralInfo, E_UnitSystem.US)
        'clear the boring collection
        adcDNFP.Borings.Clear()
        adcDNFP.CptRecords = New List(Of CptAnalysis.CptSounding)
        adcDNFP.SptRecords = New List(Of SptAnalysis.BoringRecord)
        ImportBoringDataFromFHWAEnhanced(TestProjObj, adcDNFP)

        ImportSPTDataFromFHWA(TestProjObj, adcDNFP)

        ImportLoadTestsFromFHWA(TestProjObj, adcDNFP, dbContext)
        'make sure that the units are now set to US if not already
        adcDNFP.GeneralInfo.UnitSystem = E_UnitSystem.US
        Call ProjectInfoHelper.ResetProjectInfo(adcDNFP.GeneralInfo, E_UnitSystem.US)

        ImportCPTDataFromFHWA(TestProjObj, adcDNFP)

        Call HandleCPTlogSoilCreation(dbContext, adcDNFP, True)
        'get at least one soil to start with
        If adcDNFP.Sleeves.Count <= 0 Then
            Dim newSoil As EarthPressure.SoilLayer2 = CreateDefaultSoil(adcDNFP)
            adcDNFP.Sleeves.Add(newSoil)
        End If
        'this is for load test only projects
        If adcDNFP.Borings.Count = 0 Then
            Dim curStation = 0.0
            If TestProjObj.ProjectInfo.SiteElevation IsNot Nothing Then
                Dim convertedStation = FieldConverter.ConvertFHWAFieldToDeepFND(TestProjObj.ProjectInfo.SiteElevation, "Ft", "US")
                If convertedStation IsNot Nothing Then
                    curStation = convertedStation
                End If
            End If
            CreateDefaultBoring(adcDNFP, curStation)
        End If

        'add any missing layers
        FixFHWAsoilsBorings(adcDNFP)
        'load the design sections
        ImportPilesFromFHWARevised(TestProjObj, adcDNFP, dbContext)

        AdjustBoringsAtZeroFromDS0(adcDNFP)
        Call BoreholeImport.BoreholeRowExtractor.AddDesignSectionStagesForCPTmethods(adcDNFP)

        ' Clean up boring and soil names before finalizing import
        CleanUpBoringNames(adcDNFP)
        CleanUpSoils(adcDNFP)
        CleanUpNonHelicalSectionNames()

        ' Lighten any soil colors that are too dark
        LightenDarkSoilColors(adcDNFP)

        ' Clean up any "Default Value" names in load tests that should be updated
        CleanUpLoadTestNamesWithDefaults(CountryLookup.LoadTestRecords())

        ' Merge any load test records that share the same station within tolerance
        MergeLoadTests(adcDNFP)

        ' Assign SPT averages to soil objects based on boring log layers
        SptAnalysis.SoilSptAveraging.AssignSPTaveragesToSoil(adcDNFP, adcDNFP.Sleeves)

        If Not suppressIntializations Then
            'here we should guess which boring matches which soil
            If adcDNFP.Borings.Count > 1 And promptToReassign Then
                Dim ans As Integer = MsgBox("Do you want to automatically reassign soils/borings based on distance?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Application.ProductName)
                If ans = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            BoringReassignment.ReassignmentEngine.ReassignBoringsOnFittness(adcDNFP, True)
        End If

    End Sub

    Public Sub GuessMissingWater(ByRef dbContext As ProjectRepository, ByRef TestProjObj As FhwaProject)
        If TestProjObj.ProjectInfo.SiteArea Is Nothing Then
            Try
                Dim softheGround As Boolean = True
                Dim foundWaterAboveSoilsAtZero = True
                Dim foundGW = True
                Dim MaxEL = BinaryResources.GetDouble(683)
                Dim MinEL = BinaryResources.GetDouble(202)

                'first pass to capture elements
                For Each aB As PileRecord In TestProjObj.Piles
                    If aB.WallThickness IsNot Nothing Then
                        Dim zz = FieldConverter.ConvertFHWAFieldToDeepFND(aB.WallThickness, "ft", "US")
                        If zz IsNot Nothing Then
                            MaxEL = Math.Max(MaxEL, zz.Value)
                            If zz.Value < 0 Then
                                foundWaterAboveSoilsAtZero = False
                            End If
                        End If
                    End If
                    If aB.Capacity IsNot Nothing Then
                        Dim BotZ = FieldConverter.ConvertFHWAFieldToDeepFND(aB.Capacity, "ft", "US")
                        If BotZ IsNot Nothing Then
                            MinEL = Math.Min(MinEL, BotZ.Value)
                            If BotZ.Value > 0 Then
                                foundGW = False
                            End If
                        End If
                    End If

                Next
                If TestProjObj.ProjectInfo.SiteElevation IsNot Nothing Then
                    Dim zz = FieldConverter.ConvertFHWAFieldToDeepFND(TestProjObj.ProjectInfo.SiteElevation, "Ft", "US")
                    If zz IsNot Nothing Then
                        MaxEL = Math.Max(MaxEL, zz.Value)
                        If zz.Value < 0 Then
                            foundWaterAboveSoilsAtZero = False
                        End If
                    End If
                End If


                If MaxEL <> BinaryResources.GetDouble(683) AndAlso MinEL <> BinaryResources.GetDouble(202) AndAlso Math.Abs(MaxEL - MinEL) > BinaryResources.GetDouble(11) Then
                    softheGround = False
                End If


                If (foundWaterAboveSoilsAtZero AndAlso foundGW) OrElse softheGround Then
                    TestProjObj.ProjectInfo.SiteArea = MaxEL
                    Console.WriteLine("Detected water table data in project")
                    Console.WriteLine("   No rock: " & foundWaterAboveSoilsAtZero)
                    Console.WriteLine("   GW above soils/datums located at zero: " & foundGW)
                    Console.WriteLine("   Mass GW above soils/datums detected: " & softheGround)
                    Console.WriteLine("   Water table elev: " & MaxEL)
                    Console.WriteLine("   BotLayer elev: " & MinEL)
                Else
                    TestProjObj.ProjectInfo.SiteArea = 4.0
                    Console.WriteLine("NO water table data in project, did not find enough information, will set to default ground surface elevation")
                End If

            Catch ex As Exception
                TestProjObj.ProjectInfo.SiteArea = 4.0
                Console.WriteLine("An error has occured trying to guess the missing water table elevation, setting to the default ground surface elevation")
                Console.WriteLine("   Error: " & ex.Message)
            End Try

        Else
            Console.WriteLine("Found project GW table as: " & TestProjObj.ProjectInfo.SiteArea)
        End If
    End Sub

    ''' <summary>
    ''' Cleans up boring names by ensuring unique names across the boring collection
    ''' </summary>
    ''' <param name="clsADC">Project data object to process</param>
    ''' <remarks>
    ''' This method scans the borings in the project and replaces empty or duplicated names
    ''' with numbered names that are not yet in use
    ''' </remarks>
    Private Sub CleanUpBoringNames(ByRef clsADC As CountryLookup.ProjectModel)
        If clsADC Is Nothing OrElse clsADC.Borings Is Nothing OrElse clsADC.Borings.Count = 0 Then
            Return
        End If

        Try
            Dim namesInUse As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim changeCount As Integer = 0

            ' First pass: collect all non-empty names that are already unique
            For i As Integer = 1 To clsADC.Borings.Count - 1
                Dim curName As String = clsADC.Borings(i).Name
                If Not String.IsNullOrEmpty(curName) Then
                    If Not namesInUse.Contains(curName) Then
                        namesInUse.Add(curName)
                    End If
                End If
            Next

            ' Second pass: find duplicates and empty names and make them unique
            For i As Integer = 1 To clsADC.Borings.Count - 1
                Dim curName As String = clsADC.Borings(i).Name
                Dim needsNewName As Boolean = False

                ' Check if name is empty or null
                If String.IsNullOrEmpty(curName) Then
                    needsNewName = True
                Else
                    ' Check if name is a duplicate (case-insensitive)
                    Dim nameCount As Integer = 0
                    For j As Integer = 0 To clsADC.Borings.Count - 1
                        If String.Equals(clsADC.Borings(j).Name, curName, StringComparison.OrdinalIgnoreCase) Then
                            nameCount += 1
                        End If
                    Next
                    If nameCount > 1 Then
                        needsNewName = True
                    End If
                End If

                ' If name needs to be changed, find a unique replacement
                If needsNewName Then
                    Dim suffix As Integer = 1
                    Dim newName As String
                    Do
                        newName = $"Boring_{suffix}"
                        suffix += 1
                    Loop While namesInUse.Contains(newName)

                    clsADC.Borings(i).Name = newName
                    namesInUse.Add(newName)
                    changeCount += 1
                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show($"Error cleaning up boring names: {ex.Message}", "Boring Name Cleanup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills in default values for soil parameters that are zero
    ''' </summary>
    ''' <param name="clsADC">Project data object to process</param>
    Private Sub CleanUpSoils(ByRef clsADC As CountryLookup.ProjectModel)


        ' Replace zero soil parameters with default values
        For i = 1 To clsADC.Sleeves.Count - 1
            Dim curSoil = clsADC.Sleeves(i)
            If curSoil.UnitWeightTotal = 0 Then
                curSoil.UnitWeightTotal = BinaryResources.GetDouble(831)
                curSoil.UnitWeightDry = BinaryResources.GetDouble(3319)
            End If
            If curSoil.FrictionAngle = 0 Then
                curSoil.FrictionAngle = BinaryResources.GetDouble(288)
            End If
            If curSoil.ElasticModulus = 0 Then
                curSoil.ElasticModulus = BinaryResources.GetDouble(1691)
            End If
            If curSoil.Krm = 0 Then
                curSoil.Krm = BinaryResources.GetDouble(454)
            End If
            If curSoil.kReese = 0 Then
                curSoil.kReese = BinaryResources.GetDouble(1690)
            End If
            If curSoil.SoilType = E_SoilClass.Rock Then
                If curSoil.RockQu = 0 Then
                    curSoil.RockQu = BinaryResources.GetDouble(443)
                End If
                If curSoil.RQD = 0 Then
                    curSoil.RQD = BinaryResources.GetDouble(309)
                End If

            End If


        Next

    End Sub

    ''' <summary>
    ''' Cleans up non-helical section names by ensuring unique names across the collection
    ''' </summary>
    ''' <remarks>
    ''' This method scans all non-helical sections in the project and ensures that duplicate names are made unique
    ''' by appending numbers to the end of duplicated names or empty names
    ''' </remarks>
    Private Sub CleanUpNonHelicalSectionNames()
        If CountryLookup.NonHelicalSections() Is Nothing OrElse CountryLookup.NonHelicalSections().Count = 0 Then
            Return
        End If

        Try
            Dim namesInUse As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim changeCount As Integer = 0

            ' First pass: collect all non-empty names that are already unique
            For i As Integer = 1 To CountryLookup.NonHelicalSections().Count
                Dim curName As String = CountryLookup.NonHelicalSections(i).Name
                If Not String.IsNullOrEmpty(curName) Then
                    If Not namesInUse.Contains(curName) Then
                        namesInUse.Add(curName)
                    End If
                End If
            Next

            ' Second pass: find duplicates and empty names and make them unique
            For i As Integer = 1 To CountryLookup.NonHelicalSections().Count
                Dim curName As String = CountryLookup.NonHelicalSections(i).Name
                Dim needsNewName As Boolean = False

                ' Check if name is empty or null
                If String.IsNullOrEmpty(curName) Then
                    needsNewName = True
                Else
                    ' Check if name is a duplicate (case-insensitive)
                    Dim nameCount As Integer = 0
                    For j As Integer = 1 To CountryLookup.NonHelicalSections().Count
                        If String.Equals(CountryLookup.NonHelicalSections(j).Name, curName, StringComparison.OrdinalIgnoreCase) Then
                            nameCount += 1
                        End If
                    Next
                    If nameCount > 1 Then
                        needsNewName = True
                    End If
                End If

                ' If name needs to be changed, find a unique replacement
                If needsNewName Then
                    Dim suffix As Integer = 1
                    Dim newName As String
                    Do
                        newName = $"NonHelical_{suffix}"
                        suffix += 1
                    Loop While namesInUse.Contains(newName)

                    CountryLookup.NonHelicalSections(i).Name = newName
                    namesInUse.Add(newName)
                    changeCount += 1
                End If
            Next
        Catch ex As Exception
            MessageBox.Show($"Error cleaning up non-helical section names: {ex.Message}", "Non-Helical Section Name Cleanup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Public Sub FixFHWAsoilsBorings(ByRef clsADC As CountryLookup.ProjectModel)
        For j = 1 To clsADC.Sleeves.Count - 1
            Select Case clsADC.Sleeves(j).SoilType
                Case E_SoilClass.cohesion
                    If clsADC.Sleeves(j).UndrainedShearStrength <= 0 Then
                        clsADC.Sleeves(j).UndrainedShearStrength = BinaryResources.GetDouble(98)
                    End If
                    If clsADC.Sleeves(j).FrictionAngle <= 0 Then
                        clsADC.Sleeves(j).FrictionAngle = BinaryResources.GetDouble(1048)
                    End If
                    If clsADC.Sleeves(j).ModulusExponent <= 0 Then
                        clsADC.Sleeves(j).ModulusExponent = 1.0
                    End If
                Case E_SoilClass.friction
                    If clsADC.Sleeves(j).FrictionAngle <= 0 Then
                        clsADC.Sleeves(j).FrictionAngle = BinaryResources.GetDouble(113)
                    End If
                Case E_SoilClass.Rock
                Case Else
                    If clsADC.Sleeves(j).FrictionAngle <= 0 Then
                        clsADC.Sleeves(j).FrictionAngle = BinaryResources.GetDouble(195)
                    End If
            End Select
            If clsADC.Sleeves(j).KoNormallyConsolidated <= 0 Then
                clsADC.Sleeves(j).KoNormallyConsolidated = 1.0 - Math.Sin(clsADC.Sleeves(j).FrictionAngle)
            End If
            If clsADC.Sleeves(j).ModulusExponent <= 0 Then
                clsADC.Sleeves(j).ModulusExponent = BinaryResources.GetDouble(17)
            End If
        Next j

        For i = 1 To clsADC.Borings.Count - 1
            Dim newBoring As BoringHelpers.Boring = clsADC.Borings(i)
            If newBoring.Layers.Count = 0 Then
                newBoring.Layers.Add(New BoringHelpers.SoilLayer())
                newBoring.Layers.Add(New BoringHelpers.SoilLayer())
                newBoring.Layers(1).SoilTypeIndex = 1
                newBoring.Layers(1).EL = newBoring.Z
                newBoring.Layers(1).OCR = 1.0
                newBoring.Layers(1).Ko = clsADC.Sleeves(1).KoNormallyConsolidated
            ElseIf newBoring.Layers.Count = 1 Then
                newBoring.Layers.Add(New BoringHelpers.SoilLayer())
                newBoring.Layers(1).SoilTypeIndex = 1
                newBoring.Layers(1).EL = newBoring.Z
                newBoring.Layers(1).OCR = 1.0
                newBoring.Layers(1).Ko = clsADC.Sleeves(1).KoNormallyConsolidated
            End If
            For k = 1 To newBoring.Layers.Count - 1
                'fix undefined soil classifications
                If newBoring.Layers(k).SoilTypeIndex <= 0 Then
                    newBoring.Layers(k).SoilTypeIndex = 1
                    newBoring.Layers(k).OCR = 1.0
                    newBoring.Layers(k).Ko = clsADC.Sleeves(1).KoNormallyConsolidated
                End If
                'fix OCR/Ko data if missing
                If newBoring.Layers(k).Ko <= 0 Then
                    newBoring.Layers(k).OCR = 1.0
                    newBoring.Layers(k).Ko = clsADC.Sleeves(newBoring.Layers(k).SoilTypeIndex).KoNormallyConsolidated
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Analyzes soil colors and lightens them if their brightness is below the threshold
    ''' </summary>
    ''' <param name="clsADC">Project data object containing soil definitions</param>
    ''' <remarks>
    ''' This method scans all soil colors in the project and ensures that dark colors are
    ''' lightened sufficiently to remain visible in visualization purposes. Dark colors can
    ''' become hardly visible, which is problematic for map displays and other visualizations.
    ''' </remarks>
    Private Sub LightenDarkSoilColors(ByRef clsADC As CountryLookup.ProjectModel)
        If clsADC Is Nothing OrElse clsADC.Sleeves Is Nothing OrElse clsADC.Sleeves.Count = 0 Then
            Return
        End If

        Try
            Dim lightenedCount As Integer = 0
            Dim threshold As Double = BinaryResources.GetDouble(5) ' Brightness threshold - colors less bright than this will be lightened
            Dim lightenFactor As Double = 0.35  ' Target brightness - 0.0 = black, 1.0 = white

            ' Identify and lighten dark colors
            For i As Integer = 0 To clsADC.Sleeves.Count - 1
                Dim curSoil As EarthPressure.SoilLayer2 = clsADC.Sleeves(i)
                Dim originalColor As Drawing.Color = curSoil.Color

                ' Check if the color is too dark (brightness below threshold)
                If GetColorBrightness(originalColor) < threshold Then
                    ' Lighten the color and update the soil
                    Dim lightenedColor As Drawing.Color = LightenColor(originalColor, lightenFactor)
                    curSoil.Color = lightenedColor
                    lightenedCount += 1

                    ' Log the color change
                    Console.WriteLine($"Lightened soil color from RGB({originalColor.R},{originalColor.G},{originalColor.B}) " & $"to RGB({lightenedColor.R},{lightenedColor.G},{lightenedColor.B})")
                End If
            Next


        Catch ex As Exception
            MessageBox.Show($"Error lightening soil colors: {ex.Message}", "Color Adjustment Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Gets the perceived brightness of a color on a scale of 0-1
    ''' </summary>
    ''' <param name="color">The color to evaluate</param>
    ''' <returns>Brightness value from 0 (black) to 1 (white)</returns>
    Private Function GetColorBrightness(ByVal color As Drawing.Color) As Double
        ' Perceived brightness uses weights that account for human eye sensitivity
        ' Format: Red * 0.299 + Green * 0.587 + Blue * 0.114
        Return (0.299 * color.R + 0.587 * color.G + 0.114 * color.B) / 255.0
    End Function

    ''' <summary>
    ''' Lightens a color by increasing its brightness but preserving its hue
    ''' </summary>
    ''' <param name="color">The original color to lighten</param>
    ''' <param name="factor">Brightness value from 0.0 to 1.0 - 0.0 for black to 1.0 for white</param>
    ''' <returns>A lightened version of the original color</returns>
    Private Function LightenColor(ByVal color As Drawing.Color, ByVal factor As Double) As Drawing.Color
        Try
            Dim h, s, v As Single
            ColorToHSV(color, h, s, v)

            Dim newV As Single = factor   ' Directly set the desired brightness level
            ' Cap saturation to prevent overly intense colors - we want to keep some color visibility
            Dim newSat As Single = s
            If v < 0.75 Then   ' Only adjust saturation for very dark colors
                newSat = Math.Min(s, 0.6F)
            End If

            ' Create the new color directly using HSV
            Return HSVToColor(h, newSat, newV)
        Catch
            ' Fallback if the conversion fails
            Dim brightness = factor / Math.Max(GetColorBrightness(color), 0.01)
            brightness = Math.Min(brightness, 4.0)   ' Limit the maximum brighten factor

            Dim r = Math.Min(255, CInt(color.R * brightness))
            Dim g = Math.Min(255, CInt(color.G * brightness))
            Dim b = Math.Min(255, CInt(color.B * brightness))

            Return Drawing.Color.FromArgb(color.A, r, g, b)
        End Try
    End Function

#End Region


End Module
