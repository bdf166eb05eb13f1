' Builds the default bar and wire catalogue used for reinforcement choices, resets and merges
' concrete check results, creates the two default design-code entries, and fills combo boxes with
' bar names. SetUpAllDefaultRebars drives the catalogue build through one shared array, passed
' ByRef: the US step sizes it, and the metric, wire and Chinese steps each append after its
' current upper bound, so their order fixes every index. Each entry's Standard and IsTension
' fields are what the combo loaders later filter on. RebarFrom and RebarFromDiameter look entries
' up by name or by nearest diameter, and RebarToString turns one entry into delimited text.
Partial Friend Module SlabDesign
    Public MaterialCodes() As ConcreteCodeDefaults.ConcreteCode

    ''' <summary>
    ''' Sets all thirteen numeric fields to the same resource value, GetDouble(8), so a fresh result
    ''' starts from one common baseline before checks are merged into it.
    ''' </summary>
    Public Sub Reset_ConcreteCheckResults(ByRef results As ConcreteCheckResults)
        results.StressCheck = BinaryResources.GetDouble(8)
        results.StressCheckM = BinaryResources.GetDouble(8)
        results.StressCheckV = BinaryResources.GetDouble(8)
        results.Moment = BinaryResources.GetDouble(8)
        results.Shear = BinaryResources.GetDouble(8)
        results.Axial = BinaryResources.GetDouble(8)
        results.Pcap = BinaryResources.GetDouble(8)
        results.Eccentricity = BinaryResources.GetDouble(8)
        results.SlendernessRatio = BinaryResources.GetDouble(8)
        results.Deflection = BinaryResources.GetDouble(8)
        results.Stiffness = BinaryResources.GetDouble(8)
        results.Inertia = BinaryResources.GetDouble(8)
        results.Radius = BinaryResources.GetDouble(8)
    End Sub

    ''' <summary>
    ''' Merges a source result into the target by keeping the larger value of each of six fields;
    ''' for example target.Moment 3 and source.Moment 5 leave target.Moment at 5. Pcap,
    ''' Eccentricity, SlendernessRatio, Deflection, Stiffness, Inertia and Radius in the target are
    ''' left as they were.
    ''' </summary>
    Public Sub ConcreteCheck_PassMaxChecksToC1(ByRef target As ConcreteCheckResults, ByRef source As ConcreteCheckResults)
        target.StressCheck = Math.Max(target.StressCheck, source.StressCheck)
        target.StressCheckM = Math.Max(target.StressCheckM, source.StressCheckM)
        target.StressCheckV = Math.Max(target.StressCheckV, source.StressCheckV)
        target.Moment = Math.Max(target.Moment, source.Moment)
        target.Shear = Math.Max(target.Shear, source.Shear)
        target.Axial = Math.Max(target.Axial, source.Axial)
    End Sub

    ''' <summary>
    ''' Convenience overload that takes the unit system from the project info and forwards to the
    ''' integer overload.
    ''' </summary>
    Public Sub SetUpAllDefaultRebars(ByRef rebars As Rebar(), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel)
        SetUpAllDefaultRebars(rebars, info.UnitSystem, project)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole catalogue for one unit system; unitSystem is used as a 1-based index into
    ''' UnitConversions.MaterialTable, so it must be at least 1.
    ''' </summary>
    Public Sub SetUpAllDefaultRebars(ByRef rebars As Rebar(), ByRef unitSystem As Integer, ByRef project As CountryLookup.ProjectModel)
        ' Must run first: it resizes the array to the US size with ReDim Preserve, dropping any
        ' entries past that size, and the later steps append after whatever upper bound it leaves.
        SetUpUSrebars(rebars, unitSystem)
        SetUpMETRICrebars(rebars, unitSystem)
        ' Wires are appended after the metric bars and before the Chinese ones, so their positions
        ' depend on how many entries the metric step added.
        SetUpUsWires(rebars, unitSystem)
        SetUpChineseRebars(rebars, unitSystem)
        ' Strands are written into project.Strands rather than into the bar array.
        Dim strandSet As New StrandLibrary.Strand()
        strandSet.SetDefaultStrands(project.Strands, unitSystem)
        ' Unit defaults for the project are applied last, after the bar catalogue and the strands
        ' are set up.
        RebarUnits.UnitEntry.SetDefault(unitSystem, project)
    End Sub

    ''' <summary>
    ''' Defines the US bar set in the base units of MaterialTable(0), then converts every entry in
    ''' the array to the requested unit system.
    ''' </summary>
    Public Sub SetUpUSrebars(ByRef rebars As Rebar(), ByRef unitSystem As Integer)
        ' ReDim Preserve fixes the length at GetInt(26) entries; existing entries at lower indices
        ' are kept and later ones are discarded.
        ReDim Preserve rebars(BinaryResources.GetInt(26) - 1)
        ' Indices other than 0 and 1 come from integer resources, so the slot each name, area and
        ' diameter lands in depends on those values; the three blocks must use matching indices
        ' for one bar's data to line up.
        rebars(0).Name = TextDecoder.Decode("", 60429)
        rebars(1).Name = TextDecoder.Decode("", 62294)
        rebars(BinaryResources.GetInt(3)).Name = TextDecoder.Decode("", 62462)
        rebars(BinaryResources.GetInt(2)).Name = TextDecoder.Decode("", 58719)
        rebars(BinaryResources.GetInt(15)).Name = TextDecoder.Decode("", 60625)
        rebars(BinaryResources.GetInt(16)).Name = TextDecoder.Decode("", 60978)
        rebars(BinaryResources.GetInt(17)).Name = TextDecoder.Decode("", 59886)
        rebars(BinaryResources.GetInt(18)).Name = TextDecoder.Decode("", 58132)
        rebars(BinaryResources.GetInt(19)).Name = TextDecoder.Decode("", 60478)
        rebars(BinaryResources.GetInt(20)).Name = TextDecoder.Decode("", 61998)
        rebars(BinaryResources.GetInt(21)).Name = TextDecoder.Decode("", 62788)
        rebars(BinaryResources.GetInt(22)).Name = TextDecoder.Decode("", 63365)
        rebars(BinaryResources.GetInt(23)).Name = TextDecoder.Decode("", 59830)
        rebars(BinaryResources.GetInt(24)).Name = TextDecoder.Decode("", 62249)
        rebars(BinaryResources.GetInt(25)).Name = TextDecoder.Decode("", 58729)
        ' Areas and diameters are stored here in the MaterialTable(0) units and are converted by
        ' the loop below.
        rebars(0).SteelArea = BinaryResources.GetDouble(970)
        rebars(1).SteelArea = BinaryResources.GetDouble(82)
        rebars(BinaryResources.GetInt(3)).SteelArea = BinaryResources.GetDouble(146)
        rebars(BinaryResources.GetInt(2)).SteelArea = BinaryResources.GetDouble(26)
        rebars(BinaryResources.GetInt(15)).SteelArea = BinaryResources.GetDouble(111)
        rebars(BinaryResources.GetInt(16)).SteelArea = BinaryResources.GetDouble(943)
        rebars(BinaryResources.GetInt(17)).SteelArea = BinaryResources.GetDouble(9)
        rebars(BinaryResources.GetInt(18)).SteelArea = BinaryResources.GetDouble(2976)
        rebars(BinaryResources.GetInt(19)).SteelArea = BinaryResources.GetDouble(1008)
        rebars(BinaryResources.GetInt(20)).SteelArea = BinaryResources.GetDouble(138)
        rebars(BinaryResources.GetInt(21)).SteelArea = BinaryResources.GetDouble(15)
        rebars(BinaryResources.GetInt(22)).SteelArea = BinaryResources.GetDouble(4047)
        rebars(BinaryResources.GetInt(23)).SteelArea = BinaryResources.GetDouble(4048)
        rebars(BinaryResources.GetInt(24)).SteelArea = BinaryResources.GetDouble(4049)
        rebars(BinaryResources.GetInt(25)).SteelArea = BinaryResources.GetDouble(632)
        rebars(0).Diameter = BinaryResources.GetDouble(491)
        rebars(1).Diameter = BinaryResources.GetDouble(17)
        rebars(BinaryResources.GetInt(3)).Diameter = BinaryResources.GetDouble(707)
        rebars(BinaryResources.GetInt(2)).Diameter = BinaryResources.GetDouble(234)
        rebars(BinaryResources.GetInt(15)).Diameter = BinaryResources.GetDouble(442)
        rebars(BinaryResources.GetInt(16)).Diameter = BinaryResources.GetDouble(9)
        rebars(BinaryResources.GetInt(17)).Diameter = BinaryResources.GetDouble(4050)
        rebars(BinaryResources.GetInt(18)).Diameter = BinaryResources.GetDouble(2976)
        rebars(BinaryResources.GetInt(19)).Diameter = BinaryResources.GetDouble(4051)
        rebars(BinaryResources.GetInt(20)).Diameter = BinaryResources.GetDouble(4052)
        rebars(BinaryResources.GetInt(21)).Diameter = BinaryResources.GetDouble(4053)
        rebars(BinaryResources.GetInt(22)).Diameter = BinaryResources.GetDouble(101)
        rebars(BinaryResources.GetInt(23)).Diameter = BinaryResources.GetDouble(43)
        rebars(BinaryResources.GetInt(24)).Diameter = BinaryResources.GetDouble(315)
        rebars(BinaryResources.GetInt(25)).Diameter = BinaryResources.GetDouble(15)
        Dim i As Integer
        ' The loop spans the whole array, so every entry, and not only the ones written above, is
        ' converted and marked Standard 1 and not tension.
        For i = 0 To rebars.GetUpperBound(0)
            ' The ratio is MaterialTable(0).Dx over the target system's Dx; with unitSystem 1 it
            ' is exactly 1 and values stay unchanged, and if the target Dx were twice the base Dx
            ' every diameter would halve.
            rebars(i).Diameter *= (UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx)
            ' Area is scaled by the same length ratio raised to the resource power GetDouble(11),
            ' so it moves consistently with the diameter.
            rebars(i).SteelArea *= (UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx) ^ BinaryResources.GetDouble(11)
            rebars(i).Standard = 1
            rebars(i).IsTension = False
        Next
    End Sub

    ''' <summary>
    ''' Appends metric bars after the current upper bound, deriving each size arithmetically from
    ''' its loop index rather than from a fixed list.
    ''' </summary>
    Public Sub SetUpMETRICrebars(ByRef rebars As Rebar(), unitSystem As Integer)
        Dim i, index, extraCount As Integer
        Dim sizeMm As Double
        ' Rounding digits for area and diameter default to GetInt(2) and are switched to
        ' GetInt(17) only when unitSystem equals GetInt(17).
        Dim areaDigits As Integer = BinaryResources.GetInt(2)
        Dim diameterDigits As Integer = BinaryResources.GetInt(2)
        If unitSystem = BinaryResources.GetInt(17) Then
            areaDigits = BinaryResources.GetInt(17)
            diameterDigits = BinaryResources.GetInt(17)
        End If
        ' The array grows by a fixed GetInt(66) slots; both loops and the single extra bar must
        ' fit inside that growth.
        extraCount = BinaryResources.GetInt(66)
        Dim upper As Integer = rebars.GetUpperBound(0)
        ReDim Preserve rebars(upper + extraCount)
        ' First run of sizes: index = upper + i + 1 places them right after the existing entries.
        For i = 0 To BinaryResources.GetInt(20)
            index = upper + i + 1
            ' Size grows linearly with i: GetInt(17) at i = 0, then one GetInt(3) step per index.
            sizeMm = BinaryResources.GetInt(17) + i * BinaryResources.GetInt(3)
            ' The name is the ConfigTextTwo prefix followed by the size rounded to a whole number.
            rebars(index).Name = GeometryHelpers.ConfigTextTwo & CStr(Math.Round(sizeMm, 0))
            ' For unitSystem 1 the size is divided by GetDouble(744) alone; otherwise it is
            ' divided by GetDouble(85) and then scaled from MaterialTable(1) units, not
            ' MaterialTable(0) as in the US and wire setup.
            If unitSystem = 1 Then
                rebars(index).Diameter = sizeMm / BinaryResources.GetDouble(744)
            Else
                rebars(index).Diameter = sizeMm / BinaryResources.GetDouble(85)
                rebars(index).Diameter *= (UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx)
            End If
            ' Area is computed from the unrounded diameter, before the next line rounds it, so
            ' rounding the diameter does not feed into the area.
            rebars(index).SteelArea = Math.Round(rebars(index).Diameter ^ BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15), areaDigits)
            rebars(index).Diameter = Math.Round(rebars(index).Diameter, diameterDigits)
            ' Metric entries take Standard GetInt(3), the same value the combo loaders clamp
            ' larger standards to.
            rebars(index).Standard = BinaryResources.GetInt(3)
            rebars(index).IsTension = False
        Next
        ' The single bar of size GetDouble(288) takes the slot right after the first loop's last
        ' index.
        index += 1
        sizeMm = BinaryResources.GetDouble(288)
        rebars(index).Name = GeometryHelpers.ConfigTextTwo & CStr(Math.Round(sizeMm, 0))
        If unitSystem = 1 Then
            rebars(index).Diameter = sizeMm / BinaryResources.GetDouble(744)
        Else
            rebars(index).Diameter = sizeMm / BinaryResources.GetDouble(85)
            rebars(index).Diameter *= (UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx)
        End If
        rebars(index).SteelArea = Math.Round(rebars(index).Diameter ^ BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15), areaDigits)
        ' This diameter is always rounded to GetInt(2) digits, ignoring the diameterDigits
        ' override used in both loops.
        rebars(index).Diameter = Math.Round(rebars(index).Diameter, BinaryResources.GetInt(2))
        rebars(index).Standard = BinaryResources.GetInt(3)
        ' Second run of sizes uses the same linear formula but starts from GetInt(21).
        For i = BinaryResources.GetInt(21) To BinaryResources.GetInt(28)
            ' The extra + 1 shifts this run one slot past the formula of the first loop, leaving
            ' room for the single bar placed between the loops.
            index = upper + i + 1 + 1
            sizeMm = BinaryResources.GetInt(17) + i * BinaryResources.GetInt(3)
            rebars(index).Name = GeometryHelpers.ConfigTextTwo & CStr(Math.Round(sizeMm, 0))
            If unitSystem = 1 Then
                rebars(index).Diameter = sizeMm / BinaryResources.GetDouble(744)
            Else
                rebars(index).Diameter = sizeMm / BinaryResources.GetDouble(85)
                rebars(index).Diameter *= (UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx)
            End If
            rebars(index).SteelArea = Math.Round(rebars(index).Diameter ^ BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15), areaDigits)
            rebars(index).Diameter = Math.Round(rebars(index).Diameter, diameterDigits)
            rebars(index).Standard = BinaryResources.GetInt(3)
        Next
    End Sub

    ''' <summary>
    ''' Appends the wire set after the current entries; unlike the other setup steps it also accepts
    ''' an array that is Nothing.
    ''' </summary>
    Public Sub SetUpUsWires(ByRef rebars As Rebar(), ByRef unitSystem As Integer)
        Dim i As Integer
        ' An upper bound of -1 for a Nothing array makes the first wire land at index 0.
        Dim upper As Integer = -1
        If rebars IsNot Nothing Then
            upper = rebars.GetUpperBound(0)
        End If
        ' Room is made for exactly GetInt(22) wires; the sequential writes below advance i by one
        ' per wire from upper + 1.
        ReDim Preserve rebars(upper + BinaryResources.GetInt(22))
        i = upper + 1
        ' Only names and diameters are set here, in MaterialTable(0) units; area, standard, unit
        ' conversion and the tension flag follow in the loop.
        rebars(i).Name = TextDecoder.Decode("", 63158)
        rebars(i).Diameter = BinaryResources.GetDouble(4054)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 59853)
        rebars(i).Diameter = BinaryResources.GetDouble(460)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 61562)
        rebars(i).Diameter = BinaryResources.GetDouble(4055)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 57988)
        rebars(i).Diameter = BinaryResources.GetDouble(4056)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 58242)
        rebars(i).Diameter = BinaryResources.GetDouble(4057)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 62847)
        rebars(i).Diameter = BinaryResources.GetDouble(4058)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 58299)
        rebars(i).Diameter = BinaryResources.GetDouble(4059)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 59070)
        rebars(i).Diameter = BinaryResources.GetDouble(4060)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 60965)
        rebars(i).Diameter = BinaryResources.GetDouble(4061)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 59225)
        rebars(i).Diameter = BinaryResources.GetDouble(4062)
        i += 1
        rebars(i).Name = TextDecoder.Decode("", 58861)
        rebars(i).Diameter = BinaryResources.GetDouble(4063)
        ' This loop covers only the newly appended slots, so earlier bars are not converted a
        ' second time.
        For i = upper + 1 To upper + BinaryResources.GetInt(22)
            ' Area is computed from the diameter before it is converted and rounded to GetInt(2)
            ' digits; it is then scaled separately by the length ratio raised to GetDouble(11), so
            ' computing and converting stay in step.
            rebars(i).SteelArea = Math.Round(BinaryResources.GetDouble(10) * rebars(i).Diameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15), BinaryResources.GetInt(2))
            rebars(i).Standard = 1
            ' Same conversion ratio as the US bars: unchanged for unitSystem 1.
            rebars(i).Diameter *= (UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx)
            rebars(i).SteelArea *= (UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(unitSystem - 1).Dx) ^ BinaryResources.GetDouble(11)
            ' Wires are the entries flagged as tension, so combo mode 1 lists them and mode -1
            ' leaves them out.
            rebars(i).IsTension = True
        Next
    End Sub

    ''' <summary>
    ''' Replaces UnitConversions.Sections with a new array of GetInt(3) entries and fills the
    ''' entries at indices 0 and 1.
    ''' </summary>
    Public Sub SetUpDesignCodes()
        ' The bound is GetInt(3) - 1, so the array holds GetInt(3) entries; only the first two are
        ' filled here.
        UnitConversions.Sections = New DesignCode(BinaryResources.GetInt(3) - 1) {}
        UnitConversions.Sections(0).Name = TextDecoder.Decode("", 61487)
        UnitConversions.Sections(0).Label = TextDecoder.Decode("", 58336)
        ' The two entries differ in their flags: the first is factored and not governing or slab,
        ' the second is governing and slab but not factored.
        UnitConversions.Sections(0).IsFactored = True
        UnitConversions.Sections(0).IsGoverning = False
        UnitConversions.Sections(0).IsSlab = False
        UnitConversions.Sections(0).BendingForce = BinaryResources.GetDouble(247)
        UnitConversions.Sections(0).ShearForce = BinaryResources.GetDouble(58)
        UnitConversions.Sections(0).AxialForce = BinaryResources.GetDouble(251)
        UnitConversions.Sections(0).TensionForce = BinaryResources.GetDouble(251)
        UnitConversions.Sections(1).Name = TextDecoder.Decode("", 59991)
        UnitConversions.Sections(1).Label = TextDecoder.Decode("", 61988)
        UnitConversions.Sections(1).IsFactored = False
        UnitConversions.Sections(1).IsGoverning = True
        UnitConversions.Sections(1).IsSlab = True
        UnitConversions.Sections(1).BendingForce = BinaryResources.GetDouble(111)
        UnitConversions.Sections(1).ShearForce = BinaryResources.GetDouble(22)
        UnitConversions.Sections(1).AxialForce = BinaryResources.GetDouble(111)
        UnitConversions.Sections(1).TensionForce = BinaryResources.GetDouble(111)
    End Sub

    ''' <summary>
    ''' Linear search that returns the first entry whose name matches; later duplicates are never
    ''' reached, and with no match the result stays Nothing.
    ''' </summary>
    Public Function RebarFrom(rebars As Rebar(), name As String) As Rebar
        ' Calling ToUpper on a Nothing name throws, so callers must pass a string.
        name = name.ToUpper()
        Dim result As Rebar = Nothing
        For i As Integer = 0 To rebars.GetUpperBound(0)
            ' CompareMethod.Text makes the comparison ignore case.
            If StrComp(name, rebars(i).Name, CompareMethod.Text) = 0 Then
                result = rebars(i)
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Picks the entry whose diameter is the smallest amount at or above the requested one, so it
    ''' rounds up to the next available size; with no qualifying entry the result stays Nothing.
    ''' </summary>
    Public Function RebarFromDiameter(rebars As Rebar(), diameter As Double) As Rebar
        Dim maxDifference As Double = BinaryResources.GetDouble(320)
        Dim result As Rebar = Nothing
        Dim i As Integer
        Dim bestIndex As Integer = -1
        ' The starting bound is GetDouble(320) minus the request, so any entry whose rounded
        ' difference reaches that bound is never chosen.
        Dim bestDifference As Double = maxDifference - diameter
        Dim difference As Double
        For i = 0 To rebars.GetUpperBound(0)
            ' Differences are rounded to GetInt(17) digits before being compared, so tiny
            ' floating-point offsets between stored and requested sizes do not decide the match.
            difference = Math.Round(rebars(i).Diameter - diameter, BinaryResources.GetInt(17))
            ' Only differences of at least GetDouble(8) count; because the test is strict
            ' less-than, the first of two equally close entries wins.
            If difference < bestDifference And difference >= BinaryResources.GetDouble(8) Then
                bestDifference = difference
                bestIndex = i
            End If
        Next
        ' A bestIndex of -1 means no entry qualified.
        If bestIndex >= 0 Then
            result = rebars(bestIndex)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Three-argument form for a WinForms ComboBox: always uses mode 0, listing every entry of the
    ''' given standard whether or not it is tension.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef combo As ComboBox, rebars As Rebar(), standard As Integer)
        UploadARebarCBXBase(combo, rebars, standard, 0)
    End Sub

    ''' <summary>
    ''' Modes: -1 lists non-tension entries, 0 lists all entries, 1 lists only tension entries; a
    ''' standard of 0 turns off the standard filter, and any other mode adds nothing. Items are
    ''' appended, so the combo is not cleared first.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef combo As ComboBox, rebars As Rebar(), standard As Integer, ByRef mode As Integer)
        Dim upper As Integer = rebars.GetUpperBound(0)
        Dim i As Integer
        Select Case mode
            ' Mode -1 hides tension entries such as the wires.
            Case -1
                For i = 0 To upper
                    ' The standard value is changed inside the loop, but the clamp gives the same
                    ' result on every pass, so all iterations compare against one value.
                    If standard = 0 Then
                        If Not rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    Else
                        ' Any standard above GetInt(3) is treated as GetInt(3), except the value
                        ' GetInt(16), which is matched as given.
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard And rebars(i).IsTension = False Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
            ' Mode 0 applies only the standard filter.
            Case 0
                For i = 0 To upper
                    If standard = 0 Then
                        combo.Items.Add(rebars(i).Name)
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
            ' In mode 1 the clamp to GetInt(3) applies with no GetInt(16) exception.
            Case 1
                For i = 0 To upper
                    If standard = 0 Then
                        If rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    Else
                        ' For example, with GetInt(16) passed in mode 1 it is clamped down like
                        ' any other larger standard, unlike in modes -1 and 0.
                        standard = Math.Min(standard, BinaryResources.GetInt(3))
                        If rebars(i).Standard = standard And rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Same filtering as the ComboBox overload; the three-argument form routes here.
    ''' </summary>
    Public Sub UploadARebarCBXBase(ByRef combo As ComboBox, rebars As Rebar(), standard As Integer, ByRef mode As Integer)
        Dim upper As Integer = rebars.GetUpperBound(0)
        Dim i As Integer
        Select Case mode
            Case -1
                For i = 0 To upper
                    If standard = 0 Then
                        If Not rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard And rebars(i).IsTension = False Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
            Case 0
                For i = 0 To upper
                    If standard = 0 Then
                        combo.Items.Add(rebars(i).Name)
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
            Case 1
                For i = 0 To upper
                    If standard = 0 Then
                        If rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    Else
                        standard = Math.Min(standard, BinaryResources.GetInt(3))
                        If rebars(i).Standard = standard And rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Same filtering rules as the WinForms version, for an Elegant.Ui.ComboBox.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef combo As Elegant.Ui.ComboBox, rebars As Rebar(), standard As Integer, ByRef mode As Integer)
        Dim upper As Integer = rebars.GetUpperBound(0)
        Dim i As Integer
        Select Case mode
            Case -1
                For i = 0 To upper
                    If standard = 0 Then
                        If Not rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard And rebars(i).IsTension = False Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
            Case 0
                For i = 0 To upper
                    If standard = 0 Then
                        combo.Items.Add(rebars(i).Name)
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
            Case 1
                For i = 0 To upper
                    If standard = 0 Then
                        If rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    Else
                        standard = Math.Min(standard, BinaryResources.GetInt(3))
                        If rebars(i).Standard = standard And rebars(i).IsTension Then
                            combo.Items.Add(rebars(i).Name)
                        End If
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Same filtering rules for any control object, adding items by late binding so any control
    ''' exposing the named property and method works.
    ''' </summary>
    Public Sub UploadARebarCBX(ByRef combo As Object, rebars As Rebar(), standard As Integer, ByRef mode As Integer)
        Dim upper As Integer = rebars.GetUpperBound(0)
        Dim i As Integer
        Select Case mode
            Case -1
                For i = 0 To upper
                    If standard = 0 Then
                        If Not rebars(i).IsTension Then
                            ' Reads a property from the control by name, then calls a method on
                            ' the returned object by name, passing the bar name as its single
                            ' argument.
                            CallByName(CallByName(combo, TextDecoder.Decode("", 62420), CallType.Get), TextDecoder.Decode("", 58643), CallType.Method, rebars(i).Name)
                        End If
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard And rebars(i).IsTension = False Then
                            CallByName(CallByName(combo, TextDecoder.Decode("", 62420), CallType.Get), TextDecoder.Decode("", 58643), CallType.Method, rebars(i).Name)
                        End If
                    End If
                Next
            Case 0
                For i = 0 To upper
                    If standard = 0 Then
                        CallByName(CallByName(combo, TextDecoder.Decode("", 62420), CallType.Get), TextDecoder.Decode("", 58643), CallType.Method, rebars(i).Name)
                    Else
                        If standard <> BinaryResources.GetInt(16) Then
                            standard = Math.Min(standard, BinaryResources.GetInt(3))
                        End If
                        If rebars(i).Standard = standard Then
                            CallByName(CallByName(combo, TextDecoder.Decode("", 62420), CallType.Get), TextDecoder.Decode("", 58643), CallType.Method, rebars(i).Name)
                        End If
                    End If
                Next
            Case 1
                For i = 0 To upper
                    If standard = 0 Then
                        If rebars(i).IsTension Then
                            CallByName(CallByName(combo, TextDecoder.Decode("", 62420), CallType.Get), TextDecoder.Decode("", 58643), CallType.Method, rebars(i).Name)
                        End If
                    Else
                        standard = Math.Min(standard, BinaryResources.GetInt(3))
                        If rebars(i).Standard = standard And rebars(i).IsTension Then
                            CallByName(CallByName(combo, TextDecoder.Decode("", 62420), CallType.Get), TextDecoder.Decode("", 58643), CallType.Method, rebars(i).Name)
                        End If
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Returns the name, standard, diameter and area joined by the separator, followed by a decoded
    ''' ending string.
    ''' </summary>
    Public Function RebarToString(ByRef rebar As Rebar, ByRef separator As String) As String
        ' Because rebar is passed ByRef, filling in a default for an empty name also changes the
        ' caller's entry, not just the returned text.
        If rebar.Name = "" Then
            rebar.Name = TextDecoder.Decode("", 58074)
        End If
        ' CStr formats the numbers using the current culture, so decimal separators in the text
        ' depend on regional settings.
        Return rebar.Name & separator & CStr(rebar.Standard) & separator & CStr(rebar.Diameter) & separator & CStr(rebar.SteelArea) & TextDecoder.Decode("", 57428)
    End Function
End Module
