Partial Module ReportModule

    Partial Public Class ReportBuilder

        '##############################################

        '##############################################


        Public Shared Function reactions(sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds the reactions chapter for DesignSections(sectionIndex): an underlined title
            ' and an intro block, then one reaction subreport per visited pile of Anchors3
            ' separated by spaces, then a closing block. Returns Nothing when Anchors3 is Nothing
            ' or anything throws.
            Try
                CountryLookup.DesignSections(sectionIndex)
                Dim piles = CountryLookup.DesignSections(sectionIndex).Anchors3
                If piles Is Nothing = False Then
                    Dim pLine As New Reports.XtraReportBuilder
                    Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = pLine.addLine(BinaryResources.GetInt(70), TextBlocks.getBlock(TextDecoder.Decode("", 60396), TextDecoder.Decode("", 61991)), TitleFont)
                    ' The border sides come from a lookup cast to BorderSide rather than from a
                    ' named flag.
                    titleLabel.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                    titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                    titleLabel.Width = BinaryResources.GetInt(340)
                    pLine.addSpace(BinaryResources.GetInt(15))
                    pLine.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 60396), TextDecoder.Decode("", 59310)), BodyFont)
                    ' The start, the offset subtracted from piles.Count and the step all come from
                    ' BinaryResources.GetInt, so those lookups decide which piles are visited.
                    ' pileIndex also becomes the number shown in each pile's caption.
                    For pileIndex As Integer = BinaryResources.GetInt(1) To piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        pLine.addSpace(BinaryResources.GetInt(15))
                        ' If reaction fails it returns Nothing, and that Nothing is what
                        ' addSubreport receives for that pile.
                        pLine.addSubreport(BinaryResources.GetInt(1), reaction(piles(pileIndex), pileIndex))
                    Next
                    pLine.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 60396), TextDecoder.Decode("", 59615)), BodyFont)
                    Return pLine.getReport()
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Shared Function stressCheck(ByRef pileData As MOD_PileClass.Pile, pileNumber As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds one pile's stress-check table: header cells, then for each stage its number
            ' and the rounded StressCheck, StressCheckSTR and StressCheckGEO values. The stage
            ' count comes from the bounds of MyRes.Fx, so those three arrays and IsActive must
            ' each reach that bound or the indexing throws and Nothing is returned.
            Try

                Dim sp As New Reports.XtraReportBuilder
                sp.addLine(BinaryResources.GetInt(27), SelectConfigTextByIndex(BinaryResources.GetInt(1593)) & pileNumber, SectionFont)

                ' The width array length is a lookup minus one. The four assignments fill exactly
                ' the columns the table writes to, each with the same width lookup.
                Dim columnWidths As Integer() = New Integer(BinaryResources.GetInt(15) - 1) {}
                columnWidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(364)
                ' Row positions, column positions and the table size are all given by lookups, and
                ' the second dimension grows with the upper bound of Fx.
                Dim table(BinaryResources.GetInt(15) - 1, pileData.MyRes.Fx.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
                table(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58656)
                table(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62232)
                table(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58766)
                table(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62099)


                For stage = BinaryResources.GetInt(1) To pileData.MyRes.Fx.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    table(BinaryResources.GetInt(1), stage + BinaryResources.GetInt(0)) = stage.ToString
                    ' Inactive stages get the same placeholder text in every result column instead
                    ' of numbers; only active stages are rounded and printed.
                    If pileData.IsActive(stage) Then
                        table(BinaryResources.GetInt(0), stage + BinaryResources.GetInt(0)) = (Math.Round(pileData.MyRes.StressCheck(stage), BinaryResources.GetInt(2)).ToString)
                        table(BinaryResources.GetInt(3), stage + BinaryResources.GetInt(0)) = (Math.Round(pileData.MyRes.StressCheckSTR(stage), BinaryResources.GetInt(2))).ToString
                        table(BinaryResources.GetInt(2), stage + BinaryResources.GetInt(0)) = (Math.Round(pileData.MyRes.StressCheckGEO(stage), BinaryResources.GetInt(2))).ToString
                    Else
                        table(BinaryResources.GetInt(0), stage + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58199)
                        table(BinaryResources.GetInt(3), stage + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58199)
                        table(BinaryResources.GetInt(2), stage + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58199)
                    End If
                Next
                ' The heading is built from two configuration texts with the pile number between
                ' them.
                sp.addLine(BinaryResources.GetInt(27), SelectConfigTextByIndex(BinaryResources.GetInt(3141)) & pileNumber & SelectConfigTextByIndex(BinaryResources.GetInt(810)), SectionFont)
                ' The final argument turns a lookup into a Boolean by testing it against zero.
                sp.addTable(BinaryResources.GetInt(1), columnWidths, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)

                Return sp.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function stressChecks(sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds the stress-check chapter: an underlined title from configuration, then a
            ' stressCheck subreport for each visited pile whose MyPile.Type equals one of four
            ' lookup values. Piles of any other type are skipped with no output. Unlike reactions,
            ' no intro or closing text is added. Returns Nothing when Anchors3 is Nothing or on
            ' any failure.
            Try
                CountryLookup.DesignSections(sectionIndex)
                Dim piles = CountryLookup.DesignSections(sectionIndex).Anchors3
                If piles Is Nothing = False Then
                    Dim pLine As New Reports.XtraReportBuilder
                    Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = pLine.addLine(BinaryResources.GetInt(70), SelectConfigTextByIndex(BinaryResources.GetInt(372)), TitleFont)
                    titleLabel.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                    titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                    titleLabel.Width = BinaryResources.GetInt(340)
                    For pileIndex As Integer = BinaryResources.GetInt(1) To piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If piles(pileIndex).MyPile.Type = BinaryResources.GetInt(1) Or piles(pileIndex).MyPile.Type = BinaryResources.GetInt(0) Or piles(pileIndex).MyPile.Type = BinaryResources.GetInt(3) Or piles(pileIndex).MyPile.Type = BinaryResources.GetInt(2) Then
                            pLine.addSpace(BinaryResources.GetInt(15))
                            ' The subreport gets pileIndex as its number, so captions match list
                            ' positions even when other piles are skipped.
                            pLine.addSubreport(BinaryResources.GetInt(1), stressCheck(piles(pileIndex), pileIndex))
                        End If

                    Next
                    Return pLine.getReport()
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Private Shared Function capacity(ByRef pileData As MOD_PileClass.Pile, pileNumber As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds one pile's capacity table with a stage column and four value columns: Pall,
            ' PallSTR, PallGEO and PallGEOtension per stage. Row sizing uses Pall.Length while the
            ' stage loop runs to the upper bound of Fx. All four arrays and IsActive must cover
            ' every stage up to that bound, or the method throws into its catch and returns
            ' Nothing.
            Try

                Dim sp As New Reports.XtraReportBuilder

                Dim columnWidths As Integer() = New Integer(BinaryResources.GetInt(16) - 1) {}
                columnWidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(364)
                columnWidths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(364)
                Dim table(BinaryResources.GetInt(15) - 1, pileData.MyRes.Pall.Length + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
                table(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58189)
                table(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59013)
                table(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58866)
                table(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63662)
                table(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58615)

                ' The stage column's unit cell is blank, and the first value column gets a unit
                ' text built around the b unit from GeneralInfo.
                table(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                table(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63054) & CountryLookup.GeneralInfo().b & TextDecoder.Decode("", 62737)
                ' The other three value columns copy that same unit text, so every value column
                ' shows one shared unit.
                table(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = table(BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                table(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = table(BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                table(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = table(BinaryResources.GetInt(0), BinaryResources.GetInt(0))

                For stage = BinaryResources.GetInt(1) To pileData.MyRes.Fx.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    table(BinaryResources.GetInt(1), stage + BinaryResources.GetInt(3)) = stage.ToString
                    If pileData.IsActive(stage) Then
                        table(BinaryResources.GetInt(0), stage + BinaryResources.GetInt(3)) = (Math.Round(pileData.MyRes.Pall(stage), BinaryResources.GetInt(2)).ToString)
                        table(BinaryResources.GetInt(3), stage + BinaryResources.GetInt(3)) = (Math.Round(pileData.MyRes.PallSTR(stage), BinaryResources.GetInt(2)).ToString)
                        table(BinaryResources.GetInt(2), stage + BinaryResources.GetInt(3)) = (Math.Round(pileData.MyRes.PallGEO(stage), BinaryResources.GetInt(2)).ToString)
                        table(BinaryResources.GetInt(15), stage + BinaryResources.GetInt(3)) = (Math.Round(pileData.MyRes.PallGEOtension(stage), BinaryResources.GetInt(2)).ToString)
                    Else
                        ' For inactive stages, all four value cells hold the same placeholder
                        ' text.
                        table(BinaryResources.GetInt(0), stage + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57739)
                        table(BinaryResources.GetInt(3), stage + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57739)
                        table(BinaryResources.GetInt(2), stage + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57739)
                        table(BinaryResources.GetInt(15), stage + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57739)
                    End If
                Next

                ' Here the caption is passed along with the table, built from two configuration
                ' texts around the pile number, instead of as a separate heading line.
                sp.addTable(BinaryResources.GetInt(1), SelectConfigTextByIndex(BinaryResources.GetInt(3141)) & pileNumber & SelectConfigTextByIndex(BinaryResources.GetInt(1577)), columnWidths, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                Return sp.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Public Shared Function capacities(sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds the capacity chapter under one underlined title from configuration, using the
            ' same type filter as stressChecks. Each admitted pile gets a space and then a
            ' capacity subreport.
            Try
                CountryLookup.DesignSections(sectionIndex)
                Dim piles = CountryLookup.DesignSections(sectionIndex).Anchors3
                If piles Is Nothing = False Then
                    Dim pLine As New Reports.XtraReportBuilder()
                    Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = pLine.addLine(BinaryResources.GetInt(70), SelectConfigTextByIndex(BinaryResources.GetInt(1575)), TitleFont)
                    titleLabel.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                    titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                    titleLabel.Width = BinaryResources.GetInt(340)


                    For pileIndex As Integer = BinaryResources.GetInt(1) To piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If piles(pileIndex).MyPile.Type = BinaryResources.GetInt(1) Or piles(pileIndex).MyPile.Type = BinaryResources.GetInt(0) Or piles(pileIndex).MyPile.Type = BinaryResources.GetInt(3) Or piles(pileIndex).MyPile.Type = BinaryResources.GetInt(2) Then
                            pLine.addSpace(BinaryResources.GetInt(15))
                            pLine.addSubreport(BinaryResources.GetInt(1), capacity(piles(pileIndex), pileIndex))
                        End If
                    Next pileIndex

                    Return pLine.getReport()
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        '*******************************************


        Public Shared Function InsertPYresponse(ByRef DF As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            ' Builds the settlement chapter for one design section from a single anchor,
            ' DF.Anchors3 at a lookup index. It adds a page break, the criteria summary, then one
            ' response subreport per visited stage. Returns Nothing when Anchors3 is Nothing or on
            ' any failure.
            Try
                If DF.Anchors3 Is Nothing = False Then
                    Dim pLine = New Reports.XtraReportBuilder

                    pLine.addPageBreak()

                    ' This two-argument call and the four-argument call below go to the private
                    ' overloads, not back into this method.
                    pLine.addSubreport(BinaryResources.GetInt(1), InsertPYcriteriaSummary(DF.Anchors3(BinaryResources.GetInt(1)), DF))
                    For IntStageIndex = BinaryResources.GetInt(1) To DF.Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' Each stage gets its own call. For a stage without settlement analysis
                        ' the private overload throws and returns Nothing, so that stage's
                        ' subreport is Nothing.
                        pLine.addSubreport(BinaryResources.GetInt(1), InsertPYresponse(DF.Anchors3(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), DF, IntStageIndex))
                    Next IntStageIndex

                    Return pLine.getReport
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Shared Function InsertPYcriteriaSummary(ByRef pileData As MOD_PileClass.Pile, ByRef DF As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            ' Returns Nothing unless at least one stage of DF performs settlement analysis.
            ' Otherwise it builds a heading with DF.Name and a criteria table from
            ' GenerateSummaryTablePYcriteria, using CodeTables.PileSettlementCriteria.
            Try
                Dim hasSettlement As Boolean = False
                For intStageIndex = BinaryResources.GetInt(1) To DF.Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' Each stage with settlement analysis sets hasSettlement to whether the low
                    ' byte of a lookup value is non-zero. Stages without it leave the flag
                    ' unchanged, so a later stage never clears it.
                    If DF.Stages(intStageIndex).GeneralInfo.PerformSettlementAnalysis Then hasSettlement = (BinaryResources.GetInt(0) And &HFF) <> 0
                Next
                ' Throwing here signals that there is nothing to report: the catch turns it into
                ' Nothing for the caller.
                If hasSettlement = False Then Throw New Exception
                Dim Pline As New Reports.XtraReportBuilder
                Pline.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("", 61443) & DF.Name, SectionFont)

                Dim columnWidths As Integer()
                Dim table(,) As String

                ' table is declared without bounds and must be filled by this call, because its
                ' bounds size the widths next.
                pileData.MyRes.GenerateSummaryTablePYcriteria(table, CodeTables.PileSettlementCriteria, DF)

                ' One width is made per column, counted from the table's upper bound in a
                ' lookup-chosen dimension, and each is set to the same width lookup.
                ReDim columnWidths(table.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1)
                For col = BinaryResources.GetInt(1) To table.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    columnWidths(col) = BinaryResources.GetInt(290)
                Next
                Pline.addTable(BinaryResources.GetInt(1), columnWidths, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                Return Pline.getReport
            Catch ex As Exception
                Return Nothing
            End Try

        End Function


        Private Shared Function InsertPYresponse(ByRef pileData As MOD_PileClass.Pile, pileNumber As Integer, ByRef DF As SummaryTableBuilder.DesignSection, intStageIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds one stage's settlement response: a heading with the stage name, the PY data
            ' table for that stage, the linked load test details and table when one applies, and a
            ' rendered graph image. A stage that does not perform settlement analysis throws at
            ' once and returns Nothing.
            Try
                If DF.Stages(intStageIndex).GeneralInfo.PerformSettlementAnalysis = False Then Throw New Exception
                Dim Pline As New Reports.XtraReportBuilder
                Pline.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("", 63314) & DF.Stages(intStageIndex).Name, SectionFont)

                Dim table(,) As String

                ' The stage's data comes from PYresponse at intStageIndex, so PYresponse must have
                ' an entry for every stage index passed in.
                pileData.MyRes.GenerateSummaryPYdata(table, pileData.MyRes.PYresponse(intStageIndex))
                Dim columnWidths As Integer() = {}
                ReDim columnWidths(table.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1)
                For col = BinaryResources.GetInt(1) To table.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    columnWidths(col) = BinaryResources.GetInt(38)
                Next
                Pline.addTable(BinaryResources.GetInt(1), columnWidths, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                ' The load test block is added only when records exist and the stage's
                ' LoadTestIndex lies between a lookup lower bound and the records' upper bound. An
                ' index outside that range skips the block instead of throwing.
                If CountryLookup.Project3D.LoadTestRecords Is Nothing = False Then
                    If DF.Stages(intStageIndex).LoadTestIndex >= BinaryResources.GetInt(1) Then

                        Dim testIndex As Integer = DF.Stages(intStageIndex).LoadTestIndex

                        If testIndex <= CountryLookup.Project3D.LoadTestRecords.GetUpperBound(BinaryResources.GetInt(1)) Then

                            ' The test's name, date, company and operator are printed first, with
                            ' the date reduced to its Date part before formatting.
                            Pline.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 58682) & CountryLookup.Project3D.LoadTestRecords(testIndex).Name, BodyFont)
                            Pline.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 62348) & CountryLookup.Project3D.LoadTestRecords(testIndex).MyDate.Date.ToString, BodyFont)
                            Pline.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 59458) & CountryLookup.Project3D.LoadTestRecords(testIndex).MyCompany, BodyFont)
                            Pline.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 59796) & CountryLookup.Project3D.LoadTestRecords(testIndex).MyOperator, BodyFont)

                            ' table is reused and overwritten by the load test table, so the
                            ' widths are recomputed from its new bounds before it is added.
                            CountryLookup.Project3D.LoadTestRecords(testIndex).GenerateTable(table)

                            ReDim columnWidths(table.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1)
                            For col = BinaryResources.GetInt(1) To table.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                columnWidths(col) = BinaryResources.GetInt(38)
                            Next
                            Pline.addTable(BinaryResources.GetInt(1), columnWidths, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                        End If
                    End If
                End If

                ' A new Bitmap starts transparent, so clearing it to white gives the graph a solid
                ' background in the report.
                Dim bmp As New Drawing.Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(861))
                Dim graphics As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                graphics.Clear(Drawing.Color.White)

                ' The pile draws its settlement graph for this stage onto the bitmap's Graphics,
                ' using the project info, the section and the shared value and label fonts. The
                ' image is added only after drawing completes.
                pileData.DrawSettlementPY_GraphOnly(intStageIndex, graphics, DF.ProjectInfo, BinaryResources.GetInt(290), BinaryResources.GetInt(290), UnitConversions.ValueFont, UnitConversions.LabelFont, BinaryResources.GetInt(340), BinaryResources.GetInt(812), DF, BinaryResources.GetInt(1))

                Pline.addImage(BinaryResources.GetInt(1), bmp)
                Return Pline.getReport()


            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Shared Function InstallationTorqueTable(ByRef pileData As MOD_PileClass.Pile, pileNumber As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' Builds one pile's installation torque table and returns Nothing when
            ' MyRes.TorqueIsCalculated is False, because the throw goes straight to the catch. The
            ' table comes from GenerateTorqueInstallationTable and is preceded by two heading
            ' lines, each ending with the pile number.
            Try
                Dim report As New Reports.XtraReportBuilder
                If pileData.MyRes.TorqueIsCalculated = False Then Throw New Exception
                report.addLine(BinaryResources.GetInt(27), SelectConfigTextByIndex(BinaryResources.GetInt(1593)) & pileNumber, SectionFont)
                Dim table(,) As String
                pileData.MyRes.GenerateTorqueInstallationTable(table)
                Dim columnWidths As Integer()
                ' One width is made per column, following the table's upper bound in a
                ' lookup-chosen dimension, each set to one width lookup.
                ReDim columnWidths(table.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1)
                For col = BinaryResources.GetInt(1) To table.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    columnWidths(col) = BinaryResources.GetInt(364)
                Next
                Dim rowBound As Integer = table.GetUpperBound(BinaryResources.GetInt(0))
                report.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("", 61908) & pileNumber, SectionFont)
                report.addTable(BinaryResources.GetInt(1), columnWidths, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        '2021.04.28--------------------------------------------------------------------------------------------------------------------------------
        Public Shared Function InsertPileStageEquationsCritical(ByRef DF As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            ' pileData starts as Nothing, so a section that matches neither branch below ends with
            ' no report.
            Dim pileData As MOD_PileClass.Pile = Nothing
            Try
                Dim pLine = New Reports.XtraReportBuilder

                If DF.DeepFNDanalysisMode = SummaryTableBuilder.DesignSection.DeepFNDanalysisModedEnum.DeepFNDresultOnly Then

                    pileData = DF.Anchors3(BinaryResources.GetInt(1))

                ElseIf If(DF.ActiveStage < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(DF.ActiveStage2 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then

                    ' Otherwise a pile is taken from the footings only when both If tests give the
                    ' lookup value. ActiveStage then indexes Footings, ActiveStage2 indexes that
                    ' footing's Piles, and the pile's Element is used.
                    pileData = DF.Footings(DF.ActiveStage).Piles(DF.ActiveStage2).Element

                End If

                ' With no pile chosen, the method returns Nothing rather than an empty report.
                If pileData Is Nothing = False Then
                    pLine.addSubreport(BinaryResources.GetInt(1), InsertPileStageEquations(pileData, DF.Name))
                    Return pLine.getReport
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function InsertPileStageEquations(ByRef pileData As MOD_PileClass.Pile, title As String) As DevExpress.XtraReports.UI.XtraReport
            ' Builds the equations chapter for one pile. For each active stage in the
            ' lookup-bounded range up to Nstages it adds a subreport from the three-argument
            ' overload; inactive stages add nothing. IsActive must have an entry for every index
            ' up to Nstages, or the indexing throws and Nothing is returned.
            Try
                Dim pline = New Reports.XtraReportBuilder
                For Stage As Integer = BinaryResources.GetInt(1) To pileData.Nstages Step BinaryResources.GetInt(0)
                    If pileData.IsActive(Stage) Then
                        pline.addSubreport(BinaryResources.GetInt(1), InsertPileStageEquations(pileData, title, Stage))
                    End If
                Next
                Return pline.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class
End Module
