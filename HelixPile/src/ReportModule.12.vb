Imports DevExpress.XtraReports.UI

Partial Module ReportModule
    Partial Public Class ReportBuilder



        ''' <summary>
        ''' Builds the helical anchor report. It adds a title and intro, then a summary table with
        ''' one row per used helical anchor, then for each such anchor a heading, a plate table and
        ''' torque text, and finally a closing text block. The anchors listed are those that
        ''' UsedHelicals returns for the design sections. A False result or any exception yields
        ''' Nothing.
        ''' </summary>
        Public Shared Function Helicals() As DevExpress.XtraReports.UI.XtraReport
            Dim report As New Reports.XtraReportBuilder
            Dim anchorCount As Integer
            Dim usedIndices() As Integer = Nothing

            Try

                anchorCount = CountryLookup.HelicalAnchors().GetUpperBound(BinaryResources.GetInt(1))
                Dim aligns() As Integer
                Dim table(,) As String
                Dim plateCount As Integer, anchorIndex As Integer

                ' UsedHelicals fills usedIndices. Every later lookup uses each entry as an index
                ' into HelicalAnchors, so an entry outside that range lands in the catch.
                If CountryLookup.HelicalAnchors(BinaryResources.GetInt(1)).UsedHelicals(CountryLookup.DesignSections(), usedIndices) = False Then _
                    Throw New Exception

                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock(
                                  TextDecoder.Decode("", 59716), TextDecoder.Decode("", 58110)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))


                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 59716), TextDecoder.Decode("", 59659)), BodyFont)

                ' From here on, row and loop counts follow usedIndices, so anchors missing from
                ' that list get no summary row and no plate table.
                anchorCount = usedIndices.GetUpperBound(BinaryResources.GetInt(1))

                SelectConfigTextByIndex(BinaryResources.GetInt(349))
                SelectConfigTextByIndex(BinaryResources.GetInt(1537))

                ' aligns holds the width of each summary column. Its length, sized from
                ' GetInt(27), matches the first dimension of table, because addTable pairs them by
                ' column index.
                aligns = New Integer(BinaryResources.GetInt(27) - 1) {}
                aligns(BinaryResources.GetInt(1)) = BinaryResources.GetInt(45)
                aligns(BinaryResources.GetInt(0)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(3)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(2)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(15)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(16)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(17)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(18)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(19)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(RowHeight)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(21)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(22)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(23)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(HeaderRowHeight)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(25)) = BinaryResources.GetInt(37)
                aligns(BinaryResources.GetInt(26)) = BinaryResources.GetInt(37)

                ' table is indexed (column, row). New String(a, b) declares upper bounds a and b,
                ' so the row dimension covers anchorCount plus the header offset GetInt(3).
                table = New String(BinaryResources.GetInt(27) - 1, anchorCount + BinaryResources.GetInt(3)) {}
                ' Column caption row.
                table(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60350)
                table(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59776)
                table(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61848)
                table(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60306)
                table(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62075)
                table(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60790)
                table(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59831)
                table(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57565)
                table(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61793)
                table(BinaryResources.GetInt(RowHeight), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57561)
                table(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58620)
                table(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62955)
                table(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61844)
                table(BinaryResources.GetInt(HeaderRowHeight), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61977)
                table(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58189)
                table(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62079)
                ' Units row: GeneralInfo unit fields placed between a shared prefix text and
                ' suffix text. The first and last columns get fixed texts instead.
                table(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62402)
                table(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().StressUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().AreaUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().InertiaUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().ModulusUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().ModulusUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(RowHeight), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().InertiaUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(HeaderRowHeight), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().ForceUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().ForceUnit & TextDecoder.Decode("", 62795)
                table(BinaryResources.GetInt(26), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62646)
                ' One row per used anchor. The first cell joins the anchor's index in
                ' HelicalAnchors with its name, so a row can be traced back to the anchor list.
                For anchorNo As Integer = BinaryResources.GetInt(1) To anchorCount
                    table(BinaryResources.GetInt(1), anchorNo + BinaryResources.GetInt(3)) = usedIndices(anchorNo) & TextDecoder.Decode("", 62906) & CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Name
                    table(BinaryResources.GetInt(0), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Fy, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(3), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Fu, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(2), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Dp, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(15), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Tp, BinaryResources.GetInt(3)).ToString
                    ' For anchors whose SectionType equals the resource value, the thickness cell
                    ' just written is overwritten with a fixed text.
                    If CountryLookup.HelicalAnchors(usedIndices(anchorNo)).SectionType = BinaryResources.GetInt(0) Then table(BinaryResources.GetInt(15), anchorNo + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59432)
                    table(BinaryResources.GetInt(16), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).A, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(17), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).I, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(18), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Sxx, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(19), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Zxx, BinaryResources.GetInt(0)).ToString
                    table(BinaryResources.GetInt(RowHeight), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).J, BinaryResources.GetInt(0)).ToString
                    table(BinaryResources.GetInt(21), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).r, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(22), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Ty, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(23), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Tplastic, BinaryResources.GetInt(3)).ToString
                    table(BinaryResources.GetInt(HeaderRowHeight), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Qshaft, BinaryResources.GetInt(0)).ToString
                    table(BinaryResources.GetInt(25), anchorNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).QuT, BinaryResources.GetInt(0)).ToString
                    ' With a mechanical connection, the capacity cell shows the smaller of QuT and
                    ' QyMechanical; for example, QuT 120 and QyMechanical 95 give 95. Without one,
                    ' the cell keeps the rounded QuT written on the line above.
                    If CountryLookup.HelicalAnchors(usedIndices(anchorNo)).HasMechanicalConnection Then _
                        table(BinaryResources.GetInt(25), anchorNo + BinaryResources.GetInt(3)) = Math.Round(Math.Min(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).QuT,
                        CountryLookup.HelicalAnchors(usedIndices(anchorNo)).QyMechanical), BinaryResources.GetInt(0)).ToString
                    table(BinaryResources.GetInt(26), anchorNo + BinaryResources.GetInt(3)) = Math.Round(
                    CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Nhelix, BinaryResources.GetInt(0)).ToString

                Next

                report.addTable(BinaryResources.GetInt(1), aligns, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)


                ' aligns is reallocated at a smaller size for the per-anchor plate tables, and its
                ' first five entries get the same width.
                aligns = New Integer(BinaryResources.GetInt(16) - 1) {}
                aligns(BinaryResources.GetInt(1)) = BinaryResources.GetInt(290)
                aligns(BinaryResources.GetInt(0)) = BinaryResources.GetInt(290)
                aligns(BinaryResources.GetInt(3)) = BinaryResources.GetInt(290)
                aligns(BinaryResources.GetInt(2)) = BinaryResources.GetInt(290)
                aligns(BinaryResources.GetInt(15)) = BinaryResources.GetInt(290)

                ' Second pass over the same used anchors, run after the summary table has been
                ' emitted. Each anchor gets its own heading line, plate table and torque lines.
                For anchorNo As Integer = BinaryResources.GetInt(1) To anchorCount

                    ' For anchors using different plates, the table lists MyPlates up to its upper
                    ' bound. The others get one row, and their heading states Nhelix instead.
                    If CountryLookup.HelicalAnchors(usedIndices(anchorNo)).UseDifferentPlates Then
                        report.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 59831) & CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Name & TextDecoder.Decode("", 60582), BodyFont)


                        plateCount = CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates.GetUpperBound(BinaryResources.GetInt(1))
                    Else
                        ' Setting plateCount to the loop's start value gives exactly one plate
                        ' row, read from MyPlates at that position.
                        plateCount = BinaryResources.GetInt(1)
                        report.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 59831) &
                            CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Name & TextDecoder.Decode("", 63324) _
                   & CountryLookup.HelicalAnchors(usedIndices(anchorNo)).Nhelix & TextDecoder.Decode("", 57686), BodyFont)
                    End If
                    ' The plate table is rebuilt for each anchor and sized for that anchor's
                    ' plateCount plus the header rows.
                    table = New String(BinaryResources.GetInt(18) - 1, BinaryResources.GetInt(3) + plateCount) {}
                    table(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57752)
                    table(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60472)
                    table(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62981)
                    table(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63675)
                    table(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58573)
                    table(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61968)
                    table(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58187)
                    table(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62079)

                    table(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62795)
                    table(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().LengthUnit & TextDecoder.Decode("", 62795)
                    table(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().LengthUnit & TextDecoder.Decode("", 59097)
                    table(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().ForceUnit & TextDecoder.Decode("", 62795)
                    table(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62795)
                    table(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57371) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62795)


                    ' The printed plate number is plateNo plus a resource offset. Spacing,
                    ' effective helix area and capacity come from MyPlates(plateNo). The two B
                    ' columns start out as placeholder text, and the shape case below may
                    ' overwrite them.
                    For plateNo As Integer = BinaryResources.GetInt(1) To plateCount
                        table(BinaryResources.GetInt(1), plateNo + BinaryResources.GetInt(3)) = CStr(plateNo + BinaryResources.GetInt(0))
                        table(BinaryResources.GetInt(3), plateNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).S, BinaryResources.GetInt(3)).ToString
                        table(BinaryResources.GetInt(2), plateNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).AhelixEffective, BinaryResources.GetInt(2)).ToString
                        table(BinaryResources.GetInt(15), plateNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).Qs, BinaryResources.GetInt(0)).ToString
                        table(BinaryResources.GetInt(16), plateNo + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58695)
                        table(BinaryResources.GetInt(17), plateNo + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58695)
                        ' PlateShape decides which dimension cells are filled. Shapes 0 and 1 show
                        ' only Dh. Shape 2 shows Dh and one B cell. Shape 3 puts the placeholder
                        ' in the Dh cell and B in both B cells. Any other shape leaves the Dh cell
                        ' empty and both B cells as placeholders.
                        Select Case CountryLookup.HelicalAnchors(usedIndices(anchorNo)).PlateShape
                            Case 0, 1
                                table(BinaryResources.GetInt(0), plateNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).Dh, BinaryResources.GetInt(3)).ToString
                            Case 2
                                table(BinaryResources.GetInt(0), plateNo + BinaryResources.GetInt(3)) = Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).Dh, BinaryResources.GetInt(3)).ToString
                                table(BinaryResources.GetInt(16), plateNo + BinaryResources.GetInt(3)) =
                                Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).B, BinaryResources.GetInt(3)).ToString

                            Case 3
                                table(BinaryResources.GetInt(0), plateNo + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58695)
                                table(BinaryResources.GetInt(16), plateNo + BinaryResources.GetInt(3)) =
                                Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).B, BinaryResources.GetInt(3)).ToString
                                table(BinaryResources.GetInt(17), plateNo + BinaryResources.GetInt(3)) =
                            Math.Round(CountryLookup.HelicalAnchors(usedIndices(anchorNo)).MyPlates(plateNo).B, BinaryResources.GetInt(3)).ToString
                            Case Else

                        End Select
                    Next plateNo
                    ' The plate table is emitted inside the loop, before table is reallocated for
                    ' the next anchor.
                    report.addTable(BinaryResources.GetInt(1), aligns, table, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    ' anchorIndex is the anchor's position in HelicalAnchors, and the torque
                    ' rating line reads from it.
                    anchorIndex = usedIndices(anchorNo)

                    report.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 59275), BodyFont)
                    report.addLines(BinaryResources.GetInt(1), TextDecoder.Decode("", 57583), BodyFont)
                    ' The torque rating is rounded, then followed by a separator text and the
                    ' GeneralInfo Material field.
                    report.addLines(BinaryResources.GetInt(1), TextDecoder.Decode("", 60095) &
                             Math.Round(CountryLookup.HelicalAnchors(anchorIndex).TorqueRating, BinaryResources.GetInt(2)) &
                             TextDecoder.Decode("", 59275) & CountryLookup.GeneralInfo().Material, BodyFont)
                Next

                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 59716), TextDecoder.Decode("", 63237)), BodyFont)

                Return report.getReport
            Catch ex As Exception
                ' Any failure throws away everything built so far and returns Nothing.
                Return Nothing
            End Try


        End Function

        ''' <summary>
        ''' Builds the section report for one pile. A helical pile is passed straight to the
        ''' Helicals overload for its anchor. For other piles, each segment in Li gets a
        ''' concrete-section subreport and, for some section kinds, envelope detail. GeneralType 0
        ''' piles with enough fins also get a fin table and fin configuration subreports.
        ''' </summary>
        Public Shared Function PileSectionData(ByRef aSection As MOD_Helical.Helical_Pile, ByRef bSpiral As Boolean) _
            As DevExpress.XtraReports.UI.XtraReport


            If aSection.IsHelical() Then
                Return Helicals(CountryLookup.HelicalAnchors(aSection.Index))

            End If

            Dim aReporter As New Reports.XtraReportBuilder


            ' The loop runs from GetInt(1) to Li.Count minus a resource offset, reading Li(aI) on
            ' each pass.
            For aI As Integer = BinaryResources.GetInt(1) To aSection.Li.Count - BinaryResources.GetInt(0)

                Dim pPointer As Integer = BinaryResources.GetInt(0)
                Dim x As New ConcreteSection(pPointer)
                ' NonHelicalIndex links this segment to its entry in NonHelicalSections, which all
                ' the late-bound reads below use.
                Dim aIndex As Integer = aSection.Li(aI).NonHelicalIndex
                ' CallByName performs a late-bound property get on the non-helical section. The
                ' CType fails unless that property returns a ConcreteSection.
                x = CType(CallByName(CountryLookup.NonHelicalSections(aIndex), TextDecoder.Decode("", 58277), CallType.Get), ConcreteSection)
                Dim aT As New System.Collections.Generic.List(Of String)

                Dim newrep As New DevExpress.XtraReports.UI.XtraReport

                ' First caption line: the segment number (aI plus an offset) and its rounded
                ' increment, followed by the length unit.
                aT.Add(TextDecoder.Decode("", 58946) & aI + BinaryResources.GetInt(0) & TextDecoder.Decode("", 60080) & Math.Round((aSection.Li(aI).Increment), BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().LengthUnit)

                ' Second caption line: the segment's lower and upper bounds, each rounded and
                ' followed by the length unit. It is added only when Li.Count exceeds the resource
                ' threshold.
                If aSection.Li.Count > BinaryResources.GetInt(0) Then aT.Add(TextDecoder.Decode("", 57613) & Math.Round((aSection.Li(aI).LowerBound), BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().LengthUnit & TextDecoder.Decode("", 62796) _
                    & Math.Round((aSection.Li(aI).UpperBound), BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().LengthUnit)
                ' ConcSectionRep renders the concrete section with the spiral flag and the
                ' captions, and the result is nested as a subreport.
                newrep = ConcSectionRep(x, bSpiral, aT)
                aReporter.addSubreport(BinaryResources.GetInt(1), newrep)
                ' A late-bound property of the section is compared with two resource values. For
                ' any other value, the section's envelope state is read and added to the report.
                If Not (CallByName(CountryLookup.NonHelicalSections(aIndex), TextDecoder.Decode("", 58765), CallType.Get) = BinaryResources.GetInt(2) Or
                    CallByName(CountryLookup.NonHelicalSections(aIndex), TextDecoder.Decode("", 58765), CallType.Get) = BinaryResources.GetInt(15)) Then
                    ' Any failure while reading or adding the envelope is dropped silently. The
                    ' segment then keeps its subreport but has no envelope detail.
                    Try
                        Dim qy As New SectionState
                        qy = CType(CallByName(CountryLookup.NonHelicalSections(aIndex), TextDecoder.Decode("", 59984), CallType.Get), SectionState)
                        AddDetaileSectionEnvelopeToReport(aReporter, qy, "")
                    Catch ex As Exception
                    End Try


                End If
            Next

            ' Fin output requires GeneralType 0 and more fins than the resource threshold.
            If aSection.GeneralType = 0 AndAlso aSection.MyFins.Count > BinaryResources.GetInt(1) Then

                ' A Nothing table from GenerateTable skips the whole fin block, including the
                ' configuration subreports.
                Dim FiniTable(,) As String = PileFinModule.PileFinArrangement.GenerateTable(aSection.MyFins, CountryLookup.Project3D.GeneralInfo)
                If FiniTable IsNot Nothing Then
                    Dim iTableAlign As Integer()
                    ' iTableAlign is sized from an upper bound of FiniTable, and ArraySetVal gives
                    ' every entry the same resource value.
                    ReDim iTableAlign(FiniTable.GetUpperBound(BinaryResources.GetInt(1)))

                    GeometryHelpers.ArraySetVal(iTableAlign, BinaryResources.GetDouble(324))


                    aReporter.addTable(BinaryResources.GetInt(1), iTableAlign, FiniTable, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)

                    ' The used configurations get their own subreports only when the list exists
                    ' and has more entries than the resource threshold.
                    Dim aTB As List(Of PileFinModule.PileFinConfiguration) = PileFinModule.PileFinArrangement.GenerateListOfUsedConfigs(aSection.MyFins)

                    If aTB IsNot Nothing AndAlso aTB.Count > BinaryResources.GetInt(1) Then


                        For Each aD As PileFinModule.PileFinConfiguration In aTB
                            ' Each used configuration becomes one subreport, built with the
                            ' project's GeneralInfo.
                            aReporter.addSubreport(BinaryResources.GetInt(1), GenerateFinConfgig(aD, CountryLookup.Project3D.GeneralInfo))
                        Next

                    End If
                End If

            End If

            ' This method has no outer catch, so unlike the two table reports, errors outside the
            ' envelope block reach the caller instead of producing Nothing.
            Return aReporter.getReport
        End Function

    End Class
End Module
