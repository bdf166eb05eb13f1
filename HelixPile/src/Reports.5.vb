' Builds DevExpress report summaries for one design section, either a single-stage sketch or a
' quick analysis summary with a title, optional warning text, sketches and result tables. Both
' functions take the section from MOD_3D_Project.DesignSections by index, draw onto GDI+ bitmaps
' through MOD_DesignSection.UpdateExcavationStages, and pass the images and string tables to an
' XtraReportBuilder whose getReport result is returned. The summary changes shared display flags
' and the DrawMyResults array for its sketch and puts them back afterwards. Analysis mode 0
' produces per-pile tables and charts; other modes produce pile-cap tables and a plan view.
Imports System.Drawing
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module Reports


    Partial Public Class SubReport


        '''********************************************************************
        ''' <summary>
        ''' generate a screen shot
        ''' </summary>
        '''********************************************************************
        Public Shared Function quickSummaryScreen(ByVal dsIndex As Integer, ByVal stIndex As Integer) As XtraReport

            ' The builder collects report content in call order, so the image added below becomes
            ' the report's only content.
            Dim builder As XtraReportBuilder = New XtraReportBuilder()
            Try


                ' The bitmap is 622 wide, but the drawing below is given a 570 by 780 area, which
                ' leaves a strip at the right edge blank.
                Dim img As Bitmap = New Bitmap(622, 780)
                Dim g As Graphics = Graphics.FromImage(img)
                Dim ProjFile As String

                ProjFile = MyProjectFilename

                ' Long project paths keep their first 5 and last 60 characters joined by "..". For
                ' example, a 100-character name becomes 5 + 2 + 60 = 67 characters, so it fits in
                ' the info rectangle.
                If ProjFile.Length > 60 Then
                    ProjFile = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(ProjFile.Length - 60)
                End If
                g.Clear(Color.White)


                ' Draws the requested stage of the section, with its geometry and ground profile,
                ' using the shared origin XoGen and ZoGen shifted up by 50 and the current
                ' DrawMyResults switches.
                Call MOD_DesignSection.UpdateExcavationStages(MOD_3D_Project.DesignSections(dsIndex), g, 570, 780,
                                            MOD_3D_Project.DesignSections(dsIndex).Stages(stIndex),
                                            MOD_3D_Project.DesignSections(dsIndex).Geometry,
                                            MOD_3D_Project.DesignSections(dsIndex).GroundProfile,
                                            stIndex, XoGen, ZoGen - 50, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, True, DrawMyResults, dsIndex, False, False, 0, 0)
                ' The graphics object is released before the bitmap is passed on, so any later
                ' drawing must create a new Graphics from the image.
                g.Dispose()

                ' When the info rectangle is enabled, Utils.insertInfoRectangle wraps the sketch
                ' with the stage name, engineer, company, owner, version, shortened project file
                ' and today's date. Its result is what goes into the report.
                If Reports.useInfoRectInSketches Then
                    builder.addImage(0, Utils.insertInfoRectangle(img, MOD_3D_Project.DesignSections(dsIndex).Stages(stIndex).Name, CountryLookup.Project3D.GeneralInfo.Engineer, CountryLookup.Project3D.GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, ProjFile, Date.Now.ToShortDateString))
                Else
                    builder.addImage(0, img)
                End If

                Return builder.getReport()


            Catch ex As Exception

                ' Any exception while drawing or building gives Nothing instead of a partial
                ' report, so callers must check for it.
                Return Nothing

            End Try

        End Function
        ''' <summary>
        ''' Builds the quick summary for the section at dsIndex. withSketch adds the
        ''' controlling-stage sketch. withDiagrams is accepted but never read in this function.
        ''' Returns Nothing if an exception reaches the outer Try.
        ''' </summary>
        Public Shared Function quickSummary(ByVal dsIndex As Integer, ByVal withSketch As Boolean, ByVal withDiagrams As Boolean) As XtraReport

            Dim builder As XtraReportBuilder = New XtraReportBuilder()

            Try
                Dim DS As SummaryTableBuilder.DesignSection
                DS = MOD_3D_Project.DesignSections(dsIndex)

                ' Starts at the last stage. The sketch section replaces this with the first pile's
                ' critical stage before drawing.
                Dim stIndex = DS.Stages.Count - 1
                Dim ProjFile As String

                ProjFile = MyProjectFilename

                If ProjFile.Length > 60 Then
                    ProjFile = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(ProjFile.Length - 60)
                End If


                builder.addLine(0, "Quick analysis summary for design section: " & DS.Name, SECTION_TITLE_FONT)


                ' A warning is printed only when RunsDX is positive; otherwise the title line is
                ' followed directly by the content below.
                If RunsDX > 0 Then
                    builder.addText(0, "WARNING: Stability analysis 502 detected. Foundation model possibly unsafe.", SECTION_TEXT_FONT)
                    builder.addText(0, "Please e-mail support@vendor.example for help with this model.", SECTION_TEXT_FONT)
                End If

                ' Lx becomes True when the first anchor has a nonzero primary or secondary
                ' horizontal Y load in any checked stage. It then adds the extra y-y sketch and
                ' the y-direction lateral charts further down. It is only evaluated in analysis
                ' mode 0.
                Dim Lx As Boolean = False

                If DS.DeepFNDanalysisMode = 0 Then

                    For i = 0 To DS.GetNumberOfStages()
                        If (DS.Anchors3(0).MyLoads.HorizontalYPrimary(i) <> 0 Or DS.Anchors3(0).MyLoads.HorizontalYSecondary(i) <> 0) Then
                            Lx = True
                            Exit For
                        End If
                    Next

                End If


                ' sketch section
                If withSketch = True Then

                    ' Sizes are worked out as follows. 750x650 with a drawing area of 650x600,
                    ' scaled by 2.5, gives 1875x1625 and 1625x1500. Taking 100 off both widths
                    ' gives a 1775x1625 bitmap with a 1525x1500 drawing area. At 225 dpi this
                    ' keeps the printed size small while staying sharp.
                    Dim gw As Integer = 750
                    Dim gh As Integer = 650

                    Dim gx As Integer = gw - 100
                    Dim gy As Integer = gh - 50

                    Dim reductFactor As Double = 2.5
                    Dim respf As Integer = 225

                    gh = gh * reductFactor
                    gw = gw * reductFactor

                    gy = gy * reductFactor
                    gx = gx * reductFactor

                    gw += -100
                    gx += -100

                    Dim img As Bitmap = New Bitmap(gw, gh)
                    img.SetResolution(respf, respf)
                    Dim g As Graphics = Graphics.FromImage(img)


                    ' Every shared setting changed for the sketch is saved first and restored
                    ' after drawing, so the user's on-screen view is not changed by making the
                    ' report. DWO is a full copy of DrawMyResults for that restore.
                    Dim ShEnv As Boolean = Show_Envelopes
                    Dim DWO = New Boolean(DrawMyResults.GetUpperBound(0)) {}
                    For i = 0 To DrawMyResults.GetUpperBound(0)
                        DWO(i) = DrawMyResults(i)
                    Next
                    Dim b1 As Boolean = DS.GroundProfile.ShowGrid
                    Dim b2 As Boolean = DS.GroundProfile.ShowLegend
                    Dim b3 As Boolean = DS.GroundProfile.ShowTicks
                    ' Grid, legend and ticks are forced on for the report sketch. The section's
                    ' own values, saved in b1 to b3, are put back afterwards.
                    DS.GroundProfile.ShowGrid = True
                    DS.GroundProfile.ShowLegend = True
                    DS.GroundProfile.ShowTicks = True

                    Dim SR_Ct As Boolean = Show_ResultControling
                    Dim SR_Cy As Boolean = Show_ResultCylinder
                    Dim SR_P As Boolean = Show_ResultPlates
                    Dim SR_T As Boolean = Show_ResultTension

                    Dim Uef As Boolean = DrawMyResults(28)
                    Dim Bsc As Boolean = DrawMyResults(24)
                    Dim ksh As Boolean = ShowInfoOnSideInReports

                    ' This inner Try lets a drawing failure still add the white or partly drawn
                    ' image, and lets the code reach the restore steps below, instead of ending
                    ' the whole summary.
                    Try

                        ' Turns off switches 8 and 13 and turns on 24 and 28 for this sketch only.
                        ' The full array copy in DWO undoes these changes.
                        DrawMyResults(8) = False
                        DrawMyResults(13) = False

                        DrawMyResults(24) = True

                        DrawMyResults(28) = True


                        g.Clear(Color.White)
                        Show_ResultControling = True
                        ' Uses the stage recorded as controlling for the first pile (iSTmaxCHK).
                        ' This index also selects the stage for the y-y sketch below.
                        stIndex = DS.Anchors3(0).MyRes.iSTmaxCHK

                        ShowInfoOnSideInReports = True

                        ' Same drawing call as quickSummaryScreen, but with the scaled area gx by
                        ' gy and the side info forced on.
                        Call MOD_DesignSection.UpdateExcavationStages(DS, g, gx, gy,
                                                    DS.Stages(stIndex),
                                                    DS.Geometry,
                                                    DS.GroundProfile,
                                                    stIndex, XoGen, ZoGen - 50, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports,
                                                    True, DrawMyResults, dsIndex, False, False, 0, 0)

                    Catch ex As Exception

                    End Try

                    ' The same bitmap object is cleared and drawn again for the y-y view below.
                    builder.addImage(0, img)

                    If DS.DeepFNDanalysisMode = 0 Then
                        If Lx = True Then
                            g.Clear(Color.White)

                            Try
                                builder.addText(0, "Summary: Loading in y-y direction", SECTION_TEXT_FONT)

                                ' Only the boolean right after dsIndex differs from the first
                                ' call; True draws the y-y loading case.
                                Call MOD_DesignSection.UpdateExcavationStages(DS, g, gx, gy,
                                        DS.Stages(stIndex),
                                        DS.Geometry,
                                        DS.GroundProfile,
                                        stIndex, XoGen, ZoGen - 50, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports,
                                        True, DrawMyResults, dsIndex, True, False, 0, 0)


                                builder.addImage(0, img)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    g.Dispose()

                    ' Restoring happens after both inner Try blocks, so the shared flags are put
                    ' back even if drawing failed. The loop over DWO then resets every
                    ' DrawMyResults entry, including 24 and 28.
                    ShowInfoOnSideInReports = ksh
                    Show_ResultControling = SR_Ct
                    Show_ResultCylinder = SR_Cy
                    Show_ResultPlates = SR_P
                    Show_ResultTension = SR_T

                    DrawMyResults(28) = Uef
                    DrawMyResults(24) = Bsc

                    Show_Envelopes = ShEnv

                    For i = 0 To DrawMyResults.GetUpperBound(0)
                        DrawMyResults(i) = DWO(i)
                    Next

                    DS.GroundProfile.ShowGrid = b1
                    DS.GroundProfile.ShowLegend = b2
                    DS.GroundProfile.ShowTicks = b3

                End If

                If DS.DeepFNDanalysisMode = 0 Then
                    ' Piles
                    If DS.Anchors3 IsNot Nothing Then
                        ' Each pile adds its own set of tables in the order critical stages,
                        ' settlement, depth vs. capacity, and lateral results with optional
                        ' charts.
                        Dim np As Integer = DS.Anchors3.Count - 1

                        For iPile = 0 To DS.Anchors3.Count - 1

                            ' HS is filled by reference by the generator. Its first dimension sets
                            ' how many widths HW gets, each 80.
                            Dim HS(,) As String
                            DS.Anchors3(iPile).MyPile.GenerateSummaryCriticalStage(HS, DS, iPile)
                            Dim HW() As Integer
                            ReDim HW(HS.GetUpperBound(0))
                            For j = 0 To HW.GetUpperBound(0)
                                HW(j) = 80
                            Next
                            builder.addSpace(10)
                            Dim L = "Table: Analysis summary for pile for critical stages"
                            ' The caption text depends on whether the first anchor, not the
                            ' current pile, is helical.
                            If Not DS.Anchors3(0).IsHelical Then L = "Table: Analysis summary for pile - critical stages"
                            builder.addLine(0, L, MyFontLarge)
                            builder.addTable(0, HW, HS, BorderSide.All, MyFontMedium, 2, True)
                            ' HS is cleared before the settlement generator, so the IsNot Nothing
                            ' check below detects when no table was produced.
                            HS = Nothing

                            DS.Anchors3(iPile).MyRes.GenerateSummaryPYresponse(HS, DS.Anchors3, iPile, DS.GetNumberOfStages())


                            If HS IsNot Nothing Then
                                ReDim HW(HS.GetUpperBound(0))
                                For j = 0 To HW.GetUpperBound(0)
                                    HW(j) = 80
                                Next
                                builder.addSpace(10)
                                builder.addLine(0, "Table: Settlement analysis result summary", MyFontLarge)
                                builder.addTable(0, HW, HS, BorderSide.All, MyFontMedium, 2, True)
                            End If

                            ' The depth table is only built when depth results exist for this
                            ' pile.
                            If DS.Anchors3(iPile).MyRes.Zdepth IsNot Nothing Then
                                DS.Anchors3(iPile).MyRes.GenerateDepthCapacityTable(HS, DS.Anchors3(iPile).MyPile)
                                ReDim HW(HS.GetUpperBound(0))
                                For j = 0 To HW.GetUpperBound(0)
                                    HW(j) = 80
                                Next
                                builder.addSpace(10)
                                builder.addLine(0, "Table: Depth vs. capacity summary", MyFontLarge)
                                builder.addTable(0, HW, HS, BorderSide.All, MyFontMedium, 2, True)
                            End If


                            If DS.LateralAnalysisToBePerformed Then

                                ' HS is cleared again before the lateral generator fills it.
                                HS = Nothing

                                DS.Anchors3(iPile).MyRes.GenerateLateralPY_ResultTable(HS, DS)

                                ReDim HW(HS.GetUpperBound(0))
                                For j = 0 To HW.GetUpperBound(0)
                                    HW(j) = 80
                                Next
                                builder.addSpace(10)
                                builder.addLine(0, "Table: Lateral pile analysis results", MyFontLarge)
                                builder.addTable(0, HW, HS, BorderSide.All, MyFontMedium, 2, True)


                                If DS.PushOverLateralAnalysisToBePerformed Then
                                    ' Each chart is 622 by 400 and is drawn 50 pixels from the
                                    ' left of a 622 by 500 bitmap, so its right 50 pixels fall
                                    ' outside the image.
                                    Dim imH As Integer = 500
                                    Dim w As Integer = 622
                                    Dim bmp5 = New Bitmap(w, imH)
                                    Dim gr5 = Graphics.FromImage(bmp5)

                                    ' A chart control is used off-screen to draw the all-stages
                                    ' P-Y curves. Its GetImage result is copied into bmp5.
                                    Dim CorVP = New CorrelationControl.CorrelationValuePicker()
                                    CorVP.Height = imH - 100
                                    CorVP.Width = w

                                    CorVP.GraphControl.GraphPane.Border.IsVisible = False
                                    CorVP.GraphControl.GraphPane.Border.IsVisible = False

                                    DS.Anchors3(iPile).MyRes.UpdateCorrelationControlPYlateralAllStages(CorVP, False)
                                    Dim eimage = CorVP.GraphControl.GetImage
                                    gr5.Clear(Color.White)
                                    gr5.DrawImage(eimage, 50, 0)

                                    ' bmp5 is reused for every chart. It is cleared and redrawn
                                    ' before each addImage.
                                    builder.addImage(0, bmp5)

                                    gr5.Clear(Color.White)
                                    Dim CorVP2 = New CorrelationControl.CorrelationValuePicker()
                                    CorVP2.Height = imH - 100
                                    CorVP2.Width = w

                                    CorVP2.GraphControl.GraphPane.Border.IsVisible = False
                                    CorVP2.GraphControl.GraphPane.Border.IsVisible = False

                                    ' The second control draws the P-M counterpart for all stages.
                                    DS.Anchors3(iPile).MyRes.UpdateCorrelationControlPMlateralAllStages(CorVP2, False)
                                    eimage = CorVP2.GraphControl.GetImage
                                    gr5.Clear(Color.White)
                                    gr5.DrawImage(eimage, 50, 0)

                                    builder.addImage(0, bmp5)

                                    ' With y-direction loads present, both controls are refilled
                                    ' with the True flag and drawn again for the y-direction
                                    ' charts.
                                    If Lx = True Then
                                        CorVP.GraphControl.GraphPane.Border.IsVisible = False
                                        CorVP.GraphControl.GraphPane.Border.IsVisible = False

                                        DS.Anchors3(iPile).MyRes.UpdateCorrelationControlPYlateralAllStages(CorVP, True)
                                        eimage = CorVP.GraphControl.GetImage
                                        gr5.Clear(Color.White)
                                        gr5.DrawImage(eimage, 50, 0)

                                        builder.addImage(0, bmp5)

                                        gr5.Clear(Color.White)
                                        CorVP2.Height = imH - 100
                                        CorVP2.Width = w

                                        CorVP2.GraphControl.GraphPane.Border.IsVisible = False
                                        CorVP2.GraphControl.GraphPane.Border.IsVisible = False

                                        DS.Anchors3(iPile).MyRes.UpdateCorrelationControlPMlateralAllStages(CorVP2, True)
                                        eimage = CorVP2.GraphControl.GetImage
                                        gr5.Clear(Color.White)
                                        gr5.DrawImage(eimage, 50, 0)

                                        builder.addImage(0, bmp5)

                                    End If
                                    ' The graphics object and both chart controls are disposed
                                    ' once all charts of this pile are added. Each pile that needs
                                    ' charts creates new ones.
                                    gr5.Dispose()
                                    CorVP.Dispose()
                                    CorVP2.Dispose()
                                End If

                            End If

                        Next

                    End If

                Else
                    'foundation
                    If DS.ActiveStage >= 0 And DS.ActiveStage2 >= 0 Then

                        ' Foundation summary: both ActiveStage and ActiveStage2 must be
                        ' non-negative. Every table and the plan use Footings(ActiveStage).
                        Dim S(,) As String

                        S = DS.Footings(DS.ActiveStage).RES.GenerateStageOveralGroupCapacity(True, DS.ProjectInfo, DS)

                        If S IsNot Nothing Then

                            Dim HW() As Integer
                            ' Pile-cap tables use 70-unit columns for the group capacity and
                            ' critical tables, and 80 for the cap-only table. There is one width
                            ' per index of the first dimension.
                            ReDim HW(S.GetUpperBound(0))
                            For j = 0 To HW.GetUpperBound(0)
                                HW(j) = 70
                            Next
                            builder.addSpace(10)
                            builder.addLine(0, "Table: Pile group capacity summary, pile cap " & DS.Footings(DS.ActiveStage).Name, MyFontLarge)
                            builder.addTable(0, HW, S, BorderSide.All, MyFontMedium, 2, True)
                        End If

                        ' The plan of the active pile cap is drawn onto a 622 by 500 white bitmap
                        ' between the group-capacity table and the pile critical table.
                        Dim imgMe = New Bitmap(622, 500)
                        Dim gi = Graphics.FromImage(imgMe)
                        gi.Clear(Color.White)
                        DS.Footings(DS.ActiveStage).DrawReportPlan(0, gi, 622, 500, DS, False, 0, 0)


                        builder.addImage(0, imgMe)
                        gi.Dispose()

                        ' Each generated table is added only when its generator returns an array,
                        ' so a missing result just leaves that table out.
                        S = DS.Footings(DS.ActiveStage).GeneratePileCriticalSummary(DS.ProjectInfo)

                        If S IsNot Nothing Then

                            Dim HW() As Integer
                            ReDim HW(S.GetUpperBound(0))
                            For j = 0 To HW.GetUpperBound(0)
                                HW(j) = 70
                            Next
                            builder.addSpace(10)
                            builder.addLine(0, "Table: Pile critical results summary, pile cap " & DS.Footings(DS.ActiveStage).Name, MyFontLarge)
                            builder.addTable(0, HW, S, BorderSide.All, MyFontMedium, 2, True)
                        End If

                        S = DS.Footings(DS.ActiveStage).RES.GenerateStageSummaryOnlyCap(True, DS.ProjectInfo, False)

                        If S IsNot Nothing Then

                            Dim HW() As Integer
                            ReDim HW(S.GetUpperBound(0))
                            For j = 0 To HW.GetUpperBound(0)
                                HW(j) = 80
                            Next
                            builder.addSpace(10)
                            builder.addLine(0, "Table: Pile cap results summary, pile cap " & DS.Footings(DS.ActiveStage).Name, MyFontLarge)
                            builder.addTable(0, HW, S, BorderSide.All, MyFontMedium, 2, True)
                        End If
                    End If

                End If

                ' Content appears in the order it was added: title, warnings, sketches, then the
                ' per-pile or pile-cap tables and images.
                Return builder.getReport

            Catch ex As Exception

                Return Nothing

            End Try
        End Function

    End Class


End Module
