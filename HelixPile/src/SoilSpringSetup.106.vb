Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Scans the supports for the first one whose Type is 7 and, if one is found, runs the
        ''' non-helical section envelope calculation once for the whole design section. It then
        ''' returns at once, so several matching supports still give a single call. With no matching
        ''' support nothing is calculated.
        ''' </summary>
        Public Shared Sub CalculateNonHelicalPileEnvelopes(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef d_i As CountryLookup.ProjectModel)

            If designSection.Supports2.Count > 0 Then
                For Each pilec In designSection.Supports2
                    If pilec.Type = 7 Then
                        PileAnalysisModule4.PileAnalyzer.CalculateNHsectionMNenvelopes(designSection, Nothing, Nothing, d_i, False)
                        Exit Sub

                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Returns True only when the AutoSave flag is not True and the section reports UseFE(). In
        ''' that case it also switches the section to conventional analysis and clears IsLocked as a
        ''' side effect. In every other case the result keeps the Boolean default, False, and the
        ''' section is unchanged.
        ''' </summary>
        Public Function CheckFM(ByRef designSection As SummaryTableBuilder.DesignSection) As Boolean

            If Not UnitConversions.AutoSave = True Then
                If designSection.UseFE() = True Then

                    designSection.UseConventional = True
                    designSection.IsLocked = False
                    CheckFM = True
                End If
            End If

        End Function
        ''' <summary>
        ''' Returns True when at least one wall passing UseRT_Wall(i) has one or more tie-rod
        ''' footing piles, and ShowTooltips is not True. The wall loop runs from 0 through the value
        ''' of GetNumberOfWalls() inclusive and stops at the first qualifying wall.
        ''' </summary>
        Public Function CheckABT(ByRef designSection As SummaryTableBuilder.DesignSection) As Boolean

            Dim UseAnchors As Boolean
            For i = 0 To designSection.GetNumberOfWalls()

                If designSection.UseRT_Wall(i) = True Then
                    If designSection.Walls(i).TieRods.FootingPiles.Count > 0 Then
                        UseAnchors = True
                        Exit For
                    End If
                End If
            Next
            If UseAnchors = True Then

                If Not UnitConversions.ShowTooltips = True Then

                    CheckABT = True
                End If

            End If
        End Function
        ''' <summary>
        ''' Mirror of CheckABT. The flag is raised by a UseRT_Wall wall whose tie rods have no
        ''' footing piles, and the result is gated by ShowDisplacements instead of ShowTooltips.
        ''' When no wall qualifies, the result stays False.
        ''' </summary>
        Public Function CheckGRV(ByRef designSection As SummaryTableBuilder.DesignSection) As Boolean

            Dim UseAnchors As Boolean
            For i = 0 To designSection.GetNumberOfWalls()

                If designSection.UseRT_Wall(i) = True Then
                    If designSection.Walls(i).TieRods.FootingPiles.Count = 0 Then
                        UseAnchors = True
                        Exit For
                    End If
                End If
            Next
            If UseAnchors = True Then
                If Not UnitConversions.ShowDisplacements = True Then

                    CheckGRV = True
                End If
            End If
        End Function

        ''' <summary>
        ''' The flag is raised in either of two ways: an RT wall whose tie rods have GeneralType 3
        ''' or 4, or any stage of any wall whose wave DesignMethod is above 0. The result is True
        ''' only if the flag is set and WaveAnalysisModule.DefaultFlag is not True.
        ''' </summary>
        Public Function CheckQuayModule(ByRef designSection As SummaryTableBuilder.DesignSection) As Boolean

            Dim Encastered As Boolean
            For i = 0 To designSection.GetNumberOfWalls()

                If designSection.UseRT_Wall(i) = True Then
                    If designSection.Walls(i).TieRods.GeneralType = 3 Or designSection.Walls(i).TieRods.GeneralType = 4 Then
                        Encastered = True
                        Exit For

                    End If
                End If
            Next
            ' This second scan runs even when the tie-rod scan already set the flag; it cannot
            ' clear it, so the outcome is the same. It visits walls 0 through GetNumberOfWalls()
            ' and, for each, stages 0 through GetNumberOfStages(), and jumps to the label on the
            ' first wave design method found.
            For i = 0 To designSection.GetNumberOfWalls()

                For j = 0 To designSection.GetNumberOfStages()
                    If designSection.Walls(i).Stages(j).WaveSettings.DesignMethod > 0 Then
                        Encastered = True
                        GoTo CodesChecked
                    End If
                Next
            Next
CodesChecked:
            If Encastered = True AndAlso Not WaveAnalysisModule.DefaultFlag = True Then

                CheckQuayModule = True
            End If
        End Function
        ''' <summary>
        ''' Depends only on the project model and the ShowSoil flag: True when at least one extruded
        ''' structure exists and ShowSoil is not True, otherwise False.
        ''' </summary>
        Public Function CheckEXTR(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef d_i As CountryLookup.ProjectModel) As Boolean


            If d_i.ExtrudedStructures.Count > 0 AndAlso Not UnitConversions.ShowSoil = True Then
                CheckEXTR = True
            Else
                CheckEXTR = False
            End If


        End Function
        ''' <summary>
        ''' Looks for supports whose Type matches any of three integer codes read from
        ''' BinaryResources entries 19, 20 and 21. These are the same three entries
        ''' MSE_PlaceSimplMethodReactions uses as the support locations that may carry forces. Any
        ''' control point also counts, but only inside the Supports2.Count &gt; 0 block. For
        ''' example, a section with no supports and two control points returns False.
        ''' </summary>
        Public Function CheckMSER(ByRef designSection As SummaryTableBuilder.DesignSection) As Boolean

            Dim CirclePiles As Boolean

            If designSection.Supports2.Count > 0 Then

                For i = 0 To designSection.Supports2.Count - 1

                    If designSection.Supports2(i).Type = BinaryResources.GetInt(20) Or designSection.Supports2(i).Type = BinaryResources.GetInt(21) Or designSection.Supports2(i).Type = BinaryResources.GetInt(19) Then
                        CirclePiles = True
                        Exit For
                    End If
                Next
                If designSection.ControlPoints.Count > 0 Then
                    CirclePiles = True
                End If
                If CirclePiles Then
                    If Not UnitConversions.ShowPressures = True Then

                        CheckMSER = True

                        Exit Function
                    End If
                End If
            End If
            ' Reached when there are no supports, when nothing matched, or when ShowPressures is
            ' True.
            CheckMSER = False
        End Function
        ''' <summary>
        ''' Runs the full analysis sequence for wall Iw. Water and vertical stresses are computed
        ''' for conventional analysis only. Then come soil spring strengths, RT-wall soil pressures,
        ''' custom-line spring changes, the at-rest set-up and reset, and finally each stage in
        ''' turn. Every soil-related call uses the boring selected by designSection.BoringIndex.
        ''' </summary>
        Public Shared Sub AnalyzeLEMspecificWall(ByRef designSection As SummaryTableBuilder.DesignSection,
                                                 ByRef Iw As Integer,
                                                 ByRef Results As List(Of EarthPressure.SoilLayer2), ByRef AGS As SoilCodeDefaults.SoilCodeSet, ByRef Kprim As Integer, ByRef iExc As Integer, ByRef BeamPresentationMethod As ProjectInfoHelper.ProjectInfo2, ByRef TextBox6 As TextBox, ByRef TextBox7 As TextBox, ByRef pBarX As ProgressBar, ByRef CountHorHelp As Integer, ByRef FormMain As HelixPile.FormMainNew, ByRef ReportProgress As FileUtilities.LogFile, ByRef d_i As CountryLookup.ProjectModel)


            If designSection.UseConventional Then
                CalculateLEM_WaterPressuresAndVerticalStressesAllStages(designSection.Walls(Iw).Settings, designSection, designSection.Walls(Iw).Stages, designSection.Walls(Iw).GroundWater, d_i.Borings(designSection.BoringIndex), Results, AGS, designSection.UseCustomLineMode, Iw, BeamPresentationMethod, designSection.Walls(Iw).MyWall, ReportProgress, d_i)


            End If


            SetUp_SoilSpringStrengthsDeepEX(d_i.Borings(designSection.BoringIndex), designSection.Walls(Iw).Settings, designSection.Walls(Iw).Stages, designSection.Walls(Iw).GroundWater, Results, AGS, designSection,
                False, Iw, designSection.UseCustomLineMode, False, designSection.Walls(Iw).MyWall, ReportProgress, d_i.Borings, d_i.Sleeves, d_i.SptRecords, d_i.CptRecords, d_i)
            ' k is a local zero, so any change the callee makes to it through ByRef is discarded.
            ' Only stage 0 of the wall is passed here.
            If designSection.Walls(Iw).MyWall.UseRT_Wall Then
                Dim k As Integer = 0
                WallStressCalculator.Place_RT_Wal_SoilP(k, d_i.Borings(designSection.BoringIndex), designSection.Walls(Iw).Stages(0), designSection.Walls(Iw).MyWall, designSection.Walls(Iw).TieRods, Results, AGS, designSection.ProjectInfo.UnitSystem, designSection, designSection.UseCustomLineMode, d_i)
            End If

            ' Any exception while applying the custom-line changes is swallowed, so the at-rest
            ' set-up and the stage loop still run.
            Try
                ' Equivalent to "at least one soil change is loaded".
                If designSection.SoilChanges.Count - 1 >= 0 Then


                    ' The progress text is stored in the shared UnitConversions.ProjectName field
                    ' and then shown in TextBox6. The log only receives an empty line.
                    UnitConversions.ProjectName = vbCrLf & "Modify Suggestive wall soil springs " & Iw & " character points according to the loaded custom lines."

                    If ReportProgress IsNot Nothing Then
                        ReportProgress.WriteMSG("")
                    End If
                    UnitConversions.Update_TXTbox(TextBox6, UnitConversions.ProjectName)

                    SoilSpringSetup.MODIFY_WALLsprings_Change(Iw, designSection.Walls(Iw).Settings, designSection.SoilChanges, designSection.Walls(Iw).Stages, designSection.ProjectInfo.UnitSystem, Results, designSection.ProjectInfo, d_i.Sleeves)

                End If
            Catch e As Exception

            End Try
            ' Both the at-rest set-up and the reset are called with stage 0 and the wall's
            ' settings, before any stage is analysed.
            SoilSpringSetup.SetUp_SoilSprings_AtRest(0, designSection.Walls(Iw).Settings)

            SoilSpringSetup.Reset_SoilSprings(0, designSection.Walls(Iw).Settings)

            Dim Nstages As Integer = designSection.GetNumberOfStages()
            ' Stages run from 0 through GetNumberOfStages() inclusive, in order.
            For i = 0 To Nstages

                If designSection.UseConventional Then
                    If ReportProgress IsNot Nothing Then
                        ReportProgress.WriteMSG("START Analysis on Stage " & i & " of Wall " & Iw & ", Unloaded by Design Stage " & i & ".")
                    End If

                    ' The stage's SpringIsCalculated flag is cleared before CalculateStage runs
                    ' for it.
                    designSection.Walls(Iw).Stages(i).SpringIsCalculated = False

                    CalculateStage(i, designSection.Walls(Iw).Settings, designSection.Walls(Iw).Stages(i), designSection.Supports2, designSection.Walls(Iw).Stages(i).WaterData, d_i.Borings(designSection.BoringIndex), BeamPresentationMethod, Iw, Results, AGS, designSection, TextBox6, -1, iExc, TextBox7, pBarX, CountHorHelp, designSection.UseCustomLineMode, FormMain, False, designSection.FootingCount, designSection.Walls(Iw).MyWall, CType(designSection.GetWallSection(Iw, d_i), WallDesign.Wall), ReportProgress, d_i)


                End If


                ' UseSprings is tested first. If both UseSprings and UseConventional are set, the
                ' stage is marked with 0 rather than the BinaryResources value. This marking
                ' happens whether or not the stage was calculated above.
                If designSection.Walls(Iw).Stages(i).UseMultipleCodes Then
                    If designSection.UseSprings Then
                        designSection.Walls(Iw).Stages(i).Mult_CodesIsIncludedSet(Kprim, 0)
                    ElseIf designSection.UseConventional Then
                        designSection.Walls(Iw).Stages(i).Mult_CodesIsIncludedSet(Kprim, BinaryResources.GetDouble(3))
                    End If

                End If


            Next


        End Sub
        ''' <summary>
        ''' Passes each footing that has at least one pile, together with its position in the list,
        ''' to AnalyzeFootingsWithPiles. Footings without piles are skipped.
        ''' </summary>
        Public Shared Sub AnalyzeAllFootingsWithPiles(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Iw As Integer, ByRef Footings As List(Of FootingModule.Footing), ByRef Results As List(Of EarthPressure.SoilLayer2), ByRef d_i As CountryLookup.ProjectModel)

            If Footings.Count = 0 Then
                Exit Sub
            End If

            For Ifo = 0 To Footings.Count - 1

                If Footings(Ifo).Piles.Count > 0 Then
                    AnalyzeFootingsWithPiles(designSection, Iw, Footings(Ifo), Ifo, Results, d_i)
                End If

            Next

        End Sub

        ''' <summary>
        ''' For a footing that FootingIsApplicableToDS accepts, registers it in FootingResults. The
        ''' first argument is the index of its last pile and the second is its list position. For
        ''' example, a footing with 3 piles at list position 1 calls AddFooting(2, 1).
        ''' </summary>
        Public Shared Sub AnalyzeFootingsWithPiles(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Iw As Integer, ByRef CurrentFoot As FootingModule.Footing, ByRef index As Integer, ByRef Results As List(Of EarthPressure.SoilLayer2), ByRef d_i As CountryLookup.ProjectModel)

            If designSection.FootingIsApplicableToDS(CurrentFoot) Then

                Dim newres As New FootingPileAnalysis.PileGroupLoadCalculator

                Dim foot_index As Integer = CurrentFoot.Piles.Count - 1
                designSection.FootingResults.AddFooting(foot_index, index)


                Dim result_index As Integer = designSection.FootingResults.Footings.Count - 1
            End If

        End Sub
        ''' <summary>
        ''' Does nothing unless the section uses springs. Otherwise each footing with piles goes to
        ''' AnalyzeSOEimpactOnPiles along with its list position.
        ''' </summary>
        Public Shared Sub AnalyzeAllFootingsWithPilesForSOEimpact(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Iw As Integer, ByRef Footings As List(Of FootingModule.Footing), ByRef Results As List(Of EarthPressure.SoilLayer2), ByRef d_i As CountryLookup.ProjectModel)

            If designSection.UseSprings = False Then
                Exit Sub
            End If
            If Footings.Count = 0 Then
                Exit Sub
            End If

            For Ifo = 0 To Footings.Count - 1

                If Footings(Ifo).Piles.Count > 0 Then
                    AnalyzeSOEimpactOnPiles(designSection, Iw, Footings(Ifo), Ifo, Results, d_i)


                End If

            Next

        End Sub

        ''' <summary>
        ''' For an applicable footing, looks up the stored result index for this footing position.
        ''' result_index stays 0 when FootingResults holds no footings yet.
        ''' </summary>
        Public Shared Sub AnalyzeSOEimpactOnPiles(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Iw As Integer, ByRef CurrentFoot As FootingModule.Footing, ByRef index As Integer, ByRef Results As List(Of EarthPressure.SoilLayer2), ByRef d_i As CountryLookup.ProjectModel)

            If designSection.FootingIsApplicableToDS(CurrentFoot) = True Then

                Dim newFootingSOE As New FootingPileAnalysis.PileGroupLoadCalculator

                Dim foot_index As Integer = CurrentFoot.Piles.Count - 1


                Dim result_index As Integer
                If designSection.FootingResults.Footings.Count <> 0 Then
                    result_index = designSection.FootingResults.GetFootingResultIndex(index)

                End If

            End If

        End Sub

        ''' <summary>
        ''' Turns the ground surface of the walls on one side of the footing's wall into horizontal
        ''' strip surcharges and applies them to Wall for stage st. A rewrite of 0 or less takes the
        ''' LeftSurface points of walls 0 up to the footing's wall minus 1. A positive rewrite takes
        ''' the RightSurface points of the walls after it up to the last. Each surcharge strip gets
        ''' vertical stresses from SVE_DS.
        ''' </summary>
        Public Shared Sub CalculateVerticalImpactStresses(ByRef Wall As WallAnalysis.WallSolver, ByRef S As StageListHelpers.StageSettings, ByRef st As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef AGS As SoilCodeDefaults.SoilCodeSet, ByRef iw As Integer, ByRef title As String, ByRef rewrite As Integer, ByRef nojump As Boolean, ByRef pix As Double, ByRef foot_belongs_on_wall As Integer, ByRef Results1 As List(Of EarthPressure.SoilLayer2), ByRef MyWall As WallAnalysis.RetainingWall, ByRef BOR As BoringHelpers.Boring, ByRef IndexForce As Integer, ByVal IsAnchor As Boolean, ByRef FormReportProgress As FileUtilities.LogFile, ByRef d_i As CountryLookup.ProjectModel)

            ' A negative IndexForce means there is nothing to apply.
            If IndexForce < 0 Then

                Exit Sub

            End If
            ' Leaves when the chosen side has no walls. The footing is on wall 0 with the left
            ' side chosen, or on the last wall index with rewrite of 0 or more. A rewrite of
            ' exactly 0 therefore exits for the last wall, even though it would otherwise select
            ' the left side.
            If foot_belongs_on_wall = 0 And rewrite <= 0 Then
                Exit Sub
            End If
            If foot_belongs_on_wall = designSection.GetNumberOfWalls() And rewrite >= 0 Then
                Exit Sub
            End If

            ' Y_Limit is the elevation SVE_DS is sampled at. It is the first left-surface point's
            ' Y for the left side and the last right-surface point's Y for a positive rewrite.
            ' cY_Limit is overwritten in both branches below.
            Dim Y_Limit As Double = S.LeftSurface(0).Y
            Dim cY_Limit As Double = Y_Limit
            If rewrite > 0 Then
                Y_Limit = S.RightSurface(S.RightSurface.GetUpperBound(0)).Y

            End If
            Dim S_line As New List(Of GraphDrawing2.DataPoint)
            Dim wall_iw As Integer
            Dim wall_step As Integer = 1
            Dim wall_c As Integer
            Dim it As Integer
            ' cY_Limit becomes the active bottom of the nearest neighbouring wall. For example,
            ' with the footing on wall 2 and rewrite -1, walls 0 and 1 are gathered and the bottom
            ' of wall 1 is used. With rewrite 1 it is the bottom of wall 3.
            If rewrite <= 0 Then
                wall_iw = 0
                wall_c = foot_belongs_on_wall - 1
                cY_Limit = designSection.ReturnActiveWallBottom(wall_c)


            Else
                wall_iw = foot_belongs_on_wall + 1
                wall_c = designSection.GetNumberOfWalls()
                cY_Limit = designSection.ReturnActiveWallBottom(wall_iw)

            End If

            If rewrite <= 0 Then

                For i1 = wall_iw To wall_c Step wall_step

                    For it = 0 To designSection.Walls(i1).Stages(st).LeftSurface.GetUpperBound(0)
                        Dim nc As New GraphDrawing2.DataPoint
                        nc.X = designSection.Walls(i1).Stages(st).LeftSurface(it).X
                        nc.Y = designSection.Walls(i1).Stages(st).LeftSurface(it).Y
                        S_line.Add(nc)
                    Next

                Next

                ' For an RT wall at the start of the range with the stage's fa flag set, trailing
                ' points beyond the first tie-rod node X are removed. A point is then appended at
                ' that X with its computed surface Y. For example, points at X 0, 5, 10, 15 with
                ' node X 12 become 0, 5, 10, 12.
                If designSection.Walls(wall_iw).MyWall.UseRT_Wall AndAlso designSection.Walls(wall_iw).Stages(st).fa Then
                    Do


                        Dim indexx As Integer = S_line.Count - 1
                        If S_line(indexx).X <= designSection.Walls(wall_iw).TieRods.NodeX(0) Then
                            Exit Do
                        End If
                        S_line.RemoveAt(indexx)
                    Loop
                    Dim indexT As Integer = S_line.Count - 1

                    If designSection.Walls(wall_iw).TieRods.NodeX(0) > S_line(indexT).X Then

                        Dim nc3 As New GraphDrawing2.DataPoint
                        nc3.X = designSection.Walls(wall_iw).TieRods.NodeX(0)
                        nc3.Y = SurfaceCalculations.Y_SurfaceGeneral(st, nc3.X, designSection, d_i)
                        S_line.Add(nc3)
                    End If

                End If
            Else

                For i1 = wall_iw To wall_c Step wall_step

                    For it = 0 To designSection.Walls(i1).Stages(st).RightSurface.GetUpperBound(0)
                        Dim nc2 As New GraphDrawing2.DataPoint

                        nc2.X = designSection.Walls(i1).Stages(st).RightSurface(it).X
                        nc2.Y = designSection.Walls(i1).Stages(st).RightSurface(it).Y

                        S_line.Add(nc2)

                    Next


                Next

            End If


            Dim SurchargeS1 As New List(Of SurchargeCalculations.Surcharge)

            ' Each pair of consecutive points gives one strip, so n points give n-1 surcharges.
            ' Both ends sit at cY_Limit, and their intensities come from SVE_DS at the strip's two
            ' X values and at Y_Limit. Only the footing's wall is listed as active for each strip.
            For ix = 0 To S_line.Count - 2
                Dim SS1 As New SurchargeCalculations.Surcharge
                ' The stage arrays must be sized for st before Stages(st) is written.
                SummaryTableBuilder.Redim_SurchargeNstages(SS1, st)
                SS1.IsSurface = True
                SS1.Stages(st).IsActive = True
                SS1.X1 = S_line(ix).X
                SS1.X2 = S_line(ix + 1).X

                SS1.Stages(st).Z1 = cY_Limit
                SS1.Stages(st).Z2 = cY_Limit


                SS1.Stages(st).qZ1 = designSection.SVE_DS(st, SS1.GetX(0), Y_Limit, BOR, True, Results1, designSection, True, AGS, False, d_i.Slabs, d_i, 0)


                SS1.Stages(st).qZ2 = designSection.SVE_DS(st, SS1.GetX(1), Y_Limit, BOR, True, Results1, designSection, True, AGS, False, d_i.Slabs, d_i, 0)

                SS1.Type = 0
                SS1.ActiveIndices = New List(Of Integer)
                SS1.ActiveIndices.Add(foot_belongs_on_wall)
                SurchargeS1.Add(SS1)

            Next
            ' A single FractionBuilder is shared by every strip calculation in this call.
            Dim FP As New FormulaFormatting.FractionBuilder

            ' In anchor mode, the strips are applied with a freshly reset soil code set and wall
            ' index 0. The per-node change in SurchargeK and SurchargeL is then measured against
            ' the snapshot. The surcharge arrays are restored to their old values, and the change
            ' is moved into the spring reactions instead.
            If IsAnchor Then
                Dim AnchorAGS As SoilCodeDefaults.SoilCodeSet = Nothing
                SoilCodeDefaults.Reset_SoilCode(AnchorAGS)

                Dim add0(Wall.NodeCount()) As Double
                Dim add1(Wall.NodeCount()) As Double
                For i = 0 To Wall.NodeCount()
                    add0(i) = Wall.SurchargeK(i, st)
                    add1(i) = Wall.SurchargeL(i, st)
                Next


                For i = 0 To SurchargeS1.Count - 1

                    ' Strips whose GetStageZ values are zero at both ends are skipped.
                    If SurchargeS1(i).GetStageZ(0, st) <> 0 Or SurchargeS1(i).GetStageZ(1, st) <> 0 Then

                        Calculate_StripSurcharge(st, Wall, S, foot_belongs_on_wall, designSection, AnchorAGS, 0, title, rewrite, nojump, pix, False, False, False, False, FP, IndexForce, BOR, Results1, designSection.Walls(foot_belongs_on_wall).MyWall, SurchargeS1(i), i, BinaryResources.GetDouble(9), FormReportProgress, d_i)
                    End If
                Next

                Dim ds1(Wall.NodeCount()) As Double
                Dim ds2(Wall.NodeCount()) As Double

                For i = 0 To Wall.NodeCount()
                    ds1(i) = Wall.SurchargeK(i, st) - add0(i)
                    ds2(i) = Wall.SurchargeL(i, st) - add1(i)

                    Wall.SurchargeK(i, st) = add0(i)
                    Wall.SurchargeL(i, st) = add1(i)


                Next
                ' A positive change is added to the active spring R and a negative one to the
                ' passive spring R as its magnitude. Side A takes the K change and side B the L
                ' change. For example, if SurchargeK goes from 2.0 to 5.0, ActiveSpringsA gains
                ' 3.0. If it goes from 2.0 to 1.5, PassiveSpringsA gains 0.5.
                For i = 0 To Wall.NodeCount()

                    If ds1(i) > 0 Then Wall.ActiveSpringsA(i).R(st) += ds1(i)
                    If ds1(i) < 0 Then Wall.PassiveSpringsA(i).R(st) += -ds1(i)
                    If ds2(i) > 0 Then Wall.ActiveSpringsB(i).R(st) += ds2(i)
                    If ds2(i) < 0 Then Wall.PassiveSpringsB(i).R(st) += -ds2(i)

                Next

                ' After the transfer, both B-side spring reactions of the last node are forced to
                ' 0 for this stage.
                Wall.ActiveSpringsB(Wall.NodeCount()).R(st) = 0
                Wall.PassiveSpringsB(Wall.NodeCount()).R(st) = 0


            Else

                ' Outside anchor mode, the strips stay in the wall's surcharge arrays. They use
                ' the caller's soil code set and wall index, and nothing is moved into the
                ' springs.
                For i = 0 To SurchargeS1.Count - 1

                    If SurchargeS1(i).GetStageZ(0, st) <> 0 Or SurchargeS1(i).GetStageZ(1, st) <> 0 Then

                        Calculate_StripSurcharge(st, Wall, S, foot_belongs_on_wall, designSection, AGS, iw, title, rewrite, nojump, pix, False, False, False, False, FP, IndexForce, BOR, Results1, designSection.Walls(foot_belongs_on_wall).MyWall, SurchargeS1(i), i, BinaryResources.GetDouble(9), FormReportProgress, d_i)
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Skips the work only when uwL is True, the wedge settings do not use a fixed step, and
        ''' the wedge index is 1. Otherwise, when GetNumberOfWalls() is above 0, it calls
        ''' CalculateVerticalImpactStresses in anchor mode. The title is empty, nojump is False, pix
        ''' is read from BinaryResources, and IndexForce is the section's PileCount. Any exception
        ''' from that call is swallowed.
        ''' </summary>
        Public Shared Sub CalculateVerticalImpactStressesWithLogic(ByRef Wall As WallAnalysis.WallSolver, ByRef S As StageListHelpers.StageSettings, ByRef st As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef AGS As SoilCodeDefaults.SoilCodeSet, ByRef iw As Integer, ByRef title As String, ByRef rewrite As Integer, ByRef nojump As Boolean, ByRef pix As Double, ByRef foot_belongs_on_wall As Integer, ByRef Results1 As List(Of EarthPressure.SoilLayer2), ByRef OwnerWall As WallAnalysis.RetainingWall, ByRef BOR As BoringHelpers.Boring, ByRef IndexForce As Integer, ByVal IsAnchor As Boolean, ByRef uwL As Boolean, ByRef MyWall As WallAnalysis.RetainingWall, ByRef FormReportProgress As FileUtilities.LogFile, ByRef d_i As CountryLookup.ProjectModel)

            Dim UsePositive As Boolean = True
            If uwL = True And S.WedgeSettingsData.UseFixedStep = False AndAlso S.WedgeSettingsData.Index = 1 Then
                UsePositive = False
            End If
            Dim NoTitle As String = Nothing
            If UsePositive Then

                Try

                    If designSection.GetNumberOfWalls() > 0 Then


                        CalculateVerticalImpactStresses(Wall, S, st, designSection, AGS, iw, NoTitle, rewrite, False, BinaryResources.GetDouble(9), foot_belongs_on_wall, Results1, MyWall, BOR, designSection.PileCount, True, FormReportProgress, d_i)
                    End If

                Catch ex As Exception

                End Try

            End If
        End Sub
        ''' <summary>
        ''' Returns the index of the first wall node, counting from 0, whose elevation EL is at or
        ''' below the lower of the two surface heights at the wall's left X and right X (X + W). If
        ''' that lower surface is under the last node's elevation, it returns NodeCount(). For
        ''' example, with surfaces 10 and 6 and EL of 12, 9, 6, 3, the result is 2. It stays 0 when
        ''' no node qualifies.
        ''' </summary>
        Public Shared Function Find_iExc(ByRef Wall As WallAnalysis.WallSolver, ByRef s As StageListHelpers.StageSettings) As Integer


            Dim Br_h1 As Integer = s.LeftSurface.GetUpperBound(0)

            Find_iExc = 0
            Dim Wsur = SurfaceCalculations.Y_Surface(Wall.RES.x, s)
            Dim Wsur3 As Double

            Dim wallRightX As Double = 0
            wallRightX = Wall.RES.x + Wall.RES.W
            Wsur3 = SurfaceCalculations.Y_Surface(wallRightX, s)

            If Wsur >= Wsur3 Then

                If Wsur3 < Wall.RES.EL(Wall.NodeCount()) Then
                    Find_iExc = Wall.NodeCount()
                    GoTo ppo
                Else
                    For i = 0 To Wall.NodeCount()

                        If Wall.RES.EL(i) <= Wsur3 Then
                            Find_iExc = i
                            GoTo ppo
                        End If

                    Next
                End If
            End If

            If Wsur < Wsur3 Then

                If Wsur < Wall.RES.EL(Wall.NodeCount()) Then
                    Find_iExc = Wall.NodeCount()
                    GoTo ppo
                Else
                    For i = 0 To Wall.NodeCount()

                        If Wall.RES.EL(i) <= Wsur Then
                            Find_iExc = i
                            Exit For
                        End If

                    Next
                End If
            End If
ppo:
        End Function
        ''' <summary>
        ''' Same search as Find_iExc, with two differences. Surfaces come from Y_SurfaceNoWalls, and
        ''' the higher of the two heights is used instead of the lower. With surfaces 10 and 6 and
        ''' EL of 12, 9, 6, 3, the result is 1. If the higher surface is under the last node's
        ''' elevation, it returns NodeCount().
        ''' </summary>
        Public Function Find_iSur(ByRef Wall As WallAnalysis.WallSolver, ByRef s As StageListHelpers.StageSettings) As Integer


            Dim Br_h1 As Integer = s.LeftSurface.GetUpperBound(0)

            Find_iSur = 0
            Dim Wsur = SurfaceCalculations.Y_SurfaceNoWalls(Wall.RES.x, s)
            Dim Wsur3 As Double

            Dim wallRightX As Double = 0
            wallRightX = Wall.RES.x + Wall.RES.W
            Wsur3 = SurfaceCalculations.Y_SurfaceNoWalls(wallRightX, s)

            If Wsur >= Wsur3 Then

                If Wsur < Wall.RES.EL(Wall.NodeCount()) Then
                    Find_iSur = Wall.NodeCount()
                    GoTo ppo
                Else
                    For i = 0 To Wall.NodeCount()

                        If Wall.RES.EL(i) <= Wsur Then
                            Find_iSur = i
                            GoTo ppo
                        End If

                    Next
                End If
            End If

            If Wsur < Wsur3 Then

                If Wsur3 < Wall.RES.EL(Wall.NodeCount()) Then
                    Find_iSur = Wall.NodeCount()
                    GoTo ppo
                Else
                    For i = 0 To Wall.NodeCount()

                        If Wall.RES.EL(i) <= Wsur3 Then
                            Find_iSur = i
                            Exit For
                        End If
                    Next
                End If
            End If
ppo:

        End Function
    End Class
End Module
