Imports sd = DevExpress.XtraReports.UI
Partial Module ReportModule
    Partial Public Class ReportBuilder
        ''' <summary>
        ''' Builds one sub-report for a single material family. A group-header band holds a section
        ''' label and a header table of column titles above a row of units. A detail band holds a
        ''' body table with one row per material. The caller passes the result straight to
        ''' addSubreport. The method returns Nothing when the array is Nothing or when any step
        ''' throws, so a failed family yields no partial table.
        ''' </summary>
        Private Shared Function structuralMaterial(materialType As Integer, ByRef materials() As MaterialRoutines.Material) As sd.XtraReport
            ' Only a Nothing array is rejected here. An empty but non-null array carries on with
            ' materials.Length equal to zero.
            If materials Is Nothing Then Return Nothing
            Dim report As sd.XtraReport = Nothing
            Try
                ' widths, Data1 and Data2 are all indexed by column first. In each case below,
                ' Data1 and Data2 are sized to the same column count as widths, so the header and
                ' body tables line up column for column.
                Dim widths() As Integer
                ' Data1 is the header grid (column, header row): one row of titles and one row of
                ' unit strings. Data2 is the body grid (column, material row).
                Dim Data1(,) As String, Data2(,) As String
                report = New sd.XtraReport
                Dim DetailBand1 As New sd.DetailBand
                DetailBand1.Height = BinaryResources.GetInt(1)
                Dim GroupHeaderBand1 As New sd.GroupHeaderBand
                GroupHeaderBand1.Height = BinaryResources.GetInt(1)
                Dim Table As sd.XRTable = Nothing
                Dim Table2 As sd.XRTable = Nothing
                Dim XrLabel_Material As New sd.XRLabel
                ' The section title is read from ConfigNode with an XPath built from a decoded
                ' prefix plus materialType offset by a resource integer. If no node matches,
                ' SelectSingleNode returns Nothing and reading InnerText throws. That exception is
                ' caught below, and the whole sub-report comes back as Nothing.
                XrLabel_Material.Text = ReportModule.ConfigNode.SelectSingleNode(TextDecoder.Decode("", 61777) & (materialType + BinaryResources.GetInt(45))).InnerText
                XrLabel_Material.Top = BinaryResources.GetInt(1)
                XrLabel_Material.Left = BinaryResources.GetInt(27)
                XrLabel_Material.Height = BinaryResources.GetInt(27)
                ' The label spans a fixed width. The header table below is placed at a Top equal
                ' to this label's Height, so the two stack vertically.
                XrLabel_Material.Width = BinaryResources.GetInt(861)
                XrLabel_Material.Font = SectionFont
                GroupHeaderBand1.Controls.Add(XrLabel_Material)
                ' materialType selects the column set; the literals 0 to 4 are the only handled
                ' values. Any other value matches no case, leaving widths, Data1 and Data2
                ' unassigned when they reach createTable. In every case, the same column index
                ' must be used in widths, in both Data1 rows and in Data2, or titles, units and
                ' values drift apart.
                Select Case materialType
                    Case 0
                        ReDim widths(BinaryResources.GetInt(16) - 1)
                        widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(45)
                        ReDim Data1(BinaryResources.GetInt(16) - 1, BinaryResources.GetInt(3) - 1)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62184)
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59776)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63361)
                        Data1(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58223)
                        Data1(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61333)
                        ' The name column has no unit, so its unit cell is set to the empty string
                        ' rather than left Nothing.
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                        ' Each unit cell wraps the unit text, read from
                        ' CountryLookup.GeneralInfo() at build time, in two decoded strings. The
                        ' header therefore follows whatever unit setting is active when the report
                        ' is made. Stress columns use StressUnit and the unit-weight column uses
                        ' DensityUnit.
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().DensityUnit & TextDecoder.Decode("", 59382)
                        ' The second bound simplifies to materials.Length - 1, since the GetInt(0)
                        ' terms cancel, so Data2 has exactly one row slot per material.
                        ReDim Data2(BinaryResources.GetInt(16) - 1, materials.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                        ' The array's lower bound is added to the loop index when writing into
                        ' Data2. Rows are therefore placed relative to how the materials array is
                        ' based.
                        Dim lowerBound As Integer = materials.GetLowerBound(BinaryResources.GetInt(1))
                        ' The loop runs from one resource index to materials.Length minus another,
                        ' so its range follows whatever those resources hold relative to the
                        ' array's indexing.
                        For i = BinaryResources.GetInt(1) To materials.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Data2(BinaryResources.GetInt(1), i + lowerBound) = materials(i).Name
                            ' Only one element of each Stresses and UltimateStresses array is
                            ' shown, the one at resource index GetInt(1). Other entries of those
                            ' arrays do not appear in the table.
                            Data2(BinaryResources.GetInt(0), i + lowerBound) = materials(i).Stresses(BinaryResources.GetInt(1))
                            Data2(BinaryResources.GetInt(3), i + lowerBound) = materials(i).UltimateStresses(BinaryResources.GetInt(1))
                            Data2(BinaryResources.GetInt(2), i + lowerBound) = materials(i).ElasticModulus
                            Data2(BinaryResources.GetInt(15), i + lowerBound) = materials(i).UnitWeight
                        Next
                    ' This case uses the same five widths as case 0 but a different column order.
                    ' Column GetInt(2) holds UnitWeight, so its unit cell uses DensityUnit. Column
                    ' GetInt(15) holds SecondaryStrength, so it uses StressUnit. The unit row at
                    ' 70 and 71 must stay in step with the data assignments at 78 and 79.
                    Case 1
                        ReDim widths(BinaryResources.GetInt(16) - 1)
                        widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(45)
                        ReDim Data1(BinaryResources.GetInt(16) - 1, BinaryResources.GetInt(3) - 1)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62184)
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57543)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58223)
                        Data1(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61333)
                        Data1(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63454)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().DensityUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        ReDim Data2(BinaryResources.GetInt(16) - 1, materials.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                        Dim lowerBound As Integer = materials.GetLowerBound(BinaryResources.GetInt(1))
                        For i = BinaryResources.GetInt(1) To materials.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Data2(BinaryResources.GetInt(1), i + lowerBound) = materials(i).Name
                            Data2(BinaryResources.GetInt(0), i + lowerBound) = materials(i).CompressiveStrength
                            Data2(BinaryResources.GetInt(3), i + lowerBound) = materials(i).ElasticModulus
                            Data2(BinaryResources.GetInt(2), i + lowerBound) = materials(i).UnitWeight
                            Data2(BinaryResources.GetInt(15), i + lowerBound) = materials(i).SecondaryStrength
                        Next
                    ' This case has three columns: name, BaseStrength and ElasticModulus. Both
                    ' numeric columns take StressUnit in the unit row.
                    Case 2
                        ReDim widths(BinaryResources.GetInt(2) - 1)
                        widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(45)
                        ReDim Data1(BinaryResources.GetInt(2) - 1, BinaryResources.GetInt(3) - 1)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62184)
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59776)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58223)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        ReDim Data2(BinaryResources.GetInt(2) - 1, materials.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                        Dim lowerBound As Integer = materials.GetLowerBound(BinaryResources.GetInt(1))
                        For i = BinaryResources.GetInt(1) To materials.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Data2(BinaryResources.GetInt(1), i + lowerBound) = materials(i).Name
                            Data2(BinaryResources.GetInt(0), i + lowerBound) = materials(i).BaseStrength
                            Data2(BinaryResources.GetInt(3), i + lowerBound) = materials(i).ElasticModulus
                        Next
                    ' This case shows just the name and ElasticModulus, with one unit cell built
                    ' from StressUnit.
                    Case 3
                        ReDim widths(BinaryResources.GetInt(3) - 1)
                        widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(45)
                        widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(45)
                        ReDim Data1(BinaryResources.GetInt(3) - 1, BinaryResources.GetInt(3) - 1)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62184)
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58223)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        ReDim Data2(BinaryResources.GetInt(3) - 1, materials.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                        Dim lowerBound As Integer = materials.GetLowerBound(BinaryResources.GetInt(1))
                        For i = BinaryResources.GetInt(1) To materials.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Data2(BinaryResources.GetInt(1), i + lowerBound) = materials(i).Name
                            Data2(BinaryResources.GetInt(0), i + lowerBound) = materials(i).ElasticModulus
                        Next
                    ' Six columns with unequal widths, read from separate resource entries rather
                    ' than one shared width. The name column has its own entry, three strength
                    ' columns share one, and the last two share another.
                    Case 4
                        ReDim widths(BinaryResources.GetInt(17) - 1)
                        widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(362)
                        widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(307)
                        widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(307)
                        widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(307)
                        widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(334)
                        widths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(334)
                        ReDim Data1(BinaryResources.GetInt(17) - 1, BinaryResources.GetInt(3) - 1)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62184)
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58479)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59161)
                        Data1(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60250)
                        Data1(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61333)
                        ' In this case ElasticModulus is the last column, and its unit cell at 138
                        ' uses StressUnit.
                        Data1(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58223)
                        Data1(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                        Data1(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().DensityUnit & TextDecoder.Decode("", 59382)
                        Data1(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59495) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 59382)
                        ReDim Data2(BinaryResources.GetInt(17) - 1, materials.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                        Dim lowerBound As Integer = materials.GetLowerBound(BinaryResources.GetInt(1))
                        For i = BinaryResources.GetInt(1) To materials.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Data2(BinaryResources.GetInt(1), i + lowerBound) = materials(i).Name
                            Data2(BinaryResources.GetInt(0), i + lowerBound) = materials(i).BaseStrength
                            Data2(BinaryResources.GetInt(3), i + lowerBound) = materials(i).Stresses(BinaryResources.GetInt(1))
                            Data2(BinaryResources.GetInt(2), i + lowerBound) = materials(i).ShearStrength
                            Data2(BinaryResources.GetInt(15), i + lowerBound) = materials(i).UnitWeight
                            Data2(BinaryResources.GetInt(16), i + lowerBound) = materials(i).ElasticModulus
                        Next
                End Select
                ' createTable receives GetInt(3) as the row count, the same value used to size
                ' Data1's second dimension, so it covers both the title row and the unit row. The
                ' header table takes AccentColor for its border and fill arguments.
                Table = Reports.Utils.createTable(BinaryResources.GetInt(3), BinaryResources.GetInt(19), widths, Data1, BinaryResources.GetInt(26), TableFont, Color.Black, AccentColor, AccentColor, BinaryResources.GetInt(3), AccentColor)
                Table.Top = BinaryResources.GetInt(27)
                Table.Left = BinaryResources.GetInt(1)
                ' KeepTogether is a Boolean assigned from an Integer. Visual Basic's implicit
                ' conversion makes any nonzero value True.
                Table.KeepTogether = BinaryResources.GetInt(0)
                ' The body table gets materials.Length rows and the same widths array as the
                ' header. It uses BorderColor and GridColor where the header used AccentColor, so
                ' body rows are styled apart from the header.
                Table2 = Reports.Utils.createTable(materials.Length, BinaryResources.GetInt(19), widths, Data2, BinaryResources.GetInt(24), TableFont, Color.Black, BorderColor, GridColor, BinaryResources.GetInt(1), AccentColor)
                ' The body table sits in its own detail band. Its Top is measured from that band,
                ' not from the header.
                Table2.Top = BinaryResources.GetInt(1)
                Table2.Left = BinaryResources.GetInt(1)
                Table2.KeepTogether = BinaryResources.GetInt(0)
                ' The header table goes in the group-header band with the label, so they print
                ' above the detail band holding the material rows.
                GroupHeaderBand1.Controls.Add(Table)
                DetailBand1.Controls.Add(Table2)
                report.Bands.Add(DetailBand1)
                report.Bands.Add(GroupHeaderBand1)
            Catch ex As Exception
                Return Nothing
            End Try
            Return report
        End Function
        ''' <summary>
        ''' Assembles the structural materials section in order. It adds a bordered title line, a
        ''' spacer, an introductory text block, five material sub-reports, another spacer and a
        ''' closing text block. Each sub-report is built independently by structuralMaterial, so one
        ''' family failing does not stop the others from being requested.
        ''' </summary>
        Public Shared Function structuralMaterials() As sd.XtraReport
            Try
                Dim builder As New Reports.XtraReportBuilder
                ' addLine returns the label it created, which lets the borders be set after it is
                ' added. Every getBlock call in this method uses the same decoded first key, and
                ' the second key picks the block.
                Dim titleLabel As sd.XRLabel = builder.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340),
                                        ReportModule.TextBlocks.getBlock(TextDecoder.Decode("", 58138), TextDecoder.Decode("", 60631)),
                                        TitleFont)
                titleLabel.Borders = BinaryResources.GetInt(19)
                ' BorderWidth is a Single, so it comes from GetFloat rather than GetInt.
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                builder.addSpace(BinaryResources.GetInt(15))
                builder.addLines(BinaryResources.GetInt(1),
                                        ReportModule.TextBlocks.getBlock(TextDecoder.Decode("", 58138), TextDecoder.Decode("", 58992)),
                                        BodyFont)
                ' Each family's array is passed along with a type code that selects its column set
                ' in structuralMaterial. The code and the array must match, or the wrong
                ' properties are read for each row.
                builder.addSubreport(BinaryResources.GetInt(1), structuralMaterial(BinaryResources.GetInt(1), CountryLookup.Project3D.Steel))
                builder.addSubreport(BinaryResources.GetInt(1), structuralMaterial(BinaryResources.GetInt(0), CountryLookup.Project3D.Concrete))
                builder.addSubreport(BinaryResources.GetInt(1), structuralMaterial(BinaryResources.GetInt(3), CountryLookup.Project3D.RebarSteel))
                ' StructuralMaterials is rendered twice with two different type codes. This gives
                ' two tables over the same list with different column sets.
                builder.addSubreport(BinaryResources.GetInt(1), structuralMaterial(BinaryResources.GetInt(15), CountryLookup.Project3D.StructuralMaterials))
                builder.addSubreport(BinaryResources.GetInt(1), structuralMaterial(BinaryResources.GetInt(2), CountryLookup.Project3D.StructuralMaterials))
                builder.addSpace(BinaryResources.GetInt(15))
                builder.addLines(BinaryResources.GetInt(1),
                                      ReportModule.TextBlocks.getBlock(TextDecoder.Decode("", 58138), TextDecoder.Decode("", 62685)),
                                      BodyFont)
                Return builder.getReport()

            Catch
                Return Nothing
            End Try
        End Function
    End Class
End Module
