Partial Module SummaryTableBuilder
    Partial Public Class DesignSection

        ''' <summary>
        ''' Builds a new design section for an embankment from the template's first design section.
        ''' It strips the copy down to one wall and one stage, lays the wall and the surfaces out
        ''' between the two margins, and builds soil lines for stage 0. It then adds one stage and,
        ''' when UseDraw is set, draws the embankment into that stage with optional water, stone
        ''' columns and geotextiles. Any control points then add stages and a log-spiral radius
        ''' line. A surcharge or train load is added last. The caller receives the new section.
        ''' </summary>
        Public Shared Function GenerateFromEmbankmentTemplate(ByRef Template As CountryLookup.ProjectModel, ByRef LeftMargin_Embankment As Double, ByRef RightMargin_Embankment As Double, ByRef EMB As EmbankmentTemplateModule.EmbankmentTemplate, Optional ByVal UseDraw As Boolean = False, Optional UseCalculatedBC As Boolean = False, Optional BC_ActiveEarthPressure As Double = 0, Optional PC_Passive As Double = 0) As DesignSection

            Dim CEN_Angle As Double = 0

            Dim ProjectInfo As New DesignSection
            Dim EmbankmentTemplate = Template.DesignSections(0)

            ' ProjectInfo is filled from the template's first section, so every later step edits
            ' this new object and not Template.DesignSections(0).
            EmbankmentTemplate.Copy_DesignSection(ProjectInfo, True, True, True, True, False, False, True, False, False, False, False, False, False, Template)
            ProjectInfo.Anchorages.Clear()
            ProjectInfo.AngleFromY = GeometryHelpers.DEG(CEN_Angle)
            'delete extra walls
            If (ProjectInfo.GetNumberOfWalls > 0) Then
                ' Removing from the highest index down keeps the lower indexes valid while the
                ' list shrinks. Wall 0 stays because the rest of the method works only on
                ' Walls(0).
                For i = ProjectInfo.GetNumberOfWalls To 1 Step -1
                    ProjectInfo.Walls.RemoveAt(i)
                Next
                ' UseRightWall is cleared only if the section had walls to trim.
                ProjectInfo.UseRightWall = False
            End If
            'delete loads
            ProjectInfo.Supports2.Clear() : ProjectInfo.Beams.Clear() : ProjectInfo.Anchors.Clear() : ProjectInfo.LineLoads.Clear() : ProjectInfo.Surcharges.Clear() : ProjectInfo.MomentLoads.Clear() : ProjectInfo.StoneColumns.Clear() : ProjectInfo.ControlPoints.Clear() : ProjectInfo.Anchors2.Clear()

            ' The wall starts at the origin. Its X is set again below from WallPos.
            ProjectInfo.Walls(0).MyWall.X = 0
            ProjectInfo.Walls(0).MyWall.Y = 0

            ProjectInfo.AngleFromY = 0
            ProjectInfo.ProjectInfo.Left = LeftMargin_Embankment
            ProjectInfo.ProjectInfo.Right = RightMargin_Embankment
            ' Both margins are rounded to three decimals, so 12.34567 becomes 12.346. The WallPos
            ' values built from them are rounded the same way.
            ProjectInfo.ProjectInfo.Left = Math.Round(ProjectInfo.ProjectInfo.Left, 3)
            ProjectInfo.ProjectInfo.Right = Math.Round(ProjectInfo.ProjectInfo.Right, 3)


            ' WallPos holds, in order: the left margin, the wall's left face, its right face and
            ' the right margin. With Left -20, a section width of 0.6 and Right 30, it becomes
            ' [-20, 0, 0.6, 30].
            Dim WallPos As New List(Of Double)
            WallPos.Add(ProjectInfo.ProjectInfo.Left)
            ' LastWallIndex is 0, so each loop over walls runs once and touches only Walls(0).
            Dim LastWallIndex As Integer = 0

            For i = 0 To LastWallIndex
                Dim w2 As Double = 0
                WallPos.Add(w2)
                ' The width comes from the template's wall 0, not from the wall section chosen
                ' later by EMB.WallSectionIndex.
                Dim SectionWidth As Double = Template.Walls(0).GetSectionWidth
                WallPos.Add(w2 + SectionWidth)
            Next
            WallPos.Add(ProjectInfo.ProjectInfo.Right)

            For i = 0 To WallPos.Count - 1
                WallPos(i) = Math.Round(WallPos(i), 3)
            Next


            ' GetNumberOfStages is used here as the highest stage index. Removing from it down to
            ' 1 leaves only stage 0.
            Dim n = ProjectInfo.GetNumberOfStages

            If (n > 0) Then
                For i = n To 1 Step -1 ' Remove all stages after the first
                    ProjectInfo.Walls(0).Stages.RemoveAt(i)
                Next
            End If
            Dim j As Integer
            j = 0

            ' j steps by 2 per wall, so each wall reads four consecutive WallPos entries starting
            ' at its own left margin.
            For i = 0 To LastWallIndex
                'Walls Positions and Xua,Xub
                ProjectInfo.Walls(i).MyWall.X = WallPos(j + 1)
                ProjectInfo.Walls(i).MyWall.MyWallIndex = 0
                ProjectInfo.Walls(i).MyWall.Y = CInt(ProjectInfo.Walls(i).MyWall.L = BinaryResources.GetDouble(17))
                ' After the trim only stage 0 remains, so each surface of that stage is forced to
                ' exactly two points. ReDim Preserve keeps the existing points and cuts or pads
                ' the arrays.
                For ii = 0 To ProjectInfo.GetNumberOfStages

                    ReDim Preserve ProjectInfo.Walls(i).Stages(ii).LeftSurface(1)
                    ReDim Preserve ProjectInfo.Walls(i).Stages(ii).RightSurface(1)

                    ' With the example WallPos, the left surface runs from -20 to 0 and the right
                    ' surface from 0.6 to 30.
                    ProjectInfo.Walls(i).Stages(ii).LeftSurface(0).X = WallPos(j)
                    ProjectInfo.Walls(i).Stages(ii).LeftSurface(1).X = WallPos(j + 1)
                    ProjectInfo.Walls(i).Stages(ii).RightSurface(0).X = WallPos(j + 2)
                    ProjectInfo.Walls(i).Stages(ii).RightSurface(1).X = WallPos(j + 3)

                    ProjectInfo.Walls(i).Stages(ii).fa = False
                    ProjectInfo.Walls(i).Stages(ii).WedgeSettingsData.m = True
                    ProjectInfo.Walls(i).Stages(ii).WedgeSettingsData.n = True

                Next
                j = j + 2

            Next
            'GroundLevel

            Dim Original_X() As Double
            Dim Original_Y() As Double

            Dim TOP_EL As Double
            Dim TOP_WIDTH_from_CREST As Double

            Dim WallBottom As Double
            ' GL is read before any stage is added. It is the base for the wall's top and its
            ' embedded bottom below.
            Dim GL As Double = ProjectInfo.GetGroundLevel(0, 0)
            ProjectInfo.Walls(0).MyWall.Top = GL

            ' One stage is added whether or not UseDraw is set, so the section ends with stages 0
            ' and 1. The js loop below visits both.
            Dim stages As Integer = 1
            If (UseDraw) Then
                stages = 1
            End If

            If (stages > 0) Then
                For i = 1 To stages
                    ProjectInfo.AddStage(Template, "")
                Next
            End If

            'linsurfaces(Ανω Πλαγια Καθοριζομενη απο την GroundLevel. Η Νερα τελος καθε εδαφικου σχηματισμου Χ και τελος κατι)
            ProjectInfo.UseCustomLineMode = True
            Dim CustomLineMode_SurfaceLine As BoringHelpers.Boring = Nothing
            If (CustomLineMode_SurfaceLine Is Nothing) Then
                ' Builds stage 0's soil layer lines from the boring at this section's BoringIndex
                ' in Template, using GenerateSurfaceLines below.
                ProjectInfo.GenerateSurfaceLines(0, Template)
            Else
                ProjectInfo.GenerateSurfaceLines(0, Template, CustomLineMode_SurfaceLine)
            End If

            Dim GroundSurface_X() As Double
            Dim GroundSurface_Y() As Double

            ' Fills the two arrays with stage 0's ground profile. They then seed SurfaceLines(0)
            ' and the copy that the embankment is merged into.
            ProjectInfo.SetGroundSurfaceArray(0, GroundSurface_X, GroundSurface_Y, False)


            'Calculated Line Sandwich

            ProjectInfo.SurfaceLines(0).GenerateFromXYvalues(GroundSurface_X, GroundSurface_Y, False, 0, 0)

            '----------------------------------------------------------------------
            If (PC_Passive > BC_ActiveEarthPressure) Then
                ' The driving side and problem type are switched only when PC_Passive is strictly
                ' greater than BC_ActiveEarthPressure. Equal values leave the copied settings
                ' unchanged.
                ProjectInfo.UserDrivingSide = True
                ProjectInfo.ProblemType = 2
            End If
            ProjectInfo.Supports(0).Type = 3

            'Copy ground surface
            GeometryHelpers.Array_Copy(GroundSurface_X, Original_X)
            ' The ground profile is copied so that the embankment outline can be merged into
            ' Original_X/Original_Y while GroundSurface_X/Y keep the profile as read.
            GeometryHelpers.Array_Copy(GroundSurface_Y, Original_Y)
            TOP_EL = EMB.TOP_EL
            ' A zero offset places the crest centre at x = 0, the same X as the wall's left face.
            TOP_WIDTH_from_CREST = 0
            ' F_GEN_NEW_LINE starts False. It turns True after the first drawn stage, so the
            ' embankment soil line is built and inserted only once.
            Dim F_GEN_NEW_LINE As Boolean
            Dim NewY As Double
            If Not EMB Is Nothing Then

                ' When UseDraw is set, stage 0 is skipped and the drawing applies only to stage 1.
                ' Without UseDraw, both stages get the wall settings but no drawing.
                For js = 0 To stages
                    If Not UseDraw OrElse js <> 0 Then

                        If EMB.UseWall = True Then


                            ' The wall bottom is rounded to one decimal and the length to a whole
                            ' number. For example, GL 10 and an embedment of 6.24 give a bottom of
                            ' 3.8 and, with Top 10, L = Round(6.2) = 6.
                            WallBottom = Math.Round(GL - EMB.WallEmbedBelowBase, 1)
                            If EMB.SPECIFY_TOP_EL Then
                                ProjectInfo.Walls(0).MyWall.Top = EMB.TOP_EL
                            End If
                            ProjectInfo.Walls(0).MyWall.L = Math.Round(ProjectInfo.Walls(0).MyWall.Top - WallBottom)
                            ProjectInfo.Walls(0).MyWall.MyWallIndex = EMB.WallSectionIndex
                            ' The right surface starts at the wall X plus the width of the section
                            ' chosen by EMB.WallSectionIndex, which may differ from the template
                            ' wall 0 width used for WallPos.
                            ProjectInfo.Walls(0).Stages(js).RightSurface(0).X = Math.Round(ProjectInfo.Walls(0).MyWall.X + Template.Walls(EMB.WallSectionIndex).GetSectionWidth, 3)
                        Else
                            ProjectInfo.Walls(0).MyWall.L = BinaryResources.GetDouble(9)
                            ProjectInfo.Walls(0).Stages(js).fa = False
                        End If
                        If UseDraw Then
                            'Create a temporary list from surface
                            'Points for every slope:
                            ' 0. angular point at left side of the section
                            '1. starting point of glacis or remslope (top of glacis or remslope)
                            '2. ending point of glacis or remslope
                            '3. crest ending point
                            Dim TempNewEmbSurface As New List(Of GraphDrawing2.DataPoint)

                            ' The embankment's base points for stage js are found from the
                            ' template, EMB, TOP_EL and the crest offset.
                            ProjectInfo.FindEmbankmentBasePoints(js, TempNewEmbSurface, Template, EMB, TOP_EL, TOP_WIDTH_from_CREST)
                            ' Only an exact pair of base points is handled. Any other count skips
                            ' all embankment, water, stone column and geotextile work for this
                            ' stage.
                            If TempNewEmbSurface.Count = 2 Then

                                ' The two inserts give four points: left crest, first base point,
                                ' right crest, second base point. With a TOP_WIDTH of 8, the crest
                                ' points sit at x = -4 and x = 4 at TOP_EL. Later code relies on
                                ' this order, treating 0–1 as the left slope and 2–3 as the right
                                ' slope.
                                TempNewEmbSurface.Insert(0, New GraphDrawing2.DataPoint With {.X = (TOP_WIDTH_from_CREST - EMB.TOP_WIDTH / 2), .Y = TOP_EL})
                                TempNewEmbSurface.Insert(2, New GraphDrawing2.DataPoint With {.X = (TOP_WIDTH_from_CREST + EMB.TOP_WIDTH / 2), .Y = TOP_EL})

                                ' The four-point outline is written into stage js's surfaces.
                                ProjectInfo.SetStageSurfacePointsForEmbankment(TempNewEmbSurface, js, Template)
                                ProjectInfo.Walls(0).Stages(js).g = True
                                ProjectInfo.Supports(0).Type = 3
                                ProjectInfo.Walls(0).Stages(js).fa = True

                                If F_GEN_NEW_LINE = False Then

                                    ' The wall top is set three times in order, and the last
                                    ' applicable value wins: TOP_EL, then WallTopEL for a
                                    ' stick-up, then EMB.TOP_EL when SPECIFY_TOP_EL is set.
                                    ProjectInfo.Walls(0).MyWall.Top = TOP_EL

                                    If EMB.UseWall = True Then
                                        If EMB.UseStickUpElevation = True Then
                                            ProjectInfo.Walls(0).MyWall.Top = EMB.WallTopEL
                                        End If

                                        WallBottom = Math.Round(GL - EMB.WallEmbedBelowBase, 1)

                                        If EMB.SPECIFY_TOP_EL Then
                                            ProjectInfo.Walls(0).MyWall.Top = EMB.TOP_EL
                                        End If
                                        ProjectInfo.Walls(0).MyWall.L = Math.Round(ProjectInfo.Walls(0).MyWall.Top - WallBottom)
                                    End If

                                    Dim NewEmbSurface As New SurfaceLineModule.SurfaceLine

                                    ' Each outline point goes through Path_Insert_Xintersect on
                                    ' the copied ground arrays before any heights are replaced.
                                    For i = 0 To TempNewEmbSurface.Count - 1
                                        GeometryHelpers.Path_Insert_Xintersect(Original_X, Original_Y, TempNewEmbSurface(i).X, TempNewEmbSurface(i).Y)
                                    Next
                                    ' Wherever Find_VALatX finds a height on the outline at a
                                    ' ground X, that height replaces the ground height. Other
                                    ' points keep the ground level, so the result is the ground
                                    ' with the embankment on top.
                                    For i = 0 To Original_X.GetUpperBound(0)
                                        If GeometryHelpers.Find_VALatX(TempNewEmbSurface, Original_X(i), NewY, 0) Then
                                            Original_Y(i) = NewY
                                        End If
                                    Next

                                    ' The new line gets one point per entry in the merged arrays.
                                    ReDim NewEmbSurface.Points(Original_X.GetUpperBound(0))
                                    For i = 0 To Original_X.GetUpperBound(0)
                                        NewEmbSurface.Points(i).X = Original_X(i)
                                        NewEmbSurface.Points(i).Y = Original_Y(i)
                                    Next


                                    ' The line takes its name and index from the soil at
                                    ' EMB.SOIL_INDEX. Inserting it at position 0 shifts every
                                    ' existing surface line up by one.
                                    NewEmbSurface.MyName = Template.Sleeves(EMB.SOIL_INDEX).Name
                                    NewEmbSurface.Index = EMB.SOIL_INDEX
                                    NewEmbSurface.OCR = BinaryResources.GetDouble(9)
                                    ProjectInfo.SurfaceLines.Insert(0, NewEmbSurface)
                                End If

                                If EMB.UseWall Then
                                    ProjectInfo.Walls(0).Stages(js).fa = True
                                Else
                                    ProjectInfo.Walls(0).Stages(js).fa = False
                                End If

                                ' This is set after the first drawn stage, so later stages reuse
                                ' the inserted line instead of building another.
                                F_GEN_NEW_LINE = True

                                ' With calculated values, Z takes BC_ActiveEarthPressure and
                                ' PrimaryValue takes PC_Passive. The branches below then adjust
                                ' them to the outline.
                                If UseCalculatedBC Then
                                    ProjectInfo.Walls(0).Stages(js).WaterData.UseWaterLine = False
                                    ProjectInfo.Walls(0).Stages(js).WaterData.Z = BC_ActiveEarthPressure
                                    ProjectInfo.Walls(0).Stages(js).WaterData.PrimaryValue = PC_Passive
                                    If (EMB.UseWall = True) Then
                                        ProjectInfo.Walls(0).Stages(js).WaterData.Type = 2
                                        ProjectInfo.Walls(0).Stages(js).WaterData.Mode = 3
                                        ' With a wall, only the value on the higher side is raised
                                        ' to the outline. For example, with BC 5, PC 3 and point 3
                                        ' at 4, PrimaryValue becomes Max(3, 4) = 4.
                                        If (BC_ActiveEarthPressure > PC_Passive) Then
                                            ProjectInfo.Walls(0).Stages(js).WaterData.PrimaryValue = Math.Max(ProjectInfo.Walls(0).Stages(js).WaterData.PrimaryValue, TempNewEmbSurface(3).Y)
                                        Else
                                            ProjectInfo.Walls(0).Stages(js).WaterData.Z = Math.Max(ProjectInfo.Walls(0).Stages(js).WaterData.Z, TempNewEmbSurface(0).Y)
                                        End If
                                    Else
                                        If (BC_ActiveEarthPressure > PC_Passive) = True Then
                                            ' Without a wall, a custom water line is built only
                                            ' when BC_ActiveEarthPressure lies between the heights
                                            ' of outline points 0 and 1.
                                            If (BC_ActiveEarthPressure <= TempNewEmbSurface(0).Y) = True And (BC_ActiveEarthPressure >= TempNewEmbSurface(1).Y) = True Then
                                                Dim PS As New SurfaceLineModule.SurfaceLine
                                                ' The resource-sized array is filled at indexes 0 to
                                                ' 3. Those four points run from the stage's left
                                                ' limit to its right limit.
                                                ReDim PS.Points(BinaryResources.GetInt(15) - 1)
                                                PS.Points(0).X = ProjectInfo.Walls(0).Stages(js).LeftSurface(0).X : PS.Points(0).Y = BC_ActiveEarthPressure
                                                ' The second point is where the left slope, between
                                                ' outline points 0 and 1, reaches the BC height.
                                                PS.Points(1).X = GeometryHelpers.Find_xVALinBetweenY(BC_ActiveEarthPressure, TempNewEmbSurface(0), TempNewEmbSurface(1)) : PS.Points(1).Y = BC_ActiveEarthPressure
                                                If (PC_Passive <= TempNewEmbSurface(2).Y) = True And (BC_ActiveEarthPressure >= TempNewEmbSurface(3).Y) = True Then
                                                    PS.Points(2).X = GeometryHelpers.Find_xVALinBetweenY(PC_Passive, TempNewEmbSurface(2), TempNewEmbSurface(3)) : PS.Points(2).Y = PC_Passive
                                                    PS.Points(3).X = ProjectInfo.Walls(0).Stages(js).GetRightXLimit() : PS.Points(3).Y = PC_Passive
                                                Else

                                                    ' If the slope test fails, the right side is held at
                                                    ' the right crest X and at the higher of PC_Passive
                                                    ' and that point's height.
                                                    PS.Points(2).X = TempNewEmbSurface(3).X : PS.Points(2).Y = Math.Max(PC_Passive, TempNewEmbSurface(3).Y)
                                                    PS.Points(3).X = ProjectInfo.Walls(0).Stages(js).GetRightXLimit() : PS.Points(3).Y = Math.Max(PC_Passive, TempNewEmbSurface(3).Y)
                                                End If
                                                PS.MyName = ""
                                                ' The built line is handed to the stage's custom
                                                ' water surface, and the water line is switched on
                                                ' for this stage.
                                                PS.Copy(ProjectInfo.Walls(0).Stages(js).WaterData.CustomSurface)
                                                ProjectInfo.Walls(0).Stages(js).WaterData.UseWaterLine = True
                                                ProjectInfo.Walls(0).Stages(js).WaterData.Type = 2
                                            End If
                                        Else
                                            ' When PC_Passive is at least BC_ActiveEarthPressure,
                                            ' the line is built only if this combined test on
                                            ' outline points 2 and 3 passes.
                                            If (PC_Passive <= TempNewEmbSurface(2).Y) = True And (BC_ActiveEarthPressure >= TempNewEmbSurface(3).Y) = True Then
                                                Dim PS2 As New SurfaceLineModule.SurfaceLine
                                                ReDim PS2.Points(BinaryResources.GetInt(15) - 1)
                                                PS2.Points(0).X = ProjectInfo.Walls(0).Stages(js).LeftSurface(0).X
                                                If (BC_ActiveEarthPressure <= TempNewEmbSurface(0).Y) = True And (BC_ActiveEarthPressure >= TempNewEmbSurface(1).Y) = True Then
                                                    PS2.Points(0).Y = BC_ActiveEarthPressure
                                                    PS2.Points(1).Y = BC_ActiveEarthPressure
                                                    PS2.Points(1).X = GeometryHelpers.Find_xVALinBetweenY(BC_ActiveEarthPressure, TempNewEmbSurface(0), TempNewEmbSurface(1))
                                                Else

                                                    ' If BC_ActiveEarthPressure is outside the left
                                                    ' slope's height range, the left side stays flat at
                                                    ' the higher of BC and the left crest height, ending
                                                    ' at outline point 1's X.
                                                    PS2.Points(0).Y = Math.Max(BC_ActiveEarthPressure, TempNewEmbSurface(0).Y)
                                                    PS2.Points(1).X = TempNewEmbSurface(1).X
                                                    PS2.Points(1).Y = Math.Max(BC_ActiveEarthPressure, TempNewEmbSurface(0).Y)

                                                End If
                                                PS2.Points(2).X = GeometryHelpers.Find_xVALinBetweenY(PC_Passive, TempNewEmbSurface(2), TempNewEmbSurface(3)) : PS2.Points(2).Y = PC_Passive
                                                PS2.Points(3).X = ProjectInfo.Walls(0).Stages(js).GetRightXLimit() : PS2.Points(3).Y = PC_Passive
                                                PS2.MyName = ""
                                                PS2.Copy(ProjectInfo.Walls(0).Stages(js).WaterData.CustomSurface)
                                                ProjectInfo.Walls(0).Stages(js).WaterData.UseWaterLine = True
                                                ProjectInfo.Walls(0).Stages(js).WaterData.Type = 2
                                            End If
                                        End If

                                    End If
                                End If

                                If EMB.UseStoneColumns Then

                                    ' Stone columns are added only for stage 1. Two groups go in:
                                    ' one midway between the wall X and stage 0's right surface
                                    ' start (0.3 for a wall at 0 and a surface at 0.6), and one a
                                    ' spacing further right. The expression 0 = 1 passes False.
                                    If (js = 1) Then
                                        Dim STC_LEFT_BOX_Xnodrive = ProjectInfo.MyWall(0).X + (ProjectInfo.Walls(0).Stages(0).RightSurface(0).X - ProjectInfo.MyWall(0).X) / 2
                                        CalculationModule.DefaultHandler.AddNewStoneColumnGroup(ProjectInfo, STC_LEFT_BOX_Xnodrive, EMB.StoneColumnData.CenterY, EMB.StoneColumnData.CenterY - EMB.StoneColumnData.Length, js, 0 = 1, EMB.STONEC_SPACING, TempNewEmbSurface(0).X, EMB.StoneColumnData)
                                        CalculationModule.DefaultHandler.AddNewStoneColumnGroup(ProjectInfo, STC_LEFT_BOX_Xnodrive + EMB.STONEC_SPACING, EMB.StoneColumnData.CenterY, EMB.StoneColumnData.CenterY - EMB.StoneColumnData.Length, js, 0 = 1, EMB.STONEC_SPACING, TempNewEmbSurface(TempNewEmbSurface.Count - 1).X, EMB.StoneColumnData)
                                    End If

                                End If

                                'Geotextile
                                If EMB.UseGeotextiles Then
                                    Dim NewSRGroup As New List(Of AnchorModule.SoilReinforcement)
                                    ' The reinforcement group is generated from the bottom, from
                                    ' outline point 3 up to point 2, which is the right slope.
                                    EMB.BreakWaterSettings.GenerateSoilReinforcementGroupFromBottom(ProjectInfo, NewSRGroup, js, TempNewEmbSurface.Item(3).X, TempNewEmbSurface.Item(3).Y, TempNewEmbSurface.Item(2).X, TempNewEmbSurface.Item(2).Y, BinaryResources.GetDouble(9), EMB.BreakWaterOffset, EMB.BreakWaterSettings.Type, BinaryResources.GetDouble(3), EMB.BreakWaterSettings.Index)
                                    For Each aPt In NewSRGroup
                                        ' For each layer, Lfix is measured from the left slope at
                                        ' the layer's head height, held at or right of the left
                                        ' crest X. For example, HeadX 12, a slope X of -8 and a
                                        ' crest X of -4 give -4, and with Lfree 2, Lfix = 12 -
                                        ' (-4) - 2 = 14.
                                        Dim CalcVal As Double = GeometryHelpers.Find_xVALinBetweenY(aPt.HeadZ, TempNewEmbSurface(0), TempNewEmbSurface(1))
                                        CalcVal = Math.Max(CalcVal, TempNewEmbSurface.Item(0).X)
                                        aPt.Lfix = aPt.HeadX - CalcVal - aPt.Lfree
                                        aPt.SetEndPoint()
                                        aPt.IsContinuous = True
                                    Next

                                    ' The finished group is added to ControlPoints in the 3D
                                    ' project's unit system. That list's count then decides the
                                    ' stage and radius set-up below.
                                    EMB.BreakWaterSettings.AddSoilReiforcementGroup(ProjectInfo.ControlPoints, NewSRGroup, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                                End If

                            End If
                        End If


                    End If
                Next js

            End If

            ' Control points exist only if geotextiles added them. Without them, no log-spiral
            ' radius settings are made.
            If ProjectInfo.ControlPoints.Count > 0 Then

                ProjectInfo.Supports(0).UseAvailableNailShearMethod = True
                ProjectInfo.Supports(0).RadiusCount = BinaryResources.GetInt(26)
                If EMB.UseLoading Then

                    ' myIndex is the stage just before the last. Each control point after the
                    ' first adds one stage.
                    Dim myIndex As Integer = ProjectInfo.GetNumberOfStages - 1
                    For j = 1 To ProjectInfo.ControlPoints.Count - 1
                        ProjectInfo.AddStage(Template, "")
                        StageOperations.StageSetting.AddOnlyIfDoesNotExistForStage(ProjectInfo.Anchorages, j, ProjectInfo.Supports(0))
                    Next
                    Dim Index As Integer = 0
                    Dim ntc As Integer = ProjectInfo.GetNumberOfStages

                    ' For example, with three control points and myIndex 0, two stages are added.
                    ' If ntc is then 3, stages 1 and 2 take points 1 and 2.
                    ProjectInfo.ControlPoints(0).SetActiveFrom(0, myIndex, False, False)
                    For i = myIndex + 1 To ntc - 1
                        Index += 1
                        ProjectInfo.ControlPoints(Index).SetEndPoint()

                        ' Each new stage is lifted to its control point's head height. The last
                        ' two left surface points and the first two right surface points move to
                        ' HeadZ, with their inner Xs taken from the point's end and first X.
                        Dim a1 As Integer = ProjectInfo.Walls(0).Stages(i).LeftSurface.GetUpperBound(0)
                        ProjectInfo.Walls(0).Stages(i).LeftSurface(a1).Y = ProjectInfo.ControlPoints(Index).HeadZ
                        ProjectInfo.Walls(0).Stages(i).LeftSurface(a1 - 1).Y = ProjectInfo.ControlPoints(Index).HeadZ
                        ProjectInfo.Walls(0).Stages(i).LeftSurface(a1 - 1).X = ProjectInfo.ControlPoints(Index).EndPointX
                        ProjectInfo.Walls(0).Stages(i).RightSurface(0).Y = ProjectInfo.ControlPoints(Index).HeadZ
                        ProjectInfo.Walls(0).Stages(i).RightSurface(1).Y = ProjectInfo.ControlPoints(Index).HeadZ
                        ProjectInfo.Walls(0).Stages(i).RightSurface(1).X = ProjectInfo.ControlPoints(Index).FirstPointX

                        ProjectInfo.ControlPoints(Index).SetActiveFrom(myIndex, i, False, False)

                    Next i
                    ' The last control point is then made active from stage 0 to the final stage.
                    myIndex = ProjectInfo.ControlPoints.Count - 1
                    ProjectInfo.ControlPoints(myIndex).SetActiveFrom(0, ntc - 1, False, False)

                    'Define 1 Logspiral Rotation at back of final stage
                    Dim Nstages = ProjectInfo.GetNumberOfStages
                    ' The radius line starts at the final stage's third right surface point and
                    ' runs straight down to the section bottom. A start X of 8 gives LeftX 4 and
                    ' RightX 12.
                    ProjectInfo.Supports(0).RPstart.X = ProjectInfo.Walls(0).Stages(Nstages).RightSurface(2).X
                    ProjectInfo.Supports(0).RPstart.Y = ProjectInfo.Walls(0).Stages(Nstages).RightSurface(2).Y
                    ProjectInfo.Supports(0).RPfinish.X = ProjectInfo.Supports(0).RPstart.X
                    ProjectInfo.Supports(0).RPfinish.Y = ProjectInfo.ProjectInfo.Bottom
                    ProjectInfo.Supports(0).LeftX = 0 + ProjectInfo.Supports(0).RPstart.X / 2
                    ProjectInfo.Supports(0).RightX = ProjectInfo.Supports(0).LeftX + ProjectInfo.Supports(0).RPstart.X
                    ProjectInfo.Supports(0).UseRadiiPoints = True

                Else

                    ' Without loading, the same radius line is set from the final stage without
                    ' adding stages.
                    Dim Nstages = ProjectInfo.GetNumberOfStages

                    ProjectInfo.Supports(0).RPstart.X = ProjectInfo.Walls(0).Stages(Nstages).RightSurface(2).X
                    ProjectInfo.Supports(0).RPstart.Y = ProjectInfo.Walls(0).Stages(Nstages).RightSurface(2).Y
                    ProjectInfo.Supports(0).RPfinish.X = ProjectInfo.Supports(0).RPstart.X
                    ProjectInfo.Supports(0).RPfinish.Y = ProjectInfo.ProjectInfo.Bottom
                    ProjectInfo.Supports(0).LeftX = 0 + ProjectInfo.Supports(0).RPstart.X / 2
                    ProjectInfo.Supports(0).RightX = ProjectInfo.Supports(0).LeftX + ProjectInfo.Supports(0).RPstart.X
                    ProjectInfo.Supports(0).UseRadiiPoints = True

                End If

            End If

            If (EMB.UseWall = False) Then
                ' A surcharge is added only to a section without a wall, and only for a
                ' SurchargeType above 0. The loaded stage is added first, so the load applies
                ' after every earlier stage.
                If (EMB.SurchargeType > 0) Then
                    'add surcharge from soil
                    ProjectInfo.AddStage(Template, "")
                    Dim S_Index As Integer = ProjectInfo.GetNumberOfStages
                    Dim delaxd As Double = BinaryResources.GetDouble(9)
                    ' The inset from each crest edge depends on the unit system. A value above 1
                    ' selects the second resource.
                    If (ProjectInfo.ProjectInfo.UnitSystem > 1) Then delaxd = BinaryResources.GetDouble(17)
                    ' The load spans the crest, from the second-to-last left surface point to the
                    ' second right surface point. Each end is moved inward by delaxd.
                    Dim Last_Surface_Sur1 = ProjectInfo.Walls(0).Stages(S_Index).LeftSurface(ProjectInfo.Walls(0).Stages(S_Index).LeftSurface.GetUpperBound(0) - 1)
                    Last_Surface_Sur1.X += delaxd
                    Dim Last_Surface_Sur2 = ProjectInfo.Walls(0).Stages(S_Index).RightSurface(1)
                    Last_Surface_Sur2.X += -delaxd
                    Select Case EMB.SurchargeType
                        Case 1 'uniform surcharge
                            CalculationModule.DefaultHandler.AddNewSurfaceSurcharge(ProjectInfo.Surcharges, Last_Surface_Sur1.X, Last_Surface_Sur1.Y, Last_Surface_Sur2.X, Last_Surface_Sur2.Y, EMB.qSur, 0, ProjectInfo, S_Index)
                        Case 2 'trafic load
                            ' The train load width is the inset crest span. For example, crest
                            ' edges at -4 and 4 with a delaxd of 0.5 give 7.
                            CalculationModule.DefaultHandler.AddNewTrainLoad(ProjectInfo, S_Index, 0, Template, Last_Surface_Sur2.X - Last_Surface_Sur1.X, EMB.NoTracks)
                    End Select
                End If
            End If
            ' The project top and the geometry top are raised by the same amount, so the two
            ' bounds stay in step.
            ProjectInfo.ProjectInfo.Top += BinaryResources.GetDouble(85)
            ProjectInfo.Geometry.Top += BinaryResources.GetDouble(85)
            Return ProjectInfo
        End Function
        ''' <summary>
        ''' Sums Stage_Duration for wall 0's stages from 1 up to stageIndex, capped at
        ''' GetNumberOfStages. Stage 0 is never counted, and a stageIndex of 0 or below returns 0.
        ''' </summary>
        Public Function TotalStageDuration(ByRef stageIndex As Integer) As Double
            Dim d As Integer
            For ii = 1 To Math.Min(GetNumberOfStages(), stageIndex)
                d += Walls(0).Stages(ii).Stage_Duration
            Next
            Return d
        End Function
        ''' <summary>
        ''' Sums both ends inclusive after capping each at GetNumberOfStages, so stage 0 counts when
        ''' stageIndex1 is 0. If the capped start exceeds the capped end, the loop does not run and
        ''' 0 is returned.
        ''' </summary>
        Public Function TotalStageDuration(ByRef stageIndex1 As Integer, ByRef stageIndex2 As Integer) As Double
            Dim si1 = Math.Min(GetNumberOfStages(), stageIndex1)
            Dim d As Integer
            For ii = si1 To Math.Min(GetNumberOfStages(), stageIndex2)
                d += Walls(0).Stages(ii).Stage_Duration
            Next
            Return d
        End Function
        ''' <summary>
        ''' The left margin is moved left by the horizontal run of the full depth at the given
        ''' angle. For example, Left 0, a top at 10, a bottom at -10 and 45 degrees give a
        ''' LeftMargin of -20. The overload below then does the work.
        ''' </summary>
        Public Sub GenerateInclinedSoilZones(ByRef ZoneThickness As Double, ByRef InclinationAngle As Double, ByRef delaxd As Double, ByRef ZoneDensity As Integer, ByRef Template As CountryLookup.ProjectModel)

            ' The top height is taken from the first left surface point of stage 0.
            Dim zTopRight As Double = Walls(0).Stages(0).LeftSurface(0).Y
            Dim zBottomRight As Double = ProjectInfo.Bottom
            Dim ANGr As Double = GeometryHelpers.ToRadians(InclinationAngle)
            Dim LeftMargin As Double = ProjectInfo.Left - (zTopRight - zBottomRight) / Math.Abs(Math.Tan(ANGr))
            GenerateInclinedSoilZones(ZoneThickness, InclinationAngle, delaxd, ZoneDensity, Template, LeftMargin)

        End Sub
        ''' <summary>
        ''' Steps along X from LeftMargin to Right - delaxd, adding one inclined four-point soil
        ''' zone per step. All zones are active from stage 0 to the last stage.
        ''' </summary>
        Public Sub GenerateInclinedSoilZones(ByRef ZoneThickness As Double, ByRef InclinationAngle As Double, ByRef delaxd As Double, ByRef ZoneDensity As Integer, ByRef Template As CountryLookup.ProjectModel, ByRef LeftMargin As Double)

            Dim ANGr As Double = GeometryHelpers.ToRadians(InclinationAngle)
            Dim zBottomRight As Double = ProjectInfo.Bottom
            ' dbright is the zone's width along the bottom and dbleft is the step along X. With 45
            ' degrees, a thickness of 2 and a delaxd of 1, they are 2 and about 1.414.
            Dim dbright As Double = ZoneThickness / Math.Tan(ANGr)
            Dim dbleft As Double = delaxd / Math.Cos(ANGr)

            ' The resource-sized arrays are filled at indexes 0 to 3 for each zone.
            Dim zLeft(BinaryResources.GetInt(15) - 1) As Double
            Dim xLeft(BinaryResources.GetInt(15) - 1) As Double

            Dim Slope As Double = -Math.Tan(ANGr)


            Dim sgX() As Double
            Dim sgY() As Double

            Dim STRT As Double
            Dim FINI As Double
            ' The ground profile is read once before the loop, and each zone's upper right corner
            ' is found on it.
            SetGroundSurfaceArray(0, sgX, sgY, False)
            Dim lastStageIndex As Integer = GetNumberOfStages()

            Dim adx As Double
            For adx = LeftMargin To ProjectInfo.Right - delaxd Step dbleft
                xLeft(0) = adx
                ' Point 0 sits on the ground at adx. Point 1 is where the inclined line from it
                ' reaches the bottom. Point 2 lies dbright further right, and point 3 is where a
                ' line with slope -tan rising from point 2 meets the ground.
                zLeft(0) = SurfaceCalculations.Y_SurfaceGeneral(0, adx, Me, Template)
                zLeft(1) = zBottomRight
                xLeft(1) = adx + (zLeft(0) - zBottomRight) / Math.Tan(ANGr)
                zLeft(2) = zBottomRight
                xLeft(2) = xLeft(1) + dbright
                StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(xLeft(2), zLeft(2), Slope, xLeft(3), zLeft(3), sgX, sgY, True, STRT, FINI)
                Dim NewSoilZone As New SoilModel.SoilZone
                NewSoilZone.SetFromLine(xLeft, zLeft, 0, lastStageIndex, ZoneDensity)
                ' A new SoilZone is built for every step, so the zones overlap or leave gaps
                ' depending on delaxd and the thickness.
                Me.SoilZones.Add(NewSoilZone)

            Next

        End Sub

        ''' <summary>
        ''' The section's soil layer lines from its boring (or from the boring given), level, holding each
        ''' layer's soil in every stage (SurfaceLine.GenerateFromDSAndBorings).
        ''' </summary>
        Public Sub GenerateSurfaceLines(ByVal stage As Integer, ByRef project As CountryLookup.ProjectModel, Optional ByVal boring As BoringHelpers.Boring = Nothing)
            ' The boring argument is reassigned only locally, so the caller's value is never
            ' replaced.
            If boring Is Nothing Then boring = project.Borings(Me.BoringIndex)
            Dim generator As New SurfaceLineModule.SurfaceLine
            ' GenerateFromDSAndBorings does the work, given this section, the stage and the
            ' project's soils (Sleeves). The generator object is local to this call.
            generator.GenerateFromDSAndBorings(boring, Me, stage, 0, True, project.Sleeves)
        End Sub
    End Class
End Module
