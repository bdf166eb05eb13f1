Imports DeepEx

Partial Module SectionPropertyQueries
#Region "FHWA"

    ' Pile.PileInstallMethod codes as MOD_DesignSection names them (-1 Helical, 1 Drilled,
    ' 2 Driven, 3 Caisson, 5 CFA; 0 is none).
    Private Enum InstallMethodEnum
        ''' <summary>
        ''' These values are written straight into PileInstallMethod, so they must stay equal to the
        ''' codes listed above.
        ''' </summary>
        Undefined = 0
        Push_In = -1
        Drilled_Shaft = 1
        Driven = 2
        Drilled_Shaft_Sound_Socket = 3
        Cast_In_Place = 5
    End Enum
    ' Pile.PileTipPlugCondition: PileTipIsPlugged counts positive codes as plugged.
    Private Enum PileTipPlugConditionEnum
        ''' <summary>
        ''' Following the rule above, both Undefined and Open_Unsealed count as not plugged.
        ''' </summary>
        Undefined = 0
        Closed_Sealed = 1
        Open_Unsealed = -1
    End Enum
    ' LoadTestData.LoadTestType: the ASTM static tests are static load tests; the alternate
    ' method follows the four LoadTestData types.
    Private Enum LoadTestTypeEnum
        ''' <summary>
        ''' ASTM_D_1143 and ASTM_D_3689 share one value, so a stored LoadTestType cannot tell them
        ''' apart. ImportLoadTestsFromFHWA sets direction separately, from the Operator field.
        ''' </summary>
        ASTM_D_1143 = LoadTestModule.LoadTestData.LoadTypeStatic
        ASTM_D_3689 = LoadTestModule.LoadTestData.LoadTypeStatic
        Alternate_Method = 4
    End Enum

    ''' <summary>
    ''' Sets the pile's Z, X and Y in the project's length unit, each converted by
    ''' ConvertFHWAFieldToDeepFND with its default source unit. t is never assigned, so wherever it
    ''' is used it holds the Double default of 0.
    ''' </summary>
    Private Sub SetFHWAPilePositionFixed(ByRef a As MOD_PileClass.Pile, b As PileRecord, c As FhwaProject)
        Dim t As Double
        ' Z comes from the record's WallThickness when present, otherwise from the project's site
        ' elevation, otherwise 0. A conversion that returns Nothing leaves Z as it was.
        If b.WallThickness.HasValue Then
            Dim z = FieldConverter.ConvertFHWAFieldToDeepFND(b.WallThickness, , CountryLookup.GeneralInfo().LengthUnit)
            If z.HasValue Then
                a.MyPile.Z = z.Value
                Console.WriteLine($"Z position {b.WallThickness}ft {z.Value}m converted")
            End If
        ElseIf c.ProjectInfo.SiteElevation.HasValue Then
            Dim value = FieldConverter.ConvertFHWAFieldToDeepFND(c.ProjectInfo.SiteElevation, , CountryLookup.GeneralInfo().LengthUnit)
            If value.HasValue Then
                a.MyPile.Z = value.Value
            End If
        Else
            a.MyPile.Z = t
        End If

        ' Both coordinates must be present. Each is scaled by 314 before conversion, with
        ' longitude giving X and latitude giving Y.
        If b.Latitude.HasValue And b.Longitude.HasValue Then
            Dim x = FieldConverter.ConvertFHWAFieldToDeepFND(b.Longitude * 314, , CountryLookup.GeneralInfo().LengthUnit)
            Dim y = FieldConverter.ConvertFHWAFieldToDeepFND(b.Latitude * 314, , CountryLookup.GeneralInfo().LengthUnit)
            If x.HasValue Then
                a.MyPile.X = x.Value
            End If
            If y.HasValue Then
                a.MyPile.Y = y.Value
            End If
        Else
            ' Without coordinates, piles are lined up along X at 21 × PileNumber with Y = 0, so
            ' pile 3 sits at X = 63.
            a.MyPile.X = b.PileNumber * 21
            a.MyPile.Y = t
        End If

    End Sub

    ''' <summary>
    ''' Maps the record's Material code and PileType text onto the install-method and tip-plug
    ''' codes. Both are upper-cased, and ?. lets a Nothing value reach the Case Else branches.
    ''' </summary>
    Private Sub SetFHWAPileInstallationMethod(ByRef a As MOD_PileClass.Pile, b As PileRecord)
        ' Material codes are matched first. Codes not listed fall through to PileType, and then to
        ' a PileGroup of exactly Cast-in-Place, compared with case sensitivity.
        Select Case b.Material?.ToUpper()
            Case "DC"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case "DT"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case "ES"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Drilled_Shaft_Sound_Socket
            Case "LD"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Push_In
            Case "PB"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case "PD"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case Else
                Select Case b.PileType?.ToUpper()
                    Case "CFA"
                        a.MyPile.PileInstallMethod = InstallMethodEnum.Drilled_Shaft
                    Case "HELICAL"
                        a.MyPile.PileInstallMethod = InstallMethodEnum.Push_In
                    Case Else
                        If b.PileGroup = "Cast-in-Place" Then
                            a.MyPile.PileInstallMethod = InstallMethodEnum.Cast_In_Place
                        End If
                End Select
        End Select
        ' This mapping uses PileType text alone, and any type not listed gets Undefined.
        Select Case b.PileType?.ToUpper()
            Case "STEEL H-PILE"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case "WOOD"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case "CONC PRECAST"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Push_In
            Case "UNREINFORCED CONC DRIL. PIL SEC"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Cast_In_Place
            Case "CONC CAISSON"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Drilled_Shaft
            Case Else
                a.MyPile.PileInstallMethod = InstallMethodEnum.Undefined
        End Select
        ' Precast, helical and unreinforced drilled types get a closed tip, steel pipe gets an
        ' open one, and every other type is Undefined.
        Select Case b.PileType?.ToUpper()
            Case "CONC PRECAST", "HELICAL", "UNREINFORCED CONC DRIL. PIL SEC"
                a.MyPile.PileTipPlugCondition = PileTipPlugConditionEnum.Closed_Sealed
            Case "WOOD"
                a.MyPile.PileInstallMethod = InstallMethodEnum.Driven
            Case "STEEL PIPE"
                a.MyPile.PileTipPlugCondition = PileTipPlugConditionEnum.Open_Unsealed
            Case Else
                a.MyPile.PileTipPlugCondition = PileTipPlugConditionEnum.Undefined
        End Select
        a.MyPile.IsPermanent = True  ' will be updated in Section "CalculateTestingMetaData"

    End Sub
    ''' <summary>
    ''' Copies install date, inspector (into Contractor) and remarks only when each holds a value,
    ''' so empty inputs keep the pile's existing fields.
    ''' </summary>
    Private Sub SetFHWAConstructionDetails(ByRef a As MOD_PileClass.Pile, b As PileRecord)
        If b.InstallDate.HasValue Then
            a.MyPile.InstallationDate = CStr(b.InstallDate.Value)
        End If
        If Not String.IsNullOrEmpty(b.Inspector) Then
            a.MyPile.Contractor = b.Inspector
        End If
        If Not String.IsNullOrEmpty(b.Remarks) Then
            a.MyPile.Notes = b.Remarks
        End If
    End Sub
    ''' <summary>
    ''' Builds one LoadTestData per FHWA test. Name and pile ID come from the matching pile record,
    ''' type and direction from text codes, and the curve from the repository; the results are then
    ''' written to b.LoadTestRecords, split by IsCompressionTest. Each test has its own Try, so a
    ''' failing test is logged and skipped while the rest still import.
    ''' </summary>
    Private Sub ImportLoadTestsFromFHWA(a As FhwaProject, ByRef b As CountryLookup.ProjectModel, c As ProjectRepository)
        Dim arr As New List(Of LoadTestModule.LoadTestData)
        Dim t As Double
        For Each lt In a.Tests
            Try
                Dim lx As New LoadTestModule.LoadTestData
                ' A pile matches when its SectionCount equals the test's CycleCount and its
                ' PileNumber equals the TestNumber. Without a match, the name and ID are built
                ' from those two numbers.
                Dim pileRecord = a.Piles.FirstOrDefault(Function(v) v.SectionCount = lt.CycleCount AndAlso v.PileNumber = lt.TestNumber) 'jobno, pnp
                If pileRecord IsNot Nothing Then
                    lx.Name = $"{pileRecord.PileGroup} - {lt.TestType}"
                    lx.PileID = pileRecord.PileGroup
                Else
                    lx.Name = $"Load Test {lt.CycleCount} - Pile {lt.TestNumber}"
                    lx.PileID = lt.CycleCount.ToString
                End If
                ' Unknown or missing test types fall back to the alternate method.
                Select Case lt.TestType?.ToUpper()
                    Case "ALT", "ALTERNATE", "SPECIAL"
                        lx.LoadTestType = LoadTestTypeEnum.Alternate_Method
                    Case "ABS", "ASTM D-1143", "ASTM D1143"
                        lx.LoadTestType = LoadTestTypeEnum.ASTM_D_1143
                    Case "UPL", "ASTM D-3689", "ASTM D3689", "ASTM 3689"
                        lx.LoadTestType = LoadTestTypeEnum.ASTM_D_3689
                    Case Else
                        lx.LoadTestType = LoadTestTypeEnum.Alternate_Method
                End Select

                ' Operator H sets only IsCompressionTest, leaving SortOrder and IsTensionTest as
                ' constructed. Missing or unknown codes get the compression direction.
                Select Case lt.[Operator]?.ToUpper()
                    Case "C", "COMPRESSIVE", "COMPRESSION"
                        lx.SortOrder = LoadTestModule.LoadTestData.DirectionCompression
                        lx.IsTensionTest = False
                    Case "T", "TENSILE", "TENSION"
                        lx.SortOrder = LoadTestModule.LoadTestData.DirectionTension
                        lx.IsTensionTest = True
                    Case "H"
                        lx.IsCompressionTest = True
                    Case Else
                        lx.SortOrder = LoadTestModule.LoadTestData.DirectionCompression
                End Select

                ' Points are fetched by CycleCount, TestNumber and project number, passed in that
                ' order.
                Dim points = c.GetLoadTestDataPoints(lt.CycleCount, lt.TestNumber, a.ProjectInfo.ProjectNumber) ' jobno, pnp, project number

                If points.Count > 0 Then
                    lx.Curve = Nothing
                    ReDim lx.Curve.P(points.Count - 1)
                    ReDim lx.Curve.y(points.Count - 1)
                    For i = 0 To points.Count - 1
                        ' Loads and displacements are stored as magnitudes, so the source's sign
                        ' convention does not reach the curve.
                        lx.Curve.P(i) = Math.Abs(points(i).Load)
                        lx.Curve.y(i) = Math.Abs(points(i).Displacement)
                        Console.WriteLine($"{i} {lx.Curve.P(i)} kN {lx.Curve.y(i)} mm")
                    Next
                    ' Because t is 0, an origin point (0, 0) is prepended unless the first point
                    ' is already the origin; a first point of (10, 0) gives a curve starting (0,
                    ' 0), (10, 0).
                    If (lx.Curve.P(0) <> t Or lx.Curve.y(0) <> t) Then
                        GeometryHelpers.Array_InsertPoint(lx.Curve.P, t, 0)
                        GeometryHelpers.Array_InsertPoint(lx.Curve.y, t, 0)
                    End If
                    Console.WriteLine($"{lx.Name} load test with {lx.Curve.P.Length} points imported")
                Else
                    Console.WriteLine($"{lx.Name} has no data points")
                End If

                ' A test without points is still cleaned here and added to the list.
                lx.RemoveDuplicateConsecutivePoints()
                arr.Add(lx)
            Catch ext As Exception
                Console.WriteLine($"Error importing {lt.TestNumber}: {ext.Message}")
            End Try
        Next
        ' Tests are split on IsCompressionTest, which in this method only Operator H sets.
        Dim lf = arr.Where(Function(v) Not v.IsCompressionTest).ToList
        Dim hf = arr.Where(Function(v) v.IsCompressionTest).ToList
        If lf.Count > 0 Then
            ReDim b.LoadTestRecords(0 To lf.Count - 1)
            For i = 0 To lf.Count - 1
                b.LoadTestRecords(i) = lf(i)
                ' For this group, direction is recomputed from the displacement data, replacing
                ' the Operator-based SortOrder, and a tension result also sets IsTensionTest.
                b.LoadTestRecords(i).SortOrder = b.LoadTestRecords(i).GetLoadTypeFromDisplacementSum()
                If b.LoadTestRecords(i).SortOrder = LoadTestModule.LoadTestData.DirectionTension Then b.LoadTestRecords(i).IsTensionTest = True
            Next
            Console.WriteLine($"Load Tests: {lf.Count}")
        End If
        If hf.Count > 0 Then
            ' When H tests exist, LoadTestRecords is re-dimensioned without Preserve to the size
            ' of the H list and filled from index 0.
            ReDim b.LoadTestRecords(0 To hf.Count - 1)
            For i = 0 To hf.Count - 1
                b.LoadTestRecords(i) = hf(i)
                b.LoadTestRecords(i).IsCompressionTest = True
            Next
            Console.WriteLine($"Static Load Tests: {hf.Count}")
        End If
    End Sub
#End Region
End Module
