' Builds a two-dimensional groundwater flow grid around a retaining wall outline, refines it along
' the wall, solves it, and passes the solved grid to PlaceU_FiniteDifferenceFlow.
' Solve_FiniteDifferenceFlow_RT_Wal drives the sequence. Set_GroundWaterGrid_RT_Wal lays out a
' rectangular node grid that is split at the wall, inserts columns and rows at the outline points,
' snaps nodes to the water level and ground surface, and assigns wall materials and soil
' permeabilities. Heads are then set on the boundary and interior nodes before the chosen
' iteration routine runs. The grid is held in Stage1.ReferenceFactors throughout, and FlowRowNoPOS
' records, for each column, the row of its top flow node. The column and row insert helpers
' replace the whole array, so any index taken before an insert shifts.
Partial Module FlowBoundaryHelpers

#Region "Retaining Wall FEM groundwater flow code"

    Public Sub Solve_FiniteDifferenceFlow_RT_Wal(ByVal CC As Integer, ByVal DD As Integer, ByRef Stage As WallStressCalculator.WallData, ByRef St As WallAnalysis.WallSolver, ByRef Stage1 As StageListHelpers.StageSettings, ByRef Results As AnalysisOptions, ByRef CalcSection As GraphDrawing2.GraphSettings, ByRef StgCount As Integer, ByRef Stgs As List(Of EarthPressure.SoilLayer2), ByRef PropOptions As SoilCodeDefaults.SoilCodeSet, ByRef SoilOptions As SummaryTableBuilder.DesignSection, ByVal Settings As BoringHelpers.Boring, ByRef FOSswap As Boolean, ByRef FOSAU_GW As WallAnalysis.RetainingWall, ByVal InsertUinGrids As Boolean, ByRef SoilSet As CountryLookup.ProjectModel)
        ' The caller's DD is replaced here before any use, so only this resource value reaches
        ' Perform_FiniteDifferenceFlowIterations.
        DD = BinaryResources.GetInt(45)
        Dim C, ii, j As Integer
        Dim POS() As Integer
        Dim NoCols As Integer
        Try
            ' FEL is the X limit that RT_Wall_DrainBackFace receives. It starts at the wall X and
            ' moves out to NodeX(GetInt(3)) when NodeY(1) equals NodeY(GetInt(3)), that is, when
            ' those two outline points share an elevation.
            Dim FEL As Double = St.RES.x
            If Stage.NodeY(1) = Stage.NodeY(BinaryResources.GetInt(3)) Then FEL = Math.Max(FEL, Stage.NodeX(BinaryResources.GetInt(3)))
            'RT wall line inhomogeneity handling
            Set_GroundWaterGrid_RT_Wal(CC, Stage, St, Stage1, Stage1.ReferenceFactors, Results, CalcSection, POS, C, ii, j, Stgs, PropOptions, Settings, SoilOptions, FOSswap, FOSAU_GW, SoilSet)
            ' C, ii and j start uninitialised and are filled through ByRef by the grid builder.
            ' After that call, C = LastRowFlow_ (the last column before the wall), ii =
            ' FlowStartCol_ (the first column after it) and j = ExcRows (the row at the wall toe).
            Set_DefaultFlowBoundaries_RT_Wall(CC, Stage, St, Stage1, Stage1.ReferenceFactors, Results, C, ii, j)
            Set_FullFlowNodes_RT_Wal(CC, St, Stage1.ReferenceFactors, Results, POS, C, ii, j, Stage)
            Second_Round_Refine_GW_RT_Wal(CC, Stage, Stage1.ReferenceFactors, POS, Results)
            Stage1.ReferenceFactors(ii, POS(ii)).IsTop = True
            NoCols = Stage1.ReferenceFactors.GetUpperBound(0)
            Stage1.ReferenceFactors(NoCols, POS(NoCols)).IsTop = True
            If Stage.DrainBackFace Then RT_Wall_DrainBackFace(CC, Stage1.ReferenceFactors, Stage1.WaterData, FEL, Stage)
            ' The water mode picks the solver. One resource value selects the FEM-style routine,
            ' which takes SoilOptions. Any other value uses the finite-difference routine, which
            ' takes DD and the per-column top rows.
            If Stage1.WaterData.Mode = BinaryResources.GetInt(18) Then
                Perform_FiniteDifferenceFlowIterationsFEM(SoilOptions, CC, Stage1.ReferenceFactors)
            Else
                Perform_FiniteDifferenceFlowIterations(Stage1.ReferenceFactors, DD, POS)
            End If

            ' ck is set True before the pore-pressure steps. On any exception the Catch sets it
            ' False and returns, so ck tells callers whether the grid was built and solved.
            Stage1.ck = True
            PlaceU_FiniteDifferenceFlow(Stage1.ReferenceFactors, StgCount, SoilOptions.ProjectInfo, SoilOptions.Walls(0).GroundWater)
            ' Writing the result into the calculation grids is optional and uses the same Stage,
            ' Stage1 and FOSAU_GW as the solve.
            If InsertUinGrids Then U_Wall_FlowNet_RT(CC, Stage, St, Stage1, Results, StgCount, SoilOptions.ProjectInfo, SoilOptions.Walls(0).GroundWater, FOSAU_GW, SoilSet)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Stage1.ck = False
            Return
        End Try
        Stage1.ck = True
    End Sub
    Public Sub Set_GroundWaterGrid_RT_Wal(ByVal CC As Integer, ByRef Stage As WallStressCalculator.WallData, ByRef St As WallAnalysis.WallSolver, ByRef Stage1 As StageListHelpers.StageSettings, ByRef FDM(,) As FlowNode, ByRef Results As AnalysisOptions, ByRef CalcSect As GraphDrawing2.GraphSettings, ByRef FlowRowNoPOS() As Integer, ByRef LastRowFlow_ As Integer, ByRef FlowStartCol_ As Integer, ByRef ExcRows As Integer, ByRef Stgs As List(Of EarthPressure.SoilLayer2), ByRef PropOptions As SoilCodeDefaults.SoilCodeSet, ByVal Settings As BoringHelpers.Boring, ByRef SoilOptions As SummaryTableBuilder.DesignSection, ByRef FOSswap As Boolean, ByRef FOSAU_GW As WallAnalysis.RetainingWall, ByRef SoilSet As CountryLookup.ProjectModel)
        Dim NoCols, NoRows, C, D, ExcCOLS, AfterCOLS As Integer
        Dim CSLx, CSLy, Top, TopEXC, hgtAdded, distB4BackS As Double
        Dim POS As Integer
        Dim FEL As Double = St.RES.x
        If Stage.NodeY(1) = Stage.NodeY(BinaryResources.GetInt(3)) Then FEL = Math.Max(FEL, Stage.NodeX(BinaryResources.GetInt(3)))
        ' Grid spacing starts from a resource constant. Unit systems at or above GetInt(3) use a
        ' different constant.
        CSLy = BinaryResources.GetDouble(60)
        CSLx = BinaryResources.GetDouble(60)
        If SoilSet.GeneralInfo.UnitSystem >= BinaryResources.GetInt(3) Then
            CSLy = BinaryResources.GetDouble(83)
            CSLx = BinaryResources.GetDouble(83)
        End If
        ' The spacing is capped at the wall height St.RES.L divided by a resource divisor, so a
        ' short wall still gets several rows along it. The same value is then used in both
        ' directions.
        CSLx = Math.Min(CSLx, St.RES.L / BinaryResources.GetDouble(97))
        CSLy = CSLx
        ' Top is the highest of the wall top and every point on the left and right surfaces, so
        ' row 0 lies at or above all ground.
        Top = St.RES.Top
        For C = 0 To Stage1.LeftSurface.GetUpperBound(0)
            Top = Math.Max(Stage1.LeftSurface(C).Y, Top)
        Next
        For C = 0 To Stage1.RightSurface.GetUpperBound(0)
            Top = Math.Max(Stage1.RightSurface(C).Y, Top)
        Next
        ' Column counts come from whole divisions of the widths on each side of the wall. For
        ' example, a width RES.x − Xmin of 10 and a divisor that works out to 0.5 give ExcCOLS =
        ' 20. The gap of thickness Stage.Tt holds no columns.
        ExcCOLS = CInt(Int((St.RES.x - CalcSect.Xmin) / (CSLy + BinaryResources.GetDouble(9))))
        AfterCOLS = CInt(Int((CalcSect.Xmax - St.RES.x - Stage.Tt) / (CSLy + BinaryResources.GetDouble(9))))
        NoCols = ExcCOLS + 1 + AfterCOLS
        ' ExcRows counts rows from Top down to the wall toe (RES.Top − RES.L). NoRows then adds
        ' one more row plus the rows from the toe down to Ymin.
        ExcRows = CInt(Int((Top - (St.RES.Top - St.RES.L)) / (CSLx + BinaryResources.GetDouble(9))))
        NoRows = CInt(Int((St.RES.Top - St.RES.L - CalcSect.Ymin) / (CSLx + BinaryResources.GetDouble(9))))
        NoRows = ExcRows + 1 + NoRows
        Try
            ' The exception is rethrown after the message so that the Catch in
            ' Solve_FiniteDifferenceFlow_RT_Wal sets ck to False.
            ReDim FDM(NoCols, NoRows)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Throw
        End Try
        ReDim Preserve FlowRowNoPOS(NoCols)
        FDM(0, 0).X = CalcSect.Xmin
        FDM(0, 0).Y = Top
        ' Columns 0..ExcCOLS are spread evenly from Xmin to RES.x. Rows 0..ExcRows run evenly from
        ' Top to the toe, so row ExcRows lies exactly at the toe. For example, Top = 10, RES.Top =
        ' 8 and L = 6 with ExcRows = 4 give rows at 10, 8, 6, 4 and 2. Lower rows spread on down
        ' to Ymin.
        For C = 0 To ExcCOLS
            TopEXC = FDM(0, 0).X + (St.RES.x - CalcSect.Xmin) * C / ExcCOLS
            hgtAdded = Top - St.RES.Top + St.RES.L
            For D = 0 To ExcRows
                FDM(C, D).X = TopEXC
                FDM(C, D).Y = Top - hgtAdded * D / ExcRows
            Next
            hgtAdded = St.RES.Top - St.RES.L - CalcSect.Ymin
            Dim TopWall As Double = St.RES.Top - St.RES.L
            For D = ExcRows + 1 To NoRows
                FDM(C, D).X = TopEXC
                FDM(C, D).Y = TopWall - hgtAdded * (D - ExcRows) / (NoRows - ExcRows)
            Next
        Next
        ' Columns after the wall start at RES.x + Tt and reach Xmax at NoCols, and their rows use
        ' the same split as on the excavation side.
        For C = ExcCOLS + 1 To NoCols
            TopEXC = St.RES.x + Stage.Tt + (CalcSect.Xmax - St.RES.x - Stage.Tt) * (C - ExcCOLS - 1) / (NoCols - ExcCOLS - 1)
            hgtAdded = Top - St.RES.Top + St.RES.L
            For D = 0 To ExcRows
                FDM(C, D).X = TopEXC
                FDM(C, D).Y = Top - hgtAdded * D / ExcRows
            Next
            hgtAdded = St.RES.Top - St.RES.L - CalcSect.Ymin
            Dim TopWall As Double = St.RES.Top - St.RES.L
            For D = ExcRows + 1 To NoRows
                FDM(C, D).X = TopEXC
                FDM(C, D).Y = TopWall - hgtAdded * (D - ExcRows) / (NoRows - ExcRows)
            Next
        Next
        Insert_RT_Wall_InFlowNet(CC, Stage, St, Stage1, FDM, Results, CalcSect, FlowRowNoPOS, LastRowFlow_, FlowStartCol_, ExcRows)
        ' Bounds are read again because the outline insertion may have added columns and rows, and
        ' FlowRowNoPOS is resized to match.
        NoCols = FDM.GetUpperBound(0)
        NoRows = FDM.GetUpperBound(1)
        ReDim Preserve FlowRowNoPOS(NoCols)
        ' For each column, the first pair of rows that brackets the lower of the water level and
        ' the ground surface has its nearer node moved to that level. The moved node becomes a top
        ' node with head H equal to its elevation, and its row is recorded. For example, with rows
        ' at 10 and 8 and a level of 8.6, 1.4 is not less than 0.6, so row D+1 moves to 8.6.
        For C = 0 To NoCols
            For D = 0 To NoRows - 1
                Top = FDM(C, D).Y
                hgtAdded = FDM(C, D + 1).Y
                distB4BackS = Y_water(CC, Stage1.WaterData, FDM(C, D).X, FEL)
                distB4BackS = Math.Min(distB4BackS, SurfaceCalculations.Y_Surface(CC, FDM(C, D).X, Stage1, FOSAU_GW, Stage, SoilSet))
                If Top >= distB4BackS Then
                    If distB4BackS >= hgtAdded Then
                        If Top - distB4BackS < distB4BackS - hgtAdded Then
                            FDM(C, D).Y = distB4BackS
                            FDM(C, D).IsTop = True
                            FDM(C, D).H = distB4BackS
                            FlowRowNoPOS(C) = D
                            Exit For
                        Else
                            FDM(C, D + 1).Y = distB4BackS
                            FDM(C, D + 1).IsTop = True
                            FDM(C, D + 1).H = distB4BackS
                            FlowRowNoPOS(C) = D + 1
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
        ' Same nearest-node snap, but to the ground surface alone and without setting flags, heads
        ' or recorded rows. Where the water lies below ground, this can move a different node from
        ' the one moved above.
        For C = 0 To NoCols
            For D = 0 To NoRows - 1
                Top = FDM(C, D).Y
                hgtAdded = FDM(C, D + 1).Y
                distB4BackS = SurfaceCalculations.Y_Surface(CC, FDM(C, D).X, Stage1, FOSAU_GW, Stage, SoilSet)
                If Top >= distB4BackS Then
                    If distB4BackS >= hgtAdded Then
                        If Top - distB4BackS < distB4BackS - hgtAdded Then
                            FDM(C, D).Y = distB4BackS
                            Exit For
                        Else
                            FDM(C, D + 1).Y = distB4BackS
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
        'now include RT wall final lines....
        Refine_GW_Grid_forRT_Wal_INCL(CC, Stage, FDM, Results, FlowRowNoPOS, FOSAU_GW)
        'set boundary soils

        For C = 0 To NoCols
            ' Material is −1 for nodes outside the wall outline. Otherwise it is the index
            ' returned by Detect_RT_Wall_POS, which later loops compare against 0 and −1.
            For D = 0 To NoRows
                FDM(C, D).Material = -1
                POS = WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(C, D).X, FDM(C, D).Y)
                If POS >= 0 Then
                    FDM(C, D).Material = POS
                End If
            Next
        Next
        'now include RT wall final lines....
        Second_Round_Refine_GW_RT_Wal(CC, Stage, FDM, FlowRowNoPOS, Results)
        Dim xx, yy As Integer
        ' Soil type and the kx and ky permeabilities are set only for nodes at or below the ground
        ' surface, so nodes above ground keep their prior values. When FOSswap is True, each
        ' column instead uses an equivalent boring generated at that column's X from a copy of
        ' Settings, and FOSswap is passed on to SoilAt_XYZ.
        If FOSswap = False Then
            For xx = 0 To NoCols
                For yy = 0 To NoRows
                    Dim EP = SurfaceCalculations.Y_Surface(CC, FDM(xx, yy).X, Stage1, FOSAU_GW, Stage, SoilSet)
                    If FDM(xx, yy).Y <= EP Then
                        Dim TS = UnitConversions.SoilAt_XYZ(CC, FDM(xx, yy).X, FDM(xx, yy).Y, Stage1, Settings, FOSAU_GW, Stgs, PropOptions, False, SoilOptions, False, False, False, SoilSet.Slabs, SoilSet, BinaryResources.GetDouble(8))
                        FDM(xx, yy).SoilType = TS.SoilType
                        FDM(xx, yy).kx = TS.ShearStiffnessX
                        FDM(xx, yy).ky = TS.ShearStiffnessZ
                    End If
                Next
            Next
        Else
            Dim GWTSTransform As New BoringHelpers.Boring(False, False)
            Settings.CopyTo(GWTSTransform, False, False)
            For xx = 0 To NoCols
                SoilOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(CC, FDM(xx, 0).X, SoilOptions, GWTSTransform, Stgs, SoilSet)
                For yy = 0 To NoRows
                    Dim EP = SurfaceCalculations.Y_Surface(CC, FDM(xx, yy).X, Stage1, FOSAU_GW, Stage, SoilSet)
                    If FDM(xx, yy).Y <= EP Then
                        Dim TS = UnitConversions.SoilAt_XYZ(CC, FDM(xx, yy).X, FDM(xx, yy).Y, Stage1, GWTSTransform, FOSAU_GW, Stgs, PropOptions, False, SoilOptions, FOSswap, False, False, SoilSet.Slabs, SoilSet, BinaryResources.GetDouble(8))
                        FDM(xx, yy).SoilType = TS.SoilType
                        FDM(xx, yy).kx = TS.ShearStiffnessX
                        FDM(xx, yy).ky = TS.ShearStiffnessZ
                    End If
                Next
            Next
        End If
        ' These outputs come from the grid before the outline columns were inserted: LastRowFlow_
        ' = ExcCOLS and FlowStartCol_ = ExcCOLS + 1.
        AfterCOLS = ExcCOLS + 1
        LastRowFlow_ = ExcCOLS
        FlowStartCol_ = AfterCOLS
    End Sub
    ''' <summary>
    ''' Puts the RT wall outline (Stage.NodeX/NodeY) into the flow net: a column at each outline X
    ''' and a row at each outline elevation that falls between grid lines (at the column of that
    ''' outline point), so the wall faces and base lie on grid lines. ExcRows (the row at the wall
    ''' toe) moves down with the rows inserted above it.
    ''' </summary>
    Public Sub Insert_RT_Wall_InFlowNet(ByVal CC As Integer, ByRef Stage As WallStressCalculator.WallData, ByRef St As WallAnalysis.WallSolver, ByRef Stage1 As StageListHelpers.StageSettings, ByRef FDM(,) As FlowNode, ByRef Results As AnalysisOptions, ByRef CalcSect As GraphDrawing2.GraphSettings, ByRef FlowRowNoPOS() As Integer, ByRef LastRowFlow_ As Integer, ByRef FlowStartCol_ As Integer, ByRef ExcRows As Integer)
        If Stage.NodeX Is Nothing OrElse Stage.NodeY Is Nothing Then Exit Sub
        ' The smaller upper bound keeps both NodeX and NodeY in range if their lengths differ.
        Dim nP As Integer = Math.Min(Stage.NodeX.GetUpperBound(0), Stage.NodeY.GetUpperBound(0))
        Dim k, C, D As Integer
        For k = 0 To nP
            Dim xk As Double = Stage.NodeX(k)
            For C = 1 To FDM.GetUpperBound(0)
                ' Row 0 is used to read column X positions. An outline X that already equals a
                ' column's X adds nothing.
                If FDM(C - 1, 0).X = xk OrElse FDM(C, 0).X = xk Then Exit For
                If FDM(C - 1, 0).X < xk AndAlso xk < FDM(C, 0).X Then
                    Dim iC As Integer = C
                    Insert_Column_InGWParray(FDM, iC, xk)
                    Exit For
                End If
            Next
        Next
        For k = 0 To nP
            Dim yk As Double = Stage.NodeY(k)
            ' The pivot is the column whose X is nearest the outline point. The new row is placed
            ' by scanning that column's Y values, which fall with the row index.
            Dim pivot As Integer = 0
            For C = 1 To FDM.GetUpperBound(0)
                If Math.Abs(FDM(C, 0).X - Stage.NodeX(k)) < Math.Abs(FDM(pivot, 0).X - Stage.NodeX(k)) Then pivot = C
            Next
            For D = 1 To FDM.GetUpperBound(1)
                If FDM(pivot, D - 1).Y = yk OrElse FDM(pivot, D).Y = yk Then Exit For
                If FDM(pivot, D - 1).Y > yk AndAlso yk > FDM(pivot, D).Y Then
                    Dim iD As Integer = D
                    Insert_Row_InGWParray(FDM, iD, pivot, yk)
                    ' Only inserts at or above the toe row shift it, so ExcRows keeps pointing at
                    ' the same row.
                    If D <= ExcRows Then ExcRows += 1
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' The new column goes in at COl_no, and earlier columns are copied across unchanged while
    ''' later ones shift right by one. COl_no must lie between 1 and the old upper bound, because
    ''' both neighbours are read.
    ''' </summary>
    Public Sub Insert_Column_InGWParray(ByRef FDM(,) As FlowNode, ByRef COl_no As Integer, ByRef SR As Double)
        Dim nocolsr, norowsr, newnocols, newnorows, C, D As Integer
        Dim slope As Double
        nocolsr = FDM.GetUpperBound(0)
        norowsr = FDM.GetUpperBound(1)
        newnocols = nocolsr + 1
        newnorows = norowsr + 0
        Dim newFDM(newnocols, newnorows) As FlowNode
        For D = 0 To COl_no - 1
            For C = 0 To norowsr
                newFDM(D, C) = FDM(D, C)
            Next
        Next
        For D = COl_no + 1 To newnocols
            For C = 0 To norowsr
                newFDM(D, C) = FDM(D - 1, C)
            Next
        Next
        D = COl_no
        ' Each new node takes X = SR and a Y interpolated along its row between the neighbouring
        ' nodes. For example, neighbours at (4, 3) and (6, 5) with SR = 4.5 give a slope of 1 and
        ' Y = 3.5. Other fields of the new nodes are left at their defaults.
        For C = 0 To newnorows
            newFDM(D, C).X = SR
            slope = (newFDM(D + 1, C).Y - newFDM(D - 1, C).Y) / (newFDM(D + 1, C).X - newFDM(D - 1, C).X)
            newFDM(D, C).Y = newFDM(D - 1, C).Y + slope * (SR - FDM(D - 1, C).X)
        Next
        ReDim FDM(newnocols, newnorows)
        FDM = newFDM
    End Sub
    ''' <summary>
    ''' The new row goes in at row_no, and later rows shift down by one. Every new node takes its
    ''' column's X from row 0 and is first given Y = SR. row_no must be at least 1.
    ''' </summary>
    Public Sub Insert_Row_InGWParray(ByRef FDM(,) As FlowNode, ByRef row_no As Integer, ByRef ColToPivotOnX As Integer, ByRef SR As Double)
        Dim nocolsr, norowsr, newnocols, newnorows, C, D As Integer
        Dim slope, spad As Double
        nocolsr = FDM.GetUpperBound(0)
        norowsr = FDM.GetUpperBound(1)
        newnorows = norowsr + 1
        newnocols = nocolsr + 0
        Dim newFDM(newnocols, newnorows) As FlowNode
        For D = 0 To row_no - 1
            For C = 0 To nocolsr
                newFDM(C, D) = FDM(C, D)
            Next
        Next
        For D = row_no + 1 To newnorows
            For C = 0 To nocolsr
                newFDM(C, D) = FDM(C, D - 1)
            Next
        Next
        D = row_no
        For C = 0 To nocolsr
            newFDM(C, D).Y = SR
            newFDM(C, D).X = newFDM(C, 0).X
        Next
        ' slope is SR's fractional depth within the bracketing interval at the pivot column. Every
        ' other column puts its new node at the same fraction of its own interval. For example,
        ' pivot neighbours at 8 and 6 with SR = 7.5 give 0.25, and a column spanning 10 to 6 then
        ' gets 10 − 0.25 × 4 = 9. The pivot column keeps SR.
        slope = (FDM(ColToPivotOnX, row_no - 1).Y - SR) / (newFDM(ColToPivotOnX, row_no - 1).Y - newFDM(ColToPivotOnX, row_no + 1).Y)
        'make seepage linearly distributed....
        For C = 0 To ColToPivotOnX - 1
            spad = slope * (newFDM(C, row_no - 1).Y - newFDM(C, row_no + 1).Y)
            newFDM(C, row_no).Y = newFDM(C, row_no - 1).Y - spad
        Next
        For C = ColToPivotOnX + 1 To nocolsr
            spad = slope * (newFDM(C, row_no - 1).Y - newFDM(C, row_no + 1).Y)
            newFDM(C, row_no).Y = newFDM(C, row_no - 1).Y - spad
        Next
        ReDim FDM(newnocols, newnorows)
        FDM = newFDM
    End Sub
    ''' <summary>
    ''' groundwater grid enhancement codes
    ''' </summary>
    Public Sub Refine_GW_Grid_forRT_Wal_INCL(ByVal CC As Integer, ByRef Stage As WallStressCalculator.WallData, ByRef FDM(,) As FlowNode, ByRef Results As AnalysisOptions, ByRef FlowRowNoPOS() As Integer, ByRef FOSAU_GW As WallAnalysis.RetainingWall)
        Dim noCols, Norows, X, Y, POS, AbovePOS As Integer
        Dim LinChanged, XChanged As Boolean
        Dim rowskey, rowskey2, ColsKEY, YPOS, XPOS As Double
        noCols = FDM.GetUpperBound(0)
        Norows = FDM.GetUpperBound(1)
        ' For each row, only the first left-to-right step from outside the wall (−1) to inside it
        ' (0) is handled. The outline crossing at the outside node's elevation gives XPOS, and
        ' whichever of the two nodes is nearer to XPOS is moved onto it.
        For Y = 0 To Norows
            For X = 1 To noCols
                If WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(X - 1, Y).X, FDM(X - 1, Y).Y) = -1 And WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(X, Y).X, FDM(X, Y).Y) = 0 Then
                    If GeometryHelpers.Inter_ClosedPath_Y(Stage.NodeX, Stage.NodeY, XPOS, YPOS, FDM(X - 1, Y).Y) Then
                        If XPOS - FDM(X - 1, Y).X <= FDM(X, Y).X - XPOS Then
                            FDM(X - 1, Y).X = XPOS
                            FDM(X, Y).IsBottom = True
                            ' A moved node above Results.Z is made inactive. In row 0 it becomes a
                            ' top node rather than a bottom node, and in other rows the wall
                            ' boundary routine sets its type.
                            If Not (FDM(X - 1, Y).Y <= Results.Z) Then FDM(X - 1, Y).IsActive = False
                            If Y = 0 Then
                                FDM(X - 1, Y).IsTop = True
                                FDM(X - 1, Y).IsBottom = False
                            Else
                                Set_StandardGWTboundary_RT_Wall(Stage, FDM, X - 1, Y, BinaryResources.GetInt(18))
                            End If
                            ' Cohesion and H hold the larger of the node elevation and Results.Z.
                            ' For example, Y = 2 with Z = 3 gives 3, while Y = 5 gives 5 and the
                            ' node is inactive.
                            FDM(X - 1, Y).Cohesion = Math.Max(FDM(X - 1, Y).Y, Results.Z)
                            FDM(X - 1, Y).H = FDM(X - 1, Y).Cohesion
                        Else
                            FDM(X, Y).X = XPOS
                            FDM(X, Y).IsBottom = True
                            FDM(X, Y).IsActive = True
                            If Not (FDM(X, Y).Y <= Results.Z) Then FDM(X, Y).IsActive = False
                            If Y = 0 Then
                                FDM(X, Y).IsTop = True
                                FDM(X, Y).IsBottom = False
                            Else
                                Set_StandardGWTboundary_RT_Wall(Stage, FDM, X, Y, BinaryResources.GetInt(18))
                            End If
                            FDM(X, Y).Cohesion = Math.Max(FDM(X, Y).Y, Results.Z)
                            FDM(X, Y).H = FDM(X, Y).Cohesion
                        End If
                        X = X + 1
                        Exit For
                    End If
                End If
            Next
        Next
        ' Scanning each row from the right, the first step from inside the wall to outside it
        ' moves the outside node's X to the YPOS value returned for that row's elevation.
        For Y = 0 To Norows
            For X = noCols To 1 Step -1
                If WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(X - 1, Y).X, FDM(X - 1, Y).Y) = 0 And WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(X, Y).X, FDM(X, Y).Y) = -1 Then
                    If GeometryHelpers.Inter_ClosedPath_Y(Stage.NodeX, Stage.NodeY, XPOS, YPOS, FDM(X, Y).Y) Then
                        FDM(X, Y).X = YPOS
                        Exit For
                    End If
                End If
            Next
        Next
        ' Down each column, a node that enters the wall below an outside node is snapped to
        ' rowskey from the vertical outline crossing. When NodeY(1) equals NodeY(GetInt(3)) and
        ' the node lies strictly between those points' X values, that shared elevation is used
        ' instead. A node that leaves the wall has the node above it snapped to rowskey2.
        For X = 0 To noCols
            For Y = 1 To Norows
                AbovePOS = WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(X, Y - 1).X, FDM(X, Y - 1).Y)
                POS = WallStressCalculator.Detect_RT_Wall_POS(Stage, FDM(X, Y).X, FDM(X, Y).Y)
                If AbovePOS = -1 And POS = 0 Then
                    XChanged = GeometryHelpers.Inter_ClosedPath_X(Stage.NodeX, Stage.NodeY, rowskey, rowskey2, FDM(X, Y).X)
                    LinChanged = GeometryHelpers.Inter_ClosedPath_Y(Stage.NodeX, Stage.NodeY, XPOS, YPOS, FDM(X, Y).Y)
                    If XChanged Then
                        If Stage.NodeY(1) = Stage.NodeY(BinaryResources.GetInt(3)) Then
                            If FDM(X, Y).X > Stage.NodeX(1) And FDM(X, Y).X < Stage.NodeX(BinaryResources.GetInt(3)) Then
                                rowskey = Stage.NodeY(BinaryResources.GetInt(3))
                            End If
                        End If
                        FDM(X, Y).Y = rowskey
                    End If
                End If
                If AbovePOS = 0 And POS = -1 Then
                    If GeometryHelpers.Inter_ClosedPath_X(Stage.NodeX, Stage.NodeY, rowskey, rowskey2, FDM(X, Y - 1).X) Then
                        FDM(X, Y - 1).Y = rowskey2
                    End If
                End If
            Next
        Next
        'now include jump over RT wall/bottom of RT wall final lines....
        ColsKEY = FOSAU_GW.X
        ' ColsKEY follows the same rule as FEL, widened to NodeX(GetInt(3)) when the two outline
        ' points share an elevation.
        If Stage.NodeY(1) = Stage.NodeY(BinaryResources.GetInt(3)) Then ColsKEY = Math.Max(ColsKEY, Stage.NodeX(BinaryResources.GetInt(3)))
        For Y = 0 To Norows
            ' The upper bound keeps the look-ahead index X + GetInt(3) within the grid.
            For X = 0 To noCols - BinaryResources.GetInt(3)
                ' Nodes above NodeY(1) and within the base span from NodeX(0) to NodeX(0) +
                ' BaseWidth are tested. When the outline crossing at their elevation lies between
                ' such a node and the node GetInt(3) columns on, the next node is moved onto that
                ' crossing and marked as a bottom node with the resource material. This happens
                ' only if that next node lies below NodeY(1) and the current node is left of
                ' ColsKEY.
                If FDM(X, Y).Y > Stage.NodeY(1) And FDM(X, Y).X > Stage.NodeX(0) And FDM(X, Y).X < Stage.NodeX(0) + Stage.BaseWidth Then
                    LinChanged = GeometryHelpers.Inter_ClosedPath_Y(Stage.NodeX, Stage.NodeY, XPOS, YPOS, FDM(X, Y).Y)
                    If FDM(X, Y).X < XPOS And FDM(X + BinaryResources.GetInt(3), Y).X > XPOS And FDM(X + BinaryResources.GetInt(3), Y).X < YPOS Then
                        If FDM(X + 1, Y).Y < Stage.NodeY(1) And FDM(X, Y).X < ColsKEY Then
                            If LinChanged Then
                                FDM(X + 1, Y).X = XPOS
                                FDM(X + 1, Y).Y = FDM(X, Y).Y
                                FDM(X + 1, Y).Material = BinaryResources.GetInt(18)
                                FDM(X + 1, Y).IsBottom = True
                                FDM(X + 1, Y).IsTop = False
                            End If
                        End If
                    End If
                End If
            Next
        Next

        'GW grid refiner
        Refine_RTwall_NyA(CC, Stage, FDM, Results, FlowRowNoPOS, FOSAU_GW)
    End Sub
    Public Sub Set_FullFlowNodes_RT_Wal(ByVal CC As Integer, ByRef St As WallAnalysis.WallSolver, ByRef Stage1(,) As FlowNode, ByRef Results As AnalysisOptions, ByRef FlowRowNoPOS() As Integer, ByVal LastCol As Integer, ByVal LastRow As Integer, ByVal SecondLastRow As Integer, ByRef Stage As WallStressCalculator.WallData)
        Dim C, D, E, LastRowPOS As Integer
        Dim distB4BackS, dist23, z2_ As Double
        distB4BackS = Results.Z
        dist23 = Results.PrimaryValue
        Dim FEL As Double = St.RES.x
        If Stage.NodeY(1) = Stage.NodeY(BinaryResources.GetInt(3)) Then FEL = Math.Max(FEL, Stage.NodeX(BinaryResources.GetInt(3)))
        LastRowPOS = Stage1.GetUpperBound(0)
        E = Stage1.GetUpperBound(1)
        ' The outer columns and the first and last rows are skipped. In each interior column, the
        ' loop starts at that column's top flow row (at least 1).
        For C = 1 To LastRowPOS - 1
            For D = Math.Max(FlowRowNoPOS(C), 1) To E - 1
                ' Only nodes outside the wall get the standard boundary type 0 and a starting
                ' head. The head is Results.Z for nodes at or left of FEL and Results.PrimaryValue
                ' beyond it. For example, with FEL = 5, a node at X = 4 gets Z. Cohesion mirrors
                ' H.
                If Stage1(C, D).Material = -1 Then
                    Set_StandardGWTboundary(Stage1, C, D, 0)
                    If Stage1(C, D).X <= FEL Then z2_ = distB4BackS Else z2_ = dist23
                    Stage1(C, D).H = z2_
                    Stage1(C, D).Cohesion = Stage1(C, D).H
                End If
            Next
        Next
    End Sub
#End Region

End Module
