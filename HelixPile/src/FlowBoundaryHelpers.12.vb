' Builds a structured node grid around a retaining wall for a seepage-style flow calculation and
' fills it with geometry, water-table rows and soil data. Set_GroundWaterGrid derives row and
' column spacing from the wall length and the ground surfaces, then lays out evenly spaced columns
' on each side of the wall and two row bands, above and below the wall bottom. After extra rows
' from the boring layers and the stage surfaces are inserted, nodes are snapped onto the ground
' surface and, through SetWaterNyA, onto the water line, which records the row that holds the
' water in each column. Soil properties, active flags and the wall column index are filled in
' last, so WaterRows must be current before the active pass runs.
Partial Module FlowBoundaryHelpers

    ''' <summary>
    ''' Resizes and fills Grid, WaterRows, WallRows, WallColumn and NextColumn through ByRef
    ''' parameters. ResolutionX and ResolutionY can only make the spacing finer: values not above
    ''' the resource constant leave it unchanged.
    ''' </summary>
    Public Sub Set_GroundWaterGrid(ByVal iP_zone As Int32, _
                               ByRef RetWall As WallAnalysis.RetainingWall,
                               ByRef Stage As StageListHelpers.StageSettings,
                               ByRef Grid(,) As FlowNode,
                               ByRef Options As AnalysisOptions,
                               ByRef Graph As GraphDrawing2.GraphSettings, _
                               ByRef WaterRows() As Int32, _
                               ByRef WallColumn As Int32, _
                               ByRef NextColumn As Int32, _
                               ByRef WallRows As Int32, _
                               ByRef Soils As List(Of EarthPressure.SoilLayer2), _
                               ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, _
                               ByRef Section As SummaryTableBuilder.DesignSection, _
                               ByRef WallSide As Int32, _
                               ByVal BoringData As BoringHelpers.Boring, _
                               ByRef UpdateFlag As Boolean, _
                               ByRef WallDef As WallDesign.Wall, _
                               ByRef Project As CountryLookup.ProjectModel, _
                    Optional ByVal ResolutionX As Double = -1, Optional ByVal ResolutionY As Double = -1)
        Dim Xdiv_Nbr As Int32, Ydiv_Nbr As Int32

        ' The pile offset is added to the wall width wherever the right-hand side starts, so no
        ' columns fall inside the wall thickness.
        Dim WallPileOffset As Double = WallDef.GetPileOffsetBasedOnWallType


        ' Both spacings start from the same constant and are afterwards only lowered through
        ' Math.Min.
        Dim Res_XDIV As Double = BinaryResources.GetDouble(60)
        Dim Res_Ydiv As Double = BinaryResources.GetDouble(60)


        Dim Zwall_t As Double
        Dim Zwall_b As Double

        ' WallSide picks which wall entry supplies the active top and bottom for this stage. For
        ' any other value both stay at the Double default of zero.
        If WallSide = 0 Then
            Zwall_t = Section.Walls(BinaryResources.GetInt(1)).Stages(iP_zone).WallTopActive
            Zwall_b = Section.Walls(BinaryResources.GetInt(1)).Stages(iP_zone).WallBottomActive
        ElseIf WallSide = BinaryResources.GetInt(0) Then
            Zwall_t = Section.Walls(BinaryResources.GetInt(0)).Stages(iP_zone).WallTopActive
            Zwall_b = Section.Walls(BinaryResources.GetInt(0)).Stages(iP_zone).WallBottomActive
        End If

        Dim Wall_L As Double = Zwall_t - Zwall_b

        ' When the active length equals this constant, the full wall geometry is used instead,
        ' with the bottom taken as Top minus L.
        If Wall_L = BinaryResources.GetDouble(8) Then
            Zwall_t = Section.Walls(BinaryResources.GetInt(1)).MyWall.Top
            Zwall_b = Zwall_t - Section.Walls(BinaryResources.GetInt(1)).MyWall.L
            Wall_L = Section.Walls(BinaryResources.GetInt(1)).MyWall.L
        End If

        ' The vertical spacing is capped at a fraction of the wall length, so a shorter wall gets
        ' thinner rows.
        Res_Ydiv = Math.Min(Res_Ydiv, Wall_L / BinaryResources.GetDouble(97))

        ' A spacing equal to this constant is replaced before it is used as a term in the division
        ' counts below.
        If Res_Ydiv = BinaryResources.GetDouble(8) Then Res_Ydiv = BinaryResources.GetDouble(9)

        ' The horizontal spacing starts equal to the vertical one. It is then capped by the
        ' left-surface-to-wall step XW, and the vertical spacing is capped by the result, so
        ' Res_Ydiv never exceeds Res_XDIV.
        Res_XDIV = Res_Ydiv

        Dim XW As Double
        XW = Math.Round((RetWall.X - Stage.LeftSurface(BinaryResources.GetInt(1)).X) / BinaryResources.GetDouble(60), BinaryResources.GetInt(3))
        Res_XDIV = Math.Min(Res_XDIV, XW)
        Res_Ydiv = Math.Min(Res_Ydiv, Res_XDIV)

        'THE RESOLUTION BASED ON NEIGHBOOR BORINGS
        If ResolutionX > BinaryResources.GetDouble(8) Then Res_XDIV = Math.Min(Res_XDIV, ResolutionX)
        If ResolutionY > BinaryResources.GetDouble(8) Then Res_Ydiv = Math.Min(Res_Ydiv, ResolutionY)

        Dim DIV As Double = BinaryResources.GetDouble(9)
        Dim Res_DIV As Double = BinaryResources.GetDouble(9)


        ' The unit system selects the constant added to each spacing in the count divisions.
        If Section.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then DIV = BinaryResources.GetDouble(1)

        Res_DIV = DIV


        '******Get the Y Max
        Dim I2d As Int32, j2d As Int32
        Dim Boundry_max_Y As Double

        ' The top boundary is the highest of the wall top and every point on both stage surfaces,
        ' so no ground lies above the first row.
        Boundry_max_Y = Zwall_t   'THIS ARE DEFINE IN 3 PARTs

        For I2d = BinaryResources.GetInt(1) To Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            Boundry_max_Y = Math.Max(Stage.LeftSurface(I2d).Y, Boundry_max_Y)
        Next


        For I2d = BinaryResources.GetInt(1) To Stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))
            Boundry_max_Y = Math.Max(Stage.RightSurface(I2d).Y, Boundry_max_Y)
        Next


        ' Int truncates, so the number of columns left of the wall rounds down. The exact wall X
        ' is then reached through even spacing rather than through the nominal step.
        Xdiv_Nbr = Int((RetWall.X - Graph.Xmin) / (Res_XDIV + DIV))

        Dim Xdiv_NBRR As Int32 = Int((Graph.Xmax - RetWall.X - (RetWall.WallWidth() + WallPileOffset)) / (Res_XDIV + DIV))


        Dim Xdiv_Total As Int32 = Xdiv_Nbr + BinaryResources.GetInt(0) + Xdiv_NBRR

        ' WallRows counts the rows from the top boundary down to the wall bottom (Zwall_t -
        ' Wall_L), and Res2Ydiv_nbr counts the rows from there down to Graph.Ymin.
        WallRows = Int((Boundry_max_Y - (Zwall_t - Wall_L)) / (Res_Ydiv + Res_DIV))

        Dim Res2Ydiv_nbr As Int32 = Int((Zwall_t - Wall_L - Graph.Ymin) / (Res_Ydiv + DIV))

        Ydiv_Nbr = WallRows + BinaryResources.GetInt(0) + Res2Ydiv_nbr


        Try
            ' If allocation fails, the error is shown and then passed on to the caller.
            Grid = New FlowNode(Xdiv_Total, Ydiv_Nbr) {}
        Catch ex As Exception
            MsgBox(ex.ToString)
            Throw
        End Try

        ' Preserve keeps the existing entries. The array is resized again after the row and column
        ' insertions.
        ReDim Preserve WaterRows(Xdiv_Total)


        'CREATE GRID POINTS________________________
        Grid(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).X = Graph.Xmin
        Grid(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).Y = Boundry_max_Y


        'IN WALL ELEMENT

        Dim DL1 As Double
        Dim DL2 As Double
        Dim DL3 As Double
        Dim DL4 As Double

        'COMPUTE DISTACE FOR WALL ELEMENT AREA
        For I2d = BinaryResources.GetInt(1) To Xdiv_Nbr
            ' Columns are spread evenly, so column Xdiv_Nbr lands on the wall X. For example, with
            ' Xmin 0, wall X 10 and Xdiv_Nbr 5, column 2 sits at 4.
            DL1 = Grid(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).X + (((RetWall.X - Graph.Xmin) * I2d) / Xdiv_Nbr)
            DL2 = Boundry_max_Y - (Zwall_t - Wall_L)
            For j2d = BinaryResources.GetInt(1) To WallRows
                Grid(I2d, j2d).X = DL1
                ' Rows in the upper band are spaced evenly, so row WallRows lands exactly on the
                ' wall bottom elevation.
                Grid(I2d, j2d).Y = Boundry_max_Y - (DL2 * j2d) / WallRows
            Next

            'NOT IN THE WALL AREA

            'compute the disatance to go from current point to bottom boundry
            DL2 = Zwall_t - Wall_L - Graph.Ymin
            DL3 = (Zwall_t - Wall_L)

            For j2d = WallRows + BinaryResources.GetInt(0) To Ydiv_Nbr
                Grid(I2d, j2d).X = DL1
                ' Rows in the lower band are spaced from the wall bottom down to Graph.Ymin. For
                ' example, with the bottom at -5, Ymin at -25 and ten rows, each row sits 2 lower
                ' than the one above it.
                Grid(I2d, j2d).Y = DL3 - ((DL2 * (j2d - WallRows)) / (Ydiv_Nbr - WallRows))
            Next

        Next


        ' The wall column is forced to the exact wall X to remove division round-off. The wall
        ' column is found later by exact equality.
        For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr
            Grid(Xdiv_Nbr, j2d).X = RetWall.X
        Next


        For I2d = Xdiv_Nbr + BinaryResources.GetInt(0) To Xdiv_Total

            ' The right-hand columns run evenly from the wall's far face (X + width + pile offset)
            ' to Graph.Xmax.
            DL1 = RetWall.X + (RetWall.WallWidth() + WallPileOffset) + (((Graph.Xmax - RetWall.X - (RetWall.WallWidth() + WallPileOffset)) * (I2d - Xdiv_Nbr - BinaryResources.GetInt(0))) / (Xdiv_Total - Xdiv_Nbr - BinaryResources.GetInt(0)))

            DL2 = Boundry_max_Y - (Zwall_t - Wall_L)

            For j2d = BinaryResources.GetInt(1) To WallRows
                Grid(I2d, j2d).X = DL1
                Grid(I2d, j2d).Y = Boundry_max_Y - (DL2 * j2d) / WallRows
            Next

            'NOT IN WALL AREA

            'compute the disatance to go from current point to bottom boundry
            DL2 = Zwall_t - Wall_L - Graph.Ymin
            DL3 = (Zwall_t - Wall_L)


            For j2d = WallRows + BinaryResources.GetInt(0) To Ydiv_Nbr
                Grid(I2d, j2d).X = DL1
                Grid(I2d, j2d).Y = DL3 - ((DL2 * (j2d - WallRows)) / (Ydiv_Nbr - WallRows))
            Next
        Next

        WaterFlow_InsertBoundaryPointsAtLayers(BoringData, Grid, Section.ProjectInfo)
        WaterFlow_InsertBoundaryPointsAtMidLayer(BoringData, Grid, Section.ProjectInfo)

        ' The row bound is read again after the layer insertions instead of being kept from
        ' before.
        Ydiv_Nbr = Grid.GetUpperBound(BinaryResources.GetInt(0))

        InsertPointsForStageSurface(Grid, Stage.LeftSurface, Project.GeneralInfo.UnitSystem, Xdiv_Nbr)
        ' The left surface is tied to the wall column and the right surface to the column after
        ' it.
        InsertPointsForStageSurface(Grid, Stage.RightSurface, Project.GeneralInfo.UnitSystem, Xdiv_Nbr + BinaryResources.GetInt(0))

        'include the custom surface
        If Stage.WaterData.UseWaterLine Then InsertPointsForCustomWaterSurface(Grid, Stage.WaterData.CustomSurface, Section, iP_zone)

        Ydiv_Nbr = Grid.GetUpperBound(BinaryResources.GetInt(0))

        Dim Ydiv_Nbr_Mark As Int32 = Grid.GetUpperBound(BinaryResources.GetInt(1))

        ' For each column, this finds the first pair of consecutive rows that brackets the ground
        ' surface and moves the nearer node onto it. For example, with Y 5 and 4 and the surface
        ' at 4.3, the gaps are 0.7 and 0.3, so the lower node moves to 4.3.
        For I2d = BinaryResources.GetInt(1) To Ydiv_Nbr_Mark
            'controle nodes values
            For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr - BinaryResources.GetInt(0)
                DL1 = Grid(I2d, j2d).Y
                DL2 = Grid(I2d, j2d + BinaryResources.GetInt(0)).Y
                DL3 = SurfaceCalculations.Y_Surface(iP_zone, Grid(I2d, j2d).X, Stage, RetWall, Project, BinaryResources.GetInt(1) <> 0)

                If DL1 >= DL3 And DL3 >= DL2 Then
                    DL1 -= DL3
                    DL4 = DL3 - DL2
                    If DL1 < DL4 Then
                        Grid(I2d, j2d).Y = DL3
                    Else
                        Grid(I2d, j2d + BinaryResources.GetInt(0)).Y = DL3
                    End If
                    Exit For
                End If
            Next
        Next

        'WE NEED TO KNOW WHAT IS THE DEFINED WallRows IN CLAY LAYER
        For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr
            ' WallRows is recomputed as the first row on the wall column whose rounded Y matches
            ' the wall bottom. If no row matches, the value from the layout is kept.
            If Math.Round(Grid(Xdiv_Nbr, j2d).Y, BinaryResources.GetInt(2)) = Math.Round(Zwall_b, BinaryResources.GetInt(2)) Then
                WallRows = j2d
                Exit For
            End If
        Next

        ' WaterRows gets one entry per column, up to the bound used as the column limit in the
        ' loops here.
        ReDim Preserve WaterRows(Ydiv_Nbr_Mark)

        'SET ANALYSIS TABLE
        SetWaterNyA(iP_zone, Grid, RetWall, Stage, Project, WaterRows)

        ' With a neighbour resolution given and no custom water line, extra rows are added just
        ' below the water level of each wall and below the last wall's primary value. WaterRows
        ' from the earlier SetWaterNyA call stays in use unless the later refresh runs.
        If ResolutionY > BinaryResources.GetDouble(8) AndAlso Not Stage.WaterData.UseWaterLine Then
            Dim waterLevels As New List(Of Double)

            'GET ALL NEIBOUR BORINGS DEPTHS AND ORDER FROM UP TO DOWN
            For In1 As Int32 = BinaryResources.GetInt(1) To Section.GetNumberOfWalls()
                ' Each level is offset down by ResolutionY, so the inserted row sits one
                ' resolution step under the water level.
                waterLevels.Add(Section.Walls(In1).Stages(iP_zone).WaterData.Z - ResolutionY)
            Next

            waterLevels.Add(Section.Walls(Section.GetNumberOfWalls()).Stages(iP_zone).WaterData.PrimaryValue - ResolutionY)

            'FIRST ROUND VALUES
            For In2 As Int32 = BinaryResources.GetInt(1) To waterLevels.Count - BinaryResources.GetInt(0)
                waterLevels(In2) = Math.Round(waterLevels(In2), BinaryResources.GetInt(16))
            Next

            'REMOVE REPEATED VALUES
            For In2 As Int32 = waterLevels.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1
                ' Each entry is compared with the entries before it after rounding. A later entry
                ' that matches an earlier one is removed.
                For In3 As Int32 = In2 - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                    If Math.Round(waterLevels(In2), BinaryResources.GetInt(2)) = Math.Round(waterLevels(In3), BinaryResources.GetInt(2)) Then
                        waterLevels.RemoveAt(In2)
                        Exit For
                    ElseIf waterLevels.Count <= BinaryResources.GetInt(0) Then
                        Exit For
                    End If
                Next
            Next

            'NOW THE GRID IN Y
            For In2 As Int32 = waterLevels.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                ' Levels that already coincide with a row Y in the first column are dropped, so
                ' Insert_GWProw never duplicates an existing row.
                For In3 As Int32 = BinaryResources.GetInt(1) To Grid.GetUpperBound(BinaryResources.GetInt(0))
                    If Math.Round(waterLevels(In2), BinaryResources.GetInt(2)) = Math.Round(Grid(BinaryResources.GetInt(1), In3).Y, BinaryResources.GetInt(2)) Then
                        waterLevels.RemoveAt(In2)
                        Exit For
                    ElseIf waterLevels.Count <= BinaryResources.GetInt(1) Then
                        Exit For
                    End If
                Next
            Next

            'INSERT NEW ROWS
            For Each value In waterLevels
                Insert_GWProw(Grid, value)
            Next

            'Re Assign Values on grid
            Ydiv_Nbr = Grid.GetUpperBound(BinaryResources.GetInt(0))

            ' SetWaterNyA is run again so that WaterRows and the snapped water nodes refer to the
            ' row indices after the insertions.
            If waterLevels.Count > BinaryResources.GetInt(1) Then SetWaterNyA(iP_zone, Grid, RetWall, Stage, Project, WaterRows)

        End If

        'To Aovid Elements with same coords
        For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr_Mark
            ' When the last two rows share a Y value, the second-to-last is moved to a constant
            ' multiple of the sum of its neighbours' Y values, so that no element has zero height.
            If Grid(j2d, Ydiv_Nbr).Y = Grid(j2d, Ydiv_Nbr - BinaryResources.GetInt(0)).Y Then Grid(j2d, Ydiv_Nbr - BinaryResources.GetInt(0)).Y = BinaryResources.GetDouble(17) * (Grid(j2d, Ydiv_Nbr).Y + Grid(j2d, Ydiv_Nbr - BinaryResources.GetInt(3)).Y)
        Next

        ' In normal mode the soil comes from BoringData directly. In custom line mode an
        ' equivalent boring is rebuilt for each column.
        If Not Section.UseCustomLineMode Then


            For I2d = BinaryResources.GetInt(1) To Ydiv_Nbr_Mark
                For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr  'get the surface elevation
                    DL3 = SurfaceCalculations.Y_Surface(iP_zone, Grid(I2d, j2d).X, Stage, RetWall, Project, BinaryResources.GetInt(1) <> 0)

                    ' Only nodes at or below the ground surface receive soil properties. Nodes
                    ' above it keep their existing field values.
                    If Grid(I2d, j2d).Y <= DL3 Then
                        'SET THE SOIL PPT
                        Dim soilAtPoint As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(iP_zone, Grid(I2d, j2d).X, Grid(I2d, j2d).Y,
                                                 Stage, BoringData, RetWall, Soils, SoilCodes, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0,
                                                  BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Project.Slabs, Project, BinaryResources.GetDouble(8))

                        Grid(I2d, j2d).SoilType = soilAtPoint.SoilType
                        Grid(I2d, j2d).kx = soilAtPoint.ShearStiffnessX
                        Grid(I2d, j2d).ky = soilAtPoint.ShearStiffnessZ
                        Grid(I2d, j2d).Weight = soilAtPoint.PoissonRatio

                    End If
                Next
            Next

        Else

            ' The per-column boring is generated into this separate object, and BoringData is only
            ' read through CopyTo.
            Dim Copy_CL As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            BoringData.CopyTo(Copy_CL, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

            For I2d = BinaryResources.GetInt(1) To Ydiv_Nbr_Mark
                ' Every node in a column shares the same X after the layout, so the first row's X
                ' stands for the whole column.
                Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(iP_zone, Grid(I2d, BinaryResources.GetInt(1)).X, Section, Copy_CL, Soils, Project)

                For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr
                    DL3 = SurfaceCalculations.Y_Surface(iP_zone, Grid(I2d, j2d).X, Stage, RetWall, Project, BinaryResources.GetInt(1) <> 0)

                    If Grid(I2d, j2d).Y <= DL3 Then
                        'SET THE SOIL PPT
                        Dim soilAtPoint As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(iP_zone, Grid(I2d, j2d).X, Grid(I2d, j2d).Y, Stage, Copy_CL, RetWall, Soils, SoilCodes, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0,
                                                                   BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Project.Slabs, Project, BinaryResources.GetDouble(8))

                        Grid(I2d, j2d).SoilType = soilAtPoint.SoilType
                        Grid(I2d, j2d).kx = soilAtPoint.ShearStiffnessX
                        Grid(I2d, j2d).ky = soilAtPoint.ShearStiffnessZ
                        Grid(I2d, j2d).Weight = soilAtPoint.PoissonRatio

                    End If


                Next
            Next

        End If

        'SET ALL OUT SIDE OF SOIL VALID, AT CASE OF CLAYtype
        For I2d = BinaryResources.GetInt(1) To Ydiv_Nbr_Mark
            For j2d = BinaryResources.GetInt(1) To Ydiv_Nbr
                ' Rows at or below the recorded water row of a column get one active value, and
                ' rows above it get the other. This is why WaterRows must be filled before this
                ' pass.
                If j2d >= WaterRows(I2d) Then
                    Grid(I2d, j2d).IsActive = BinaryResources.GetInt(0)
                Else
                    Grid(I2d, j2d).IsActive = BinaryResources.GetInt(1)
                End If
            Next
        Next


        'Return the column number at the wall X
        If Grid(Xdiv_Nbr, BinaryResources.GetInt(1)).X <> RetWall.X Then
            ' If the wall column index no longer sits at the wall X, this scans the first row for
            ' an exact X match. If nothing matches, the old index is kept.
            For I2d = BinaryResources.GetInt(1) To Grid.GetUpperBound(BinaryResources.GetInt(1))
                If Grid(I2d, BinaryResources.GetInt(1)).X = RetWall.X Then
                    Xdiv_Nbr = I2d
                    Exit For
                End If
            Next
        End If


        ' NextColumn is the index right after the wall column, which matches the column used for
        ' the right surface insertion.
        Xdiv_NBRR = Xdiv_Nbr + BinaryResources.GetInt(0)

        WallColumn = Xdiv_Nbr
        NextColumn = Xdiv_NBRR

    End Sub

    ''' <summary>
    ''' For each column, snaps one node onto the water level, capped at the ground surface. It marks
    ''' that node as the top node, stores its head and records its row in WaterRows. A column with
    ''' no bracketing row pair keeps its previous WaterRows entry and unchanged nodes.
    ''' </summary>
    Public Sub SetWaterNyA(ByRef iP_zone As Int32,
                           ByRef Nodes(,) As FlowNode,
                           ByRef RetWall As WallAnalysis.RetainingWall,
                           ByRef Stage As StageListHelpers.StageSettings,
                           ByRef Project As CountryLookup.ProjectModel, ByRef WaterRows() As Int32)

        ' Dimension bounds are used here the same way as in Set_GroundWaterGrid: this bound limits
        ' the column loop and the other one limits the row loop.
        Dim Ydiv_Nbr_Mark As Int32 = Nodes.GetUpperBound(BinaryResources.GetInt(1))

        Dim j As Int32 = Nodes.GetUpperBound(BinaryResources.GetInt(0))

        Dim DL1 As Double
        Dim DL2 As Double
        Dim DL3 As Double
        Dim DL4 As Double


        Dim WaterHead As Double = BinaryResources.GetInt(1)


        For I2d = BinaryResources.GetInt(1) To Ydiv_Nbr_Mark
            For j2d = BinaryResources.GetInt(1) To j - BinaryResources.GetInt(0)  'get the surface elevation

                DL1 = Nodes(I2d, j2d).Y
                DL2 = Nodes(I2d, j2d + BinaryResources.GetInt(0)).Y

                ' The water elevation at the node X is computed from the stage water data, with
                ' the wall X passed as a reference.
                DL3 = Y_water(iP_zone, Stage.WaterData, Nodes(I2d, j2d).X, RetWall.X)

                ' WaterHead keeps the water level before it is capped. H therefore holds the
                ' water level, not the snapped node Y.
                WaterHead = DL3
                DL3 = Math.Min(DL3, SurfaceCalculations.Y_Surface(iP_zone, Nodes(I2d, j2d).X, Stage, RetWall, Project, BinaryResources.GetInt(1) <> 0))

                ' The capped level must lie between the node and the one below it. The nearer of
                ' the two is moved onto it. For example, Y 3 and 2 with the level at 2.8 gives
                ' gaps of 0.2 and 0.8, so the upper node moves.
                If DL1 >= DL3 And DL3 >= DL2 Then
                    DL1 -= DL3
                    DL4 = DL3 - DL2
                    If DL1 < DL4 Then
                        Nodes(I2d, j2d).Y = DL3
                        Nodes(I2d, j2d).IsTop = BinaryResources.GetInt(0)
                        Nodes(I2d, j2d).H = WaterHead
                        ' The row index is recorded so that the active-flag pass can split each
                        ' column at the water row.
                        WaterRows(I2d) = j2d
                    Else
                        Nodes(I2d, j2d + BinaryResources.GetInt(0)).Y = DL3
                        Nodes(I2d, j2d + BinaryResources.GetInt(0)).IsTop = BinaryResources.GetInt(0)
                        Nodes(I2d, j2d + BinaryResources.GetInt(0)).H = WaterHead
                        WaterRows(I2d) = j2d + BinaryResources.GetInt(0)
                    End If
                    Exit For
                End If
            Next

        Next
    End Sub


End Module
