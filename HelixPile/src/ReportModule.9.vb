Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module ReportModule
    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds the soil-layer section of the report: a bordered title, an intro text block, two
        ''' tables with one data row per layer, then a closing text block. Each table is first
        ''' filled as a 2-D string grid indexed (column, row) and then passed to addTable. Any
        ''' exception in the build is caught and the function returns Nothing, so callers must check
        ''' for Nothing before using the result.
        ''' </summary>
        Public Shared Function soilLayers() As XtraReport
            Try
                ' Page collects the report content. Each .add call in the With block appends to it
                ' in turn, so the order of the calls below is the order in which content appears.
                Dim Page As New Reports.XtraReportBuilder, nbStrato, StratoNum(), i As Integer, idStrato As Integer
                Dim StrataHeading(,) As String
                nbStrato = CountryLookup.Project3D.Sleeves.Count - BinaryResources.GetInt(0)
                With Page
                    ' The title's position, size and text keys are all fetched at run time. The
                    ' label is kept in a variable so that its border can be set on the next two
                    ' lines.
                    Dim TitleLine As XRLabel = .addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock(TextDecoder.Decode("", 59756), TextDecoder.Decode("", 58167)), TitleFont)
                    ' The fetched integer is cast to the DevExpress BorderSide flags enum, so its
                    ' bits decide which edges of the title get a border.
                    TitleLine.Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    TitleLine.BorderWidth = BinaryResources.GetFloat(2)
                    .addSpace(BinaryResources.GetInt(15))
                    ' The intro text uses the same first lookup key as the title, with a different
                    ' second key, so both come from the same group of text blocks.
                    .addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 59756), TextDecoder.Decode("", 59446)), BodyFont)

                    'tabella 1
                    EarthPressure.UsedSoilsInAllDesignSections(CountryLookup.DesignSections(), CountryLookup.Project3D.Borings, StratoNum)
                    ' The call above assigns StratoNum. nbStrato is then replaced by StratoNum's
                    ' upper bound, and both data loops below run up to this bound. Changing how
                    ' StratoNum is filled therefore changes how many rows each table has.
                    nbStrato = StratoNum.GetUpperBound(BinaryResources.GetInt(1)) ' StratoNum holds the indexes of used layers in Project3D.Soils()

                    ' There is one width per column of the first table. The array's upper bound
                    ' must match the first dimension of StrataHeading (GetInt(28) - 1 on both),
                    ' because addTable pairs each width with a column of the grid.
                    Dim ColumnsWidth(BinaryResources.GetInt(28) - 1) As Integer
                    ' Each width is stored at a column index fetched at run time, so column order
                    ' comes from those indexes and not from the order of these lines. The same
                    ' index calls are reused for the headers and the data, which keeps each
                    ' column's width, headers and values together.
                    ColumnsWidth(BinaryResources.GetInt(1)) = BinaryResources.GetInt(334)
                    ColumnsWidth(BinaryResources.GetInt(0)) = BinaryResources.GetInt(173)
                    ColumnsWidth(BinaryResources.GetInt(3)) = BinaryResources.GetInt(173)
                    ColumnsWidth(BinaryResources.GetInt(2)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(15)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(16)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(17)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(18)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(19)) = BinaryResources.GetInt(258)
                    ColumnsWidth(BinaryResources.GetInt(20)) = BinaryResources.GetInt(258)
                    ColumnsWidth(BinaryResources.GetInt(21)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(22)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(23)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(24)) = BinaryResources.GetInt(78)
                    ColumnsWidth(BinaryResources.GetInt(25)) = BinaryResources.GetInt(76)
                    ColumnsWidth(BinaryResources.GetInt(26)) = BinaryResources.GetInt(37)
                    ColumnsWidth(BinaryResources.GetInt(27)) = BinaryResources.GetInt(77)

                    ' The grid is (column, row). The row bound nbStrato + GetInt(3) leaves room
                    ' for the last data row, which is written at index nbStrato + GetInt(3) when i
                    ' reaches nbStrato.
                    ReDim StrataHeading(BinaryResources.GetInt(28) - 1, nbStrato + BinaryResources.GetInt(3))

                    'row1
                    StrataHeading(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62959)
                    ' This block fills the header row at index GetInt(1), and the block after it
                    ' fills row GetInt(0). The header texts are fixed decoded strings and do not
                    ' depend on any layer.
                    StrataHeading(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58300)
                    StrataHeading(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59775)
                    StrataHeading(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60453)
                    StrataHeading(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58247)
                    StrataHeading(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62234)
                    StrataHeading(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63146)
                    StrataHeading(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58885)
                    StrataHeading(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59893)
                    StrataHeading(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60435)
                    StrataHeading(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63454)
                    StrataHeading(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58954)
                    StrataHeading(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59748)
                    StrataHeading(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63669)
                    StrataHeading(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58785)
                    StrataHeading(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58829)
                    StrataHeading(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62591)


                    'row2
                    StrataHeading(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57962)
                    ' Headers that carry a unit place the unit string from GeneralInfo between two
                    ' decoded pieces. A change to the unit setting therefore changes the header
                    ' text without any edit here.
                    StrataHeading(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().UnitWeightUnit & TextDecoder.Decode("", 63465)
                    StrataHeading(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().UnitWeightUnit & TextDecoder.Decode("", 63465)
                    StrataHeading(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59699)
                    ' The columns at GetInt(15) and GetInt(16) both take StressUnit, and the
                    ' column at GetInt(19) takes ModulusUnit below, using the same wrapping as the
                    ' unit-weight headers.
                    StrataHeading(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 63465)
                    StrataHeading(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 63465)
                    StrataHeading(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59699)
                    StrataHeading(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59699)
                    StrataHeading(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().ModulusUnit & TextDecoder.Decode("", 63465)
                    StrataHeading(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57962)
                    StrataHeading(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59459)
                    StrataHeading(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59459)
                    StrataHeading(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59459)
                    StrataHeading(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59459)
                    ' The columns at GetInt(25) and GetInt(27) get an empty second header. The
                    ' GetInt(27) column's data cells also stay empty and are coloured after the
                    ' table is built.
                    StrataHeading(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = ""
                    StrataHeading(BinaryResources.GetInt(26), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58581)
                    StrataHeading(BinaryResources.GetInt(27), BinaryResources.GetInt(0)) = ""

                    ' Each pass handles one listed layer. StratoNum(i) picks the Sleeves entry,
                    ' and its values go into grid row i + GetInt(3), below the header rows.
                    For i = BinaryResources.GetInt(1) To nbStrato
                        ' idStrato indexes Project3D.Sleeves directly. Every value in StratoNum
                        ' must be a valid index into Sleeves, or the exception reaches the Catch
                        ' and the whole section becomes Nothing.
                        idStrato = StratoNum(i)
                        StrataHeading(BinaryResources.GetInt(1), i + BinaryResources.GetInt(3)) = CountryLookup.Project3D.Sleeves(idStrato).Name
                        ' Numeric cells are rounded with Math.Round to GetInt(3) decimal places
                        ' and then converted with ToString. The decimal separator therefore
                        ' follows the current culture.
                        StrataHeading(BinaryResources.GetInt(0), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).UnitWeightTotal, BinaryResources.GetInt(3)).ToString
                        StrataHeading(BinaryResources.GetInt(3), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).UnitWeightDry, BinaryResources.GetInt(3)).ToString
                        StrataHeading(BinaryResources.GetInt(2), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).FrictionAngle, BinaryResources.GetInt(3)).ToString
                        StrataHeading(BinaryResources.GetInt(15), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).Cohesion, BinaryResources.GetInt(3)).ToString
                        ' The next three cells hold real values only when the layer's SoilType
                        ' equals GetInt(0). Any other soil type gets the same decoded placeholder
                        ' in all three cells, so none of them is left unassigned.
                        If CountryLookup.Project3D.Sleeves(idStrato).SoilType = BinaryResources.GetInt(0) Then
                            StrataHeading(BinaryResources.GetInt(16), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).UndrainedShearStrength, BinaryResources.GetInt(3)).ToString
                            StrataHeading(BinaryResources.GetInt(17), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).FRpeak, BinaryResources.GetInt(3)).ToString
                            StrataHeading(BinaryResources.GetInt(18), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).ConstantVolumeFrictionAngle, BinaryResources.GetInt(3)).ToString
                        Else
                            StrataHeading(BinaryResources.GetInt(16), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58176)
                            StrataHeading(BinaryResources.GetInt(17), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58176)
                            StrataHeading(BinaryResources.GetInt(18), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58176)
                        End If
                        ' The modulus, its ratio and the two Rankine coefficients are printed for
                        ' every soil type, with no branch.
                        StrataHeading(BinaryResources.GetInt(19), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).ElasticModulus, BinaryResources.GetInt(3)).ToString
                        StrataHeading(BinaryResources.GetInt(20), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).EurRatio, BinaryResources.GetInt(3)).ToString
                        StrataHeading(BinaryResources.GetInt(21), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).RankineActiveCoefficient, BinaryResources.GetInt(3)).ToString
                        StrataHeading(BinaryResources.GetInt(22), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).RankinePassiveCoefficient, BinaryResources.GetInt(3)).ToString
                        ' The same SoilType test decides whether the two constant-volume
                        ' coefficients are printed or replaced by the placeholder.
                        If CountryLookup.Project3D.Sleeves(idStrato).SoilType = BinaryResources.GetInt(0) Then
                            StrataHeading(BinaryResources.GetInt(23), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).ActiveCoefficientCv, BinaryResources.GetInt(3)).ToString
                            StrataHeading(BinaryResources.GetInt(24), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).PassiveCoefficientCv, BinaryResources.GetInt(3)).ToString
                        Else
                            StrataHeading(BinaryResources.GetInt(23), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58176)
                            StrataHeading(BinaryResources.GetInt(24), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58176)
                        End If
                        ' UseInVariation is printed through its own ToString, without any
                        ' rounding.
                        StrataHeading(BinaryResources.GetInt(25), i + BinaryResources.GetInt(3)) = CountryLookup.Project3D.Sleeves(idStrato).UseInVariation.ToString

                        ' Model values 0 to 3 each map to a decoded label. A Model outside that
                        ' range matches no Case and leaves this cell unassigned.
                        Select Case CountryLookup.Project3D.Sleeves(idStrato).Model
                            Case 0
                                StrataHeading(BinaryResources.GetInt(26), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62867)
                            Case 1
                                StrataHeading(BinaryResources.GetInt(26), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60729)
                            Case 2
                                StrataHeading(BinaryResources.GetInt(26), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57777)
                            Case 3
                                StrataHeading(BinaryResources.GetInt(26), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59806)
                        End Select

                        ' This cell is given empty text so that only the background colour set
                        ' after addTable shows in it.
                        StrataHeading(BinaryResources.GetInt(27), i + BinaryResources.GetInt(3)) = ""
                    Next
                    .addSpace(BinaryResources.GetInt(15))
                    ' addTable returns the built table, which is kept so its cells can be reached
                    ' by row and column below. The last argument is the Boolean result of
                    ' comparing a fetched integer with zero.
                    Dim Betoncini = .addTable(BinaryResources.GetInt(1), ColumnsWidth, StrataHeading, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    ' Table row r reads StratoNum(r - GetInt(3)). The fill loop used the same
                    ' mapping (row i + GetInt(3) holds StratoNum(i)), so each colour lands in the
                    ' same row as its layer's name.
                    For i = BinaryResources.GetInt(3) To nbStrato + BinaryResources.GetInt(3)
                        ' The colour comes from the Sleeves entry's Color property and is applied
                        ' as the background of the cell left empty in the fill loop.
                        Betoncini.Rows(i).Cells(BinaryResources.GetInt(27)).BackColor = CountryLookup.Project3D.Sleeves(StratoNum(i - BinaryResources.GetInt(3))).Color
                    Next
                    .addSpace(BinaryResources.GetInt(3))


                    'tabella 2
                    ReDim Preserve ColumnsWidth(BinaryResources.GetInt(23) - 1)
                    ' The second table reuses ColumnsWidth after ReDim Preserve resized it to a
                    ' GetInt(23) - 1 upper bound. Preserve keeps the entries that still fit, and
                    ' these assignments then overwrite the indexes they name with the second
                    ' table's widths.
                    ColumnsWidth(BinaryResources.GetInt(1)) = BinaryResources.GetInt(334)
                    ColumnsWidth(BinaryResources.GetInt(0)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(3)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(2)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(15)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(16)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(17)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(18)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(19)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(20)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(21)) = BinaryResources.GetInt(260)
                    ColumnsWidth(BinaryResources.GetInt(22)) = BinaryResources.GetInt(260)

                    ' ReDim without Preserve creates a new, empty grid. It has the second table's
                    ' column count and the same row span as before, so no first-table text carries
                    ' into this table.
                    ReDim StrataHeading(BinaryResources.GetInt(23) - 1, nbStrato + BinaryResources.GetInt(3))

                    'row1
                    StrataHeading(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62959)
                    ' The second table keeps the same layout as the first: this block fills header
                    ' row GetInt(1), and the next block fills row GetInt(0).
                    StrataHeading(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61967)
                    StrataHeading(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57636)
                    StrataHeading(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61192)
                    StrataHeading(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62411)
                    StrataHeading(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58009)
                    StrataHeading(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61666)
                    StrataHeading(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58823)
                    StrataHeading(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61717)
                    StrataHeading(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61984)
                    StrataHeading(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63679)
                    StrataHeading(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59030)


                    'row2
                    StrataHeading(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57962)
                    StrataHeading(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58459)
                    StrataHeading(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57746)
                    StrataHeading(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57746)
                    StrataHeading(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61205)
                    StrataHeading(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61205)
                    StrataHeading(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62018)
                    StrataHeading(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62018)
                    StrataHeading(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 63465)
                    StrataHeading(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 63465)
                    ' The force-per-length header combines ForceUnit and LengthUnit from
                    ' GeneralInfo with three decoded pieces.
                    StrataHeading(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().ForceUnit & TextDecoder.Decode("", 62366) & CountryLookup.GeneralInfo().LengthUnit & TextDecoder.Decode("", 63274)
                    StrataHeading(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62573) & CountryLookup.GeneralInfo().Pigment & TextDecoder.Decode("", 63465)

                    ' The row mapping is the same as in the first table: layer StratoNum(i) goes
                    ' to row i + GetInt(3).
                    For i = BinaryResources.GetInt(1) To nbStrato
                        idStrato = StratoNum(i)
                        StrataHeading(BinaryResources.GetInt(1), i + BinaryResources.GetInt(3)) = CountryLookup.Project3D.Sleeves(idStrato).Name
                        ' The Poisson ratio, normalised OCR, Ks_Nails and PL are rounded to
                        ' GetInt(3) decimal places, while the other numeric cells in this table
                        ' use GetInt(2).
                        StrataHeading(BinaryResources.GetInt(0), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).PoissonRatio, BinaryResources.GetInt(3)).ToString
                        ' MinK and MinSh are printed only for SoilType GetInt(0). Other soil types
                        ' get a placeholder decoded from a different key than the first table's
                        ' placeholder.
                        If CountryLookup.Project3D.Sleeves(idStrato).SoilType = BinaryResources.GetInt(0) Then
                            StrataHeading(BinaryResources.GetInt(3), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).MinK, BinaryResources.GetInt(2)).ToString
                            StrataHeading(BinaryResources.GetInt(2), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).MinSh, BinaryResources.GetInt(2)).ToString
                        Else
                            StrataHeading(BinaryResources.GetInt(3), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61205)
                            StrataHeading(BinaryResources.GetInt(2), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61205)
                        End If
                        StrataHeading(BinaryResources.GetInt(15), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).KoNormallyConsolidated, BinaryResources.GetInt(2)).ToString
                        StrataHeading(BinaryResources.GetInt(16), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).NormalisedOcr, BinaryResources.GetInt(3)).ToString
                        ' Coefh and Coefv depend on Model rather than SoilType. Only a Model equal
                        ' to GetInt(0) prints them.
                        If CountryLookup.Project3D.Sleeves(idStrato).Model = BinaryResources.GetInt(0) Then
                            StrataHeading(BinaryResources.GetInt(17), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).Coefh, BinaryResources.GetInt(2)).ToString
                            StrataHeading(BinaryResources.GetInt(18), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).Coefv, BinaryResources.GetInt(2)).ToString
                        Else
                            StrataHeading(BinaryResources.GetInt(17), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61205)
                            StrataHeading(BinaryResources.GetInt(18), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61205)
                        End If
                        StrataHeading(BinaryResources.GetInt(19), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).Bond, BinaryResources.GetInt(2)).ToString
                        StrataHeading(BinaryResources.GetInt(20), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).BondNails, BinaryResources.GetInt(2)).ToString
                        StrataHeading(BinaryResources.GetInt(21), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).Ks_Nails, BinaryResources.GetInt(3)).ToString
                        ' PL is printed only when it is strictly greater than the fetched
                        ' threshold. A PL equal to or below it shows the placeholder instead.
                        If CountryLookup.Project3D.Sleeves(idStrato).PL > BinaryResources.GetDouble(8) Then
                            StrataHeading(BinaryResources.GetInt(22), i + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.Project3D.Sleeves(idStrato).PL, BinaryResources.GetInt(3)).ToString
                        Else
                            StrataHeading(BinaryResources.GetInt(22), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61205)
                        End If
                    Next

                    ' The returned table is not kept here, because no cells of the second table
                    ' are recoloured.
                    .addTable(BinaryResources.GetInt(1), ColumnsWidth, StrataHeading, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                    .addSpace(BinaryResources.GetInt(3))


                    ' The closing text uses the same first key as the title and intro, with its
                    ' own second key.
                    .addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 59756), TextDecoder.Decode("", 59923)), BodyFont)

                End With
                ' getReport turns everything appended to Page into the XtraReport that is
                ' returned.
                Return Page.getReport
            Catch ex As Exception
                ' The exception is discarded. Nothing is the only sign of failure the caller
                ' receives.
                Return Nothing
            End Try
        End Function

    End Class
End Module
