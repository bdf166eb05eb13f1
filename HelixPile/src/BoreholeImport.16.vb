' Turns tables read from a spreadsheet into typed pile records, and holds constants for a
' coordinate conversion. Each Extract function takes one BoringTable and walks its rows in order.
' For each row it copies the cells it finds under decoded column keys onto a new record, parses
' numeric cells with SafeParseDouble or SafeParseInteger, and keeps the record only when its
' identifying field is non-empty. The functions share no state and can be called in any order;
' each returns a fresh list, which is empty when the table is Nothing or has no rows.
' CoordinateConverter pairs fixed ellipsoid, projection and datum-shift constants with three
' values that BinaryResources supplies when an instance is built.
Partial Module BoreholeImport
    ''' <summary>
    ''' This class is responsible for extracting pile, bored, driven, test tables from the excel file
    ''' </summary>
    Partial Public Class DingoExcelImporter
#Region "Piles extractor"

#Region "Helpers"
        ' Extraction methods for each table
        Private Function ExtractPiles(table As BoreholeImport.BoringTable) As List(Of BoreholeImport.PileRecord)
            ' The list is created before the guard, so every exit returns a usable, possibly empty
            ' list rather than Nothing, and callers can loop over the result without a null check.
            Dim piles As New List(Of BoreholeImport.PileRecord)

            ' OrElse short-circuits, so Rows is never read when table is Nothing.
            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Return piles
            End If

            ' Records come out in the same order as the rows. Rows that share an id are all kept,
            ' since nothing here merges duplicates.
            For Each row In table.Rows
                ' A fresh record is made for each row. Any column the row lacks leaves the
                ' matching property at its default.
                Dim pile As New BoreholeImport.PileRecord()

                ' Map columns to pile properties
                If row.ContainsKey(TextDecoder.Decode("id", 59175)) Then pile.Id = row(TextDecoder.Decode("id", 59175))
                ' Each field does two lookups with the same Decode arguments: one tests for the
                ' key and one reads it. A missing column is therefore skipped instead of raising
                ' an error from the indexer. Text cells are copied as they are, blank strings
                ' included.
                If row.ContainsKey(TextDecoder.Decode("HoleId", 63200)) Then pile.Name3 = row(TextDecoder.Decode("HoleId", 63200))
                If row.ContainsKey(TextDecoder.Decode("LineId", 62913)) Then pile.Category = row(TextDecoder.Decode("LineId", 62913))
                ' SafeParseDouble returns Nothing, not 0, for a blank or unreadable cell such as
                ' "n/a".
                If row.ContainsKey(TextDecoder.Decode("length", 57939)) Then pile.Length = SafeParseDouble(row(TextDecoder.Decode("length", 57939)))
                ' These lines alone decide which column goes to which property; for instance, the
                ' x, y and z cells land in Width, Height and Capacity.
                If row.ContainsKey(TextDecoder.Decode("x", 58603)) Then pile.Width = SafeParseDouble(row(TextDecoder.Decode("x", 58603)))
                If row.ContainsKey(TextDecoder.Decode("y", 60955)) Then pile.Height = SafeParseDouble(row(TextDecoder.Decode("y", 60955)))
                If row.ContainsKey(TextDecoder.Decode("z", 60216)) Then pile.Capacity = SafeParseDouble(row(TextDecoder.Decode("z", 60216)))
                If row.ContainsKey(TextDecoder.Decode("Method", 60021)) Then pile.Material = row(TextDecoder.Decode("Method", 60021))
                If row.ContainsKey(TextDecoder.Decode("TowerZ", 60583)) Then pile.Thickness = SafeParseDouble(row(TextDecoder.Decode("TowerZ", 60583)))
                If row.ContainsKey(TextDecoder.Decode("SurfaceZ", 59008)) Then pile.Perimeter = SafeParseDouble(row(TextDecoder.Decode("SurfaceZ", 59008)))
                If row.ContainsKey(TextDecoder.Decode("BaseArea", 61679)) Then pile.BaseArea = SafeParseDouble(row(TextDecoder.Decode("BaseArea", 61679)))
                If row.ContainsKey(TextDecoder.Decode("Shape", 62152)) Then pile.Shape = row(TextDecoder.Decode("Shape", 62152))
                If row.ContainsKey(TextDecoder.Decode("Dimension", 58317)) Then pile.Dimension = SafeParseDouble(row(TextDecoder.Decode("Dimension", 58317)))
                If row.ContainsKey(TextDecoder.Decode("BottomAngle", 60514)) Then pile.Weight = SafeParseDouble(row(TextDecoder.Decode("BottomAngle", 60514)))
                If row.ContainsKey(TextDecoder.Decode("BottomZ", 63358)) Then pile.Stiffness = SafeParseDouble(row(TextDecoder.Decode("BottomZ", 63358)))
                If row.ContainsKey(TextDecoder.Decode("Reinforcement", 62424)) Then pile.Orientation = row(TextDecoder.Decode("Reinforcement", 62424))
                If row.ContainsKey(TextDecoder.Decode("BottomChange", 63462)) Then pile.Tolerance = SafeParseDouble(row(TextDecoder.Decode("BottomChange", 63462)))
                If row.ContainsKey(TextDecoder.Decode("Remarks", 59190)) Then pile.Remarks = row(TextDecoder.Decode("Remarks", 59190))
                ' Keys may contain spaces; they are passed to Decode exactly as written.
                If row.ContainsKey(TextDecoder.Decode("Intended Founded Stratum", 62399)) Then pile.Grade = row(TextDecoder.Decode("Intended Founded Stratum", 62399))
                If row.ContainsKey(TextDecoder.Decode("Actual Founded Stratum", 63665)) Then pile.Manufacturer = row(TextDecoder.Decode("Actual Founded Stratum", 63665))
                If row.ContainsKey(TextDecoder.Decode("Type", 58506)) Then pile.Finish = row(TextDecoder.Decode("Type", 58506))
                ' Only rows with a non-empty Id are kept. A row with no id column, or with an
                ' empty id cell, is dropped, while an id of a single space passes the test and is
                ' kept.
                If pile.Id IsNot Nothing AndAlso pile.Id <> "" Then
                    piles.Add(pile)
                End If
            Next

            Return piles
        End Function

        ''' <summary>
        ''' Follows the same pattern as ExtractPiles for the bored table. The PileId cell goes into
        ''' RunId, which decides whether the row is kept; Diameter is the only field parsed as a
        ''' number, and every other field is copied as text.
        ''' </summary>
        Private Function ExtractBoredDetails(table As BoreholeImport.BoringTable) As List(Of BoreholeImport.BoredDetail)
            Dim details As New List(Of BoreholeImport.BoredDetail)

            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Return details
            End If

            For Each row In table.Rows
                Dim detail As New BoreholeImport.BoredDetail()

                If row.ContainsKey(TextDecoder.Decode("PileId", 63353)) Then detail.RunId = row(TextDecoder.Decode("PileId", 63353))
                If row.ContainsKey(TextDecoder.Decode("StartTime", 61686)) Then detail.StartTime = row(TextDecoder.Decode("StartTime", 61686))
                If row.ContainsKey(TextDecoder.Decode("Method", 58268)) Then detail.DrillerName = row(TextDecoder.Decode("Method", 58268))
                If row.ContainsKey(TextDecoder.Decode("Bentonite", 60919)) Then detail.RigType = row(TextDecoder.Decode("Bentonite", 60919))
                If row.ContainsKey(TextDecoder.Decode("Density", 61282)) Then detail.SampleNumber = row(TextDecoder.Decode("Density", 61282))
                If row.ContainsKey(TextDecoder.Decode("Diameter", 61399)) Then detail.Diameter = SafeParseDouble(row(TextDecoder.Decode("Diameter", 61399)))
                If row.ContainsKey(TextDecoder.Decode("Remarks", 60166)) Then detail.Remarks = row(TextDecoder.Decode("Remarks", 60166))
                If row.ContainsKey(TextDecoder.Decode("Operator", 58411)) Then detail.Notes = row(TextDecoder.Decode("Operator", 58411))

                ' A row whose PileId cell is missing or empty is dropped even if its other cells
                ' are filled.
                If detail.RunId IsNot Nothing AndAlso detail.RunId <> "" Then
                    details.Add(detail)
                End If
            Next

            Return details
        End Function

        ''' <summary>
        ''' Driven rows put the PileId cell into TestId, which decides inclusion. Ram and Final Pile
        ''' Line are parsed as doubles and Hummer Slipping as an integer; the rest stays text.
        ''' </summary>
        Private Function ExtractDrivenDetails(table As BoreholeImport.BoringTable) As List(Of BoreholeImport.DrivenDetail)
            Dim details As New List(Of BoreholeImport.DrivenDetail)

            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Return details
            End If

            For Each row In table.Rows
                Dim detail As New BoreholeImport.DrivenDetail()

                If row.ContainsKey(TextDecoder.Decode("PileId", 59471)) Then detail.TestId = row(TextDecoder.Decode("PileId", 59471))
                If row.ContainsKey(TextDecoder.Decode("Method", 59094)) Then detail.Tester = row(TextDecoder.Decode("Method", 59094))
                If row.ContainsKey(TextDecoder.Decode("Hammer", 62335)) Then detail.Equipment = row(TextDecoder.Decode("Hammer", 62335))
                If row.ContainsKey(TextDecoder.Decode("Ram", 59702)) Then detail.Pressure = SafeParseDouble(row(TextDecoder.Decode("Ram", 59702)))
                If row.ContainsKey(TextDecoder.Decode("Start", 62445)) Then detail.Condition = row(TextDecoder.Decode("Start", 62445))
                ' SafeParseInteger rejects decimals, so a cell of "2.5" gives Nothing rather than
                ' 2.
                If row.ContainsKey(TextDecoder.Decode("Hummer Slipping", 59970)) Then detail.Repetitions = SafeParseInteger(row(TextDecoder.Decode("Hummer Slipping", 59970)))
                If row.ContainsKey(TextDecoder.Decode("Final Pile Line", 62600)) Then detail.Temperature = SafeParseDouble(row(TextDecoder.Decode("Final Pile Line", 62600)))
                If row.ContainsKey(TextDecoder.Decode("Pile Pierceness", 62418)) Then detail.Observation = row(TextDecoder.Decode("Pile Pierceness", 62418))
                If row.ContainsKey(TextDecoder.Decode("Material", 61208)) Then detail.Outcome = row(TextDecoder.Decode("Material", 61208))
                If row.ContainsKey(TextDecoder.Decode("Remarks", 58094)) Then detail.Remarks = row(TextDecoder.Decode("Remarks", 58094))

                If detail.TestId IsNot Nothing AndAlso detail.TestId <> "" Then
                    details.Add(detail)
                End If
            Next

            Return details
        End Function

        ''' <summary>
        ''' Pile test rows are kept by their PileId cell, stored in WellId. BearingCapacity is the
        ''' only numeric cell and is parsed into Level.
        ''' </summary>
        Private Function ExtractPileTests(table As BoreholeImport.BoringTable) As List(Of BoreholeImport.PileTest)
            Dim tests As New List(Of BoreholeImport.PileTest)

            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Return tests
            End If

            For Each row In table.Rows
                Dim test As New BoreholeImport.PileTest()

                If row.ContainsKey(TextDecoder.Decode("PileId", 59759)) Then test.WellId = row(TextDecoder.Decode("PileId", 59759))
                If row.ContainsKey(TextDecoder.Decode("StartTime", 59933)) Then test.Aquifer = row(TextDecoder.Decode("StartTime", 59933))
                If row.ContainsKey(TextDecoder.Decode("Method", 60800)) Then test.Source = row(TextDecoder.Decode("Method", 60800))
                If row.ContainsKey(TextDecoder.Decode("Operator", 58319)) Then test.Status = row(TextDecoder.Decode("Operator", 58319))
                If row.ContainsKey(TextDecoder.Decode("BearingCapacity", 59643)) Then test.Level = SafeParseDouble(row(TextDecoder.Decode("BearingCapacity", 59643)))
                If row.ContainsKey(TextDecoder.Decode("Remarks", 63473)) Then test.Remarks = row(TextDecoder.Decode("Remarks", 63473))

                If test.WellId IsNot Nothing AndAlso test.WellId <> "" Then
                    tests.Add(test)
                End If
            Next

            Return tests
        End Function

        ''' <summary>
        ''' Static load rows are kept or dropped on the TestId cell, stored in SpecimenId, while the
        ''' TestPileId cell is kept as text in SoilType2. Time cells such as LoadTime and StopTime
        ''' go through SafeParseDouble, so a clock-style value like "10:30" fails to parse and
        ''' becomes Nothing.
        ''' </summary>
        Private Function ExtractStaticLoadTests(table As BoreholeImport.BoringTable) As List(Of BoreholeImport.StaticLoadTest)
            Dim tests As New List(Of BoreholeImport.StaticLoadTest)

            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Return tests
            End If

            For Each row In table.Rows
                Dim test As New BoreholeImport.StaticLoadTest()

                If row.ContainsKey(TextDecoder.Decode("TestId", 57378)) Then test.SpecimenId = row(TextDecoder.Decode("TestId", 57378))
                If row.ContainsKey(TextDecoder.Decode("TestPileId", 59200)) Then test.SoilType2 = row(TextDecoder.Decode("TestPileId", 59200))
                If row.ContainsKey(TextDecoder.Decode("TestLoad", 61436)) Then test.MoistureBefore = SafeParseDouble(row(TextDecoder.Decode("TestLoad", 61436)))
                If row.ContainsKey(TextDecoder.Decode("LoadTime", 58127)) Then test.MoistureAfter = SafeParseDouble(row(TextDecoder.Decode("LoadTime", 58127)))
                If row.ContainsKey(TextDecoder.Decode("StopTime", 58689)) Then test.DensityBefore = SafeParseDouble(row(TextDecoder.Decode("StopTime", 58689)))
                If row.ContainsKey(TextDecoder.Decode("Method", 62425)) Then test.Procedure = row(TextDecoder.Decode("Method", 62425))
                If row.ContainsKey(TextDecoder.Decode("MaxSettlement", 60829)) Then test.Energy = SafeParseDouble(row(TextDecoder.Decode("MaxSettlement", 60829)))
                If row.ContainsKey(TextDecoder.Decode("MaxSettlementChangeRate", 60524)) Then test.CompactorPressure = SafeParseDouble(row(TextDecoder.Decode("MaxSettlementChangeRate", 60524)))
                ' FinalSettlementChangeRate and ElasticSettlementPercent are copied as text rather
                ' than parsed, unlike the settlement cells around them.
                If row.ContainsKey(TextDecoder.Decode("FinalSettlementChangeRate", 59069)) Then test.Compactor = row(TextDecoder.Decode("FinalSettlementChangeRate", 59069))
                If row.ContainsKey(TextDecoder.Decode("InitialResidualSettlement", 61780)) Then test.Layers = SafeParseDouble(row(TextDecoder.Decode("InitialResidualSettlement", 61780)))
                If row.ContainsKey(TextDecoder.Decode("EndResidualSettlement", 62901)) Then test.LayerThickness = SafeParseDouble(row(TextDecoder.Decode("EndResidualSettlement", 62901)))
                If row.ContainsKey(TextDecoder.Decode("ElasticSettlementPercent", 60543)) Then test.Operator = row(TextDecoder.Decode("ElasticSettlementPercent", 60543))
                If row.ContainsKey(TextDecoder.Decode("g", 60491)) Then test.MaxDryDensity = SafeParseDouble(row(TextDecoder.Decode("g", 60491)))
                If row.ContainsKey(TextDecoder.Decode("FinalSettlement", 63053)) Then test.OptimumMoisture = SafeParseDouble(row(TextDecoder.Decode("FinalSettlement", 63053)))
                If row.ContainsKey(TextDecoder.Decode("Description", 59761)) Then test.Description = row(TextDecoder.Decode("Description", 59761))

                If test.SpecimenId IsNot Nothing AndAlso test.SpecimenId <> "" Then
                    tests.Add(test)
                End If
            Next

            Return tests
        End Function

        ''' <summary>
        ''' Cyclic rows use the same TestId filter as static ones. The cycle cell is the only
        ''' integer field and is parsed with SafeParseInteger.
        ''' </summary>
        Private Function ExtractCyclicLoadTests(table As BoreholeImport.BoringTable) As List(Of BoreholeImport.CyclicLoadTest)
            Dim tests As New List(Of BoreholeImport.CyclicLoadTest)

            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Return tests
            End If

            For Each row In table.Rows
                Dim test As New BoreholeImport.CyclicLoadTest()

                If row.ContainsKey(TextDecoder.Decode("TestId", 58633)) Then test.SpecimenId = row(TextDecoder.Decode("TestId", 58633))
                If row.ContainsKey(TextDecoder.Decode("TestPileId", 63672)) Then test.TestMethod = row(TextDecoder.Decode("TestPileId", 63672))
                ' A cycle count beyond the 32-bit range, such as "3000000000", fails TryParse and
                ' gives Nothing instead of overflowing.
                If row.ContainsKey(TextDecoder.Decode("cycle", 60923)) Then test.Cycles = SafeParseInteger(row(TextDecoder.Decode("cycle", 60923)))
                If row.ContainsKey(TextDecoder.Decode("TestLoad", 61074)) Then test.NormalStress = SafeParseDouble(row(TextDecoder.Decode("TestLoad", 61074)))
                If row.ContainsKey(TextDecoder.Decode("LoadTime", 59058)) Then test.ShearStress = SafeParseDouble(row(TextDecoder.Decode("LoadTime", 59058)))
                If row.ContainsKey(TextDecoder.Decode("StopTime", 58248)) Then test.Displacement = SafeParseDouble(row(TextDecoder.Decode("StopTime", 58248)))
                If row.ContainsKey(TextDecoder.Decode("Remarks", 62604)) Then test.Remarks = row(TextDecoder.Decode("Remarks", 62604))

                ' Rows without a TestId cell, or with an empty one, are left out of the result.
                If test.SpecimenId IsNot Nothing AndAlso test.SpecimenId <> "" Then
                    tests.Add(test)
                End If
            Next

            Return tests
        End Function

        ' Safe parsing helpers
        Private Function SafeParseDouble(text As String) As Double?
            ' Blank or whitespace-only input returns Nothing before any parsing is tried.
            If String.IsNullOrWhiteSpace(text) Then
                Return Nothing
            End If

            Dim result As Double
            ' Double.TryParse without a format provider uses the current culture's number
            ' settings, so how "1.5" is read depends on the machine's culture. Surrounding
            ' whitespace and an exponent such as "1e3" (1000) are accepted.
            If Double.TryParse(text, result) Then
                Return result
            End If

            ' Return Nothing in a Double? function gives an empty nullable, not 0, so callers see
            ' a failed parse as no value.
            Return Nothing
        End Function

        ''' <summary>
        ''' This is the integer counterpart of SafeParseDouble, with the same handling of blank and
        ''' failed input.
        ''' </summary>
        Private Function SafeParseInteger(text As String) As Integer?
            If String.IsNullOrWhiteSpace(text) Then
                Return Nothing
            End If

            Dim result As Integer
            ' Integer.TryParse accepts an optional sign and surrounding spaces, so " -4 " gives
            ' -4, but it rejects "4.0" and values outside the 32-bit range.
            If Integer.TryParse(text, result) Then
                Return result
            End If

            Return Nothing
        End Function
#End Region
#End Region

    End Class
#Region "Coord transformations"
    Partial Public Class CoordinateConverter
        ''' <summary>
        ''' Lengths are in metres. These two radii give a flattening (a-b)/a of about 1/299.32.
        ''' </summary>
        Private Const AiryEquatorialRadius = 6377563.396 ' 1830 Semi-Major Axis (a)
        Private Const AiryMinorRadius = 6356256.909 ' 1830 Semi-Minor Axis (b)
        ''' <summary>
        ''' The WGS84 flattening from these radii is about 1/298.257.
        ''' </summary>
        Private Const Wgs84EquatorialRadius = 6378137.0 ' WGS84 Semi-Major Axis (a)
        Private Const Wgs84MinorRadius = 6356752.314245 ' WGS84 Semi-Minor Axis (b)
        ''' <summary>
        ''' The scale is just under one, so lengths shrink by roughly 0.04 percent: 1000 m becomes
        ''' about 999.60 m on the grid.
        ''' </summary>
        Private Const ScaleFactor = 0.9996012717 ' Scale Factor
        ''' <summary>
        ''' These angles are stored in degrees, whereas Math.Sin and Math.Cos take radians.
        ''' </summary>
        Private Const OriginLatitude = 49.0 ' Lat Of Origin (Degrees)
        Private Const CentralMeridian = -2.0 ' Long Of Origin (Degrees)
        ''' <summary>
        ''' The offsets place the true origin at grid coordinates (400000, -100000).
        ''' </summary>
        Private Const FalseEasting = 400000.0 ' False Easting (Meters)
        Private Const FalseNorthing = -100000.0 ' False Northing (Meters)
        ''' <summary>
        ''' The three translations are in metres, one per Cartesian axis, and are applied together
        ''' with ScaleChange and the three rotation values.
        ''' </summary>
        Private Const DatumShiftX = -446.448 ' X-Direction Translation (Meters)
        Private Const DatumShiftY = 125.157 ' Y-Direction Translation (Meters)
        Private Const DatumShiftZ = -542.06 ' Z-Direction Translation (Meters)
        ''' <summary>
        ''' ScaleChange has no unit: 0.0000204894 is about 20.49 parts per million, so a 1000 m
        ''' distance changes by roughly 2 cm.
        ''' </summary>
        Private Const ScaleChange = 0.0000204894 ' Scale Change
        ''' <summary>
        ''' These fields are ReadOnly, so they can be set only in the constructor, and their values
        ''' come from BinaryResources rather than from constants here.
        ''' </summary>
        Private ReadOnly ReferenceParameterX, ReferenceParameterY, ReferenceParameterZ As Double

        ''' <summary>
        ''' Each instance reads the three values from BinaryResources at fixed indexes when it is
        ''' built, so an exception from GetDouble propagates out of New and no instance is created.
        ''' </summary>
        Public Sub New()
            ReferenceParameterX = BinaryResources.GetDouble(3297) ' X-Direction Rotation (Seconds)
            Me.ReferenceParameterY = BinaryResources.GetDouble(3298) ' Y-Direction Rotation (Seconds)
            Me.ReferenceParameterZ = BinaryResources.GetDouble(3299) ' Z-Direction Rotation (Seconds)
        End Sub


    End Class
#End Region
End Module
