Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds the loads chapter as its own report, and returns Nothing if any step throws, so
        ''' callers never get a half-built report. When section.DeepFNDanalysisMode is 0 it lists
        ''' the loads and then the trap segments of the anchor at anchorIndex, each as a heading
        ''' line followed by a table. Any other mode lists each footing of section.Footings with its
        ''' own heading, cap-weight note and loads.
        ''' </summary>
        Public Shared Function LoadGroupData(ByRef section As SummaryTableBuilder.DesignSection, reportIndex As Integer, ByRef anchorIndex As Integer) As XtraReport
            Dim r As New Reports.XtraReportBuilder
            Try
                r.addPageBreak()
                Dim titleLabel As XRLabel = r.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextDecoder.Decode("", 62033), TitleFont)
                ' A bottom border with the width set below turns the title label into an
                ' underlined heading; every heading in these builders uses the same three steps.
                titleLabel.Borders = BorderSide.Bottom
                titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                r.addSpace(5)

                ' The subheading wording comes from configuration by index through
                ' SelectConfigTextByIndex rather than being written here.
                r.addLine(BinaryResources.GetInt(27), SelectConfigTextByIndex(BinaryResources.GetInt(2076)), SectionFont)

                ' Mode 0 reports the loads attached to one anchor, so anchorIndex must be a valid
                ' index into Anchors3. Every other mode value goes to the per-footing listing
                ' below.
                If section.DeepFNDanalysisMode = 0 Then

                    For i As Integer = 0 To section.Anchors3(anchorIndex).MyLoads.MyLoads.Count - 1
                        ' The heading joins the load name with a type description looked up by the
                        ' load's Type value. A Type outside LoadTypeDescriptions throws, and the
                        ' whole report comes back as Nothing.
                        r.addLine(0, TextDecoder.Decode("", 58559) & section.Anchors3(anchorIndex).MyLoads.MyLoads(i).Name & TextDecoder.Decode("", 63004) & LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(section.Anchors3(anchorIndex).MyLoads.MyLoads(i).Type), BodyFont)
                        Dim lnbl(,) As String
                        ' lnbl is declared without bounds and must be filled by GenerateTable; if
                        ' it is left as Nothing, GetUpperBound on the next line throws and the
                        ' method returns Nothing.
                        section.Anchors3(anchorIndex).MyLoads.MyLoads(i).GenerateTable(lnbl, section.ProjectInfo)
                        ' The first dimension of lnbl is treated as the column index, so one width
                        ' is made per column: a table sized (3, n) gives pw four entries, indexes
                        ' 0 to 3.
                        Dim pw(lnbl.GetUpperBound(0)) As Integer
                        For j As Integer = 0 To pw.GetUpperBound(0)
                            pw(j) = BinaryResources.GetInt(45)
                        Next
                        pw(0) = BinaryResources.GetInt(45)
                        ' The table caption wraps the load name between two fixed texts, and the
                        ' border sides come from an integer lookup cast to BorderSide flags.
                        r.addTable(0, TextDecoder.Decode("", 57547) & section.Anchors3(anchorIndex).MyLoads.MyLoads(i).Name & TextDecoder.Decode("", 58517), pw, lnbl, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, 2, True)
                        r.addLine(0, TextDecoder.Decode("", 58322), BodyFont)
                        r.addSpace(10)
                    Next

                    ' The combination heading is written only when the trap holds at least one
                    ' segment, so an empty trap adds nothing to the page.
                    If section.Anchors3(anchorIndex).myLoadsTrap.Segments.Count > 0 Then
                        Dim combinationLabel As XRLabel = r.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextDecoder.Decode("", 58245), TitleFont)
                        combinationLabel.Borders = BorderSide.Bottom
                        combinationLabel.BorderWidth = BinaryResources.GetFloat(2)
                        For i As Integer = 0 To section.Anchors3(anchorIndex).myLoadsTrap.Segments.Count - 1

                            r.addLine(0, TextDecoder.Decode("", 58559) & section.Anchors3(anchorIndex).myLoadsTrap.Segments(i).name & TextDecoder.Decode("", 63004) & LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(section.Anchors3(anchorIndex).myLoadsTrap.Segments(i).Type), BodyFont)
                            Dim lnbl(,) As String
                            section.Anchors3(anchorIndex).myLoadsTrap.Segments(i).GenerateTable(lnbl)
                            Dim pw(lnbl.GetUpperBound(0)) As Integer
                            For j As Integer = 0 To pw.GetUpperBound(0)
                                pw(j) = BinaryResources.GetInt(364)
                            Next
                            pw(0) = BinaryResources.GetInt(364)
                            r.addTable(0, TextDecoder.Decode("", 57547) & section.Anchors3(anchorIndex).myLoadsTrap.Segments(i).name & TextDecoder.Decode("", 58517), pw, lnbl, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, 2, True)
                            r.addLine(0, TextDecoder.Decode("", 58322), BodyFont)
                            r.addSpace(10)
                        Next
                    End If
                Else
                    Dim piCount = -1
                    For Each Footing_item As FootingModule.Footing In section.Footings
                        piCount += 1
                        ' Nothing entries in Footings are skipped without any output.
                        If Footing_item Is Nothing = False Then

                            Dim footingLabel As XRLabel = r.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextDecoder.Decode("", 62971) & Footing_item.Name, TitleFont)
                            footingLabel.Borders = BorderSide.Bottom
                            footingLabel.BorderWidth = BinaryResources.GetFloat(2)

                            ' Exactly one of two fixed notes is printed, depending on whether the
                            ' pile cap weight is ignored for this footing.
                            If Footing_item.IgnorePileCapWeight Then
                                r.addText(0, TextDecoder.Decode("", 63592), BodyFont)
                            Else
                                r.addText(0, TextDecoder.Decode("", 61695), BodyFont)
                            End If

                            ' LoadType 0 prints one summary table and 1 prints the loads grouped
                            ' by position. Any other value leaves the footing with only its
                            ' heading and cap-weight note.
                            Select Case Footing_item.LoadType
                                Case 0

                                    r.addLine(0, TextDecoder.Decode("", 59747), BodyFont)
                                    Dim lnbl(,) As String
                                    ' Here the summary table is returned by the call rather than
                                    ' filled through an argument; its widths are then sized the
                                    ' same way as above.
                                    lnbl = Footing_item.GenerateSingleLoadSummary(section.ProjectInfo)
                                    Dim pw(lnbl.GetUpperBound(0)) As Integer
                                    For j As Integer = 0 To pw.GetUpperBound(0)
                                        pw(j) = BinaryResources.GetInt(364)
                                    Next
                                    r.addTable(0, pw, lnbl, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, 2, True)
                                Case 1

                                    r.addLine(0, TextDecoder.Decode("", 61084), BodyFont)
                                    ' Each load group starts with its X and Y rounded to three
                                    ' decimals, so X = 1.23456 prints as 1.235. One table per load
                                    ' in that group follows.
                                    For Each lg In Footing_item.MyLoads
                                        r.addLine(0, TextDecoder.Decode("", 63350) & Math.Round(lg.X, 3) & TextDecoder.Decode("", 60064) & Math.Round(lg.Y, 3), BodyFont)
                                        For Each mLoad In lg.MyLoads
                                            Dim lnbl(,) As String
                                            mLoad.GenerateTable(lnbl, section.ProjectInfo)
                                            Dim pw(lnbl.GetUpperBound(0)) As Integer
                                            For j As Integer = 0 To pw.GetUpperBound(0)
                                                pw(j) = BinaryResources.GetInt(364)
                                            Next
                                            r.addTable(0, pw, lnbl, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, 2, True)
                                        Next
                                    Next
                            End Select
                        End If
                    Next
                End If
                Return r.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the support properties chapter for DesignSections(sectionIndex). For each pile in
        ''' Anchors3 it prints a label line, X, Z and S with the pan unit, a length line chosen by
        ''' type, and a per-stage table. Returns Nothing when Anchors3 is Nothing or anything
        ''' throws, including an out-of-range sectionIndex.
        ''' </summary>
        Public Shared Function supportProperties(sectionIndex As Integer) As XtraReport
            Try
                Dim section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(sectionIndex)
                Dim lst As List(Of MOD_PileClass.Pile) = CountryLookup.DesignSections(sectionIndex).Anchors3
                If lst Is Nothing = False Then
                    Dim r As New Reports.XtraReportBuilder
                    r.addPageBreak()
                    ' The title, intro and closing texts come from TextBlocks.getBlock keyed by
                    ' two texts; the heading width is set on the label after it is created.
                    Dim titleLabel As XRLabel = r.addLine(BinaryResources.GetInt(70), TextBlocks.getBlock(TextDecoder.Decode("", 60548), TextDecoder.Decode("", 58800)), TitleFont)
                    titleLabel.Borders = BorderSide.Bottom
                    titleLabel.BorderWidth = BinaryResources.GetFloat(2)
                    titleLabel.Width = BinaryResources.GetInt(340)
                    r.addSpace(4)
                    r.addLines(0, TextBlocks.getBlock(TextDecoder.Decode("", 60548), TextDecoder.Decode("", 58182)), BodyFont)
                    For i As Integer = 0 To lst.Count - 1
                        ' Piles are numbered by their zero-based list position i. The type label
                        ' is the configuration entry at a base index plus MyPile.Type, so type 2
                        ' reads the entry two past the base.
                        r.addLine(0, SelectConfigTextByIndex(BinaryResources.GetInt(1593)) & i & TextDecoder.Decode("", 63041) & SelectConfigTextByIndex(BinaryResources.GetInt(842)) & SelectConfigTextByIndex(BinaryResources.GetInt(2272) + lst(i).MyPile.Type), BodyFont)
                        ' X, Z and S are printed unrounded, each followed by the pan unit from
                        ' GeneralInfo, unlike the lengths below, which are rounded to three
                        ' decimals.
                        r.addLine(0, TextDecoder.Decode("", 58283) & lst(i).MyPile.X & TextDecoder.Decode("", 58426) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("", 62075) & lst(i).MyPile.Z & TextDecoder.Decode("", 58426) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("", 62775) & lst(i).MyPile.S & TextDecoder.Decode("", 58426) & CountryLookup.GeneralInfo.pan, BodyFont)

                        ' Type 0 shows free and fixed lengths, types 1 to 3 show only the free
                        ' length, and any other type prints no length line.
                        If lst(i).MyPile.Type = 0 Then
                            Dim pileLine As String = TextDecoder.Decode("", 62323) & Math.Round(lst(i).MyPile.Lfree, 3) & TextDecoder.Decode("", 58426) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("", 61594) & Math.Round(lst(i).MyPile.Lfix, 3) & TextDecoder.Decode("", 58426) & CountryLookup.GeneralInfo.pan
                            ' Only the first stage's UseSprings decides whether Rfix is appended,
                            ' so later stages never change this line.
                            If section.Stages(0).UseSprings Then
                                pileLine &= TextDecoder.Decode("", 58201) & lst(i).MyPile.Rfix & TextDecoder.Decode("", 63140)
                            End If
                            r.addLine(0, pileLine, BodyFont)
                        ElseIf (lst(i).MyPile.Type = 1 Or lst(i).MyPile.Type = 2 Or lst(i).MyPile.Type = 3) Then
                            r.addLine(0, TextDecoder.Decode("", 62947) & Math.Round(lst(i).MyPile.Lfree, 3) & TextDecoder.Decode("", 58426) & CountryLookup.GeneralInfo.pan, BodyFont)
                        End If
                        Dim pipipi As String = TextDecoder.Decode("", 60668)
                        r.addLine(0, SelectConfigTextByIndex(BinaryResources.GetInt(799)) & pipipi, BodyFont)
                        Dim pw(5) As Integer
                        pw(0) = BinaryResources.GetInt(45)
                        pw(1) = BinaryResources.GetInt(45)
                        pw(2) = BinaryResources.GetInt(45)
                        pw(3) = BinaryResources.GetInt(45)
                        pw(4) = BinaryResources.GetInt(45)
                        pw(5) = BinaryResources.GetInt(45)

                        ' The active and inactive words are read from ConfigNode for every pile.
                        ' If either lookup finds no node, reading InnerText throws and the whole
                        ' chapter returns Nothing.
                        Dim IsActiveInnerText As String = ConfigNode.SelectSingleNode(TextDecoder.Decode("", 61465)).InnerText
                        Dim IsNotActiveInnerText As String = ConfigNode.SelectSingleNode(TextDecoder.Decode("", 63255)).InnerText
                        ' bust holds 6 columns and one row per stage plus two: row 0 holds
                        ' headers, row 1 units, and rows 2 onward the stages. With an IsActive
                        ' upper bound of 4, i.e. five stages, the second dimension runs 0 to 6.
                        Dim bust(5, lst(i).MyPile.IsActive.GetUpperBound(0) + 2) As String
                        bust(0, 0) = TextDecoder.Decode("", 60701)
                        bust(1, 0) = TextDecoder.Decode("", 61524)
                        bust(2, 0) = TextDecoder.Decode("", 58816)
                        bust(3, 0) = TextDecoder.Decode("", 62082)
                        bust(4, 0) = TextDecoder.Decode("", 57458)
                        bust(5, 0) = TextDecoder.Decode("", 60510)
                        bust(0, 1) = TextDecoder.Decode("", 58426)
                        bust(1, 1) = IsActiveInnerText & TextDecoder.Decode("", 57622) & IsNotActiveInnerText
                        bust(2, 1) = TextDecoder.Decode("", 60783) & CountryLookup.GeneralInfo.b & TextDecoder.Decode("", 60897)
                        bust(3, 1) = TextDecoder.Decode("", 60783) & CountryLookup.GeneralInfo.c & TextDecoder.Decode("", 60897)
                        bust(4, 1) = TextDecoder.Decode("", 57371)
                        bust(5, 1) = TextDecoder.Decode("", 57385)
                        For j As Integer = 0 To lst(i).MyPile.IsActive.GetUpperBound(0) Step 1
                            bust(0, j + 2) = j.ToString
                            bust(1, j + 2) = IIf(lst(i).IsActive(j), IsActiveInnerText, IsNotActiveInnerText)

                            ' Types 3 and 4 never show a prestress value. Every other type shows
                            ' the prestress rounded to three decimals for stages flagged
                            ' IsPrestressed, and the placeholder text otherwise.
                            If lst(i).MyPile.Type = 3 = False And lst(i).MyPile.Type = 4 = False Then
                                If lst(i).MyPile.IsPrestressed(j) Then
                                    bust(2, j + 2) = Math.Round(lst(i).MyPile.Prestress(j), 3).ToString
                                Else
                                    bust(2, j + 2) = TextDecoder.Decode("", 59289)
                                End If
                            Else
                                bust(2, j + 2) = TextDecoder.Decode("", 59289)
                            End If

                            ' Column 3 carries a fixed text for type 3 piles only; all other types
                            ' get the placeholder.
                            If lst(i).MyPile.Type = 3 Then
                                bust(3, j + 2) = TextDecoder.Decode("", 61669)
                            Else
                                bust(3, j + 2) = TextDecoder.Decode("", 59289)
                            End If

                            bust(4, j + 2) = TextDecoder.Decode("", 59289)
                            bust(5, j + 2) = TextDecoder.Decode("", 59289)
                        Next
                        r.addTable(8, pw, bust, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, 2, True)
                        r.addSpace(4)
                    Next

                    r.addLines(0, TextBlocks.getBlock(TextDecoder.Decode("", 60548), TextDecoder.Decode("", 63470)), BodyFont)
                    Return r.getReport
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds one pile's reaction table with two columns, stage and Fx, for use as a subreport
        ''' by reactions. bust has Fx.Length + 2 rows: a header, a unit row built with the b unit
        ''' from GeneralInfo, then one row per stage with Fx rounded to three decimals. Three Fx
        ''' values therefore fill rows 2 to 4.
        ''' </summary>
        Private Shared Function reaction(ByRef pile As MOD_PileClass.Pile, number As Integer) As XtraReport
            Try
                Dim r As New Reports.XtraReportBuilder
                Dim siz(1) As Integer
                siz(0) = BinaryResources.GetInt(45)
                siz(1) = BinaryResources.GetInt(45)

                Dim bust(1, pile.MyRes.Fx.Length + 1) As String
                bust(0, 0) = TextDecoder.Decode("", 59557)
                bust(1, 0) = TextDecoder.Decode("", 62767)
                bust(0, 1) = ""
                bust(1, 1) = TextDecoder.Decode("", 59410) & CountryLookup.GeneralInfo.b & TextDecoder.Decode("", 59815)
                For j As Integer = 0 To pile.MyRes.Fx.GetUpperBound(0) Step 1
                    bust(0, j + 2) = j.ToString
                    bust(1, j + 2) = Math.Round(pile.MyRes.Fx(j), 3).ToString
                Next
                ' The table caption is the pile label from configuration followed by the pile
                ' number passed in by the caller.
                r.addTable(0, SelectConfigTextByIndex(BinaryResources.GetInt(1593)) & number, siz, bust, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, 2, True)
                Return r.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Module
