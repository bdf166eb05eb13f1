Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Friend Module ReportModule


    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds a report section on the soils used across all design sections, read from the
        ''' shared CountryLookup project data. It holds a main soil-property table with one column
        ''' tinted in each soil's colour, an optional bearing table and an optional lateral-model
        ''' table. Any exception, including an empty or missing soil list, makes the function return
        ''' Nothing, so callers must check the result.
        ''' </summary>
        Public Shared Function soilLayersForHelicals() As XtraReport
            Dim report As XtraReport
            Dim builder As Reports.XtraReportBuilder
            Dim lastSoil As Integer
            Dim usedSoils() As Integer = Nothing
            Try
                builder = New Reports.XtraReportBuilder()
                lastSoil = CountryLookup.Project3D.Sleeves.Count - BinaryResources.GetInt(0)
                builder.addSpace(BinaryResources.GetInt(15))
                Dim lateralAnalysis As Boolean
                Dim widths() As Integer
                Dim cells(,) As String
                Dim soilIndex As Integer
                Dim table As XRTable
                Dim lateralWidths() As Integer
                builder.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 62042), TextDecoder.Decode("", 59933)), BodyFont)
                ' usedSoils starts as Nothing and this call fills it with positions in
                ' Project3D.Sleeves. Every later table row looks up its soil through it, and if it
                ' stays Nothing, the GetUpperBound below throws and the report is Nothing.
                EarthPressure.UsedSoilsInAllDesignSections(CountryLookup.DesignSections(), CountryLookup.Project3D.Borings, usedSoils)
                ' Decided once, from the section at index GetInt(1) together with the full section
                ' list. It gates the lateral table further down.
                lateralAnalysis = CountryLookup.DesignSections(BinaryResources.GetInt(1)).LateralAnalysisToBePerformed(CountryLookup.DesignSections())
                ' Replaces the count taken from Sleeves above, so the loops run over used soils
                ' only, up to this upper bound.
                lastSoil = usedSoils.GetUpperBound(BinaryResources.GetInt(1))
                ' One width per column, keyed by the same GetInt index expressions as the first
                ' dimension of cells, so a column added there needs a width slot here.
                widths = New Integer(BinaryResources.GetInt(22) - 1) {}
                widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(17)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(18)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(19)) = BinaryResources.GetInt(334)
                widths(BinaryResources.GetInt(RowHeight)) = BinaryResources.GetInt(54)
                widths(BinaryResources.GetInt(21)) = BinaryResources.GetInt(54)
                ' The first dimension is the column and the second is the row. There are two
                ' header rows, written at GetInt(1) and GetInt(0), plus one row per used soil,
                ' placed at the soil's loop index plus GetInt(3).
                cells = New String(BinaryResources.GetInt(22) - 1, lastSoil + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) {}
                cells(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62910)
                cells(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59439)
                cells(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 60203)
                cells(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextTwo
                cells(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58786)
                cells(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63146)
                cells(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63447)
                cells(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62050)
                ' Headers that carry units join TextDecoder text, the unit string currently set in
                ' GeneralInfo and more TextDecoder text, so the labels follow the project's chosen
                ' units.
                cells(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().UnitWeightUnits & TextDecoder.Decode("", 58454)
                cells(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().UnitWeightUnits & TextDecoder.Decode("", 58454)
                cells(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58189)
                cells(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().StressUnits & TextDecoder.Decode("", 58454)
                cells(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().StressUnits & TextDecoder.Decode("", 58454)
                cells(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().BondUnits & TextDecoder.Decode("", 58454)
                cells(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62826)
                cells(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57466)
                cells(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60871)
                cells(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().ModulusUnits & TextDecoder.Decode("", 58454)
                cells(BinaryResources.GetInt(RowHeight), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58299)
                cells(BinaryResources.GetInt(RowHeight), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58338)
                cells(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57716)
                cells(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62050)
                Dim row As Integer
                ' row walks usedSoils, and soilIndex turns each entry into a Sleeves position.
                ' Numeric properties are rounded to GetInt(3) decimal places before being turned
                ' into text.
                For row = BinaryResources.GetInt(1) To lastSoil Step BinaryResources.GetInt(0)
                    soilIndex = usedSoils(row)
                    cells(BinaryResources.GetInt(1), row + BinaryResources.GetInt(3)) = CountryLookup.Project3D.Sleeves(soilIndex).Name
                    cells(BinaryResources.GetInt(0), row + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).UnitWeightTotal, BinaryResources.GetInt(3)).ToString()
                    cells(BinaryResources.GetInt(3), row + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).UnitWeightDry, BinaryResources.GetInt(3)).ToString()
                    cells(BinaryResources.GetInt(2), row + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).FrictionAngle, BinaryResources.GetInt(3)).ToString()
                    cells(BinaryResources.GetInt(15), row + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).Cohesion, BinaryResources.GetInt(3)).ToString()
                    ' Only soils whose SoilType equals GetInt(0) show an undrained shear strength;
                    ' all other soils get the same fixed TextDecoder text.
                    If CountryLookup.Project3D.Sleeves(soilIndex).SoilType = BinaryResources.GetInt(0) Then
                        cells(BinaryResources.GetInt(16), row + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).UndrainedShearStrength, BinaryResources.GetInt(3)).ToString()
                    Else
                        cells(BinaryResources.GetInt(16), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58615)
                    End If
                    cells(BinaryResources.GetInt(17), row + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).Bond, BinaryResources.GetInt(3)).ToString()
                    ' Defaults written before the Model switch. Only a Model of 1 then overwrites
                    ' the GetInt(RowHeight) column, with the rounded ModulusExponent.
                    cells(BinaryResources.GetInt(21), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62050)
                    cells(BinaryResources.GetInt(RowHeight), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                    ' Model values 0 to 3 each pick their own label for column GetInt(18); any
                    ' other value leaves that cell unset.
                    Select Case CountryLookup.Project3D.Sleeves(soilIndex).Model
                        Case 0
                            cells(BinaryResources.GetInt(18), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59122)
                        Case 1
                            cells(BinaryResources.GetInt(18), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60502)
                            ' ModulusExponent is rounded to GetInt(2) places, a different digit
                            ' count from the other numeric columns.
                            cells(BinaryResources.GetInt(RowHeight), row + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).ModulusExponent, BinaryResources.GetInt(2)))
                        Case 2
                            cells(BinaryResources.GetInt(18), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62099)
                        Case 3
                            cells(BinaryResources.GetInt(18), row + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61750)
                    End Select
                    ' ElasticModulus is written for every soil, whatever its Model.
                    cells(BinaryResources.GetInt(19), row + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).ElasticModulus, BinaryResources.GetInt(3)))
                Next
                builder.addSpace(BinaryResources.GetInt(15))
                ' addTable returns the built table so that its cells can be tinted afterwards.
                table = builder.addTable(BinaryResources.GetInt(1), TextDecoder.Decode("", 62580), widths, cells, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), CBool(BinaryResources.GetInt(0)))
                ' tableRow minus GetInt(3) undoes the offset used when filling cells and recovers
                ' the usedSoils index, while the report row is read at a further GetInt(0) offset.
                ' Changing either offset without the other tints the wrong rows or runs past the
                ' table.
                For tableRow As Integer = BinaryResources.GetInt(3) To lastSoil + BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                    table.Rows(tableRow + BinaryResources.GetInt(0)).Cells(BinaryResources.GetInt(21)).BackColor = CountryLookup.Project3D.Sleeves(usedSoils(tableRow - BinaryResources.GetInt(3))).Color
                Next
                builder.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 62050), BodyFont)
                ' The bearing table appears only when the section at index GetInt(1) reports
                ' user-defined bearing for the section list. It has a soil-name column and an
                ' ultimate bearing column, laid out on the same row offsets as the main table.
                If CountryLookup.DesignSections(BinaryResources.GetInt(1)).UsesUserDefinedBearing(CountryLookup.DesignSections()) Then
                    builder.addLines(BinaryResources.GetInt(1), TextDecoder.Decode("", 59909), BodyFont)
                    Dim bearingWidths() As Integer = New Integer(BinaryResources.GetInt(3) - 1) {}
                    Dim bearingCells(,) As String = New String(BinaryResources.GetInt(2) - 1, lastSoil + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) {}
                    bearingCells(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62910)
                    bearingCells(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60546)
                    bearingCells(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62050)
                    bearingCells(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().ModulusUnits & TextDecoder.Decode("", 58454)
                    bearingWidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                    bearingWidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(38)
                    For bearingRow As Integer = BinaryResources.GetInt(1) To lastSoil Step BinaryResources.GetInt(0)
                        soilIndex = usedSoils(bearingRow)
                        bearingCells(BinaryResources.GetInt(1), bearingRow + BinaryResources.GetInt(3)) = CountryLookup.Project3D.Sleeves(soilIndex).Name
                        ' Bearing values use the project's RoundingDigits plus GetInt(0), unlike
                        ' the fixed GetInt(3) digits of the main table.
                        bearingCells(BinaryResources.GetInt(0), bearingRow + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).qBearingULT, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0)))
                    Next
                    builder.addTable(BinaryResources.GetInt(1), TextDecoder.Decode("", 62923), bearingWidths, bearingCells, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), CBool(BinaryResources.GetInt(0)))
                End If
                ' Widths are prepared whether or not the lateral table is built, with one slot per
                ' lateral column index.
                lateralWidths = New Integer(BinaryResources.GetInt(18) - 1) {}
                lateralWidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(334)
                lateralWidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(1083)
                lateralWidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(379)
                lateralWidths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(379)
                lateralWidths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(379)
                lateralWidths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(379)
                lateralWidths(BinaryResources.GetInt(17)) = BinaryResources.GetInt(379)
                ' Each soil row first gets the same default text in every parameter column, and
                ' the PYmodel switch then overwrites only the columns that model uses.
                If lateralAnalysis Then
                    Dim lateralCells(,) As String = New String(BinaryResources.GetInt(18) - 1, lastSoil + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) {}
                    lateralCells(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62910)
                    lateralCells(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61947)
                    lateralCells(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59967)
                    lateralCells(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57388)
                    lateralCells(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59815)
                    lateralCells(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59736)
                    lateralCells(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62615)
                    lateralCells(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62050)
                    lateralCells(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61947)
                    lateralCells(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().SubgradeUnits & TextDecoder.Decode("", 58454)
                    lateralCells(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62050)
                    lateralCells(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59309) & CountryLookup.GeneralInfo().ModulusUnits & TextDecoder.Decode("", 58454)
                    lateralCells(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62126)
                    lateralCells(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62050)
                    Dim modelName As String = TextDecoder.Decode("", 62050)
                    Dim lateralTable As XRTable
                    For lateralRow As Integer = BinaryResources.GetInt(1) To lastSoil Step BinaryResources.GetInt(0)
                        soilIndex = usedSoils(lateralRow)
                        lateralCells(BinaryResources.GetInt(1), lateralRow + BinaryResources.GetInt(3)) = CountryLookup.Project3D.Sleeves(soilIndex).Name
                        lateralCells(BinaryResources.GetInt(0), lateralRow + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                        lateralCells(BinaryResources.GetInt(3), lateralRow + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                        lateralCells(BinaryResources.GetInt(2), lateralRow + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                        lateralCells(BinaryResources.GetInt(15), lateralRow + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                        lateralCells(BinaryResources.GetInt(16), lateralRow + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                        lateralCells(BinaryResources.GetInt(17), lateralRow + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58338)
                        modelName = TextDecoder.Decode("", 62050)
                        ' Case order does not matter, since each value is matched exactly. Values
                        ' 0, 1 and 2 fill column GetInt(3) with kReese; 3, 4 and 6 fill column
                        ' GetInt(2) with unrounded e50; 5 fills columns GetInt(15) to GetInt(17)
                        ' with RockQu, RQD and Krm. Example: a PYmodel of 5 leaves the kReese
                        ' column at its default text. Any other value keeps every default and the
                        ' default model name.
                        Select Case CountryLookup.Project3D.Sleeves(soilIndex).PYmodel
                            Case 0
                                modelName = TextDecoder.Decode("", 58782)
                                lateralCells(BinaryResources.GetInt(3), lateralRow + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).kReese, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                            Case 1
                                lateralCells(BinaryResources.GetInt(3), lateralRow + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).kReese, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                                modelName = TextDecoder.Decode("", 58115)
                            Case 2
                                lateralCells(BinaryResources.GetInt(3), lateralRow + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).kReese, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                                modelName = TextDecoder.Decode("", 61623)
                            Case 6
                                lateralCells(BinaryResources.GetInt(2), lateralRow + BinaryResources.GetInt(3)) = CStr(CountryLookup.Project3D.Sleeves(soilIndex).e50)
                                modelName = TextDecoder.Decode("", 62725)
                            Case 3
                                lateralCells(BinaryResources.GetInt(2), lateralRow + BinaryResources.GetInt(3)) = CStr(CountryLookup.Project3D.Sleeves(soilIndex).e50)
                                modelName = TextDecoder.Decode("", 63228)
                            Case 4
                                lateralCells(BinaryResources.GetInt(2), lateralRow + BinaryResources.GetInt(3)) = CStr(CountryLookup.Project3D.Sleeves(soilIndex).e50)
                                modelName = TextDecoder.Decode("", 62404)
                            Case 5
                                modelName = TextDecoder.Decode("", 62742)
                                lateralCells(BinaryResources.GetInt(15), lateralRow + BinaryResources.GetInt(3)) = CStr(Math.Round(CountryLookup.Project3D.Sleeves(soilIndex).RockQu, BinaryResources.GetInt(2)))
                                lateralCells(BinaryResources.GetInt(16), lateralRow + BinaryResources.GetInt(3)) = CStr(CountryLookup.Project3D.Sleeves(soilIndex).RQD)
                                lateralCells(BinaryResources.GetInt(17), lateralRow + BinaryResources.GetInt(3)) = CStr(CountryLookup.Project3D.Sleeves(soilIndex).Krm)
                        End Select
                        ' Written after the switch so that the model name replaces the default
                        ' placed in this column at the start of the row.
                        lateralCells(BinaryResources.GetInt(0), lateralRow + BinaryResources.GetInt(3)) = modelName
                    Next
                    lateralTable = builder.addTable(BinaryResources.GetInt(1), TextDecoder.Decode("", 62250), lateralWidths, lateralCells, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), CBool(BinaryResources.GetInt(0)))
                    For tableRow As Integer = BinaryResources.GetInt(3) To lastSoil + BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                        ' Here the tinted cell is column GetInt(1), the soil-name column, whereas
                        ' the main table tints column GetInt(21).
                        lateralTable.Rows(tableRow + BinaryResources.GetInt(0)).Cells(BinaryResources.GetInt(1)).BackColor = CountryLookup.Project3D.Sleeves(usedSoils(tableRow - BinaryResources.GetInt(3))).Color
                    Next
                    builder.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 62050), BodyFont)
                End If
                ' Reached only when every table was built without an exception.
                report = builder.getReport()
            Catch ex As Exception
                ' Any failure discards the partly built report instead of returning it.
                report = Nothing
            End Try
            Return report
        End Function

    End Class


End Module
