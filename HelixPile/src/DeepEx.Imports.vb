Imports System.Text.RegularExpressions

Partial Module BoreholeImport
    Partial Public Class BoreholeRowExtractor
        ''' <summary>
        ''' Returns a new anchor and also writes name, type, top elevation and angle into helixBar;
        ''' soilLayers is only read, and only when the record has no Width.
        ''' </summary>
        Public Shared Function ImportHelicalSection(ByRef helixBasicData As BoreholeImport.PileRecord, ByRef helixBar As MOD_PileClass.Pile, ByRef soilLayers As BoringHelpers.Boring, ByRef DefaultSteelTypeID As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As MOD_Helical.Helical_Anchor
            Dim anchor As New MOD_Helical.Helical_Anchor
            helixBar.MyPile.Name = helixBasicData.Id
            helixBar.MyPile.GeneralType = BinaryResources.GetInt(0)
            Dim steelPipe = New SteelBeamXml.SteelBeamSection()
            steelPipe.Type = BinaryResources.GetInt(1)
            Dim SectionHeight As Double
            Dim SectionThickness As Double

            ' With no Width, the top elevation is taken from the boring layer at the resource
            ' index used here, so that layer must exist or this line throws.
            If helixBasicData.Width Is Nothing Then
                helixBar.MyPile.Z = soilLayers.Layers(BinaryResources.GetInt(0)).EL
            Else
                helixBar.MyPile.Z = helixBasicData.Width

            End If
            helixBar.MyPile.Angle = BinaryResources.GetDouble(198)
            steelPipe.Fy = CountryLookup.Steel(BinaryResources.GetInt(1)).Fb
            steelPipe.E = CountryLookup.Steel(BinaryResources.GetInt(1)).E
            steelPipe.Type = BinaryResources.GetInt(0)
            ' Dimension is scaled into the pipe outer diameter. Thickness starts at the same
            ' resource value that later checks compare against, so they can tell whether any
            ' source has supplied a thickness.
            SectionHeight = helixBasicData.Dimension * BinaryResources.GetDouble(88)
            SectionThickness = BinaryResources.GetDouble(8)
            ' When Stiffness is present it becomes the wall thickness, using the same scaling as
            ' the diameter.
            If Not (helixBasicData.Stiffness Is Nothing) Then SectionThickness = helixBasicData.Stiffness * BinaryResources.GetDouble(88)
            ' Perimeter is consulted only when no thickness has been set yet. Its scaled, rounded
            ' value is compared with a figure computed from the diameter alone. A match selects
            ' fixed thicknesses, switching to a different one above a diameter threshold; any
            ' mismatch asks StrutFunctions.GetPipeThickness instead.
            If SectionThickness = BinaryResources.GetDouble(8) And Not helixBasicData.Perimeter Is Nothing Then
                If Math.Round((helixBasicData.Perimeter * BinaryResources.GetDouble(236)).Value, BinaryResources.GetInt(2)) = Math.Round(SectionHeight ^ BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15), BinaryResources.GetInt(2)) Then
                    SectionThickness = BinaryResources.GetDouble(9)
                    If SectionHeight > BinaryResources.GetDouble(97) Then
                        SectionThickness = BinaryResources.GetDouble(1014)
                    End If
                Else
                    SectionThickness = StrutFunctions.GetPipeThickness(SectionHeight, steelPipe.A)
                End If
            End If
            ' If every source left the starting value, a fixed placeholder is used, so the section
            ' below is never built with that value.
            If SectionThickness = BinaryResources.GetDouble(8) Then
                SectionThickness = BinaryResources.GetDouble(50) 'temporary value for wall thickness until import of tube thickness
            End If
            ' The name encodes the rounded, rescaled diameter and thickness as D…xt…. The anchor
            ' reuses this name, so changing the format renames imported anchors.
            steelPipe.Name = "D" & Math.Round(SectionHeight * BinaryResources.GetDouble(88), BinaryResources.GetInt(0)) & "xt" & Math.Round(SectionThickness * BinaryResources.GetDouble(88), BinaryResources.GetInt(0))
            steelPipe.tP = SectionThickness
            steelPipe.T = SectionThickness
            ' This runs before the anchor reads D, A, Zxx, Sxx, J and rT from steelPipe below, so
            ' it has to stay ahead of those assignments.
            SteelBeamHelpers.CalculateSteelbeamPipe(steelPipe, SectionHeight, SectionThickness)

            Dim Diameter As Double = BinaryResources.GetDouble(5)
            Dim ZnarowaY As Double = BinaryResources.GetDouble(83)
            Dim helix As New MOD_Helical.Helical_Plate
            ' Weight carries the helix diameter as text. A failed Double.TryParse sets Diameter to
            ' zero rather than keeping the default.
            If Not (helixBasicData.Weight Is Nothing) Then
                Double.TryParse(helixBasicData.Weight, Diameter)
            End If
            ' Pitch is derived from the unscaled diameter, so it must be computed before the
            ' scaling on the next line.
            helix.S = Diameter * BinaryResources.GetDouble(43) 'We don't have pitch out of our model import
            Diameter = Diameter * BinaryResources.GetDouble(88)
            helix.Dh = Diameter
            helix.Th = ZnarowaY
            ' The effective area depends on the computed pipe diameter, which is why the section
            ' is calculated first.
            helix.AhelixEffective = helix.RecalculateArea(steelPipe.D, projectInfo, BinaryResources.GetDouble(3))
            helix.Qs = BinaryResources.GetDouble(871)
            helix.QsAll = BinaryResources.GetDouble(871)

            anchor.Name = steelPipe.Name
            anchor.Dp = steelPipe.D
            anchor.Tp = steelPipe.tP
            anchor.A = steelPipe.A
            anchor.Zxx = steelPipe.Zxx
            anchor.Sxx = steelPipe.Sxx
            anchor.SectionType = BinaryResources.GetInt(1)
            ' Fy is the table's Fb times a resource factor. Fu is stored as Fut minus Fb for the
            ' same steel entry, not as Fut itself.
            anchor.Fy = CountryLookup.Steel(BinaryResources.GetInt(1)).Fb * BinaryResources.GetDouble(83)
            anchor.Fu = CountryLookup.Steel(BinaryResources.GetInt(1)).Fut(BinaryResources.GetInt(1)) - CountryLookup.Steel(BinaryResources.GetInt(1)).Fb
            anchor.E = CountryLookup.Steel(BinaryResources.GetInt(1)).E
            anchor.J = steelPipe.J
            anchor.r = steelPipe.rT
            anchor.kT = BinaryResources.GetDouble(93)
            anchor.InitialOffset = BinaryResources.GetDouble(286)

            ' The plate count starts from a resource default. The Remarks checks run in sequence
            ' and a later match overrides an earlier one. For example, "UniV15x15a2" also contains
            ' "2", so the "2" count is set first and is then replaced by the count for that code.
            Dim NoOfHelixes As Integer = BinaryResources.GetInt(0)
            If Not helixBasicData.Remarks Is Nothing Then
                If helixBasicData.Remarks.Contains("3") Then NoOfHelixes = BinaryResources.GetInt(3)
                If helixBasicData.Remarks.Contains("2") Then NoOfHelixes = BinaryResources.GetInt(2)
                If helixBasicData.Remarks.Contains("UniV15x15a2") Then NoOfHelixes = BinaryResources.GetInt(15)
            End If
            ' The array is sized from the count and filled from a resource start index. Each slot
            ' gets a new Helical_Plate that the template helix fills through CopyTo.
            ReDim anchor.MyPlates(NoOfHelixes - BinaryResources.GetInt(0))
            For iHelix As Integer = BinaryResources.GetInt(1) To NoOfHelixes - BinaryResources.GetInt(0)
                anchor.MyPlates(iHelix) = New MOD_Helical.Helical_Plate
                helix.CopyTo(anchor.MyPlates(iHelix))
            Next
            ' Derived anchor properties and torsion parameters are recalculated only after every
            ' plate slot has been filled.
            anchor.RecalculateBasicProperties()
            anchor.RecalcTorsionParameters(CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
            anchor.UseDifferentPlates = CBool(BinaryResources.GetInt(0))
            Return anchor
        End Function
        ''' <summary>
        ''' Returns the digits directly before " MPa" as a whole number; for example, "C30 30 MPa"
        ''' gives 30. Because a decimal point is not a digit, "2.5 MPa" yields 5. No match, or any
        ''' exception such as a Nothing input, returns the same fallback value.
        ''' </summary>
        Public Function ExtractConcreteStrength(ByVal input As String) As Double?
            Try
                ' Regular expression pattern to match the number before "MPa"
                Dim pattern As String = "(\d+)(?= MPa)" ' Matches one or more digits before " MPa"

                ' Create a Regex object and find the match
                Dim match As Match = Regex.Match(input, pattern, CType(BinaryResources.GetInt(0), RegexOptions))

                ' Check if a match was found
                If match.Success Then
                    ' Extract the matched value and convert it to a double
                    Return Double.Parse(match.Groups(BinaryResources.GetInt(0)).Value)
                Else
                    Return BinaryResources.GetDouble(8)
                End If
            Catch ex As Exception
                Return BinaryResources.GetDouble(8)
            End Try
        End Function
        ''' <summary>
        ''' Lowercases the text and tests "koszul" before "wiertnicz", so text containing both gets
        ''' the first code. Nothing and unmatched text return the same code.
        ''' </summary>
        Public Function RecognizeDrillingFluid(ByRef input As String) As Integer
            If input Is Nothing Then Return BinaryResources.GetInt(1)
            Dim lowercase As String = input.ToLower()
            ' Check for keywords and return corresponding integer
            If lowercase.Contains("koszul") Then
                Return BinaryResources.GetInt(0)
            ElseIf lowercase.Contains("wiertnicz") Then
                Return BinaryResources.GetInt(3)
            Else
                Return BinaryResources.GetInt(1)
            End If
        End Function
        ''' <summary>
        ''' The header is reset before any copying, so earlier values do not survive. The location
        ''' checks are case-sensitive and run in a fixed order, and the last match sets Reference;
        ''' for example, a location containing both "PL" and "Canada" ends as "Canada".
        ''' </summary>
        Public Sub SetProjectInfoFromInfo(ByRef oInfo As BoreholeImport.ProjectData2, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ProjectInfoHelper.ResetProjectInfo(projectInfo, BinaryResources.GetInt(3))
            projectInfo.Name = oInfo.ProjectInfo.Name
            projectInfo.Author = oInfo.ProjectInfo.Year
            projectInfo.Remarks = oInfo.ProjectInfo.Location
            projectInfo.Reference = "PL"
            If Not projectInfo.Remarks Is Nothing AndAlso projectInfo.Remarks.ToLower.Contains("PL") Then projectInfo.Reference = "PL"
            If Not oInfo.ProjectInfo.Location Is Nothing Then
                Dim location As String = oInfo.ProjectInfo.Location
                If location.Contains("PL") Or location.Contains("Polska") Then
                    projectInfo.Reference = "PL"
                End If
                If location.Contains("Sweden") Then
                    projectInfo.Reference = "Sweden"
                End If
                If location.Contains("Jasionka") Then
                    projectInfo.Reference = "Jasionka"
                End If
                If location.Contains("Canada") Then
                    projectInfo.Reference = "Canada"
                End If
            End If
            projectInfo.Description = oInfo.ProjectInfo.Remarks
        End Sub
        ''' <summary>
        ''' Derives flange thickness from flange width, depth and area by solving a quadratic, where
        ''' halfb and DeltaSqr act as the linear term and the discriminant. A negative discriminant
        ''' throws. The root using minus the square root (tf2) is tried first, then tf1, and if
        ''' neither is positive the function throws.
        ''' </summary>
        Public Shared Function GetFlangeThickness(ByVal SteelBeam As SteelBeamXml.SteelBeamSection) As Double
            Dim SectionFlangeThickness As Double
            Dim SectionWidth As Double
            Dim sectionHeight As Double
            Dim CS_A As Double
            SectionWidth = SteelBeam.bf
            sectionHeight = SteelBeam.D
            CS_A = SteelBeam.A
            Dim halfb As Double = BinaryResources.GetDouble(11) * SectionWidth + sectionHeight
            Dim DeltaSqr As Double = (halfb) * (halfb) - BinaryResources.GetDouble(93) * CS_A
            If DeltaSqr < BinaryResources.GetDouble(8) Then Throw New Exception("Error in the steel section RIGHT definition - thickness of flange calculation.")

            Dim tf1 As Double = (halfb + Math.Sqrt(DeltaSqr)) / BinaryResources.GetDouble(15)
            Dim tf2 As Double = (halfb - Math.Sqrt(DeltaSqr)) / BinaryResources.GetDouble(15)
            If tf2 > BinaryResources.GetDouble(8) Then
                SectionFlangeThickness = tf2
            ElseIf tf1 > BinaryResources.GetDouble(8) Then
                SectionFlangeThickness = tf1
            Else
                Throw New Exception("Error in the steel section definition - thickness of flange calculation.")
            End If
            Return SectionFlangeThickness
        End Function
        ''' <summary>
        ''' Only the first sample whose Kind and Origin both parse as numbers is used, as x and y,
        ''' and the loop then exits. If no sample qualifies, mapRef is left untouched.
        ''' </summary>
        Public Sub ImportLocationSiteToMapRef(ByRef oInfo As BoreholeImport.ProjectData2, ByRef mapRef As MapDataHelpers.MapData, ByRef PIn As ProjectInfoHelper.ProjectInfo2)
            For Each point In oInfo.Samples
                If Not point Is Nothing AndAlso point.Kind <> "" _
                    And point.Origin <> "" Then
                    Dim x, y As Double
                    If Double.TryParse(point.Kind, x) And Double.TryParse(point.Origin, y) Then
                        ' Address, city and country come from the project header fields, not from
                        ' the sample itself.
                        mapRef.Address = PIn.Comments
                        mapRef.City = PIn.Remarks
                        mapRef.Country = PIn.Reference
                        Dim cordWGS = (New MOD_ImportDingo.OSGBToWGS84PreciseConverter).ConvertOSGBToWGS84(x, y)
                        mapRef.RefLatitude = cordWGS.Latitude
                        mapRef.RefLongitude = cordWGS.Longitude
                        Exit Sub
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Does nothing when StrengthPoints is Nothing. The first loop creates soils, and the
        ''' second builds one boring per Label, with each layer referring to a soil by its index in
        ''' Sleeves.
        ''' </summary>
        Public Sub ImportBoringsFromDingo(ByRef oInfo As BoreholeImport.ProjectData2, ByRef PileDesign As CountryLookup.ProjectModel)
            If Not oInfo.StrengthPoints Is Nothing Then
                Dim WODefault As Double = BinaryResources.GetDouble(43)
                ' Elevation text, when present, replaces the default WODefault passed to
                ' CreateSoilFromCode. A failed parse leaves zero.
                If Not oInfo.ProjectInfo.Elevation Is Nothing Then Double.TryParse(oInfo.ProjectInfo.Elevation, WODefault)
                EarthPressure.SoilLayer2.ResizeList(PileDesign.Sleeves, BinaryResources.GetInt(1))

                For Each layer In oInfo.StrengthPoints
                    If layer.Notes <> "" Then
                        ' A soil is created only when the Notes/Description pair is not already
                        ' found in Sleeves. Repeated pairs across many points therefore add a
                        ' single soil.
                        If EarthPressure.SoilLayer2.returnIndexFromName(PileDesign.Sleeves, layer.Notes, layer.Description) < BinaryResources.GetInt(1) Then
                            Dim newSoil = CreateSoilFromCode(oInfo, layer.Notes, layer, WODefault, layer.Description, layer.Label)
                            newSoil.Description = layer.Description
                            PileDesign.Sleeves.Add(newSoil)
                        End If
                    End If
                Next
                ' Borings is cleared and seeded with one default boring before the imported
                ' borings are appended after it.
                PileDesign.Borings.Clear()
                PileDesign.Borings.Add(New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1))))
                Dim soilBoring As BoringHelpers.Boring
                Dim groundlevel As Double
                Dim bns As IEnumerable(Of IGrouping(Of String, BoreholeImport.GeologyRecord))
                ' Each distinct Label becomes one boring. Ground level defaults to a resource
                ' value, and Contractor text, when not empty, is converted implicitly to a number.
                bns = oInfo.StrengthPoints.GroupBy(Function(o) o.Label)
                groundlevel = BinaryResources.GetDouble(8)
                If Not oInfo.ProjectInfo.Contractor = "" Then groundlevel = oInfo.ProjectInfo.Contractor
                Dim iBoring As Integer = -1
                For Each olayerGroup In bns
                    Dim BoringID As String = olayerGroup.Key

                    iBoring = iBoring + BinaryResources.GetInt(0)
                    ' A failure inside one boring is swallowed, so the remaining groups are still
                    ' imported. Blank or whitespace Labels produce no boring.
                    Try
                        'Create new boring
                        If Not String.IsNullOrWhiteSpace(BoringID) Then
                            soilBoring = New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                            soilBoring.Name = BoringID
                            soilBoring.Layers.RemoveAt(BinaryResources.GetInt(0))
                            soilBoring.X = BinaryResources.GetDouble(8)
                            soilBoring.Y = BinaryResources.GetDouble(8)
                            soilBoring.Z = groundlevel
                            Dim soilLayers As List(Of BoreholeImport.GeologyRecord)
                            ' Points are ordered by Stress, which serves as depth. Layer elevation
                            ' is ground level minus depth, so ground 100 with depth 3.5 gives
                            ' 96.5. A missing Stress uses a resource default, and points whose
                            ' soil is not found in Sleeves are dropped.
                            soilLayers = olayerGroup.OrderBy(Function(o) o.Stress).ToList

                            For Each oLayer In soilLayers
                                Dim iSoil As Integer
                                iSoil = EarthPressure.SoilLayer2.returnIndexFromName(PileDesign.Sleeves, oLayer.Notes, oLayer.Description)
                                If iSoil >= BinaryResources.GetInt(1) Then
                                    Dim layer = New BoringHelpers.SoilLayer()
                                    layer.EL = groundlevel - oLayer.Stress.GetValueOrDefault(BinaryResources.GetDouble(8))
                                    layer.SoilTypeIndex = iSoil
                                    ' OCR is raised to at least a resource minimum, and Ko is then
                                    ' computed from the soil and that OCR.
                                    layer.OCR = Math.Max(BinaryResources.GetDouble(9), PileDesign.Sleeves(iSoil).OCR)
                                    layer.Ko = EarthPressure.Ko_nOCR(PileDesign.Sleeves(iSoil), layer.OCR)
                                    soilBoring.Layers.Add(layer)
                                End If
                            Next
                            ' Only borings that received layers are added. When the layer at the
                            ' checked index has the resource elevation and Contractor is set,
                            ' every layer is shifted by Contractor as a number. A failed
                            ' conversion leaves the layers unshifted.
                            If soilBoring.Layers.Count > BinaryResources.GetInt(0) Then
                                soilBoring.Layers(BinaryResources.GetInt(1)).EL = soilBoring.Layers(BinaryResources.GetInt(0)).EL
                                If soilBoring.Layers(BinaryResources.GetInt(0)).EL = BinaryResources.GetDouble(8) AndAlso oInfo.ProjectInfo.Contractor <> "" Then
                                    Try
                                        Dim z As Double = CDbl(oInfo.ProjectInfo.Contractor)
                                        For Each layer In soilBoring.Layers
                                            layer.EL += z
                                        Next
                                    Catch ex As Exception
                                    End Try
                                End If
                                PileDesign.Borings.Add(soilBoring)
                            End If

                        End If
                    Catch ex As Exception
                        iBoring = iBoring
                    End Try
                Next
                If PileDesign.Borings.Count = BinaryResources.GetInt(0) Then
                    'create one boring
                    Dim firstLayer As New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                    firstLayer.Layers.Add(New BoringHelpers.SoilLayer() With {.EL = BinaryResources.GetDouble(8), .SoilTypeIndex = BinaryResources.GetInt(0), .Ko = BinaryResources.GetDouble(17), .OCR = BinaryResources.GetDouble(9)})
                End If
                'Try to estimate the best soil layers names
                SimplifyLongSoilNames(PileDesign.Sleeves)

            End If
        End Sub
    End Class
End Module
