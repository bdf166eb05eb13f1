' Builds the report sections of a design section printout, each as a separate XtraReport that a
' caller can combine. The public section builders all follow one pattern: a fresh
' XtraReportBuilder gets an underlined title, a small gap, and text blocks looked up in
' ReportContent by section key, then getReport hands back the result. The seismic and line load
' sections also read the project's design section at dsIndex and add tables built from its stages
' or loads. Each line load is laid out by lineLoadReport as its own band of labels and a table,
' which lineLoads nests as a subreport; surchargeReport builds the same kind of nested report for
' a surcharge. Every builder catches any exception and returns Nothing, so callers must allow for
' a missing section.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports
    Partial Class SubReport


#Region "Scope"
        ''' <summary>
        ''' Shows the shared section layout: the title spans 600 units from SECTION_TITLE_LEFT and
        ''' the body text starts at left 0.
        ''' </summary>
        Public Shared Function scope() As XtraReport
            Try
                Dim rep = New XtraReportBuilder

                With rep
                    ' addLine returns the label it placed, so its borders can be set afterwards to
                    ' draw the title underline.
                    Dim line = .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Scope", "title"), SECTION_TITLE_FONT)
                    line.Borders = BorderSide.Bottom
                    line.BorderWidth = 2
                    ' Leaves a 4 unit gap so the body text does not touch the 2 unit underline.
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("Scope", "text"), SECTION_TEXT_FONT)
                    Return rep.getReport
                End With

            Catch ex As Exception
                ' Any failure, such as a missing content block, gives Nothing rather than a
                ' partial report.
                Return Nothing
            End Try
        End Function
#End Region

#Region "References"
        Public Shared Function references() As XtraReport
            Try
                Dim rep = New XtraReportBuilder

                With rep
                    ' Same title, underline and body layout as scope, keyed on "References".
                    Dim line = .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("References", "title"), SECTION_TITLE_FONT)
                    line.Borders = BorderSide.Bottom
                    line.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("References", "text"), SECTION_TEXT_FONT)
                    Return rep.getReport
                End With

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "General Assumptions"
        Public Shared Function generalAssumptions() As XtraReport
            Try
                Dim rep = New XtraReportBuilder
                ' This is the only section in this module that starts with a page break, so
                ' General Assumptions always begins on a fresh page.
                rep.addPageBreak()
                With rep
                    Dim line = .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("GeneralAssumptions", "title"), SECTION_TITLE_FONT)
                    line.Borders = BorderSide.Bottom
                    line.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("GeneralAssumptions", "text"), SECTION_TEXT_FONT)
                    Return rep.getReport
                End With

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "Design Parameters"
        Public Shared Function designParameters() As XtraReport
            Try
                Dim rep = New XtraReportBuilder

                With rep
                    ' Same layout as scope, keyed on "DesignParameters".
                    Dim line = .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("DesignParameters", "title"), SECTION_TITLE_FONT)
                    line.Borders = BorderSide.Bottom
                    line.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("DesignParameters", "text"), SECTION_TEXT_FONT)
                    ' The legend block follows the body text directly, with no gap between them.
                    rep.addLines(0, ReportContent.getBlock("DesignParameters", "legend"), SECTION_TEXT_FONT)
                    Return rep.getReport
                End With

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "Seismic"
        ''' <summary>
        ''' dsIndex selects the entry in MOD_3D_Project.DesignSections; an index outside its range
        ''' throws, and the catch turns that into Nothing.
        ''' </summary>
        Public Shared Function seismic(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim rep = New XtraReportBuilder
                With rep

                    Dim line = .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Seismic", "title"), SECTION_TITLE_FONT)
                    line.Borders = BorderSide.Bottom
                    line.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("Seismic", "text"), SECTION_TEXT_FONT)

                    Dim d = MOD_3D_Project.DesignSections(dsIndex)
                    ' The range 0 To 0 runs the body exactly once, so exactly one stage table is
                    ' emitted.
                    For s = 0 To 0
                        Dim stg = d.Stages

                        ' One width per table column, seven in all, for a total of 580 units.
                        Dim cWidth = {80, 80, 80, 80, 80, 80, 100}
                        ' The array is indexed as (column, row): two header rows plus one row per
                        ' stage. With 3 stages it is 7 columns by 5 rows, and stages 0 to 2 land
                        ' in rows 2 to 4.
                        Dim txt(6, stg.Count - 1 + 2) As String
                        txt(0, 0) = "Stage"
                        txt(1, 0) = "Seismic g"
                        txt(2, 0) = "Method"
                        txt(3, 0) = "aX"
                        txt(4, 0) = "aY"
                        txt(5, 0) = "Beta"
                        txt(6, 0) = "Building Code Used"
                        txt(0, 1) = "Number"
                        txt(1, 1) = "Used"
                        txt(2, 1) = "Used"
                        txt(3, 1) = "(g)"
                        txt(4, 1) = "(g)"
                        txt(5, 1) = ""
                        txt(6, 1) = "(Name)"

                        ' Each stage i fills row i + 2, below the two header rows, and its own
                        ' index is printed as the stage number.
                        For i = 0 To stg.Count - 1
                            txt(0, i + 2) = i.ToString
                            If stg(i).EQ_Use Then
                                txt(1, i + 2) = "Yes"
                            Else
                                txt(1, i + 2) = "No"
                            End If
                            ' Method values other than 0 to 3 match no case and leave this cell
                            ' unset.
                            Select Case stg(i).EQ_Method
                                Case 0 'semirigid
                                    txt(2, i + 2) = "Semi-rigid wall with B"
                                Case 1
                                    txt(2, i + 2) = "Richards-Shi 1994"
                                Case 2 'building code
                                    txt(2, i + 2) = "Building Code"
                                Case 3 'user specified
                                    txt(2, i + 2) = "User Specified"
                            End Select
                            ' Values are rounded to 4 decimals and formatted with the current
                            ' culture, so 0.123456 prints as 0.1235.
                            txt(3, i + 2) = Math.Round(stg(i).EQ_ax, 4).ToString
                            txt(4, i + 2) = Math.Round(stg(i).EQ_az, 4).ToString
                            txt(5, i + 2) = Math.Round(stg(i).EQ_B, 4).ToString

                            ' A code name is shown only when the method is 2; every other method
                            ' gets "N/A". A code index outside 0 to 4 leaves the cell unset.
                            If stg(i).EQ_Method = 2 Then
                                Select Case stg(i).EQ_CodeIndex
                                    Case 0
                                        txt(6, i + 2) = "California"
                                    Case 1
                                        txt(6, i + 2) = "Massachussetts"
                                    Case 2
                                        txt(6, i + 2) = "New York City"
                                    Case 3 'IBC 2004
                                        txt(6, i + 2) = "IBC 2004"
                                    Case 4 'AASHTO 2004
                                        txt(6, i + 2) = "AASHTO 2004"
                                End Select
                            Else
                                txt(6, i + 2) = "N/A"
                            End If

                        Next
                        rep.addSpace(4)
                        ' The table caption is indented 16 units and comes from localized string
                        ' 394.
                        rep.addLine(16, lstr(394), TABLE_TITLE_FONT)
                        rep.addTable(0, cWidth, txt, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                    Next

                    ' The legend follows the table, so it explains the columns just shown.
                    rep.addLines(0, ReportContent.getBlock("Seismic", "legend"), SECTION_TEXT_FONT)

                    Return rep.getReport
                End With

            Catch ex As Exception
                Return Nothing
            End Try
        End Function


#End Region

#Region "LineLoads"
        ''' <summary>
        ''' Builds one line load's block directly from XtraReport parts. A single ReportHeaderBand
        ''' holds labels stacked by an absolute top offset, and the stage table goes under them.
        ''' </summary>
        Private Shared Function lineLoadReport(ByRef load As LineLoads.LineLoad, index As Integer) As XtraReport
            Try

                Dim rep = New XtraReport()
                Dim band = New ReportHeaderBand()
                band.Height = 0

                ' top accumulates the height of each label placed, so the next control starts just
                ' below the previous one.
                Dim top = 0
                Dim line = New XRLabel()
                ' The heading joins a localized prefix, the load's index and its X position. If a
                ' string node is missing, SelectSingleNode returns Nothing and reading InnerText
                ' throws, which the catch turns into a Nothing report.
                line.Text = strings.SelectSingleNode("Str259").InnerText & index & ": X = " & load.XPosition
                line.Top = top
                line.Left = 16
                line.Height = 16
                line.Width = 500
                line.Font = TABLE_TITLE_FONT
                band.Controls.Add(line)
                top += 16

                line = New XRLabel()
                ' IIf evaluates both arguments, so both localized strings are looked up even
                ' though only one is shown; either one missing makes the whole block fail.
                line.Text = IIf(LoadTypeHelpers.LoadTypeCatalog.IsPermanent(load.Type), strings.SelectSingleNode("Str260").InnerText, strings.SelectSingleNode("Str261").InnerText)
                line.Top = top
                line.Left = 0
                line.Height = SECTION_TEXT_HEIGHT
                line.Width = 600
                line.Font = SECTION_TEXT_FONT
                band.Controls.Add(line)
                top += SECTION_TEXT_HEIGHT

                ' The wall line appears only for loads on a wall and only then advances top.
                If load.IsOnWall Then
                    line = New XRLabel()
                    line.Text = strings.SelectSingleNode("Str262").InnerText & load.WallIndex
                    line.Top = top
                    line.Left = 0
                    line.Height = SECTION_TEXT_HEIGHT
                    line.Width = 600
                    line.Font = SECTION_TEXT_FONT
                    band.Controls.Add(line)
                    top += SECTION_TEXT_HEIGHT
                End If

                ' Six widths for the six columns, totalling 440 units.
                Dim colWidth = {80, 80, 70, 70, 70, 70}


                ' The active and inactive words fill the Active column and are joined with a slash
                ' as that column's unit row.
                Dim valida = strings.SelectSingleNode("Str263").InnerText
                Dim invalida = strings.SelectSingleNode("Str264").InnerText

                ' Rows are sized from IsActive: two header rows plus one per stage. ZPositions,
                ' PxLoads and PzLoads are read with the same stage index, so each needs at least
                ' as many entries as IsActive. Four stages give 6 columns by 6 rows.
                Dim cells(5, load.IsActive.Length + 1) As String
                cells(0, 0) = "Stage No"
                cells(1, 0) = "Active"
                cells(2, 0) = "X"
                cells(3, 0) = "Z"
                cells(4, 0) = "Px"
                cells(5, 0) = "Py"
                cells(0, 1) = ""
                cells(1, 1) = valida & "/" & invalida
                cells(2, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
                cells(3, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
                cells(4, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"
                cells(5, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"

                ' GetUpperBound(0) is Length - 1, so every IsActive entry gets a row.
                For i = 0 To load.IsActive.GetUpperBound(0)
                    cells(0, i + 2) = i.ToString

                    cells(1, i + 2) = IIf(load.IsActive(i), valida, invalida)
                    ' A line load has a single X, so the same value is repeated on every stage row
                    ' while Z and the two load components vary by stage.
                    cells(2, i + 2) = load.XPosition
                    cells(3, i + 2) = load.ZPositions(i)
                    cells(4, i + 2) = load.PxLoads(i)
                    cells(5, i + 2) = load.PzLoads(i)
                Next
                ' The row count passed in, Length + 2, matches the array's row dimension, so
                ' header and stage rows are all drawn.
                Dim t = Utils.createTable(load.IsActive.Length + 2, 8, colWidth, cells, BorderSide.All, TABLE_FONT, Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
                ' The table starts below the labels. With a wall line, that is 16 plus two
                ' SECTION_TEXT_HEIGHT steps.
                t.Top = 0 + top
                t.Left = 0
                band.Controls.Add(t)
                rep.Bands.Add(band)
                Return rep

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads the LineLoads of the selected design section and nests one lineLoadReport per load
        ''' between the intro text and the legend.
        ''' </summary>
        Public Shared Function lineLoads(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim rep = New XtraReportBuilder
                Dim d = MOD_3D_Project.DesignSections(dsIndex)

                Dim loads = d.LineLoads

                With rep
                    Dim line = .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("LineLoads", "title"), SECTION_TITLE_FONT)
                    line.Borders = BorderSide.Bottom
                    line.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("LineLoads", "text"), SECTION_TEXT_FONT)

                    For i = 0 To loads.Count - 1
                        ' The loop index is passed as the load number, so headings count from 0 in
                        ' list order.
                        rep.addSubreport(0, lineLoadReport(loads(i), i))
                    Next
                    ' The legend comes after all the load blocks, not after each one.
                    rep.addLines(0, ReportContent.getBlock("LineLoads", "legend"), SECTION_TEXT_FONT)

                    Return rep.getReport
                End With

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "surcharge"
        ''' <summary>
        ''' Lays out a surcharge the same way lineLoadReport lays out a line load, but the surcharge
        ''' spans X1 to X2 and its per-stage values come from the Stages collection instead of
        ''' parallel arrays.
        ''' </summary>
        Private Shared Function surchargeReport(ByRef load As SurchargeCalculations.Surcharge, index As Integer) As XtraReport
            Try

                Dim rep = New XtraReport()
                Dim band = New ReportHeaderBand()
                band.Height = 0

                Dim top = 0
                Dim line = New XRLabel()
                ' The heading shows the index and both ends of the surcharge. A missing localized
                ' node throws here and yields Nothing.
                line.Text = strings.SelectSingleNode("Str265").InnerText & index & ": X1 = " & load.X1 & ", X2 = " & load.X2
                line.Top = top
                line.Left = 16
                line.Height = 16
                line.Width = 500
                line.Font = TABLE_TITLE_FONT
                band.Controls.Add(line)
                top += 16

                line = New XRLabel()
                ' The permanent flag is read straight from the surcharge, whereas line loads
                ' derive it from their type through LoadTypeCatalog.
                line.Text = IIf(load.IsPermanent, strings.SelectSingleNode("Str266").InnerText, strings.SelectSingleNode("Str267").InnerText)
                line.Top = top
                line.Left = 0
                line.Height = SECTION_TEXT_HEIGHT
                line.Width = 600
                line.Font = SECTION_TEXT_FONT
                band.Controls.Add(line)
                top += SECTION_TEXT_HEIGHT

                If load.IsOnWall Then
                    line = New XRLabel()
                    line.Text = strings.SelectSingleNode("Str268").InnerText & load.WallIndex
                    line.Top = top
                    line.Left = 0
                    line.Height = SECTION_TEXT_HEIGHT
                    line.Width = 600
                    line.Font = SECTION_TEXT_FONT
                    band.Controls.Add(line)
                    top += SECTION_TEXT_HEIGHT
                End If

                ' Ten widths totalling 620 units, which is wider than the 600 unit labels above
                ' the table.
                Dim colWidth = {70, 70, 60, 60, 60, 60, 60, 60, 60, 60}
                Dim valida = strings.SelectSingleNode("Str263").InnerText
                Dim invalida = strings.SelectSingleNode("Str264").InnerText

                ' Ten columns match the ten widths in colWidth. Rows are two header rows plus one
                ' per entry in Stages, so the stage count here comes from Stages.
                Dim cells(9, load.Stages.Count + 1) As String
                cells(0, 0) = "Stage No"
                cells(1, 0) = "Active"
                cells(2, 0) = "X1"
                cells(3, 0) = "Z1"
                cells(4, 0) = "qX1"
                cells(5, 0) = "qZ1"
                cells(6, 0) = "X2"
                cells(7, 0) = "Z2"
                cells(8, 0) = "qX2"
                cells(9, 0) = "qZ2"
                cells(0, 1) = ""
                cells(1, 1) = valida & "/" & invalida
                cells(2, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
                cells(3, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
                cells(4, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"
                cells(5, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"
                cells(6, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
                cells(7, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
                cells(8, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"
                cells(9, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"


                ' Stage i fills row i + 2, after the two header rows.
                For i = 0 To load.Stages.Count - 1
                    cells(0, i + 2) = i.ToString

                    cells(1, i + 2) = IIf(load.Stages(i).IsActive, valida, invalida)

                    ' X1 and X2 belong to the surcharge itself, so they repeat unchanged on every
                    ' stage row.
                    cells(2, i + 2) = load.X1
                    cells(3, i + 2) = load.Stages(i).Z1
                    cells(4, i + 2) = load.Stages(i).qX1
                    cells(5, i + 2) = load.Stages(i).qZ1

                    cells(6, i + 2) = load.X2
                    cells(7, i + 2) = load.Stages(i).Z1
                    cells(8, i + 2) = load.Stages(i).qX1
                    cells(9, i + 2) = load.Stages(i).qZ1
                Next
                ' Stages.Count + 2 rows are passed, matching the array's second dimension.
                Dim t = Utils.createTable(load.Stages.Count + 2, 8, colWidth, cells, BorderSide.All, TABLE_FONT, Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
                t.Top = 0 + top
                t.Left = 0
                band.Controls.Add(t)
                rep.Bands.Add(band)
                ' The caller gets a finished single-band report, ready to be nested as a
                ' subreport.
                Return rep

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#End Region

    End Class


End Module
