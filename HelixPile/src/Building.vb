Imports DeepExLink

Partial Module BuildingModel
    Partial Class Building
        Public Name As String
        ''' <summary>
        ''' Holds one flag per stage, indexed by stage number. AddStage grows it with ReDim
        ''' Preserve, and its upper bound sets how many stages GenerateBuildingMat fills.
        ''' </summary>
        Public IsActive() As Boolean
        Public X0 As Double
        Public Y0 As Double
        Public Xwidth As Double
        Public Ywidth As Double
        Public nFloors As Integer
        Public nBasement As Integer
        Public Height As Double
        Public BasementHeight As Double
        Public GradeEL As Double
        ''' <summary>
        ''' Floor panels are indexed (i, j, K), and CALC_BuildingLoads spreads each panel's weight
        ''' over the corners of its outline.
        ''' </summary>
        Public Floors(,,) As Floor
        Public FloorTBase As Double
        Public BeamSection As Section

        ''' <summary>
        ''' Columns are indexed (I, J, K) with K as the level. Each column names the one under it
        ''' through Bot_ColIndexI/J/K, and a negative Bot_ColIndexK sends its load into the footing
        ''' grid.
        ''' </summary>
        Public Columns(,,) As Column
        ''' <summary>
        ''' Footing grid whose outer ring gives GeneratePerimeterNodes its points; Pressures holds
        ''' one summed force per stage.
        ''' </summary>
        Public Foot(,) As FootingModule.Footing
        Public Beams() As Beam2
        Public Walls() As Wall2
        Public Soil As PathDetection.PathShape

        ''' <summary>
        ''' GenerateBuildingMat rebuilds this from scratch, and AddStage extends its per-stage
        ''' arrays.
        ''' </summary>
        Public BaseArea As UniformSurchargeTools.UniformSurcharge

        Public Const ModeNone As Integer = 0
        Public Const IndexSecond As Integer = 1
        Public Const IndexMiddle As Integer = 2
        Public Const Dimension As Integer = 3

#Region "Public Functions"
        ''' <summary>
        ''' Draws Name above the building top (GradeEL + Height), positioned from LabelX or from X0
        ''' and Xwidth. The text is red when the building is active at Stage and light gray
        ''' otherwise.
        ''' </summary>
        Public Sub Draw_Name2D(ByRef Stage As Integer, ByRef Gr As Graphics, ByRef Graph As GraphDrawing2.GraphSettings, ByRef ScaleX As Double, ByRef ScaleY As Double, ByRef OffsetX As Integer, ByRef OffsetY As Integer, ByRef CheckVisible As Boolean, ByVal UseLabelX As Boolean, ByRef LabelX As Double)
            ' When CheckVisible is set, nothing is drawn if the top elevation falls outside
            ' Graph.Ymin to Graph.Ymax.
            If Not CheckVisible OrElse Not (GradeEL + Height > Graph.Ymax Or GradeEL + Height < Graph.Ymin) Then
                Dim PosX, PosY As Integer
                Dim NameFont As New Font(TextDecoder.Decode("", 59794), BinaryResources.GetFloat(5), FontStyle.Bold)
                Dim NameBrush As New SolidBrush(Color.Red)
                If UseLabelX Then
                    PosX = CInt(OffsetX + (LabelX - Graph.Xmin) * ScaleX)
                Else
                    PosX = CInt(OffsetX + (X0 - Xwidth / BinaryResources.GetDouble(11) - Graph.Xmin) * ScaleX)
                End If
                ' Screen y grows downward, so elevation is measured from Ymax. With Ymax 10, top
                ' at 8, ScaleY 5 and OffsetY 20, the label sits at 30 pixels before the stored
                ' offset is subtracted.
                PosY = CInt(OffsetY + (Graph.Ymax - (GradeEL + Height)) * ScaleY - BinaryResources.GetDouble(96))
                If Not IsActive(Stage) Then
                    NameBrush.Color = Color.LightGray
                End If
                Dim LabelText As String = Name
                Try
                    Dim TextSize As SizeF = Gr.MeasureString(LabelText, NameFont)
                    ' Shifts the label left in proportion to its measured width, so PosX marks a
                    ' point inside the text rather than its left edge.
                    PosX = CInt(PosX - TextSize.Width / BinaryResources.GetFloat(2))
                    Gr.DrawString(LabelText, NameFont, NameBrush, PosX, PosY)
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Draws the building outline as a light gray dashed rectangle from X0 - Xwidth to X0, with
        ''' its top edge at GradeEL + Height.
        ''' </summary>
        Public Sub Draw_BuildingDeactivated(ByRef Stage As Integer, ByRef Gr As Graphics, ByRef Graph As GraphDrawing2.GraphSettings, ByRef ScaleX As Double, ByRef ScaleY As Double, ByRef OffsetX As Integer, ByRef OffsetY As Integer, ByRef CheckVisible As Boolean)
            Dim RectX, RectY, RectWidth, RectHeight As Integer
            Dim OutlinePen As Pen
            Dim PixelHeight As Double
            If Not CheckVisible OrElse Not (GradeEL + Height > Graph.Ymax Or GradeEL + Height < Graph.Ymin) Then
                OutlinePen = New Pen(Color.LightGray)
                OutlinePen.Width = BinaryResources.GetFloat(0)
                OutlinePen.DashStyle = CType(BinaryResources.GetInt(2), Drawing2D.DashStyle)
                RectX = CInt(OffsetX + (X0 - Xwidth - Graph.Xmin) * ScaleX)
                RectY = CInt(OffsetY + (Graph.Ymax - (GradeEL + Height)) * ScaleY)
                RectWidth = CInt(Xwidth * ScaleX)
                ' PixelHeight starts at zero, so Height counts only when there are floors and
                ' BasementHeight only when there are basements. Height 30, BasementHeight 6 and
                ' ScaleY 2 give 72 pixels, and a building with neither draws a flat line.
                If nFloors > 0 Then
                    PixelHeight = Height * ScaleY
                End If
                If nBasement > 0 Then
                    PixelHeight += BasementHeight * ScaleY
                End If
                RectHeight = CInt(PixelHeight)
                Gr.DrawRectangle(OutlinePen, RectX, RectY, RectWidth, RectHeight)
            End If
        End Sub

        ''' <summary>
        ''' Sets the Stage entry of every footing pressure, column top and bottom load, and beam
        ''' restraint to one stored value. Each group has its own Try, so an exception in one group,
        ''' such as an array that is Nothing, still lets the later groups reset.
        ''' </summary>
        Public Sub Reset_BuildingLoads(ByRef Stage As Integer)
            Dim i, j, K, I_upperbound, j_upperbound As Integer
            Try
                I_upperbound = Foot.GetUpperBound(0)
                j_upperbound = Foot.GetUpperBound(1)
                For i = 0 To I_upperbound
                    For j = 0 To j_upperbound
                        Foot(i, j).Pressures(Stage) = BinaryResources.GetDouble(8)
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                I_upperbound = Columns.GetUpperBound(0)
                j_upperbound = Columns.GetUpperBound(1)
                For K = 0 To Columns.GetUpperBound(2)
                    For i = 0 To I_upperbound
                        For j = 0 To j_upperbound
                            Columns(i, j, K).TopPoints(Stage) = BinaryResources.GetDouble(8)
                            Columns(i, j, K).BottomPoints(Stage) = BinaryResources.GetDouble(8)
                        Next
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                I_upperbound = Beams.GetUpperBound(0)
                For i = 0 To I_upperbound
                    Beams(i).StartRestraints(Stage) = BinaryResources.GetDouble(8)
                    Beams(i).EndRestraints(Stage) = BinaryResources.GetDouble(8)
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The loads of the building at a stage, from the top down: each floor panel's weight (dead and live,
        ''' CALC_BuildingFloorWeight) shared equally by the columns whose tops stand at its corners (a panel at
        ''' the base goes to the footings under its corners), each beam's weight and each wall's shared by its
        ''' two ends, and each column carrying its top load and its own weight down to the column or footing
        ''' under it. Foot.Pressures holds the resulting force on each footing.
        ''' </summary>
        Public Sub CALC_BuildingLoads(ByVal Stage As Integer, ByVal IsFirstStage As Boolean, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef LS As CountryLookup.ProjectModel)
            ' This must come first because every step below adds with +=, so loads from an earlier
            ' run at the same stage would otherwise pile up.
            Reset_BuildingLoads(Stage)
            If Floors IsNot Nothing Then
                ' For Each over the three-dimensional array visits every panel whatever its
                ' indices; panels without an outline are skipped.
                For Each flr As Floor In Floors
                    If flr Is Nothing OrElse flr.XCoords Is Nothing Then Continue For
                    Dim DL, LL As Double
                    Dim W As Double = CALC_BuildingFloorWeight(Stage, flr, DL, LL, StageActive(flr.IsActive, Stage))
                    If W = 0 Then Continue For
                    Dim n As Integer = flr.XCoords.GetUpperBound(0) + 1
                    ' A closed outline repeats its first corner at the end, and dropping that
                    ' repeat keeps the corner from getting two shares. Five coordinates whose last
                    ' equals the first give n = 4, so each corner gets W/4.
                    If n > 1 AndAlso flr.XCoords(n - 1) = flr.XCoords(0) AndAlso flr.YCoords(n - 1) = flr.YCoords(0) Then n -= 1
                    For c As Integer = 0 To n - 1
                        AddLoadAt(Stage, flr.XCoords(c), flr.YCoords(c), flr.Elevation, W / n)
                    Next
                Next
            End If
            If Beams IsNot Nothing Then
                For Each bm As Beam2 In Beams
                    If bm Is Nothing Then Continue For
                    Dim W As Double = CALC_BuildingBeamWeight(Stage, bm, StageActive(bm.IsActive, Stage))
                    If W = 0 Then Continue For
                    ' Each end carries half the beam weight, which is recorded on the beam and
                    ' also passed to the column top or footing at that end.
                    bm.StartRestraints(Stage) = W / 2
                    bm.EndRestraints(Stage) = W / 2
                    AddLoadAt(Stage, bm.StartX, bm.StartY, bm.StartZ, W / 2)
                    AddLoadAt(Stage, bm.EndX, bm.EndY, bm.EndZ, W / 2)
                Next
            End If
            If Walls IsNot Nothing Then
                For Each wl As Wall2 In Walls
                    If wl Is Nothing Then Continue For
                    Dim W As Double = CALC_BuildingWallWeight(Stage, wl, StageActive(wl.IsActive, Stage))
                    If W = 0 Then Continue For
                    ' Walls skip the column search and go straight to the nearest footing at each
                    ' end.
                    AddLoadToFooting(Stage, wl.StartX, wl.StartY, W / 2)
                    AddLoadToFooting(Stage, wl.EndX, wl.EndY, W / 2)
                Next
            End If
            ' Floor, beam and wall loads that already reached the footings stay there when there
            ' are no columns.
            If Columns Is Nothing Then Exit Sub
            ' Levels run from the highest K down, so each column's TopPoints already holds
            ' everything passed down from above before its bottom load is worked out. For example,
            ' a top column with 40 on its top and own weight 5 hands 45 to the column under it.
            For K As Integer = Columns.GetUpperBound(2) To 0 Step -1
                For I As Integer = 0 To Columns.GetUpperBound(0)
                    For J As Integer = 0 To Columns.GetUpperBound(1)
                        Dim col As Column = Columns(I, J, K)
                        If col Is Nothing Then Continue For
                        col.BottomPoints(Stage) = col.TopPoints(Stage) + CALC_BuildingColumnWeight(Stage, col, StageActive(col.IsActive, Stage))
                        ' The load goes into the footing grid when no column lies below, or when
                        ' the column is flagged as footing-supported at this stage.
                        If col.Bot_ColIndexK < 0 OrElse StageActive(col.IsSupportedOnFooting, Stage) Then
                            ' Math.Min clamps the column's indices to the footing grid and the
                            ' stage to the Pressures bounds, so out-of-range values fall on the
                            ' last row, column or stage.
                            Dim ft As FootingModule.Footing = Foot(Math.Min(col.Bot_ColIndexI, Foot.GetUpperBound(0)), Math.Min(col.Bot_ColIndexJ, Foot.GetUpperBound(1)))
                            If ft IsNot Nothing Then ft.Pressures(Math.Min(Stage, ft.Pressures.GetUpperBound(0))) += col.BottomPoints(Stage)
                        Else
                            Dim below As Column = Columns(col.Bot_ColIndexI, col.Bot_ColIndexJ, col.Bot_ColIndexK)
                            If below IsNot Nothing Then below.TopPoints(Stage) += col.BottomPoints(Stage)
                        End If
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' A missing or empty flag array counts as active, and a stage past the last flag reuses
        ''' the last one. For example, flags {True, False} at stage 5 give False.
        ''' </summary>
        Private Shared Function StageActive(ByRef flags() As Boolean, ByVal Stage As Integer) As Boolean
            If flags Is Nothing OrElse flags.Length = 0 Then Return True
            Return flags(Math.Min(Stage, flags.GetUpperBound(0)))
        End Function
        ' A load at (x, y, z): to the column whose top stands there (the nearest in height, within half its
        ' length), else to the footing under that point.
        Private Sub AddLoadAt(ByVal Stage As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal load As Double)
            Const tol As Double = 0.01
            Dim best As Column = Nothing
            Dim bestD As Double = Double.MaxValue
            If Columns IsNot Nothing Then
                For Each col As Column In Columns
                    If col Is Nothing Then Continue For
                    If Math.Abs(col.TopX - x) > tol Or Math.Abs(col.TopY - y) > tol Then Continue For
                    Dim d As Double = Math.Abs(col.TopZ - z)
                    ' A column running from z 6 to z 10 takes a load at z 9 (gap 1, limit 2) but
                    ' not one at z 7 (gap 3), which then goes to a footing.
                    If d < bestD And d <= 0.5 * Math.Abs(col.TopZ - col.BottomZ) Then
                        bestD = d
                        best = col
                    End If
                Next
            End If
            If best IsNot Nothing Then
                best.TopPoints(Stage) += load
            Else
                AddLoadToFooting(Stage, x, y, load)
            End If
        End Sub
        ' A load to the footing nearest to (x, y) in plan.
        Private Sub AddLoadToFooting(ByVal Stage As Integer, ByVal x As Double, ByVal y As Double, ByVal load As Double)
            If Foot Is Nothing Then Exit Sub
            Dim best As FootingModule.Footing = Nothing
            Dim bestD As Double = Double.MaxValue
            For Each ft As FootingModule.Footing In Foot
                If ft Is Nothing Then Continue For
                ' Squared distance is enough for ranking. The strict < keeps the first footing met
                ' on ties, and if every footing is Nothing the load is recorded nowhere.
                Dim d As Double = (ft.CenterX - x) ^ 2 + (ft.CenterY - y) ^ 2
                If d < bestD Then
                    bestD = d
                    best = ft
                End If
            Next
            If best IsNot Nothing Then best.Pressures(Math.Min(Stage, best.Pressures.GetUpperBound(0))) += load
        End Sub
        ''' <summary>
        ''' The building's base as one uniform surcharge over its footprint (x from X0 - Xwidth to X0, y from
        ''' Y0 to Y0 + Ywidth, as the footings are laid out) at the base of the basement: at every stage the
        ''' total of the footing loads over the footprint area.
        ''' </summary>
        Public Sub GenerateBuildingMat(ByVal IsPerm As Boolean, ByRef LS As CountryLookup.ProjectModel)
            Dim n As Integer = 0
            ' n is the last stage index, so stages 0 to n are filled; with no IsActive array, only
            ' stage 0 is filled.
            If IsActive IsNot Nothing Then n = IsActive.GetUpperBound(0)
            Dim zBase As Double = GradeEL - BasementHeight
            BaseArea = New UniformSurchargeTools.UniformSurcharge(0, n, X0 - Xwidth / 2, Y0 + Ywidth / 2, zBase, 0, 0, Name)
            ' The corners run (X0, Y0), (X0, Y0 + Ywidth), (X0 - Xwidth, Y0 + Ywidth), (X0 -
            ' Xwidth, Y0), tracing the footprint rectangle in order.
            BaseArea.X = {X0, X0, X0 - Xwidth, X0 - Xwidth}
            BaseArea.Y = {Y0, Y0 + Ywidth, Y0 + Ywidth, Y0}
            BaseArea.IsPerm = IsPerm
            Dim area As Double = Xwidth * Ywidth
            For s As Integer = 0 To n
                BaseArea.IsActive(s) = StageActive(IsActive, s)
                Dim total As Double = 0
                If Foot IsNot Nothing Then
                    For Each ft As FootingModule.Footing In Foot
                        If ft IsNot Nothing AndAlso ft.Pressures IsNot Nothing Then total += ft.Pressures(Math.Min(s, ft.Pressures.GetUpperBound(0)))
                    Next
                End If
                ' A total of 1200 over a 10 by 12 footprint gives 10 per unit area. A zero or
                ' negative area leaves the stage's load value as the constructor set it.
                If area > 0 Then BaseArea.LoadValues(s) = total / area
            Next
        End Sub

        ''' <summary>
        ''' Works out effective vertical stress at the building base at both x edges and turns it
        ''' into one load over the footprint. It then passes that load, as a negative pressure on a
        ''' temporary rectangular footing, to the wall calculation for this stage.
        ''' </summary>
        Public Sub CALC_BuildingReliefLoad(ByRef Stage As Integer, ByRef Wall As WallAnalysis.RetainingWall, ByRef Stages As StageListHelpers.StageSettings, ByRef Borehole As BoringHelpers.Boring, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef Method As Integer, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Design As SummaryTableBuilder.DesignSection, ByRef Solver As WallAnalysis.WallSolver, ByRef Log As FileUtilities.LogFile, ByRef LS As CountryLookup.ProjectModel)
            Dim BaseZ As Double
            ' The base is the basement floor when there are basements, otherwise FloorTBase below
            ' grade.
            If nBasement > 0 Then
                BaseZ = GradeEL - BasementHeight
            Else
                BaseZ = GradeEL - FloorTBase
            End If
            Dim XRight As Double = X0
            Dim XLeft As Double = X0 - Xwidth
            Dim StressRight, StressLeft, WaterRight, WaterLeft As Double
            ' Both edges start from the stage water level at the wall's x. A custom surface, when
            ' enabled and readable, replaces that level with its own height at each edge.
            Dim SurfaceRight As Double = FlowBoundaryHelpers.Y_water(Stages.WaterData, Wall.X)
            Dim SurfaceLeft As Double = SurfaceRight
            Dim ReliefLoad As Double
            Dim ReliefFooting As FootingModule.Footing
            Try
                If Options.UseWaterLine Then
                    SurfaceRight = Options.CustomSurface.Y_Surface(XRight)
                    SurfaceLeft = Options.CustomSurface.Y_Surface(XLeft)
                End If
            Catch ex As Exception
            End Try
            WaterRight = FlowBoundaryHelpers.Water_UatXYZ(Stage, Options, Stages, Stages, XRight, BaseZ, Wall.Y, Method, Design.ProjectInfo, Design)
            WaterLeft = FlowBoundaryHelpers.Water_UatXYZ(Stage, Options, Stages, Stages, XLeft, BaseZ, Wall.Y, Method, Design.ProjectInfo, Design)
            StressRight = SurfaceCalculations.SVE(Stage, XRight, BaseZ, SurfaceRight, WaterRight, Borehole, True, Method, Soils, Design, False, Design.UseCustomLineMode, SoilCodeDefaults.Columns(0), False, LS)
            StressLeft = SurfaceCalculations.SVE(Stage, XLeft, BaseZ, SurfaceLeft, WaterLeft, Borehole, True, Method, Soils, Design, False, Design.UseCustomLineMode, SoilCodeDefaults.Columns(0), False, LS)
            ' The load is a stored factor times the sum of the two edge stresses times the
            ' footprint area Xwidth × Ywidth.
            ReliefLoad = BinaryResources.GetDouble(17) * (StressRight + StressLeft) * Ywidth * Xwidth
            ReliefFooting = New FootingModule.Footing(False)
            ReliefFooting.Shape = 0
            ReliefFooting.BaseWidthX = Xwidth
            ReliefFooting.BaseWidthY = Ywidth
            ' These arrays end at Stage, so only that entry is set and earlier entries keep
            ' default values.
            ReDim ReliefFooting.IsActive(Stage)
            ReDim ReliefFooting.Pressures(Stage)
            ReDim ReliefFooting.AverageLoad(Stage)
            ReDim ReliefFooting.TreatAsPointLoad(Stage)
            ReliefFooting.Depth2 = Wall.WallWidth()
            ReliefFooting.DepthX = ReliefFooting.BaseWidthX / BinaryResources.GetDouble(85)
            ReliefFooting.DepthY = ReliefFooting.BaseWidthY / BinaryResources.GetDouble(85)
            ReliefFooting.Eccentricity2 = BinaryResources.GetDouble(11)
            ReliefFooting.CenterX = (XRight + XLeft) / BinaryResources.GetDouble(11)
            ReliefFooting.CenterY = Ywidth / BinaryResources.GetDouble(11) + Y0
            ReliefFooting.BaseElevation = BaseZ
            ' Stored as a negative value, opposite in sign to the footing loads that
            ' CALC_BuildingLoads collects.
            ReliefFooting.Pressures(Stage) = -ReliefLoad
            ReliefFooting.IsActive(Stage) = True
            Try
                SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall(ReliefFooting, Stage, Stages, Solver, True, Design, BinaryResources.GetDouble(9), Log, LS)
            Catch ex As Exception
                MsgBox(ex.ToString, 0, UnitConversions.AppTitle & TextDecoder.Decode("", 58494))
            End Try
        End Sub

        ''' <summary>
        ''' Recomputes the load chain for each stage from 0 to ForStageNumber in order, then
        ''' rebuilds BaseArea, which needs the footing pressures those runs leave behind.
        ''' </summary>
        Public Sub Calc_LoadsGenMat(ByRef LS As CountryLookup.ProjectModel, ByRef ForStageNumber As Integer, ByRef Info As ProjectInfoHelper.ProjectInfo2, Optional ByVal ResetLoads As Boolean = False)
            If ResetLoads Then
                Reset_BuildingLoads(ForStageNumber)
            End If
            Dim i As Integer
            Dim IsFirstStage As Boolean
            For i = 0 To ForStageNumber
                If i = 0 Then
                    IsFirstStage = True
                End If
                CALC_BuildingLoads(i, IsFirstStage, Info, LS)
            Next
            GenerateBuildingMat(True, LS)
        End Sub

        ''' <summary>
        ''' AddStage
        ''' </summary>
        Public Sub AddStage(ByVal ForStageNumber As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LS As CountryLookup.ProjectModel)
            ' Preserve keeps the existing flags, and the new slot starts False.
            ReDim Preserve IsActive(ForStageNumber)

            Dim i, j, K, exit1 As Object, I_upperbound, j_upperbound, k_upperbound As Integer
            Try

                I_upperbound = Foot.GetUpperBound(0)
                j_upperbound = Foot.GetUpperBound(1)
                For i = 0 To I_upperbound
                    For j = 0 To j_upperbound
                        Foot(i, j).Add_Stage(designSection)
                    Next
                Next
            Catch ex As Exception
                MsgBox(ex.ToString, 0, UnitConversions.AppTitle + TextDecoder.Decode("", 58987))
            End Try

            Try
                ' The new stage copies the previous stage's activity, load value and elevation.
                ReDim Preserve BaseArea.IsActive(ForStageNumber)
                ReDim Preserve BaseArea.LoadValues(ForStageNumber)
                ReDim Preserve BaseArea.Z(ForStageNumber)
                BaseArea.IsActive(ForStageNumber) = BaseArea.IsActive(ForStageNumber - 1)
                BaseArea.LoadValues(ForStageNumber) = BaseArea.LoadValues(ForStageNumber - 1)
                BaseArea.Z(ForStageNumber) = BaseArea.Z(ForStageNumber - 1)
            Catch ex As Exception
            End Try


            Try
                I_upperbound = Floors.GetUpperBound(0)
                j_upperbound = Floors.GetUpperBound(1)
                k_upperbound = Floors.GetUpperBound(2)
                For K = 0 To k_upperbound
                    For i = 0 To I_upperbound
                        For j = 0 To j_upperbound

                            Try
                                ' The floor's last vertex index sizes its per-stage arrays, and a
                                ' floor with no coordinates falls back to a stored count.
                                exit1 = Me.Floors(i, j, K).XCoords.GetUpperBound(0)
                            Catch ex As Exception
                                exit1 = BinaryResources.GetInt(2)
                            End Try
                            Me.Floors(i, j, K).Redim_ForStages(ForStageNumber, exit1)
                        Next
                    Next
                Next

            Catch ex As Exception
            End Try

            Try
                I_upperbound = Columns.GetUpperBound(0)
                j_upperbound = Columns.GetUpperBound(1)
                k_upperbound = Columns.GetUpperBound(2)
                For K = 0 To k_upperbound
                    For i = 0 To I_upperbound
                        For j = 0 To j_upperbound
                            Me.Columns(i, j, K).Redim_ForStages(ForStageNumber)
                        Next
                    Next
                Next

            Catch ex As Exception
            End Try


            Try
                I_upperbound = Beams.GetUpperBound(0)
                For i = 0 To I_upperbound
                    Try
                        ' Beams without SupportsItems are sized with 0.
                        exit1 = Me.Beams(i).SupportsItems.GetUpperBound(0)
                    Catch ex As Exception
                        exit1 = 0
                    End Try
                    Me.Beams(i).Redim_ForStages(ForStageNumber, exit1)
                Next
            Catch ex As Exception
            End Try

            Try
                I_upperbound = Me.Walls.GetUpperBound(0)
                For i = 0 To I_upperbound
                    ' Walls have only a per-stage activity flag to extend.
                    ReDim Preserve Walls(i).IsActive(ForStageNumber)

                Next
            Catch ex As Exception
            End Try

            Try
                ' This runs last, once every part has room for the new stage, so the copy has
                ' somewhere to land.
                CopyStage(ForStageNumber - 1, ForStageNumber, designSection, LS)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Inserisce un intero stage all'interno di una struttura e riaggiorna tutti gli indici successivi
        ''' </summary>
        Public Sub InsertStage(ByRef ForStageNumber As Integer, ByRef AfterStageNumber As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LS As CountryLookup.ProjectModel)

            Dim i As Integer

            ' When the two indices are equal, one stage is simply appended after AfterStageNumber.
            If ForStageNumber = AfterStageNumber Then
                AddStage(AfterStageNumber + 1, designSection, LS)
                Exit Sub
            End If

            AddStage(AfterStageNumber + 1, designSection, LS)

            ' The descending order copies each stage before it is overwritten, shifting stages
            ' ForStageNumber to AfterStageNumber one slot later. With ForStageNumber 2 and
            ' AfterStageNumber 4, AddStage fills 5 from 4, then 3 goes to 4 and 2 to 3, so slots 2
            ' and 3 both hold the old stage 2.
            For i = AfterStageNumber To ForStageNumber + 1 Step -1
                CopyStage(i - 1, i, designSection, LS)
            Next

        End Sub

        Public Sub InsertStage(ByVal ForStageNumber As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LS As CountryLookup.ProjectModel)
            ' Read before any stage is added, so it names the last stage that existed on entry. A
            ' stage is appended only while the building has fewer stages than designSection
            ' reports.
            Dim BaseUpperBound As Integer = IsActive.GetUpperBound(0), i As Integer


            Try
                If IsActive.GetUpperBound(0) < designSection.GetNumberOfStages Then
                    AddStage(BaseUpperBound + 1, designSection, LS)
                End If
            Catch ex As Exception

            End Try


            For i = BaseUpperBound To ForStageNumber + 1
                CopyStage(i - 1, i, designSection, LS)
            Next

        End Sub


        ''' <summary>
        ''' La funzione ha il compito di fornire i punti estremi dell'edificio contornando il perimetro esterno
        ''' quindi passando per i vertici dei plinti ordinati in senso orario (o antiorario a seconda delle preferenze)
        ''' </summary>
        ''' <param name="RelativeCoordinates">La variabile di input gestisce la scelta tra il fornire le corrdinate relative o quelle assolute.
        ''' Le coordinate relative hanno l'origine nell'angolo in basso a sinistra del perimetro dell'edificio</param>
        Public Function GeneratePerimeterNodes(Optional ByVal RelativeCoordinates As Boolean = True) As List(Of Vertex)
            Dim Vertexes As New List(Of Vertex)
            Dim NAreas As Integer = Foot.GetUpperBound(0)
            Dim nNodesArea As Integer = Foot.GetUpperBound(1)
            ' This is the perimeter size of the footing grid. A 3 by 3 grid (upper bounds 2 and 2)
            ' has 8 ring footings, and nNodes = 7 gives arrays 0 to 7.
            Dim nNodes As Integer = NAreas * 2 + nNodesArea * 2 - 1
            Dim NodeX(nNodes), NodeY(nNodes) As Double
            Dim i As Integer, j As Integer, k As Integer


            i = -1

            ' The four loops walk the ring: along the first index at second index 0, then up the
            ' second index at the last first index. They come back along the first index at the
            ' last second index, then down to second index 1, so the starting corner is not
            ' repeated; the points are footing centres.
            For j = 0 To NAreas
                i += 1
                NodeX(i) = Foot(j, 0).CenterX
                NodeY(i) = Foot(j, 0).CenterY
            Next

            For j = 1 To nNodesArea
                i += 1
                NodeX(i) = Foot(NAreas, j).CenterX
                NodeY(i) = Foot(NAreas, j).CenterY
            Next

            For j = NAreas - 1 To 0 Step -1
                i += 1
                NodeX(i) = Foot(j, nNodesArea).CenterX
                NodeY(i) = Foot(j, nNodesArea).CenterY
            Next

            For j = nNodesArea - 1 To 1 Step -1
                i += 1
                NodeX(i) = Foot(0, j).CenterX
                NodeY(i) = Foot(0, j).CenterY
            Next


            If RelativeCoordinates Then

                ' Subtracts the reference node's x and y from every filled point (i is the last
                ' filled index), so that node becomes the origin.
                Dim Reference As Vertex = Me.GetBottomLeftReferenceNode
                For k = 0 To i
                    NodeX(k) -= Reference.x
                    NodeY(k) -= Reference.y
                Next

            End If

            For k = 0 To i
                Vertexes.Add(New Vertex(NodeX(k), NodeY(k)))
            Next

            Return Vertexes
        End Function

#End Region

    End Class

End Module
