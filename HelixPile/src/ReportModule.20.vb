Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds a subreport for one load case of a pile: a heading, the governing loads of the
        ''' section's first anchor, and the lateral stress-point table. Any failure returns Nothing,
        ''' including an inactive load case, so callers must skip Nothing rather than add it as an
        ''' empty page. The ByRef arguments are only read here.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateralTableR(ByRef pileresults As MOD_PileClass.Pile, ByVal expandnumoutput As Integer, ByRef LoadingNum As Integer, ByRef PileGroup As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim R As New Reports.XtraReportBuilder
                ' The bare exception is caught by the Catch below, so an inactive case leaves by
                ' the same Nothing path as a real error.
                If Not pileresults.IsActive(LoadingNum) Then Throw New Exception
                Dim Tbl(,) As String
                ' Tbl is only declared above and is read right after this call, so this call must
                ' fill it. If it stays Nothing, GetUpperBound throws and the method returns
                ' Nothing.
                pileresults.MyRes.GenerateLateralAnalysisPointResultsTable(pileresults.MyRes.StressPoints(LoadingNum), Tbl, True, CountryLookup.Project3D.GeneralInfo, LoadingNum)
                ' The first array index is treated as the column index, so the width array gets
                ' one entry per column. An upper bound of 8 gives 9 widths, each 364 before the
                ' overrides below.
                Dim LengthforCellCount As Integer = Tbl.GetUpperBound(0)
                Dim ColWidthsData(LengthforCellCount) As Integer
                For k = 0 To LengthforCellCount
                    ColWidthsData(k) = 364
                Next
                ' The two leading columns are narrowed and the eighth is made narrower than the
                ' rest. Writing index 7 needs an upper bound of at least 7; a narrower table
                ' raises IndexOutOfRangeException, which ends in Nothing.
                ColWidthsData(0) = 54
                ColWidthsData(1) = 54
                ColWidthsData(7) = 307

                Dim rows As Integer = Tbl.GetUpperBound(1)
                ' Magnitudes are compared and the sign is dropped: primary -12.4 and secondary 9.1
                ' give m = 12.4. Only Anchors3(0) is read, so the section needs at least one
                ' anchor with loads for this case.
                Dim m As Double = Math.Max(Math.Abs(PileGroup.Anchors3(0).MyLoads.HorizontalXPrimary(LoadingNum)), Math.Abs(PileGroup.Anchors3(0).MyLoads.HorizontalXSecondary(LoadingNum)))
                Dim P As Double = PileGroup.Anchors3(0).MyLoads.AxialPrimary(LoadingNum)
                ' Unlike m, the axial value keeps its sign: primary 5 and secondary -8 give P =
                ' -8. On equal magnitudes the primary value stays.
                If Math.Abs(PileGroup.Anchors3(0).MyLoads.AxialSecondary(LoadingNum)) > Math.Abs(P) Then P = PileGroup.Anchors3(0).MyLoads.AxialSecondary(LoadingNum)
                Dim MZ As Double = PileGroup.Anchors3(0).MyLoads.MomentResults(LoadingNum)
                R.addLine(0, TextStart_Load & expandnumoutput & TextMid_Load & LoadingNum, SectionFont)
                ' Both forces are rounded with DistDecimals, while the moment below uses Style as
                ' its digit count. Math.Round accepts only 0 to 15 digits, and any other value
                ' throws into the Catch.
                R.addText(0, m_MaximumStressPointLoads & Math.Round(m, PileGroup.ProjectInfo.DistDecimals) & PileGroup.ProjectInfo.Coating, BodyFont)
                R.addText(0, m_CorrespondingResultantStress & Math.Round(P, PileGroup.ProjectInfo.DistDecimals) & PileGroup.ProjectInfo.Coating, BodyFont)
                R.addText(0, m_CorrespondingResultantMoment & System.Math.Round(MZ, PileGroup.ProjectInfo.Style) & PileGroup.ProjectInfo.Material, BodyFont)
                R.addLine(27, TextStart_Load & expandnumoutput & TextMid_Load & LoadingNum, SectionFont)
                R.addTable(0, ColWidthsData, Tbl, 26, TableFont, BorderThickness, False)
                Return R.getReport
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the input summary for every pile cap in the design section at PileGroupNum. Each
        ''' cap adds descriptive lines, a plan image, its loads and its pile table, all appended to
        ''' one builder in that order. An index outside DesignSections, or a failure on any cap,
        ''' returns Nothing for the whole group.
        ''' </summary>
        Public Shared Function PileGroupPileCapInput(ByVal PileGroupNum As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim PG As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(PileGroupNum)
                ' This is checked before any builder exists, so a group without caps yields
                ' Nothing rather than a page holding only a title.
                If PG.Footings.Count = 0 Then Return Nothing

                Dim R As New Reports.XtraReportBuilder

                ' The page break comes first so each group starts on a fresh page. Its title is
                ' underlined by a bottom border of width 2 across a width of 340.
                R.addPageBreak()
                With R.addLine(70, "Pile Group " & PG.Name, TitleFont)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 340
                End With
                For Each PC As FootingModule.Footing In PG.Footings
                    R.addSpace(4)
                    R.addLine(0, "Pile Cap: " & PC.Name, BodyFont)
                    R.addLine(0, "Pile Cap Description: " & PC.ReturnShapeDescription, BodyFont)
                    R.addLine(0, "Pile Cap Center Location: {" & Math.Round(PC.CenterX, 3) & ", " & Math.Round(PC.CenterY, 3) & ", " & Math.Round(PC.BaseElevation, 3) & PG.ProjectInfo.DistanceLabelAbr, BodyFont)
                    R.addLine(0, "Pile cap Thickness: " & Math.Round(PC.Thickness, 3) & CountryLookup.GeneralInfo.DistanceLabelAbr, BodyFont)
                    ' Shape codes work as follows: 0 is a rectangle, 1 a circle, and 2 an octagon
                    ' with Eccentricity printed as its corner length. Codes 3 and 4 reuse Radius
                    ' as the centre-to-vertex distance, and 5 prints only a fixed note. Any other
                    ' code prints no dimension line.
                    Select Case PC.Shape
                        Case 0 'rectangle
                            R.addLine(0, "Pile Cap Width: " & Math.Round(PC.BaseWidthX, 3) & PG.ProjectInfo.DistanceLabelAbr & ", " &
                               "Pile Cap Length: " & Math.Round(PC.BaseWidthY, 3) & PG.ProjectInfo.DistanceLabelAbr, BodyFont)
                        Case 1 'Circle
                            R.addLine(0, "Pile Cap Radius: " & Math.Round(PC.Radius, 3) & PG.ProjectInfo.DistanceLabelAbr, BodyFont)
                        Case 3, 4 'Pentagon, Hexagon
                            R.addLine(0, "Pile length from center to vertex: " & Math.Round(PC.Radius, 3) & PG.ProjectInfo.DistanceLabelAbr, BodyFont)
                        Case 2 'Octagon
                            R.addLine(0, "Pile Cap Width: " & Math.Round(PC.BaseWidthX, 3) & PG.ProjectInfo.DistanceLabelAbr & ", " &
                                "Pile Cap Length: " & Math.Round(PC.BaseWidthY, 3) & PG.ProjectInfo.DistanceLabelAbr & ", " &
                                "Corner Length: " & Math.Round(PC.Eccentricity, 3) & PG.ProjectInfo.DistanceLabelAbr, BodyFont)
                        Case 5 'polygon
                            R.addLine(0, m_PolygonRequireIntegers, BodyFont)
                    End Select
                    ' ConcMatIndex indexes CountryLookup.Concrete directly. An index out of range
                    ' aborts the report for every cap, not only this one.
                    R.addLine(0, "Concrete Material Used: " & CountryLookup.Concrete(PC.ConcMatIndex).Name, BodyFont)

                    If PC.IgnorePileCapWeight Then R.addText(0, m_PileCapWeightIgnored, BodyFont)
                    ' Only modes -1 to 2 print a line, and other values add nothing. The vertical
                    ' mode below follows the same rule.
                    Select Case PC.LateralGroupMode
                        Case -1 'not modeled
                            R.addText(0, m_PileCapLateralNotModeled, BodyFont)
                        Case 0
                            R.addText(0, m_PileCapLateralRigid, BodyFont)
                        Case 1
                            R.addText(0, m_PileCapLateralModeledX, BodyFont)
                        Case 2
                            R.addText(0, m_PileCapLateralModeledXY, BodyFont)
                    End Select
                    Select Case PC.VerticalGroupMode
                        Case -1 'not modeled
                            R.addText(0, m_PileCapVerticalModeledFirst, BodyFont)
                        Case 0
                            R.addText(0, m_PileCapVerticalRigid, BodyFont)
                        Case 1
                            R.addText(0, m_PileCapVerticalUniform, BodyFont)
                        Case 2
                            R.addText(0, m_PileCapVerticalNonUniform, BodyFont)
                    End Select
                    ' The bitmap size and the size passed to DrawReportPlan are both 2120 by 861,
                    ' so the plan is laid out over the whole image. Clearing to white first keeps
                    ' the new bitmap's transparent background from showing.
                    Dim B As New Bitmap(2120, 861)
                    Dim G As Graphics = Graphics.FromImage(B)
                    G.Clear(Color.White)
                    PC.DrawReportPlan(0, G, 2120, 861, PG, False, 0, 0)
                    R.addImage(0, B)

                    'add footing loads
                    Select Case PC.LoadType
                        ' Load types other than the two handled here add no load section for the
                        ' cap.
                        Case FootingModule.CapStyles.SingleLoad
                            R.addLine(0, m_PileCapLoading_Single, BodyFont)

                            ' The same width rule applies as above: one 364 entry per first-index
                            ' position of the generated summary.
                            Dim TBL(,) As String = PC.GenerateSingleLoadSummary(PG.ProjectInfo)
                            Dim LengthforCellCount As Integer = TBL.GetUpperBound(0)
                            Dim ColWidthsData(LengthforCellCount) As Integer
                            For k = 0 To LengthforCellCount
                                ColWidthsData(k) = 364
                            Next
                            R.addTable(0, ColWidthsData, TBL, 26, BodyFont, 2, True)
                        Case FootingModule.CapStyles.MultipleLoadGroups
                            R.addLine(0, m_PileCapLoading_Multiple, BodyFont)
                            ' Each load group prints its X, Y location once, then one table per
                            ' load it holds, in list order. A group with three loads therefore
                            ' yields one location line and three tables.
                            For Each LG As Loads.LoadGroup In PC.MyLoads
                                R.addLine(0, m_PileCapLoadLocation & Math.Round(LG.X, 3) & ", " & Math.Round(LG.Y, 3), BodyFont)
                                For Each l In LG.MyLoads
                                    Dim TBL(,) As String
                                    ' TBL is declared just above and used next, so GenerateTable
                                    ' must fill it. A table left as Nothing throws and ends the
                                    ' whole report.
                                    l.GenerateTable(TBL, PG.ProjectInfo)
                                    Dim LengthforCellCount As Integer = TBL.GetUpperBound(0)
                                    Dim ColWidthsData(LengthforCellCount) As Integer
                                    For k = 0 To LengthforCellCount
                                        ColWidthsData(k) = 364
                                    Next
                                    R.addTable(0, ColWidthsData, TBL, 26, BodyFont, 2, True)
                                Next
                            Next
                    End Select

                    ' Caps without piles still get their description, plan and loads; only the
                    ' pile table is left out for them.
                    If PC.Piles.Count > 0 Then
                        Dim TBL(,) As String = PC.GeneratePileInputTable(PG.ProjectInfo)
                        Dim LengthforCellCount As Integer = TBL.GetUpperBound(0)
                        Dim ColWidthsData(LengthforCellCount) As Integer
                        For k = 0 To LengthforCellCount
                            ColWidthsData(k) = 364
                        Next
                        R.addTable(0, ColWidthsData, TBL, 26, BodyFont, 2, True)
                    End If
                    R.addSpace(4)
                Next

                Return R.getReport

            Catch
                Return Nothing
            End Try
        End Function
        ' Report lines of the lateral stress-point table and of the pile cap input (group modes as Reports.16 words them).
        Private Const TextStart_Load As String = "Stress points along the pile, output "
        Private Const TextMid_Load As String = ", load case "
        Private Const m_MaximumStressPointLoads As String = "Maximum lateral load: "
        Private Const m_CorrespondingResultantStress As String = "Corresponding axial load: "
        Private Const m_CorrespondingResultantMoment As String = "Corresponding moment: "
        Private Const m_PolygonRequireIntegers As String = "Polygonal pile cap (dimensions as given by its vertices)"
        Private Const m_PileCapWeightIgnored As String = "Pile cap weight is ignored. "
        Private Const m_PileCapLateralNotModeled As String = "Warning: lateral pile group interaction effects are ignored. "
        Private Const m_PileCapLateralRigid As String = "Lateral pile group interaction effects considered with the default approach. "
        Private Const m_PileCapLateralModeledX As String = "Lateral pile group interaction effects considered with user p factors. "
        Private Const m_PileCapLateralModeledXY As String = "Lateral pile group interaction effects considered at the x and y axes, independent of the loading direction. "
        Private Const m_PileCapVerticalModeledFirst As String = "Warning: vertical pile group interaction effects are ignored. "
        Private Const m_PileCapVerticalRigid As String = "Vertical pile group interaction effects considered with the default approach. "
        Private Const m_PileCapVerticalUniform As String = "Vertical pile group interaction effects considered with user factors. "
        Private Const m_PileCapVerticalNonUniform As String = "Vertical pile group interaction effects from the Poulos and Davis floating pile charts. "
        Private Const m_PileCapLoading_Single As String = "Pile cap loading: single load"
        Private Const m_PileCapLoading_Multiple As String = "Pile cap loading: multiple load groups"
        Private Const m_PileCapLoadLocation As String = "Load location: "
    End Class
End Module
