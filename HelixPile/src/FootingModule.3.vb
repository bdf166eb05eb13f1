Imports System.Drawing.Drawing2D
Imports System.Math

Partial Module FootingModule
    Partial Public Class Footing
        Public id As Integer
        Public MaterialType As Integer = 0


        Public Piles As New List(Of FootingPile)
        Public RES As New DeformationPlotHelpers.PileCapResults
        Public LoadType As Integer = 0
        Public MyLoads As New List(Of Loads.LoadGroup)
        Public LateralGroupMode As Integer = FirstPhase
        Public VerticalGroupMode As Integer = FirstPhase


        Public TreatAsPileRaft As Boolean

        Public Const PileRaftPileMethodLinear As Integer = 0, PileRaftPileMethodNonlinear As Integer = 1

        Public PileRaftSoilSpringMethod As Integer = PileRaftPileMethodLinear
        Public PileRaftLateralResMethod As Integer = PileRaftPileMethodLinear

        Public SlabSprings As New List(Of HelixPile.slabSpring)
        Public RestrainSlabSprings As New List(Of HelixPile.slabSpring)

        Public SoilProfile As PileSlabAnalysis.SlabPileModel
        Public PileSprings As New List(Of DeformationPlotHelpers.DeformationPlot)
        Public PileSpringGroups As New List(Of List(Of DeformationPlotHelpers.DeformationPlot))
        Public FeSlabs As New List(Of HelixPile.FEslab3D)
        Public ShellCoordinators As New List(Of HelixPile.shellResultsCoordinator)
        Public DeformModels As New List(Of DeformationPlotHelpers.PileGraphicsData)

        Public UserPerimeter As New SurfaceLineModule.SurfaceLine
        Public MyAreaLoads As New List(Of AreaLoads.AreaLoad)

        Public MyLinearLoads As New List(Of LinearLoadModule.LinearLoad)
        Private GraphicsObjects As New List(Of HelixPile.GraphicsObjectInt)
        Private TextLabels As New List(Of HelixPile.text3D)

        Private SectionGraphics As New List(Of HelixPile.GraphicsObjectInt)
        Private SymbolGraphics As New List(Of HelixPile.GraphicsObjectInt)
        Private OutlineGraphics As New List(Of HelixPile.GraphicsObjectInt)
        Public SlabStrips As New List(Of StripModel.SlabStrip)

        Public SlabDesignData As New StripModel.PreferredReinforcements

        Public TreatAsSlab As Boolean = True
        Public Shared ShowMainRebar As Boolean = False
        Public Shared ShowSecondaryRebar As Boolean = False
        Public Shared ShowBotRebarNames As Boolean = True
        Public Shared ShowDimensions As Boolean = False
        Public Shared AutoScaleLoads As Boolean = False
        Public ExtraDepth As Double = 0
        Public SecondaryMoment As Double = 0
        Public SlabOffsetZ As Double = 0

        Public PunchingShearData As StripModel.SummaryTableBuilder = New StripModel.SummaryTableBuilder
        Public SteelMatIndex As Integer = 0

        Public UseSideWalls As Boolean = False
        Public Hwalls As Double = 0.25
        Public Twalls As Double = 2.0
        Public FootingLinks As New List(Of FootingLink)
        Public SectionStations() As Double

        Public Sub New(initialize As Boolean)
            Name = ""
            TAG = ""
        End Sub

        Public Function GetSideWallElevationTOP() As Double
            If Not UseSideWalls Then
                Return BaseElevation + Thickness
            Else
                If Hwalls >= 0.0 Then
                    Return BaseElevation + Thickness + Hwalls
                Else
                    Return BaseElevation + Thickness
                End If
            End If
        End Function
        Public Function GetSideWallElevationBOTTOM() As Double
            If Not UseSideWalls Then
                Return BaseElevation
            Else
                If Hwalls >= 0.0 Then
                    Return BaseElevation
                Else
                    Return BaseElevation - Hwalls
                End If
            End If
        End Function

        Public Sub Draw(ByRef g As Graphics, ByRef P As GraphDrawing2.GraphSettings, StratumIndex As Integer, LeftMargin As Double, TopMargin As Double, ByRef TicksAndBoxes As ProjectInfoHelper.ProjectInfo2, ByRef CriticalFailure As Boolean, ByRef cum_HstaticWl As Double, ByRef cum_Hdynamic As Double, Show_SideWall As Boolean, ByRef SettingsLimits As SummaryTableBuilder.DesignSection)
            Dim FootingThickness, FL, FW, PlotLeft, PlotTop, BarTop As Integer
            Dim BarWidth, BarHeight As Integer

            Dim BluePen As New Pen(Color.Black)
            BluePen.Width = BinaryResources.GetFloat(0)

            Dim ArialFontBoundary As New Font("Arial Unicode MS", BinaryResources.GetFloat(5), FontStyle.Regular)

            Dim TextBrush As New SolidBrush(Color.Black)
            Dim FootingBrush As New SolidBrush(Color.Black)

            '---------------Local Integration Variables----------------
            Dim kk As Double = P.XScale
            Dim ik As Double = P.YScale
            Dim ToleranceInMeters As Double

            Dim StressText As String
            Dim WidthOFF As Double

            Dim XIntercepts As New List(Of Double)
            ' Half the sum of the two cumulative heights gives the elevation at which the footing
            ' outline is cut. If the cut meets no edge, the method returns before drawing
            ' anything, including the name, load text and area loads.
            ToleranceInMeters = 0.5 * (cum_Hdynamic + cum_HstaticWl)

            XIntercepts = ReturnListOfIntersectsAtY(ToleranceInMeters)
            If XIntercepts.Count = 0 Then
                Return
            End If

            ' Screen y grows downward, so each elevation is subtracted from P.Ymax before scaling.
            ' For example, TopMargin 20, Ymax 15, top elevation 11 and ik 10 give 20 + 4·10 = 60
            ' px.
            FootingThickness = CType(TopMargin + (P.Ymax - (Me.BaseElevation + Me.Thickness)) * ik, Integer)
            PlotLeft = CType(LeftMargin + ((Me.CenterX - Me.BaseWidthX / 2.0) - P.Xmin) * kk, Integer)
            ' Screen y of the footing base. It sits below FootingThickness on screen because the
            ' base elevation is lower.
            PlotTop = CType(TopMargin + (P.Ymax - Me.BaseElevation) * ik, Integer)
            FL = CType(LeftMargin + ((Me.CenterX + Me.BaseWidthX / 2.0) - P.Xmin) * kk, Integer)
            FW = Max(CType(Me.BaseWidthX * kk, Integer), BinaryResources.GetInt(16))
            ' Width of the rotated plan projected onto the section's X axis, |Bx·cosθ + By·sinθ|.
            ' With THETA 0 this is just BaseWidthX.
            WidthOFF = Abs(Me.BaseWidthX * Cos(Me.THETA * Math.PI / 180) + Me.BaseWidthY * Sin(Me.THETA * Math.PI / 180))
            BarWidth = 4
            ' The bar width scales the projected width by a resource factor but never drops below
            ' 4 px.
            BarWidth = CType(Max(BarWidth, BinaryResources.GetDouble(82) * WidthOFF * kk), Integer)

            ' The bar stands on the footing top and reaches Length above it. BarHeight is that
            ' same Length in pixels.
            BarTop = CType(TopMargin + (P.Ymax - (Me.BaseElevation + Me.Thickness + Me.Length)) * ik, Integer)
            ' PlotLeft is reused here so that the bar is centred horizontally on CenterX.
            PlotLeft = CType(LeftMargin + (Me.CenterX - P.Xmin) * kk - BarWidth / 2.0, Integer)
            BarHeight = CType(Length * ik, Integer)

            ' These are the inactive-stage colours: light gray fill, gray dashed outline and gray
            ' text. They are switched to black, solid and red only when the footing is active in
            ' the stratum.
            FootingBrush.Color = Color.LightGray
            BluePen.DashStyle = DashStyle.Dash
            BluePen.Color = Color.Gray
            TextBrush.Color = Color.LightGray

            Dim mpath As New GraphicsPath

            Dim ExcludeSideWallPrint As Boolean = False

            ' The plain slab outline is replaced by a wall outline only when side walls are on and
            ' their height is non-zero.
            If UseSideWalls And Hwalls <> 0.0 Then
                ExcludeSideWallPrint = True
            End If

            If ExcludeSideWallPrint = False Then
                ' Intercepts are taken in entry/exit pairs, so the list must hold an even number
                ' of values. Each pair becomes one closed rectangle from the footing top down to
                ' the base.
                For k As Integer = 0 To XIntercepts.Count - 1 Step 2
                    Dim MPath2 As New GraphicsPath
                    Dim a As Integer = CType(LeftMargin + ((XIntercepts(k)) - P.Xmin) * kk, Integer)
                    Dim b As Integer = CType(LeftMargin + ((XIntercepts(k + 1)) - P.Xmin) * kk, Integer)
                    ' Three sides are added explicitly; CloseFigure supplies the fourth, the left
                    ' edge back to the start.
                    MPath2.AddLine(a, FootingThickness, b, FootingThickness)
                    MPath2.AddLine(b, FootingThickness, b, PlotTop)
                    MPath2.AddLine(b, PlotTop, a, PlotTop)
                    MPath2.CloseFigure()
                    ' Passing False keeps each figure separate instead of joining it to the
                    ' previous one with a line.
                    mpath.AddPath(MPath2, False)
                Next
            Else
                If (Hwalls >= 0.0) Then

                    ' With Hwalls ≥ 0, walls of width Twalls rise above each end of the slab,
                    ' giving a U shape. For intercepts 0 and 10 with Twalls 2, the walls span 0–2
                    ' and 8–10 and the slab top shows between 2 and 8.
                    Dim SideWallBoundaryThickness As Integer = CType(TopMargin + ((P.Ymax - (BaseElevation + Thickness + Hwalls)) * ik), Integer)
                    'Instead fo drawing rectangles for side walls, we can draw small rectangles starting from top of SideWall which terminate at footing base (footing top!)    
                    For k As Integer = 0 To XIntercepts.Count - 1 Step 2
                        Dim MPath2 As New GraphicsPath
                        Dim a1 As Integer = CType(LeftMargin + ((XIntercepts(k)) - P.Xmin) * kk, Integer)
                        Dim a2 As Integer = CType(LeftMargin + ((XIntercepts(k) + Twalls - P.Xmin) * kk), Integer)
                        Dim b2 As Integer = CType(LeftMargin + ((XIntercepts(k + 1) - Twalls - P.Xmin) * kk), Integer)
                        Dim b1 As Integer = CType(LeftMargin + ((XIntercepts(k + 1) - P.Xmin) * kk), Integer)
                        MPath2.AddLine(a1, PlotTop, a1, SideWallBoundaryThickness)
                        MPath2.AddLine(a1, SideWallBoundaryThickness, a2, SideWallBoundaryThickness)
                        MPath2.AddLine(a2, SideWallBoundaryThickness, a2, FootingThickness)
                        MPath2.AddLine(a2, FootingThickness, b2, FootingThickness)
                        MPath2.AddLine(b2, FootingThickness, b2, SideWallBoundaryThickness)
                        MPath2.AddLine(b2, SideWallBoundaryThickness, b1, SideWallBoundaryThickness)
                        MPath2.AddLine(b1, SideWallBoundaryThickness, b1, PlotTop)
                        MPath2.AddLine(b1, PlotTop, a1, PlotTop)
                        MPath2.CloseFigure()
                        mpath.AddPath(MPath2, False)
                    Next
                Else
                    ' With negative Hwalls, the wall line sits at BaseElevation + Hwalls, below
                    ' the base. The outer Twalls strips run from the footing top down to that
                    ' line. Between a2 and b2 the outline stops at the base.
                    Dim SideWallBoundaryThickness As Integer = CType(TopMargin + ((P.Ymax - (BaseElevation + Hwalls)) * ik), Integer)
                    'Instead fo drawing rectangles for side walls, we can draw small rectangles starting from top of SideWall which terminate at footing base (footing top!)    
                    For k As Integer = 0 To XIntercepts.Count - 1 Step 2
                        Dim MPath2 As New GraphicsPath
                        Dim a1 As Integer = CType(LeftMargin + ((XIntercepts(k)) - P.Xmin) * kk, Integer)
                        Dim a2 As Integer = CType(LeftMargin + ((XIntercepts(k) + Twalls - P.Xmin) * kk), Integer)
                        Dim b2 As Integer = CType(LeftMargin + ((XIntercepts(k + 1) - Twalls - P.Xmin) * kk), Integer)
                        Dim b1 As Integer = CType(LeftMargin + ((XIntercepts(k + 1) - P.Xmin) * kk), Integer)
                        MPath2.AddLine(a1, FootingThickness, a1, SideWallBoundaryThickness)
                        MPath2.AddLine(a1, SideWallBoundaryThickness, a2, SideWallBoundaryThickness)
                        MPath2.AddLine(a2, SideWallBoundaryThickness, a2, PlotTop)
                        MPath2.AddLine(a2, PlotTop, b2, PlotTop)
                        MPath2.AddLine(b2, PlotTop, b2, SideWallBoundaryThickness)
                        MPath2.AddLine(b2, SideWallBoundaryThickness, b1, SideWallBoundaryThickness)
                        MPath2.AddLine(b1, SideWallBoundaryThickness, b1, FootingThickness)
                        MPath2.AddLine(b1, FootingThickness, a1, FootingThickness)
                        MPath2.CloseFigure()
                        mpath.AddPath(MPath2, False)
                    Next
                End If
            End If

            ' Fill and piles are drawn only for a stratum where the footing is active. Any
            ' exception from pile drawing is discarded, so the outline and labels are still drawn
            ' afterwards.
            If IsActive(StratumIndex) Then
                '2) FILL
                g.FillPath(FootingBrush, mpath)
                g.FillRectangle(FootingBrush, PlotLeft, BarTop, BarWidth, BarHeight)
                BluePen.DashStyle = DashStyle.Solid
                BluePen.Color = Color.Black
                TextBrush.Color = Color.Red

                Try
                    ''''''''''''''''''''''''''''''''''''
                    'DRAW SLAB FOUNDATION-SECTIONS CUT
                    ''''''''''''''''''''''''''''''''''''
                    DrawSideViewPiles(g, P, StratumIndex, LeftMargin, TopMargin, TicksAndBoxes, CountryLookup.NonHelicalSections(), CountryLookup.HelicalAnchors(), UnitConversions.ShowGridNumbers, UnitConversions.CutoffDepth, UnitConversions.TitleFont, 0, CriticalFailure, cum_HstaticWl, cum_Hdynamic, Show_SideWall)
                Catch ex As Exception
                End Try
            End If

            ' The outline and bar frame are drawn in every case. They use the dashed gray pen
            ' unless the active branch above switched it.
            g.DrawPath(BluePen, mpath)
            g.DrawRectangle(BluePen, PlotLeft, BarTop, BarWidth, BarHeight)

            ' PlotLeft is reset to the footing centre so the text below is centred by subtracting
            ' half its measured width.
            PlotLeft = CType(LeftMargin + (Me.CenterX - P.Xmin) * kk, Integer)
            Try
                StressText = Name & ":"
                Dim TextLength As SizeF = g.MeasureString(StressText, ArialFontBoundary)
                g.DrawString(StressText, ArialFontBoundary, TextBrush, CSng(PlotLeft - 0.5 * TextLength.Width), CSng(BarTop - BinaryResources.GetInt(68)))
            Catch ex As Exception

            End Try

            ' Only LoadType 0 prints stage loads. Zero components are left out, and if an
            ' exception is thrown, the text built so far is still drawn.
            If Me.LoadType = 0 Then
                StressText = ""
                Try
                    If Not Me.Pressures(StratumIndex) = 0.0 Then
                        ' TicksAndBoxes.Style sets the number of decimals for the pressure.
                        ' Moments and shears use TicksAndBoxes.Flags instead.
                        StressText = Math.Round(Me.Pressures(StratumIndex), TicksAndBoxes.Style)
                        StressText = "" & StressText & CountryLookup.GeneralInfo().b
                    End If
                    ' MomentX is printed with the label My and ShearX with Vy. The Y-direction
                    ' pair is printed as Mx and Vx.
                    If Not Me.MomentX(StratumIndex) = 0.0 Then StressText += ",  My:" & Math.Round(MomentX(StratumIndex), TicksAndBoxes.Flags) & CountryLookup.GeneralInfo().r
                    If Not Me.ShearX(StratumIndex) = 0.0 Then StressText += ", Vy:" & Math.Round(ShearX(StratumIndex), TicksAndBoxes.Flags) & CountryLookup.GeneralInfo().b
                    ' The "(Not assigned)" marker is added once, before the Y-direction values,
                    ' whenever either of them is non-zero.
                    If Me.MomentY(StratumIndex) <> 0.0 Or Me.ShearY(StratumIndex) <> 0.0 Then StressText += ", (Not assigned)"
                    If (Not Me.MomentY(StratumIndex) = 0.0) Then StressText += ", Mx:" & Math.Round(MomentY(StratumIndex), TicksAndBoxes.Flags) & CountryLookup.GeneralInfo().r
                    If (Not Me.ShearY(StratumIndex) = 0.0) Then StressText += ", Vx:" & Math.Round(ShearY(StratumIndex), TicksAndBoxes.Flags) & CountryLookup.GeneralInfo().b
                Catch ex As Exception

                End Try
                Dim textLength2 As SizeF = g.MeasureString(StressText, ArialFontBoundary)
                g.DrawString(StressText, ArialFontBoundary, TextBrush, CSng(PlotLeft - 0.5 * textLength2.Width), CSng(BarTop - BinaryResources.GetInt(23)))
            End If

            ' Area loads are drawn whether or not the footing is active in this stratum.
            DrawFullAreaLoads(g, StratumIndex, LeftMargin, TopMargin, P, TicksAndBoxes, False, UnitConversions.CutoffDepth, ArialFontBoundary, SettingsLimits, True, cum_Hdynamic, cum_HstaticWl)

        End Sub

    End Class

    ''' <summary>
    ''' Returns the vertical stress from one footing at (refX, refY, refZ). At the footing base it
    ''' uses the contact pressure directly. At any other depth it sums Boussinesq point-load
    ''' solutions over a grid of cells covering the footing plan.
    ''' </summary>
    Public Function IntegrateFootingLoad_SZ3D(ByRef MyFooting As Footing, ByRef StageIndex As Double, ByRef refX As Double, ByRef refY As Double, ByRef refZ As Double, ByRef Z_Bottom As Double, ByRef AngleOffset As Double, ByRef Options As CountryLookup.ProjectModel) As Double
        ' Divisions per axis are the larger of width/DepthX and Eccentricity2, rounded by CInt,
        ' with a minimum of 1. For example, BaseWidthX 4, DepthX 0.5 and Eccentricity2 3 give 8
        ' divisions.
        Dim DivisionsX As Integer = CInt(Max(MyFooting.BaseWidthX / MyFooting.DepthX, MyFooting.Eccentricity2))
        DivisionsX = Max(DivisionsX, 1)
        Dim DivisionsY As Integer
        DivisionsY = CInt(Max(MyFooting.BaseWidthY / MyFooting.DepthY, MyFooting.Eccentricity2))
        DivisionsY = Max(DivisionsY, 1)
        Dim i, j As Integer
        Dim Sz As Double
        Dim CellX As Double = MyFooting.BaseWidthX / DivisionsX
        Dim CellY As Double = MyFooting.BaseWidthY / DivisionsY
        Dim CellArea As Double = CellX * CellY
        ' The cells tile the plan exactly, so each cell carries Pressures divided by the cell
        ' count. An 8 × 4 grid gives each cell 1/32 of the stage value.
        Dim CellLoad As Double = MyFooting.Pressures(CInt(StageIndex)) * CellArea / (MyFooting.BaseWidthX * MyFooting.BaseWidthY)
        Dim px, py As Double
        Dim CornersX(), CornersY(), Intersects() As Double
        Dim Angle As Double
        ' A point exactly at base elevation is treated as in contact with the footing. The stress
        ' is the stage value over the plan area inside the outline and zero outside it.
        If refZ = MyFooting.BaseElevation Then
            ' Corners are listed from (minX, minY) around the unrotated rectangle, so they form a
            ' closed path for the crossing test.
            ReDim CornersX(3)
            ReDim CornersY(3)
            CornersX(0) = MyFooting.CenterX - MyFooting.BaseWidthX / 2.0
            CornersY(0) = MyFooting.CenterY - MyFooting.BaseWidthY / 2.0
            CornersX(1) = CornersX(0) + MyFooting.BaseWidthX
            CornersY(1) = CornersY(0)
            CornersX(2) = CornersX(1)
            CornersY(2) = MyFooting.CenterY + MyFooting.BaseWidthY / 2.0
            CornersX(3) = CornersX(0)
            CornersY(3) = CornersY(2)
            ' The corners are rotated about the footing centre by THETA, converted from degrees to
            ' radians.
            If MyFooting.THETA <> 0.0 Then
                Angle = MyFooting.THETA * Math.PI / 180
                GeometryHelpers.Rotate_CoordinatesMult(CornersX, CornersY, MyFooting.CenterX, MyFooting.CenterY, Angle)
            End If
            ' The crossings of the outline with the vertical line x = refX are collected. The
            ' point counts as inside when refY lies between the first and last crossing.
            If GeometryHelpers.Inter_ClosedPath_MultiYatX(CornersX, CornersY, Intersects, refX, refY <> 0.0) Then
                If refY <= Max(Intersects(0), Intersects(Intersects.GetUpperBound(0))) And refY >= Min(Intersects(0), Intersects(Intersects.GetUpperBound(0))) Then
                    Sz = MyFooting.Pressures(CInt(StageIndex)) / (MyFooting.BaseWidthX * MyFooting.BaseWidthY)
                Else
                    Sz = 0.0
                End If
            Else
                Sz = 0.0
            End If
        Else
            ' Each cell's centre carries CellLoad as a point load at BaseElevation. Summing the
            ' contributions of all cells approximates the distributed footing load.
            For i = 0 To DivisionsX - 1
                For j = 0 To DivisionsY - 1
                    px = MyFooting.CenterX - MyFooting.BaseWidthX / 2.0 + CellX * i + 0.5 * CellX
                    py = MyFooting.CenterY - MyFooting.BaseWidthY / 2.0 + CellY * j + 0.5 * CellY
                    ' Cell centres are rotated by the footing angle plus AngleOffset, both in
                    ' radians. The rotation is skipped when their sum is zero.
                    If MyFooting.THETA * Math.PI / 180 + AngleOffset <> 0.0 Then
                        Angle = MyFooting.THETA * Math.PI / 180 + AngleOffset
                        GeometryHelpers.Rotate_Coordinates(px, py, MyFooting.CenterX, MyFooting.CenterY, Angle)
                    End If
                    Sz += Point_Load_Boussinesq_Sz_3D(CellLoad, px, py, MyFooting.BaseElevation, refX, refY, refZ, Z_Bottom, AngleOffset)
                Next
            Next
        End If
        If Sz.ToString() <> "" Then
            IntegrateFootingLoad_SZ3D = Sz
        End If
    End Function

#Region "FIND_Y_LIMITS_Of_ALL_FOOTINGS"
    ''' <summary>
    ''' Sets the Y band (FS_Ymin to FS_Ymax) over which footing contributions are considered, chosen
    ''' by Settings.L3D_Type. Type 0 uses the wall spacing centred on D.Y. Type 1 uses the envelope
    ''' of active footings. Type 2 uses the largest active support spacing. Type 3 uses user
    ''' offsets. Any other type leaves both bounds at 0.
    ''' </summary>
    Public Sub Find_Ylimits_Footings(ByRef TempS As Integer, ByRef D As WallAnalysis.RetainingWall, ByRef CapsObjs As List(Of SoilReinforcement.Support), ByRef AllFoots As List(Of Footing), ByRef FS_Ymin As Double, ByRef FS_Ymax As Double, ByRef Settings As SlopeStability2.SlopeSearchSettings)
        Dim Ycntr As Double      'these are for Y_plus side of the X line for caluclating SzI contibution by FS
        Dim Ycompare As Double 'these are for Y_plus side of the X line for caluclating SzI contibution by FS
        Dim k As Double
        Dim FoundAnActiveFooting As Boolean = False
        If Settings.L3D_Type = 0 Then
            Ycntr = D.Y - D.WallSpacing() / 2.0
            Ycompare = D.Y + D.WallSpacing() / 2.0
        ElseIf Settings.L3D_Type = 1 Then
            ' Both bounds start at D.Y, so the envelope always contains the wall line. For
            ' example, with D.Y 0 and one active footing with CenterY 3 and BaseWidthY 2, the band
            ' is 0 to 4.
            Ycntr = D.Y
            Ycompare = D.Y
            Try
                For k = 0 To AllFoots.Count - 1
                    If AllFoots(k).IsActive(TempS) Then
                        Ycntr = Min(Ycntr, AllFoots(k).CenterY - AllFoots(k).BaseWidthY / 2.0)
                        Ycompare = Max(Ycompare, AllFoots(k).CenterY + AllFoots(k).BaseWidthY / 2.0)
                        FoundAnActiveFooting = True
                    End If
                Next
                ' If no footing is active at stage TempS, or the loop throws, the band falls back
                ' to the wall spacing centred on D.Y.
                If Not FoundAnActiveFooting Then
                    Ycntr = D.Y - D.WallSpacing() / 2.0
                    Ycompare = D.Y + D.WallSpacing() / 2.0
                End If
            Catch ex As Exception
                Ycntr = D.Y - D.WallSpacing() / 2.0
                Ycompare = D.Y + D.WallSpacing() / 2.0
            End Try
        ElseIf Settings.L3D_Type = 2 Then
            Dim PileRadii As Double = D.WallSpacing()
            Ycntr = D.Y - D.WallSpacing() / 2.0
            Ycompare = D.Y + D.WallSpacing() / 2.0
            Try
                ' An empty support list is thrown on purpose so that the Catch applies the
                ' wall-spacing fallback.
                If CapsObjs.Count - 1 < 0 Then Throw New System.Exception
                For k = 0 To CapsObjs.Count - 1
                    If CapsObjs(k).IsActive(TempS) Then
                        ' The band width is the largest of the wall spacing and every active
                        ' support's Spacing. For example, spacing 2 and support Spacing 3 give D.Y
                        ' ± 1.5.
                        PileRadii = Max(PileRadii, CapsObjs(k).Spacing)
                        FoundAnActiveFooting = True
                    End If
                Next
                Ycntr = D.Y - PileRadii / 2.0
                Ycompare = D.Y + PileRadii / 2.0
            Catch ex As Exception
                Ycntr = D.Y - D.WallSpacing() / 2.0
                Ycompare = D.Y + D.WallSpacing() / 2.0
            End Try
        ElseIf Settings.L3D_Type = 3 Then
            ' Min and Max order the two user offsets, so they may be entered in either order.
            Ycntr = D.Y + Min(Settings.L3D_Ymin, Settings.L3D_Yplus)
            Ycompare = D.Y + Max(Settings.L3D_Ymin, Settings.L3D_Yplus)
        End If
        FS_Ymin = Ycntr
        FS_Ymax = Ycompare
    End Sub

    ''' <summary>
    ''' Returns this footing's vertical stress at the reference point through Footing_Sz. It returns
    ''' zero when the footing is missing, inactive at footingIndex, or matched by one of the
    ''' wall-position cases below. Any exception leaves whatever has been accumulated, normally 0.
    ''' </summary>
    Public Function Calculate_SZ_Footing_AtPoint(ByRef footingIndex As Integer, ByRef MyFooting As Footing, ByRef refx As Double, ByRef refY As Double, ByRef refZ As Double, ByRef Z_Bottom As Double, ByRef a_Element As StageListHelpers.StageSettings, ByRef MyParent As WallAnalysis.RetainingWall, ByRef GeneralSettings As SummaryTableBuilder.DesignSection, ByRef CalculateOptions As CountryLookup.ProjectModel) As Double
        Calculate_SZ_Footing_AtPoint = 0.0
#Region "RAFT STRESSES BY EACH FOOTING"
        Dim FSZ As Double
        If MyFooting Is Nothing Then Return 0.0
        Try
            If Not MyFooting.IsActive(footingIndex) Then Return 0.0
            If Not GeneralSettings.UseRightWall Then
                ' The left limit is shifted by the footing's Y offset from the wall times the sine
                ' of AngleFromY. The right limit is the wall width projected with the cosine.
                Dim WallLimit_Left As Double = MyParent.X + (MyFooting.CenterY - MyParent.Y) * Sin(GeneralSettings.AngleFromY * Math.PI / 180)
                Dim WallLimit_Right As Double = MyParent.X + MyParent.WallWidth() * Cos(GeneralSettings.AngleFromY * Math.PI / 180)
                ' The empty Then branch skips the footing in three cases, each requiring its base
                ' above the wall bottom (Top − L). The first is a centre within the wall limits.
                ' The second is a footing left of the wall with the point past the wall's right
                ' side. The third is a footing right of the wall with the point left of wall X.
                If (MyFooting.CenterX >= WallLimit_Left And MyFooting.CenterX <= WallLimit_Right) AndAlso MyFooting.BaseElevation > MyParent.Top - MyParent.L OrElse (MyFooting.CenterX <= WallLimit_Left And refx >= MyParent.X + MyParent.WallWidth()) AndAlso MyFooting.BaseElevation > MyParent.Top - MyParent.L OrElse (MyFooting.CenterX >= WallLimit_Right And refx <= MyParent.X) AndAlso MyFooting.BaseElevation > MyParent.Top - MyParent.L Then
                Else
                    ' AngleOffset is passed as 0, and the result comes back through FSZ.
                    Footing_Sz(MyFooting, footingIndex, a_Element, refx, refY, refZ, FSZ, MyParent, Z_Bottom, 0.0, CalculateOptions)
                    Calculate_SZ_Footing_AtPoint += FSZ
                End If
            Else
                ' With two walls, left and right limits are built separately from Walls(0) and
                ' Walls(1) with the same sine/cosine construction.
                Dim WallLimit_Left_LEFT As Double = GeneralSettings.Walls(0).MyWall.X + (MyFooting.CenterY - GeneralSettings.Walls(0).MyWall.Y) * Sin(GeneralSettings.AngleFromY * Math.PI / 180)
                Dim WallLimit_Right_LEFT As Double = GeneralSettings.Walls(0).MyWall.X + GeneralSettings.Walls(0).MyWall.WallWidth() * Cos(GeneralSettings.AngleFromY * Math.PI / 180)
                Dim WallLimit_Left_RIGHT As Double = GeneralSettings.Walls(1).MyWall.X + (MyFooting.CenterY - GeneralSettings.Walls(0).MyWall.Y) * Sin(GeneralSettings.AngleFromY * Math.PI / 180)
                Dim WallLimit_Right_RIGHT As Double = GeneralSettings.Walls(1).MyWall.X + GeneralSettings.Walls(1).MyWall.WallWidth() * Cos(GeneralSettings.AngleFromY * Math.PI / 180)
                ' Beyond the single-wall cases, this condition also skips a footing inside either
                ' wall's limits. It further skips a footing in the gap between the walls when the
                ' point lies left of the left wall's left limit or right of the right wall's left
                ' limit.
                If (MyFooting.CenterX >= WallLimit_Left_LEFT And MyFooting.CenterX <= WallLimit_Right_LEFT) AndAlso MyFooting.BaseElevation > GeneralSettings.Walls(0).MyWall.Top - GeneralSettings.Walls(0).MyWall.L OrElse (MyFooting.CenterX >= WallLimit_Left_RIGHT And MyFooting.CenterX <= WallLimit_Right_RIGHT) AndAlso MyFooting.BaseElevation > GeneralSettings.Walls(0).MyWall.Top - GeneralSettings.Walls(0).MyWall.L OrElse (MyFooting.CenterX <= WallLimit_Left_LEFT And refx >= GeneralSettings.Walls(0).MyWall.X + GeneralSettings.Walls(0).MyWall.WallWidth()) AndAlso MyFooting.BaseElevation > GeneralSettings.Walls(0).MyWall.Top - MyParent.L OrElse (MyFooting.CenterX >= WallLimit_Right_RIGHT And refx <= GeneralSettings.Walls(1).MyWall.X) AndAlso MyFooting.BaseElevation > GeneralSettings.Walls(1).MyWall.Top - GeneralSettings.Walls(1).MyWall.L OrElse (MyFooting.CenterX > WallLimit_Right_LEFT And MyFooting.CenterX < WallLimit_Left_RIGHT) AndAlso (refx < WallLimit_Left_LEFT OrElse refx > WallLimit_Left_RIGHT) Then
                Else
                    Footing_Sz(MyFooting, footingIndex, a_Element, refx, refY, refZ, FSZ, MyParent, Z_Bottom, 0.0, CalculateOptions)
                    Calculate_SZ_Footing_AtPoint += FSZ
                End If
            End If
        Catch ex As Exception
        End Try
#End Region
    End Function
#End Region

End Module
