' Builds the finite-difference seepage grid around an inclined retaining wall and then sets its
' boundary conditions. Set_GroundWaterGrid_InclinedWall lays out the nodes, shapes them to the
' ground surface and the water table, and gives them soil properties and activity flags. It
' returns the wall column indices SuccSx and SuccDx and the wall-bottom row RigGW.
' Set_DefaultFlowBoundaries needs that finished grid: it uses those indices to fix heads on the
' wall columns, the outer verticals and the bottom row. When WallFlow is loaded, it then calls
' Set_PermeableWallNodes. Every boundary node stores its head in both H and Cohesion.
Partial Module FlowBoundaryHelpers


    ''' <summary>
    ''' Builds MyNode so that its columns follow the inclined wall face. Results come back through
    ''' the ByRef arguments: MyNode, ActNod (the free-surface row of each column), SuccSx/SuccDx
    ''' (the two wall-face columns) and RigGW (the row at the wall bottom).
    ''' </summary>
    Public Sub Set_GroundWaterGrid_InclinedWall(ByVal WallIndex As Integer,
                                                ByRef RetWall As WallAnalysis.RetainingWall,
                                                ByRef Stage As StageListHelpers.StageSettings,
                                                ByRef MyNode(,) As FlowNode,
                                                ByRef Options As AnalysisOptions,
                                                ByRef Fb As GraphDrawing2.GraphSettings,
                                                ByRef ActNod() As Integer,
                                                ByRef SuccSx As Integer,
                                                ByRef SuccDx As Integer,
                                                ByRef RigGW As Integer,
                                                ByRef BaseOpnz As List(Of EarthPressure.SoilLayer2),
                                                ByRef BasePointClss As SoilCodeDefaults.SoilCodeSet,
                                                ByRef slabs As SummaryTableBuilder.DesignSection,
                                                ByRef NVertGW As Integer,
                                                Stratigraphy As BoringHelpers.Boring,
                                                ByRef Use_FDM_Grid As Boolean,
                                                ByRef myWall As WallDesign.Wall,
                                                ByRef DEEPSOIL As CountryLookup.ProjectModel)


        '
        '************************************************************
        '*                                                          *
        '*     Genera la griglia oer le equazioni di infiltrazione  *
        '*         filtrante in versione multi best fit             *
        '*                                                          *
        '************************************************************


        Dim pi, deltaxInt, Wall_LenghtActivePart As Double

        ' NewIntNodes counts columns left of the wall face and HorExtNodes columns right of the
        ' far face. NewExtNodes first counts rows below the wall bottom, then the total rows, and
        ' later the array's row bound. Each variable is reused after meshing.
        Dim NewIntNodes, NewExtNodes, HorExtNodes As Integer

        ' p1 and p3 are the gaps above and below a target elevation; they pick which of two
        ' straddling nodes is moved onto it.
        Dim p1 As Double
        Dim p3 As Double
        Dim X1 As Double
        Dim X2 As Double
        ' Scratch value reused for the spacing cap, node abscissas and the face abscissa at a
        ' given elevation.
        Dim monitor As Double

        ' deltah is the vertical span being divided into rows. piezo holds the wall-bottom
        ' elevation while meshing and the water level in the free-surface pass.
        Dim deltah, piezo As Double

        Dim Y1, Y2, Y3 As Double

        Dim i, j, k As Integer

        ' Last column index; the allocation uses it as the first array bound.
        Dim top As Integer

        ' Elevation of the top grid row: the highest of the active wall top and every point of
        ' both surface profiles.
        Dim Y_FallBackPoint As Double

        ' Added to WallWidth to place the far face of the wall, where the right block of columns
        ' begins.
        Dim WallOffset As Double = myWall.GetPileOffsetBasedOnWallType()
        '
        'Apply for a new best fitting
        pi = BinaryResources.GetDouble(60)
        ' Starting spacing; it is only reduced below by Math.Min caps.
        deltaxInt = BinaryResources.GetDouble(60)

        Dim ActiveWallTop As Double
        Dim ActiveWallBottom As Double
        ' The active span comes from the slabs.Walls entry chosen by NVertGW. For any other
        ' NVertGW value, both bounds keep the Double default of zero.
        If NVertGW = 0 Then
            ActiveWallTop = slabs.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WallTopActive
            ActiveWallBottom = slabs.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WallBottomActive
        ElseIf NVertGW = BinaryResources.GetInt(0) Then
            ActiveWallTop = slabs.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).WallTopActive
            ActiveWallBottom = slabs.Walls(BinaryResources.GetInt(0)).Stages(WallIndex).WallBottomActive
        End If
        Wall_LenghtActivePart = ActiveWallTop - ActiveWallBottom


        ' When the active span equals GetDouble(8), the whole wall is used instead: it runs from
        ' MyWall.Top down by MyWall.L.
        If Wall_LenghtActivePart = BinaryResources.GetDouble(8) Then
            ActiveWallTop = slabs.Walls(BinaryResources.GetInt(1)).MyWall.Top
            ActiveWallBottom = (ActiveWallTop - slabs.Walls(BinaryResources.GetInt(1)).MyWall.L)
            Wall_LenghtActivePart = slabs.Walls(BinaryResources.GetInt(1)).MyWall.L
        End If

        ' Capping the vertical spacing at span / GetDouble(97) splits the active part into at
        ' least that many intervals. A result equal to GetDouble(8) is replaced by GetDouble(9).
        deltaxInt = Math.Min(deltaxInt, Wall_LenghtActivePart / BinaryResources.GetDouble(97))
        If deltaxInt = BinaryResources.GetDouble(8) Then deltaxInt = BinaryResources.GetDouble(9)

        pi = deltaxInt
        ' The horizontal spacing is also capped by the distance from the first left-surface point
        ' to the wall, divided by GetDouble(60) and rounded. The vertical spacing is then kept no
        ' larger than the horizontal one.
        monitor = Math.Round((RetWall.X - Stage.LeftSurface(BinaryResources.GetInt(1)).X) / BinaryResources.GetDouble(60), BinaryResources.GetInt(3))
        pi = Math.Min(pi, monitor)
        deltaxInt = Math.Min(deltaxInt, pi)

        ' X1 is the last left-surface point and X2 the first right-surface point. The first
        ' snapping pass only moves nodes at or left of X1, or at or right of X2.
        X1 = Math.Round(Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, BinaryResources.GetInt(2))
        X2 = Math.Round(Stage.RightSurface(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2))

        'Calculate starting terrain level for meshing up
        Y_FallBackPoint = ActiveWallTop
        ' Both profiles are scanned so that the top row is never below any ground point. Otherwise
        ' surface nodes could fall outside the grid.
        For i = BinaryResources.GetInt(1) To Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            Y_FallBackPoint = Math.Max(Stage.LeftSurface(i).Y, Y_FallBackPoint)
        Next i
        For i = BinaryResources.GetInt(1) To Stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))
            Y_FallBackPoint = Math.Max(Stage.RightSurface(i).Y, Y_FallBackPoint)
        Next i
        '
        'Calculate deft fo intermediate part of grid and generate nodal coordinate of this partition
        NewIntNodes = CInt(Int((RetWall.X - Fb.Xmin) / (pi + BinaryResources.GetDouble(9))))
        ' Int truncates the counts. For example, with RetWall.X = 12, Fb.Xmin = 0 and a divisor of
        ' 0.5, there are 24 left intervals; with RetWall.X = 11.9 there are 23. The right count is
        ' measured from the far face to Fb.Xmax.
        HorExtNodes = CInt(Int((Fb.Xmax - RetWall.X - (RetWall.WallWidth() + WallOffset)) / (pi + BinaryResources.GetDouble(9))))
        ' Total columns: the left intervals plus the right intervals plus the GetInt(0) offset for
        ' the wall pair.
        top = NewIntNodes + BinaryResources.GetInt(0) + HorExtNodes
        '
        '************************************************************
        '
        '**************** generazione della griglia in direzione verticale

        'Calculate deft fo intermediate part of grid and generate nodal coordinate of this partition
        RigGW = CInt(Int((Y_FallBackPoint - (ActiveWallTop - Wall_LenghtActivePart)) / (deltaxInt + BinaryResources.GetDouble(9))))
        ' RigGW counts rows from the top row down to the wall bottom; this line counts rows from
        ' the wall bottom to Fb.Ymin. For example, top 5, wall bottom -10 and divisor 0.5 give
        ' RigGW = 30.
        NewExtNodes = CInt(Int((ActiveWallTop - Wall_LenghtActivePart - Fb.Ymin) / (deltaxInt + BinaryResources.GetDouble(9))))
        '
        NewExtNodes = RigGW + BinaryResources.GetInt(0) + NewExtNodes
        '
        '*******************************
        '
        'Allocazione spazio per MyNode
        Try
            ' A failed allocation shows the exception text and is then passed on to the caller.
            MyNode = New FlowNode(top, NewExtNodes) {}
        Catch ex As Exception
            MsgBox(ex.ToString)
            Throw
        End Try

        ' ReDim Preserve keeps the values ActNod already holds. New entries start at zero, so a
        ' column with no free-surface crossing keeps such a value.
        ReDim Preserve ActNod(top)

        ' Seed node: every left-block abscissa is measured from this node's X, which is Fb.Xmin.
        MyNode(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).X = Fb.Xmin
        MyNode(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).Y = Y_FallBackPoint
        '

        Dim theta As Double = Math.Tan(RetWall.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        '
        '
        For j = BinaryResources.GetInt(1) To NewIntNodes
            ' Generate nodal abscissa for first vertical
            monitor = MyNode(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).X + (RetWall.X - Fb.Xmin) * j / NewIntNodes
            ' Upper rows are spaced evenly from Y_FallBackPoint down to the wall bottom, so row
            ' RigGW lands on it. X lies on the line from Fb.Xmin to the inclined face at that
            ' elevation. For example, with Fb.Xmin 0, RetWall.X 10, Top 5, Y 3 and theta 0.2, the
            ' face is at 10.4, and j = 2 of 4 sits 5.2 from the seed.
            deltah = Y_FallBackPoint - ActiveWallTop + Wall_LenghtActivePart
            For i = BinaryResources.GetInt(1) To RigGW
                MyNode(j, i).Y = Y_FallBackPoint - deltah * i / RigGW

                monitor = MyNode(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).X + (RetWall.X + (RetWall.Top - MyNode(j, i).Y) * theta - Fb.Xmin) * j / NewIntNodes
                MyNode(j, i).X = monitor
            Next i
            ' Below the wall bottom, each column is vertical at the abscissa of its row RigGW.
            ' Rows are spaced evenly down to Fb.Ymin, which is reached at i = NewExtNodes.
            deltah = ActiveWallTop - Wall_LenghtActivePart - Fb.Ymin
            piezo = ActiveWallTop - Wall_LenghtActivePart
            For i = RigGW + BinaryResources.GetInt(0) To NewExtNodes
                MyNode(j, i).X = monitor
                MyNode(j, i).Y = piezo - deltah * (i - RigGW) / (NewExtNodes - RigGW)
            Next i
            '
        Next j
        ' Right-block columns run from the far face (face plus WallWidth plus WallOffset) to
        ' Fb.Xmax. The first right column sits on the far face and column top sits on Fb.Xmax.
        For j = NewIntNodes + BinaryResources.GetInt(0) To top
            ' Generate nodal abscissa for first vertical
            monitor = RetWall.X + (RetWall.WallWidth() + WallOffset) + (Fb.Xmax - RetWall.X - (RetWall.WallWidth() + WallOffset)) * (j - NewIntNodes - BinaryResources.GetInt(0)) / (top - NewIntNodes - BinaryResources.GetInt(0))
            deltah = Y_FallBackPoint - ActiveWallTop + Wall_LenghtActivePart
            For i = BinaryResources.GetInt(1) To RigGW

                MyNode(j, i).Y = Y_FallBackPoint - deltah * i / RigGW

                ' Upper rows shift the far face by the same inclination as the near face,
                ' (RetWall.Top - Y) * theta. The remaining width to Fb.Xmax is shared out by
                ' column position.
                monitor = RetWall.X + (RetWall.WallWidth() + WallOffset) + (RetWall.Top - MyNode(j, i).Y) * theta + (Fb.Xmax - (RetWall.X + (RetWall.WallWidth() + WallOffset) + (RetWall.Top - MyNode(j, i).Y) * theta)) * (j - NewIntNodes - BinaryResources.GetInt(0)) / (top - NewIntNodes - BinaryResources.GetInt(0))
                MyNode(j, i).X = monitor
            Next i
            deltah = ActiveWallTop - Wall_LenghtActivePart - Fb.Ymin
            piezo = ActiveWallTop - Wall_LenghtActivePart
            For i = RigGW + BinaryResources.GetInt(0) To NewExtNodes
                MyNode(j, i).X = monitor
                MyNode(j, i).Y = piezo - deltah * (i - RigGW) / (NewExtNodes - RigGW)
            Next i
        Next j
        '


        WaterFlow_InsertBoundaryPointsAtLayers(Stratigraphy, MyNode, slabs.ProjectInfo)
        ' The bounds are read again from the array after each insertion step, so later loops cover
        ' any points added to MyNode by the layer or custom water-surface insertions.
        NewExtNodes = MyNode.GetUpperBound(BinaryResources.GetInt(0))
        If Stage.WaterData.UseWaterLine = True Then InsertPointsForCustomWaterSurface(MyNode, Stage.WaterData.CustomSurface, slabs, WallIndex)


        NewExtNodes = MyNode.GetUpperBound(BinaryResources.GetInt(0))
        top = MyNode.GetUpperBound(BinaryResources.GetInt(1))
        ' Inserted columns can shift the wall column, so it is located on the face before the
        ' rows are fitted.
        monitor = RetWall.X + (RetWall.Top - MyNode(NewIntNodes, BinaryResources.GetInt(1)).Y) * theta
        ' Columns are matched on the first row's abscissa, rounded to GetInt(2) digits. If no
        ' column matches the face, NewIntNodes keeps its value.
        If Math.Round(MyNode(NewIntNodes, BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) <> Math.Round(monitor, BinaryResources.GetInt(2)) Then
            For i = BinaryResources.GetInt(1) To MyNode.GetUpperBound(BinaryResources.GetInt(1))
                If Math.Round(MyNode(i, BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) = Math.Round(monitor, BinaryResources.GetInt(2)) Then
                    NewIntNodes = i
                    Exit For
                End If
            Next i
        End If
        ' First pass: the ground surface is laid onto the mesh. In each column, the first pair of
        ' nodes that straddles Y_Surface has its nearer node moved onto it. For example, with Y1
        ' 4.0, Y2 3.0 and surface 3.7, p1 0.3 < p3 0.7, so node i moves; with surface 3.2, the
        ' other node moves.
        For j = BinaryResources.GetInt(1) To top
            ' The loop stops GetInt(0) short of the last row, so the neighbour i + GetInt(0) stays
            ' inside the array.
            For i = BinaryResources.GetInt(1) To NewExtNodes - BinaryResources.GetInt(0)
                If Math.Round(MyNode(j, i).X, BinaryResources.GetInt(2)) <= X1 = True Or Math.Round(MyNode(j, i).X, BinaryResources.GetInt(2)) >= X2 = True Then
                    Y1 = MyNode(j, i).Y
                    Y2 = MyNode(j, i + BinaryResources.GetInt(0)).Y
                    Y3 = SurfaceCalculations.Y_Surface(WallIndex, MyNode(j, i).X, Stage, RetWall, DEEPSOIL, BinaryResources.GetInt(1) <> 0)
                    If Y1 >= Y3 = True And Y3 >= Y2 = True Then
                        p1 = Y1 - Y3
                        p3 = Y3 - Y2
                        If p1 < p3 Then
                            MyNode(j, i).Y = Y3
                            Exit For
                        Else
                            MyNode(j, i + BinaryResources.GetInt(0)).Y = Y3
                            Exit For
                        End If
                    End If
                End If
            Next i
        Next j

        'Look for active boundary elevation of left side boundary
        For i = BinaryResources.GetInt(1) To NewExtNodes
            ' After snapping, RigGW is found again as the wall-column row whose rounded elevation
            ' equals the wall bottom. If no row matches, the earlier value remains.
            If Math.Round(MyNode(NewIntNodes, i).Y, BinaryResources.GetInt(2)) = Math.Round(ActiveWallBottom, BinaryResources.GetInt(2)) Then
                RigGW = i
                Exit For
            End If
        Next i

        ' ActNod is resized to the column count after insertion, keeping its entries.
        ReDim Preserve ActNod(top)

        ' Free-surface pass: the water level Y_water is capped by the ground surface. Left of the
        ' face, the surface is read at Math.Min(X, X1), so nodes inside the band use the left
        ' profile's edge; right of the face, it is read at Math.Max(X, X2).
        For j = BinaryResources.GetInt(1) To top
            For i = BinaryResources.GetInt(1) To NewExtNodes - BinaryResources.GetInt(0)
                monitor = RetWall.X + (RetWall.Top - MyNode(j, i).Y) * theta
                Y1 = MyNode(j, i).Y
                Y2 = MyNode(j, i + BinaryResources.GetInt(0)).Y
                Y3 = Y_water(WallIndex, Stage.WaterData, MyNode(j, i).X, monitor)
                ' The uncapped water level is kept, and it becomes the head H of the free-surface
                ' node even where the node was moved to the lower ground surface.
                piezo = Y3
                monitor = RetWall.X + (RetWall.Top - MyNode(j, i).Y) * theta
                If MyNode(j, i).X <= monitor Then
                    Y3 = Math.Min(Y3, SurfaceCalculations.Y_Surface(WallIndex, Math.Min(MyNode(j, i).X, X1), Stage, RetWall, DEEPSOIL, BinaryResources.GetInt(1) <> 0))
                Else
                    Y3 = Math.Min(Y3, SurfaceCalculations.Y_Surface(WallIndex, Math.Max(MyNode(j, i).X, X2), Stage, RetWall, DEEPSOIL, BinaryResources.GetInt(1) <> 0))
                End If

                If Y1 >= Y3 = True And Y3 >= Y2 = True Then
                    p1 = Y1 - Y3
                    p3 = Y3 - Y2
                    If p1 < p3 Then
                        k = i
                    Else
                        k = i + BinaryResources.GetInt(0)
                    End If
                    ' The nearer straddling node becomes the column's free-surface node, and its
                    ' row is stored in ActNod(j). Only the first crossing per column is taken. A
                    ' column with no crossing keeps its previous ActNod entry.
                    MyNode(j, k).Y = Y3
                    MyNode(j, k).IsTop = BinaryResources.GetInt(0) <> 0
                    MyNode(j, k).H = piezo
                    ActNod(j) = k

                    ' Moving a wall-column node vertically would take it off the inclined face, so
                    ' its X is projected back onto the face. For the far-face column, the offset
                    ' WallWidth + WallOffset is added.
                    If j = NewIntNodes Then
                        MyNode(j, k).X = RetWall.X + (RetWall.Top - MyNode(j, k).Y) * theta
                    End If
                    If j = NewIntNodes + BinaryResources.GetInt(0) Then
                        MyNode(j, k).X = RetWall.X + (RetWall.WallWidth() + WallOffset) + (RetWall.Top - MyNode(j, k).Y) * theta
                    End If
                    Exit For
                End If
            Next i
        Next j
        For j = BinaryResources.GetInt(1) To top
            ' Where the last row and the row at offset GetInt(0) share an elevation, that row is
            ' recomputed from the last row and the row at offset GetInt(3), scaled by
            ' GetDouble(17).
            If MyNode(j, NewExtNodes).Y = MyNode(j, NewExtNodes - BinaryResources.GetInt(0)).Y Then
                MyNode(j, NewExtNodes - BinaryResources.GetInt(0)).Y = BinaryResources.GetDouble(17) * (MyNode(j, NewExtNodes).Y + MyNode(j, NewExtNodes - BinaryResources.GetInt(3)).Y)
            End If
        Next j
        ' Soil properties are read only for nodes at or below the ground surface; nodes above it
        ' keep whatever the FlowNode already held.
        If slabs.UseCustomLineMode = False Then
            For j = BinaryResources.GetInt(1) To top
                For k = BinaryResources.GetInt(1) To NewExtNodes
                    Y3 = SurfaceCalculations.Y_Surface(WallIndex, MyNode(j, k).X, Stage, RetWall, DEEPSOIL, BinaryResources.GetInt(1) <> 0)
                    If MyNode(j, k).Y <= Y3 Then
                        With UnitConversions.SoilAt_XYZ(WallIndex, MyNode(j, k).X, MyNode(j, k).Y, Stage, Stratigraphy, RetWall, BaseOpnz, BasePointClss, BinaryResources.GetInt(1) <> 0, slabs, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, DEEPSOIL.Slabs, DEEPSOIL, BinaryResources.GetDouble(8))
                            MyNode(j, k).SoilType = .SoilType
                            MyNode(j, k).kx = .ShearStiffnessX
                            MyNode(j, k).ky = .ShearStiffnessZ
                            MyNode(j, k).Weight = .PoissonRatio
                        End With
                    End If
                Next k
            Next j
        Else
            ' In custom line mode, each column gets its own equivalent boring. It is generated at
            ' the column's first-row X from the first surface line into a copy of Stratigraphy,
            ' and SoilAt_XYZ reads that copy. In these loops, i indexes columns and j rows.
            Dim RefStratigraphy As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            Stratigraphy.CopyTo(RefStratigraphy, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            For i = BinaryResources.GetInt(1) To top
                slabs.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(WallIndex, MyNode(i, BinaryResources.GetInt(1)).X, slabs, RefStratigraphy, BaseOpnz, DEEPSOIL)
                For j = BinaryResources.GetInt(1) To NewExtNodes
                    Y3 = SurfaceCalculations.Y_Surface(WallIndex, MyNode(i, j).X, Stage, RetWall, DEEPSOIL, BinaryResources.GetInt(1) <> 0)
                    If MyNode(i, j).Y <= Y3 Then
                        With UnitConversions.SoilAt_XYZ(WallIndex, MyNode(i, j).X, MyNode(i, j).Y, Stage, RefStratigraphy, RetWall, BaseOpnz, BasePointClss, BinaryResources.GetInt(1) <> 0, slabs, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, DEEPSOIL.Slabs, DEEPSOIL, BinaryResources.GetDouble(8))
                            MyNode(i, j).SoilType = .SoilType
                            MyNode(i, j).kx = .ShearStiffnessX
                            MyNode(i, j).ky = .ShearStiffnessZ
                            MyNode(i, j).Weight = .PoissonRatio
                        End With
                    End If
                Next j
            Next i
        End If


        ' Rows are numbered downward, so comparing the row index with ActNod gives the nodes at or
        ' below the free surface one IsActive state and the nodes above it the other.
        For i = BinaryResources.GetInt(1) To top
            For j = BinaryResources.GetInt(1) To NewExtNodes
                If j >= ActNod(i) = True Then
                    MyNode(i, j).IsActive = BinaryResources.GetInt(0) <> 0
                Else
                    MyNode(i, j).IsActive = BinaryResources.GetInt(1) <> 0
                End If
            Next j
        Next i

        'the active part of grid could extend beyond active width of wall. This happens when there is a user defined waterGrid
        'in front of the walls

        monitor = RetWall.X + (RetWall.Top - MyNode(NewIntNodes, BinaryResources.GetInt(1)).Y) * theta
        ' The free-surface pass may have moved wall-column nodes, so the face column is located
        ' again by the same rounded match.
        If Math.Round(MyNode(NewIntNodes, BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) <> Math.Round(monitor, BinaryResources.GetInt(2)) Then
            For i = BinaryResources.GetInt(1) To MyNode.GetUpperBound(BinaryResources.GetInt(1))
                If Math.Round(MyNode(i, BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) = Math.Round(monitor, BinaryResources.GetInt(2)) Then
                    NewIntNodes = i
                    Exit For
                End If
            Next i
        End If

        '
        'Calcolo degli indici delle verticali estreme del dominio di flusso
        HorExtNodes = NewIntNodes + BinaryResources.GetInt(0)
        ' SuccSx is the near-face column and SuccDx the column at offset GetInt(0) on the far
        ' face. Both are returned for the boundary setup, and HorExtNodes only carries the
        ' far-face index here.
        SuccSx = NewIntNodes 'caso vantaggioso
        SuccDx = HorExtNodes

        '
    End Sub

    '
    '=======================================================================
    '                 SET_DEFAULTFLOWBOUNDARIES
    '
    Public Sub Set_DefaultFlowBoundaries(ByVal WallIndex As Integer,
                            ByRef Solver As WallAnalysis.WallSolver,
                            ByRef Stage As StageListHelpers.StageSettings,
                            ByRef MyNode(,) As FlowNode,
                            ByRef nrtSuperiore As AnalysisOptions,
                            ByVal SuccSx As Integer,
                            ByVal SuccDx As Integer,
                            ByVal RigGW As Integer,
                            ByRef ConstantHead As Boolean,
                            ByRef WallFlow As FlowSettings)
        '*******************************************************************************
        '*                                                                             *
        ' Definizione delle condizioni al contorno tipo (versione multistrato)
        '                                                                             *
        '*******************************************************************************
        Dim pSup, pInf As Double
        ' imax is the last column and jmax the last row. Boundary nodes get IsTop/IsBottom flags,
        ' a head in both H and Cohesion, and, where called, a Set_StandardGWTboundary code.
        Dim j, jmax, i, imax, k As Integer
        '
        'Assegnazione delle condizioni al contorno
        imax = MyNode.GetUpperBound(BinaryResources.GetInt(1))
        jmax = MyNode.GetUpperBound(BinaryResources.GetInt(0))
        'Verifina della condizione al contorno lato sinistro
        If nrtSuperiore.UseWaterLine = False Then
            '
            pSup = nrtSuperiore.Z
            ' Without a water line, pSup is the head from Z and pInf the head from PrimaryValue.
            ' They are compared below to decide which outer vertical is treated as upstream.
            pInf = nrtSuperiore.PrimaryValue
            'RigGW ristrict it to the longitudinal profile
            '
            If ConstantHead = True Then
                ' When the ConstantHead argument is set, both wall columns are fixed for rows up
                ' to RigGW: the near face gets pSup with code GetInt(15), and the far face pInf
                ' with code GetInt(3). The closing nodes get codes GetInt(18) and GetInt(19).
                For j = BinaryResources.GetInt(0) To RigGW - BinaryResources.GetInt(0)
                    MyNode(SuccSx, j).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(SuccSx, j).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(SuccSx, j).H = pSup
                    MyNode(SuccSx, j).Cohesion = pSup
                    Set_StandardGWTboundary(MyNode, SuccSx, j, BinaryResources.GetInt(15))
                    '
                    MyNode(SuccDx, j).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(SuccDx, j).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(SuccDx, j).H = pInf
                    MyNode(SuccDx, j).Cohesion = pInf
                    Set_StandardGWTboundary(MyNode, SuccDx, j, BinaryResources.GetInt(3))
                    '
                Next j
                MyNode(SuccSx, RigGW).IsBottom = BinaryResources.GetInt(0) <> 0
                MyNode(SuccSx, RigGW).IsTop = BinaryResources.GetInt(1) <> 0
                MyNode(SuccSx, RigGW).H = pSup
                MyNode(SuccSx, RigGW).Cohesion = pSup
                Set_StandardGWTboundary(MyNode, SuccSx, j, BinaryResources.GetInt(18)) 'ExtLay
                '
                MyNode(SuccDx, j).IsBottom = BinaryResources.GetInt(0) <> 0
                MyNode(SuccDx, j).IsTop = BinaryResources.GetInt(1) <> 0
                MyNode(SuccDx, j).H = pInf
                MyNode(SuccDx, j).Cohesion = pInf
                Set_StandardGWTboundary(MyNode, SuccDx, j, BinaryResources.GetInt(19))             'ExtLay
            End If
            '
            If pSup >= pInf = True Then
                '
                For j = BinaryResources.GetInt(1) To jmax
                    ' With pSup >= pInf, every row of the first column is fixed at pSup.
                    MyNode(BinaryResources.GetInt(1), j).IsTop = BinaryResources.GetInt(0) <> 0
                    MyNode(BinaryResources.GetInt(1), j).IsBottom = BinaryResources.GetInt(1) <> 0
                    MyNode(BinaryResources.GetInt(1), j).Cohesion = pSup
                    MyNode(BinaryResources.GetInt(1), j).H = pSup
                Next j
                ' This test uses the option's ConstantHead, not the argument. When it is False,
                ' the last column gets code GetInt(15) on each node and GetInt(17) on its final
                ' node; when it is True, only flags and heads are set.
                If nrtSuperiore.ConstantHead = False Then
                    For j = BinaryResources.GetInt(0) To jmax - BinaryResources.GetInt(0)
                        MyNode(imax, j).IsBottom = BinaryResources.GetInt(0) <> 0
                        MyNode(imax, j).IsTop = BinaryResources.GetInt(1) <> 0
                        MyNode(imax, j).Cohesion = pInf
                        MyNode(imax, j).H = pInf
                        Set_StandardGWTboundary(MyNode, imax, j, BinaryResources.GetInt(15))
                    Next j
                    MyNode(imax, jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(imax, jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(imax, jmax).Cohesion = pInf
                    MyNode(imax, jmax).H = pInf
                    Set_StandardGWTboundary(MyNode, imax, jmax, BinaryResources.GetInt(17)) 'ExtLay
                Else
                    For j = BinaryResources.GetInt(0) To jmax - BinaryResources.GetInt(0)
                        MyNode(imax, j).IsBottom = BinaryResources.GetInt(1) <> 0
                        MyNode(imax, j).IsTop = BinaryResources.GetInt(0) <> 0
                        MyNode(imax, j).Cohesion = pInf
                        MyNode(imax, j).H = pInf
                    Next j
                End If
                '
                For i = BinaryResources.GetInt(0) To imax - BinaryResources.GetInt(0)
                    ' The bottom row takes its head by side of Solver.RES.x: for example, with
                    ' RES.x 10, a node at X 12 gets pInf and a node at exactly 10 gets pSup.
                    MyNode(i, jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(i, jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    If MyNode(i, jmax).X > Solver.RES.x Then
                        MyNode(i, jmax).Cohesion = pInf
                        MyNode(i, jmax).H = pInf
                    Else
                        MyNode(i, jmax).Cohesion = pSup
                        MyNode(i, jmax).H = pSup
                    End If
                    Set_StandardGWTboundary(MyNode, i, jmax, BinaryResources.GetInt(0))
                Next i
            Else
                'La prima verticale va portata al livello piezometrico inferiore
                If nrtSuperiore.ConstantHead = False Then
                    ' With pSup < pInf, the first column is handled by the option's ConstantHead
                    ' as above, but with codes GetInt(3) and GetInt(16). The last column is fixed
                    ' at pInf on every row.
                    For j = BinaryResources.GetInt(0) To jmax - BinaryResources.GetInt(0)
                        MyNode(BinaryResources.GetInt(1), j).IsTop = BinaryResources.GetInt(1) <> 0
                        MyNode(BinaryResources.GetInt(1), j).IsBottom = BinaryResources.GetInt(0) <> 0
                        MyNode(BinaryResources.GetInt(1), j).Cohesion = pSup
                        MyNode(BinaryResources.GetInt(1), j).H = pSup
                        Set_StandardGWTboundary(MyNode, BinaryResources.GetInt(1), j, BinaryResources.GetInt(3))
                    Next j
                    MyNode(BinaryResources.GetInt(1), jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(BinaryResources.GetInt(1), jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(BinaryResources.GetInt(1), jmax).Cohesion = pSup
                    MyNode(BinaryResources.GetInt(1), jmax).H = pSup
                    Set_StandardGWTboundary(MyNode, BinaryResources.GetInt(1), jmax, BinaryResources.GetInt(16)) 'ExtLay
                Else
                    For j = BinaryResources.GetInt(0) To jmax
                        MyNode(BinaryResources.GetInt(1), j).IsTop = BinaryResources.GetInt(0) <> 0
                        MyNode(BinaryResources.GetInt(1), j).IsBottom = BinaryResources.GetInt(1) <> 0
                        MyNode(BinaryResources.GetInt(1), j).Cohesion = pSup
                        MyNode(BinaryResources.GetInt(1), j).H = pSup
                    Next j
                End If
                '
                For j = BinaryResources.GetInt(1) To jmax
                    MyNode(imax, j).IsBottom = BinaryResources.GetInt(1) <> 0
                    MyNode(imax, j).IsTop = BinaryResources.GetInt(0) <> 0
                    MyNode(imax, j).Cohesion = pInf
                    MyNode(imax, j).H = pInf
                Next j
                '
                For i = BinaryResources.GetInt(0) To imax - BinaryResources.GetInt(0)
                    MyNode(i, jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(i, jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    If MyNode(i, jmax).X > Solver.RES.x Then
                        MyNode(i, jmax).Cohesion = pInf
                        MyNode(i, jmax).H = pInf
                    Else
                        MyNode(i, jmax).Cohesion = pSup
                        MyNode(i, jmax).H = pSup
                    End If
                    Set_StandardGWTboundary(MyNode, i, jmax, BinaryResources.GetInt(0))
                Next i
                '
                For k = BinaryResources.GetInt(1) To jmax
                    ' Only first-column nodes lying exactly at elevation pSup are flagged and
                    ' given head pSup; the comparison is an exact Double equality.
                    If MyNode(BinaryResources.GetInt(1), k).Y = pSup Then
                        MyNode(BinaryResources.GetInt(1), k).IsTop = BinaryResources.GetInt(0) <> 0
                        MyNode(BinaryResources.GetInt(1), k).H = pSup
                        MyNode(BinaryResources.GetInt(1), k).Cohesion = pSup
                    End If
                Next k
            End If

        Else
            ' With a water line, the wall heads are sampled on the custom surface at the first-row
            ' X of each wall column.
            pSup = nrtSuperiore.CustomSurface.Y_Surface(MyNode(SuccSx, BinaryResources.GetInt(1)).X)
            pInf = nrtSuperiore.CustomSurface.Y_Surface(MyNode(SuccDx, BinaryResources.GetInt(1)).X)
            'RigGW ristrict it to the longitudinal profile
            '
            If ConstantHead = True Then
                For j = BinaryResources.GetInt(0) To RigGW - BinaryResources.GetInt(0)
                    MyNode(SuccSx, j).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(SuccSx, j).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(SuccSx, j).H = pSup
                    MyNode(SuccSx, j).Cohesion = pSup
                    Set_StandardGWTboundary(MyNode, SuccSx, j, BinaryResources.GetInt(15))
                    '
                    MyNode(SuccDx, j).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(SuccDx, j).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(SuccDx, j).H = pInf
                    MyNode(SuccDx, j).Cohesion = pInf
                    Set_StandardGWTboundary(MyNode, SuccDx, j, BinaryResources.GetInt(3))
                Next j
                MyNode(SuccSx, RigGW).IsBottom = BinaryResources.GetInt(0) <> 0
                MyNode(SuccSx, RigGW).IsTop = BinaryResources.GetInt(1) <> 0
                MyNode(SuccSx, RigGW).H = pSup
                MyNode(SuccSx, RigGW).Cohesion = pSup
                Set_StandardGWTboundary(MyNode, SuccSx, j, BinaryResources.GetInt(18)) 'ExtLay
                '
                MyNode(SuccDx, j).IsBottom = BinaryResources.GetInt(0) <> 0
                MyNode(SuccDx, j).IsTop = BinaryResources.GetInt(1) <> 0
                MyNode(SuccDx, j).H = pInf
                MyNode(SuccDx, j).Cohesion = pInf
                Set_StandardGWTboundary(MyNode, SuccDx, j, BinaryResources.GetInt(19))     'ExtLay
            End If
            '
            pSup = nrtSuperiore.CustomSurface.Y_Surface(MyNode(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).X)
            ' The heads are sampled again at the first and last columns for the outer edges. After
            ' this, pSup and pInf hold the edge values rather than the wall values.
            pInf = nrtSuperiore.CustomSurface.Y_Surface(MyNode(imax, BinaryResources.GetInt(1)).X)
            If pSup >= pInf = True Then
                '
                For j = BinaryResources.GetInt(1) To jmax
                    MyNode(BinaryResources.GetInt(1), j).IsTop = BinaryResources.GetInt(0) <> 0
                    MyNode(BinaryResources.GetInt(1), j).IsBottom = BinaryResources.GetInt(1) <> 0
                    MyNode(BinaryResources.GetInt(1), j).Cohesion = pSup
                    MyNode(BinaryResources.GetInt(1), j).H = pSup
                Next j
                ' The edge handling repeats the no-water-line branch, with heads taken from the
                ' custom surface.
                If nrtSuperiore.ConstantHead = False Then
                    For j = BinaryResources.GetInt(0) To jmax - BinaryResources.GetInt(0)
                        MyNode(imax, j).IsBottom = BinaryResources.GetInt(0) <> 0
                        MyNode(imax, j).IsTop = BinaryResources.GetInt(1) <> 0
                        MyNode(imax, j).Cohesion = pInf
                        MyNode(imax, j).H = pInf
                        Set_StandardGWTboundary(MyNode, imax, j, BinaryResources.GetInt(15))
                    Next j
                    MyNode(imax, jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(imax, jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(imax, jmax).Cohesion = pInf
                    MyNode(imax, jmax).H = pInf
                    Set_StandardGWTboundary(MyNode, imax, jmax, BinaryResources.GetInt(17)) 'ExtLay
                Else
                    For j = BinaryResources.GetInt(0) To jmax
                        MyNode(imax, j).IsBottom = BinaryResources.GetInt(1) <> 0
                        MyNode(imax, j).IsTop = BinaryResources.GetInt(0) <> 0
                        MyNode(imax, j).Cohesion = pInf
                        MyNode(imax, j).H = pInf
                    Next j
                End If
                '
                For i = BinaryResources.GetInt(0) To imax - BinaryResources.GetInt(0)
                    MyNode(i, jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(i, jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    If MyNode(i, jmax).X > Solver.RES.x Then
                        MyNode(i, jmax).Cohesion = pInf
                        MyNode(i, jmax).H = pInf
                    Else
                        MyNode(i, jmax).Cohesion = pSup
                        MyNode(i, jmax).H = pSup
                    End If
                    Set_StandardGWTboundary(MyNode, i, jmax, BinaryResources.GetInt(0))
                Next i
            Else
                'La prima verticale va portata al livello piezometrico inferiore
                If nrtSuperiore.ConstantHead = False Then
                    For j = BinaryResources.GetInt(0) To jmax - BinaryResources.GetInt(0)
                        MyNode(BinaryResources.GetInt(1), j).IsTop = BinaryResources.GetInt(1) <> 0
                        MyNode(BinaryResources.GetInt(1), j).IsBottom = BinaryResources.GetInt(0) <> 0
                        MyNode(BinaryResources.GetInt(1), j).Cohesion = pSup
                        MyNode(BinaryResources.GetInt(1), j).H = pSup
                        Set_StandardGWTboundary(MyNode, BinaryResources.GetInt(1), j, BinaryResources.GetInt(3))
                    Next j
                    MyNode(BinaryResources.GetInt(1), jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(BinaryResources.GetInt(1), jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    MyNode(BinaryResources.GetInt(1), jmax).Cohesion = pSup
                    MyNode(BinaryResources.GetInt(1), jmax).H = pSup
                    Set_StandardGWTboundary(MyNode, BinaryResources.GetInt(1), jmax, BinaryResources.GetInt(16)) 'ExtLay
                Else
                    For j = BinaryResources.GetInt(0) To jmax
                        MyNode(BinaryResources.GetInt(1), j).IsTop = BinaryResources.GetInt(0) <> 0
                        MyNode(BinaryResources.GetInt(1), j).IsBottom = BinaryResources.GetInt(1) <> 0
                        MyNode(BinaryResources.GetInt(1), j).Cohesion = pSup
                        MyNode(BinaryResources.GetInt(1), j).H = pSup
                    Next j
                End If
                '
                For j = BinaryResources.GetInt(1) To jmax
                    MyNode(imax, j).IsBottom = BinaryResources.GetInt(1) <> 0
                    MyNode(imax, j).IsTop = BinaryResources.GetInt(0) <> 0
                    MyNode(imax, j).Cohesion = pInf
                    MyNode(imax, j).H = pInf
                Next j
                '
                For i = BinaryResources.GetInt(0) To imax - BinaryResources.GetInt(0)
                    MyNode(i, jmax).IsBottom = BinaryResources.GetInt(0) <> 0
                    MyNode(i, jmax).IsTop = BinaryResources.GetInt(1) <> 0
                    If MyNode(i, jmax).X > Solver.RES.x Then
                        MyNode(i, jmax).Cohesion = pInf
                        MyNode(i, jmax).H = pInf
                    Else
                        MyNode(i, jmax).Cohesion = pSup
                        MyNode(i, jmax).H = pSup
                    End If
                    Set_StandardGWTboundary(MyNode, i, jmax, BinaryResources.GetInt(0))
                Next i
                '
                For k = BinaryResources.GetInt(1) To jmax
                    ' As above, only first-column nodes exactly at the sampled left-edge level
                    ' pSup are marked.
                    If MyNode(BinaryResources.GetInt(1), k).Y = pSup Then
                        MyNode(BinaryResources.GetInt(1), k).IsTop = BinaryResources.GetInt(0) <> 0
                        MyNode(BinaryResources.GetInt(1), k).H = pSup
                        MyNode(BinaryResources.GetInt(1), k).Cohesion = pSup
                    End If
                Next k
            End If
        End If
        '
        'Imposta eventuali condizioni specifiche al contorno della vasca
        '
        If WallFlow.IsLoaded = True Then
            ' The custom branch left edge values in pSup and pInf, so the wall-column values are
            ' sampled again before the permeable wall is loaded. Without a water line, Z and
            ' PrimaryValue are passed unchanged.
            If nrtSuperiore.UseWaterLine = True Then
                pSup = nrtSuperiore.CustomSurface.Y_Surface(MyNode(SuccSx, BinaryResources.GetInt(1)).X)
                pInf = nrtSuperiore.CustomSurface.Y_Surface(MyNode(SuccDx, BinaryResources.GetInt(1)).X)
            End If
            Set_PermeableWallNodes(MyNode, pSup, pInf, RigGW, SuccSx, SuccDx)
        End If


    End Sub
    ''' <summary>
    ''' Fixes both wall columns for rows from GetInt(0) up to TopGrid. ColEX takes LevelH_Left and
    ''' ColIN takes LevelH_Right; the caller passes SuccSx and SuccDx.
    ''' </summary>
    Public Sub Set_PermeableWallNodes(ByRef MyNode(,) As FlowNode, ByRef LevelH_Left As Double, ByRef LevelH_Right As Double, ByRef TopGrid As Integer, ByRef ColEX As Integer, ByRef ColIN As Integer)
        ' The lower of the two levels is the threshold for both columns. For example, with left 5
        ' and right 2, a node at Y 3 on either column takes the first branch and a node at Y 1 the
        ' second.
        Dim q_lowerLevel As Double = Math.Min(LevelH_Left, LevelH_Right)
        'LOAD PERMEABLE WALL INTO GRID
        '
        Dim j As Integer
        For j = BinaryResources.GetInt(0) To TopGrid
            'Left Side
            MyNode(ColEX, j).IsBottom = BinaryResources.GetInt(1) <> 0 'is in defintion, forcing boundary condition will be removed if not verified
            MyNode(ColEX, j).IsTop = BinaryResources.GetInt(1) <> 0 'is in defintion, forcing boundary condition will be removed if not verified
            MyNode(ColEX, j).H = LevelH_Left
            MyNode(ColEX, j).Cohesion = LevelH_Left
            ' Nodes at or above the lower level have IsTop changed and get code GetInt(15) on the
            ' left column. Nodes below it get code GetInt(1).
            If MyNode(ColEX, j).Y >= q_lowerLevel Then
                MyNode(ColEX, j).IsTop = BinaryResources.GetInt(0) <> 0
                Set_StandardGWTboundary(MyNode, ColEX, j, BinaryResources.GetInt(15))     'ExtLay
            Else
                Set_StandardGWTboundary(MyNode, ColEX, j, BinaryResources.GetInt(1))
            End If
            'RIGHT side
            MyNode(ColIN, j).IsBottom = BinaryResources.GetInt(1) <> 0 'is in defintion, forcing boundary condition will be removed if not verified
            MyNode(ColIN, j).IsTop = BinaryResources.GetInt(1) <> 0 'is in definition forcing boundary condition will be removed if not verified
            MyNode(ColIN, j).H = LevelH_Right
            MyNode(ColIN, j).Cohesion = LevelH_Right
            ' The right column uses the same threshold, with code GetInt(3) above it and GetInt(1)
            ' below.
            If MyNode(ColIN, j).Y >= q_lowerLevel Then
                MyNode(ColIN, j).IsTop = BinaryResources.GetInt(0) <> 0
                Set_StandardGWTboundary(MyNode, ColIN, j, BinaryResources.GetInt(3))
            Else
                Set_StandardGWTboundary(MyNode, ColIN, j, BinaryResources.GetInt(1))
            End If
        Next j
    End Sub
End Module
