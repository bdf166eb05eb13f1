Partial Module ReportModule

    Partial Public Class ReportBuilder


        ''' <summary>
        ''' Builds the seismic design coefficient report for one design section: a bordered title, a
        ''' heading, then a table with one row per stage of that section, and a closing line. The
        ''' whole body is inside Try, so any failure (for example a sectionIndex outside
        ''' CountryLookup.DesignSections) makes the function return Nothing instead of a partial
        ''' report, and callers must check for Nothing.
        ''' </summary>
        Public Shared Function seismic(ByVal sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Try

                Dim Rd As New Reports.XtraReportBuilder
                ' addLine returns the label it placed, so the label is kept here to set its border
                ' and border width after it has been added.
                Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = Rd.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("لیست محاسبه ضرایب طراحی لرزه ای", "seismicDesignCoefficients"), TitleFont)
                titleLabel.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                Rd.addSpace(BinaryResources.GetInt(15))

                Rd.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("شماره مرحله", "stage number"), BodyFont)

                ' An out-of-range sectionIndex throws here, and the Catch below turns that into a
                ' Nothing result.
                Dim designSection = CountryLookup.DesignSections(sectionIndex)


                ' The start and end of this loop are the same expression, so for any nonzero step
                ' the table block below is emitted once per call.
                For C As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(1) Step BinaryResources.GetInt(0)

                    Dim myStages As List(Of StageListHelpers.StageSettings) = designSection.Stages
                    ' One width per table column. The same index expressions are used as data's
                    ' first dimension, so a new column also needs header cells and a value in
                    ' every stage row.
                    Dim columnsWidth(BinaryResources.GetInt(18) - 1) As Integer
                    columnsWidth(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                    columnsWidth(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
                    columnsWidth(BinaryResources.GetInt(3)) = BinaryResources.GetInt(364)
                    columnsWidth(BinaryResources.GetInt(2)) = BinaryResources.GetInt(364)
                    columnsWidth(BinaryResources.GetInt(15)) = BinaryResources.GetInt(364)
                    columnsWidth(BinaryResources.GetInt(16)) = BinaryResources.GetInt(364)
                    columnsWidth(BinaryResources.GetInt(17)) = BinaryResources.GetInt(45)
                    ' data is indexed (column, row). The first dimension matches columnsWidth. The
                    ' second holds the two header rows plus the stage rows, and stage y lands in
                    ' row y + BinaryResources.GetInt(3).
                    Dim data(BinaryResources.GetInt(18) - 1, myStages.Count - BinaryResources.GetInt(0) + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) As String

                    ' First header row: one caption per column, in the same column order as the
                    ' widths above.
                    data(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "stage number"
                    data(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Active"
                    data(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "displacement method"
                    data(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "base acceleration coefficient"
                    data(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "yield force coefficient"
                    data(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "amplitude of displacement factor"
                    data(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "code"


                    ' Second header row, with a sub-caption per column; the amplitude column is
                    ' left blank here.
                    data(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "stage number"
                    data(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "need for analysis"
                    data(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = "displacement method"
                    data(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = "base acceleration coefficient"
                    data(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = "yield force coefficient"
                    data(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = ""
                    data(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = "code"


                    ' Walks the stages by list position and prints that position as the stage
                    ' number, so the table's numbering follows list order.
                    For y As Integer = BinaryResources.GetInt(1) To myStages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        data(BinaryResources.GetInt(1), y + BinaryResources.GetInt(3)) = y.ToString

                        ' EQ_Use alone decides whether this stage's row reads Active or deactive.
                        If myStages(y).EQ_Use Then
                            data(BinaryResources.GetInt(0), y + BinaryResources.GetInt(3)) = "Active"
                        Else
                            data(BinaryResources.GetInt(0), y + BinaryResources.GetInt(3)) = "deactive"
                        End If

                        ' Only EQ_Method values 0 to 3 have a label; any other value leaves this
                        ' cell as Nothing.
                        Select Case myStages(y).EQ_Method
                            Case 0
                                data(BinaryResources.GetInt(3), y + BinaryResources.GetInt(3)) = "constant displacement"
                            Case 1
                                data(BinaryResources.GetInt(3), y + BinaryResources.GetInt(3)) = "modification of dis"
                            Case 2
                                data(BinaryResources.GetInt(3), y + BinaryResources.GetInt(3)) = "manual"
                            Case 3
                                data(BinaryResources.GetInt(3), y + BinaryResources.GetInt(3)) = "Code"
                        End Select

                        ' The three coefficients are rounded to BinaryResources.GetInt(15) decimal
                        ' places before conversion to text, so the table shows rounded figures
                        ' rather than the stored values.
                        data(BinaryResources.GetInt(2), y + BinaryResources.GetInt(3)) = Math.Round(myStages(y).EQ_ax, BinaryResources.GetInt(15)).ToString
                        data(BinaryResources.GetInt(15), y + BinaryResources.GetInt(3)) = Math.Round(myStages(y).EQ_az, BinaryResources.GetInt(15)).ToString
                        data(BinaryResources.GetInt(16), y + BinaryResources.GetInt(3)) = Math.Round(myStages(y).EQ_B, BinaryResources.GetInt(15)).ToString


                        ' A code name is shown only when EQ_Method equals this value. For example,
                        ' a stage with EQ_CodeIndex 2 prints BHRC12 under that method but user
                        ' defined under any other method, whatever its code index. An EQ_CodeIndex
                        ' outside 0 to 4 leaves the cell Nothing.
                        If myStages(y).EQ_Method = BinaryResources.GetInt(3) Then
                            Select Case myStages(y).EQ_CodeIndex
                                Case 0
                                    data(BinaryResources.GetInt(17), y + BinaryResources.GetInt(3)) = "BHCC2800"
                                Case 1
                                    data(BinaryResources.GetInt(17), y + BinaryResources.GetInt(3)) = "BHRC6"
                                Case 2
                                    data(BinaryResources.GetInt(17), y + BinaryResources.GetInt(3)) = "BHRC12"
                                Case 3
                                    data(BinaryResources.GetInt(17), y + BinaryResources.GetInt(3)) = "BHRC21"
                                Case 4
                                    data(BinaryResources.GetInt(17), y + BinaryResources.GetInt(3)) = "UFC"
                            End Select
                        Else
                            data(BinaryResources.GetInt(17), y + BinaryResources.GetInt(3)) = "user defined"
                        End If

                    Next


                    Rd.addSpace(BinaryResources.GetInt(15))


                    ' The caption above the table is read from configuration by index rather than
                    ' given as literal text.
                    Rd.addLine(BinaryResources.GetInt(27), SelectConfigTextByIndex(BinaryResources.GetInt(1585)), SectionFont)


                    ' Hands the filled array and the widths to the builder in one call, after
                    ' every stage row has been written; the border sides and row settings are
                    ' passed as configured values.
                    Rd.addTable(BinaryResources.GetInt(1), columnsWidth, data, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(3), CBool(BinaryResources.GetInt(0)))
                Next C



                ' The closing line marks the end of the seismic block in the assembled report.
                Rd.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("پایان", "end"), BodyFont)

                ' getReport is called only after the title, the heading, the table and the closing
                ' line are added, so the returned report holds the complete layout.
                seismic = Rd.getReport

            Catch ex As Exception
                seismic = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds a standalone report for one line load, which lineLoads embeds as a subreport. It
        ''' holds a header band with a name label, a permanent or temporary label, an optional wall
        ''' label and a per-stage table. thischoroo is used only as the number printed in the name
        ''' label. Any exception, including a missing configuration node, yields Nothing.
        ''' </summary>
        Private Shared Function lineLoadReport(ByRef p As Global.HelixPile.LineLoads.LineLoad, ByVal thischoroo As Integer) As DevExpress.XtraReports.UI.XtraReport

            Try

                Dim report As New DevExpress.XtraReports.UI.XtraReport()


                ' Every control goes into this one header band and is positioned by explicit Top
                ' offsets.
                Dim pageHeader As New DevExpress.XtraReports.UI.ReportHeaderBand()
                pageHeader.Height = BinaryResources.GetInt(1)


                ' startPore is the running vertical offset. Each control is placed at it, and it
                ' is then advanced by that control's height, so later controls stack below earlier
                ' ones without overlapping.
                Dim startPore As Integer = BinaryResources.GetInt(1)
                Dim lbl_Name As New DevExpress.XtraReports.UI.XRLabel()
                ' SelectSingleNode returns null when no node matches, so a missing configuration
                ' key throws on InnerText and the whole subreport becomes Nothing.
                lbl_Name.Text = ConfigNode.SelectSingleNode("line load Number ").InnerText + CStr(thischoroo) + "-L=" + CStr(p.XPosition)
                lbl_Name.Top = startPore
                lbl_Name.Left = BinaryResources.GetInt(27)
                lbl_Name.Height = BinaryResources.GetInt(27)
                lbl_Name.Width = BinaryResources.GetInt(861)
                lbl_Name.Font = SectionFont
                pageHeader.Controls.Add(lbl_Name)
                startPore += BinaryResources.GetInt(27)


                Dim lbl_loadNature As New DevExpress.XtraReports.UI.XRLabel()
                Dim isPermanent As Boolean = LoadTypeHelpers.LoadTypeCatalog.IsPermanent(p.Type)
                ' IIf evaluates both branches before choosing, so both the permanent and the
                ' temporary configuration nodes must exist even though only one text is shown.
                lbl_loadNature.Text = IIf(isPermanent, ConfigNode.SelectSingleNode("permanent line load").InnerText, ConfigNode.SelectSingleNode("temporary line load").InnerText)
                lbl_loadNature.Top = startPore
                lbl_loadNature.Left = BinaryResources.GetInt(1)
                lbl_loadNature.Height = BinaryResources.GetInt(25)
                lbl_loadNature.Width = BinaryResources.GetInt(340)
                lbl_loadNature.Font = BodyFont
                pageHeader.Controls.Add(lbl_loadNature)
                startPore += BinaryResources.GetInt(25)

                ' The wall label is optional, so the table's vertical position below differs by
                ' one label height depending on IsOnWall.
                If p.IsOnWall Then
                    Dim lbl_wallName As New DevExpress.XtraReports.UI.XRLabel()
                    lbl_wallName.Text = ConfigNode.SelectSingleNode("Connected to wall Number ").InnerText + CStr(p.WallIndex)
                    lbl_wallName.Top = startPore
                    lbl_wallName.Left = BinaryResources.GetInt(1)
                    lbl_wallName.Height = BinaryResources.GetInt(25)
                    lbl_wallName.Width = BinaryResources.GetInt(340)
                    lbl_wallName.Font = BodyFont
                    pageHeader.Controls.Add(lbl_wallName)
                    startPore += BinaryResources.GetInt(25)
                End If

                ' One width per table column; these index expressions are the same ones used for
                ' tabledata's first dimension.
                Dim widths(BinaryResources.GetInt(17) - 1) As Integer
                widths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                widths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
                widths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(295)
                widths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(295)
                widths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(295)
                widths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(295)

                ' The two status texts are read once and reused in the header row and in every
                ' stage row.
                Dim Active As String = ConfigNode.SelectSingleNode("Active").InnerText
                Dim unActive As String = ConfigNode.SelectSingleNode("Deactive").InnerText

                ' tabledata is indexed (column, row), with two header rows plus one row per entry
                ' of p.IsActive. The length of IsActive therefore sets how many stages this load
                ' shows.
                Dim tabledata(BinaryResources.GetInt(17) - 1, p.IsActive.Length + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
                tabledata(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Phase number"
                tabledata(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Analysis need"
                tabledata(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Case Name"
                tabledata(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "In length"
                tabledata(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "Pz"
                tabledata(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "Px"


                tabledata(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                ' The second header row combines the two status words and the unit names pan and c
                ' from CountryLookup.GeneralInfo.
                tabledata(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = Active + " at " + unActive
                tabledata(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = "Gravity " + CountryLookup.GeneralInfo().pan + " and seismic "
                tabledata(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = "Gravity " + CountryLookup.GeneralInfo().pan + " and seismic "
                tabledata(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = "Gravity " + CountryLookup.GeneralInfo().c + " and seismic "
                tabledata(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = "Gravity " + CountryLookup.GeneralInfo().c + " and seismic "

                ' For each stage index i, ZPositions, PxLoads and PzLoads are read at the same i.
                ' Each of those arrays must have at least as many entries as IsActive, or an index
                ' error aborts the subreport. XPosition does not vary with i, so every row repeats
                ' it.
                For i As Integer = BinaryResources.GetInt(1) To p.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    tabledata(BinaryResources.GetInt(1), i + BinaryResources.GetInt(3)) = i.ToString
                    tabledata(BinaryResources.GetInt(0), i + BinaryResources.GetInt(3)) = IIf(p.IsActive(i), Active, unActive)
                    tabledata(BinaryResources.GetInt(3), i + BinaryResources.GetInt(3)) = CStr(p.XPosition)
                    tabledata(BinaryResources.GetInt(2), i + BinaryResources.GetInt(3)) = CStr(p.ZPositions(i))
                    tabledata(BinaryResources.GetInt(15), i + BinaryResources.GetInt(3)) = CStr(p.PxLoads(i))
                    tabledata(BinaryResources.GetInt(16), i + BinaryResources.GetInt(3)) = CStr(p.PzLoads(i))
                Next
                ' createTable receives an explicit row count along with the widths, cell array,
                ' border sides, fonts and colors, and returns the built table control.
                Dim PointLoadTable = Reports.Utils.createTable(p.IsActive.Length + BinaryResources.GetInt(3), BinaryResources.GetInt(19), widths, tabledata, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), TableFont, Color.Black, BorderColor, GridColor, BinaryResources.GetInt(3), AccentColor)

                ' Placing the table at the final startPore keeps it below whichever labels were
                ' added.
                PointLoadTable.Top = BinaryResources.GetInt(1) + startPore
                PointLoadTable.Left = BinaryResources.GetInt(1)
                pageHeader.Controls.Add(PointLoadTable)


                ' The band is attached only after all of its controls are in place.
                report.Bands.Add(pageHeader)



                lineLoadReport = report

            Catch ex As Exception
                lineLoadReport = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds the line-load block for one design section: a bordered title, a heading, one
        ''' subreport per line load from lineLoadReport, and a closing line. Any exception returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function lineLoads(ByVal sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Try
                Dim Rd As New Reports.XtraReportBuilder
                Dim s = CountryLookup.DesignSections(sectionIndex)
                Dim loads As List(Of Global.HelixPile.LineLoads.LineLoad) = s.LineLoads

                Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = Rd.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("دسته خطبار های اعمال شده", "Active Line Loads"), TitleFont)
                titleLabel.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                Rd.addSpace(BinaryResources.GetInt(15))

                Rd.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("خطبار های اعمال شده", "Active Line Loads"), BodyFont)

                ' The loop index is passed as the printed load number, so loads are numbered by
                ' their position in s.LineLoads.
                For i As Integer = BinaryResources.GetInt(1) To loads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    ' lineLoadReport's result goes straight to addSubreport; it is Nothing
                    ' whenever that load's subreport failed to build.
                    Rd.addSubreport(BinaryResources.GetInt(1), lineLoadReport(loads(i), i))

                Next
                Rd.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("پایان خطبارهای اعمال شده", "End of Active Line Loads"), BodyFont)


                lineLoads = Rd.getReport
            Catch ex As Exception
                lineLoads = Nothing
            End Try

        End Function

    End Class


End Module
