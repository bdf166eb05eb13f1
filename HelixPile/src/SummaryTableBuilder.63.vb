Partial Module SummaryTableBuilder
    Partial Public Class DesignSection
        Public UserDrivingSide As Boolean
        Public ProblemType As Integer
        Public FootingIndex As Integer
        Public FootingCount As Integer

        ''' <summary>
        ''' Builds a new two-dimensional design section from the 3D model along the plan line
        ''' StartingPoint–EndingPoint. The section is placed at the item-line intersection nearest
        ''' the line's midpoint, reduced to a single wall and freshly built stages, and given ground
        ''' from topography (and a boring where one can be made). For each active stage, an
        ''' embankment template matched by tag adds a trapezoid profile, soil line, wall sizing,
        ''' optional custom lines, stone columns and reinforcement.
        ''' </summary>
        Public Shared Function GenerateFrom3DPlanAndSectionWithEmbankmentIntersection(ByRef _3DModel As CountryLookup.ProjectModel, ByRef StartingPoint As NodeTools.Node, ByRef EndingPoint As NodeTools.Node,
                                                                                      Optional ByVal UseDefaultStricupEl As Boolean = True,
                                                                                      Optional ByVal UseDefaultEble As Boolean = False,
                               Optional ByVal Zmax As Double = 0, Optional ByVal Amin As Double = 0, Optional ByVal UseDredging As Boolean = False) As DesignSection

            Dim MidPoint As New NodeTools.Node(False) With {.X = 0.5 * (StartingPoint.X + EndingPoint.X),
                                                            .Y = 0.5 * (StartingPoint.Y + EndingPoint.Y),
                                                            .Z = 0.5 * (StartingPoint.Z + EndingPoint.Z)}

            ' Intersections from every item-line group are pooled; the loop index i is passed so
            ' each item records which group it came from.
            Dim IntersectionList As New List(Of ItemLineModel.IntersectionItem)
            For i As Integer = 0 To _3DModel.ItemLineGroups.Count - 1
                Dim TempListItemLineIntersections As New List(Of ItemLineModel.IntersectionItem)
                TempListItemLineIntersections = _3DModel.ItemLineGroups(i).ListOfIntersectionPointsWithLineWithItmlList(StartingPoint, EndingPoint, i)
                If TempListItemLineIntersections.Count > 0 Then
                    IntersectionList.AddRange(TempListItemLineIntersections)
                End If
            Next
            Dim ListOfNodesNofifference As New List(Of NodeTools.Node)
            Dim FirstIntersectionPoint As New NodeTools.Node(False) With {.Name = "First Intersection Node Point"}
            ' At least one intersection with one point and one node is required, because the first
            ' node seeds the nearest-node search.
            GeometryHelpers.Copy_Node3D(IntersectionList(0).Points(0).Nodes(0), FirstIntersectionPoint)
            ' Plan distance only, so Z plays no part. With start (0,0) and end (20,0), the
            ' midpoint is (10,0); nodes at x = 4 and x = 12 give 6 and 2, so the node at x = 12
            ' wins.
            Dim DistanceFromFirst As Double = GeometryHelpers.Node_DistancePlan(MidPoint, FirstIntersectionPoint)
            ListOfNodesNofifference.Add(New NodeTools.Node(False) With {.X = FirstIntersectionPoint.X, .Y = FirstIntersectionPoint.Y, .Z = FirstIntersectionPoint.Z, .Name = "Intersection Node Point"})
            For Each ITL As ItemLineModel.IntersectionItem In IntersectionList
                For Each LINSEG As ItemLineModel.IntersectionPoint In ITL.Points
                    For Each ND As NodeTools.Node In LINSEG.Nodes
                        Dim DistanceFromFORTMP As Double = GeometryHelpers.Node_DistancePlan(MidPoint, ND)
                        If DistanceFromFORTMP < DistanceFromFirst Then
                            DistanceFromFirst = DistanceFromFORTMP
                            ' The list only ever holds one entry; its node is overwritten in place
                            ' with the closer node's coordinates.
                            GeometryHelpers.Copy_Node3D(ND, ListOfNodesNofifference(0))
                        End If
                    Next
                Next
            Next

            Dim angleX As Double = GeometryHelpers.FindAnglefromX(StartingPoint, EndingPoint)

            Dim DistancefromStarting As Double = GeometryHelpers.Node_DistancePlan(ListOfNodesNofifference(0), StartingPoint)
            Dim DistanceFromEnding As Double = GeometryHelpers.Node_DistancePlan(ListOfNodesNofifference(0), EndingPoint)


            Dim saveasu As New DesignSection
            ' The new section starts as a copy of the model's first design section; the flags
            ' choose which parts are copied.
            _3DModel.DesignSections(0).Copy_DesignSection(saveasu, True, True, True,
                                                                         True, False, False, True, False, False, False, False, False, False, _3DModel)

            DistancefromStarting = GeometryHelpers.Node_DistancePlan(ListOfNodesNofifference(0), StartingPoint)
            DistanceFromEnding = GeometryHelpers.Node_DistancePlan(ListOfNodesNofifference(0), EndingPoint)


            saveasu.AngleFromY = GeometryHelpers.DEG(angleX)
            If saveasu.GetNumberOfWalls > 0 Then
                ' Counting down from the last index to 1 removes every wall but index 0 without
                ' shifting indices still to be removed.
                For i As Integer = saveasu.GetNumberOfWalls To 1 Step -1

                    saveasu.Walls.RemoveAt(i)
                Next
                saveasu.UseRightWall = False
            End If
            ' Supports, beams, anchors and loads from the copied section are dropped so that only
            ' what this routine adds remains.
            saveasu.Supports2.Clear()
            saveasu.Beams.Clear()
            saveasu.Anchors.Clear()
            saveasu.LineLoads.Clear()
            saveasu.Surcharges.Clear()
            saveasu.MomentLoads.Clear()
            saveasu.Walls(0).MyWall.X = ListOfNodesNofifference(0).X
            saveasu.Walls(0).MyWall.Y = ListOfNodesNofifference(0).Y
            saveasu.AngleFromY = GeometryHelpers.DEG(angleX)
            ' The section's horizontal axis is anchored at the chosen node's X. For node X = 100
            ' with plan distances 12 to start and 8 to end, Left is 88 and Right is 108.
            saveasu.ProjectInfo.Left = ListOfNodesNofifference(0).X - DistancefromStarting
            saveasu.ProjectInfo.Right = ListOfNodesNofifference(0).X + DistanceFromEnding
            saveasu.ProjectInfo.Left = Math.Round(saveasu.ProjectInfo.Left, 3)
            saveasu.ProjectInfo.Right = Math.Round(saveasu.ProjectInfo.Right, 3)
            Dim ListX As New List(Of Double)


            ListX.Add(saveasu.ProjectInfo.Left)

            ' With one pass, i = 0, the distance from the node to itself is 0, so tempx is the
            ' node X. The next entry adds the width of the model's first wall section. For the
            ' example above with width 0.6, ListX becomes 88, 100, 100.6, 108.
            For i As Integer = 0 To 0
                Dim templeftx As Double = ListOfNodesNofifference(0).X

                Dim tempx As Double
                tempx = templeftx + GeometryHelpers.Node_DistancePlan(ListOfNodesNofifference(i), ListOfNodesNofifference(0))
                ListX.Add(tempx)
                Dim tempx1 As Double = tempx + _3DModel.Walls(0).GetSectionWidth
                ListX.Add(tempx1)
            Next
            ListX.Add(saveasu.ProjectInfo.Right)
            For i As Integer = 0 To ListX.Count - 1

                ListX(i) = Math.Round(ListX(i), 3)

            Next
            Dim CountStagesinStart As Integer = saveasu.GetNumberOfStages
            If CountStagesinStart > 0 Then
                ' Stages are removed down to index 1, leaving stage 0 as the only stage before the
                ' loop below.
                For i = CountStagesinStart To 1 Step -1
                    saveasu.Walls(0).Stages.RemoveAt(i)

                Next
            End If
            Dim index As Integer = 0

            For i As Integer = 0 To 0


                ' The wall sits at ListX(1), the node X. The length 0.5 is a starting value that
                ' the template sizing below can replace.
                saveasu.Walls(i).MyWall.X = ListX(index + 1)

                saveasu.Walls(i).MyWall.MyWallIndex = 0
                saveasu.Walls(i).MyWall.Y = ListOfNodesNofifference(i).Y
                saveasu.Walls(i).MyWall.L = 0.5
                ' Only stage 0 exists here. Its left ground runs ListX(0)–ListX(1) and its right
                ' ground ListX(2)–ListX(3), so the gap between the two lines equals the wall
                ' section width.
                For j As Integer = 0 To saveasu.GetNumberOfStages

                    ReDim Preserve saveasu.Walls(i).Stages(j).LeftSurface(1)
                    ReDim Preserve saveasu.Walls(i).Stages(j).RightSurface(1)

                    saveasu.Walls(i).Stages(j).LeftSurface(0).X = ListX(index)
                    saveasu.Walls(i).Stages(j).LeftSurface(1).X = ListX(index + 1)

                    saveasu.Walls(i).Stages(j).RightSurface(0).X = ListX(index + 2)
                    saveasu.Walls(i).Stages(j).RightSurface(1).X = ListX(index + 3)
                    saveasu.Walls(i).Stages(j).FirstAnalysisDone = False
                Next
                index += 2
            Next
            saveasu.Name = "" & Math.Round(ListOfNodesNofifference(0).X, 3) & ", " & Math.Round(ListOfNodesNofifference(0).Y, 3) & ", , Start: " & Math.Round(saveasu.AngleFromY, 1) & " deg"
            ' Generate Surface Points DS
            CountryLookup.ProjectModel.GenerateSurfacePointsDSfromTopoLeft(saveasu, _3DModel, -1, False, 0)

            CountryLookup.ProjectModel.GenerateSurfacePointsDSfromTopoRight(saveasu, _3DModel, 0, False, 0)

            ' The ground level of wall 0 at stage 0 becomes the first wall top. It also serves as
            ' the base for the wall-bottom elevation computed from each template.
            Dim GroundLevel As Double = saveasu.GetGroundLevel(0, 0)
            saveasu.Walls(0).MyWall.Top = GroundLevel

            Dim NumberOfStages As Integer = _3DModel.MaxNumberOfStages()

            If UseDredging Then NumberOfStages = 1
            If NumberOfStages > 0 Then

                ' Stages are added after stage 0, so stage indices then run from 0 to
                ' NumberOfStages. Dredging limits this to stage 0 plus one stage.
                For i As Integer = 1 To NumberOfStages


                    saveasu.AddStage(_3DModel, "")

                Next

            End If

            '''''''''''''''''''''''''  GEO SECTION FILE '''''''''''''''''''''''


            saveasu.UseCustomLineMode = True

            Dim GSection As BoringHelpers.Boring = Nothing

            Dim SurfBorComLine As SectionGeometry2.CrossSectionLine = Nothing
            If Not _3DModel.Pipes Is Nothing Then
                Try
                    ' Any exception while building the boring is swallowed and leaves GSection as
                    ' Nothing, so the plain surface-line path below is used.
                    SurfBorComLine = SectionGeometry2.CrossSectionLine.GetFromTag(IntersectionList(0).GeoSectionTag, _3DModel.Pipes)

                    If Not SurfBorComLine Is Nothing Then
                        Dim ItemLineSegz As ItemLineModel.ItemLineSegment = _3DModel.ItemLineGroups(IntersectionList(0).ItemIndex).Items(IntersectionList(0).Points(0).ItemIndex)

                        Dim LocalDistancealongItem As Double = ItemLineSegz.GetPlanLengthAtPointIndex(IntersectionList(0).Points(0).ItemPointIndices(0))

                        ' The boring position is the plan length along the item up to the
                        ' intersecting point, plus the plan distance from the wall to that item
                        ' point's N1.
                        Dim afterExtra2 As Double = LocalDistancealongItem + GeometryHelpers.Node_DistancePlan(New HelixPile.sNodeCl With {.x = saveasu.Walls(0).MyWall.X, .y = saveasu.Walls(0).MyWall.Y}, ItemLineSegz.Items(IntersectionList(0).Points(0).ItemPointIndices(0)).N1)
                        GSection = SurfBorComLine.GenerateBoringAtX(afterExtra2)

                    End If
                Catch ex As Exception

                End Try

            End If

            If GSection Is Nothing Then

                saveasu.GenerateSurfaceLines(0, _3DModel)
            Else

                saveasu.GenerateSurfaceLines(0, _3DModel, GSection)
            End If

            Dim GroundSurfaceArrayX() As Double = Nothing
            Dim GroundSurfaceArrayY() As Double = Nothing
            saveasu.SetGroundSurfaceArray(0, GroundSurfaceArrayX, GroundSurfaceArrayY, False)

            saveasu.SurfaceLines(0).GenerateFromXYvalues(GroundSurfaceArrayX, GroundSurfaceArrayY, False, 0, 0)

            ' When Amin exceeds Zmax, the section is flagged with UserDrivingSide and problem type
            ' 2.
            If Amin > Zmax Then
                saveasu.UserDrivingSide = True
                saveasu.ProblemType = 2
            End If


            saveasu.Supports(0).Type = 3


            Dim OldX() As Double = Nothing
            Dim OldY() As Double = Nothing
            ' Set once the first embankment profile is built, so the wall-top setup and the
            ' soil-line insertion happen only once per section.
            Dim OldEleFound As Boolean = False

            For Each ITemL As ItemLineModel.IntersectionItem In IntersectionList
                For Each iLSplan As ItemLineModel.IntersectionPoint In ITemL.Points

                    If iLSplan.Nodes.Count > 0 Then
                        ' The working copies are refreshed from the untouched ground arrays for
                        ' each intersection point that has nodes.
                        GeometryHelpers.Array_Copy(GroundSurfaceArrayX, OldX)
                        GeometryHelpers.Array_Copy(GroundSurfaceArrayY, OldY)

                        For I As Integer = 0 To iLSplan.Nodes.Count - 1


                            Dim TheZele As Double = iLSplan.Nodes(I).Z
                            ' Converts the node's plan distance from StartingPoint into section X.
                            ' With Left = 88 and a node 12 from the start, the X is 100.
                            Dim TheXdistancefromStarting As Double = saveasu.ProjectInfo.Left + GeometryHelpers.Node_DistancePlan(iLSplan.Nodes(I), StartingPoint)
                            Dim StrLyr As String = _3DModel.ItemLineGroups(ITemL.ItemIndex).Items(iLSplan.ItemIndex).GetSectionTagAtItemPoint(iLSplan.ItemPointIndices(I))

                            Dim RefNode As ItemLineModel.ItemLinePoint = _3DModel.ItemLineGroups(ITemL.ItemIndex).Items(iLSplan.ItemIndex).Items(iLSplan.ItemPointIndices(I))
                            Dim RefItmL As ItemLineModel.ItemLineSegment = _3DModel.ItemLineGroups(ITemL.ItemIndex).Items(iLSplan.ItemIndex)

                            ' The section tag at the intersecting item point selects the
                            ' embankment template; a node without a matching template adds
                            ' nothing.
                            Dim sl As EmbankmentTemplateModule.EmbankmentTemplate = EmbankmentTemplateModule.EmbankmentTemplate.ReturnBasedOnTag(StrLyr, _3DModel.EmbankmentTemplates)
                            If sl Is Nothing Then
                            Else
                                For k As Integer = 0 To NumberOfStages

                                    ' With dredging, stage 0 is skipped, so only the stage added
                                    ' above receives the embankment.
                                    If UseDredging AndAlso k = 0 Then

                                        Continue For
                                    End If

                                    Dim UWalLs As Boolean = sl.UseWall

                                    If UWalLs Then
                                        ' The bottom is rounded to 0.1 and the length to a whole
                                        ' number. Ground 10 with embed 6.24 gives bottom 3.8; top
                                        ' 10 then gives length 6.
                                        Dim WallBotEL As Double = Math.Round(GroundLevel - sl.WallEmbedBelowBase, 1)
                                        If sl.SPECIFY_TOP_EL Then
                                            saveasu.Walls(0).MyWall.Top = sl.TOP_EL

                                        End If

                                        saveasu.Walls(0).MyWall.L = Math.Round(saveasu.Walls(0).MyWall.Top - WallBotEL)
                                        saveasu.Walls(0).MyWall.MyWallIndex = sl.WallSectionIndex
                                        ' Moves the start of the right ground so the gap past the
                                        ' wall matches the width of the template's wall section.
                                        saveasu.Walls(0).Stages(k).RightSurface(0).X = Math.Round(saveasu.Walls(0).MyWall.X + _3DModel.Walls(sl.WallSectionIndex).GetSectionWidth, 3)
                                    End If


                                    ' The item must be active at stage k, or dredging must be on,
                                    ' and it must also pass the general activity test at this
                                    ' point.
                                    If (RefItmL.IsActive(k) Or UseDredging) AndAlso RefItmL.IsActiveGeneral(k, RefNode, RefNode) Then

                                        Dim LA As New List(Of GraphDrawing2.DataPoint)

                                        ' Returns exactly two points when it succeeds: the left
                                        ' toe, then the right toe.
                                        saveasu.FindEmbankmentBasePoints(k, LA, _3DModel, sl, TheZele, TheXdistancefromStarting)

                                        If LA.Count = 2 Then


                                            ' Crest edges are inserted between the toes, giving
                                            ' left toe, left crest, right crest, right toe. The
                                            ' later index reads LA(0) to LA(3) rely on this order.
                                            ' At X = 100, a top width of 6 and Z = 15 give crest
                                            ' points (97, 15) and (103, 15).
                                            LA.Insert(1, New GraphDrawing2.DataPoint With {.X = TheXdistancefromStarting - sl.TOP_WIDTH / 2, .Y = TheZele})
                                            LA.Insert(2, New GraphDrawing2.DataPoint With {.X = TheXdistancefromStarting + sl.TOP_WIDTH / 2, .Y = TheZele})
                                            saveasu.SetStageSurfacePointsForEmbankment(LA, k, _3DModel)
                                            saveasu.Walls(0).Stages(k).TrapezoidalConstrcutionEmbankment = True
                                            saveasu.Supports(0).Type = 3
                                            saveasu.Walls(0).Stages(k).FirstAnalysisDone = True

                                            If Not OldEleFound Then

                                                ' The wall top starts at the crest elevation. The
                                                ' stick-up elevation then replaces it if enabled,
                                                ' and TOP_EL is applied last, so TOP_EL takes
                                                ' precedence.
                                                saveasu.Walls(0).MyWall.Top = TheZele

                                                If sl.UseWall Then

                                                    If sl.UseStickUpElevation Then
                                                        saveasu.Walls(0).MyWall.Top = sl.WallTopEL

                                                    End If
                                                    Dim WallBotEL As Double = Math.Round(GroundLevel - sl.WallEmbedBelowBase, 1)
                                                    If sl.SPECIFY_TOP_EL Then
                                                        saveasu.Walls(0).MyWall.Top = sl.TOP_EL

                                                    End If

                                                    saveasu.Walls(0).MyWall.L = Math.Round(saveasu.Walls(0).MyWall.Top - WallBotEL)


                                                End If


                                                Dim tempsl As New SurfaceLineModule.SurfaceLine
                                                For i2 As Integer = 0 To LA.Count - 1
                                                    Dim TempValx As Double = LA(i2).X
                                                    Dim TempValy As Double = LA(i2).Y


                                                    ' Each profile X is inserted into the copied ground
                                                    ' outline so the new soil line has a vertex at every
                                                    ' embankment break.
                                                    GeometryHelpers.Path_Insert_Xintersect(OldX, OldY, TempValx, TempValy)


                                                Next


                                                For ix As Integer = 0 To OldX.GetUpperBound(0)
                                                    Dim val2 As Double

                                                    ' Inside the profile's X range, ground heights are
                                                    ' replaced, not maxed, by the profile height.
                                                    ' Outside that range the ground stays as read.
                                                    If GeometryHelpers.Find_VALatX(LA, OldX(ix), val2, 0) Then OldY(ix) = val2
                                                Next


                                                ReDim tempsl.Points(OldX.GetUpperBound(0))

                                                For ct As Integer = 0 To OldX.GetUpperBound(0)


                                                    tempsl.Points(ct).X = OldX(ct)
                                                    tempsl.Points(ct).Y = OldY(ct)


                                                Next
                                                ' The soil line takes its name and index from the
                                                ' template's soil entry. Inserting it at index 0
                                                ' puts it ahead of the existing surface lines.
                                                tempsl.MyName = _3DModel.Sleeves(sl.SOIL_INDEX).Name
                                                tempsl.Index = sl.SOIL_INDEX


                                                tempsl.OCR = 0.1


                                                saveasu.SurfaceLines.Insert(0, tempsl)
                                            End If

                                            If sl.UseWall Then saveasu.Walls(0).Stages(k).FirstAnalysisDone = True
                                            OldEleFound = True


                                            ' Default mode stores Zmax as the elevation and Amin
                                            ' as the weight. With a wall, the higher of the two is
                                            ' further raised to at least the matching toe height,
                                            ' LA(3) on the right or LA(0) on the left.
                                            If UseDefaultEble Then
                                                saveasu.Walls(0).Stages(k).CCSL.Add = False
                                                saveasu.Walls(0).Stages(k).CCSL.ELEVATION = Zmax
                                                saveasu.Walls(0).Stages(k).CCSL.Weight = Amin
                                                If sl.UseWall Then
                                                    saveasu.Walls(0).Stages(k).CCSL.Type = 2
                                                    saveasu.Walls(0).Stages(k).CCSL.Mode = 3

                                                    If Zmax > Amin Then
                                                        saveasu.Walls(0).Stages(k).CCSL.Weight = Math.Max(saveasu.Walls(0).Stages(k).CCSL.Weight, LA(3).Y)

                                                    Else
                                                        saveasu.Walls(0).Stages(k).CCSL.ELEVATION = Math.Max(saveasu.Walls(0).Stages(k).CCSL.ELEVATION, LA(0).Y)
                                                    End If
                                                ElseIf Zmax > Amin Then
                                                    If Zmax <= LA(1).Y And Zmax >= LA(0).Y Then


                                                        Dim CCSLLine As New SurfaceLineModule.SurfaceLine
                                                        ReDim CCSLLine.Points(3)

                                                        CCSLLine.Points(0).X = saveasu.Walls(0).Stages(k).LeftSurface(0).X
                                                        CCSLLine.Points(0).Y = Zmax

                                                        CCSLLine.Points(1).X = GeometryHelpers.Find_xVALinBetweenY(Zmax, LA(0), LA(1))
                                                        CCSLLine.Points(1).Y = Zmax
                                                        ' When Amin also lies on the right face, the line
                                                        ' meets it there and runs level to the right limit.
                                                        ' Otherwise it drops to the right toe X at the
                                                        ' higher of Amin and the toe height.
                                                        If Amin <= LA(2).Y And Amin >= LA(3).Y Then
                                                            CCSLLine.Points(2).X = GeometryHelpers.Find_xVALinBetweenY(Amin, LA(2), LA(3))
                                                            CCSLLine.Points(2).Y = Amin
                                                            CCSLLine.Points(3).X = saveasu.Walls(0).Stages(k).GetRightXLimit
                                                            CCSLLine.Points(3).Y = Amin
                                                        Else
                                                            CCSLLine.Points(2).X = LA(3).X
                                                            CCSLLine.Points(2).Y = Math.Max(Amin, LA(3).Y)

                                                            CCSLLine.Points(3).X = saveasu.Walls(0).Stages(k).GetRightXLimit
                                                            CCSLLine.Points(3).Y = Math.Max(Amin, LA(3).Y)
                                                        End If
                                                        CCSLLine.MyName = "CCSL1"

                                                        CCSLLine.Copy(saveasu.Walls(0).Stages(k).CCSL.CustomLine)
                                                        saveasu.Walls(0).Stages(k).CCSL.Add = True
                                                        saveasu.Walls(0).Stages(k).CCSL.Type = 2
                                                    End If
                                                ElseIf Amin <= LA(2).Y And Amin >= LA(3).Y Then


                                                    Dim CCSLLine As New SurfaceLineModule.SurfaceLine
                                                    ReDim CCSLLine.Points(3)

                                                    CCSLLine.Points(0).X = saveasu.Walls(0).Stages(k).LeftSurface(0).X
                                                    If Zmax <= LA(1).Y And Zmax >= LA(0).Y Then
                                                        CCSLLine.Points(0).Y = Zmax


                                                        CCSLLine.Points(1).Y = Zmax
                                                        CCSLLine.Points(1).X = GeometryHelpers.Find_xVALinBetweenY(Zmax, LA(0), LA(1))
                                                    Else


                                                        CCSLLine.Points(0).Y = Math.Max(Zmax, LA(0).Y)

                                                        CCSLLine.Points(1).X = LA(0).X
                                                        CCSLLine.Points(1).Y = Math.Max(Zmax, LA(0).Y)

                                                    End If
                                                    CCSLLine.Points(2).X = GeometryHelpers.Find_xVALinBetweenY(Amin, LA(2), LA(3))


                                                    CCSLLine.Points(2).Y = Amin


                                                    CCSLLine.Points(3).X = saveasu.Walls(0).Stages(k).GetRightXLimit
                                                    CCSLLine.Points(3).Y = Amin

                                                    CCSLLine.MyName = "CCSL1"

                                                    CCSLLine.Copy(saveasu.Walls(0).Stages(k).CCSL.CustomLine)
                                                    saveasu.Walls(0).Stages(k).CCSL.Add = True
                                                    saveasu.Walls(0).Stages(k).CCSL.Type = 2
                                                End If
                                            End If


                                            If sl.UseStoneColumns Then


                                                ' Stone columns are added only at stage 1. Two
                                                ' groups are placed: one midway between the wall and
                                                ' the start of the stage-0 right ground, and one a
                                                ' spacing further right. They are bounded by the
                                                ' left toe and the right toe X respectively.
                                                If k = 1 Then

                                                    Dim tempx As Double = saveasu.MyWall(0).X + (saveasu.Walls(0).Stages(0).RightSurface(0).X - saveasu.MyWall(0).X) / 2

                                                    CalculationModule.DefaultHandler.AddNewStoneColumnGroup(saveasu, tempx, sl.StoneColumnData.TopElevation, sl.StoneColumnData.TopElevation - sl.StoneColumnData.Length, k, False, sl.STONEC_SPACING, LA(0).X, sl.StoneColumnData)
                                                    CalculationModule.DefaultHandler.AddNewStoneColumnGroup(saveasu, tempx + sl.STONEC_SPACING, sl.StoneColumnData.TopElevation, sl.StoneColumnData.TopElevation - sl.StoneColumnData.Length, k, False, sl.STONEC_SPACING, LA(LA.Count - 1).X, sl.StoneColumnData)

                                                End If
                                            End If


                                            If sl.UseGeotextiles AndAlso sl.BreakWaterSettings.Lfix > 0 Then

                                                Dim tempafa1 As New List(Of AnchorModule.SoilReinforcement)
                                                ' Reinforcement layers are generated up the right
                                                ' face, from the right toe to the right crest.
                                                sl.BreakWaterSettings.GenerateSoilReinforcementGroupFromBottom(saveasu, tempafa1, k, LA(3).X, LA(3).Y, LA(2).X, LA(2).Y, 0.1, sl.BreakWaterOffset, sl.BreakWaterSettings.Type, 2, sl.BreakWaterSettings.Index)

                                                For Each tem As AnchorModule.SoilReinforcement In tempafa1

                                                    ' Each layer's fixed length reaches back to the left
                                                    ' face at its head elevation, but never past the
                                                    ' left toe. Head X 103, face X 95 and free length 2
                                                    ' give a fixed length of 6.
                                                    Dim ZZ As Double = GeometryHelpers.Find_xVALinBetweenY(tem.HeadZ, LA(0), LA(1))


                                                    ZZ = Math.Max(ZZ, LA(0).X)


                                                    tem.Lfix = tem.HeadX - ZZ - tem.Lfree
                                                Next


                                                sl.BreakWaterSettings.AddSoilReiforcementGroup(saveasu.ControlPoints, tempafa1, CountryLookup.Project3D.GeneralInfo.UnitSystem)

                                            End If
                                        End If
                                    End If

                                Next
                            End If
                        Next
                    End If
                Next

            Next

            ' The project extent top and the geometry top are raised by the same amount.
            saveasu.ProjectInfo.Top += 85

            saveasu.Geometry.Top += 85


            Return saveasu
        End Function


    End Class
End Module
