Partial Module BuildingDamageAnalysis
    Partial Public Class Building


        Public Function ReturnTotalEstimatedBuildingFloorArea() As Double
            ' The base area is scaled by an estimated storey count, which is the building height
            ' divided by Hfloor. Example: base area 100, top elevation 12, BaseEL 0, BasementH 3
            ' and Hfloor 3 give a height of 15 and a result of 100 * 15 / 3 = 500. The storey
            ' count is not rounded, so fractional storeys add fractional area.
            Dim BuildingBaseArea As Double = ReturnBaseArea()

            'if the building has at least one slab assigned then use that floor slab
            If Me.ElevationPoints.Count > 0 Then
                ' TopEL is assigned here, not declared locally, so calling this function
                ' overwrites the building's TopEL with the highest Z among ElevationPoints.
                ' ReturnHeight reads that same value. With no elevation points, the stored TopEL
                ' is used unchanged.
                TopEL = Me.ElevationPoints(0).Z
                For Each Floor In Me.ElevationPoints
                    TopEL = Math.Max(TopEL, Floor.Z)
                Next
            End If
            ' The height is measured from BaseEL up to the top and then extended downward by
            ' BasementH. ReturnHeight uses the same formula.
            Dim BuildingHeight As Double = TopEL - Me.BaseEL + Me.BasementH
            ' An Hfloor at or below small_tol would make the division meaningless or infinite. In
            ' that case the estimate falls back to a single floor, the base area alone.
            If Me.Hfloor > small_tol Then
                'the count of main_habitable estimated preliminarily is the buildingheight/avestoryheight
                ReturnTotalEstimatedBuildingFloorArea = BuildingBaseArea * BuildingHeight / Me.Hfloor
            Else
                ReturnTotalEstimatedBuildingFloorArea = BuildingBaseArea
            End If


        End Function

        Public Shared Sub DrawCostAtStageAllBuildings(ByRef g As System.Drawing.Graphics, ByRef BuildingsList As List(Of Building),
        ByRef Project As CountryLookup.ProjectModel, ByRef DrawingArea As GraphDrawing2.GraphSettings, ByRef DrawStepFix As Integer, ByRef TextBrush As Brush,
        ByRef TextFont As Font, ByRef DrawArea_x As Integer, ByRef DrawArea_y As Integer, ByRef DrawStepVar As Integer)

            ' Drawing is skipped only when both the building list and the project's DamageProfiles
            ' are empty. If either one has entries, the method continues.
            If Not (BuildingsList.Count = 0 And Project.DamageProfiles.Count = 0) Then

                If Project.DamageAnalysisSettings.AnalysisMode <> 0 Then
                    ' unitID is a width factor that depends on the unit system, and it is compared
                    ' against the horizontal scale below. The value is 92, or 85 when UnitSystem
                    ' is 1.
                    Dim unitID As Double = 92
                    If Project.GeneralInfo.UnitSystem = 1 Then
                        unitID = 85
                    End If

                    ' The cost profile is looked up by the report name in the analysis settings.
                    ' When no profile matches, nothing is drawn at all, neither the per-building
                    ' labels nor the summary line.
                    Dim CostStage = BuildingDamageCosts.CostProfile.GetByTag(
                        Project.DamageAnalysisSettings.ReportName,
                        Project.BuildingDamageProfiles)
                    If CostStage IsNot Nothing Then
                        ' Per-building labels are drawn only when the scaled width reaches 195.
                        ' For example, with unitID 92 the XScale must be at least 195 / 92, about
                        ' 2.12. With 85 it must be about 2.29. At smaller zoom the labels are left
                        ' out, but the project total below is still drawn.
                        If unitID * DrawingArea.XScale >= 75 + 120 Then
                            For Each Building In BuildingsList
                                ' Each building receives the same DrawStepFix as the stage index.
                                ' The profile Description serves as the cost label and Reference
                                ' serves as the unit text.
                                Building.DrawCostAtStage(g, DrawingArea, DrawStepFix, TextBrush, TextFont,
                                                         CostStage.Description, DrawArea_x, DrawArea_y, CostStage.Reference)
                            Next
                        End If
                        ' The project summary line appears only when the project-wide maximum
                        ' average cost exceeds small_tol. It shows the average maximum and the 95
                        ' percent maximum, each rounded to two decimals.
                        If Project.DamageResult.TotalCostAverageMax > small_tol Then
                            Dim MessageDraw As String = CostStage.Description & " = " &
                                          CStr(Math.Round(Project.DamageResult.TotalCostAverageMax, 2)) & " (95% = "
                            MessageDraw = MessageDraw & CostStage.Description & " = " &
                                          CStr(Math.Round(Project.DamageResult.TotalCost95percentMax, 2)) & " )"
                            ' The summary is centred one eleventh of the plotted X range to the
                            ' right of the drawing-area origin, converted to pixels with XScale.
                            Dim MessagePosX As Single = DrawArea_x + (DrawingArea.XScale * (DrawingArea.Xmax - DrawingArea.Xmin) / 11)
                            ' The background is light gray with an alpha of 30 out of 255, so it
                            ' is mostly transparent behind the text.
                            Dim BackgroundBrush As SolidBrush = New SolidBrush(Color.FromArgb(30, Color.LightGray))
                            GraphDrawing2.DrawCenterTextAt(g, MessageDraw, UnitConversions.ValueFont, Brushes.Black,
                                               MessagePosX, 20 + DrawStepVar, BackgroundBrush)
                            ' DrawStepVar is passed ByRef. Adding 20 here moves any later overlay
                            ' text drawn by the caller one line lower, so successive messages do
                            ' not overlap.
                            DrawStepVar += 20
                        End If
                    End If
                End If
            End If
        End Sub

        Public Sub DrawCostAtStage(ByRef g As System.Drawing.Graphics, ByRef DrawingArea As GraphDrawing2.GraphSettings, ByRef DrawStepFix As Integer,
                                   ByRef TextBrush As Brush, ByRef TextFont As Font, ByRef CostName As String,
                                   ByRef DrawArea_x As Integer, ByRef DrawArea_y As Integer, ByRef UnitName As String)

            ' The label is drawn only when this building's TotalCostAverageMax differs from
            ' small_tol.
            If Me.WallDamageSummary.TotalCostAverageMax <> small_tol Then

                Dim MessageDraw As String = ""
                ' The requested stage is clamped to the last available stage cost. With no stage
                ' costs the index becomes -1, and the Select is skipped, so an empty string is
                ' drawn at the building location.
                Dim DamageStage As Integer = Math.Min(DrawStepFix, Me.DamageStageCosts.Count - 1)

                If DamageStage >= 0 Then
                    ' The kind of label depends on the shared AnalysisSettings.SampleCount value.
                    ' Each case shows a summary figure, and when the selected stage's matching
                    ' cost differs from it, the stage figure is appended in parentheses.
                    Select Case BuildingDamageCosts.AnalysisSettings.SampleCount
                        ' These two settings show the total average maximum cost. It is compared
                        ' against the stage's SecondaryCost.
                        Case BuildingDamageCosts.AnalysisSettings.StatusTwo, BuildingDamageCosts.AnalysisSettings.StatusOne
                            MessageDraw = CostName & " " & CStr(Math.Round(Me.WallDamageSummary.TotalCostAverageMax, 2))
                            If Me.WallDamageSummary.TotalCostAverageMax <> Me.DamageStageCosts(DamageStage).SecondaryCost Then
                                MessageDraw += " ("
                                MessageDraw += "StageCost = " & CostName & " " & CStr(Math.Round(Me.DamageStageCosts(DamageStage).SecondaryCost, 2)) & " )"
                            End If
                        ' This setting shows the average cost per unit area followed by the unit
                        ' name, compared against the stage AverageCost.
                        Case BuildingDamageCosts.AnalysisSettings.StatusZero
                            MessageDraw = CStr(Math.Round(Me.WallDamageSummary.UnitAreaCostAverage, 2)) & " " & CostName & " " & UnitName
                            If Me.WallDamageSummary.UnitAreaCostAverage <> Me.DamageStageCosts(DamageStage).AverageCost Then
                                MessageDraw += " ("
                                MessageDraw += "StageCost = " & CStr(Math.Round(Me.DamageStageCosts(DamageStage).AverageCost, 2)) & " " & CostName & " " & UnitName & " )"
                            End If
                        ' This setting shows the 95 percent cost per unit area, compared against
                        ' the stage Percentile95Cost.
                        Case BuildingDamageCosts.AnalysisSettings.StatusThree
                            MessageDraw = CStr(Math.Round(Me.WallDamageSummary.UnitAreaCost95percent, 2)) & " " & CostName & " " & UnitName
                            If Me.WallDamageSummary.UnitAreaCost95percent <> Me.DamageStageCosts(DamageStage).Percentile95Cost Then
                                MessageDraw += " ("
                                MessageDraw += "StageCost = " & CStr(Math.Round(Me.DamageStageCosts(DamageStage).Percentile95Cost, 2)) & " " & CostName & " " & UnitName & " )"
                            End If
                        ' This setting shows the 95 percent total maximum cost, compared against
                        ' the stage TotalCost.
                        Case BuildingDamageCosts.AnalysisSettings.StatusFifteen
                            MessageDraw = CostName & " " & CStr(Math.Round(Me.WallDamageSummary.TotalCost95percentMax, 2))
                            If Me.WallDamageSummary.TotalCost95percentMax <> Me.DamageStageCosts(DamageStage).TotalCost Then
                                MessageDraw += " ("
                                MessageDraw += "StageCost = " & CostName & " " & CStr(Math.Round(Me.DamageStageCosts(DamageStage).TotalCost, 2)) & " )"
                            End If
                        ' This setting shows only the maximum damage index, unrounded and without
                        ' any stage comparison.
                        Case BuildingDamageCosts.AnalysisSettings.StatusSixteen
                            MessageDraw = "Damage Index = " & CStr(Me.WallDamageSummary.DamageIndexMax)
                    End Select
                End If

                ' The building's world position is converted to pixels. For example, DrawArea_x
                ' 50, AveLocation.X 120, Xmin 100 and XScale 2 give 50 + 20 * 2 = 90. Assigning to
                ' Integer rounds the fractional pixel.
                Dim MessagePosX As Integer = DrawArea_x + (Me.AveLocation.X - DrawingArea.Xmin) * DrawingArea.XScale
                ' Y is measured down from Ymax because screen Y grows downward while world Y grows
                ' upward, so higher world points appear nearer the top.
                Dim MessagePosY As Integer = DrawArea_y + (DrawingArea.Ymax - Me.AveLocation.Y) * DrawingArea.YScale
                g.DrawString(MessageDraw, TextFont, TextBrush, MessagePosX, MessagePosY)
            End If

        End Sub

        ''' <summary>
        ''' Every building in the list receives the same DamageAnalysisMode value, so the whole list
        ''' shares one mode afterwards.
        ''' </summary>
        Public Shared Sub ApplyDamageModeToList(ByRef BuildingsList As List(Of Building), ByRef DamageAnalysisMode As Integer)
            For Each Building In BuildingsList
                Building.DamageAnalysisMode = DamageAnalysisMode
            Next
        End Sub


        ''' <summary>
        ''' The stage index is clamped to the last stored stage. For example, with three stage
        ''' costs, i = 5 returns index 2. A negative i, or an empty stage list, returns Nothing, so
        ''' callers must check for Nothing.
        ''' </summary>
        Public Function ReturnWallDamageCostAtStage(ByRef i As Integer) As BuildingDamageCosts.CostAtStrain

            ReturnWallDamageCostAtStage = Nothing

            If i < 0 Then
                Exit Function
            ElseIf Me.DamageStageCosts.Count = 0 Then
                Exit Function
            End If

            Dim iMax As Integer = Me.DamageStageCosts.Count - 1
            Return Me.DamageStageCosts(Math.Min(iMax, i))

        End Function


        ''' <summary>
        ''' Buildings are placed on the ground of the first topographic surface only. When that
        ''' surface has points, a triangulated model is built once and shared by every building.
        ''' Otherwise every building is moved to the surface's first Zuser value.
        ''' </summary>
        Public Shared Sub SetBuildingsForTopoAtGround(ByRef BuildingsList As List(Of Building), ByRef Project As CountryLookup.ProjectModel)
            Dim Proceed_To_Default As Boolean
            ' With no surfaces at all, no building is moved.
            If Project.TopoSurfaces Is Nothing OrElse Project.TopoSurfaces.Count = 0 Then Exit Sub
            If Not Project.TopoSurfaces Is Nothing Then
                If Not Project.TopoSurfaces(0).TopoPoints Is Nothing Then
                    If Not Project.TopoSurfaces(0).TopoPoints.Points Is Nothing Then
                        ' Initialize, import and Triangulate must run in this order before any
                        ' triangle search or interpolation in MoveBuildingForTopoAtGround can use
                        ' the model.
                        Dim Dtm As New ObbeNiaMark2.Dtm.sDtm
                        Dtm.Initialize()
                        Dtm.importFromTopoPoints(Project.TopoSurfaces(0).TopoPoints.Points)
                        Dtm.Triangulate()
                        For Each Building In BuildingsList
                            Building.MoveBuildingForTopoAtGround(Dtm)
                        Next
                        ' This flag marks that the terrain-model path has run, so the flat
                        ' fallback below is skipped.
                        Proceed_To_Default = True
                    End If
                End If
            End If
            If Proceed_To_Default = False Then
                ' Fallback used when the first surface has no point data. Every building gets the
                ' same flat elevation from Zuser(0).
                Dim NewEL As Double = Project.TopoSurfaces(0).Zuser(0)
                For Each Building In BuildingsList
                    Building.MoveBuildingToNewEL(NewEL)
                Next
            End If

        End Sub


        ''' <summary>
        ''' The new base elevation is read from the terrain model. A building without walls is moved
        ''' only if its AveLocation falls in a triangle; otherwise it stays where it is.
        ''' </summary>
        Public Sub MoveBuildingForTopoAtGround(ByRef Dtm As ObbeNiaMark2.Dtm.sDtm)
            'Check first if there are any walls in the building
            If Me.Walls.Count = 0 Then
                'if there are no walls then the average loc point should be checked against the Dtm
                Dim TopoPoint As New ObbeNiaMark2.Dtm.sDtmVertexL
                TopoPoint.x = AveLocation.X
                TopoPoint.y = AveLocation.Y
                ' The search is limited to the model's VertexSearchRange. Only the first returned
                ' triangle is used for interpolation.
                Dim Triangle As List(Of ObbeNiaMark2.Dtm.sDtmTriangleL) = Dtm.FindTriangleContainingPointInRange(TopoPoint, True, Dtm.VertexSearchRange)
                If Not Triangle Is Nothing Then
                    If Triangle.Count > 0 Then
                        Dim NewEL As Double = Dtm.InterpolatePointElevationInTriangle(
                            TopoPoint.x, TopoPoint.y, Triangle(0).id)
                        'We should set first the buildings elevations alwayas on ground even for creating the model plan tin with walls.
                        'Then if dimension elevations exist which are fixed to walls on the ground then we should let them
                        'draw from the wall top or wall bottom elevatios. 
                        Dim Z_Differance As Double = NewEL - Me.BaseEL
                        ' The building's elevations are shifted by the difference from the old
                        ' BaseEL before BaseEL is overwritten. Setting BaseEL first would make the
                        ' difference zero.
                        Me.MoveElevations(Z_Differance)
                        Me.BaseEL = NewEL
                    End If
                End If
            Else
                'if there are walls then the points of the walls should be check against the dtm and find the lowest of them
                Dim NewEL As Double
                ' The flag records whether NewEL already holds a real terrain value, so the first
                ' wall result replaces the default instead of being compared with it.
                Dim FlagElevationChoosen As Boolean 'This is a flag for the very fist loop to equal temporarely the elevation with the first elevation of each first nn 
                Dim TopoPoint As New ObbeNiaMark2.Dtm.sDtmVertexL
                TopoPoint.x = AveLocation.X
                TopoPoint.y = AveLocation.Y
                ' The elevation at the building centre is the starting candidate when it lies
                ' inside a triangle.
                Dim Triangle As List(Of ObbeNiaMark2.Dtm.sDtmTriangleL) = Dtm.FindTriangleContainingPointInRange(TopoPoint, True, Dtm.VertexSearchRange)
                If Not Triangle Is Nothing Then
                    If Triangle.Count > 0 Then
                        NewEL = Dtm.InterpolatePointElevationInTriangle(
                            TopoPoint.x, TopoPoint.y, Triangle(0).id)
                        FlagElevationChoosen = True
                    End If
                End If
                ' Each wall's foot centre is sampled, and the lowest value wins. For example, a
                ' centre at 10.4 and wall feet at 10.1 and 10.6 give 10.1, so the building sits at
                ' its lowest contact point.
                For Each wall In Me.Walls
                    Dim TopoPointNN1 As New ObbeNiaMark2.Dtm.sDtmVertexL
                    TopoPointNN1.x = wall.Foot.CenterX
                    TopoPointNN1.y = wall.Foot.CenterY
                    Dim CheckTriangle As List(Of ObbeNiaMark2.Dtm.sDtmTriangleL) = Dtm.FindTriangleContainingPointInRange(TopoPointNN1, True, Dtm.VertexSearchRange)
                    If Not CheckTriangle Is Nothing Then
                        If CheckTriangle.Count > 0 Then
                            Dim NewELCheck As Double = Dtm.InterpolatePointElevationInTriangle(
                            TopoPointNN1.x, TopoPointNN1.y, CheckTriangle(0).id)
                            If FlagElevationChoosen = False Then
                                NewEL = NewELCheck
                            End If
                            FlagElevationChoosen = True
                            NewEL = Math.Min(NewEL, NewELCheck)
                        End If
                    End If
                Next
                ' The same order as the wall-less branch applies: shift by the difference from the
                ' old BaseEL, then store the new one.
                Dim Z_Differance As Double = NewEL - Me.BaseEL
                Me.MoveElevations(Z_Differance)
                Me.BaseEL = NewEL
            End If

        End Sub
        ''' <summary>
        ''' Moves the whole building vertically by shifting its elevations by the difference from
        ''' the current BaseEL, then storing NewEL as the base.
        ''' </summary>
        Public Sub MoveBuildingToNewEL(ByRef NewEL As Double)
            Dim Z_Differance As Double = NewEL - Me.BaseEL
            Me.MoveElevations(Z_Differance)
            Me.BaseEL = NewEL
        End Sub

        ''' <summary>
        ''' Building indices are sorted by TotalCostAverageMax using a pairwise exchange sort. Equal
        ''' costs are never swapped. For example, costs [5, 9, 7] become [9, 7, 5] with indices [1,
        ''' 2, 0].
        ''' </summary>
        Public Shared Function ReturnListOfMaxCost(ByRef BuildingsList As List(Of Building),
                                                   Optional ByRef ListKeepHowMany As Integer = -1) As List(Of Integer)
            'this is a function that returns a list of integers of indeces of the BuildingList
            'the indeces are listed in descending order according to the maximum average cost

            '0. Initialize list of integers and update it for the first time
            ReturnListOfMaxCost = New List(Of Integer)
            'Create a list of the costs
            Dim ListOfCosts As New List(Of Double)

            ' The index list starts as 0..n-1 so each swap of a cost can carry its building index
            ' along with it.
            For i = 0 To BuildingsList.Count - 1
                ReturnListOfMaxCost.Add(i)
                ListOfCosts.Add(BuildingsList(i).WallDamageSummary.TotalCostAverageMax)
            Next

            If BuildingsList.Count > 1 Then
                For i = 0 To BuildingsList.Count - 2
                    For j = i + 1 To BuildingsList.Count - 1
                        If ListOfCosts(i) < ListOfCosts(j) Then
                            ' Costs and indices are swapped together so that position k in both
                            ' lists always refers to the same building.
                            GeometryHelpers.SwapValues(ListOfCosts(i), ListOfCosts(j))
                            GeometryHelpers.SwapValues(ReturnListOfMaxCost.Item(i), ReturnListOfMaxCost.Item(j))
                        End If
                    Next
                Next
            End If

            ' Trimming happens only for values above 1. The default -1, as well as 0 or 1, keeps
            ' every index.
            If ListKeepHowMany > 1 Then
                'keep only the first ListKeepHowMany entries
                If ListKeepHowMany < ReturnListOfMaxCost.Count Then ReturnListOfMaxCost.RemoveRange(ListKeepHowMany, ReturnListOfMaxCost.Count - ListKeepHowMany)
                ' Capacity may not be set below Count, so the RemoveRange above must run first.
                ' When ListKeepHowMany exceeds the count, nothing is removed.
                ReturnListOfMaxCost.Capacity = ListKeepHowMany
                ReturnListOfMaxCost.TrimExcess()
            End If

        End Function

        ''' <summary>
        ''' The first array index is the column and the second is the row. Row 0 holds titles, row 1
        ''' holds units, and then one row follows per entry of BuildingsListIndex, in that order.
        ''' Each entry must be a valid index into BuildingsList, such as the output of
        ''' ReturnListOfMaxCost.
        ''' </summary>
        Public Shared Function GenerateDamageSummaryTableListOfBuildings(ByRef BuildingsList As List(Of Building),
                                                                         ByRef BuildingsListIndex As List(Of Integer),
                                                                         ByRef ProjSet As ProjectInfoHelper.ProjectInfo2,
                                                                         ByRef DamageCosts As CostReports.CostInputs) As String(,)
            'this function creates a summary table of BuildingsList in form of input to listview
            'input to listview is always items that can be understood as string
            '0. Initialize variables
            Dim N As Integer = BuildingsListIndex.Count
            ' Dimensions are upper bounds, so this makes 8 columns and N + 2 rows: two header rows
            ' plus one row per listed building.
            Dim Table As String(,) = New String(7, N + 1) {}

            'Header rows
            Dim i As Integer = 0
            Table(0, i) = "Building Name"
            Table(1, i) = "x Loc"
            Table(2, i) = "y Loc"
            Table(3, i) = "Depth"
            Table(4, i) = GeometryHelpers.ConfigTextTen & "Expected_Dmg_Depth"
            Table(5, i) = "Dmg_Cat"
            Table(6, i) = "DamageCost"
            Table(7, i) = "DamageCost"
            i = i + 1
            Table(0, i) = ""
            ' The unit row uses the project's Panel text for the coordinate columns, Finish for
            ' the displacement column and the currency description for the two cost columns.
            Table(1, i) = "" & ProjSet.Panel & ""
            Table(2, i) = "" & ProjSet.Panel & ""
            Table(3, i) = GeometryHelpers.ConfigTextTwelve & ""
            Table(4, i) = ProjSet.Finish
            Table(5, i) = ""
            Table(6, i) = DamageCosts.CUR.DES & "" & ProjSet.Panel & ""
            Table(7, i) = DamageCosts.CUR.DES
            For j = 0 To BuildingsListIndex.Count - 1
                Dim jj As Integer = BuildingsListIndex(j)
                i = i + 1
                Table(0, i) = BuildingsList(jj).Name
                Table(1, i) = CStr(Math.Round(BuildingsList(jj).AveLocation.X, 0))
                Table(2, i) = CStr(Math.Round(BuildingsList(jj).AveLocation.Y, 0))
                ' The column titled Depth is filled from the horizontal strain, rounded to six
                ' decimals.
                Table(3, i) = CStr(Math.Round(BuildingsList(jj).WallDamageSummary.HorizontalStrain, 6))
                ' DZmax is multiplied by the project Scale and rounded to ProjSet.Alignment
                ' decimals. Math.Round accepts only 0 to 15 digits here.
                Table(4, i) =
                    CStr(Math.Round(BuildingsList(jj).WallDamageSummary.DZmax * ProjSet.Scale, ProjSet.Alignment))
                ' A damage category description is looked up only for a positive damage index.
                ' Zero or negative values are shown as No Damage.
                If BuildingsList(jj).WallDamageSummary.DamageIndexMax > 0 Then
                    Dim damagedescribe As New DamageModule.DamageAnalyzer
                    Table(5, i) = damagedescribe.ReturnDamageCatDescribe(
                        BuildingsList(jj).WallDamageSummary.DamageIndexMax)
                Else
                    Table(5, i) = "No Damage"
                End If

                ' The unit-area average cost and the total average maximum cost are both rounded
                ' to one decimal.
                Table(6, i) =
                    CStr(Math.Round(BuildingsList(jj).WallDamageSummary.UnitAreaCostAverage, 1))
                Table(7, i) =
                    CStr(Math.Round(BuildingsList(jj).WallDamageSummary.TotalCostAverageMax, 1))

            Next

            Return Table

        End Function

        ''' <summary>
        ''' The result depends on the stored TopEL, which ReturnTotalEstimatedBuildingFloorArea
        ''' refreshes from ElevationPoints.
        ''' </summary>
        Public Function ReturnHeight() As Double
            Return Me.TopEL - Me.BaseEL + Me.BasementH
        End Function

        ''' <summary>
        ''' Β2. Η παρακάτω συνάρτηση παράγει μια λίστα με Vertex (DeepExLink.Vertex) στις απόλυτες σ.σ. στο επίπεδο του EL του εδάφους 
        ''' </summary>
        Public Function GeneratePerimeterNodes(Optional MakeLocal As Boolean = True) As List(Of DeepExLink.Vertex)
            ' The perimeter is built in up to three stages. First a pairwise scan links connected
            ' walls into a chain. If that yields more than one node, walls not yet used are
            ' attached at either end of the chain. Otherwise every wall's start node is taken in
            ' list order.
            GeneratePerimeterNodes = New List(Of DeepExLink.Vertex)
            ' This list records the indices of walls already placed in the chain. Both passes use
            ' it to avoid reusing or re-scanning walls.
            Dim li_test_found_walls As New List(Of Integer)
            Dim matching_start_with_end As Boolean
            Dim matching_start_with_start As Boolean

            ' For each wall, only the first later wall that connects to it is used, because every
            ' path through the matching branch ends in Exit For. Both walls' indices are recorded,
            ' and wall i's start and end are appended.
            For i = 0 To Walls.Count - 2
                'Do for the next walls 
                For j = i + 1 To Walls.Count - 1
                    ' Check if the walls match at least once in the way they start and end...
                    If Walls(i).MatchesWall2(Walls(j), matching_start_with_end, matching_start_with_start) Then
                        li_test_found_walls.Add(i)
                        li_test_found_walls.Add(j)
                        GeneratePerimeterNodes.Add(New DeepExLink.Vertex With {.x = Walls(i).StartNode.X, .y = Walls(i).StartNode.Y, .z = Walls(i).StartNode.Z})
                        GeneratePerimeterNodes.Add(New DeepExLink.Vertex With {.x = Walls(i).EndNode.X, .y = Walls(i).EndNode.Y, .z = Walls(i).EndNode.Z})
                        ' Depending on which ends coincide, wall j's far node is placed before the
                        ' chain when the joint is at wall i's start, or after the chain when the
                        ' joint is at its end. A node already in the list is not added twice.
                        If Walls(i).MyStartMatchesWall1AtEnd(Walls(j)) Then
                            Dim pp = New DeepExLink.Vertex With {.x = Walls(j).StartNode.X, .y = Walls(j).StartNode.Y, .z = Walls(j).StartNode.Z}
                            If GeneratePerimeterNodes.Contains(pp) Then Exit For
                            GeneratePerimeterNodes.Insert(0, pp)
                            Exit For
                        ElseIf Walls(i).MyStartMatchesWall2AtStart(Walls(j)) Then
                            Dim pp = New DeepExLink.Vertex With {.x = Walls(j).EndNode.X, .y = Walls(j).EndNode.Y, .z = Walls(j).EndNode.Z}
                            If GeneratePerimeterNodes.Contains(pp) Then Exit For
                            GeneratePerimeterNodes.Insert(0, pp)
                            Exit For
                        ElseIf Walls(i).MyEndMatchesWall2AtStart(Walls(j)) Then
                            Dim pp = New DeepExLink.Vertex With {.x = Walls(j).EndNode.X, .y = Walls(j).EndNode.Y, .z = Walls(j).EndNode.Z}
                            If GeneratePerimeterNodes.Contains(pp) Then Exit For
                            GeneratePerimeterNodes.Add(pp)
                            Exit For
                        ElseIf Walls(i).MyEndMatchesWall2AtEnd(Walls(j)) Then
                            Dim pp = New DeepExLink.Vertex With {.x = Walls(j).StartNode.X, .y = Walls(j).StartNode.Y, .z = Walls(j).StartNode.Z}
                            If GeneratePerimeterNodes.Contains(pp) Then Exit For
                            GeneratePerimeterNodes.Add(pp)
                            Exit For
                        End If
                        Exit For
                    End If
                Next
            Next
            ' The second pass tries to attach remaining walls by comparing their end and start
            ' nodes in plan with the chain's first and last nodes.
            If GeneratePerimeterNodes.Count > 1 Then
                For i = 0 To Walls.Count - 2
                    If Not li_test_found_walls.Contains(i) Then
                        For j = i + 1 To Walls.Count - 1
                            ' The inner scan stops at the first later wall that is already in the
                            ' chain, so only unused walls before it are considered.
                            If li_test_found_walls.Contains(j) Then Exit For

                            ' Check if any of the previously accepted count of points match with any ends of the only walls ever tested. 
                            If GeometryHelpers.NodesMatchPlan(GeneratePerimeterNodes.Item(0), Walls(j).EndNode, False) Then
                                Dim pp As New DeepExLink.Vertex With {.x = Walls(j).StartNode.X, .y = Walls(j).StartNode.Y,
                                    .z = Walls(j).StartNode.Z}
                                If Not GeneratePerimeterNodes.Contains(pp) Then
                                    li_test_found_walls.Add(j)
                                    GeneratePerimeterNodes.Insert(0, pp)
                                    Exit For
                                End If
                            End If
                            If GeometryHelpers.NodesMatchPlan(GeneratePerimeterNodes.Item(0), Walls(j).StartNode, False) Then
                                Dim pp As New DeepExLink.Vertex With {.x = Walls(j).EndNode.X, .y = Walls(j).EndNode.Y, .z = Walls(j).EndNode.Z}
                                If Not GeneratePerimeterNodes.Contains(pp) Then
                                    li_test_found_walls.Add(j)
                                    GeneratePerimeterNodes.Insert(0, pp)
                                    Exit For
                                End If
                            End If
                            If GeometryHelpers.NodesMatchPlan(GeneratePerimeterNodes.Item(GeneratePerimeterNodes.Count - 1), Walls(j).EndNode, False) Then
                                Dim pp As New DeepExLink.Vertex With {.x = Walls(j).StartNode.X, .y = Walls(j).StartNode.Y, .z = Walls(j).StartNode.Z}
                                If Not GeneratePerimeterNodes.Contains(pp) Then
                                    li_test_found_walls.Add(j)
                                    GeneratePerimeterNodes.Add(pp)
                                    Exit For
                                End If
                            End If
                            If GeometryHelpers.NodesMatchPlan(GeneratePerimeterNodes.Item(GeneratePerimeterNodes.Count - 1), Walls(j).StartNode, False) Then
                                Dim pp As New DeepExLink.Vertex With {.x = Walls(j).EndNode.X, .y = Walls(j).EndNode.Y, .z = Walls(j).EndNode.Z}
                                If Not GeneratePerimeterNodes.Contains(pp) Then
                                    li_test_found_walls.Add(j)
                                    GeneratePerimeterNodes.Add(pp)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next
            Else
                ' When pairing produced at most one node, every wall's start node is used in
                ' wall-list order.
                For i = 0 To Walls.Count - 1
                    GeneratePerimeterNodes.Add(New DeepExLink.Vertex With {.x = Walls(i).StartNode.X, .y = Walls(i).StartNode.Y, .z = Walls(i).StartNode.Z})
                Next
            End If

            ' After duplicates are removed, a last node that repeats the first in plan is dropped,
            ' so the ring is open rather than explicitly closed.
            GeometryHelpers.ListRemoveDuplicates(GeneratePerimeterNodes)
            If GeneratePerimeterNodes.Count > 1 Then
                If GeometryHelpers.NodesMatchPlan(GeneratePerimeterNodes.Item(0), GeneratePerimeterNodes.Item(GeneratePerimeterNodes.Count - 1), False) Then GeneratePerimeterNodes.RemoveAt(GeneratePerimeterNodes.Count - 1)
            End If
            ' Clockwise rings are reversed, so the result is always counter-clockwise.
            If GeometryHelpers.Path_IsClockWise(GeneratePerimeterNodes) Then
                GeneratePerimeterNodes.Reverse()
            End If

            ' Local coordinates are relative to the building's AveLocation in plan and to BaseEL
            ' in height.
            If MakeLocal Then
                'Make points local in relationship WITH THE ELEVATION OF THEIR BOTTOM
                For Each point In GeneratePerimeterNodes
                    point.x -= AveLocation.X
                    point.y -= AveLocation.Y
                    point.z -= BaseEL
                Next
            End If

        End Function

        ''' <summary>
        ''' Every stage index from 0 to NumComparisonStages inclusive is tested against IsActive.
        ''' For example, with NumComparisonStages = 3 where only stages 0 and 2 are active, the
        ''' result is [0, 2].
        ''' </summary>
        Public Function ReturnListOfActiveStages(ByVal NumComparisonStages As Object) As List(Of Integer)
            'This function returns a list of the numbers of the active stages
            ReturnListOfActiveStages = New List(Of Integer)
            Dim ii As Integer
            For ii = 0 To NumComparisonStages
                If ii <= NumComparisonStages AndAlso Me.IsActive(ii) Then
                    ReturnListOfActiveStages.Add(ii)
                End If
            Next

        End Function

    End Class 'Building


End Module
