' Builds DevExpress report sections for a pile design program: surcharge load listings, per-stage
' stress-point and lateral-analysis tables for one pile, and pile cap input data for a design
' section. Each public function creates an XtraReportBuilder, adds a section title with a 2-unit
' bottom border, then appends text, tables, images or nested subreports before returning the built
' report. The single-stage overloads are called by their multi-stage counterparts once per active
' stage, and each result is nested as a subreport. Every function catches any exception and
' returns Nothing, so callers get Nothing both for missing input and for any failure while
' building.
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module Reports

    Partial Public Class SubReport
        'standard fonts 

#Region "Sarguards information"
        ''' <summary>
        ''' Looks up the design section by dsIndex and lays out a title, an intro text block, one
        ''' nested subreport per surcharge, and a legend block. An out-of-range index or any builder
        ''' failure ends in the catch and yields Nothing.
        ''' </summary>
        Public Shared Function surcharges(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim myloads = MOD_3D_Project.DesignSections(dsIndex).Surcharges

                Dim rb As New XtraReportBuilder
                Dim t As XRLabel
                Dim rc As XRControl

                ' The border properties are set through the XRControl reference rc, which points
                ' to the same label object as t.
                t = rb.addLine(SubReport.SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SurchargeLoads", "title"), SubReport.SECTION_TITLE_FONT)
                rc = t
                rc.Borders = BorderSide.Bottom
                rc.BorderWidth = 2

                rb.addSpace(4)

                rb.addLines(0, ReportContent.getBlock("SurchargeLoads", "text"), SubReport.SECTION_TEXT_FONT)

                ' Each surcharge is passed with its zero-based position to surchargeReport. An
                ' empty collection skips the loop, and the report then holds only the title, the
                ' text and the legend.
                For i = 0 To myloads.Count - 1
                    rb.addSubreport(0, surchargeReport(myloads(i), i))
                Next
                rb.addLines(0, ReportContent.getBlock("SurchargeLoads", "legend"), SubReport.SECTION_TEXT_FONT)


                Return rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "stress strenght points along the pile"
        ''' <summary>
        ''' Builds the stress-point section for every stage of one pile. A Nothing pile returns
        ''' Nothing at once, before any builder is created.
        ''' </summary>
        Public Shared Function StressPointsAlongPile(ByRef SP As MOD_PileClass.Pile, ByVal index As Integer) As XtraReport
            Try
                If SP Is Nothing = False Then
                    Dim rb As New XtraReportBuilder

                    Dim lbl = rb.addLine(SubReport.SECTION_TITLE_LEFT, lstr(374), SubReport.SECTION_TITLE_FONT)
                    ' The label returned by addLine is cast to XRControl so that the border can be
                    ' set and the width fixed at 600 after creation.
                    With CType(lbl, XRControl)
                        .Borders = BorderSide.Bottom
                        .BorderWidth = 2
                        .Width = 600
                    End With

                    ' The range 0 To Nstages is inclusive, so Nstages = 2 checks stages 0, 1 and
                    ' 2. Inactive stages are skipped, and each active one adds a spacer followed
                    ' by that stage's table subreport.
                    For sta = 0 To SP.Nstages
                        If SP.IsActive(sta) Then
                            rb.addSpace(4)
                            rb.addSubreport(0, StressPointsAlongPile(SP, index, sta))
                        End If
                    Next
                    Return rb.getReport()
                Else
                    Return Nothing
                End If

            Catch
                Return Nothing
            End Try

        End Function
        ''' <summary>
        ''' Builds one stage's stress-point table. An inactive stage is turned into an exception on
        ''' purpose, so the catch returns Nothing instead of a report.
        ''' </summary>
        Public Shared Function StressPointsAlongPile(ByRef sp As MOD_PileClass.Pile, ByVal index As Integer, ByRef MyN As Integer) As XtraReport
            Try
                Dim Rb As New XtraReportBuilder
                Dim Res As String(,)
                If Not sp.IsActive(MyN) Then Throw New Exception
                ' Res is only declared here and is expected to be filled by this call. If it stays
                ' Nothing, GetUpperBound throws and the function returns Nothing.
                sp.MyPile.GenerateStressPointTable(sp.MyRes.StressPoints(MyN), Res, True, CountryLookup.Project3D.GeneralInfo)
                Dim uB1 = Res.GetUpperBound(0)
                ' Dim Wws(uB1) creates uB1 + 1 entries, so the width array has one slot for each
                ' index of the table's first dimension. For example, uB1 = 5 gives six widths, all
                ' set to 80.
                Dim Wws(uB1) As Integer
                For iR = 0 To uB1
                    Wws(iR) = 80
                Next

                Dim uB2 = Res.GetUpperBound(1)
                Rb.addLine(16, "Stress-strength points along pile Design section: " & index & ", stage " & MyN, SubReport.TABLE_TITLE_FONT)
                Rb.addTable(0, Wws, Res, BorderSide.All, SubReport.TABLE_FONT, 2, True)
                Return Rb.getReport

            Catch
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Lateral counterpart of StressPointsAlongPile, with the same title, the same null check
        ''' and the same active-stage loop from 0 through Nstages inclusive.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateral(ByRef SP As MOD_PileClass.Pile, ByVal index As Integer) As XtraReport
            Try
                If SP Is Nothing = False Then
                    Dim rb As New XtraReportBuilder

                    Dim lbl = rb.addLine(SubReport.SECTION_TITLE_LEFT, lstr(374), SubReport.SECTION_TITLE_FONT)
                    With CType(lbl, XRControl)
                        .Borders = BorderSide.Bottom
                        .BorderWidth = 2
                        .Width = 600
                    End With

                    For sta = 0 To SP.Nstages
                        If SP.IsActive(sta) Then
                            rb.addSpace(4)
                            rb.addSubreport(0, StressPointsAlongPileLateral(SP, index, sta))
                        End If
                    Next
                    Return rb.getReport()
                Else
                    Return Nothing
                End If

            Catch
                Return Nothing
            End Try

        End Function
        ''' <summary>
        ''' Same as the stress-point stage overload, but the table is filled by
        ''' GenerateStressPointTableLateral. An inactive stage again returns Nothing through the
        ''' thrown exception.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateral(ByRef sp As MOD_PileClass.Pile, ByVal index As Integer, ByRef MyN As Integer) As XtraReport
            Try
                Dim Rb As New XtraReportBuilder
                Dim Res As String(,)
                If Not sp.IsActive(MyN) Then Throw New Exception
                sp.MyPile.GenerateStressPointTableLateral(sp.MyRes.StressPoints(MyN), Res, True, CountryLookup.Project3D.GeneralInfo)
                Dim uB1 = Res.GetUpperBound(0)
                Dim Wws(uB1) As Integer
                For iR = 0 To uB1
                    Wws(iR) = 80
                Next

                Dim uB2 = Res.GetUpperBound(1)
                Rb.addLine(16, "Lateral soil data points along pile Design section: " & index & ", stage " & MyN, SubReport.TABLE_TITLE_FONT)
                Rb.addTable(0, Wws, Res, BorderSide.All, SubReport.TABLE_FONT, 2, True)
                Return Rb.getReport

            Catch
                Return Nothing
            End Try

        End Function
#End Region

        ''' <summary>
        ''' Builds the lateral analysis results for all stages. It first describes the pile, then
        ''' nests one result subreport per active stage. A Nothing pile returns Nothing.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateralTableResults(ByRef SP As MOD_PileClass.Pile, ByVal index As Integer, ByRef DS As SummaryTableBuilder.DesignSection) As XtraReport
            Try
                If SP Is Nothing = False Then
                    Dim rb As New XtraReportBuilder

                    Dim lbl = rb.addLine(SubReport.SECTION_TITLE_LEFT, "Computed Values of Pile Loading and Deflection for all stages", SubReport.SECTION_TITLE_FONT)
                    With CType(lbl, XRControl)
                        .Borders = BorderSide.Bottom
                        .BorderWidth = 2
                        .Width = 600
                    End With

                    ' A helical pile is described by a single section name looked up through
                    ' SP.MyPile.Index. Other piles list every depth segment in Li.
                    If SP.IsHelical Then
                        rb.addText(0, "Helical pile section: " & CountryLookup.HelicalAnchors(SP.MyPile.Index).Name, SubReport.SECTION_TEXT_FONT)
                    Else
                        rb.addText(0, "Pile sections with depth", SubReport.SECTION_TEXT_FONT)
                        For s = 0 To SP.MyPile.Li.Count - 1
                            ' Depths are rounded to 3 decimals and followed by the length unit.
                            ' For example, Li = 0, Lf = 2.5 with unit "m" prints "From 0m to 2.5m
                            ' pile is: " followed by the section name.
                            rb.addText(0, "From " & System.Math.Round(SP.MyPile.Li(s).Li, 3) & DS.ProjectInfo.UnitL & " to " & System.Math.Round(SP.MyPile.Li(s).Lf, 3) & DS.ProjectInfo.UnitL & " pile is: " & CountryLookup.NonHelicalSections(SP.MyPile.Li(s).NonHelicalIndex).Name, SubReport.SECTION_TEXT_FONT)
                        Next
                    End If


                    For sta = 0 To SP.Nstages
                        If SP.IsActive(sta) Then
                            rb.addSpace(4)
                            rb.addSubreport(0, StressPointsAlongPileLateralTableR(SP, index, sta, DS))
                        End If
                    Next
                    Return rb.getReport()
                Else
                    Return Nothing
                End If

            Catch
                Return Nothing
            End Try

        End Function
        ''' <summary>
        ''' Builds one stage's lateral result table and lists the pile-head loads for that stage
        ''' above it. The table data comes from sp.MyRes, which also receives the stage number.
        ''' </summary>
        Public Shared Function StressPointsAlongPileLateralTableR(ByRef sp As MOD_PileClass.Pile, ByVal index As Integer, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection) As XtraReport
            Try
                Dim Rb As New XtraReportBuilder
                Dim Res As String(,)
                If Not sp.IsActive(MyN) Then Throw New Exception
                sp.MyRes.GenerateLateralAnalysisPointResultsTable(sp.MyRes.StressPoints(MyN), Res, True, CountryLookup.Project3D.GeneralInfo, MyN)
                Dim uB1 = Res.GetUpperBound(0)
                Dim Wws(uB1) As Integer
                For iR = 0 To uB1
                    Wws(iR) = 80
                Next
                ' Columns 0 and 1 are narrowed to 50 and column 7 is widened to 140. This needs
                ' uB1 >= 7, meaning at least eight entries. With a smaller table the index fails,
                ' the catch runs, and the stage yields Nothing.
                Wws(1) = 50
                Wws(0) = 50
                Wws(7) = 140

                Dim uB2 = Res.GetUpperBound(1)
                ' The shear value is the larger magnitude of the primary and secondary horizontal
                ' X loads, reported without its sign. For example, -12 and 8 give 12. Only the
                ' first entry of Anchors3 is read, so an empty list ends in the catch.
                Dim mS As Double = System.Math.Max(System.Math.Abs(DS.Anchors3(0).MyLoads.HorizontalXPrimary(MyN)), System.Math.Abs(DS.Anchors3(0).MyLoads.HorizontalXSecondary(MyN)))
                ' Unlike the shear value, the axial force keeps its sign. The secondary value
                ' replaces the primary only when its magnitude is strictly larger. For example,
                ' primary 5 and secondary -9 give -9, and a tie keeps the primary value.
                Dim Fz As Double = DS.Anchors3(0).MyLoads.AxialPrimary(MyN)
                If System.Math.Abs(DS.Anchors3(0).MyLoads.AxialSecondary(MyN)) > System.Math.Abs(Fz) Then
                    Fz = DS.Anchors3(0).MyLoads.AxialSecondary(MyN)
                End If
                Dim mOM As Double = DS.Anchors3(0).MyLoads.MomentResults(MyN)

                Rb.addLine(0, "Load conditions at pile top for Design section: " & index & ", stage " & MyN, SubReport.TABLE_TITLE_FONT)
                ' Forces are rounded to RoundF digits and the moment to RoundM digits. Each is
                ' followed by its unit string from ProjectInfo.
                Rb.addText(0, "Shear force at pile head : " & System.Math.Round(mS, DS.ProjectInfo.RoundF) & DS.ProjectInfo.UnitF, SubReport.SECTION_TEXT_FONT)
                Rb.addText(0, "Axial force at pile head : " & System.Math.Round(Fz, DS.ProjectInfo.RoundF) & DS.ProjectInfo.UnitF, SubReport.SECTION_TEXT_FONT)
                Rb.addText(0, "Moment force at pile head: " & System.Math.Round(mOM, DS.ProjectInfo.RoundM) & DS.ProjectInfo.UnitM, SubReport.SECTION_TEXT_FONT)
                Rb.addLine(16, "Lateral analysis results points along pile Design section: " & index & ", stage " & MyN, SubReport.TABLE_TITLE_FONT)
                Rb.addTable(0, Wws, Res, BorderSide.All, SubReport.TABLE_FONT, 2, False)
                Return Rb.getReport

            Catch
                Return Nothing
            End Try

        End Function
#Region "New Report user input"

        ''' <summary>
        ''' Writes the input data for every pile cap (footing) in the design section. A section with
        ''' no footings returns Nothing before any report is built, so the caller can leave the
        ''' section out entirely.
        ''' </summary>
        Public Shared Function PileGroupPileCapInput(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim myDS = MOD_3D_Project.DesignSections(dsIndex)
                If myDS.Footings.Count = 0 Then Return Nothing

                Dim rb As New XtraReportBuilder
                ' The page break comes first so that the pile cap section always starts on a new
                ' page.
                rb.addPageBreak()

                Dim lbl = rb.addLine(SubReport.SECTION_TITLE_LEFT, "PILE CAP INPUT DATA, DESIGN SECTION: " & myDS.Name, SubReport.SECTION_TITLE_FONT)
                With CType(lbl, XRControl)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                For Each Foot In myDS.Footings
                    rb.addSpace(4)

                    rb.addLine(0, "Pile cap: " & Foot.Name, SubReport.SECTION_TEXT_FONT)
                    rb.addLine(0, "Shape: " & Foot.ReturnShapeDescription(), SubReport.SECTION_TEXT_FONT)
                    rb.addLine(0, "Coordinates: x= " & System.Math.Round(Foot.CenterX, 3) & ", y= " & System.Math.Round(Foot.CenterY, 3) & ", Base Elev.= " & System.Math.Round(Foot.BaseElevation, 3) & myDS.ProjectInfo.UnitL, SubReport.SECTION_TEXT_FONT)
                    rb.addLine(0, "Thickness T= " & System.Math.Round(Foot.Thickness, 3) & MOD_3D_Project.GeneralInfo().UnitL, SubReport.SECTION_TEXT_FONT)

                    ' The shape codes select which dimension line is printed. 0 prints both
                    ' widths, 2 adds a chamfer taken from Eccentricity, 1 prints the radius, 3 and
                    ' 4 print the radius to the corners, and 5 prints only a heading. Any other
                    ' code prints no dimension line.
                    Select Case Foot.Shape
                        Case 0
                            rb.addLine(0, "Dimensions Bx = " & System.Math.Round(Foot.BaseWidthX, 3) & myDS.ProjectInfo.UnitL & ", By= " & System.Math.Round(Foot.BaseWidthY, 3) & myDS.ProjectInfo.UnitL, SubReport.SECTION_TEXT_FONT)
                        Case 1
                            rb.addLine(0, "Radius r= " & System.Math.Round(Foot.Radius, 3) & myDS.ProjectInfo.UnitL, SubReport.SECTION_TEXT_FONT)
                        Case 3, 4
                            rb.addLine(0, "Radius to corners r= " & System.Math.Round(Foot.Radius, 3) & myDS.ProjectInfo.UnitL, SubReport.SECTION_TEXT_FONT)
                        Case 2
                            rb.addLine(0, "Dimensions Bx = " & System.Math.Round(Foot.BaseWidthX, 3) & myDS.ProjectInfo.UnitL & ", By= " & System.Math.Round(Foot.BaseWidthY, 3) & myDS.ProjectInfo.UnitL & ", chamfer c= " & System.Math.Round(Foot.Eccentricity, 3) & myDS.ProjectInfo.UnitL, SubReport.SECTION_TEXT_FONT)
                        Case 5
                            rb.addLine(0, "User defined pile cap coordinates:", SubReport.SECTION_TEXT_FONT)
                    End Select

                    rb.addLine(0, "Concrete material: " & CountryLookup.Concrete(Foot.ConcMatIndex).Name, SubReport.SECTION_TEXT_FONT)

                    If Foot.IgnorePileCapWeight Then
                        rb.addText(0, "Warning: Pile cap weight ignored.", SubReport.SECTION_TEXT_FONT)
                    End If

                    ' Only the codes -1 through 2 produce a line, and -1 is worded as a warning.
                    ' Any other mode prints nothing.
                    Select Case Foot.LateralGroupMode
                        Case -1
                            rb.addText(0, "Warning: Lateral pile group interaction effects are ignored.", SubReport.SECTION_TEXT_FONT)
                        Case 0
                            rb.addText(0, "Lateral pile group interaction effects considered with default approach.", SubReport.SECTION_TEXT_FONT)
                        Case 1
                            rb.addText(0, "Lateral pile group interaction effects considered with user p factors.", SubReport.SECTION_TEXT_FONT)
                        Case 2
                            rb.addText(0, "Lateral pile group interaction effects considered at x and y axis independent of loading direction.", SubReport.SECTION_TEXT_FONT)

                    End Select

                    Select Case Foot.VerticalGroupMode
                        Case -1
                            rb.addText(0, "Warning: Vertical pile group interaction effects are ignored.", SubReport.SECTION_TEXT_FONT)
                        Case 0
                            rb.addText(0, "Vertical pile interaction group effects considered with default approach.", SubReport.SECTION_TEXT_FONT)
                        Case 1
                            rb.addText(0, "Vertical pile interaction effects considered with user p factors.", SubReport.SECTION_TEXT_FONT)
                        Case 2
                            rb.addText(0, "Vertical pile interaction effects with Poulos and Davis floating pile charts.", SubReport.SECTION_TEXT_FONT)
                    End Select

                    ' The plan is drawn onto a 622 x 500 bitmap cleared to white so that areas
                    ' left undrawn are not transparent. The Using block disposes the Graphics
                    ' object after drawing, and the bitmap itself is then handed to the report.
                    Dim Myimag As New Bitmap(622, 500)
                    Using g As Graphics = Graphics.FromImage(Myimag)
                        g.Clear(Color.White)
                        Foot.DrawReportPlan(0, g, 622, 500, myDS, False, 0, 0)
                    End Using
                    rb.addImage(0, Myimag)

                    ' LoadType 0 prints one summary table. LoadType 1 prints each load point's
                    ' local coordinates followed by one table per sub-load. Any other value prints
                    ' no load section.
                    Select Case Foot.LoadType
                        Case 0
                            rb.addLine(0, ("Single load defined at pile cap center:"), SubReport.SECTION_TEXT_FONT)
                            Dim Res = Foot.GenerateSingleLoadSummary(myDS.ProjectInfo)
                            Dim uB1 = Res.GetUpperBound(0)
                            Dim Wws(uB1) As Integer
                            For iR = 0 To uB1
                                Wws(iR) = 80
                            Next
                            rb.addTable(0, Wws, Res, BorderSide.All, SubReport.SECTION_TEXT_FONT, 2, True)

                        Case 1
                            rb.addLine(0, ("Multiple loads defined on pile cap:"), SubReport.SECTION_TEXT_FONT)
                            For Each ld In Foot.MyLoads
                                rb.addLine(0, ("Loads at local coordinates, x=" & System.Math.Round(ld.X, 3) & ", y= " & System.Math.Round(ld.Y, 3)), SubReport.SECTION_TEXT_FONT)
                                ' Res is declared once per load point and refilled by each
                                ' sub-load's GenerateTable call before its widths are computed.
                                Dim Res As String(,)
                                For Each subLd In ld.MyLoads
                                    subLd.GenerateTable(Res, myDS.ProjectInfo)
                                    Dim uB1 = Res.GetUpperBound(0)
                                    Dim Wws(uB1) As Integer
                                    For iR = 0 To uB1
                                        Wws(iR) = 80
                                    Next
                                    rb.addTable(0, Wws, Res, BorderSide.All, SubReport.SECTION_TEXT_FONT, 2, True)
                                Next
                            Next
                    End Select

                    ' The pile input table is added only when the footing has piles, so an empty
                    ' cap shows no table.
                    If Foot.Piles.Count > 0 Then
                        Dim P = Foot.GeneratePileInputTable(myDS.ProjectInfo)
                        Dim uB1 = P.GetUpperBound(0)
                        Dim Wws(uB1) As Integer
                        For iR = 0 To uB1
                            Wws(iR) = 80
                        Next
                        rb.addTable(0, Wws, P, BorderSide.All, SubReport.SECTION_TEXT_FONT, 2, True)
                    End If
                    ' The trailing spacer separates consecutive pile caps in the report.
                    rb.addSpace(4)
                Next

                Return rb.getReport()
            Catch
                Return Nothing
            End Try

        End Function

#End Region
    End Class


End Module
