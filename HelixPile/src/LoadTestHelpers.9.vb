Partial Module LoadTestHelpers

    ''' <summary>
    ''' Z is the Material text parsed as a number plus the record length. An empty Material keeps
    ''' the resource default, but a failed parse leaves baseDepth at 0, because Double.TryParse
    ''' writes 0 on failure. Example: Material "3.5" and Length 20 give Z 23.5, which
    ''' ConfigurePilotDesignSectionFixed later rounds and offsets.
    ''' </summary>
    Private Sub SetPILOTPilePosition(ByRef pile As MOD_PileClass.Pile, ByVal row As ImportContext)
        Try
            pile.MyPile.X = BinaryResources.GetDouble(8)
            pile.MyPile.Y = BinaryResources.GetDouble(8)

            ' Calculate depth
            Dim baseDepth As Double = BinaryResources.GetDouble(8)
            If Not String.IsNullOrEmpty(row.Material) Then Double.TryParse(row.Material, baseDepth)

            Dim offset As Double = row.Length

            Dim calculatedZ As Double = baseDepth + offset
            pile.MyPile.Z = calculatedZ

            Console.WriteLine($"  Position: Z = {calculatedZ:F2} m (Pile Z={pile.MyPile.Z:F2})")
        Catch ex As Exception
            Console.WriteLine($"  Warning: Error setting pile position: {ex.Message}")
            pile.MyPile.X = BinaryResources.GetDouble(8)
            pile.MyPile.Y = BinaryResources.GetDouble(8)
            pile.MyPile.Z = BinaryResources.GetDouble(8)
        End Try
    End Sub

    ''' <summary>
    ''' The install method keeps its default unless a branch matches, and only the first matching
    ''' branch of each chain applies. The Contains tests are case-sensitive ordinal comparisons
    ''' against the upper-cased type text. Open and unmatched types get the same tip value.
    ''' </summary>
    Private Sub SetPILOTPileInstallationMethod(ByRef pile As MOD_PileClass.Pile, ByVal row As ImportContext)
        Try
            Dim pileType As String = If(row.PileType, "").ToUpper()

            pile.MyPile.PileInstallMethod = BinaryResources.GetInt(3) ' Default

            If pileType.Contains("HP") OrElse pileType.Contains("HP 14x73") OrElse pileType.Contains("HP 18x204") OrElse pileType.Contains("HP 14") OrElse pileType.Contains("Steel_HP") OrElse pileType.Contains("RC_Square") OrElse pileType.Contains("Timber_Square") Then
                pile.MyPile.PileInstallMethod = BinaryResources.GetInt(3)
            ElseIf pileType.Contains("Pipe") OrElse pileType.Contains("Pipe_Φ150mm") OrElse pileType.Contains("Pipe_Φ165mm") Then
                pile.MyPile.PileInstallMethod = BinaryResources.GetInt(0)
            ElseIf pileType.Contains("Precast") OrElse pileType.Contains("Precast_35x35") Then
                pile.MyPile.PileInstallMethod = BinaryResources.GetInt(16)
            End If

            ' Tip condition logic
            If pileType.Contains("Closed") OrElse pileType.Contains("Closed_End") Then
                pile.MyPile.PileTipPlugCondition = BinaryResources.GetInt(1)
            ElseIf pileType.Contains("Open") OrElse pileType.Contains("Open_End") Then
                pile.MyPile.PileTipPlugCondition = BinaryResources.GetInt(0)
            Else
                pile.MyPile.PileTipPlugCondition = BinaryResources.GetInt(0)
            End If


        Catch ex As Exception
            Console.WriteLine($"  Warning: Error setting installation method: {ex.Message}")
            pile.MyPile.PileInstallMethod = BinaryResources.GetInt(3)
            pile.MyPile.PileTipPlugCondition = BinaryResources.GetInt(0)
        End Try
    End Sub


    ''' <summary>
    ''' Copies optional construction data onto the pile: the install date as text into MyPile.y, the
    ''' contractor, and a notes block. The notes hold one labelled line per non-empty field, plus
    ''' the capacity to four decimals when it exceeds the threshold. An exception only logs, so
    ''' fields already written stay set.
    ''' </summary>
    Private Sub SetPILOTConstructionDetails(ByRef pile As MOD_PileClass.Pile, ByVal row As ImportContext)
        Try
            ' --- Set Construction Year ---
            If row.InstallDate.HasValue Then
                pile.MyPile.y = CStr(row.InstallDate.Value)
            End If

            ' --- Set Contractor ---
            If Not String.IsNullOrEmpty(row.Contractor) Then
                pile.MyPile.Contractor = row.Contractor
            End If

            ' --- Set Notes ---
            Dim notesBuilder As New System.Text.StringBuilder()

            If Not String.IsNullOrEmpty(row.ClientName) Then
                notesBuilder.AppendLine($"Installer: {row.ClientName}")
            End If
            If Not String.IsNullOrEmpty(row.DrawingNumber) Then
                notesBuilder.AppendLine($"Driving Hammer: {row.DrawingNumber}")
            End If
            If Not String.IsNullOrEmpty(row.Engineer) Then
                notesBuilder.AppendLine($"Driving Method Notes: {row.Engineer}")
            End If
            If Not String.IsNullOrEmpty(row.Grade) Then
                notesBuilder.AppendLine($"Remarks: {row.Grade}")
            End If
            If row.Capacity > BinaryResources.GetDouble(8) Then
                notesBuilder.AppendLine($"Final Set: {row.Capacity:F4} inch/blow")
            End If

            ' Notes are assigned only when the builder is longer than the resource limit;
            ' otherwise the pile's Notes are left as they were.
            If notesBuilder.Length > BinaryResources.GetInt(1) Then ' Only add if there's actual text
                pile.MyPile.Notes = notesBuilder.ToString()
            End If

        Catch ex As Exception
            Console.WriteLine($"  Warning: Error setting construction details/notes: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a standard steel H-Pile section object.
    ''' </summary>
    Private Function CreateSteelHPileSection(ByVal row As ImportContext, ByVal steelMatIndex As Integer) As SectionModule.ConcreteSection
        ' Starts from the strength and modulus of a resource-indexed steel. A PileType containing
        ' HP has its "Steel_HP " prefix removed, a case-sensitive replace, and is looked up in the
        ' database, so "Steel_HP HP 18x204" looks up "HP 18x204". A failed lookup, or a type
        ' without HP, falls back to HP 14x73. The section holds one positioned beam and takes that
        ' beam's name.
        Try
            Dim steelSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Dim bMaterial As SteelBeamXml.SteelBeamSection = New SteelBeamXml.SteelBeamSection()
            bMaterial.Fy = CountryLookup.Steel(CInt(BinaryResources.GetInt(1))).BaseStrength
            bMaterial.E = CountryLookup.Steel(CInt(BinaryResources.GetInt(1))).ElasticModulus
            bMaterial.Type = BinaryResources.GetInt(1)

            If row.PileType IsNot Nothing AndAlso row.PileType.ToUpper().Contains("HP") Then
                Dim sectionName As String = row.PileType.Replace("Steel_HP ", "")

                If SteelBeamXml.GetSteelBeamFromDataBaseNew(sectionName, bMaterial, BinaryResources.GetInt(1) <> 0, steelMatIndex, BinaryResources.GetInt(0) <> 0) Then
                    bMaterial.Name = sectionName
                Else
                    bMaterial.Name = "HP 14x73"
                    SteelBeamXml.GetSteelBeamFromDataBaseNew("HP 14x73", bMaterial, BinaryResources.GetInt(1) <> 0, steelMatIndex, BinaryResources.GetInt(0) <> 0)
                End If

            Else
                bMaterial.Name = "HP 14x73"
                SteelBeamXml.GetSteelBeamFromDataBaseNew("HP 14x73", bMaterial, BinaryResources.GetInt(1) <> 0, steelMatIndex, BinaryResources.GetInt(0) <> 0)
            End If

            steelSection.SteelSecHasConc = BinaryResources.GetInt(1) <> 0

            Dim bPosSteel = New SectionModule.PositionedSteelBeam() With {.SteelSection = bMaterial}
            steelSection.SteelBeams = New List(Of SectionModule.PositionedSteelBeam) From {bPosSteel}

            steelSection.Type = BinaryResources.GetInt(20)
            steelSection.Name = bMaterial.Name

            Return steelSection

        Catch ex As Exception
            Console.WriteLine($"  Warning: Error creating steel H-pile section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a standard steel Pipe section object.
    ''' </summary>
    Private Function CreateSteelPipeSection(ByVal row As ImportContext, ByVal steelMatIndex As Integer) As SectionModule.ConcreteSection
        ' Builds a pipe from a default diameter and thickness. Section text can replace the
        ' diameter, and the last matching test wins, so text containing both "85F17" and "377"
        ' gets the diameter from the "377" test. Any non-null Section also replaces E and Fy with
        ' fixed values, discarding the capped modulus set above.
        Try
            Dim steelSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Dim bMaterial As New SteelBeamXml.SteelBeamSection()
            bMaterial.Fy = CountryLookup.Steel(CInt(BinaryResources.GetInt(1))).BaseStrength
            bMaterial.E = Math.Min(CountryLookup.Steel(CInt(BinaryResources.GetInt(1))).ElasticModulus, BinaryResources.GetDouble(1738))
            bMaterial.Type = BinaryResources.GetInt(0)

            Dim outerDiameterCm As Double = BinaryResources.GetDouble(95)
            Dim thicknessCm As Double = BinaryResources.GetDouble(17)
            Dim isFilled As Boolean = BinaryResources.GetInt(1) <> 0

            If row.Section IsNot Nothing Then
                If row.Section.Contains("85F17") Then
                    outerDiameterCm = BinaryResources.GetDouble(85)
                End If
                If row.Section.Contains("95F17") Then
                    outerDiameterCm = BinaryResources.GetDouble(95)
                End If
                If row.Section.Contains("487") Then
                    outerDiameterCm = BinaryResources.GetDouble(487)
                End If
                If row.Section.Contains("377") Then
                    outerDiameterCm = BinaryResources.GetDouble(377)
                End If

                bMaterial.E = BinaryResources.GetDouble(624)
                bMaterial.Fy = BinaryResources.GetDouble(651)
            End If

            ' Orientation is read as a thickness in inches and converted by
            ' StrutFunctions.GetPipeThickness. An unparseable value keeps the default thickness,
            ' and the guard below replaces a thickness at or below the threshold.
            If row.Orientation IsNot Nothing Then
                Dim csvThicknessInches As Double = BinaryResources.GetDouble(3)
                If Double.TryParse(row.Orientation, csvThicknessInches) Then
                    thicknessCm = StrutFunctions.GetPipeThickness(outerDiameterCm, csvThicknessInches)
                End If
            End If
            If thicknessCm <= BinaryResources.GetDouble(8) Then thicknessCm = BinaryResources.GetDouble(9)

            ' The name rounds the diameter to whole units and the thickness to one decimal, so
            ' 40.64 and 1.27 give Pipe_D41_t1.3.
            bMaterial.Name = $"Pipe_D{outerDiameterCm:F0}_t{thicknessCm:F1}"
            bMaterial.tP = thicknessCm

            SteelBeamHelpers.CalculateSteelbeamPipe(bMaterial, outerDiameterCm, thicknessCm)

            steelSection.SteelSecHasConc = isFilled

            Dim bPosSteel = New SectionModule.PositionedSteelBeam() With {.SteelSection = bMaterial}
            steelSection.SteelBeams = New List(Of SectionModule.PositionedSteelBeam) From {bPosSteel}

            steelSection.Type = BinaryResources.GetInt(20)
            ' In this branch, Height is the inner core size, the diameter minus a multiple of tP.
            ' SteelSecHasConc is then reassigned from another resource flag, so its final value
            ' follows that flag rather than isFilled.
            If isFilled Then
                ' If filled, the section is a composite of steel and concrete
                steelSection.Height = bMaterial.D - BinaryResources.GetDouble(11) * bMaterial.tP
                steelSection.SteelSecHasConc = BinaryResources.GetInt(0) <> 0
                steelSection.Type = BinaryResources.GetInt(20)
                steelSection.SteelSecHasConc = BinaryResources.GetInt(0) <> 0
            End If

            steelSection.Name = bMaterial.Name

            Return steelSection

        Catch ex As Exception
            Console.WriteLine($"  Warning: Error creating steel pipe section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a list of timber section objects based on the Section column in the CSV.
    ''' </summary>
    Private Function CreateTimberSections(ByVal row As ImportContext, ByVal timberMatIndex As Integer, ByRef E As CountryLookup.ProjectModel) As List(Of SectionModule.ConcreteSection)
        ' Picks a width from Section tokens, with later tokens overriding earlier ones, and
        ' compares it with a fixed base width. When combining is off, the branch test compares a
        ' resource value with 0. When it is on, widths that differ by more than the tolerance give
        ' two sections, the picked width and then the base width; otherwise one section is built.
        ' On an exception, one default-width section is built instead.
        Dim timberSections As New List(Of SectionModule.ConcreteSection)
        Try
            ' --- Parse size values from the single "Section" column ---
            Dim sectionInt As Double = BinaryResources.GetDouble(95)
            Dim sectionBase As Double = BinaryResources.GetDouble(864)
            Dim combinedSize As Integer = BinaryResources.GetInt(1)
            Dim isCombined As Boolean = BinaryResources.GetInt(1) <> 0

            If row.Section IsNot Nothing Then
                If row.Section.Contains("HP14x73") Then
                    sectionInt = BinaryResources.GetDouble(368)
                End If
                If row.Section.Contains("HP18x204") Then
                    sectionInt = BinaryResources.GetDouble(487)
                End If
                If row.Section.Contains("Pipe_Φ150mm") Then
                    sectionInt = BinaryResources.GetDouble(377)
                End If
                If row.Section.Contains("Pipe_Φ165mm") Then
                    sectionInt = BinaryResources.GetDouble(377)
                End If
            End If

            If If(combinedSize = 0 OrElse Not isCombined, BinaryResources.GetInt(1), If(Math.Abs(sectionBase - sectionInt) > BinaryResources.GetDouble(11), 1, 0)) = 0 Then
                ' --- Handle Single Section ---
                Dim timberSection = CreateSingleTimberSection(row, sectionInt, $"{sectionInt}", E)
                If timberSection IsNot Nothing Then
                    timberSections.Add(timberSection)
                End If
            Else
                ' --- Handle Multiple Sections ---
                Dim timberSection1 = CreateSingleTimberSection(row, sectionInt, $"{sectionInt}", E)
                If timberSection1 IsNot Nothing Then
                    timberSections.Add(timberSection1)
                End If

                Dim timberSectionBase = CreateSingleTimberSection(row, sectionBase, $"{sectionBase}", E)
                If timberSectionBase IsNot Nothing Then
                    timberSections.Add(timberSectionBase)
                End If
            End If

        Catch ex As Exception
            ' Fallback to a single section if parsing fails
            Dim timberSection = CreateSingleTimberSection(row, BinaryResources.GetDouble(95), $"{BinaryResources.GetInt(23)}", E)
            If timberSection IsNot Nothing Then
                timberSections.Add(timberSection)
            End If
        End Try
        Return timberSections
    End Function

    ''' <summary>
    ''' Creates a single timber section object.
    ''' </summary>
    Private Function CreateSingleTimberSection(ByVal row As ImportContext, ByVal width As Double, ByVal sectionName As String, ByRef E As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        ' Height is the given width, and the area is that width raised to a resource exponent
        ' times a resource ratio. ModifyTimberForTimber then rewrites the project material at
        ' TimberMatIndex. That index is the same resource value for every section built here, so
        ' each call overwrites one shared material entry.
        Try
            Dim timberSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            timberSection.Height = width
            timberSection.Type = BinaryResources.GetInt(21)
            timberSection.Name = sectionName
            timberSection.ConcMatIndex = BinaryResources.GetInt(1)

            timberSection.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
            timberSection.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
            timberSection.ShearSpacingVertical = BinaryResources.GetDouble(8)
            timberSection.ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(1))
            timberSection.Area = width ^ BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15)
            timberSection.TimberMatIndex = BinaryResources.GetInt(1)
            ModifyTimberForTimber(timberSection.TimberMatIndex, row, E)
            Console.WriteLine($"  Set Section: {timberSection.Name} (Width={width}")
            Return timberSection

        Catch ex As Exception
            Console.WriteLine($"  Warning: Error creating timber section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes fixed timber properties into E.StructuralMaterials(i). BaseStrength and ShearStrength
    ''' are each set twice: BaseStrength ends equal to CompressiveStrength, and ShearStrength ends
    ''' as a resource factor times it. Stresses is written only when the array exists, and on an
    ''' exception the properties written before it stay.
    ''' </summary>
    Private Sub ModifyTimberForTimber(ByVal i As Integer, ByVal row As ImportContext, ByRef E As CountryLookup.ProjectModel)
        Try

            E.StructuralMaterials(i).Name = "Timber with Specified Species/Grade"
            E.StructuralMaterials(i).CompressiveStrength = BinaryResources.GetDouble(43)
            E.StructuralMaterials(i).BaseStrength = BinaryResources.GetDouble(359)
            E.StructuralMaterials(i).ShearStrength = BinaryResources.GetDouble(5)
            E.StructuralMaterials(i).ElasticModulus = BinaryResources.GetDouble(1843)

            If E.StructuralMaterials(i).Stresses IsNot Nothing Then E.StructuralMaterials(i).Stresses(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(93)

            E.StructuralMaterials(i).SecondaryStrength = BinaryResources.GetDouble(88)
            E.StructuralMaterials(i).PoissonRatio = BinaryResources.GetDouble(103)
            E.StructuralMaterials(i).UnitWeight = BinaryResources.GetDouble(33)
            E.StructuralMaterials(i).UltimateStrain = BinaryResources.GetDouble(241)
            E.StructuralMaterials(i).BaseStrength = E.StructuralMaterials(i).CompressiveStrength
            E.StructuralMaterials(i).ShearStrength = BinaryResources.GetDouble(1) * E.StructuralMaterials(i).BaseStrength
            Console.WriteLine($"  Set generic timber material: Fc={E.StructuralMaterials(i).CompressiveStrength} kPa, E={E.StructuralMaterials(i).ElasticModulus} kPa, U={E.StructuralMaterials(i).UnitWeight} kN/m3")
        Catch ex As Exception
            Console.WriteLine($"  Warning: Error setting timber properties: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a square concrete section with equal height, flange width and web thickness, and
    ''' identical top and bottom reinforcement layers. Its material index comes from
    ''' SetPilotPolyconcreteMarerialFixed with b passed ByRef, so the caller's index can change. The
    ''' gross area and the layer areas are computed after the material is assigned.
    ''' </summary>
    Private Function CreateSquareConcreteSection(ByVal row As ImportContext, ByVal concMatIndex As Integer, ByRef b As Integer, ByRef E As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        Try
            Dim squareConcreteSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Dim symRebar1size As Double = BinaryResources.GetDouble(368)
            squareConcreteSection.Height = symRebar1size
            squareConcreteSection.Type = BinaryResources.GetInt(1)
            squareConcreteSection.FlangeWidth = symRebar1size
            squareConcreteSection.WebThickness = symRebar1size

            squareConcreteSection.Name = $"Concrete Square {symRebar1size}x{symRebar1size} cm"

            squareConcreteSection.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(15)
            squareConcreteSection.RStop(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(245)
            squareConcreteSection.RStop(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
            squareConcreteSection.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(15)
            squareConcreteSection.RSbot(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(245)
            squareConcreteSection.RSbot(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))

            squareConcreteSection.ShearSpacingVertical = BinaryResources.GetDouble(92)
            squareConcreteSection.ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(3))

            squareConcreteSection.ConcMatIndex = SetPilotPolyconcreteMarerialFixed(row, b, E)
            squareConcreteSection.Area = squareConcreteSection.ReturnGrossConcreteArea(BinaryResources.GetDouble(8))
            squareConcreteSection.SetReinforcementLayerAreas()
            Return squareConcreteSection

        Catch ex As Exception
            Console.WriteLine($"  Warning: Error creating square concrete section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of an existing concrete whose strength lies within the tolerance of the
    ''' target fc. It scans CountryLookup.Concrete up to the upper bound of E.Concrete. With no
    ''' match, h is advanced, and if it passes the end, E.Concrete grows by one entry seeded from
    ''' the previous entry through Copy_Material. The entry at h then gets fc-based properties, with
    ''' its modulus a coefficient times the square root of fc, and h is returned and left in the
    ''' caller's variable.
    ''' </summary>
    Private Function SetPilotPolyconcreteMarerialFixed(ByVal row As ImportContext, ByRef h As Integer, ByRef E As CountryLookup.ProjectModel) As Integer
        Try
            Dim fc As Double = BinaryResources.GetDouble(60)
            For i = BinaryResources.GetInt(1) To E.Concrete.GetUpperBound(BinaryResources.GetInt(1))
                If Math.Abs(CountryLookup.Concrete(i).CompressiveStrength - fc) < BinaryResources.GetDouble(9) Then Return i
            Next


            h += BinaryResources.GetInt(0)
            If h > E.Concrete.GetUpperBound(BinaryResources.GetInt(1)) Then
                Dim l = E.Concrete.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
                ReDim Preserve E.Concrete(l)
                MaterialRoutines.Copy_Material(CountryLookup.Concrete(l - BinaryResources.GetInt(0)), CountryLookup.Concrete(l))
                h = l
            End If
            E.Concrete(h).Name = $"Concrete with fc={fc} kPa"
            E.Concrete(h).CompressiveStrength = fc
            E.Concrete(h).ElasticModulus = BinaryResources.GetDouble(3365) * Math.Sqrt(fc)
            E.Concrete(h).SecondaryStrength = BinaryResources.GetDouble(85)
            E.Concrete(h).UnitWeight = BinaryResources.GetDouble(306)
            E.Concrete(h).PoissonRatio = BinaryResources.GetDouble(82)
            E.Concrete(h).UltimateStrain = BinaryResources.GetDouble(1841)
            Return h
        Catch ex As Exception
            Console.WriteLine($"  Warning: Error setting concrete material: {ex.Message}")
            ' On an exception, the current h is returned, raised to at least a resource minimum.
            Return Math.Max(h, BinaryResources.GetInt(1))
        End Try
    End Function

End Module
