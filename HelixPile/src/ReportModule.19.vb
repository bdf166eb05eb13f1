Partial Module ReportModule

    Partial Class ReportBuilder

        ''' <summary>
        ''' Builds the subreport for one surcharge, following the same pattern as lineLoadReport. A
        ''' header band holds a title label showing number, X1 and X2; a label chosen by
        ''' IsPermanent; an optional wall label; and a per-stage table. Any exception returns
        ''' Nothing.
        ''' </summary>
        Private Shared Function surcharge(ByRef item As SurchargeCalculations.Surcharge, ByVal number As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try


                ' The result variable is created first and filled in place; if an exception
                ' occurs, the Catch returns Nothing and this object is discarded.
                surcharge = New DevExpress.XtraReports.UI.XtraReport

                Dim rh As New DevExpress.XtraReports.UI.ReportHeaderBand
                rh.Height = BinaryResources.GetInt(1)
                ' th is the running vertical offset: each label is placed at th, and th then grows
                ' by that label's height.
                Dim th As Integer = BinaryResources.GetInt(1)

                Dim xrl As New DevExpress.XtraReports.UI.XRLabel
                With xrl
                    ' The & operator converts number, X1 and X2 to text. A missing configuration
                    ' node makes InnerText throw, and the subreport then returns Nothing.
                    .Text = ConfigNode.SelectSingleNode(TextDecoder.Decode("Surcharge", 58739)).InnerText & number & TextDecoder.Decode("", 58605) & item.X1 & TextDecoder.Decode("", 60060) & item.X2
                    .Top = th
                    .Left = BinaryResources.GetInt(27)
                    .Height = BinaryResources.GetInt(27)
                    .Width = BinaryResources.GetInt(861)
                    .Font = SectionFont
                End With
                rh.Controls.Add(xrl)
                th += BinaryResources.GetInt(27)

                xrl = New DevExpress.XtraReports.UI.XRLabel
                With xrl
                    ' IIf evaluates both SelectSingleNode calls, so both configuration nodes must
                    ' exist even though only one text is shown.
                    .Text = IIf(item.IsPermanent, ConfigNode.SelectSingleNode(TextDecoder.Decode("Permanent", 63076)).InnerText, ConfigNode.SelectSingleNode(TextDecoder.Decode("Intermittent", 57481)).InnerText)
                    .Top = th
                    .Left = BinaryResources.GetInt(1)
                    .Height = BinaryResources.GetInt(25)
                    .Width = BinaryResources.GetInt(340)
                    .Font = BodyFont
                End With
                rh.Controls.Add(xrl)
                th += BinaryResources.GetInt(25)

                ' Only surcharges on a wall get this label, which shifts the table down by one
                ' label height.
                If item.IsOnWall Then
                    xrl = New DevExpress.XtraReports.UI.XRLabel
                    With xrl
                        .Text = ConfigNode.SelectSingleNode(TextDecoder.Decode("Wall", 59089)).InnerText & item.WallIndex
                        .Top = th
                        .Left = BinaryResources.GetInt(1)
                        .Height = BinaryResources.GetInt(25)
                        .Width = BinaryResources.GetInt(340)
                        .Font = BodyFont
                    End With
                    rh.Controls.Add(xrl)
                    th += BinaryResources.GetInt(25)
                End If

                ' One width per table column; these index expressions are the same ones used for
                ' the first dimension of s below.
                Dim l(BinaryResources.GetInt(21) - 1) As Integer
                l(BinaryResources.GetInt(1)) = BinaryResources.GetInt(295)
                l(BinaryResources.GetInt(0)) = BinaryResources.GetInt(295)
                l(BinaryResources.GetInt(3)) = BinaryResources.GetInt(290)
                l(BinaryResources.GetInt(2)) = BinaryResources.GetInt(290)

                l(BinaryResources.GetInt(15)) = BinaryResources.GetInt(290)
                l(BinaryResources.GetInt(16)) = BinaryResources.GetInt(290)
                l(BinaryResources.GetInt(17)) = BinaryResources.GetInt(290)
                l(BinaryResources.GetInt(18)) = BinaryResources.GetInt(290)
                l(BinaryResources.GetInt(19)) = BinaryResources.GetInt(290)
                l(BinaryResources.GetInt(20)) = BinaryResources.GetInt(290)

                ' ts and tis are the two status captions, read once and reused in the header and
                ' in each stage row.
                Dim ts As String = ConfigNode.SelectSingleNode(TextDecoder.Decode("Surcharge", 59803)).InnerText
                Dim tis As String = ConfigNode.SelectSingleNode(TextDecoder.Decode("Inactive", 60336)).InnerText
                ' s is indexed (column, row): two header rows come first, then stage j's values at
                ' row j + BinaryResources.GetInt(3).
                Dim s(BinaryResources.GetInt(21) - 1, item.Stages.Count + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
                s(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("Surchargeno.", 60671)
                s(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("Stress", 60141)
                s(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("Inputthrough", 62075)
                s(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("Z", 57454)

                s(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("RotatedX", 60504)
                s(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("RotatedZ", 58618)

                s(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("x2", 59541)

                s(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("X3", 61853)
                s(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("RotatedX3", 62859)
                s(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("RotatedZ3", 62735)

                s(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = ""
                ' Second header row: the two status captions joined for the status column, and for
                ' each coordinate or load column a caption built around GeneralInfo.pan or
                ' GeneralInfo.c.
                s(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = ts & TextDecoder.Decode("Stress", 60981) & tis
                s(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("FromcenterofTunnel", 62247)
                s(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("FromcenterofTunnel", 62247)

                s(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.c & TextDecoder.Decode("FromcenterofTunnel", 62247)
                s(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.c & TextDecoder.Decode("FromcenterofTunnel", 62247)

                s(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("FromcenterofTunnel", 62247)

                s(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.pan & TextDecoder.Decode("FromcenterofTunnel", 62247)
                s(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.c & TextDecoder.Decode("FromcenterofTunnel", 62247)
                s(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = TextDecoder.Decode("Distance", 59814) & CountryLookup.GeneralInfo.c & TextDecoder.Decode("FromcenterofTunnel", 62247)

                Dim j As Integer
                ' Each stage row writes its status, the surcharge's X1 and X2, and that stage's
                ' Z1, qX1 and qZ1. Numeric values go into the string array by implicit conversion.
                For j = BinaryResources.GetInt(1) To item.Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    s(BinaryResources.GetInt(1), j + BinaryResources.GetInt(3)) = j.ToString
                    ' Whether a row reads ts or tis comes from the stage's own IsActive, not from
                    ' the surcharge as a whole.
                    s(BinaryResources.GetInt(0), j + BinaryResources.GetInt(3)) = IIf(item.Stages(j).IsActive, ts, tis)
                    s(BinaryResources.GetInt(3), j + BinaryResources.GetInt(3)) = item.X1
                    s(BinaryResources.GetInt(2), j + BinaryResources.GetInt(3)) = item.Stages(j).Z1
                    s(BinaryResources.GetInt(15), j + BinaryResources.GetInt(3)) = item.Stages(j).qX1
                    s(BinaryResources.GetInt(16), j + BinaryResources.GetInt(3)) = item.Stages(j).qZ1
                    s(BinaryResources.GetInt(17), j + BinaryResources.GetInt(3)) = item.X2
                    s(BinaryResources.GetInt(18), j + BinaryResources.GetInt(3)) = item.Stages(j).Z1
                    s(BinaryResources.GetInt(19), j + BinaryResources.GetInt(3)) = item.Stages(j).qX1
                    s(BinaryResources.GetInt(20), j + BinaryResources.GetInt(3)) = item.Stages(j).qZ1
                Next

                ' createTable builds the table control from the width array and the filled cell
                ' array; the border value is passed as a plain integer and converted implicitly.
                Dim xrt As DevExpress.XtraReports.UI.XRTable = Reports.Utils.createTable(item.Stages.Count + BinaryResources.GetInt(0), BinaryResources.GetInt(19), l, s, BinaryResources.GetInt(26), TableFont, Color.Black, BorderColor, GridColor, BinaryResources.GetInt(3), AccentColor)

                ' Top uses the final th, so the table sits under the last label placed, whether or
                ' not the wall label was added.
                xrt.Top = BinaryResources.GetInt(1) + th
                xrt.Left = BinaryResources.GetInt(1)
                rh.Controls.Add(xrt)

                ' Adding the band is the last step; the function result already refers to the
                ' report created at the start.
                surcharge.Bands.Add(rh)

            Catch ex As Exception
                Return Nothing
            End Try


        End Function

        ''' <summary>
        ''' Builds the surcharge block for one design section: a bordered title, a heading, one
        ''' subreport per surcharge from surcharge, and a closing line. The Catch is empty and the
        ''' result is never set on that path, so any failure returns Nothing.
        ''' </summary>
        Public Shared Function surcharges(ByVal sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim ls As List(Of SurchargeCalculations.Surcharge) = CountryLookup.DesignSections(sectionIndex).Surcharges

                Dim rr As New Reports.XtraReportBuilder

                ' The label returned by addLine is styled in this With block after it has already
                ' been added to the builder.
                With rr.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock(TextDecoder.Decode("Surcharges", 62109), TextDecoder.Decode("Add_Edit", 58609)), TitleFont)
                    .Borders = BinaryResources.GetInt(19)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                rr.addSpace(BinaryResources.GetInt(15))
                rr.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("Surcharges", 62109), TextDecoder.Decode("Export_to_excel", 58804)), BodyFont)

                ' Each surcharge is numbered by its list position, which is passed as the number
                ' shown in its title.
                For k As Integer = BinaryResources.GetInt(1) To ls.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    rr.addSubreport(BinaryResources.GetInt(1), ReportBuilder.surcharge(ls(k), k))
                Next

                rr.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("Surcharges", 62109), TextDecoder.Decode("Average", 62846)), BodyFont)

                ' The report is assembled only after every subreport and the closing line have
                ' been added.
                surcharges = rr.getReport

            Catch ex As Exception

            End Try

        End Function

    End Class

    Partial Class ReportBuilder

        ''' <summary>
        ''' Builds the stress-point report for one pile: a bordered title, then for each active
        ''' stage a spacer and the per-stage subreport from the three-argument overload. Returns
        ''' Nothing when renderer is Nothing or when any step throws.
        ''' </summary>
        Public Shared Function StressPointsAlongPile(ByRef renderer As MOD_PileClass.Pile, ByVal pileNumber As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try


                If renderer Is Nothing Then Return Nothing

                Dim rr As New Reports.XtraReportBuilder
                ' Item(0) is the first control the builder holds, which is this title because the
                ' builder is new; the border width and width settings below depend on that order.
                rr.addLine(BinaryResources.GetInt(70), SelectConfigTextByIndex(BinaryResources.GetInt(372)), TitleFont).Borders = BinaryResources.GetInt(19)
                rr.Item(0).BorderWidth = BinaryResources.GetFloat(2)
                rr.Item(0).Width = BinaryResources.GetInt(340)

                ' Stages run from BinaryResources.GetInt(1) up to Nstages() inclusive. Inactive
                ' stages are skipped entirely and add neither space nor subreport.
                For k As Integer = BinaryResources.GetInt(1) To renderer.Nstages() Step BinaryResources.GetInt(0)
                    If renderer.IsActive(k) Then
                        rr.addSpace(BinaryResources.GetInt(15))
                        rr.addSubreport(BinaryResources.GetInt(1), StressPointsAlongPile(renderer, pileNumber, k))
                    End If
                Next


                StressPointsAlongPile = rr.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds one stage's stress-point table for a pile: a heading with the pile and stage
        ''' numbers, and a table filled by GenerateStressPointTable. An inactive stage deliberately
        ''' raises an exception, so the Catch returns Nothing for it.
        ''' </summary>
        Public Shared Function StressPointsAlongPile(ByRef renderer As MOD_PileClass.Pile, ByVal pileNumber As Integer, ByRef stage As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim s As New Reports.XtraReportBuilder

                If Not renderer.IsActive(stage) Then Throw New Exception

                ' x is declared without bounds and handed to GenerateStressPointTable, which must
                ' allocate and fill it. If it stays Nothing, GetUpperBound throws and the method
                ' returns Nothing.
                Dim x(,) As String

                renderer.MyPile.GenerateStressPointTable(renderer.MyRes.StressPoints(stage), x, BinaryResources.GetInt(0), CountryLookup.Project3D.GeneralInfo)
                ' y is the upper bound of x's second dimension; k holds one column width per index
                ' from BinaryResources.GetInt(1) to y.
                Dim y As Integer = x.GetUpperBound(BinaryResources.GetInt(1))
                Dim k(y + BinaryResources.GetInt(0)) As Integer
                Dim l As Integer
                ' Every column gets the same width, BinaryResources.GetInt(364).
                For l = BinaryResources.GetInt(1) To y Step BinaryResources.GetInt(0)
                    k(l) = BinaryResources.GetInt(364)
                Next
                Dim n As Integer = x.GetUpperBound(BinaryResources.GetInt(0))

                ' The heading joins decoded fixed text with the pile number and the stage number.
                s.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("PileNo.", 57392) & pileNumber & TextDecoder.Decode("StageNo.", 61669) & stage, SectionFont)
                ' addTable takes x as it is, so the table's layout is whatever
                ' GenerateStressPointTable produced.
                s.addTable(BinaryResources.GetInt(1), k, x, BinaryResources.GetInt(26), TableFont)

                StressPointsAlongPile = s.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Lateral counterpart of the two-argument StressPointsAlongPile. It uses the same title
        ''' and the same active-stage loop, but hands each stage to the lateral three-argument
        ''' overload.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateral(ByRef renderer As MOD_PileClass.Pile, ByVal pileNumber As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try


                If renderer Is Nothing Then Return Nothing

                Dim rr As New Reports.XtraReportBuilder
                rr.addLine(BinaryResources.GetInt(70), SelectConfigTextByIndex(BinaryResources.GetInt(372)), TitleFont).Borders = BinaryResources.GetInt(19)
                rr.Item(0).BorderWidth = BinaryResources.GetFloat(2)
                rr.Item(0).Width = BinaryResources.GetInt(340)

                For k As Integer = BinaryResources.GetInt(1) To renderer.Nstages() Step BinaryResources.GetInt(0)
                    If renderer.IsActive(k) Then
                        rr.addSpace(BinaryResources.GetInt(15))
                        rr.addSubreport(BinaryResources.GetInt(1), StressPointsAlongPileLateral(renderer, pileNumber, k))
                    End If
                Next


                StressPointsAlongPileLateral = rr.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Same steps as the per-stage StressPointsAlongPile, except that the cells come from
        ''' GenerateStressPointTableLateral and the heading uses its own caption.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateral(ByRef renderer As MOD_PileClass.Pile, ByVal pileNumber As Integer, ByRef stage As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim s As New Reports.XtraReportBuilder

                If Not renderer.IsActive(stage) Then Throw New Exception

                Dim x(,) As String

                ' As in the non-lateral version, x must come back allocated from this call;
                ' otherwise the bound lookups throw and Nothing is returned.
                renderer.MyPile.GenerateStressPointTableLateral(renderer.MyRes.StressPoints(stage), x, BinaryResources.GetInt(0), CountryLookup.Project3D.GeneralInfo)
                Dim y As Integer = x.GetUpperBound(BinaryResources.GetInt(1))
                Dim k(y + BinaryResources.GetInt(0)) As Integer
                Dim l As Integer
                For l = BinaryResources.GetInt(1) To y Step BinaryResources.GetInt(0)
                    k(l) = BinaryResources.GetInt(364)
                Next
                Dim n As Integer = x.GetUpperBound(BinaryResources.GetInt(0))

                s.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("Lateralpressure", 63486) & pileNumber & TextDecoder.Decode("StageNo.", 60357) & stage, SectionFont)
                s.addTable(BinaryResources.GetInt(1), k, x, BinaryResources.GetInt(26), TableFont)

                StressPointsAlongPileLateral = s.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the lateral pressure results report for a pile: a bordered title, lines
        ''' describing how the pile is made up, then one subreport per active stage from
        ''' StressPointsAlongPileLateralTableR using the given section. Returns Nothing if renderer
        ''' is Nothing or any step throws.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateralTableResults(ByRef renderer As MOD_PileClass.Pile, ByVal pileNumber As Integer, ByRef section As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport

            Try

                If renderer Is Nothing Then Return Nothing

                Dim rr As New Reports.XtraReportBuilder

                With rr.addLine(BinaryResources.GetInt(70), TextDecoder.Decode("Lateralpressure", 63306), TitleFont)
                    .Borders = BinaryResources.GetInt(19)
                    .BorderWidth = BinaryResources.GetFloat(2)
                    .Width = BinaryResources.GetInt(340)
                End With

                ' A helical pile is described by one line naming its anchor, looked up in
                ' CountryLookup.HelicalAnchors by MyPile.Index.
                If renderer.IsHelical Then
                    rr.addText(BinaryResources.GetInt(1), TextDecoder.Decode("AnchorCategory", 58762) & CountryLookup.HelicalAnchors(renderer.MyPile.Index).Name, BodyFont)
                Else
                    rr.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 63659), BodyFont)
                    ' Otherwise there is one line per entry in Li, giving its lower and upper
                    ' bound rounded to BinaryResources.GetInt(2) decimals with the unit
                    ' section.ProjectInfo.pan. The line then names the section found through
                    ' NonHelicalIndex; an index missing from NonHelicalSections throws and the
                    ' whole report becomes Nothing.
                    For j As Integer = BinaryResources.GetInt(1) To renderer.MyPile.Li.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        rr.addText(BinaryResources.GetInt(1), TextDecoder.Decode("Section", 60493) & Math.Round(CDbl(renderer.MyPile.Li(j).LowerBound), BinaryResources.GetInt(2)) & section.ProjectInfo.pan & TextDecoder.Decode("to", 59211) & Math.Round(CDbl(renderer.MyPile.Li(j).UpperBound), BinaryResources.GetInt(2)) & section.ProjectInfo.pan & TextDecoder.Decode(".", 62644) & CountryLookup.NonHelicalSections(renderer.MyPile.Li(j).NonHelicalIndex).Name, BodyFont)
                    Next
                End If

                ' Only active stages get a spacer and a subreport, added in stage order.
                For k As Integer = BinaryResources.GetInt(1) To renderer.Nstages() Step BinaryResources.GetInt(0)
                    If renderer.IsActive(k) Then
                        rr.addSpace(BinaryResources.GetInt(15))
                        rr.addSubreport(BinaryResources.GetInt(1), StressPointsAlongPileLateralTableR(renderer, pileNumber, k, section))
                    End If
                Next

                StressPointsAlongPileLateralTableResults = rr.getReport()

            Catch ex As Exception
                Return Nothing
            End Try


        End Function

    End Class

End Module
