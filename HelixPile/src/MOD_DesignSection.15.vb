' Draws one stage of a design section in the pile-lateral view, moves a design section's geometry
' by an offset, swaps two design sections in an array, and refreshes the project tree. The drawing
' method first works out layout flags and widths from the result-display flags. It then sets the
' graph scales and draws the layers in order: pile results, loads, the ratio scale, assumptions
' and soil codes, legend, axes and name. Each layer is wrapped in its own Try, so a failure in one
' is swallowed and the later layers still draw. Move_All hands each selected kind of object to a
' Move helper that adds DX to horizontal and DZ to vertical coordinates.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports Clipper2Lib
Imports DeepEx
Imports System


Imports DeepExLinkCsharp
Imports System.Text.Json

Imports DevExpress.XtraPrinting.Native

Partial Module MOD_DesignSection
    ' Indexes of DrawMyResults that the side panel reads; UpdateExcavationStages reads the same
    ' flags, in the same order, by number (12, 11, 16, 17, 15 for the flow net, 25 for the ratios).
    Private Enum ResultOptions
        PliftC = 11
        PliftA = 12
        PliftMin = 15
        PliftInf = 16
        PliftMax = 17
        ''' <summary>
        ''' This flag turns on both the ratio colour scale and the design envelopes in the
        ''' pile-lateral drawing below.
        ''' </summary>
        Safety_bis = 25
    End Enum


    ''' <summary>
    ''' Draws stage MyN of DS onto g, with Xo and Zo as the top-left origin of the plot. The pile
    ''' and its lateral results come first, then the loads, the demand-ratio scale, assumptions and
    ''' soil codes, the legend, the axes and the section name. MyG is changed in place: its extents
    ''' are copied from MyI, and SetDrawingScales sets its scales from the space left after the side
    ''' panel and bottom text are reserved.
    ''' </summary>
    Public Sub UpdateExcavationStagesOnlyPileLateral(ByRef DS As SummaryTableBuilder.DesignSection, ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyS As StageListHelpers.StageSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyN As Integer, Xo As Integer, Zo As Integer, ShowInfoOnSideB As Boolean, Show_AssumptionsInBottomB As Boolean, ByRef UseScreenFontsB As Boolean, ByRef MyDrawMyResults() As Boolean, ByRef DSindex As Integer, ByRef Show_AssumptionsB As Boolean, ByRef MyPile As MOD_PileClass.Pile, ByRef OptShowCapOnlyFailureModeB As Boolean, ByRef OptLatResultToShow As Integer, ByRef MyGraphWidth As Integer, ByRef AddDescribe As String, ByRef OptAxisType As Integer)

        ' Overwritten later by DetermineLoadDrawingScale, so these starting values only stand
        ' until the scales are computed.
        Dim GraphScaleGeneral As Double = 20 ' drawing scale: 20 kN/m per cm, or 0.5 kN/in per inch in US system
        Dim GraphScaleGeneralM As Double = 20 ' drawing scale: 20 kN/m per cm, or 0.5 kN/in per inch in US system
        Dim Tz_res As Integer
        Dim Tx_res As Integer
        Dim counter As Integer = 0
        If MyI.UnitSystem >= 2 Then GraphScaleGeneral = 0.5 ' drawing scale in US system
        Dim S As String
        ' Tz_res is the running Y position where the next side-panel table is drawn; each table
        ' pushes it further down.
        Tz_res = Zo - 40

        ' Nlines feeds the table-height step used further down: (7 + 7) * 19 + 20 = 286 pixels per
        ' side table.
        Dim Nlines As Integer = 7 ' default number of lines = 7: 7 lines plus some white space

        Dim StageLeftPosition As Point = Nothing
        Dim StageRightPosition As Point = Nothing

        Dim TotSpacing As Integer

        Dim MyInt As Integer, FLOWNET_IsCalculated As Boolean

        TotSpacing = -1
        Dim Yspace As Integer = 80

        Dim UnderStage1 As Boolean = False
        Dim GraphScaleGeneralV As Double = 20
        Dim MyWidthResult As Integer

        Dim MyHeightResult As Integer

        Dim Xresult As Integer
        Dim SpaceBetweenResults As Integer = 220
        Dim ResultSpacing As Integer = 180
        Dim ShowProjectInfoB As Boolean = False
        Dim Show_AssumptionsOnSideB As Boolean = False

        Dim Show_FunctionOfDisplayB As Boolean = False
        Dim ShowOnlyBoringsB As Boolean = False

        ShowProjectInfoB = False
        Dim CAP_y As Double = 20

        MyWidthResult = MyWidth
        MyHeightResult = MyHeight


        ' SpaceBetweenResults (220) is the width kept free on the right for the side panel.
        Xresult = MyWidthResult - SpaceBetweenResults


        Dim MyFontSmall As Font = New Font("Calibri", 6)
        Dim MyFontMedium As Font = New Font("Calibri", 8)
        Dim MyFontLarge As Font = New Font("Calibri", 10)
        ' On screen the shared module fonts replace the fixed Calibri sizes, which are used
        ' otherwise (for example in print output).
        If UseScreenFontsB Then
            MyFontSmall = ModMain.MyFontSmall
            MyFontMedium = ModMain.MyFontMedium
            MyFontLarge = ModMain.MyFontLarge
        End If

        ShowProjectInfoB = False

        ' Both branches set Show_FunctionOfDisplayB when reference-factor results, the
        ' ratio/safety display or any Show_Ratio flag is active. Only the first branch turns that
        ' into ShowProjectInfoB; the second instead narrows the plot by SpaceBetweenResults + 40
        ' (1200 becomes 940).
        If Show_AssumptionsB = False Then

            If DS.Stages(MyN).UseReferenceFactors Then
                If MyDrawMyResults(ResultOptions.PliftA) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftC) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftInf) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftMax) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftMin) Then Show_FunctionOfDisplayB = True
            End If
            If DS.IsCalculated Then
                Dim DisplaySafetyB As Boolean = False
                If MyDrawMyResults(ResultOptions.Safety_bis) Then
                    DisplaySafetyB = True
                    Show_FunctionOfDisplayB = True
                End If

                If ModMain.Show_Ratio_Combined Or DisplaySafetyB Or ModMain.Show_Ratio_Moment Or (ModMain.Show_Ratio_Shear) Then
                    Show_FunctionOfDisplayB = True
                End If

            End If


            If Show_FunctionOfDisplayB Then
                ShowProjectInfoB = True
            End If

        Else


            MyWidthResult = MyWidth - SpaceBetweenResults - 40
            If DS.Stages(MyN).UseReferenceFactors Then
                If MyDrawMyResults(ResultOptions.PliftA) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftC) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftInf) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftMax) Then Show_FunctionOfDisplayB = True
                If MyDrawMyResults(ResultOptions.PliftMin) Then Show_FunctionOfDisplayB = True
            End If

            If DS.IsCalculated Then
                Dim DisplaySafetyB As Boolean = False
                If MyDrawMyResults(ResultOptions.Safety_bis) Then
                    DisplaySafetyB = True
                    Show_FunctionOfDisplayB = True
                End If


                If ModMain.Show_Ratio_Combined Or DisplaySafetyB Or ModMain.Show_Ratio_Moment Or (ModMain.Show_Ratio_Shear) Then
                    Show_FunctionOfDisplayB = True
                End If

            End If

        End If


        If ShowProjectInfoB Then
            ' Here StageRightPosition is still the empty point, so its Y is 0 and Tz_res becomes
            ' 140. The plot width becomes MyWidth - 240 (1200 becomes 960), which overrides any
            ' width set in the branch above.
            MyWidthResult = MyWidth - SpaceBetweenResults - 20
            Tz_res = StageRightPosition.Y + 140
        End If
        ' The side panel starts 35 pixels to the right of the plot area.
        StageLeftPosition.X = MyWidthResult + 35

        StageRightPosition.X = StageLeftPosition.X
        StageRightPosition.Y = Zo - 20

        ' Without a side panel the full width is used again. The ratio scale moves to the right
        ' edge minus 80. Yspace turns negative, so each further scale steps leftward by 80.
        If ShowInfoOnSideB = False Then
            MyWidthResult = MyWidth
            StageRightPosition.X = Xo + MyWidth - Yspace
            StageRightPosition.Y = Zo + 20

            Yspace = -Yspace
            Show_AssumptionsOnSideB = False
        End If
        ' With assumptions at the bottom and no side panel, the height drops by 50 when soil codes
        ' are used and by another 20 below. That is 70 pixels reserved in all, or 20 without
        ' codes.
        If Show_AssumptionsB Then
            If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Then
                If ShowInfoOnSideB = False Then
                    If Show_AssumptionsInBottomB Then
                        MyHeightResult = MyHeightResult - 50
                    End If
                End If
            End If
        End If

        ' The graph extents are copied from the project-info bounding box, which Move_ProjectInfo
        ' shifts.
        MyG.Xmax = MyI.Right
        MyG.Xmin = MyI.Left
        MyG.Ymax = MyI.Top
        MyG.Ymin = MyI.Bottom

        If Show_AssumptionsB Then
            If ShowInfoOnSideB = False Then
                If Show_AssumptionsInBottomB Then
                    MyHeightResult = MyHeightResult + -20
                End If
            End If
        End If


        ' The vertical space passed excludes the top offset Zo, so the graph fits between Zo and
        ' the reserved bottom margin.
        SetDrawingScales(MyG, MyWidthResult, MyHeightResult - Zo, 40, 50)

        GraphScaleGeneral = ModMain.DetermineLoadDrawingScale(MyN, DS, MyG, False, True)
        GraphScaleGeneralV = ModMain.DeterminePlateLoadDrawingScale(MyN, DS, MyG)


        ' The second load scale uses the other flag combination of DetermineLoadDrawingScale and
        ' is enlarged by a quarter.
        GraphScaleGeneralM = ModMain.DetermineLoadDrawingScale(MyN, DS, MyG, True, False) * 1.25


        ' When result axes are shown, both load scales are divided by 3 so the load drawings
        ' shrink to leave room.
        If (ModMain.ResultAxesDisplayed(DS, MyN, DrawMyResults)) Then
            GraphScaleGeneral = GraphScaleGeneral / 3
            GraphScaleGeneralM = GraphScaleGeneralM / 3
        End If

        FLOWNET_IsCalculated = ResultsAreShown(DS, MyN, MyDrawMyResults)


        Dim ShowTransparentLevelMax As Integer
        Dim ShowTransparentLevel2 As Integer
        Dim ShowTransparentB As Boolean
        ' Loads are drawn at a transparency 25 below the model's level, clamped at 0. A level of
        ' 100 gives 75, and a level of 10 gives 0.
        If DS.IsCalculated And ShowTransparentModel Then
            ShowTransparentB = FLOWNET_IsCalculated
            ShowTransparentLevelMax = CInt(ShowTransparentLevel)
            ShowTransparentLevel2 = Math.Max(ShowTransparentLevelMax - 25, 0)
        End If

        Dim Show_DesignCurvesB As Boolean
        Dim ShowDesignEnvelopesB As Integer = 0
        Try

            Dim Show_EnvelopesB As Boolean = False
            Show_DesignCurvesB = False
            ' Envelopes need both the section and this stage to be calculated.
            ' ShowDesignEnvelopesB is 0 for none, 1 for Show_Envelopes and 2 for
            ' Show_GlobalEnvelopes; the global value wins when both are set because it is checked
            ' last.
            If MyDrawMyResults(ResultOptions.Safety_bis) Then
                If DS.IsCalculated And DS.Stages(MyN).IsCalculated Then
                    Show_EnvelopesB = True
                    Show_DesignCurvesB = True
                    If Show_Envelopes Then ShowDesignEnvelopesB = 1
                    If Show_GlobalEnvelopes Then ShowDesignEnvelopesB = 2
                End If

            End If
            'draw pile and lateral results
            DrawPileAndLateralResult(g, MyPile, MyG, MyI, Xo, Zo, GraphScaleGeneralV, MyN,
                                       ShowTransparentB, ShowTransparentLevelMax,
                                       Show_EnvelopesB, ShowDesignEnvelopesB, MyFontMedium, DS, OptShowCapOnlyFailureModeB, Show_ResultAllGEOvalues, OptLatResultToShow, MyGraphWidth, OptAxisType, Show_CapacityV)

        Catch Excep As Exception

        End Try

        Try
            ' The load direction is worked out first because both load sets are drawn with it. The
            ' first anchor's pile is passed in, so DS.Anchors3 needs at least one entry or the
            ' Catch skips the loads.
            If Not MyPile.MyLoads Is Nothing Then
                Dim LoadIsCompressionB = MyPile.MyLoads.DetermineLoadDirection(MyN, DS, MyPile.MyRes, Show_ResultControling, Show_ResultTension)

                MyPile.MyLoads.Draw(g, MyN, Xo, Zo, MyG, MyI, GraphScaleGeneralM, False, ShowTransparentLevel2, MyFontMedium, DS.Anchors3(0).MyPile, LoadIsCompressionB, False, OptAxisType)
                MyPile.myLoadsTrap.Draw(g, MyN, Xo, Zo, MyG, MyI, GraphScaleGeneralM, False, ShowTransparentLevel2, MyFontMedium, DS.Anchors3(0).MyPile, LoadIsCompressionB, False)
            End If
        Catch ex As Exception

        End Try

        If DS.IsCalculated And DS.Stages(MyN).IsCalculated Then
            Try
                ' The later checks overwrite the label, so Shear takes priority over Moment, and
                ' Moment over Combined. A 15 by 130 colour bar scaled to DS.MaxDemand is drawn at
                ' StageRightPosition.
                If Show_Ratio_Combined Or Show_DesignCurvesB Or Show_Ratio_Moment Or (Show_Ratio_Shear) Then
                    S = "RAT"
                    If Show_Ratio_Combined Then S = "RAT(Comb)"
                    If Show_Ratio_Moment Then S = "RAT(Mom.)"
                    If Show_Ratio_Shear Then S = "RAT(Shear)"

                    MODwater.DrawShadeMeasureWithInterColorUpperLimit1(g, StageRightPosition.X, StageRightPosition.Y, 15, 130, DS.MaxDemand, S, 8, MyFontSmall)

                    ' Show_AssumptionsOnSideB stays False in this method, so the next scale
                    ' position always steps along X by Yspace.
                    If Not Show_AssumptionsOnSideB Then
                        StageRightPosition.X = StageRightPosition.X + Yspace
                    Else
                        StageRightPosition.Y = StageRightPosition.Y + ResultSpacing
                    End If
                    ' TotSpacing starts at -1, so it reaches 0 or more only once a ratio scale has
                    ' been drawn.
                    TotSpacing = TotSpacing + 1

                End If

            Catch ex As Exception

            End Try

        End If
        ' After a scale has been drawn, the side tables start 140 pixels below its top.
        If TotSpacing >= 0 Then
            If Show_AssumptionsOnSideB = False Then

                Tz_res = StageRightPosition.Y + 140
            End If
        End If
        Dim TextColor As Color = Color.White
        ' Yellow text is used on screen and white otherwise.
        If UseScreenFontsB Then TextColor = Color.Yellow


        If Show_AssumptionsB Then
            Try
                If ShowInfoOnSideB = False Then


                    If Not Show_AssumptionsInBottomB Then
                        Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 60, Zo - 60,
                                                                          Xo - 60, DS.Stages(MyN).WaterData, DS.ProjectInfo, DS, MyFontSmall)
                        Try
                            'Draw seismic acceleration
                            If DS.Stages(MyN).EQ_Use Then ' add seismic analysis
                                Draw_SeismicAccel(g, MyN, DS.Stages(MyN), DS.GroundProfile, Xo, Zo - 60,
                                                                          Xo + MyWidth, MyFontMedium)

                            End If
                        Catch ex As Exception

                        End Try

                    Else

                        ' NewZo is the pixel row just under the graph: Zo plus the plotted height
                        ' plus 10. With Zo 60, a range of 30 and YScale 10, that is 60 + 300 + 10
                        ' = 370.
                        Dim NewZo As Integer = Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale + 10
                        Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 20, NewZo,
                                                                          Xo - 20, DS.Stages(MyN).WaterData, DS.ProjectInfo, DS, MyFontSmall)
                    End If


                Else


                    Draw_GeneralAssumptionTableOnSide(g, MyN, DS, StageLeftPosition.X, Tz_res, SpaceBetweenResults, Nlines, MyFontMedium, MyFontMedium, False, TextColor)

                End If

            Catch Excep As Exception

            End Try

            Tz_res = Tz_res + 10
            Try
                ' A single soil code is drawn 80 pixels above the graph bottom when assumptions
                ' are at the top, and 40 below it when they are at the bottom. With a side panel
                ' it goes into a side table instead.
                If DS.Stages(MyN).SoilCode_Use And Not DS.Stages(MyN).UseMultipleCodes Then ' only for a single code

                    If ShowInfoOnSideB = False Then
                        If Not Show_AssumptionsInBottomB Then

                            Dim NewZo As Integer = Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale - 80
                            Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, NewZo,
                                                        Xo + 40, False, MyFontSmall)
                        Else
                            Dim NewZo As Integer = Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale + 40
                            Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, NewZo,
                                                                         Xo - 60, False, MyFontSmall)

                        End If
                    Else


                        Draw_SoilCodeTableOnSide(g, SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index),
                                                                                     DS.Stages(MyN).SoilCode_Case,
                                                                                    StageLeftPosition.X, Tz_res, 100, Nlines, MyFontMedium, MyFontMedium, False, TextColor, DS,
                                                                       MyN)
                        ' Moves the side-panel cursor down by one table height (286 pixels with
                        ' Nlines = 7) so the next table does not overlap.
                        Tz_res = Tz_res + ((Nlines + 7) * 19 + 20)

                    End If

                End If

                If DS.Stages(MyN).UseMultipleCodes Then
                    If Not Show_AssumptionsInBottomB Then
                        Dim NumbTotL As Integer = 0
                        ' Counts the selected codes so the table can be raised 15 pixels per
                        ' selected code and stay above the bottom edge.
                        For I = 0 To DS.Stages(MyN).MultCode.Count - 1
                            If DS.Stages(MyN).Mult_Codes(I) Then

                                NumbTotL = NumbTotL + 1
                            End If
                        Next
                        Draw_UserDesignCodesG(g, DS.Stages(MyN), SoilCodeDefaults.ColumnList, 6, MyWidth - 600, MyHeight + Zo - 100 - 15 * NumbTotL,
                                                               300, MyFontMedium, MyFontMedium)

                    Else


                        Draw_UserSoilCodeTableOnSide(g, DS.Stages(MyN).MultCode, SoilCodeDefaults.ColumnList,
                                                                          StageLeftPosition.X, Tz_res, 100, Nlines, MyFontMedium, MyFontMedium, False, TextColor, DS)
                        Tz_res = Tz_res + ((Nlines + 7) * 19 + 20)

                    End If

                End If

            Catch Excep As Exception

            End Try
        End If
        Try
            ' The legend needs both the stage and the section to be calculated; it uses the
            ' module's shared result flags, not MyDrawMyResults.
            If ShowResultLegend AndAlso (DS.Stages(MyN).IsCalculated And DS.IsCalculated) Then

                DrawDesignSectionResultLegend(g, DS.GroundProfile, Zo, Zo + 30, MyWidth, ModMain.DrawMyResults, ModMain.DrawResultsSettings, True, MyFontSmall, False, 0, DS)

            End If
        Catch ex As Exception

        End Try


        If ModMain.ShowAxes Then

            Try
                DrawGraphAxes(g, Xo, Zo, MyG, MyFontMedium, MyFontMedium)

            Catch Excep As Exception

            End Try
        End If

        Try
            ' AddDescribe is put in front of the stage name, and the title is drawn 40 pixels
            ' below Zo.
            DrawSectionName(g, MyWidth, MyHeight, Xo, Zo + 40, AddDescribe & DS.Stages(MyN).Name, MyFontLarge)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shifts the parts of DS chosen by the flags by DX horizontally and DZ vertically. Each group
    ''' runs inside its own Try, so one failed group does not stop the others. Only the
    ''' graph-setting step reports its exception, in a message box.
    ''' </summary>
    Public Sub Move_All(DX As Double, DZ As Double, ByRef DS As SummaryTableBuilder.DesignSection, MoveProjectInfoB As Boolean, MoveCurrentBoringB As Boolean, MoveAllBoringsB As Boolean, MoveStagesB As Boolean, MoveWallB As Boolean, MoveSupportsB As Boolean, MoveSurchargesB As Boolean, Move3DloadsB As Boolean)

        ' move project information
        If MoveProjectInfoB Then
            Try
                Move_ProjectInfo(DS.ProjectInfo, DX, DZ)
                ' The Geometry rectangle is shifted with the same routine as ProjectInfo, so both
                ' bounding boxes move together.
                Move_ProjectInfo(DS.Geometry, DX, DZ)
            Catch Excep_Second0 As Exception
            End Try

            ' move graph settings
            Try
                Move_GraphSetting(DS.GroundProfile, DX, DZ)
            Catch Excep_Second0 As Exception
                MsgBox(Excep_Second0.ToString())
            End Try
        End If

        ' move borings
        If MoveAllBoringsB Then
            Try
                ' Either every boring in the 3D project moves, or only the boring at
                ' DS.BoringIndex does; MoveCurrentBoringB is ignored when MoveAllBoringsB is set.
                Move_Borings(MOD_3D_Project.Project3D.Borings, DX, DZ)
            Catch Excep_Second0 As Exception
            End Try
        Else
            If MoveCurrentBoringB Then
                Try

                    Move_Boring(MOD_3D_Project.Project3D.Borings(DS.BoringIndex), DX, DZ)

                Catch Excep_Second0 As Exception
                End Try
            End If
        End If

        ' move SubStages
        If MoveStagesB Then
            Try
                Dim N As Integer = DS.Stages.Count - 1
                Dim J As Integer

                For J = 0 To N
                    Move_Stage(DS.Stages(J), DX, DZ)
                Next
            Catch Excep_Second0 As Exception
            End Try

            Try
                Dim N As Integer = DS.Stages.Count - 1
                Dim J As Integer

                For J = 0 To N
                    Move_StageWaterPoints(DS.Stages(J), DX, DZ)
                Next
            Catch Excep_Second0 As Exception
            End Try

            Try
                Dim N As Integer = DS.GetNumberOfStages()

                Dim J As Integer = 0
                For J = 0 To N
                    ' The water level fields are vertical, so they take only DZ; a custom water
                    ' surface moves in both directions.
                    DS.Stages(J).WaterData.Z += DZ
                    DS.Stages(J).WaterData.PrimaryValue += DZ
                    If DS.Stages(J).WaterData.CustomSurface IsNot Nothing Then
                        DS.Stages(J).WaterData.CustomSurface.Move(DX, DZ)
                    End If

                Next

            Catch Excep_Second0 As Exception
            End Try
        End If

        ' move the supports piles..

        If MoveSupportsB Then
            Try
                For Each S In DS.Anchors3
                    ' Each support moves through the pile held by its anchor entry.
                    S.MyPile.Move(DX, DZ)
                Next

            Catch Excep_Second0 As Exception
            End Try
        End If
        ' move the lineloads
        If MoveSurchargesB Then
            Try
                Dim N As Integer = DS.LineLoads.Count - 1
                Dim J As Integer

                For J = 0 To N
                    Move_LineLoad(DS.LineLoads(J), DX, DZ)
                Next

            Catch Excep_Second0 As Exception
            End Try
            Try
                Dim N As Integer = DS.Surcharges.Count - 1
                Dim J As Integer

                For J = 0 To N
                    DS.Surcharges(J).Move(DX, DZ)
                Next

            Catch Excep_Second0 As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Swaps the sections at IndexInitial and IndexNew through a temporary copy, keeping the links
    ''' between sections consistent. Nothing happens if the indices are equal, out of range, or the
    ''' upper bound is 0.
    ''' </summary>
    Public Function MoveDesignSection(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef IndexInitial As Integer, ByRef IndexNew As Integer)
        Dim I As Integer
        Dim MyResult As Object

        Dim N As Integer = DS.GetUpperBound(0)
        If N <> 0 Then
            If IndexNew <> IndexInitial Then
                If Not (IndexNew < 0 Or IndexNew > N) Then
                    If Not (IndexInitial < 0 Or IndexInitial > N) Then
                        ' The link fields are saved before the three copies so each section's own
                        ' links can be written back afterwards.
                        Dim LinkIndexSave(N) As Integer
                        Dim LinkToDSsave(N) As Boolean
                        For I = 0 To N
                            LinkIndexSave(I) = DS(I).LinkIndex
                            LinkToDSsave(I) = DS(I).LinkToDesignSection
                        Next
                        Dim TempDS As SummaryTableBuilder.DesignSection
                        Copy_DesignSection(DS(IndexNew), TempDS, True, True, True, True, True, True, True, True, True, True)
                        Copy_DesignSection(DS(IndexInitial), DS(IndexNew), True, True, True, True, True, True, True, True, True, True)
                        Copy_DesignSection(TempDS, DS(IndexInitial), True, True, True, True, True, True, True, True, True, True)

                        ' Any saved link to one swapped index is pointed at the other. Example:
                        ' swapping 1 and 3 with section 1 linked to 3 gives saved(1) = 1. The swap
                        ' below moves it to saved(3), so the section now at 3 links to the one now
                        ' at 1.
                        For I = 0 To N
                            If LinkIndexSave(I) = IndexInitial Then
                                LinkIndexSave(I) = IndexNew
                            ElseIf LinkIndexSave(I) = IndexNew Then
                                LinkIndexSave(I) = IndexInitial
                            End If
                        Next
                        SwapValues(LinkIndexSave(IndexNew), LinkIndexSave(IndexInitial))
                        SwapValues(LinkToDSsave(IndexNew), LinkToDSsave(IndexInitial))

                        DS(IndexNew).LinkIndex = LinkIndexSave(IndexNew)
                        DS(IndexNew).LinkToDesignSection = LinkToDSsave(IndexNew)

                        DS(IndexInitial).LinkIndex = LinkIndexSave(IndexInitial)
                        DS(IndexInitial).LinkToDesignSection = LinkToDSsave(IndexInitial)

                        ' The two swapped slots are skipped because their links were just
                        ' restored; every other section linked to either index is pointed at that
                        ' section's new position.
                        For I = 0 To DS.GetUpperBound(0)
                            If Not I = IndexNew And Not I = IndexInitial Then
                                If DS(I).LinkIndex = IndexInitial Then
                                    DS(I).LinkIndex = IndexNew
                                ElseIf DS(I).LinkIndex = IndexNew Then
                                    DS(I).LinkIndex = IndexInitial
                                End If
                            End If
                        Next

                    End If
                End If
            End If
        End If
        Return MyResult
    End Function

    Public Sub Move_ProjectInfo(ByRef P As ProjectInfoHelper.ProjectInfo2, DX As Double, DZ As Double)

        ' Left and Right move horizontally while Top and Bottom move vertically, so the box keeps
        ' its size.
        P.Left = P.Left + DX
        P.Right = P.Right + DX
        P.Top = P.Top + DZ
        P.Bottom = P.Bottom + DZ

    End Sub


    Public Sub Move_GraphSetting(ByRef G As GraphDrawing2.GraphSettings, DX As Double, DZ As Double)

        G.Xmax = G.Xmax + DX
        G.Xmin = G.Xmin + DX
        G.Ymax = G.Ymax + DZ
        G.Ymin = G.Ymin + DZ

    End Sub
    Public Sub Move_LineLoad(ByRef MyL As LineLoads.LineLoad, DX As Double, DZ As Double)

        Dim J As Integer
        ' The loop runs over the upper bound of PzLoads but writes ZPositions, so ZPositions needs
        ' at least as many entries as PzLoads.
        Dim N As Integer = MyL.PzLoads.GetUpperBound(0)

        MyL.XPosition = MyL.XPosition + DX
        For J = 0 To N
            MyL.ZPositions(J) = MyL.ZPositions(J) + DZ

        Next


    End Sub

    Public Sub Move_StageWaterPoints(ByRef S As StageListHelpers.StageSettings, DX As Double, DZ As Double)

        Dim I, J As Integer
        Dim NI As Double, NJ As Double
        ' Only stages that use reference factors have this grid. Every entry of both dimensions is
        ' shifted.
        If S.UseReferenceFactors Then

            NI = S.ReferenceFactors.GetUpperBound(0)
            NJ = S.ReferenceFactors.GetUpperBound(1)
            For I = 0 To NI
                For J = 0 To NJ
                    S.ReferenceFactors(I, J).X = S.ReferenceFactors(I, J).X + DX
                    S.ReferenceFactors(I, J).Y = S.ReferenceFactors(I, J).Y + DZ
                    S.ReferenceFactors(I, J).H = S.ReferenceFactors(I, J).H + DZ
                    S.ReferenceFactors(I, J).Cohesion = S.ReferenceFactors(I, J).Cohesion + DZ
                Next
            Next
        End If


    End Sub
    Public Sub Move_Stage(ByRef S As StageListHelpers.StageSettings, DX As Double, DZ As Double)
        Dim J As Integer
        ' Only the left-surface points of the stage are shifted here.
        Dim N As Integer = S.LeftSurface.GetUpperBound(0)
        For J = 0 To N

            S.LeftSurface(J).X = S.LeftSurface(J).X + DX
            S.LeftSurface(J).Y = S.LeftSurface(J).Y + DZ
        Next
    End Sub
    Public Sub Move_Borings(ByRef B As List(Of BoringHelpers.Boring), DX As Double, Dz As Double)

        Dim I, J, N, MyLay As Integer
        Dim XMAX As Integer = B.Count - 1
        ' Layer elevations are stored from index 1 to Nlayers, so index 0 is not shifted.
        For I = 0 To XMAX
            MyLay = B(I).Nlayers
            B(I).Z = B(I).Z + Dz
            B(I).X = B(I).X + DX
            N = MyLay
            For J = 1 To N
                B(I).Layers(J).EL = B(I).Layers(J).EL + Dz
            Next
        Next

    End Sub

    Public Sub Move_Boring(ByRef B As BoringHelpers.Boring, DX As Double, Dz As Double)

        Dim J, N, MyLay As Integer

        MyLay = B.Nlayers
        B.Z = B.Z + Dz
        B.X = B.X + DX
        N = MyLay
        ' Shifts Layers(1) through Layers(Nlayers); with Nlayers 0 only the boring's own X and Z
        ' move.
        For J = 1 To N
            B.Layers(J).EL = B.Layers(J).EL + Dz
        Next

    End Sub
    Public Sub Update_TreeALL(ByRef TR As System.Windows.Forms.TreeView, UpdateALL As Boolean, updateItem1 As Integer, ByRef ExpandItem1 As Boolean)
        Try


            ' The tree is rebuilt from the global project's design sections, sleeves and borings;
            ' any exception is swallowed, leaving the tree as it was.
            Update_GenTree(TR, MOD_3D_Project.Project3D.DesignSections, MOD_3D_Project.Project3D.Sleeves, MOD_3D_Project.Project3D.Borings, UpdateALL, updateItem1, ExpandItem1)

        Catch ex As Exception

        End Try
    End Sub


End Module
