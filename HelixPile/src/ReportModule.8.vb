Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module ReportModule

    Partial Public Class ReportBuilder


        ''' <summary>
        ''' Design Codes
        ''' </summary>
        Public Shared Function designCodes(a As Integer) As XtraReport
            ' Any exception raised while the report is built is caught below and turns into a
            ' Nothing result, so callers must test the return value before showing or exporting
            ' it.
            Try

                ' The builder appends title, spacing, text and table elements in the order they
                ' are called, and getReport at the end returns the document assembled from that
                ' sequence.
                Dim rp As New Reports.XtraReportBuilder

                ' The design section is chosen by index a; an index outside DesignSections throws,
                ' which the Catch turns into a Nothing result.
                Dim sect = CountryLookup.DesignSections(a)
                Dim str_Table As String = ""
                ' The title, the introduction and the closing text are all fetched from TextBlocks
                ' with the same first decoded key, so the three blocks of this report belong to
                ' one group and differ only by the second key.
                str_Table = TextBlocks.getBlock(TextDecoder.Decode("", 61978), TextDecoder.Decode("", 60527))
                ' addLine returns the control it created, which is kept here so its border sides
                ' and border width can be set after it has been added.
                Dim TX = rp.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), str_Table, TitleFont)
                ' The integer is cast to the BorderSide flags enumeration, so it may stand for one
                ' side or a combination of sides.
                TX.Borders = CType(BinaryResources.GetInt(19), BorderSide)
                TX.BorderWidth = BinaryResources.GetFloat(2)
                rp.addSpace(BinaryResources.GetInt(15))
                str_Table = TextBlocks.getBlock(TextDecoder.Decode("", 61978), TextDecoder.Decode("", 57608))
                ' The introductory text is written in BodyFont under the bordered title and the
                ' space that follows it.
                rp.addLines(BinaryResources.GetInt(1), str_Table, BodyFont)

                'set cell values
                Dim n As Integer
                ' The layout mode depends only on the UseMultipleCodes flag of the stage at index
                ' GetInt(1); the flags of other stages are not read. In multiple-code mode there
                ' is one data column per entry of the global SoilCodeDefaults.ColumnList, whatever
                ' the section holds. Otherwise there is one per stage of the section. n is the
                ' last loop index in either case.
                If sect.Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                    n = SoilCodeDefaults.ColumnList.Count - BinaryResources.GetInt(0)
                Else
                    ' This branch counts the section's stages, so a section with more stages
                    ' yields a wider table, with one stage per data position.
                    n = sect.Stages.Count - BinaryResources.GetInt(0)
                End If
                ' Lns holds one integer for each position along Sig's first dimension, and both
                ' arrays are declared with the same GetInt(66) bound, so they must keep the same
                ' length. Entries that are never assigned keep the Integer default of zero.
                Dim Lns(BinaryResources.GetInt(66) - 1) As Integer
                Lns(BinaryResources.GetInt(1)) = BinaryResources.GetInt(37)
                Lns(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
                Lns(BinaryResources.GetInt(3)) = BinaryResources.GetInt(362)

                ' From here to the end of the block every remaining entry gets the same GetInt(54)
                ' value; only the first three positions get their own values.
                Lns(BinaryResources.GetInt(2)) = BinaryResources.GetInt(54) 'Friction Angle

                Lns(BinaryResources.GetInt(15)) = BinaryResources.GetInt(54) 'Cohesion
                Lns(BinaryResources.GetInt(16)) = BinaryResources.GetInt(54)
                Lns(BinaryResources.GetInt(17)) = BinaryResources.GetInt(54) 'Earthquake
                Lns(BinaryResources.GetInt(18)) = BinaryResources.GetInt(54)

                Lns(BinaryResources.GetInt(19)) = BinaryResources.GetInt(54) 'LL
                Lns(BinaryResources.GetInt(20)) = BinaryResources.GetInt(54) 'Anch
                Lns(BinaryResources.GetInt(21)) = BinaryResources.GetInt(54) 'Anch_T
                Lns(BinaryResources.GetInt(22)) = BinaryResources.GetInt(54) 'DR
                Lns(BinaryResources.GetInt(23)) = BinaryResources.GetInt(54) 'RES

                Lns(BinaryResources.GetInt(24)) = BinaryResources.GetInt(54) 'Water Drive
                Lns(BinaryResources.GetInt(25)) = BinaryResources.GetInt(54) 'Water RES
                Lns(BinaryResources.GetInt(26)) = BinaryResources.GetInt(54) 'gDrive_Hyd sd drive
                Lns(BinaryResources.GetInt(27)) = BinaryResources.GetInt(54) 'gRes_Hyd sd res
                Lns(BinaryResources.GetInt(28)) = BinaryResources.GetInt(54) 'gDrive
                Lns(BinaryResources.GetInt(14)) = BinaryResources.GetInt(54) 'gRes

                ' In the second dimension, positions GetInt(1) and GetInt(0) hold the two header
                ' strings for each first-index position. Data for loop counter i goes to index i +
                ' GetInt(3), so the bound is tied to n. If the column count or the offset changes,
                ' this bound must change with it.
                Dim Sig(BinaryResources.GetInt(66) - 1, n + BinaryResources.GetInt(3) + BinaryResources.GetInt(0) - 1) As String
                ' The first header set labels every first-index position. Several positions reuse
                ' the same decoded string, so those labels print identically.
                Sig(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63183)
                Sig(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61918)
                Sig(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57579)
                Sig(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62815)
                Sig(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58384)
                Sig(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58384)
                Sig(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58384)
                Sig(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58099)
                Sig(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59849)
                Sig(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58099)
                Sig(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59849)
                Sig(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63198)
                Sig(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63198)
                Sig(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59849)
                Sig(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59849)
                Sig(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57885)
                Sig(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57885)
                Sig(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57946)
                Sig(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57946)
                ' In the second header set, the first and third positions are left as empty
                ' strings and the rest get decoded labels.
                Sig(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                Sig(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57659)
                Sig(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = ""
                Sig(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60974)
                Sig(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63730)
                Sig(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58707)
                Sig(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57738)
                Sig(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62172)
                Sig(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62172)
                Sig(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62379)
                Sig(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62379)
                Sig(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60213)
                Sig(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63221)
                Sig(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60213)
                Sig(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63221)
                Sig(BinaryResources.GetInt(26), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60213)
                Sig(BinaryResources.GetInt(27), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63221)
                Sig(BinaryResources.GetInt(28), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60213)
                Sig(BinaryResources.GetInt(14), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63221)
                ' This must stay the same condition as the one that set n. Otherwise the loop
                ' bound would come from one collection while the loop reads another.
                If sect.Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                    ' Each ColumnList entry fills one data column from its case at index GetInt(1)
                    ' only, so any other cases of that column never appear. Every factor is
                    ' rounded to GetInt(3) decimals. Math.Round's default midpoint rule rounds
                    ' halves to the even digit, and ToString formats with the current culture.
                    For i As Integer = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                        ' The same decoded text goes into the first position of every
                        ' multiple-code column, whereas the per-stage branch writes the stage
                        ' number there.
                        Sig(BinaryResources.GetInt(1), i + BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59232)
                        Sig(BinaryResources.GetInt(0), i + BinaryResources.GetInt(3)) = SoilCodeDefaults.ColumnList(i).Name
                        Sig(BinaryResources.GetInt(3), i + BinaryResources.GetInt(3)) = SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).Name
                        Sig(BinaryResources.GetInt(2), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_Fr, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(15), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_C, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(16), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_Su, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(17), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_EQ, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(18), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_LP, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(19), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_LV, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(20), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_ANCH_P, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(21), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_ANCH_T, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(22), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_DriveEarth, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(23), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_RES, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(24), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_WaterDR, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(25), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_WaterRES, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(26), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_HYDgDST, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(27), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_HYDgSTAB, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(28), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_gDSTAB, BinaryResources.GetInt(3)).ToString
                        Sig(BinaryResources.GetInt(14), i + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.ColumnList(i).Cases(BinaryResources.GetInt(1)).F_gSTAB, BinaryResources.GetInt(3)).ToString
                    Next
                Else
                    ' Each stage fills one column. DC picks the code column and SC picks the case
                    ' within it, but both are used only when the stage has SoilCode_Use set.
                    For st As Integer = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                        Dim DC As Integer = sect.Stages(st).SoilCode_Index
                        Dim SC As Integer = sect.Stages(st).SoilCode_Case
                        ' When SoilCode_Use is false, the column still gets its stage number and a
                        ' full set of factors, taken from Columns(GetInt(1)).Cases(GetInt(1)).
                        ' Unused stages therefore show those default values and are not left
                        ' blank.
                        If sect.Stages(st).SoilCode_Use Then
                            ' The stage's loop index itself is printed as the column label, so the
                            ' labels follow the order of sect.Stages.
                            Sig(BinaryResources.GetInt(1), st + BinaryResources.GetInt(3)) = st.ToString
                            Sig(BinaryResources.GetInt(0), st + BinaryResources.GetInt(3)) = SoilCodeDefaults.Columns(DC).Name
                            ' A decoded substring is removed from the case name with Replace. The
                            ' fallback branch prints its case name unchanged.
                            Sig(BinaryResources.GetInt(3), st + BinaryResources.GetInt(3)) = SoilCodeDefaults.Columns(DC).Cases(SC).Name.Replace(TextDecoder.Decode("", 60027), "")
                            Sig(BinaryResources.GetInt(2), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_Fr, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(15), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_C, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(16), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_Su, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(17), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_EQ, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(18), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_LP, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(19), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_LV, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(20), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_ANCH_P, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(21), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_ANCH_T, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(22), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_DriveEarth, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(23), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_RES, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(24), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_WaterDR, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(25), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_WaterRES, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(26), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_HYDgDST, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(27), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_HYDgSTAB, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(28), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_gDSTAB, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(14), st + BinaryResources.GetInt(3)) =
                                Math.Round(SoilCodeDefaults.Columns(DC).Cases(SC).F_gSTAB, BinaryResources.GetInt(3)).ToString
                        Else
                            ' The fallback reads SoilCodeDefaults.Columns, the same collection as
                            ' the branch above, but ignores this stage's SoilCode_Index and
                            ' SoilCode_Case.
                            Sig(BinaryResources.GetInt(1), st + BinaryResources.GetInt(3)) = st.ToString
                            Sig(BinaryResources.GetInt(0), st + BinaryResources.GetInt(3)) = SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Name
                            Sig(BinaryResources.GetInt(3), st + BinaryResources.GetInt(3)) = SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).Name
                            Sig(BinaryResources.GetInt(2), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_Fr, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(15), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_C, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(16), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_Su, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(17), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_EQ, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(18), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_LP, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(19), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_LV, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(20), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_ANCH_P, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(21), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_ANCH_T, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(22), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_DriveEarth, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(23), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_RES, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(24), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_WaterDR, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(25), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_WaterRES, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(26), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_HYDgDST, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(27), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_HYDgSTAB, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(28), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_gDSTAB, BinaryResources.GetInt(3)).ToString
                            Sig(BinaryResources.GetInt(14), st + BinaryResources.GetInt(3)) = Math.Round(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)).Cases(BinaryResources.GetInt(1)).F_gSTAB, BinaryResources.GetInt(3)).ToString
                        End If

                    Next
                End If
                ' The header data, Lns and Sig are complete at this point, so the table is added
                ' after a spacer. The last argument is an integer passed through CBool, which
                ' gives True for any nonzero value.
                rp.addSpace(BinaryResources.GetInt(15))
                rp.addTable(BinaryResources.GetInt(1), Lns, Sig, CType(BinaryResources.GetInt(26), BorderSide), NoteFont, BinaryResources.GetInt(3), CBool(BinaryResources.GetInt(0)))

                ' The closing text block comes from the same TextBlocks group as the title and the
                ' introduction, and it is placed after the table.
                rp.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 61978), TextDecoder.Decode("", 58986)), BodyFont)


                ' getReport is called only after every element has been added, so the returned
                ' report holds the full sequence.
                Return rp.getReport()
            Catch ex As Exception
                ' The exception is discarded without logging, and a null report is the only sign
                ' of failure.
                Return Nothing

            End Try
        End Function

        ''' <summary>
        ''' Soil Types Report
        ''' </summary>
        Public Shared Function soilTypes(a As Integer) As XtraReport
            ' This works like designCodes: any exception while building makes the function return
            ' Nothing, and nothing is rethrown.
            Try

                Dim rp As New Reports.XtraReportBuilder
                ' The borings come from the project-wide Project3D collection. The design section
                ' supplies only the index of the boring to use.
                Dim Bors = CountryLookup.Project3D.Borings
                Dim N As Integer = Bors.Count - BinaryResources.GetInt(0)

                Dim str_Table As String = ""

                ' The title, introduction and the text after each table share a TextBlocks group
                ' key that differs from the one designCodes uses.
                str_Table = TextBlocks.getBlock(TextDecoder.Decode("", 61383), TextDecoder.Decode("", 59698))

                Dim TX = rp.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), str_Table, TitleFont)
                TX.Borders = CType(BinaryResources.GetInt(19), BorderSide)
                TX.BorderWidth = BinaryResources.GetFloat(2)
                rp.addSpace(BinaryResources.GetInt(15))
                str_Table = TextBlocks.getBlock(TextDecoder.Decode("", 61383), TextDecoder.Decode("", 62132))
                rp.addLines(BinaryResources.GetInt(1), str_Table, BodyFont)
                ' The start and end bounds are the same BoringIndex, so the body handles only the
                ' boring linked to design section a. An index outside Borings throws and leads to
                ' Nothing.
                For bor As Integer = CountryLookup.DesignSections(a).BoringIndex To CountryLookup.DesignSections(a).BoringIndex Step BinaryResources.GetInt(0)

                    ' The layer count decides the size of the second dimension of sig. The layer
                    ' loop below runs from GetInt(0) through nLayers, inclusive.
                    Dim nLayers As Integer = Bors(bor).Nlayers
                    ' Only the first four entries of lns are assigned. The rest keep the Integer
                    ' default of zero, and the array's length has to match sig's first dimension
                    ' for addTable.
                    Dim lns(BinaryResources.GetInt(15) - 1) As Integer
                    lns(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                    lns(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
                    lns(BinaryResources.GetInt(3)) = BinaryResources.GetInt(290)
                    lns(BinaryResources.GetInt(2)) = BinaryResources.GetInt(290)
                    ' The header strings sit at second index GetInt(1), and layer lr is written
                    ' directly at index lr, with no offset. This works because the layer loop
                    ' starts at GetInt(0), past the header position.
                    Dim sig(BinaryResources.GetInt(16) - 1, nLayers + BinaryResources.GetInt(0) - 1) As String
                    sig(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59139)
                    sig(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57786)
                    sig(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62235)
                    sig(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61931)
                    ' For each layer the loop writes four values: the rounded EL value, the name
                    ' of the layer referenced by the boring, and the rounded OCR and Ko values.
                    ' The numbers go through Math.Round to GetInt(3) decimals and are formatted
                    ' with the current culture.
                    For lr As Integer = BinaryResources.GetInt(0) To nLayers Step BinaryResources.GetInt(0)
                        sig(BinaryResources.GetInt(1), lr) = Math.Round(Bors(bor).EL(lr), BinaryResources.GetInt(3)).ToString
                        ' The layer name comes from the project's Sleeves collection, looked up
                        ' through the boring's MyLayerIndex for that layer. An index outside
                        ' Sleeves throws and ends the report with Nothing.
                        sig(BinaryResources.GetInt(0), lr) = CountryLookup.Project3D.Sleeves(Bors(bor).MyLayerIndex(lr)).Name
                        sig(BinaryResources.GetInt(3), lr) = Math.Round(Bors(bor).OCR(lr), BinaryResources.GetInt(3)).ToString
                        sig(BinaryResources.GetInt(2), lr) = Math.Round(Bors(bor).Ko(lr), BinaryResources.GetInt(3)).ToString
                    Next
                    ' The caption is built from separate pieces: two configuration texts chosen by
                    ' index, the boring name, decoded separators, and the boring's X and Y values.
                    ' String.Concat joins them in array order, so reordering the assignments
                    ' changes the caption.
                    Dim titleParts(BinaryResources.GetInt(20) - 1) As String
                    titleParts(BinaryResources.GetInt(1)) = SelectConfigTextByIndex(BinaryResources.GetInt(2086))
                    titleParts(BinaryResources.GetInt(0)) = Bors(bor).Name
                    titleParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60386)
                    titleParts(BinaryResources.GetInt(2)) = SelectConfigTextByIndex(BinaryResources.GetInt(797))
                    titleParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62414)
                    ' X and Y are formatted with ToString and no rounding, so they print at full
                    ' precision in the current culture.
                    titleParts(BinaryResources.GetInt(16)) = Bors(bor).X.ToString
                    titleParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 60386)
                    titleParts(BinaryResources.GetInt(18)) = Bors(bor).Y.ToString
                    titleParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 61979)
                    ' This addTable overload takes the caption plus colours: black, two white
                    ' values and LightCyan. The integer before LightCyan and the CBool-converted
                    ' final integer (True when nonzero) are passed through unchanged to the
                    ' builder.
                    rp.addTable(BinaryResources.GetInt(1), String.Concat(titleParts), lns, sig, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, Color.Black, Color.White, Color.White, BinaryResources.GetInt(0), Color.LightCyan, CBool(BinaryResources.GetInt(0)))
                    ' A text block from the same group is added after each boring table. With the
                    ' single-boring loop above, that happens once.
                    rp.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 61383), TextDecoder.Decode("", 60386)), BodyFont)
                Next

                ' The report holds the title, the introduction, and one captioned table per loop
                ' pass, each followed by its text block.
                Return rp.getReport()
            Catch ex As Exception
                ' As in designCodes, the caught exception is discarded, and the caller gets
                ' Nothing in place of a partial report.
                Return Nothing

            End Try

        End Function
    End Class
End Module
