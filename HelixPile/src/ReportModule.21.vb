Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module ReportModule

    Partial Public Class ReportBuilder


        ''' <summary>
        ''' For each pile cap of the section, prints a reaction-summary heading, splits the stage
        ''' summary into two tables along its first index, and then adds the critical pile summary.
        ''' Returns Nothing when the section has no caps or when any step throws, including an index
        ''' outside DesignSections.
        ''' </summary>
        Public Shared Function PileGroupStageSummaryResults(ByRef SectionInd As Integer) As XtraReport
            Try

                Dim mysect = CountryLookup.DesignSections(SectionInd)

                If mysect.Footings.Count = 0 Then Return Nothing

                Dim myReport As New Reports.XtraReportBuilder
                myReport.addPageBreak()
                ' The same title block opens every builder in this file that prints a group title,
                ' so group headings look alike. Its border, border width and width are all taken
                ' from BinaryResources.
                With myReport.addLine(BinaryResources.GetInt(70), "Pile Group  : " & mysect.Name, TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                    .Width = BinaryResources.GetInt(340)
                End With


                For Each Fnd In mysect.Footings


                    ' The summary's first index is the one paired with ColNums widths in addTable,
                    ' so the split below runs across that index. Each entry keeps all of its
                    ' second-index positions, up to colno.
                    Dim mSummary(,) = Fnd.RES.GenerateStageSummary(BinaryResources.GetInt(0) <> 0, mysect.ProjectInfo, BinaryResources.GetInt(0) <> 0)
                    myReport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 62102) & Fnd.Name & " Footing Reaction Summary", BodyFont)


                    mSummary.GetUpperBound(BinaryResources.GetInt(1))
                    Dim ColNums() As Integer


                    Dim rowno = mSummary.GetUpperBound(BinaryResources.GetInt(1))
                    Dim colno = mSummary.GetUpperBound(BinaryResources.GetInt(0))

                    ' ColNums and NewMSum share a first-index size, so every first-index position
                    ' of the leading slice gets a width. The loop copies source positions
                    ' unshifted, from its start through the BinaryResources.GetInt(21) bound.
                    ReDim ColNums(BinaryResources.GetInt(22) - 1)
                    Dim NewMSum(BinaryResources.GetInt(22) - 1, colno + BinaryResources.GetInt(0) - 1) As String
                    For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                        ColNums(i) = BinaryResources.GetInt(364)
                        For j = BinaryResources.GetInt(1) To colno Step BinaryResources.GetInt(0)
                            NewMSum(i, j) = mSummary(i, j)
                        Next
                    Next

                    myReport.addTable(BinaryResources.GetInt(1), ColNums, NewMSum, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    ' The second table takes the remaining positions. It is sized from rowno less
                    ' the same GetInt(21) bound, and each target position i reads source position
                    ' i + GetInt(21), so the two slices do not overlap apart from the entry
                    ' restored below.
                    ReDim ColNums(rowno - BinaryResources.GetInt(21) + BinaryResources.GetInt(0) - 1)
                    Dim NewMSum2(rowno - BinaryResources.GetInt(21) + BinaryResources.GetInt(0) - 1, colno + BinaryResources.GetInt(0) - 1) As String
                    For i = BinaryResources.GetInt(1) To rowno - BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                        ColNums(i) = BinaryResources.GetInt(364)
                        For j = BinaryResources.GetInt(1) To colno Step BinaryResources.GetInt(0)
                            NewMSum2(i, j) = mSummary(i + BinaryResources.GetInt(21), j)
                        Next
                    Next

                    ' After the shifted copy, the loop-start position of the second table is
                    ' overwritten with the same position from the source. The second table
                    ' therefore begins with the first table's leading entry instead of the shifted
                    ' one.
                    For j = BinaryResources.GetInt(1) To colno Step BinaryResources.GetInt(0)
                        NewMSum2(BinaryResources.GetInt(1), j) = mSummary(BinaryResources.GetInt(1), j)
                    Next
                    myReport.addTable(BinaryResources.GetInt(1), ColNums, NewMSum2, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    'pile summary table

                    Dim mPS(,) = Fnd.GeneratePileCriticalSummary(mysect.ProjectInfo)

                    ' The critical pile summary is printed whole. Like the other tables, it gets
                    ' one width per first-index position, filled by the loop from its start
                    ' through Rc.
                    Dim Rc = mPS.GetUpperBound(BinaryResources.GetInt(1))
                    ReDim ColNums(Rc + BinaryResources.GetInt(0) - 1)
                    For i = BinaryResources.GetInt(1) To Rc Step BinaryResources.GetInt(0)
                        ColNums(i) = BinaryResources.GetInt(364)
                    Next


                    myReport.addTable(BinaryResources.GetInt(1), ColNums, mPS, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)

                Next

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Draws side-view result images for each pile line of each cap. For every stage marked
        ''' IncludeInReport and every pile Y, it adds three pairs of images, each pair followed by a
        ''' page break. Unlike the contour builders, it does not filter stages by the cap's IsActive
        ''' flags. Returns Nothing when there are no caps or when any drawing throws.
        ''' </summary>
        Public Shared Function PileGroupLateralPileResultGraphs(ByRef SectionInd As Integer) As XtraReport


            Try

                Dim mysect = CountryLookup.DesignSections(SectionInd)

                If mysect.Footings.Count = 0 Then Return Nothing


                Dim myReport As New Reports.XtraReportBuilder
                myReport.addPageBreak()
                With myReport.addLine(BinaryResources.GetInt(70), "Pile Group  : " & mysect.Name, TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                    .Width = BinaryResources.GetInt(340)
                End With

                Dim imageWidth As Integer = BinaryResources.GetInt(1565)
                Dim imageHeıght As Integer = BinaryResources.GetInt(1067)

                ' lc is the upper bound of UnitConversions.MemberFlags across the dimension
                ' selected by GetInt(1). fltr below is sized from lc, so every flag index written
                ' later must fall inside that size, or the report ends in Nothing.
                Dim lc = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))

                For Each Fnd In mysect.Footings

                    Dim myPileAxes As New List(Of Double)
                    myPileAxes = Fnd.ListOfPileY
                    ' Caps whose pile Y list has no more entries than the GetInt(1) threshold
                    ' produce no images at all.
                    If myPileAxes.Count <= BinaryResources.GetInt(1) Then Continue For
                    ' fltr is allocated once per cap and shared by every stage, axis and image, so
                    ' each draw sees whatever the previous assignments left. The order of the flag
                    ' writes before each call decides what gets drawn.
                    Dim fltr(lc + BinaryResources.GetInt(0) - 1) As Boolean

                    ' The stage range comes from the cap's IsActive bounds, but Stages belongs to
                    ' the section. The section must hold at least that many stages, or the lookup
                    ' throws into the Catch.
                    For st = BinaryResources.GetInt(1) To Fnd.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If mysect.Stages(st).IncludeInReport = False Then Continue For

                        For Each y In myPileAxes

                            ' Each pair gets one heading showing the rounded Y and the
                            ' ProjectInfo.pan suffix. The heading is repeated at the top of each
                            ' following pair because every pair ends with a page break.
                            myReport.addLine(BinaryResources.GetInt(1), "Lateral Piles  (Y = " & Math.Round(y, BinaryResources.GetInt(2)) & mysect.ProjectInfo.pan, BodyFont)

                            Dim bmp As New Bitmap(imageWidth, imageHeıght)
                            Dim G As Graphics = Graphics.FromImage(bmp)
                            G.Clear(Color.White)


                            ' Each pass resets these three entries so that its first image does
                            ' not inherit the settings the third pair left on the previous axis.
                            fltr(BinaryResources.GetInt(72)) = BinaryResources.GetInt(0) <> 0
                            fltr(BinaryResources.GetInt(19)) = BinaryResources.GetInt(0) <> 0
                            fltr(BinaryResources.GetInt(21)) = BinaryResources.GetInt(1) <> 0
                            ' The Y window is centred on the current pile line, running from y
                            ' minus to y plus the same GetDouble(82) distance, so only piles near
                            ' that line are drawn. All six images use this window.
                            Fnd.DrawReportSideView(st, G, imageWidth, imageHeıght, y - BinaryResources.GetDouble(82), y + BinaryResources.GetDouble(82), mysect, fltr, BinaryResources.GetInt(1) <> 0)         'lateral pile
                            myReport.addImage(BinaryResources.GetInt(1), bmp)

                            'pile cap support
                            Dim bmp80 As New Bitmap(imageWidth, imageHeıght)
                            Dim G80 As Graphics = Graphics.FromImage(bmp80)
                            G80.Clear(Color.White)

                            ' The second image of a pair swaps the two entries set for the first
                            ' image, while the last argument stays the same. The two images
                            ' therefore differ only in these flags.
                            fltr(BinaryResources.GetInt(19)) = BinaryResources.GetInt(1) <> 0
                            fltr(BinaryResources.GetInt(21)) = BinaryResources.GetInt(0) <> 0
                            Fnd.DrawReportSideView(st, G80, imageWidth, imageHeıght, y - BinaryResources.GetDouble(82), y + BinaryResources.GetDouble(82), mysect, fltr, BinaryResources.GetInt(1) <> 0)  'pile cap--> cap connection
                            myReport.addImage(BinaryResources.GetInt(1), bmp80)

                            myReport.addSpace(BinaryResources.GetInt(21))
                            myReport.addPageBreak()
                            '2. ANALYSIS FORCE
                            Dim bmp2 As New Bitmap(imageWidth, imageHeıght)
                            Dim G2 As Graphics = Graphics.FromImage(bmp2)
                            G2.Clear(Color.White)

                            myReport.addLine(BinaryResources.GetInt(1), "Lateral Piles  (Y = " & Math.Round(y, BinaryResources.GetInt(2)) & mysect.ProjectInfo.pan, BodyFont)

                            fltr(BinaryResources.GetInt(19)) = BinaryResources.GetInt(0) <> 0
                            fltr(BinaryResources.GetInt(21)) = BinaryResources.GetInt(1) <> 0
                            ' The second pair repeats the flag settings of the first pair but
                            ' passes the other value as the last argument of DrawReportSideView.
                            Fnd.DrawReportSideView(st, G2, imageWidth, imageHeıght, y - BinaryResources.GetDouble(82), y + BinaryResources.GetDouble(82), mysect, fltr, BinaryResources.GetInt(0) <> 0)   ' 2D- FEM
                            myReport.addImage(BinaryResources.GetInt(1), bmp2)


                            Dim bmp82 As New Bitmap(imageWidth, imageHeıght)
                            Dim G82 As Graphics = Graphics.FromImage(bmp82)
                            G82.Clear(Color.White)
                            fltr(BinaryResources.GetInt(19)) = BinaryResources.GetInt(1) <> 0
                            fltr(BinaryResources.GetInt(21)) = BinaryResources.GetInt(0) <> 0
                            Fnd.DrawReportSideView(st, G82, imageWidth, imageHeıght, y - BinaryResources.GetDouble(82), y + BinaryResources.GetDouble(82), mysect, fltr, BinaryResources.GetInt(0) <> 0)   ' pile-cap Connection
                            myReport.addImage(BinaryResources.GetInt(1), bmp82)

                            myReport.addSpace(BinaryResources.GetInt(21))
                            myReport.addPageBreak()

                            '3. Reaction force
                            Dim bmp4 As New Bitmap(imageWidth, imageHeıght)
                            Dim G4 As Graphics = Graphics.FromImage(bmp4)
                            G4.Clear(Color.White)
                            myReport.addLine(BinaryResources.GetInt(1), "Lateral Piles  (Y = " & Math.Round(y, BinaryResources.GetInt(2)) & mysect.ProjectInfo.pan, BodyFont)

                            ' The third pair sets both swapped entries alike and changes two more.
                            ' Its two images share those flags and differ only in the last
                            ' argument.
                            fltr(BinaryResources.GetInt(19)) = BinaryResources.GetInt(1) <> 0
                            fltr(BinaryResources.GetInt(21)) = BinaryResources.GetInt(1) <> 0
                            fltr(BinaryResources.GetInt(RowHeight)) = BinaryResources.GetInt(0) <> 0
                            fltr(BinaryResources.GetInt(72)) = BinaryResources.GetInt(1) <> 0

                            Fnd.DrawReportSideView(st, G4, imageWidth, imageHeıght, y - BinaryResources.GetDouble(82), y + BinaryResources.GetDouble(82), mysect, fltr, BinaryResources.GetInt(1) <> 0)
                            myReport.addImage(BinaryResources.GetInt(1), bmp4)

                            Dim bmp86 As New Bitmap(imageWidth, imageHeıght)
                            Dim G86 As Graphics = Graphics.FromImage(bmp86)
                            G86.Clear(Color.White)
                            Fnd.DrawReportSideView(st, G86, imageWidth, imageHeıght, y - BinaryResources.GetDouble(82), y + BinaryResources.GetDouble(82), mysect, fltr, BinaryResources.GetInt(0) <> 0)
                            myReport.addImage(BinaryResources.GetInt(1), bmp86)


                            myReport.addSpace(BinaryResources.GetInt(21))
                            myReport.addPageBreak()
                            ' The entry changed for the third pair is set back to a fixed value
                            ' before the next pass, so the next axis or stage does not start from
                            ' the third pair's value.
                            fltr(BinaryResources.GetInt(RowHeight)) = BinaryResources.GetInt(1) <> 0
                        Next
                    Next

                Next


                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Joins the DX and DY contour builders as two subreports, in that order. Each child adds
        ''' its own page break and group title, so each direction starts on a new page.
        ''' </summary>
        Public Shared Function PileGroupPileCapLateralContours(ByRef SectionInd As Integer) As XtraReport


            Try

                Dim myReport As New Reports.XtraReportBuilder

                myReport.addSubreport(BinaryResources.GetInt(1), PileGroupPileCapDXcontours(SectionInd))
                myReport.addSubreport(BinaryResources.GetInt(1), PileGroupPileCapDYcontours(SectionInd))

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Uses the same composition for shear, joining the results of
        ''' PileGroupPileCapShearVxxcontours and PileGroupPileCapShearVyycontours in that order.
        ''' </summary>
        Public Shared Function PileGroupPileCapShearContours(ByRef SectionInd As Integer) As XtraReport


            Try

                Dim myReport As New Reports.XtraReportBuilder

                myReport.addSubreport(BinaryResources.GetInt(1), PileGroupPileCapShearVxxcontours(SectionInd))
                myReport.addSubreport(BinaryResources.GetInt(1), PileGroupPileCapShearVyycontours(SectionInd))

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Uses the same composition for moments, joining the Mxx result and then the Myy result.
        ''' </summary>
        Public Shared Function PileGroupPileCapMomentContours(ByRef SectionInd As Integer) As XtraReport

            Try

                Dim myReport As New Reports.XtraReportBuilder

                myReport.addSubreport(BinaryResources.GetInt(1), PileGroupPileCapMxxcontours(SectionInd))
                myReport.addSubreport(BinaryResources.GetInt(1), PileGroupPileCapMyycontours(SectionInd))

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ' Dx contours
        Public Shared Function PileGroupPileCapDXcontours(ByRef SectionInd As Integer) As XtraReport


            ' For each cap and each stage that is both marked IncludeInReport and active for that
            ' cap, adds a heading with the cap and stage names and one plan contour image. The DY
            ' and DZ builders below follow the same steps.
            Try
                Dim mysect = CountryLookup.DesignSections(SectionInd)

                If mysect.Footings.Count = 0 Then Return Nothing


                Dim myReport As New Reports.XtraReportBuilder
                myReport.addPageBreak()

                With myReport.addLine(BinaryResources.GetInt(70), "Pile Group  : " & mysect.Name, TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                    .Width = BinaryResources.GetInt(340)
                End With

                Dim lc = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))
                For Each Fnd In mysect.Footings
                    For st = BinaryResources.GetInt(1) To Fnd.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        ' On Booleans, And does not short-circuit, so IsActive(st) is read even
                        ' for excluded stages. Both values must be True for an image to be drawn.
                        If (mysect.Stages(st).IncludeInReport And Fnd.IsActive(st)) = False Then Continue For


                        myReport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 60634) & Fnd.Name & "     " & mysect.Stages(st).Name, BodyFont)
                        ' The bitmap and the size passed to DrawReportPlan come from the same two
                        ' variables, so the plan is laid out across the whole image.
                        Dim imageWidth As Integer = BinaryResources.GetInt(2120)
                        Dim imageHeıght As Integer = BinaryResources.GetInt(340)
                        Dim bmp As New Bitmap(imageWidth, imageHeıght)
                        Dim G As Graphics = Graphics.FromImage(bmp)
                        G.Clear(Color.White)
                        Fnd.DrawReportPlan(BinaryResources.GetInt(1), G, imageWidth, imageHeıght, mysect, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0), BinaryResources.GetInt(1))    'dx
                        myReport.addImage(BinaryResources.GetInt(1), bmp)


                    Next
                Next

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds the DY contour pages with the same heading, filter and image steps as the DX
        ''' builder: one image per active, included stage of each cap.
        ''' </summary>
        Public Shared Function PileGroupPileCapDYcontours(ByRef SectionInd As Integer) As XtraReport


            Try
                Dim mysect = CountryLookup.DesignSections(SectionInd)

                If mysect.Footings.Count = 0 Then Return Nothing


                Dim myReport As New Reports.XtraReportBuilder
                myReport.addPageBreak()

                With myReport.addLine(BinaryResources.GetInt(70), "Pile Group  : " & mysect.Name, TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                    .Width = BinaryResources.GetInt(340)
                End With

                Dim lc = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))
                For Each Fnd In mysect.Footings
                    For st = BinaryResources.GetInt(1) To Fnd.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                        If (mysect.Stages(st).IncludeInReport And Fnd.IsActive(st)) = False Then Continue For

                        myReport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 57965) & Fnd.Name & "      " & mysect.Stages(st).Name, BodyFont)
                        Dim imageWidth As Integer = BinaryResources.GetInt(2120)
                        Dim imageHeıght As Integer = BinaryResources.GetInt(340)

                        Dim bmp As New Bitmap(imageWidth, imageHeıght)
                        Dim G As Graphics = Graphics.FromImage(bmp)
                        G.Clear(Color.White)
                        Fnd.DrawReportPlan(BinaryResources.GetInt(1), G, imageWidth, imageHeıght, mysect, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0), BinaryResources.GetInt(1))        'dy
                        myReport.addImage(BinaryResources.GetInt(1), bmp)


                    Next
                Next

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function
        ''' <summary>
        ''' Builds the DZ contour pages the same way. Its DrawReportPlan call passes GetInt(2) where
        ''' the DX and DY calls pass GetInt(0).
        ''' </summary>
        Public Shared Function PileGroupPileCapDZcontours(ByRef SectionInd As Integer) As XtraReport


            Try
                Dim mysect = CountryLookup.DesignSections(SectionInd)

                If mysect.Footings.Count = 0 Then Return Nothing


                Dim myReport As New Reports.XtraReportBuilder
                myReport.addPageBreak()

                With myReport.addLine(BinaryResources.GetInt(70), "Pile Group  : " & mysect.Name, TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                    .Width = BinaryResources.GetInt(340)
                End With

                Dim lc = UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))
                For Each Fnd In mysect.Footings
                    For st = BinaryResources.GetInt(1) To Fnd.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If (mysect.Stages(st).IncludeInReport And Fnd.IsActive(st)) = False Then Continue For

                        myReport.addLine(BinaryResources.GetInt(1), TextDecoder.Decode("", 59051) & Fnd.Name & "     " & mysect.Stages(st).Name, BodyFont)
                        Dim imageWidth As Integer = BinaryResources.GetInt(2120)
                        Dim imageHeıght As Integer = BinaryResources.GetInt(340)

                        Dim bmp As New Bitmap(imageWidth, imageHeıght)
                        Dim G As Graphics = Graphics.FromImage(bmp)
                        G.Clear(Color.White)
                        Fnd.DrawReportPlan(BinaryResources.GetInt(1), G, imageWidth, imageHeıght, mysect, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(2), BinaryResources.GetInt(1))        'dz
                        myReport.addImage(BinaryResources.GetInt(1), bmp)


                    Next
                Next

                Return myReport.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

    End Class


End Module
