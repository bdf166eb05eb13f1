Imports System.Text.RegularExpressions

Partial Module LoadTestHelpers

    ''' <summary>
    ''' Import SPT Data From Pilot
    ''' </summary>
    ''' <param name="pile"></param>
    ''' <param name="Project"></param>
    ''' <returns></returns>
    Private Function ImportSPTDataFromPILOT(ByVal pile As ImportContext, ByRef Project As CountryLookup.ProjectModel) As Integer
        ' Returns -1 when there are no intervals to read. Every failure path in this function
        ' returns -1, while a non-negative result is an index into Project.SptRecords.
        If pile.Intervals Is Nothing OrElse pile.Intervals.Count = 0 Then
            Return -1
        End If
        Try
            Dim boringName = String.Format("Boring_{0}", pile.ProjectNumber)
            Dim targetBoring As BoringHelpers.Boring = Nothing
            Dim borIndex = -1
            ' Linear search with an exact, case-sensitive name match; the first matching boring
            ' wins.
            For Each bor In Project.Borings
                borIndex += 1
                If bor.Name = boringName Then
                    targetBoring = bor
                    Exit For
                End If
            Next
            If targetBoring Is Nothing Then Return -1
            ' If a record with this name already exists, its index is returned and nothing is
            ' added, so repeated imports of the same pile do not create duplicate records.
            If Project.SptRecords IsNot Nothing AndAlso Project.SptRecords.Count > 0 Then
                For i As Integer = 0 To Project.SptRecords.Count - 1
                    If Project.SptRecords(i).Name = boringName Then
                        Return i
                    End If
                Next
            End If
            ' Each new record starts with efficiency 0.9 and no points; points are added only
            ' below.
            Dim rtState As New SptAnalysis.BoringRecord With {.Name = boringName, .nEfficiency = 0.9}
            Dim depthBot As Double = 0.0
            ' Intervals are taken in SoilLayer order. Each point sits at the middle of its
            ' interval, measured from the top, because depthBot holds the summed depth of all
            ' earlier intervals. For example, depths 2 then 4 give points at 1 and 2 + 2 = 4.
            For Each rec In pile.Intervals.OrderBy(Function(s) s.SoilLayer)
                Dim depth = rec.Depth
                Dim elTop = depthBot + depth / 2.0
                ' Intervals with zero or negative Permeability add no point but still advance
                ' depthBot, so later points keep their depth.
                If rec.Permeability > 0.0 Then
                    rtState.AddPoint(elTop, rec.Permeability, 0.0)
                End If
                depthBot += depth
            Next
            ' The record is stored only when at least one point was added, that is, when Points
            ' has an upper bound of at least 0. Otherwise -1 is returned and SptRecords is
            ' unchanged.
            If rtState.Points IsNot Nothing AndAlso rtState.Points.GetUpperBound(0) >= 0 Then
                Project.SptRecords.Add(rtState)
                Return Project.SptRecords.Count - 1
            End If
            Return -1
        Catch ex As Exception
            ' Exceptions are written to the console and turned into -1, so callers learn of a
            ' failure only through the return value.
            Console.WriteLine(String.Format("Error processing SPT data for pile {0}: {1}", pile.ProjectNumber, ex.Message))
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Import Boring Data From SPT Pilot
    ''' </summary>
    ''' <param name="pile"></param>
    ''' <param name="Project"></param>
    ''' <returns></returns>
    Private Function ImportBoringDataFromSPT_PILOT(ByVal pile As ImportContext, ByRef Project As CountryLookup.ProjectModel) As Boolean
        Try
            Dim boringName = String.Format("Boring_{0}", pile.ProjectNumber)
            ' The boring starts at the origin with Z 0. Z is replaced only when Material parses as
            ' a number.
            Dim newBoring As New BoringHelpers.Boring(False, False) With {.Name = boringName, .X = 0.0, .Y = 0.0, .Z = 0.0}
            ' The layer list is emptied and one default SoilLayer is put first, so the imported
            ' layers start at index 1.
            newBoring.Layers.Clear()
            newBoring.Layers.Add(New BoringHelpers.SoilLayer())
            ' Initialize Locations
            Dim groundSurface = 0.0
            Dim result As Double
            ' The ground surface is the numeric Material plus the pile Length; for example, "100"
            ' and Length 40 give 140. If Material is empty or not numeric, the ground surface
            ' stays 0.
            If Not String.IsNullOrEmpty(pile.Material) AndAlso Double.TryParse(pile.Material, result) Then
                groundSurface = result + pile.Length
                newBoring.Z = groundSurface
            End If
            Dim gwElevation = 99.0
            Dim gwDepth As Double
            ' Every character except digits and dots is stripped before parsing, so "12 ft" parses
            ' as 12. If nothing parses, or the number is zero or less, the water table stays at
            ' 99.0.
            If Not String.IsNullOrEmpty(pile.Unit2) AndAlso Double.TryParse(Text.RegularExpressions.Regex.Replace(pile.Unit2, "[^0-9.]", ""), gwDepth) Then
                ' A positive number is read as a depth below the ground surface: 140 - 12 = 128.
                ' If the text contains "el" in any letter case, the number is instead taken
                ' directly as the elevation.
                If gwDepth > 0.0 Then
                    gwElevation = groundSurface - gwDepth
                    If pile.Unit2.ToLower().Contains("el") Then
                        gwElevation = gwDepth
                    End If
                End If
            End If
            newBoring.DepthWaterTable = gwElevation
            Dim currentDepth As Double = 0.0
            Dim layerCounter = 0
            Dim totalLayers = pile.Intervals.Count - 1
            Dim recIndex = -1
            For Each record In pile.Intervals

                recIndex += 1
                ' VB treats Nothing as equal to "", so intervals with a null or empty Description
                ' are skipped entirely. They create no layer or soil and do not advance
                ' currentDepth, so the next kept layer starts at the same elevation.
                If record.Description = "" Then
                    Continue For
                End If
                ' Only kept intervals are counted, so the layer names are numbered 1, 2, 3 with no
                ' gaps left by skipped intervals.
                layerCounter += 1

                Dim layerName = record.Description & " for layer " & layerCounter
                If String.IsNullOrEmpty(layerName) Then layerName = String.Format("Soil_Layer_{0}", record.SoilLayer)
                Dim soilIndex = -1
                Dim currentLayerThickness = record.Depth
                ' With currentDepth 10 and thickness 4, midDepth is (10 + 4) / 2 = 7. layerDepth
                ' is the part of midDepth beyond gwElevation, floored at 0, so it is 0 when
                ' gwElevation is 99. effStress is then 7 * 0.125 = 0.875.
                Dim midDepth = (currentDepth + currentLayerThickness) / 2.0
                Dim layerDepth = Math.Max(midDepth - gwElevation, 0.0)
                Dim effStress = midDepth * 0.125 - layerDepth * 0.0624
                ' Geotechnical properties -  layer
                Dim currentSoil = FindOrCreateSoil(Project, layerName, record, soilIndex, record.Description, effStress)
                currentSoil.Description = record.Description
                ' Any nonzero Permeability, including a negative one, is converted to text and
                ' parsed into nSPT. The SPT import plots only positive values.
                If record.Permeability <> 0.0 Then
                    Double.TryParse(CStr(record.Permeability), currentSoil.nSPT)
                End If

                ' The layer's top elevation is the ground surface minus the thickness of the kept
                ' layers above it; for example, ground 140 with 10 already used gives 130.
                Dim startElevation = groundSurface - currentDepth
                Dim newLayer As New BoringHelpers.SoilLayer() With {
            .EL = startElevation,
            .SoilTypeIndex = soilIndex,
            .OCR = 1.0
        }
                ' OCR becomes 2.0 when the soil name contains "clay" in any letter case, or when
                ' the description contains "r_d" (case-sensitive). Otherwise OCR stays 1.0.
                If currentSoil.Name.ToLower().Contains("clay") Or currentSoil.Description.Contains("r_d") Then
                    newLayer.OCR = 2.0
                End If
                ' The soil's normally consolidated Ko is recomputed as 1 - sin(phi) each time the
                ' soil is used; 30 degrees gives 0.5. The layer's Ko then comes from that value
                ' and the layer's OCR.
                currentSoil.KoNormallyConsolidated = 1.0 - Math.Sin(GeometryHelpers.ToRadians(currentSoil.FrictionAngle))
                newLayer.Ko = EarthPressure.Ko_nOCR(currentSoil, newLayer.OCR)

                newBoring.Layers.Add(newLayer)
                currentDepth += record.Depth
            Next

            ' When the project has no borings, a blank one is inserted first, so the imported
            ' boring never sits at index 0. CleanUpBoringNames also renames only from index 1.
            If Project.Borings.Count = 0 Then Project.Borings.Add(New BoringHelpers.Boring(False, False))
            Project.Borings.Add(newBoring)
            Return True
        Catch ex As Exception
            ' Borings are added only at the end, so a failure leaves Project.Borings unchanged.
            ' Changes already made to soil objects are not undone.
            Console.WriteLine(String.Format("Error processing boring for pile {0}: {1}", pile.ProjectNumber, ex.Message))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Create a Default Soil with reasonable parameters
    ''' </summary>
    ''' <param name="Project"></param>
    ''' <returns></returns>
    Private Function CreateDefaultSoil(ByRef Project As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
        ' The base values are set first. SetDefaultSoilProperties then fills mainly fields that
        ' are still zero, and SetAnalysisParameters overrides some of them. This order decides the
        ' final values: for type 0, kReese becomes 136 and then 30, and PoissonRatio becomes 0.2
        ' and then 0.045.
        Dim defaultSoil As New EarthPressure.SoilLayer2(False)
        defaultSoil.Name = "CL"
        defaultSoil.Description = "Default Imported Soil"
        defaultSoil.SoilType = 0  ' Default to sand
        defaultSoil.ColorCode = 120
        defaultSoil.UnitWeightTotal = 0.12
        defaultSoil.UnitWeightDry = 0.091
        ' Because ElasticModulus is already nonzero, SetDefaultSoilProperties keeps 300 rather
        ' than its unit-system default.
        defaultSoil.ElasticModulus = 300          ' ksf
        defaultSoil.FrictionAngle = 30       ' degrees
        defaultSoil.ModulusExponent = 0.5
        defaultSoil.Model = 1
        defaultSoil.Pref = 2.0
        Call SetDefaultSoilProperties(defaultSoil, Project)
        Call SetAnalysisParameters(defaultSoil)
        ' Set color for visualization
        defaultSoil.Color = GetSoilTypeColor(defaultSoil.SoilType)

        Return defaultSoil
    End Function

    ''' <summary>
    ''' Maps type codes 0 to 5 to fixed opaque colors. Code 5 and any unlisted code share gray
    ''' RGB(150,150,150).
    ''' </summary>
    Private Function GetSoilTypeColor(ByVal soilType As Integer) As Color
        Select Case soilType
            Case 1 ' Clay
                Return Color.FromArgb(100, 150, 200)
            Case 0 ' Sand
                Return Color.FromArgb(200, 180, 100)
            Case 2 ' Muck
                Return Color.FromArgb(100, 100, 100)
            Case 3 ' Vugsy Rock
                Return Color.FromArgb(80, 80, 80)
            Case 5 ' Rock
                Return Color.FromArgb(150, 150, 150)
            Case 4 ' Cohesionless Intermediate (ML)
                Return Color.FromArgb(100, 120, 80)
            Case Else
                Return Color.FromArgb(150, 150, 150)
        End Select
    End Function

    ''' <summary>
    ''' Most fields are set only when they are currently zero, so values that are already present
    ''' survive. PYmodel, ModulusExponent, kReese and the drained flags are overwritten in the
    ''' branches that set them. UnitSystem 1 selects the first value in each If, and any other
    ''' system selects the second. Code 4 and unlisted codes skip the Select and receive only the
    ''' common defaults below.
    ''' </summary>
    Private Sub SetDefaultSoilProperties(ByRef soil As EarthPressure.SoilLayer2, ByRef Project As CountryLookup.ProjectModel)
        Dim defaultLength = soil.ElasticModulus
        Dim defaultAngle = 0.0
        Select Case soil.SoilType
            Case 1 ' Clay
                If soil.FrictionAngle = 0.0 Then soil.FrictionAngle = 36.0
                ' Cohesion becomes 3 only when UnitWeightTotal * 16 exceeds 1000. With 0.12 the
                ' product is 1.92, so Cohesion is 0. Likewise 0.12 * 250 = 30, so
                ' UndrainedShearStrength becomes 75.
                If soil.Cohesion = 0.0 Then soil.Cohesion = If(soil.UnitWeightTotal * 16 > 1000.0, 3, 0)
                If soil.UndrainedShearStrength = 0.0 Then soil.UndrainedShearStrength = If(soil.UnitWeightTotal * 250 > 1000.0, 45, 75)
                If soil.ElasticModulus = 0.0 Then soil.ElasticModulus = If(Project.GeneralInfo.UnitSystem = 1, 600.0, 6000.0)
                soil.PYmodel = 17
                soil.IsUndrained = True
                soil.e50 = 0.02
                soil.ModulusExponent = 250.0
            Case 0 ' sand
                If soil.FrictionAngle = 0.0 Then soil.FrictionAngle = 34.0
                If soil.Cohesion = 0.0 Then soil.Cohesion = 0.0
                If soil.ElasticModulus = 0.0 Then soil.ElasticModulus = If(Project.GeneralInfo.UnitSystem = 1, 60.0, 6000.0)
                soil.PYmodel = 1
                soil.IsDrained = True
                soil.ModulusExponent = 0.5
                soil.kReese = 136
            Case 2 ' Muck
                If soil.FrictionAngle = 0.0 Then soil.FrictionAngle = 30.0
                soil.Cohesion = 0
                If soil.ElasticModulus = 0.0 Then soil.ElasticModulus = If(Project.GeneralInfo.UnitSystem = 1, 600.0, 6000.0)
                soil.PYmodel = 3
                soil.ModulusExponent = 2.0
                soil.kReese = 1049
            Case 3 ' Vugsy Rock
                If soil.FrictionAngle = 0.0 Then soil.FrictionAngle = 22.0
                If soil.Cohesion = 0.0 Then soil.Cohesion = 0.0
                If soil.ElasticModulus = 0.0 Then soil.ElasticModulus = If(Project.GeneralInfo.UnitSystem = 1, 800.0, 6000.0)
                soil.PYmodel = 1
                soil.IsDrained = True
                soil.ModulusExponent = 0.5
                soil.kReese = 2768

            Case 5 ' Rock (weak)
                If soil.FrictionAngle = 0.0 Then soil.FrictionAngle = 40.0
                If soil.Cohesion = 0.0 Then soil.Cohesion = If(Project.GeneralInfo.UnitSystem = 1, 10.0, 1500.0)
                If soil.ElasticModulus = 0.0 Then soil.ElasticModulus = If(Project.GeneralInfo.UnitSystem = 1, 1500.0, 6000.0)
                soil.PYmodel = 5
                ' Runs after the cohesion default, so with UnitSystem 1 and no cohesion, RockQu
                ' becomes 10 * 2 = 20.
                If soil.RockQu = 0.0 Then soil.RockQu = soil.Cohesion * 2.0
        End Select
        ' The lines after the Select apply to every soil type. Poisson ratio and Pref are filled
        ' only when zero, while the Ko, OCR, ratio and hammer fields are always overwritten.
        If soil.PoissonRatio = 0.0 Then soil.PoissonRatio = 0.2

        If soil.Pref = 0.0 Then soil.Pref = If(Project.GeneralInfo.UnitSystem = 1, 1500.0, 45.0)
        ' For example, phi 34 degrees gives 1 - 0.559 = 0.441.
        soil.KoNormallyConsolidated = 1.0 - Math.Sin(soil.FrictionAngle * Math.PI / 180.0)
        soil.NormalisedOcr = 250.0
        soil.OCR = 1.0
        soil.EurRatio = 3.7
        soil.nHammer = 0.9
    End Sub

    ''' <summary>
    ''' IsDrained is set and kReese is reset to 30 for every soil before the type branch, replacing
    ''' any value set by SetDefaultSoilProperties. Types 3 and 4 share one branch, and codes outside
    ''' 0 to 5 keep only these first three settings plus the shear stiffness.
    ''' </summary>
    Private Sub SetAnalysisParameters(ByRef soil As EarthPressure.SoilLayer2)
        ' Analysis parameters
        soil.IsDrained = True
        soil.kReese = 30.0
        If soil.e50 <= 0.0 Then soil.e50 = 0.02
        Select Case soil.SoilType
            Case 1 ' Clay
                soil.Model = 1
                soil.SpringType = 2
                soil.FemModelIndex = 0
                soil.IsUndrained = True
                soil.PoissonRatio = 0.045
            Case 3, 4
                If soil.kReese <= 0.0 Then soil.kReese = 10.0
                soil.Model = 1
                soil.SpringType = 0
                soil.IsDrained = True
                soil.PoissonRatio = 0.2
            Case 0 ' Sand
                soil.Model = 1
                soil.SpringType = 0
                soil.IsDrained = True
                If soil.kReese <= 0.0 Then soil.kReese = 30.0
                soil.PoissonRatio = 0.045
            Case 2 ' Muck
                soil.Model = 1
                soil.SpringType = 1
                If soil.kReese <= 0.0 Then soil.kReese = 30 ' Use nominal value
                soil.PoissonRatio = 0.045
            Case 5 ' Rock
                soil.Model = 0
                soil.SpringType = 0
                If soil.kReese <= 0.0 Then soil.kReese = 187.5
                soil.PoissonRatio = 8.8
        End Select

        ' Set default modulus of subgrade reaction values (pci)
        soil.ShearStiffnessX = If(soil.SoilType = 1, 973.0, 1052.0)
        soil.ShearStiffnessZ = soil.ShearStiffnessX * 0.2
    End Sub

    ''' <summary>
    ''' Create Default Boring if imported one does not have a valid Boring
    ''' </summary>
    ''' <param name="Project"></param>
    Private Sub CreateDefaultBoring(ByRef Project As CountryLookup.ProjectModel, ByVal groundLevel As Double)
        ' The boring's surface is set to groundLevel at the origin.
        Dim defaultBoring As New BoringHelpers.Boring(False, False) With {
            .Name = "P0",
            .X = 0.0,
            .Y = 0.0,
            .Z = groundLevel
        }
        ' True only when Sleeves holds exactly one entry. In that case a layer 85 below
        ' groundLevel is appended.
        If Project.Sleeves.Count <= 1 AndAlso Project.Sleeves.Count > 0 Then
            defaultBoring.Layers.Add(New BoringHelpers.SoilLayer With {
                .EL = groundLevel - 85.0,
                .SoilTypeIndex = 1,
                .OCR = 1.0,
                .Ko = 0.5
            })
        End If
        ' The writes below all target the layer at index 1, setting its top to groundLevel with
        ' type 1, OCR 1 and Ko 0.5.
        defaultBoring.Layers(1).SoilTypeIndex = 1
        defaultBoring.Layers(1).EL = groundLevel
        defaultBoring.Layers(1).SoilTypeIndex = 1
        defaultBoring.Layers(1).OCR = 1.0
        defaultBoring.Layers(1).Ko = 0.5
        Project.Borings.Add(defaultBoring)
    End Sub
    ''' <summary>
    ''' Clean Up Boring Names with some criteria
    ''' </summary>
    ''' <param name="Project"></param>
    Private Sub CleanUpBoringNames(ByRef Project As CountryLookup.ProjectModel)
        ' Nothing is done for a missing project, missing borings or an empty boring list.
        If Project Is Nothing OrElse Project.Borings Is Nothing OrElse Project.Borings.Count = 0 Then Return

        Try
            ' Names are compared ignoring case, so "B1" and "b1" count as duplicates.
            Dim existingNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' First pass: collect all valid, non-empty names
            Dim renameCount = 0
            For i = 1 To Project.Borings.Count - 1
                Dim borName As String = Project.Borings(i).Name
                If Not String.IsNullOrEmpty(borName) AndAlso Not existingNames.Contains(borName) Then
                    existingNames.Add(borName)
                End If
            Next
            ' Second pass: check for duplicates and empty names
            For i = 1 To Project.Borings.Count - 1
                Dim borName As String = Project.Borings(i).Name
                Dim needsRename = False

                ' Check if name is null or empty
                If String.IsNullOrEmpty(borName) Then
                    needsRename = True
                Else
                    ' Check for duplicates - count occurrences
                    Dim occurrenceCount = 0
                    ' With names "A" at indices 1 and 2, index 1 counts 2 and is renamed. Index 2
                    ' then counts only 1 and keeps "A", so the last duplicate keeps the name.
                    For j = 0 To Project.Borings.Count - 1
                        If String.Equals(Project.Borings(j).Name, borName, StringComparison.OrdinalIgnoreCase) Then
                            occurrenceCount += 1
                        End If
                    Next
                    ' If this name appears more than once, rename it
                    If occurrenceCount > 1 Then
                        needsRename = True
                    End If
                End If
                ' Rename if needed
                If needsRename Then
                    ' Tries Boring_1, Boring_2 and so on, skipping names already in the set. Each
                    ' new name is added to the set, so later renames in the same call take the
                    ' next free number.
                    Dim suffix = 1
                    Dim newName As String

                    ' Ensure the new name doesn't already exist
                    Do
                        newName = String.Format("Boring_{0}", suffix)
                        suffix += 1
                    Loop While existingNames.Contains(newName)

                    Project.Borings(i).Name = newName
                    existingNames.Add(newName)
                    renameCount += 1
                End If
            Next

            Dim Number_Renamed = renameCount
        Catch ex As Exception
            ' Failures are shown to the user in a warning dialog rather than written to the
            ' console.
            MessageBox.Show(String.Format("Error cleaning up boring names: {0}", ex.Message), "Cleanup Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Entries are checked from index 1, so Sleeves(0) is never adjusted. Only zero values are
    ''' replaced, and UnitWeightDry changes only together with UnitWeightTotal. The RockQu and RQD
    ''' defaults apply only to type 5.
    ''' </summary>
    Private Sub CleanUpSoils(ByRef Project As CountryLookup.ProjectModel)
        ' Validate and fix soil properties
        For i = 1 To Project.Sleeves.Count - 1
            Dim soil = Project.Sleeves(i)
            If soil.UnitWeightTotal = 0.0 Then
                soil.UnitWeightTotal = 0.12
                soil.UnitWeightDry = 0.091
            End If
            If soil.FrictionAngle = 0.0 Then soil.FrictionAngle = 36.0
            If soil.ElasticModulus = 0.0 Then soil.ElasticModulus = 1000.0
            If soil.Krm = 0.0 Then soil.Krm = 30.0
            If soil.kReese = 0.0 Then soil.kReese = 30
            If soil.SoilType = 5 Then ' Rock
                If soil.RockQu = 0.0 Then soil.RockQu = 10
                If soil.RQD = 0.0 Then soil.RQD = 40.0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clean Up Non-Helical Shaft Section Name
    ''' </summary>
    Private Sub CleanUpNonHelicalSectionNames()
        ' Works on the shared CountryLookup.NonHelicalSections list rather than a project. Unlike
        ' the boring cleanup, both passes start at index 0, so every entry can be renamed.
        If CountryLookup.NonHelicalSections Is Nothing OrElse CountryLookup.NonHelicalSections.Count = 0 Then Return

        Try
            Dim existingNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' First pass: collect all valid, non-empty names
            Dim renameCount = 0
            For i = 0 To CountryLookup.NonHelicalSections.Count - 1
                Dim secName As String = CountryLookup.NonHelicalSections(i).SectionName
                If Not String.IsNullOrEmpty(secName) AndAlso Not existingNames.Contains(secName) Then
                    existingNames.Add(secName)
                End If
            Next
            ' Second pass: check for duplicates and empty names
            For i = 0 To CountryLookup.NonHelicalSections.Count - 1
                Dim secName As String = CountryLookup.NonHelicalSections(i).SectionName
                Dim needsRename = False
                ' Check if name is null or empty
                If String.IsNullOrEmpty(secName) Then
                    needsRename = True
                Else
                    ' Check for duplicates - count occurrences
                    Dim occurrenceCount = 0
                    For j = 0 To CountryLookup.NonHelicalSections.Count - 1
                        If String.Equals(CountryLookup.NonHelicalSections(j).SectionName, secName, StringComparison.OrdinalIgnoreCase) Then
                            occurrenceCount += 1
                        End If
                    Next
                    ' If this name appears more than once, rename it
                    If occurrenceCount > 1 Then
                        needsRename = True
                    End If
                End If
                ' Rename if needed
                If needsRename Then
                    Dim suffix = 1
                    Dim newName As String

                    ' Ensure the new name doesn't already exist
                    Do
                        ' Uses the same free-number search as the boring cleanup, but with the
                        ' AuSec_ prefix.
                        newName = String.Format("AuSec_{0}", suffix)
                        suffix += 1
                    Loop While existingNames.Contains(newName)

                    CountryLookup.NonHelicalSections(i).SectionName = newName
                    existingNames.Add(newName)
                    renameCount += 1
                End If
            Next
            Dim Number_Renamed = renameCount
        Catch ex As Exception
            MessageBox.Show(String.Format("Clean up non-Helical Shaft Section Names`: {0}", ex.Message), "Cleanup Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Lighten up the Dark Colors of the Soils
    ''' </summary>
    ''' <param name="Project"></param>
    Private Sub LightenDarkSoilColors(ByRef Project As CountryLookup.ProjectModel)
        ' Nothing is done for a missing project, missing Sleeves or an empty Sleeves list.
        If Project Is Nothing OrElse Project.Sleeves Is Nothing OrElse Project.Sleeves.Count = 0 Then Return

        Try
            Dim coloredCount = 0
            ' The comparison is made against GetColorBrightness, which weighs byte channels by
            ' 299, 587 and 114 per 1000. RGB(0,0,0) gives 0 and is changed, while RGB(0,0,2) gives
            ' 0.228 and is not.
            Dim darkThreshold = 0.2 ' Minimum brightness value to consider a color as dark
            ' Passed as LightenColor's brightness argument.
            Dim lightenAmount = 200.0 ' Amount to lighten the color (adjust as needed)

            For i = 0 To Project.Sleeves.Count - 1
                Dim soil As EarthPressure.SoilLayer2 = Project.Sleeves(i)
                Dim originalColor As Color = soil.Color
                ' Calculate brightness using standard formula: (R * 299 + G * 587 + B * 114) / 1000
                Dim brightness = GetColorBrightness(originalColor)

                ' Check if color is dark
                If brightness < darkThreshold Then
                    ' Lighten the color
                    Dim newColor = LightenColor(originalColor, lightenAmount)

                    ' Update the soil color
                    soil.Color = newColor
                    ' Counts recolored soils; the count stays local to this method.
                    coloredCount += 1

                    ' Optional: Log the change for debugging
                    Console.WriteLine(String.Format("Lightened dark soil color from RGB({0},{1},{2})",
                            originalColor.R, originalColor.G, originalColor.B) &
                        String.Format(" to RGB({0},{1},{2})",
                        newColor.R, newColor.G, newColor.B))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(String.Format("Error lightening dark soil colors: {0}", ex.Message),
                  "Color Lightening Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Calculate color brightness using weighted formula for human perception
    ''' </summary>
    ''' <param name="color">Color to calculate brightness for</param>
    ''' <returns>Brightness value (0-255)</returns>
    Private Function GetColorBrightness(ByVal color As Color) As Double
        ' Use weighted formula that accounts for human eye sensitivity
        Return (299.0 * color.R + 587.0 * color.G + 114.0 * color.B) / 1000.0
    End Function

End Module
