Partial Module MOD_DesignSection
    ''' <summary>
    ''' Draws one pile of a design section for stage MyN. It first works out the layout: drawing
    ''' width, side-column positions and scales. Then it draws, in order, the pile, its loads, a
    ''' ratio bar, the assumptions and soil-code tables, the result legend, the axes and the section
    ''' name. Each drawing step sits in its own Try with an empty Catch, so a failing step is
    ''' skipped silently and the later steps still run.
    ''' </summary>
    Public Sub UpdateExcavationStagesOnlyPile(ByRef DS As SummaryTableBuilder.DesignSection, ByRef g As Graphics, ByRef MyWidth As Integer,
ByRef MyHeight As Integer, ByRef MyS As StageListHelpers.StageSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyN As Integer,
                                             ByVal Xo As Integer, ByVal Zo As Integer, ShowInfoOnSideB As Boolean,
Show_AssumptionsInBottomB As Boolean, ByRef UseScreenFontsB As Boolean, ByRef MyDrawMyResults() As Boolean,
ByRef DSindex As Integer, ByRef Show_AssumptionsB As Boolean,
ByRef iPile As Integer, ByRef OptShowCapOnlyFailureModeB As Boolean, ByRef Add_Describe As String, ByVal OptShowY As Boolean, Optional HideResultLegend As Boolean = False)
        Dim DrawScaleLoad As Double = 20
        Dim DrawScalePlateLoad As Double = 20
        If MyI.UnitSystem >= 2 Then DrawScaleLoad = 0.5
        Dim StageText As String
        Dim PLX As Integer
        ' FIXPOINT is the running vertical position where the side tables start. Later steps move
        ' it down as each table is placed.
        Dim FIXPOINT As Integer = Zo - 40
        Dim LoadGroup_NrOfLabels As Integer = 7
        Dim xx As Integer, zz As Integer
        'On the side, there is a column with info about realisation, calculation (in case of Helical pile: factors of safety)
        'First, ratio's (for all sections that are calculated, the points are stored here), then checker if this section is calculated and the specifics of that check (which ratio)
        Dim PointStartColumnRatio As New Drawing.Point : Dim PointStartColumnCheck As New Drawing.Point
        ' Stays -1 until a ratio bar is drawn, and each drawn bar adds one. A value of 0 or more
        ' later moves FIXPOINT below the bar.
        Dim iRatio As Integer = -1
        ' Horizontal step between ratio columns. It is negated when info is not shown on the side,
        ' so columns then step leftward from the right edge.
        Dim DX1_Width As Integer = 80
        Dim AllIsCalculated As Boolean = False
        Dim ShowResCaissonAbove As Boolean
        Dim ShowTransparentResults As Boolean
        Dim RatiosBelowModel As Boolean
        Dim ResultsShown As Boolean = False
        Dim DX2_Width As Integer = 180
        Dim ShowCheck As Boolean = False
        AllIsCalculated = False
        Dim PileExtend As Double = 20
        Dim DrawWidth As Integer = MyWidth
        Dim DrawHeight As Integer = MyHeight
        Dim XText As Integer = 220
        Dim MyFontSmall As New Drawing.Font("Calibri", 6)
        Dim MyFontMedium As New Drawing.Font("Calibri", 8)
        Dim MyFontLarge As New Drawing.Font("Calibri", 10)
        If UseScreenFontsB = True Then
            MyFontSmall = ModMain.MyFontSmall
            MyFontMedium = ModMain.MyFontMedium
            MyFontLarge = ModMain.MyFontLarge
        End If
        AllIsCalculated = False
        ' ShowCheck becomes True when any reference-factor result or any ratio/result 25 view is
        ' requested. Only this branch turns that into AllIsCalculated; the other branch only
        ' narrows the drawing by XText + 40 for side text.
        If Show_AssumptionsB = False Then
            If DS.Stages(MyN).UseReferenceFactors = True Then
                If MyDrawMyResults(12) = True Then ShowCheck = True 'water pressure
                If MyDrawMyResults(11) = True Then ShowCheck = True 'Soil load effective 
                If MyDrawMyResults(16) = True Then ShowCheck = True 'Soil load hor effective 
                If MyDrawMyResults(17) = True Then ShowCheck = True 'Horizontal wall EAH
                If MyDrawMyResults(15) = True Then ShowCheck = True 'q-load effective 
            End If
            If DS.IsCalculated = True Then
                ShowResCaissonAbove = False
                If MyDrawMyResults(25) = True Then
                    ShowResCaissonAbove = True
                    ShowCheck = True
                End If
                If Show_Ratio_Combined = True Or ShowResCaissonAbove = True Or Show_Ratio_Moment = True Or Show_Ratio_Shear = True Then ShowCheck = True
            End If
            If ShowCheck = True Then AllIsCalculated = True
        Else
            DrawWidth = MyWidth - XText - 40
            If DS.Stages(MyN).UseReferenceFactors = True Then
                If MyDrawMyResults(12) = True Then ShowCheck = True 'water pressure
                If MyDrawMyResults(11) = True Then ShowCheck = True 'Soil load effective 
                If MyDrawMyResults(16) = True Then ShowCheck = True 'Soil load hor effective 
                If MyDrawMyResults(17) = True Then ShowCheck = True 'Horizontal wall EAH
                If MyDrawMyResults(15) = True Then ShowCheck = True 'q-load effective 
            End If
            If DS.IsCalculated = True Then
                ShowResCaissonAbove = False
                If MyDrawMyResults(25) = True Then
                    ShowResCaissonAbove = True
                    ShowCheck = True
                End If
                If Show_Ratio_Combined = True Or ShowResCaissonAbove = True Or Show_Ratio_Moment = True Or Show_Ratio_Shear = True Then ShowCheck = True
            End If
        End If
        ' Reserves XText + 20 pixels on the right for the side column. For example, MyWidth 1000
        ' gives DrawWidth 760. PointStartColumnCheck is still a fresh Point with Y = 0 here, so
        ' FIXPOINT becomes 140.
        If AllIsCalculated = True Then
            DrawWidth = MyWidth - XText - 20
            FIXPOINT = PointStartColumnCheck.Y + 140
        End If

        'ratio
        PointStartColumnRatio.X = DrawWidth + 35
        ' The check column shares the ratio column's X, which is DrawWidth + 35 (e.g. 760 + 35 =
        ' 795).
        PointStartColumnCheck.X = PointStartColumnRatio.X
        PointStartColumnCheck.Y = Zo - 20
        ' Without side info, the model uses the full width and the check column starts 80 px
        ' inside the right edge. For example, Xo 50 and MyWidth 1000 give X 970, 20 px below Zo,
        ' with later columns stepping left.
        If ShowInfoOnSideB = False Then
            DrawWidth = MyWidth
            PointStartColumnCheck.X = Xo + MyWidth - DX1_Width
            PointStartColumnCheck.Y = Zo + 20
            DX1_Width = -DX1_Width
            RatiosBelowModel = False
        End If
        ' Assumptions printed under the model take 50 px from the plot height here and another 20
        ' px a few lines down, 70 px in total.
        If Show_AssumptionsB = True Then
            If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Then
                If ShowInfoOnSideB = False Then
                    If Show_AssumptionsInBottomB = True Then
                        DrawHeight = DrawHeight - 50
                    End If
                End If
            End If
        End If

        ' Graph extents come from the project window, with Top as Ymax and Bottom as Ymin.
        With MyG
            .Xmax = MyI.Right
            .Xmin = MyI.Left
            .Ymax = MyI.Top
            .Ymin = MyI.Bottom
        End With

        If Show_AssumptionsB = True Then
            If ShowInfoOnSideB = False And Show_AssumptionsInBottomB = True Then
                DrawHeight = DrawHeight + -20
            End If
        End If

        'determine Scale
        Call SetDrawingScales(MyG, DrawWidth, DrawHeight - Zo, 40, 50)
        'Scale fault
        DrawScaleLoad = ModMain.DetermineLoadDrawingScale(MyN, DS, MyG, False, True)
        'Scale fault
        PileExtend = ModMain.DeterminePlateLoadDrawingScale(MyN, DS, MyG)
        'Scale fault
        DrawScalePlateLoad = 1.25 * ModMain.DetermineLoadDrawingScale(MyN, DS, MyG, True, False)

        'set right scale
        If ModMain.ResultAxesDisplayed(DS, MyN, ModMain.DrawMyResults) = True Then
            ' Load arrows are drawn at a third of the computed scale while result axes are
            ' displayed, so a scale of 30 becomes 10.
            DrawScaleLoad /= 3
            DrawScalePlateLoad /= 3
        End If
        ResultsShown = ResultsAreShown(DS, MyN, MyDrawMyResults)
        ' Transparency applies only to a calculated section with the transparent model enabled.
        ' Otherwise zz and xx stay 0 and results are not drawn transparent.
        If DS.IsCalculated And ModMain.ShowTransparentModel = True Then
            ShowTransparentResults = ResultsShown
            zz = CInt(ModMain.ShowTransparentLevel)
            ' The load drawing level is 25 below the pile level, floored at 0. A level of 100
            ' gives zz 100 and xx 75, while a level of 10 gives xx 0.
            xx = Math.Max(zz - 25, 0)
        End If
        ' 0 means no envelope, 1 means stage envelopes and 2 means global envelopes. The global
        ' check runs second, so it wins when both are set.
        Dim Show_EnvelopeValues As Integer = (0)
        Try
            ' AllIsCalculated and ShowResCaissonAbove are recomputed here, and this result is what
            ' DrawPile and the ratio bar use. Both are True only when result 25 is requested and
            ' both the section and this stage are calculated.
            AllIsCalculated = False
            ShowResCaissonAbove = False
            If MyDrawMyResults(25) = True Then
                If DS.IsCalculated And DS.Stages(MyN).IsCalculated Then
                    AllIsCalculated = True
                    ShowResCaissonAbove = True

                    If Show_Envelopes = True Then
                        Show_EnvelopeValues = 1
                    End If
                    If Show_GlobalEnvelopes = True Then
                        Show_EnvelopeValues = 2
                    End If
                End If
            End If
            'Draw Pile
            Call DrawPile(g, DS.Anchors3(iPile), MyG, MyI, Xo, Zo, PileExtend, MyN, ShowTransparentResults, zz, AllIsCalculated, Show_EnvelopeValues, MyFontMedium, DS, OptShowCapOnlyFailureModeB, Show_ResultAllGEOvalues)
        Catch ex As Exception

        End Try

        Try
            ' Loads are drawn only when the pile has a load set. The direction is worked out once
            ' and passed to both the point-load and trapezoid-load draws. Any exception in either
            ' draw ends this block, and loads already drawn stay on the graphic.
            If DS.Anchors3(iPile).MyLoads IsNot Nothing Then
                Dim Direction0 As Boolean = DS.Anchors3(iPile).MyLoads.DetermineLoadDirection(MyN, DS, DS.Anchors3(iPile).MyRes, Show_ResultControling, Show_ResultTension)
                Call DS.Anchors3(iPile).MyLoads.Draw(g, MyN, Xo, Zo, MyG, MyI, DrawScalePlateLoad, False, xx, MyFontMedium, DS.Anchors3(0).MyPile, Direction0, False, OptShowY)
                Call DS.Anchors3(iPile).myLoadsTrap.Draw(g, MyN, Xo, Zo, MyG, MyI, DrawScalePlateLoad,
                                                 False, xx, MyFontMedium, DS.Anchors3(0).MyPile, Direction0, False)
            End If
        Catch ex As Exception

        End Try

        ' The ratio bar needs both the section and this stage to be calculated.
        If DS.IsCalculated And DS.Stages(MyN).IsCalculated = True Then
            'print ratios from design
            Try
                If Show_Ratio_Combined = True Or ShowResCaissonAbove = True Or Show_Ratio_Moment = True Or Show_Ratio_Shear = True Then
                    ' Later checks overwrite the label, so Shear wins over Moment, and Moment over
                    ' Combined. "RAT" remains only when the bar is shown because of result 25
                    ' alone.
                    StageText = "RAT"
                    If Show_Ratio_Combined Then StageText = "RAT(Comb)"
                    If Show_Ratio_Moment Then StageText = "RAT(Mom.)"
                    If Show_Ratio_Shear Then StageText = "RAT(Shear)"
                    ' Draws a 15 px wide, 130 px tall shaded bar for DS.MaxDemand at the current
                    ' check point.
                    Call MODwater.DrawShadeMeasureWithInterColorUpperLimit1(g, PointStartColumnCheck.X,
                                          PointStartColumnCheck.Y, 15, 130, DS.MaxDemand, StageText, 8, MyFontSmall)
                    ' Advances the check point for a following column. It moves sideways by
                    ' DX1_Width (right 80 on the side, left 80 otherwise), or down by 180 when
                    ' ratios are stacked below the model.
                    If RatiosBelowModel = False Then
                        PointStartColumnCheck.X = PointStartColumnCheck.X + DX1_Width
                    Else
                        PointStartColumnCheck.Y = PointStartColumnCheck.Y + DX2_Width
                    End If
                    iRatio = iRatio + 1
                End If
            Catch ex As Exception

            End Try
        End If

        If iRatio >= 0 Then    'so, below each other. so lets go down
            ' Side tables then start 140 px below the bar's top, just under its 130 px height.
            ' With side info, Y is Zo - 20, so FIXPOINT becomes Zo + 120.
            If RatiosBelowModel = False Then FIXPOINT = PointStartColumnCheck.Y + 140
        End If
        Dim DrawColor As Color = Drawing.Color.White
        ' Screen output uses yellow text for the side tables; other output uses white.
        If UseScreenFontsB = True Then DrawColor = Drawing.Color.Yellow
        If Show_AssumptionsB = True Then
            Try
                ' Assumptions go in one of three places: above the model (with seismic
                ' acceleration when EQ_Use is set), just below the model, or in the side column at
                ' FIXPOINT.
                If ShowInfoOnSideB = False Then 'under model
                    If Show_AssumptionsInBottomB = False Then
                        Call Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 60, Zo - 60, Xo - 60, DS.Stages(MyN).WaterData, DS.ProjectInfo, DS, MyFontSmall)
                        Try
                            If DS.Stages(MyN).EQ_Use = True Then Call Draw_SeismicAccel(g, MyN, DS.Stages(MyN), DS.GroundProfile, Xo, Zo - 60, Xo + MyWidth, MyFontMedium)
                        Catch ex As Exception

                        End Try
                    Else
                        ' (Ymax - Ymin) * YScale is the model's drawn height, so this places the
                        ' text 10 px under it. For example, Zo 100, a range of 20 and YScale 30
                        ' give PLX 710.
                        PLX = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale + 10)
                        Call Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 20, PLX, Xo - 20, DS.Stages(MyN).WaterData, DS.ProjectInfo, DS, MyFontSmall)
                    End If
                Else
                    Call Draw_GeneralAssumptionTableOnSide(g, MyN, DS, PointStartColumnRatio.X, FIXPOINT, XText, LoadGroup_NrOfLabels, MyFontMedium, MyFontMedium, False, DrawColor)
                End If  'Bent Back
            Catch ex As Exception

            End Try

            ' Leaves a 10 px gap between the assumption table and the soil-code table.
            FIXPOINT = FIXPOINT + 10
            Try
                ' A single soil code is drawn only when multiple codes are off.
                If DS.Stages(MyN).SoilCode_Use = True And Not DS.Stages(MyN).UseMultipleCodes Then
                    If ShowInfoOnSideB = False Then
                        If Not Show_AssumptionsInBottomB Then
                            ' When not at the bottom, the code text sits 80 px above the model's
                            ' lower edge; otherwise it sits 40 px below it.
                            PLX = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale - 80)
                            Call Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, PLX, Xo + 40, False, MyFontSmall)
                        Else
                            PLX = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale + 40)
                            Call Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, PLX, Xo - 60, False, MyFontSmall)
                        End If
                    Else
                        Call Draw_SoilCodeTableOnSide(g, SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index), DS.Stages(MyN).SoilCode_Case, PointStartColumnRatio.X, FIXPOINT, 100, LoadGroup_NrOfLabels, MyFontMedium, MyFontMedium, False, DrawColor, DS, MyN)
                        ' Moves the side column down past the table: (7 + 7) * 19 + 20 = 286 px.
                        FIXPOINT = FIXPOINT + (LoadGroup_NrOfLabels + 7) * 19 + 20 'so 3 n NEXT graphtext
                    End If
                End If  'Bent Back
                If DS.Stages(MyN).UseMultipleCodes = True Then
                    If Not Show_AssumptionsInBottomB Then
                        Dim TotalCodes As Integer = (0)
                        ' Counts the ticked codes so the list below can be lifted 15 px per active
                        ' code.
                        For i = 0 To DS.Stages(MyN).MultCode.Count - 1
                            If DS.Stages(MyN).Mult_Codes(i) = True Then
                                TotalCodes = TotalCodes + 1
                            End If
                        Next

                        ' Placed 600 px from the right edge. For example, MyHeight 800, Zo 100 and
                        ' 3 codes give y = 800 + 100 - 100 - 45 = 755.
                        Draw_UserDesignCodesG(g, DS.Stages(MyN), SoilCodeDefaults.ColumnList, 6, MyWidth - 600, MyHeight + Zo - 100 - 15 * TotalCodes, 300, MyFontMedium, MyFontMedium)
                    Else 'show in side legend
                        Call Draw_UserSoilCodeTableOnSide(g, DS.Stages(MyN).MultCode, SoilCodeDefaults.ColumnList, PointStartColumnRatio.X, FIXPOINT, 100, LoadGroup_NrOfLabels, MyFontMedium, MyFontMedium, False, DrawColor, DS)
                        ' Moves the side column down by the same 286 px as the single-code table.
                        FIXPOINT = FIXPOINT + (LoadGroup_NrOfLabels + 7) * 19 + 20 'so 3 n NEXT graphtext

                    End If
                End If
            Catch ex As Exception

            End Try
        End If 'assumptions
        ' Print the legend 
        If HideResultLegend = False Then
            Try
                If ModMain.ShowResultLegend Then
                    ' The legend appears only for a calculated section and stage, in the 30 px
                    ' band starting at Zo across the full width.
                    If DS.Stages(MyN).IsCalculated And DS.IsCalculated Then
                        Call DrawDesignSectionResultLegend(g, DS.GroundProfile, Zo, Zo + 30, MyWidth,
                                                           ModMain.DrawMyResults, ModMain.DrawResultsSettings, True, MyFontSmall, False, 0, DS)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        'Draw X and Y axes
        If ModMain.ShowAxes = True Then
            Try
                ' Axes are drawn after the model and tables, using the same scales set in MyG.
                Call DrawGraphAxes(g, Xo, Zo, MyG, MyFontMedium, MyFontMedium)
            Catch ex As Exception

            End Try
        End If

        Try
            ' The section name, prefixed with Add_Describe, is drawn last at Zo + 40, so it sits
            ' on top of the earlier drawing.
            Call DrawSectionName(g, MyWidth, MyHeight, Xo, Zo + 40, Add_Describe & DS.Stages(MyN).Name, MyFontLarge)
        Catch ex As Exception

        End Try
    End Sub

End Module
