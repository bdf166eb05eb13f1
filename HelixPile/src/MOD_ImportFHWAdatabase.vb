Option Strict Off

Imports System.Data.SqlClient
Partial Module MOD_ImportFHWAdatabase

    ' FHWA Database Import Module for DeepFND
    ' This module imports comprehensive project data from FHWA deep foundation database
    ' including foundation types, CPT, SPT, soil layers, and static load test data
    ' All units are converted to metric (meters) for internal DeepFND processing.
    Public Sub ImportFHWAProjectData(ByVal projectKey As Integer, ByVal connectionString As String, ByRef P3 As CountryLookup.ProjectModel, Optional askForOptimization As Boolean = True _
                                     , Optional SkipOptimization As Boolean = False)
        Dim retriever As New FHWADataRetriever(connectionString)
        Dim projectData As FHWAProjectData = retriever.RetrieveProjectData(projectKey)

        ' If units are English E", force convert to SI so we can use the ft to m factor
        If P3.GeneralInfo.UnitSystem <> 2 Then
            ' Conversion runs only when the project is not already in unit system 2, so every
            ' later FHWA value is read against metres.
            ModMain.ModifyUnitsNew(P3.GeneralInfo.UnitSystem - 1, 1, UnitConvert, True, P3.DesignSections, False)
        End If
        ' Must run before the boring import, which reads GroundWaterLevel. After this call the
        ' level always has a value, so the 3.0 default in the boring import is used only when the
        ' converter returns nothing.
        GuessMissingWater(retriever, projectData)

        ' Clear data stores for fresh import
        MOD_LoadTest.LoadTestRecords = Nothing
        MOD_LoadTest.LoadTestRecordsLat = Nothing
        ModMain.NonHelicalSections.Clear() ' Prepare global list to import non-helical sections (piles)

        ' Import project information and boring data
        SetProjectInfoFromFHWA(projectData.ProjectInfo, P3.GeneralInfo)
        ' SetProjectInfoFromFHWA copied the database unit system into GeneralInfo, so it is set
        ' back to metres here.
        P3.GeneralInfo.UnitSystem = 2 ' Ensure units remain in meters
        ResetProjectInfo(P3.GeneralInfo, 2)  ' Force reset before importing all soils/borings/piles from database
        ' The soil and boring loops below start at index 1. Entry 0 is never treated as an
        ' imported soil or boring.
        P3.Borings.Clear()
        P3.CptRecords = New List(Of CptAnalysis.CptSounding)
        P3.SptRecords = New List(Of SptAnalysis.BoringRecord)

        ImportBoringDataFromFHWAEnhanced(projectData, P3)
        ' Runs after the boring import because SPT records are stored on the borings.
        ImportSPTDataFromFHWA(projectData, P3) ' this stores SPT data in bolerholes

        ' Import test loads (both vertical and lateral)
        ImportLoadTestsFromFHWA(projectData, P3, retriever)
        ' Set again so the CPT import below sees metres, whatever the load-test import left in
        ' GeneralInfo.
        P3.GeneralInfo.UnitSystem = 2 ' Ensure units remain in meters
        ResetProjectInfo(P3.GeneralInfo, 2)  ' Force reset before importing all soils/borings/piles from database

        ImportCPTDataFromFHWA(projectData, P3)
        ' CPT logs may add soils, so the empty-soil check must come after this call.
        HandleCPTlogSoilCreation(retriever, P3, True)
        ' A count of 1 means only entry 0 exists, so no soil was imported.
        If P3.Sleeves.Count <= 1 Then
            ' Create a default soil if none was created from FHWA data
            Dim defaultSoil As EarthPressure.SoilLayer2 = CreateDefaultSoil(P3)
            P3.Sleeves.Add(defaultSoil)
        End If

        ' Create a default boring if none exists
        If P3.Borings.Count = 1 Then
            Dim referenceElevation As Double = 0.0
            If projectData.ProjectInfo.ReferenceElevation.HasValue Then
                Dim refElev As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    projectData.ProjectInfo.ReferenceElevation, "tbl_Project", "dbl_GroundElevation")
                If refElev.HasValue Then referenceElevation = refElev.Value
            End If
            CreateDefaultBoring(P3, referenceElevation)
        End If

        ' Import soil layers into boring structure
        FixFHWAsoilsBorings(P3)
        ImportPilesFromFHWARevised(projectData, P3, retriever)
        ' Adjust elevations to match DS0 (zero offset from first design section)
        AdjustBoringsAtZeroFromDS0(P3)
        MOD_ImportDingo.DingoImporter.AddDesignSectionStagesForCPTmethods(P3)
        ' Cleanup - Fix soil properties and boring names
        CleanUpBoringNames(P3)
        CleanUpSoils(P3)
        CleanUpNonHelicalSectionNames()
        LightenDarkSoilColors(P3)
        CleanUpLoadTestNamesWithDefaults(MOD_LoadTest.LoadTestRecords)
        ' Merging runs after load-test names get defaults, so unnamed tests are not left blank.
        MergeLoadTests(P3)
        If Not SkipOptimization Then ' this is a global flag sent by calling subroutines. Make sure that this is set when importing into deepfnd. 
            ' The prompt appears only when askForOptimization is set and there are more than two
            ' entries, meaning at least two real borings. In every other case reassignment runs
            ' without asking. Any answer except No also runs it.
            If Not (P3.Borings.Count > 2 And askForOptimization) OrElse MsgBox("Would you like for DeepFND to investigate which borings and exploration methods better fit load tests?",
                          vbYesNo, MyProgName & ": Examine best boring fitness?") <> vbNo Then  ' added warning to evaluate processing data (May 22, 2023)
                BoringReassignment.ReassignmentEngine.ReassignBoringsOnFittness(P3, False)
            End If  ' May 23, 2023
        End If

    End Sub

    Private Sub SetProjectInfoFromFHWA(ByVal projectInfo As FHWAProjectInfo, ByRef MyI As ProjectInfoHelper.ProjectInfo2)

        ' With this setting a failing assignment is skipped and the next one runs, so a partly
        ' filled ProjectInformation is possible.
        On Error Resume Next
        ' Example: project key 42 becomes "0042: " followed by the project name.
        MyI.Name = projectInfo.ProjectKey.ToString("D4") & ": " & projectInfo.ProjectName
        ' Build description with project number and optionally title
        MyI.Description = projectInfo.Description
        If Not projectInfo.Title Is Nothing Then
            MyI.Description = MyI.Description & " Title: " & projectInfo.Title
        End If
        MyI.Engineer = projectInfo.Engineer

        MyI.UnitSystem = projectInfo.UnitSystem
        MyI.Author = projectInfo.MyAddress
        MyI.Comments = projectInfo.MyCity
        MyI.Remarks = projectInfo.MyState
        MyI.Reference = projectInfo.MyCountry
        ' Only an empty string gets the USA default. Nothing is turned into an empty string
        ' further down instead.
        If MyI.Reference = "" Then
            MyI.Reference = "USA"
        End If

        MyI.MyYear = projectInfo.MyYear
        If Not projectInfo.Latitude Is Nothing Then
            ' This writes to Project3D.MapRef, not to MyI. If parsing fails, TryParse stores 0
            ' there.
            Double.TryParse(projectInfo.Latitude.ToString, MOD_3D_Project.Project3D.MapRef.RefLatitude)
        End If
        If Not projectInfo.Longitude Is Nothing Then
            Double.TryParse(projectInfo.Longitude.ToString, MOD_3D_Project.Project3D.MapRef.RefLongitude)
        End If

        ' Ensure string properties are not Nothing
        If MyI.MyYear Is Nothing Then MyI.MyYear = ""
        If MyI.Comments Is Nothing Then MyI.Comments = ""
        If MyI.Remarks Is Nothing Then MyI.Remarks = ""
        If MyI.Reference Is Nothing Then MyI.Reference = ""
        If MyI.Description Is Nothing Then MyI.Description = ""
        If MyI.Author Is Nothing Then MyI.Author = ""
        If MyI.Company Is Nothing Then MyI.Company = ""
        If MyI.MyYear Is Nothing Then MyI.MyYear = ""
    End Sub
    ''' <summary>
    ''' An existing level is kept. Otherwise this always stores one: the highest ground elevation or
    ''' 3.0, including when an error occurs.
    ''' </summary>
    Public Sub GuessMissingWater(ByRef retriever As MOD_ImportFHWAdatabase.FHWADataRetriever, ByRef ProjectData As MOD_ImportFHWAdatabase.FHWAProjectData)
        If ProjectData.ProjectInfo.GroundWaterLevel.HasValue Then
            Console.WriteLine($"Water table already defined: {ProjectData.ProjectInfo.GroundWaterLevel} m")
            Exit Sub
        End If
        Try
            Dim hasSignificantElevationDifference As Boolean = False
            Dim isGroundBelowZero As Boolean = False
            Dim isPileAboveZero As Boolean = False

            ' Track the maximum ground elevation and minimum pile elevation
            Dim maxGroundElevation As Double = Double.MinValue
            Dim minPileElevation As Double = Double.MaxValue

            ' Analyze each foundation to check elevations
            For Each foundation In ProjectData.DeepFoundations
                ' Check if ground elevation is below zero
                If foundation.GroundElevation.HasValue Then
                    Dim groundElev As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        foundation.GroundElevation, "tbl_DeepFoundation", "dbl_GroundElevation")

                    If groundElev.HasValue Then
                        ' Track max ground elevation
                        maxGroundElevation = Math.Max(maxGroundElevation, groundElev.Value)

                        ' Check if ground elevation is below zero
                        If groundElev.Value < 0.0 Then
                            isGroundBelowZero = True
                        End If
                    End If
                End If

                ' Check if pile tip is above zero
                If foundation.TipElevation.HasValue Then
                    Dim tipElev As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        foundation.TipElevation, "tbl_DeepFoundation", "dbl_TipElevation")

                    If tipElev.HasValue Then
                        ' Track min pile elevation
                        minPileElevation = Math.Min(minPileElevation, tipElev.Value)

                        ' Check if pile tip is above zero
                        If tipElev.Value > 0.0 Then
                            isPileAboveZero = True
                        End If
                    End If
                End If
            Next

            ' Also check reference elevation if available
            If ProjectData.ProjectInfo.ReferenceElevation.HasValue Then
                Dim refElev As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    ProjectData.ProjectInfo.ReferenceElevation, "tbl_Project", "dbl_GroundElevation")

                If refElev.HasValue Then
                    maxGroundElevation = Math.Max(maxGroundElevation, refElev.Value)

                    If refElev.Value < 0.0 Then
                        isGroundBelowZero = True
                    End If
                End If
            End If

            ' Determine if there's a significant elevation difference
            ' If we have valid elevations
            If maxGroundElevation <> Double.MinValue AndAlso
                   minPileElevation <> Double.MaxValue Then

                ' Check for significant elevation difference (more than 2.0 units)
                If Math.Abs(maxGroundElevation - minPileElevation) > 2.0 Then
                    hasSignificantElevationDifference = True
                End If
            End If

            ' Set water table based on analysis
            If (isGroundBelowZero AndAlso isPileAboveZero) OrElse hasSignificantElevationDifference Then
                ' Set water table at the maximum ground elevation
                ProjectData.ProjectInfo.GroundWaterLevel = maxGroundElevation
                Console.WriteLine("Water table set to elevation 0 due to elevation analysis:")
                Console.WriteLine($"  Ground below zero: {isGroundBelowZero}")
                Console.WriteLine($"  Pile above zero: {isPileAboveZero}")
                Console.WriteLine($"  Significant elevation difference: {hasSignificantElevationDifference}")
                Console.WriteLine($"  Max ground elevation: {maxGroundElevation:F2} m")
                Console.WriteLine($"  Min pile elevation: {minPileElevation:F2} m")
            Else
                ' No significant elevation difference, use default depth
                ProjectData.ProjectInfo.GroundWaterLevel = 3.0
                Console.WriteLine("Using default water table depth of 3.0 m below ground surface")
            End If

        Catch ex As Exception
            ' On error, use default water table depth
            ProjectData.ProjectInfo.GroundWaterLevel = 3.0
            Console.WriteLine($"Error in water table analysis, using default: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Cleans up boring names in P3.Borings by finding unique names or generating new ones
    ''' </summary>
    ''' <param name="P3">The project to clean up boring names for</param>
    Private Sub CleanUpBoringNames(ByRef P3 As CountryLookup.ProjectModel)
        If P3 Is Nothing OrElse P3.Borings Is Nothing OrElse P3.Borings.Count = 0 Then
            Exit Sub
        End If

        Try
            ' Create a hashtable to track used names
            Dim usedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim changeCount As Integer = 0

            ' First pass: track all existing unique names
            For i = 1 To P3.Borings.Count - 1
                Dim name As String = P3.Borings(i).Name
                If Not String.IsNullOrEmpty(name) AndAlso Not usedNames.Contains(name) Then
                    usedNames.Add(name)
                End If
            Next

            ' Second pass: find duplicate or null/empty names and assign new names
            For i = 1 To P3.Borings.Count - 1
                Dim currentName As String = P3.Borings(i).Name
                Dim needsNewName As Boolean = False

                ' Check if name is null, empty, or already used
                If String.IsNullOrEmpty(currentName) Then
                    needsNewName = True
                Else
                    ' Count occurrences of this name
                    Dim occurrences As Integer = 0
                    ' The count includes every boring, this one as well. In a pair of equal names
                    ' the first is renamed, and the second then counts only itself and keeps the
                    ' name.
                    For j = 0 To P3.Borings.Count - 1
                        If String.Equals(P3.Borings(j).Name, currentName, StringComparison.OrdinalIgnoreCase) Then
                            occurrences += 1
                        End If
                    Next

                    ' If more than one boring has this name, we need to rename this one
                    If occurrences > 1 Then
                        needsNewName = True
                    End If
                End If

                ' If we need a new name, generate one
                If needsNewName Then
                    Dim newNumber As Integer = 1
                    Dim newName As String

                    ' Keep trying new numbers until we find one that's not used
                    Do
                        newName = $"Boring-{newNumber:D2}"
                        newNumber += 1
                    Loop While usedNames.Contains(newName)

                    ' Assign the new name
                    P3.Borings(i).Name = newName
                    usedNames.Add(newName)
                    changeCount += 1
                End If
            Next

        Catch ex As Exception
            MessageBox.Show($"Error cleaning up boring names: {ex.Message}",
                          "Cleanup Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CleanUpSoils(ByRef P3 As CountryLookup.ProjectModel)
        For i = 1 To P3.Sleeves.Count - 1
            Dim s As EarthPressure.SoilLayer2 = P3.Sleeves(i)
            ' Set default values for critical properties if they're zero
            If s.UnitWeightTotal = 0.0 Then
                s.UnitWeightTotal = 17.0
                s.UnitWeightDry = 16.5
            End If
            If s.FrictionAngle = 0.0 Then s.FrictionAngle = 25.0
            If s.ElasticModulus = 0.0 Then s.ElasticModulus = 15000.0 ' kPa
            If s.Krm = 0.0 Then s.Krm = 0.0005
            If s.kReese = 0.0 Then s.kReese = 5000.0

            ' Ensure rock properties have reasonable defaults
            If s.SoilType = ClassificationType.Rock Then
                ' Rock-specific defaults if needed
                If s.RockQu = 0.0 Then s.RockQu = 300
                If s.RQD = 0.0 Then s.RQD = 45
            End If
        Next

    End Sub
    Private Sub CleanUpNonHelicalSectionNames()
        If ModMain.NonHelicalSections Is Nothing OrElse ModMain.NonHelicalSections.Count = 0 Then
            Exit Sub
        End If

        Try
            ' Create a hashtable to track used names
            Dim usedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim changeCount As Integer = 0

            ' First pass: track all existing unique names
            For i = 0 To ModMain.NonHelicalSections.Count - 1
                Dim name As String = ModMain.NonHelicalSections(i).Name
                If Not String.IsNullOrEmpty(name) AndAlso Not usedNames.Contains(name) Then
                    usedNames.Add(name)
                End If
            Next

            ' Second pass: find duplicate or null/empty names and assign new names
            For i = 0 To ModMain.NonHelicalSections.Count - 1
                Dim currentName As String = ModMain.NonHelicalSections(i).Name
                Dim needsNewName As Boolean = False

                ' Check if name is null, empty, or already used
                If String.IsNullOrEmpty(currentName) Then
                    needsNewName = True
                Else
                    ' Count occurrences of this name
                    Dim occurrences As Integer = 0
                    For j = 0 To ModMain.NonHelicalSections.Count - 1
                        If String.Equals(ModMain.NonHelicalSections(j).Name, currentName, StringComparison.OrdinalIgnoreCase) Then
                            occurrences += 1
                        End If
                    Next

                    ' If more than one section has this name, we need to rename this one
                    If occurrences > 1 Then
                        needsNewName = True
                    End If
                End If

                ' If we need a new name, generate one
                If needsNewName Then
                    Dim newNumber As Integer = 1
                    Dim newName As String

                    ' Keep trying new numbers until we find one that's not used
                    Do
                        newName = $"Section-{newNumber:D2}"
                        newNumber += 1
                    Loop While usedNames.Contains(newName)

                    ' Assign the new name
                    ModMain.NonHelicalSections(i).Name = newName
                    usedNames.Add(newName)
                    changeCount += 1
                End If
            Next

        Catch ex As Exception
            MessageBox.Show($"Error cleaning up NonHelicalSection names: {ex.Message}",
                          "Cleanup Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Sub FixFHWAsoilsBorings(ByRef P3 As CountryLookup.ProjectModel)
        ' Here the rule is "<= 0", so negative values are replaced as well. The m default is 1.0
        ' for clay and 0.5 for all other types.
        For i = 1 To P3.Sleeves.Count - 1
            Select Case P3.Sleeves(i).SoilType
                Case ClassificationType.Clay
                    If P3.Sleeves(i).UndrainedShearStrength <= 0 Then P3.Sleeves(i).UndrainedShearStrength = 60.0
                    If P3.Sleeves(i).FrictionAngle <= 0 Then P3.Sleeves(i).FrictionAngle = 26.0
                    If P3.Sleeves(i).ModulusExponent <= 0 Then P3.Sleeves(i).ModulusExponent = 1.0
                Case ClassificationType.Sand
                    If P3.Sleeves(i).FrictionAngle <= 0 Then P3.Sleeves(i).FrictionAngle = 23.0
                Case ClassificationType.Rock
                    ' Handle rock-specific properties if needed
                Case Else
                    If P3.Sleeves(i).FrictionAngle <= 0 Then P3.Sleeves(i).FrictionAngle = 30.0
            End Select

            If P3.Sleeves(i).KoNormallyConsolidated <= 0 Then
                ' Runs after the FR defaults, so FR is positive except for rock, which keeps its
                ' own FR. Example: FR 30 gives 1 - sin(30°) = 0.5.
                P3.Sleeves(i).KoNormallyConsolidated = 1.0 - Math.Sin(P3.Sleeves(i).FrictionAngle * Math.PI / 180.0)
            End If

            If P3.Sleeves(i).ModulusExponent <= 0 Then P3.Sleeves(i).ModulusExponent = 0.5
        Next

        For i = 1 To P3.Borings.Count - 1
            Dim boring As BoringHelpers.Boring = P3.Borings(i)
            ' Layer 0 is a placeholder. Every boring ends up with at least a layer 1 at the boring
            ' top Z, using soil 1.
            If boring.Layers.Count = 0 Then
                boring.Layers.Add(New SoilLayer)
                boring.Layers.Add(New SoilLayer)
                boring.Layers(1).SoilTypeIndex = 1
                boring.Layers(1).EL = boring.Z
                boring.Layers(1).OCR = 1.0
                boring.Layers(1).Ko = P3.Sleeves(1).KoNormallyConsolidated
            ElseIf boring.Layers.Count = 1 Then
                boring.Layers.Add(New SoilLayer)
                boring.Layers(1).SoilTypeIndex = 1
                boring.Layers(1).EL = boring.Z
                boring.Layers(1).OCR = 1.0
                boring.Layers(1).Ko = P3.Sleeves(1).KoNormallyConsolidated
            End If

            For j = 1 To boring.Layers.Count - 1
                ' A layer with no valid soil index is pointed at soil 1 and reset to normal
                ' consolidation.
                If boring.Layers(j).SoilTypeIndex <= 0 Then
                    boring.Layers(j).SoilTypeIndex = 1
                    boring.Layers(j).OCR = 1.0
                    boring.Layers(j).Ko = P3.Sleeves(1).KoNormallyConsolidated
                End If

                ' A missing Ko is taken from the KoNC of the layer's own soil, which the loop
                ' above has already filled.
                If boring.Layers(j).Ko <= 0 Then
                    boring.Layers(j).OCR = 1.0
                    boring.Layers(j).Ko = P3.Sleeves(boring.Layers(j).SoilTypeIndex).KoNormallyConsolidated
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lightens dark soil colors to make them easier to see
    ''' Used after importing FHWA data to adjust imported soil colors
    ''' </summary>
    ''' <param name="P3">The project containing soils to adjust</param>
    Private Sub LightenDarkSoilColors(ByRef P3 As CountryLookup.ProjectModel)
        If P3 Is Nothing OrElse P3.Sleeves Is Nothing OrElse P3.Sleeves.Count = 0 Then
            Exit Sub
        End If

        Try
            ' Constants for color adjustment
            Const DarkThreshold As Double = 0.3  ' Darker than this is considered too dark
            Const LightenFactor As Double = 0.6  ' How much to lighten (higher = lighter)
            Dim adjustedCount As Integer = 0

            ' This loop starts at 0, so entry 0 is included.
            For i = 0 To P3.Sleeves.Count - 1
                Dim s As EarthPressure.SoilLayer2 = P3.Sleeves(i)
                Dim originalColor As Color = s.Color

                ' Get the color brightness using standard luminance formula
                Dim colorBrightness As Double = GetColorBrightness(originalColor)

                ' If color is too dark, lighten it
                If colorBrightness < DarkThreshold Then
                    ' Calculate new color with better hue preservation
                    Dim newColor As Color = LightenColor(originalColor, LightenFactor)
                    s.Color = newColor
                    adjustedCount += 1

                    ' Log the change
                    Console.WriteLine($"Lightened soil color from RGB({originalColor.R},{originalColor.G},{originalColor.B}) " &
                                  $"to RGB({newColor.R},{newColor.G},{newColor.B})")
                End If
            Next

        Catch ex As Exception
            MessageBox.Show($"Error lightening soil colors: {ex.Message}",
                          "Color Adjustment Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Calculates the perceived brightness of a color using the standard luminance formula
    ''' </summary>
    ''' <param name="color">The color to evaluate</param>
    ''' <returns>A value between 0 and 1 representing brightness (0=black, 1=white)</returns>
    Private Function GetColorBrightness(ByVal color As Color) As Double
        ' Standard luminance formula (ITU-R BT.601)
        Return (0.299 * color.R + 0.587 * color.G + 0.114 * color.B) / 255.0
    End Function

    ''' <summary>
    ''' Lightens a color while preserving its hue
    ''' </summary>
    ''' <param name="originalColor">The original color to lighten</param>
    ''' <param name="targetBrightness">Target brightness (0-1), higher = lighter</param>
    ''' <returns>A lightened color</returns>
    Private Function LightenColor(ByVal originalColor As Color, ByVal targetBrightness As Double) As Color
        Try
            ' Convert RGB to HSV to preserve hue while adjusting brightness
            Dim hue As Single
            Dim saturation As Single
            Dim value As Single

            ' Convert to HSV color space
            ColorToHSV(originalColor, hue, saturation, value)

            ' Adjust the value (brightness) while maintaining hue
            Dim newValue As Single = CSng(targetBrightness)

            ' Slight saturation reduction for very light colors to avoid garish results
            Dim newSaturation As Single = saturation
            ' Saturation is capped at 0.7 only when the original HSV value is below 0.2.
            If value < 0.2 Then  ' If original is very dark
                newSaturation = Math.Min(saturation, 0.7F)  ' Prevent over-saturation
            End If

            ' Convert back to RGB with adjusted brightness
            Return HSVToColor(hue, newSaturation, newValue)

        Catch ex As Exception
            ' Fallback method if color space conversion fails
            ' Simple multiplication - less accurate but will guarantee lighter output
            Dim multiplier As Double = targetBrightness / Math.Max(GetColorBrightness(originalColor), 0.01)
            multiplier = Math.Min(multiplier, 3.0)  ' Limit lightening factor

            ' After the cap, each channel is clipped at 255 separately, which can shift the hue.
            Dim newR As Integer = Math.Min(255, CInt(originalColor.R * multiplier))
            Dim newG As Integer = Math.Min(255, CInt(originalColor.G * multiplier))
            Dim newB As Integer = Math.Min(255, CInt(originalColor.B * multiplier))

            Return Color.FromArgb(originalColor.A, newR, newG, newB)
        End Try
    End Function

    ''' <summary>
    ''' Converts RGB Color to HSV components
    ''' </summary>
    Private Sub ColorToHSV(ByVal color As Color, ByRef hue As Single, ByRef saturation As Single, ByRef value As Single)
        Dim r As Single = color.R / 255.0F
        Dim g As Single = color.G / 255.0F
        Dim b As Single = color.B / 255.0F

        Dim max As Single = Math.Max(r, Math.Max(g, b))
        Dim min As Single = Math.Min(r, Math.Min(g, b))
        Dim delta As Single = max - min

        ' Value is the maximum component
        value = max

        ' Saturation depends on the spread between max and min
        If max = 0 Then
            saturation = 0
        Else
            saturation = delta / max
        End If

        ' Hue depends on which component is max
        If delta = 0 Then
            hue = 0
        ElseIf max = r Then
            ' Mod keeps the sign of (g - b), so this can be negative. Example: r=1, g=0, b=0.5
            ' gives -30°, which the line below turns into 330°.
            hue = ((g - b) / delta) Mod 6
        ElseIf max = g Then
            hue = ((b - r) / delta) + 2
        Else
            hue = ((r - g) / delta) + 4
        End If

        ' Convert hue to degrees
        hue *= 60
        If hue < 0 Then hue += 360
    End Sub

    ''' <summary>
    ''' Converts HSV color components back to RGB Color
    ''' </summary>
    Private Function HSVToColor(ByVal hue As Single, ByVal saturation As Single, ByVal value As Single) As Color
        Dim c As Single = value * saturation
        Dim x As Single = c * (1 - Math.Abs((hue / 60.0F Mod 2) - 1))
        Dim m As Single = value - c

        Dim r As Single, g As Single, b As Single

        If hue >= 0 AndAlso hue < 60 Then
            r = c : g = x : b = 0
        ElseIf hue >= 60 AndAlso hue < 120 Then
            r = x : g = c : b = 0
        ElseIf hue >= 120 AndAlso hue < 180 Then
            r = 0 : g = c : b = x
        ElseIf hue >= 180 AndAlso hue < 240 Then
            r = 0 : g = x : b = c
        ElseIf hue >= 240 AndAlso hue < 300 Then
            r = x : g = 0 : b = c
        Else
            r = c : g = 0 : b = x
        End If

        ' CInt rounds halves to even, so a channel can differ by one from a round-half-up result.
        Dim red As Integer = CInt((r + m) * 255)
        Dim green As Integer = CInt((g + m) * 255)
        Dim blue As Integer = CInt((b + m) * 255)

        Return Color.FromArgb(255, red, green, blue)
    End Function

    Public Sub ImportBoringDataFromFHWAEnhanced(ByVal projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel)
        ' A Nothing project adds no soils or borings and raises no error.
        If projectData Is Nothing Then
            Exit Sub
        End If

        Try
            ' Get water table depth from project information
            Dim gwtDepth As Double = 3.0 ' Default if not specified
            If projectData.ProjectInfo.GroundWaterLevel.HasValue Then
                Dim gwl As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    projectData.ProjectInfo.GroundWaterLevel,
                    "tbl_Project",
                    "dbl_DepthToWaterStatic")

                If gwl.HasValue Then
                    gwtDepth = gwl.Value
                End If
            End If

            ' 2. Create soils with correct primary descriptions
            CreateSoilsFromFHWADataFixed(projectData, P3, gwtDepth)

            ' 3. Create boring log layers with correct relationships
            CreateBoringsFromFHWADataFixed(projectData, P3, gwtDepth)
            EarthPressure.SoilLayer2.SimplifyLongSoilNames(P3.Sleeves)
        Catch ex As Exception
            ' Errors are rethrown with context, which stops ImportFHWAProjectData at this point.
            Throw New Exception($"Error importing FHWA boring data: {ex.Message}", ex)
        End Try
    End Sub


    Private Sub CreateSoilsFromFHWADataFixed(ByVal projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel, ByVal gwtDepth As Double)
        EarthPressure.SoilLayer2.ResizeList(P3.Sleeves, 0)
        ' Dictionary to track unique soil types
        Dim processedSoilKeys As New Dictionary(Of String, FHWASoilLayer)

        ' First collect all unique soil types in the dataset
        For Each fhwaSoil In projectData.SoilLayers
            Try
                ' Layers with the same key share one soil, and the first layer with that key
                ' supplies its properties. A layer whose key fails to build is only logged.
                Dim soilKey As String = CreateSoilKey(fhwaSoil.USCSCode, fhwaSoil.SoilDescription)

                If Not processedSoilKeys.ContainsKey(soilKey) Then
                    processedSoilKeys.Add(soilKey, fhwaSoil)
                End If
            Catch ex As Exception
                Console.WriteLine($"Error creating soilkey from layer: {ex.Message}")
            End Try
        Next

        ' Now process each unique soil type
        For Each kvp In processedSoilKeys
            Try
                ' Process using enhanced method
                Dim s As EarthPressure.SoilLayer2 = CreateSoilFromFHWALayerFixed(kvp.Value, projectData, gwtDepth, P3)

                ' Add to project
                If s IsNot Nothing Then
                    s.Pref = 100.0
                    s.UseInVariation = True
                    P3.Sleeves.Add(s)
                End If
            Catch ex As Exception
                Console.WriteLine($"Error creating soil from FHWA layer: {ex.Message}")
            End Try
        Next
    End Sub

#Region "Improved Soil Creation"


    ''' <summary>
    ''' Fixed version of CreateSoilFromFHWALayer
    ''' </summary>
    Private Function CreateSoilFromFHWALayerFixed(ByVal fhwaSoil As FHWASoilLayer,
        ByVal projectData As FHWAProjectData,
        ByVal gwtDepth As Double, ByRef P3 As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
        ' Create new soil
        Dim s As New EarthPressure.SoilLayer2()
        Try
            ' Set basic properties
            s.Name = CreateSoilKey(fhwaSoil.USCSCode, fhwaSoil.SoilDescription)

            s.Description = fhwaSoil.SoilDescription
            If s.Description.StartsWith("Stiff gray clay with organic matter") Then
                s.Name = s.Name
            End If
            ' Try to use SoilDescriptionClassifier first
            Dim soilProperties As EarthPressure.SoilLayer2 = Nothing
            Dim classifierSucceeded As Boolean = False

            ' If we have a description, try to use classifier
            If Not String.IsNullOrEmpty(fhwaSoil.SoilDescription) Then
                Try
                    ' Calculate central depth for better classification context
                    Dim probingDepth As Double = 5.0 ' Default
                    ' A missing or zero bottom depth leaves the classifier at 5.0 m. Otherwise it
                    ' is queried at half the converted bottom depth, the middle of a layer that
                    ' starts at the surface.
                    If fhwaSoil.DepthToBottom > 0 Then
                        Dim bottomElev As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        New Double?(fhwaSoil.DepthToBottom),
                        "tbl_DeepFoundationSoilLayer",
                        "dbl_KeyDepthToBottom")
                        If bottomElev.HasValue Then
                            probingDepth = bottomElev.Value / 2
                        End If
                    End If
                    ' -1 means no forced type. A type is forced only when a primary description
                    ' code is present.
                    Dim UseForcedSoilType As Integer = -1
                    If fhwaSoil.PrimarySoilDescriptionCode IsNot Nothing AndAlso Not fhwaSoil.PrimarySoilDescriptionCode = "" Then
                        UseForcedSoilType = EarthPressure.SoilLayer2.ConvertPrimaryDescriptionToSoilType(EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryFromCode(fhwaSoil.PrimarySoilDescriptionCode))
                    End If
                    ' Call SoilDescriptionClassifier method
                    soilProperties = SoilDescriptionClassifier.CreateSoilFromDatasetDescription(
                    fhwaSoil.SoilDescription, probingDepth, gwtDepth, UseForcedSoilType)

                    ' If classifier created valid properties, copy those
                    If soilProperties IsNot Nothing Then
                        s.SoilType = soilProperties.SoilType
                        s.ColorCode = soilProperties.ColorCode
                        s.FrictionAngle = soilProperties.FrictionAngle
                        s.Cohesion = soilProperties.Cohesion
                        s.UndrainedShearStrength = soilProperties.UndrainedShearStrength
                        s.UnitWeightTotal = soilProperties.UnitWeightTotal
                        s.UnitWeightDry = soilProperties.UnitWeightDry
                        s.ElasticModulus = soilProperties.ElasticModulus
                        s.PYmodel = soilProperties.PYmodel
                        s.IsUndrained = soilProperties.IsUndrained
                        s.IsDrained = soilProperties.IsDrained
                        s.ModulusExponent = soilProperties.ModulusExponent
                        s.FRpeak = soilProperties.FRpeak
                        s.ConstantVolumeFrictionAngle = soilProperties.ConstantVolumeFrictionAngle
                        s.NormalisedOcr = soilProperties.NormalisedOcr
                        s.kReese = soilProperties.kReese
                        s.e50 = soilProperties.e50
                        s.OCR = soilProperties.OCR
                        s.KoNormallyConsolidated = s.KoNormallyConsolidated
                        classifierSucceeded = True
                        Console.WriteLine($"Used description classifier for soil: {s.Name} -> Type: {s.SoilType}")
                    End If
                Catch ex As Exception
                    Console.WriteLine($"Error using description classifier: {ex.Message}")
                End Try
            End If

            ' If classifier didn't work, fall back to USCS mapping
            If Not classifierSucceeded Then
                ' Map USCS code to soil type
                MapUSCSCodeToSoilType(s, fhwaSoil.USCSCode, "")
                Console.WriteLine($"Used USCS mapping for soil: {s.Name} -> Type: {s.SoilType}")
            End If

            ' Apply FHWA properties from lab data with validation
            ApplyFHWAPropertiesToSoilFixed(s, fhwaSoil, P3)

            ' If FHWA didn't provide cohesion but the classifier did and it's cohesive soil,
            ' make sure we use the classifier values
            If soilProperties IsNot Nothing Then
                ' Example: a lab Su of 20 against a classifier clay Su of 50 gives 50 > 40, so 50
                ' is used.
                If soilProperties.SoilType = ClassificationType.Clay AndAlso soilProperties.UndrainedShearStrength > 2 * s.UndrainedShearStrength Then
                    s.UndrainedShearStrength = soilProperties.UndrainedShearStrength  ' Prefer classifier's cohesion value for clay
                End If
            End If

            ' Calculate stress-dependent properties
            CalculateStressDependentPropertiesFixed(s, fhwaSoil, gwtDepth)

            ' Set analysis parameters
            SetAnalysisParameters(s)

            ' Apply SPT and CPT correlations if needed
            ApplySPTCPTCorrelations(s, projectData)

            ' Ensure valid unit weight
            EnsureValidUnitWeight(s)

            ' Set color based on soil type
            s.Color = GetSoilTypeColor(s.SoilType)

            Return s
        Catch ex As Exception
            ' If anything fails, create a default soil
            Console.WriteLine($"Error creating soil {s.Name}: {ex.Message}")
            Return CreateDefaultSoil(P3)
        End Try
    End Function

#End Region

End Module
