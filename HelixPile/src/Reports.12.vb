' Builds DevExpress report sections that show per-stage pile sketches for one design section,
' drawing each sketch into a GDI+ bitmap and adding it to an XtraReportBuilder. Both report
' functions loop over the section's stages and skip those not flagged IncludeInReport. For each
' stage they save the shared display switches in ModMain and MOD_Helical, force a fixed set of
' values, and restore the saved ones in a Finally block. The drawing routines in MOD_DesignSection
' read those switches, so the order of flag changes and draw calls decides what each panel shows.
' stageSketchesLateralAnalysisResultsFull combines one or two calls to
' stageSketchesLateralAnalysisResults, one per axis. Every function returns Nothing if any
' exception escapes its outer Try.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports DevExpress.Printing.Core
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Drawing
Imports DevExpress.XtraReports.UI
Imports ZedGraph
Imports ZedGraph.Web
Imports DevExpress.XtraReports.Parameters

Partial Module Reports

    Partial Class SubReport

        ''' <summary>
        ''' Report with sketches for all stages for a specific pile
        ''' </summary>
        Public Shared Function stageSketchesFailureModes(ByRef dsIndex As Integer, ByRef iH As Integer) As XtraReport
            ' Collects the title, warning texts and per-stage images in the order they are added;
            ' getReport at the end turns them into the returned report.
            Dim tmpRep As XtraReportBuilder = New XtraReportBuilder()

            Try
                ' dsIndex selects the section here and also its name from
                ' CountryLookup.DesignSections below, so both collections must list the same
                ' section at that index.
                Dim thisDs As SummaryTableBuilder.DesignSection = MOD_3D_Project.Project3D.DesignSections(dsIndex)
                ' With no stages, maxStage is -1 and the loop body never runs, so the report holds
                ' only the page break and the title.
                Dim maxStage As Integer = thisDs.Stages.Count - 1
                Dim myFilename As String = MyProjectFilename
                ' Long project names are shortened to the first 5 characters, "..", and the last
                ' 60 characters. A 100-character name becomes 5 + 2 + 60 = 67 characters.
                If myFilename.Length > 60 Then
                    myFilename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(myFilename.Length - 60)
                End If

                Dim doLabel As DevExpress.XtraReports.UI.XRLabel = New DevExpress.XtraReports.UI.XRLabel()

                ' The page break comes before the title, so each call starts its section on a new
                ' page.
                tmpRep.addPageBreak()
                Dim MyString As String = "Design section " & CountryLookup.DesignSections(dsIndex).Name & ", failure mode results"
                ' Adds the section title with a 2-unit bottom border as an underline, followed by
                ' 10 units of space.
                Dim ssLab As XRLabel = tmpRep.addLine(SECTION_TITLE_LEFT, 600, MyString, SECTION_TITLE_FONT)
                ssLab.Borders = BorderSide.Bottom
                ssLab.BorderWidth = 2
                tmpRep.addSpace(10)
                For i As Integer = 0 To maxStage
                    If thisDs.Stages(i).IncludeInReport Then
                        ' Stages whose design capacity comes from the settlement response get a
                        ' small-font warning line placed just above that stage's sketches.
                        If thisDs.Stages(i).GeneralInfo.DefineCapFromSettlement Then
                            MyString = "Warning stage " & thisDs.Stages(i).Name & ": Design capacity determined from settlement P-y response and acceptance criteria."
                            tmpRep.addText(0, MyString, ModMain.MyFontSmall)
                        End If
                        ' The 700 x 360 panel is drawn 2.5 times larger at 225 dpi, so its printed
                        ' size stays 700/90 = 1750/225 inches wide. Traced through: W = 1750, H =
                        ' Hs = 900, and xLeft = CInt(350 - 50) = 300, which scales to 750.
                        Dim scale As Double = 2.5
                        Dim dpi As Integer = 225
                        Dim W As Integer = 700
                        Dim H As Integer = 360
                        Dim xLeft As Integer = CInt(W / 2.0 - 50)
                        Dim Hs As Integer = H
                        H = CInt(H * scale)
                        W = CInt(W * scale)
                        Hs = CInt(Hs * scale)
                        xLeft = CInt(xLeft * scale)

                        ' Two bitmaps of the same size are used. The first receives the left and
                        ' right compression (or combined) drawings and the second the tension
                        ' drawings; the non-helical branch uses only the first.
                        Dim myBImage As Bitmap = New System.Drawing.Bitmap(W, H)
                        myBImage.SetResolution(dpi, dpi)
                        Dim myBImage2 As Bitmap = New System.Drawing.Bitmap(W, H)
                        myBImage2.SetResolution(dpi, dpi)
                        Dim drawArea As Graphics = Graphics.FromImage(myBImage)
                        Dim drawAreaS As Graphics = Graphics.FromImage(myBImage2)
                        drawArea.Clear(System.Drawing.Color.White)
                        drawAreaS.Clear(System.Drawing.Color.White)

                        ' Every display switch the drawing routine may read is saved here. The
                        ' Finally block below restores them, so the interactive view keeps its
                        ' settings even if drawing throws.
                        Dim RestoreSoil_CF As Boolean = ModMain.Show_Soil_CF
                        Dim RestoreXY As Boolean = ModMain.Show_XY
                        Dim RestoreMinMax As Boolean = ModMain.Show_MinMax
                        Dim RestoreEnv As Boolean = ModMain.Show_Envelopes
                        Dim RestoreAnSum As Boolean = ModMain.Show_AnalysisSummary
                        Dim RestoreDimensions As Boolean = ModMain.Show_Dimensions
                        Dim RestoreToeFS As Boolean = ModMain.Show_ToeFS
                        Dim RestoreAssumption As Boolean = ModMain.Show_Assumptions
                        Dim RestoreW As Boolean = ModMain.Show_WaterElevations
                        Dim RestoreGlobEnv As Boolean = ModMain.Show_GlobalEnvelopes
                        Dim RestoreRatio_Combined As Boolean = ModMain.Show_Ratio_Combined
                        Dim RestoreRatio_Moment As Boolean = ModMain.Show_Ratio_Moment
                        Dim RestoreRatio_Shear As Boolean = ModMain.Show_Ratio_Shear
                        Dim RestoreKP As Boolean = ModMain.Auto_SoilKP
                        Dim RestoreKP_Caquot As Boolean = ModMain.Auto_SoilKP_Caquot

                        Dim RestoreInfoOnSide As Boolean = ModMain.Show_InfoOnSide
                        Dim RestoreInfoPrint As Boolean = ModMain.Show_InfoOnSideInPrint
                        Dim RestoreShowRatiosAsDiagrams As Boolean = ModMain.Show_WallRatiosAsDiagrams

                        Dim RestoreShowAxes As Boolean = ModMain.ShowAxes
                        Dim RestoreShowGrid As Boolean = ModMain.ShowGrid

                        Dim RestoreShowControling As Boolean = MOD_Helical.Show_ResultControling
                        Dim RestoreShowCylinder As Boolean = MOD_Helical.Show_ResultCylinder
                        Dim RestoreShowPlates As Boolean = MOD_Helical.Show_ResultPlates
                        Dim RestoreTension As Boolean = MOD_Helical.Show_ResultTension

                        ' The forced settings show min/max values and dimensions and hide
                        ' everything else. Of the MOD_Helical result switches, only the cylinder
                        ' view is on for the first drawing.
                        Try
                        ModMain.Show_Soil_CF = False
                        ModMain.Show_XY = False
                        ModMain.Show_MinMax = True
                        ModMain.Show_Envelopes = False
                        ModMain.Show_AnalysisSummary = False
                        ModMain.Show_Dimensions = True
                        ModMain.Show_ToeFS = False
                        ModMain.Show_Assumptions = False
                        ModMain.Show_WaterElevations = False
                        ModMain.Show_GlobalEnvelopes = False
                        ModMain.Show_Ratio_Combined = False
                        ModMain.Show_Ratio_Moment = False
                        ModMain.Show_Ratio_Shear = False
                        ModMain.Auto_SoilKP = False
                        ModMain.Auto_SoilKP_Caquot = False

                        ModMain.Show_InfoOnSide = False
                        ModMain.Show_InfoOnSideInPrint = False
                        ModMain.Show_WallRatiosAsDiagrams = False

                        ModMain.ShowAxes = False
                        ModMain.ShowGrid = False

                        MOD_Helical.Show_ResultControling = False
                        MOD_Helical.Show_ResultTension = False
                        MOD_Helical.Show_ResultCylinder = True
                        MOD_Helical.Show_ResultPlates = False

                        Dim MyXY As GraphDrawing2.GraphSettings = thisDs.GroundProfile
                        Dim DsProjectInfo As ProjectInfoHelper.ProjectInfo2 = thisDs.Geometry
                        ' Prepares DsProjectInfo for pile iH at stage i before any drawing call
                        ' uses it.
                        thisDs.Anchors3(iH).MyPile.SetProjectInfoForPile(DsProjectInfo, i, thisDs)
                        ' The pile-top offset is scaled with the bitmap. CInt(25 * 2.5) =
                        ' CInt(62.5) gives 62, because VB rounds halves to the even number.
                        Dim MyPileFoundationTopBelowPileYmax As Integer = CInt(25 * scale)
                        ' The horizontal origin is scaled the same way, so left-hand drawings
                        ' start at the scaled XoGen.
                        Dim MyXoGen As Integer = CInt(ModMain.XoGen * scale)

                        ' Helical piles get two framed images. The first has the cylinder view on
                        ' the left and the plate view on the right; the second repeats both with
                        ' the tension switch on.
                        If thisDs.Anchors3(iH).IsHelical Then
                            'Show cylinder + acting loads
                            MOD_DesignSection.UpdateExcavationStagesOnlyPile(thisDs, drawArea, xLeft, Hs, thisDs.Stages(i), DsProjectInfo, MyXY, i, MyXoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, iH, True, "", False, True)

                            ' Only the plate switch is on for this drawing. It goes to the same
                            ' bitmap shifted right by xLeft (750 px), forming the right half of
                            ' the first image.
                            MOD_Helical.Show_ResultControling = False
                            MOD_Helical.Show_ResultTension = False
                            MOD_Helical.Show_ResultCylinder = False
                            MOD_Helical.Show_ResultPlates = True
                            MOD_DesignSection.UpdateExcavationStagesOnlyPile(thisDs, drawArea, xLeft, Hs, thisDs.Stages(i), DsProjectInfo, MyXY, i, MyXoGen + xLeft, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, iH, True, "", False, True)

                            ' The red frame is inset by one pixel, so its 1750 x 900 outline stays
                            ' inside the bitmap edges.
                            drawArea.DrawRectangle(Pens.Red, 1, 1, W - 2, H - 2)

                            ' The first image is added to the report before the tension image, so
                            ' compression appears above tension for each stage.
                            tmpRep.addImage(0, myBImage)

                            'Tension
                            MOD_Helical.Show_ResultControling = False
                            ' For tension the cylinder view is redrawn with the tension switch on,
                            ' on the second bitmap.
                            MOD_Helical.Show_ResultTension = True
                            MOD_Helical.Show_ResultCylinder = True
                            MOD_Helical.Show_ResultPlates = False
                            ' Geometry and ground profile are read again from the section, and the
                            ' project info is prepared again, in the same order used before the
                            ' first image.
                            DsProjectInfo = thisDs.Geometry
                            MyXY = thisDs.GroundProfile
                            thisDs.Anchors3(iH).MyPile.SetProjectInfoForPile(DsProjectInfo, i, thisDs)
                            ' The tension drawings go to drawAreaS, so they land on myBImage2 and
                            ' leave the first image unchanged.
                            MOD_DesignSection.UpdateExcavationStagesOnlyPile(thisDs, drawAreaS, xLeft, Hs, thisDs.Stages(i), DsProjectInfo, MyXY, i, MyXoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, iH, True, "", False, True)

                            ' Tension plates go on the right half of the second image, again at
                            ' MyXoGen + xLeft.
                            MOD_Helical.Show_ResultControling = False
                            MOD_Helical.Show_ResultTension = True
                            MOD_Helical.Show_ResultCylinder = False
                            MOD_Helical.Show_ResultPlates = True
                            MOD_DesignSection.UpdateExcavationStagesOnlyPile(thisDs, drawAreaS, xLeft, Hs, thisDs.Stages(i), DsProjectInfo, MyXY, i, MyXoGen + xLeft, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, iH, True, "", False, True)

                            ' Same one-pixel-inset red frame as the first image.
                            drawAreaS.DrawRectangle(Pens.Red, 1, 1, W - 2, H - 2)

                            ' The second image follows the first, so each helical stage
                            ' contributes two images.
                            tmpRep.addImage(0, myBImage2)
                        Else
                            ' Non-helical piles get one unframed image. The left half is drawn
                            ' with only the cylinder switch on, as set above.
                            MOD_DesignSection.UpdateExcavationStagesOnlyPile(thisDs, drawArea, xLeft, Hs, thisDs.Stages(i), DsProjectInfo, MyXY, i, MyXoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, iH, True, "", False, True)

                            ' The tension switch is turned on together with the cylinder view for
                            ' the right half of the same bitmap.
                            MOD_Helical.Show_ResultControling = False
                            MOD_Helical.Show_ResultTension = True
                            MOD_Helical.Show_ResultCylinder = True
                            MOD_Helical.Show_ResultPlates = False

                            ' The offset MyXoGen + xLeft puts this tension drawing to the right of
                            ' the first one on myBImage.
                            MOD_DesignSection.UpdateExcavationStagesOnlyPile(thisDs, drawArea, xLeft, Hs, thisDs.Stages(i), DsProjectInfo, MyXY, i, MyXoGen + xLeft, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, iH, True, "", False, True)
                            ' In this branch myBImage2 gets no drawing and is not added to the
                            ' report.
                            tmpRep.addImage(0, myBImage)
                        End If

                        Finally
                        ' Restores every saved switch to its value from before this stage. Because
                        ' the block runs once per stage, each stage starts from the caller's
                        ' settings, not from the last stage's.
                        ModMain.Show_Soil_CF = RestoreSoil_CF
                        ModMain.Show_XY = RestoreXY
                        ModMain.Show_MinMax = RestoreMinMax
                        ModMain.Show_Envelopes = RestoreEnv
                        ModMain.Show_AnalysisSummary = RestoreAnSum
                        ModMain.Show_Dimensions = RestoreDimensions
                        ModMain.Show_ToeFS = RestoreToeFS
                        ModMain.Show_Assumptions = RestoreAssumption
                        ModMain.Show_WaterElevations = RestoreW
                        ModMain.Show_GlobalEnvelopes = RestoreGlobEnv
                        ModMain.Show_Ratio_Combined = RestoreRatio_Combined
                        ModMain.Show_Ratio_Moment = RestoreRatio_Moment
                        ModMain.Show_Ratio_Shear = RestoreRatio_Shear
                        ModMain.Auto_SoilKP = RestoreKP
                        ModMain.Auto_SoilKP_Caquot = RestoreKP_Caquot

                        ModMain.Show_InfoOnSide = RestoreInfoOnSide
                        ModMain.Show_InfoOnSideInPrint = RestoreInfoPrint
                        ModMain.Show_WallRatiosAsDiagrams = RestoreShowRatiosAsDiagrams


                        ModMain.ShowAxes = RestoreShowAxes
                        ModMain.ShowGrid = RestoreShowGrid

                        MOD_Helical.Show_ResultControling = RestoreShowControling
                        MOD_Helical.Show_ResultCylinder = RestoreShowCylinder
                        MOD_Helical.Show_ResultPlates = RestoreShowPlates
                        MOD_Helical.Show_ResultTension = RestoreTension
                        ' Only the Graphics objects are disposed; the bitmaps stay alive because
                        ' the report builder was given them.
                        drawArea.Dispose()
                        drawAreaS.Dispose()
                        End Try

                    End If
                Next
                ' Returns the report built from the title, warnings and all stage images added
                ' above.
                Return tmpRep.getReport
            Catch ex As Exception
                ' Any failure discards the partly built report. Callers receive Nothing and must
                ' allow for it.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' function that returns the stage information for fundaments (deep or shallow)
        ''' </summary>
        Public Shared Function stageSketchesLateralAnalysisResultsFull(ByRef dsIndex As Integer, ByRef iH As Integer) As XtraReport
            ' Holds one subreport per axis requested below.
            Dim tmpRep As XtraReportBuilder = New XtraReportBuilder()
            Try
                ' The first subreport always uses the default axis 0, giving the x-axis lateral
                ' results.
                tmpRep.addSubreport(0, stageSketchesLateralAnalysisResults(dsIndex, iH))

                ' Deep-foundation mode (any value above 0) adds a second subreport for the y axis
                ' (1). This function does not request the total (2). In shallow mode the y-axis
                ' panels are added inside the x-axis report instead, stage by stage.
                If CountryLookup.DesignSections(dsIndex).DeepFNDanalysisMode > 0 Then
                    tmpRep.addSubreport(0, stageSketchesLateralAnalysisResults(dsIndex, iH, 1))
                End If

                Return tmpRep.getReport
            Catch ex As Exception
                ' If building either subreport throws here, the whole combined report is returned
                ' as Nothing.
                Return Nothing
            End Try

        End Function


        ''' <summary>
        ''' function that returns the stage information for fundaments (deep or shallow)
        ''' </summary>
        ''' <remarks>ShowAxisType= 0 x-x 1:y-y 2:total </remarks>
        Public Shared Function stageSketchesLateralAnalysisResults(ByRef dsIndex As Integer, ByRef iH As Integer, Optional ByVal ShowAxisType As Integer = 0) As XtraReport

            ' Works like stageSketchesFailureModes but draws lateral results for one axis, at
            ' unscaled bitmap size.
            Dim tmpRep As XtraReportBuilder = New XtraReportBuilder()

            Try
                ' Uses the same dsIndex rule as the failure-mode report: section data and section
                ' name are read from two collections by one index.
                Dim thisDs As SummaryTableBuilder.DesignSection = MOD_3D_Project.Project3D.DesignSections(dsIndex)
                ' An empty stage list gives -1 and no stage images, only the title.
                Dim maxStage As Integer = thisDs.Stages.Count - 1
                Dim myFilename As String = MyProjectFilename
                ' Uses the same shortening: first 5 characters, "..", last 60 characters, 67 in
                ' total for any longer name.
                If myFilename.Length > 60 Then
                    myFilename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(myFilename.Length - 60)
                End If
                Dim myStr As String

                Dim doLabel As DevExpress.XtraReports.UI.XRLabel = New DevExpress.XtraReports.UI.XRLabel()

                ' The page break puts each axis's report on its own page.
                tmpRep.addPageBreak()
                myStr = "Design section " & CountryLookup.DesignSections(dsIndex).Name & ", lateral analysis results"
                ' The title suffix follows ShowAxisType: 0 gives " x axis", 1 gives " y axis", 2
                ' gives " total". Any other value adds no suffix.
                Select Case ShowAxisType
                    Case 0
                        myStr = myStr & " x axis"
                    Case 1
                        myStr = myStr & " y axis"
                    Case 2
                        myStr = myStr & " total"
                End Select

                ' Adds the title with a 2-unit bottom border and 10 units of space after it.
                Dim ssLab As XRLabel = tmpRep.addLine(SECTION_TITLE_LEFT, 600, myStr, SECTION_TITLE_FONT)
                ssLab.Borders = BorderSide.Bottom
                ssLab.BorderWidth = 2
                tmpRep.addSpace(10)
                ' Stages not flagged IncludeInReport are skipped without output.
                For i As Integer = 0 To maxStage
                    If thisDs.Stages(i).IncludeInReport Then

                        ' These bitmaps are 700 x 360 pixels at default resolution, without the
                        ' 2.5 scaling used for failure modes.
                        Dim H As Integer = 360
                        Dim myBImage As Bitmap = New System.Drawing.Bitmap(700, H)
                        Dim myBImage2 As Bitmap = New System.Drawing.Bitmap(700, H)
                        Dim drawArea As Graphics = Graphics.FromImage(myBImage)
                        Dim drawAreaS As Graphics = Graphics.FromImage(myBImage2)
                        drawArea.Clear(System.Drawing.Color.White)
                        drawAreaS.Clear(System.Drawing.Color.White)

                        ' Saves the same shared switches as the failure-mode report; the Finally
                        ' block restores them per stage.
                        Dim RestoreSoil_CF As Boolean = ModMain.Show_Soil_CF
                        Dim RestoreXY As Boolean = ModMain.Show_XY
                        Dim RestoreMinMax As Boolean = ModMain.Show_MinMax
                        Dim RestoreEnv As Boolean = ModMain.Show_Envelopes
                        Dim RestoreAnSum As Boolean = ModMain.Show_AnalysisSummary
                        Dim RestoreDimensions As Boolean = ModMain.Show_Dimensions
                        Dim RestoreToeFS As Boolean = ModMain.Show_ToeFS
                        Dim RestoreAssumption As Boolean = ModMain.Show_Assumptions
                        Dim RestoreW As Boolean = ModMain.Show_WaterElevations
                        Dim RestoreGlobEnv As Boolean = ModMain.Show_GlobalEnvelopes
                        Dim RestoreRatio_Combined As Boolean = ModMain.Show_Ratio_Combined
                        Dim RestoreRatio_Moment As Boolean = ModMain.Show_Ratio_Moment
                        Dim RestoreRatio_Shear As Boolean = ModMain.Show_Ratio_Shear
                        Dim RestoreKP As Boolean = ModMain.Auto_SoilKP
                        Dim RestoreKP_Caquot As Boolean = ModMain.Auto_SoilKP_Caquot

                        Dim RestoreInfoOnSide As Boolean = ModMain.Show_InfoOnSide
                        Dim RestoreInfoPrint As Boolean = ModMain.Show_InfoOnSideInPrint
                        Dim RestoreShowRatiosAsDiagrams As Boolean = ModMain.Show_WallRatiosAsDiagrams

                        Dim RestoreShowAxes As Boolean = ModMain.ShowAxes
                        Dim RestoreShowGrid As Boolean = ModMain.ShowGrid

                        Dim RestoreShowControling As Boolean = MOD_Helical.Show_ResultControling
                        Dim RestoreShowCylinder As Boolean = MOD_Helical.Show_ResultCylinder
                        Dim RestoreShowPlates As Boolean = MOD_Helical.Show_ResultPlates
                        Dim RestoreTension As Boolean = MOD_Helical.Show_ResultTension

                        ' Unlike the failure-mode report, dimensions are hidden here, while
                        ' min/max stays on.
                        Try
                        ModMain.Show_Soil_CF = False
                        ModMain.Show_XY = False
                        ModMain.Show_MinMax = True
                        ModMain.Show_Envelopes = False
                        ModMain.Show_AnalysisSummary = False
                        ModMain.Show_Dimensions = False
                        ModMain.Show_ToeFS = False
                        ModMain.Show_Assumptions = False
                        ModMain.Show_WaterElevations = False
                        ModMain.Show_GlobalEnvelopes = False
                        ModMain.Show_Ratio_Combined = False
                        ModMain.Show_Ratio_Moment = False
                        ModMain.Show_Ratio_Shear = False
                        ModMain.Auto_SoilKP = False
                        ModMain.Auto_SoilKP_Caquot = False

                        ModMain.Show_InfoOnSide = False
                        ModMain.Show_InfoOnSideInPrint = False
                        ModMain.Show_WallRatiosAsDiagrams = False

                        ModMain.ShowAxes = False
                        ModMain.ShowGrid = False

                        MOD_Helical.Show_ResultControling = False
                        MOD_Helical.Show_ResultTension = False
                        MOD_Helical.Show_ResultCylinder = True
                        MOD_Helical.Show_ResultPlates = False

                        ' By default the drawn pile is Anchors3(iH).
                        Dim DsProjectInfo As ProjectInfoHelper.ProjectInfo2
                        Dim MyXY As GraphDrawing2.GraphSettings = thisDs.GroundProfile
                        DsProjectInfo = thisDs.Geometry
                        Dim thisPile As MOD_PileClass.Pile = thisDs.Anchors3(iH)

                        ' In deep-foundation mode, if footings exist and both active indices are
                        ' set, the pile is replaced by the active pile of the active footing, and
                        ' a caption naming it is added. That choice depends on ActiveStage and
                        ' ActiveStage2, not on iH, so every stage of the report shows the same
                        ' pile and repeats the caption.
                        If thisDs.DeepFNDanalysisMode > 0 Then
                            If thisDs.Footings.Count > 0 Then
                                If thisDs.ActiveStage >= 0 And thisDs.ActiveStage2 >= 0 Then
                                    thisPile = thisDs.Footings(thisDs.ActiveStage).Piles(thisDs.ActiveStage2).Element
                                    tmpRep.addText(0, "Results for pile " & thisPile.MyPile.Name & " at pile cap " & thisDs.Footings(thisDs.ActiveStage).Name, SECTION_TEXT_FONT)
                                End If
                            End If
                        End If

                        ' Prepares the project info for the chosen pile at stage i before any
                        ' lateral drawing.
                        thisPile.MyPile.SetProjectInfoForPile(DsProjectInfo, i, thisDs)
                        ' The top offset of the pile drawing equals the section-title height
                        ' constant.
                        Dim MyPileFoundationTopBelowPileYmax As Integer = SECTION_TITLE_HEIGHT

                        ' Vertical offset of the result diagrams: 100 + 40 = 140 pixels.
                        Dim MyPileFoundationTopBelowPileYregularResults As Integer = 100 + 40

                        ' The axis label starts as " x-x" and stays so for any ShowAxisType other
                        ' than 1 or 2.
                        Dim AxisTypeString As String = " x-x"
                        Select Case ShowAxisType
                            Case 1
                                AxisTypeString = " y-y"
                            Case 2
                                AxisTypeString = " tot."
                        End Select

                        'TOP part
                        Dim MyMomX As Integer = 300
                        ' The result index (here 0, displacement) selects which diagram the call
                        ' draws. It is drawn at the left origin XoGen with the caption
                        ' "Displacement" plus the axis label.
                        MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawArea, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 0, MyPileFoundationTopBelowPileYregularResults, "Displacement " & AxisTypeString & ": ", ShowAxisType)

                        ' Switches to the plate flag and draws the moment diagram (index 1) on the
                        ' same bitmap, shifted right to XoGen + 300.
                        MOD_Helical.Show_ResultControling = False
                        MOD_Helical.Show_ResultTension = False
                        MOD_Helical.Show_ResultCylinder = False
                        MOD_Helical.Show_ResultPlates = True
                        MyMomX = 300
                        ' MyMomX is set to 300 before each call, so every drawing receives 300 as
                        ' its width argument and right-hand diagrams start at XoGen + 300.
                        MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawArea, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen + MyMomX, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 1, MyPileFoundationTopBelowPileYregularResults, "Moment " & AxisTypeString & ": ", ShowAxisType)

                        ' The first image holds displacement (left) and moment (right).
                        tmpRep.addImage(0, myBImage)
                        ' The shear diagram (index 2) is drawn on the second bitmap at the left
                        ' origin, with the tension and cylinder switches on.
                        MOD_Helical.Show_ResultControling = False
                        MOD_Helical.Show_ResultTension = True
                        MOD_Helical.Show_ResultCylinder = True
                        MOD_Helical.Show_ResultPlates = False

                        MyMomX = 300
                        MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawAreaS, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 2, MyPileFoundationTopBelowPileYregularResults, "Shear " & AxisTypeString & ": ", ShowAxisType)

                        ' The horizontal soil reaction (index 3) goes on the right half of the
                        ' second bitmap, at XoGen + 300.
                        MOD_Helical.Show_ResultControling = False
                        MOD_Helical.Show_ResultTension = True
                        MOD_Helical.Show_ResultCylinder = False
                        MOD_Helical.Show_ResultPlates = True
                        MyMomX = 300
                        MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawAreaS, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen + MyMomX, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 3, MyPileFoundationTopBelowPileYregularResults, "Hor. soil react " & AxisTypeString & ": ", ShowAxisType)
                        ' The second image holds shear (left) and soil reaction (right) and
                        ' follows the first in the report.
                        tmpRep.addImage(0, myBImage2)

                        ' Shallow mode with the x axis also adds y-axis panels inside the same
                        ' stage. stageSketchesLateralAnalysisResultsFull asks for no separate y
                        ' report in that mode. Since the mode is 0 here, the footing branch above
                        ' did not run and thisPile is still Anchors3(iH).
                        If thisDs.DeepFNDanalysisMode = 0 And ShowAxisType = 0 Then
                            'Shallow foundations > only show y-axis 
                            Dim myBImage3 As Bitmap = New System.Drawing.Bitmap(700, H)
                            Dim myBImageSoil As Bitmap = New System.Drawing.Bitmap(700, H)
                            Dim drawArea3 As Graphics = Graphics.FromImage(myBImage3)
                            Dim drawAreaSoil As Graphics = Graphics.FromImage(myBImageSoil)
                            drawArea3.Clear(System.Drawing.Color.White)
                            drawAreaSoil.Clear(System.Drawing.Color.White)

                            ' The y panels are drawn only if stage i has a nonzero primary or
                            ' secondary horizontal Y load. For example, 0 and 0 skips them, while
                            ' 0 and 5 draws both images.
                            If thisDs.Anchors3(iH).MyLoads.HorizontalYPrimary(i) <> 0 Or thisDs.Anchors3(iH).MyLoads.HorizontalYSecondary(i) <> 0 Then
                                MyMomX = 300
                                ' The last argument is fixed at 1, so these diagrams always show
                                ' the y axis, whatever ShowAxisType is.
                                MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawArea3, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 0, MyPileFoundationTopBelowPileYregularResults, "Displacement y-y: ", 1)

                                MOD_Helical.Show_ResultControling = False
                                MOD_Helical.Show_ResultTension = False
                                MOD_Helical.Show_ResultCylinder = False
                                MOD_Helical.Show_ResultPlates = True
                                MyMomX = 300
                                ' Moment y-y goes on the right half of the third bitmap, at XoGen
                                ' + 300.
                                MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawArea3, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen + MyMomX, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 1, MyPileFoundationTopBelowPileYregularResults, "Moment y-y: ", 1)

                                ' The y-axis displacement/moment image comes right after the two
                                ' x-axis images for this stage.
                                tmpRep.addImage(0, myBImage3)
                                MOD_Helical.Show_ResultControling = False
                                MOD_Helical.Show_ResultTension = True
                                MOD_Helical.Show_ResultCylinder = True
                                MOD_Helical.Show_ResultPlates = False

                                MyMomX = 300
                                ' Shear y-y (index 2) is drawn at the left of the soil bitmap with
                                ' the tension and cylinder switches on.
                                MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawAreaSoil, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 2, MyPileFoundationTopBelowPileYregularResults, "Shear y-y: ", 1)

                                MOD_Helical.Show_ResultControling = False
                                MOD_Helical.Show_ResultTension = True
                                MOD_Helical.Show_ResultCylinder = False
                                MOD_Helical.Show_ResultPlates = True
                                MyMomX = 300
                                ' The soil reaction y-y (index 3) fills the right half before the
                                ' image is added.
                                MOD_DesignSection.UpdateExcavationStagesOnlyPileLateral(thisDs, drawAreaSoil, MyMomX, H, thisDs.Stages(i), DsProjectInfo, MyXY, i, ModMain.XoGen + MyMomX, MyPileFoundationTopBelowPileYmax, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, thisPile, True, 3, MyPileFoundationTopBelowPileYregularResults, "Hor. soil react y-y: ", 1)
                                tmpRep.addImage(0, myBImageSoil)
                            End If
                            ' The Graphics objects for the extra bitmaps are disposed whether or
                            ' not the y panels were drawn; the bitmaps themselves stay with the
                            ' report.
                            drawArea3.Dispose()
                            drawAreaSoil.Dispose()
                        End If


                        Finally
                        ' Restores the caller's switches after each stage, so the next stage and
                        ' the interactive view start from the saved state.
                        ModMain.Show_Soil_CF = RestoreSoil_CF
                        ModMain.Show_XY = RestoreXY
                        ModMain.Show_MinMax = RestoreMinMax
                        ModMain.Show_Envelopes = RestoreEnv
                        ModMain.Show_AnalysisSummary = RestoreAnSum
                        ModMain.Show_Dimensions = RestoreDimensions
                        ModMain.Show_ToeFS = RestoreToeFS
                        ModMain.Show_Assumptions = RestoreAssumption
                        ModMain.Show_WaterElevations = RestoreW
                        ModMain.Show_GlobalEnvelopes = RestoreGlobEnv
                        ModMain.Show_Ratio_Combined = RestoreRatio_Combined
                        ModMain.Show_Ratio_Moment = RestoreRatio_Moment
                        ModMain.Show_Ratio_Shear = RestoreRatio_Shear
                        ModMain.Auto_SoilKP = RestoreKP
                        ModMain.Auto_SoilKP_Caquot = RestoreKP_Caquot

                        ModMain.Show_InfoOnSide = RestoreInfoOnSide
                        ModMain.Show_InfoOnSideInPrint = RestoreInfoPrint
                        ModMain.Show_WallRatiosAsDiagrams = RestoreShowRatiosAsDiagrams


                        ModMain.ShowAxes = RestoreShowAxes
                        ModMain.ShowGrid = RestoreShowGrid

                        MOD_Helical.Show_ResultControling = RestoreShowControling
                        MOD_Helical.Show_ResultCylinder = RestoreShowCylinder
                        MOD_Helical.Show_ResultPlates = RestoreShowPlates
                        MOD_Helical.Show_ResultTension = RestoreTension
                        ' Disposes the Graphics of the first two bitmaps; the bitmaps remain
                        ' referenced by the report.
                        drawArea.Dispose()
                        drawAreaS.Dispose()
                        End Try

                    End If
                Next
                ' Returns the assembled report for this axis.
                Return tmpRep.getReport
            Catch ex As Exception
                ' On any exception the partial report is dropped and Nothing is returned. The
                ' wrapper passes that result straight to addSubreport.
                Return Nothing
            End Try
        End Function

    End Class

End Module
