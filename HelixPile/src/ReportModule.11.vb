Partial Friend Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds the tieback summary report. It adds a bordered title line, an intro text block,
        ''' one table with a column per tieback property and a row per tieback used in the design
        ''' sections, and a closing text block. Any exception inside makes the method return Nothing
        ''' instead of a report, including the one thrown on purpose when the used-tieback lookup
        ''' fails, so callers must check for Nothing.
        ''' </summary>
        Public Shared Function tiebacks() As DevExpress.XtraReports.UI.XtraReport
            Dim creator As New Reports.XtraReportBuilder
            Try
                Dim upperBound As Integer
                upperBound = CountryLookup.Project3D.Slots.GetUpperBound(BinaryResources.GetInt(1))
                Dim maxTiebacks() As Integer
                Dim maxL, maxR As String
                Dim widths() As Integer
                Dim tabd As String(,)
                Dim tiebackIndex As Integer
                Dim index As Integer
                Dim ds As SummaryTableBuilder.DesignSection() = CountryLookup.DesignSections()
                ' UsedTiebacksInAllDesignSections fills maxTiebacks with the indices into
                ' Project3D.Slots of the tiebacks to list. A False result throws, and the catch
                ' below turns that into a Nothing report.
                If Not Calculations.UsedTiebacksInAllDesignSections(ds, maxTiebacks) Then
                    Throw New Exception
                End If
                ' The row count now comes from maxTiebacks rather than from all slots, so tieback
                ' slots that no design section uses never get a row.
                upperBound = maxTiebacks.GetUpperBound(BinaryResources.GetInt(1))
                ' The title line's size values come from BinaryResources and its text from the
                ' tieback section of TextBlocks. The border side mask and width are then set on
                ' the control that addLine returns.
                With creator.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340),
                         TextBlocks.getBlock(TextDecoder.Decode("", 59935), TextDecoder.Decode("", 63638)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                creator.addSpace(BinaryResources.GetInt(15))
                creator.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 59935), TextDecoder.Decode("", 60278)), BodyFont)
                ' maxL and maxR are two config texts. The last column shows one of them for each
                ' tieback, and its units cell shows both joined by a separator text.
                maxL = SelectConfigTextByIndex(BinaryResources.GetInt(349))
                maxR = SelectConfigTextByIndex(BinaryResources.GetInt(1537))
                ' widths holds one width per table column. Its length, sized from GetInt(27),
                ' matches the first dimension of tabd, because addTable pairs each width with the
                ' column at the same index.
                ReDim widths(BinaryResources.GetInt(27) - 1)
                widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(54)
                widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(80)
                widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(80)
                widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(80)
                widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(80)
                widths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(17)) = BinaryResources.GetInt(80)
                widths(BinaryResources.GetInt(18)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(19)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(20)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(21)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(22)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(23)) = BinaryResources.GetInt(54)
                widths(BinaryResources.GetInt(24)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(25)) = BinaryResources.GetInt(37)
                widths(BinaryResources.GetInt(26)) = BinaryResources.GetInt(304)
                ' tabd is indexed (column, row). The two header rows sit at row slots GetInt(1)
                ' and GetInt(0), and tieback rows start at the offset GetInt(3), so the row
                ' dimension reserves space for upperBound plus those slots.
                ReDim tabd(BinaryResources.GetInt(27) - 1, upperBound + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1)
                ' First header row: one caption text per column.
                tabd(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58612)
                tabd(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61132)
                tabd(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57507)
                tabd(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59605)
                tabd(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57675)
                tabd(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57828)
                tabd(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60570)
                tabd(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61870)
                tabd(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62792)
                tabd(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57877)
                tabd(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58096)
                tabd(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58542)
                tabd(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62491)
                tabd(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58712)
                tabd(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61139)
                tabd(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60588)
                ' Second header row: unit labels built by wrapping a GeneralInfo unit field in the
                ' same prefix and suffix texts. Columns with no unit get an empty cell or a fixed
                ' text.
                tabd(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                tabd(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().m & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().m & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().d & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60859)
                tabd(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().d & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().h & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().m & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().b & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().b & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().q & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = ""
                tabd(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = ""
                tabd(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().b & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62484) & CountryLookup.GeneralInfo().b & TextDecoder.Decode("", 58019)
                tabd(BinaryResources.GetInt(26), BinaryResources.GetInt(0)) = maxL & TextDecoder.Decode("", 60224) & maxR
                ' Each pass writes the row for one used tieback. maxTiebacks(index) maps the row
                ' to its slot in Project3D.Slots, and each numeric property is rounded to its own
                ' digit count before being turned into text.
                For index = BinaryResources.GetInt(1) To upperBound Step BinaryResources.GetInt(0)
                    tiebackIndex = maxTiebacks(index)
                    tabd(BinaryResources.GetInt(1), index + BinaryResources.GetInt(3)) =
                        CountryLookup.Project3D.Slots(tiebackIndex).Name
                    tabd(BinaryResources.GetInt(0), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).YieldStrength, BinaryResources.GetInt(3)).ToString
                    tabd(BinaryResources.GetInt(3), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).ConcreteStrength, BinaryResources.GetInt(3)).ToString
                    tabd(BinaryResources.GetInt(2), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Dfix, BinaryResources.GetInt(2)).ToString
                    tabd(BinaryResources.GetInt(15), index + BinaryResources.GetInt(3)) =
                        CountryLookup.Project3D.Slots(tiebackIndex).Nstrands.ToString
                    tabd(BinaryResources.GetInt(16), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Dinternal, BinaryResources.GetInt(2)).ToString
                    tabd(BinaryResources.GetInt(17), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Afree, BinaryResources.GetInt(3)).ToString
                    tabd(BinaryResources.GetInt(18), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Efree, BinaryResources.GetInt(3)).ToString
                    tabd(BinaryResources.GetInt(19), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Fall, BinaryResources.GetInt(0)).ToString
                    tabd(BinaryResources.GetInt(20), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Fmax, BinaryResources.GetInt(0)).ToString
                    ' The pressure cell holds the rounded pressure only for pressured tiebacks.
                    ' All others get a fixed placeholder text, so this column is always filled.
                    If CountryLookup.Project3D.Slots(tiebackIndex).IsPressured Then
                        tabd(BinaryResources.GetInt(21), index + BinaryResources.GetInt(3)) =
                            Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).Pressure, BinaryResources.GetInt(3)).ToString
                    Else
                        tabd(BinaryResources.GetInt(21), index + BinaryResources.GetInt(3)) =
                            TextDecoder.Decode("", 60449)
                    End If
                    tabd(BinaryResources.GetInt(22), index + BinaryResources.GetInt(3)) =
                        Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).GeoSafetyFactor, BinaryResources.GetInt(0)).ToString
                    ' The raw UserGeoCap flag is printed as text. The same flag then decides
                    ' whether the two GEO force columns hold values.
                    tabd(BinaryResources.GetInt(23), index + BinaryResources.GetInt(3)) =
                        CountryLookup.Project3D.Slots(tiebackIndex).UserGeoCap.ToString
                    ' FallGEO and FmaxGEO are shown only when UserGeoCap is True. Otherwise both
                    ' cells get the same placeholder text that the pressure column uses.
                    If CountryLookup.Project3D.Slots(tiebackIndex).UserGeoCap Then
                        tabd(BinaryResources.GetInt(24), index + BinaryResources.GetInt(3)) =
                            Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).FallGEO, BinaryResources.GetInt(0)).ToString
                        tabd(BinaryResources.GetInt(25), index + BinaryResources.GetInt(3)) =
                            Math.Round(CountryLookup.Project3D.Slots(tiebackIndex).FmaxGEO, BinaryResources.GetInt(0)).ToString
                    Else
                        tabd(BinaryResources.GetInt(24), index + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60449)
                        tabd(BinaryResources.GetInt(25), index + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60449)
                    End If
                    ' IIf picks maxL when UseWire is True and maxR otherwise. For example, a slot
                    ' with UseWire False prints maxR in its last cell.
                    tabd(BinaryResources.GetInt(26), index + BinaryResources.GetInt(3)) = CStr(IIf(CountryLookup.Project3D.Slots(tiebackIndex).UseWire, maxL, maxR))
                Next index
                ' Emits the table with the widths above, a border side mask, TableFont and a
                ' resource value. The last argument is a Boolean made by comparing a resource
                ' value with zero.
                creator.addTable(BinaryResources.GetInt(1), widths, tabd, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                ' Closing text, read from the same tieback section of TextBlocks as the title and
                ' intro.
                creator.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 59935), TextDecoder.Decode("", 60634)), BodyFont)
                Return creator.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class
End Module
