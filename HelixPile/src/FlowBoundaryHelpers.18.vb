' Builds the seepage grid for a section held by two walls, then applies default fixed-head
' boundaries to it. Set_GroundWaterGrid_2WALLS sizes a rectangular Node array from a mesh spacing
' capped by the wall geometry. It places columns in three zones (left of wall 1, between the
' walls, right of wall 2) and splits rows into two bands at each wall's toe level. It then snaps
' nodes to ground and water levels, assigns soil values and active flags, and returns wall column
' and toe row indices through its ByRef arguments. Set_DefaultFlowBoundaries_2WALLS takes indices
' of that kind with the same Node array and writes heads in place, so it must run after the grid
' exists.
Partial Module FlowBoundaryHelpers

    ' ===============================================================================
    '
    ' Set Grid for 2 walls
    '
    ' ===============================================================================
    Public Sub Set_GroundWaterGrid_2WALLS(ByVal StageIndex As Integer, ByRef LeftStage As StageListHelpers.StageSettings, ByRef RightStage As StageListHelpers.StageSettings, ByRef Node(,) As FlowNode, ByRef StartNode_Excavation_L1 As AnalysisOptions, ByRef StartNode_Excavation_L2 As AnalysisOptions, ByRef GridLimits As GraphDrawing2.GraphSettings, ByRef SurfaceNodeZ() As Integer, ByRef Wall1NodeX As Integer, ByRef Wall1NextNodeX As Integer, ByRef EndNodeZ As Integer, ByRef StartNodeL3X As Integer, ByRef EndNodeL3X As Integer, ByRef NumberOfNodePointsIn_Z2 As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByVal GridBoring As BoringHelpers.Boring, ByRef Section As SummaryTableBuilder.DesignSection, ByRef UseEquivalentBoring As Boolean, ByRef Project As CountryLookup.ProjectModel)

        ' Highest column index of Node, not a count: columns run from 0 to this value.
        Dim NumberofEndNodesasX As Integer
        Dim NumberOfNodePointsIn_Z As Integer
        Dim NumberofSections_L1 As Integer
        Dim NumberofSections_L3 As Integer
        Dim NumberofSections_L4 As Integer

        ' Mesh width
        Dim dX As Double = BinaryResources.GetDouble(60)
        ' Both spacings start from the same resource value, and the caps below can only shrink
        ' them.
        Dim dZ As Double = BinaryResources.GetDouble(60)

        ' A narrow zone left of wall 1 forces finer rows: its width is divided by the same
        ' resource divisor and rounded to one decimal.
        dZ = Math.Min(dZ, Math.Round((Section.Walls(0).MyWall.X - LeftStage.LeftSurface(0).X) / BinaryResources.GetDouble(60), 1))
        ' Unit systems at or above the resource threshold get one more upper limit on dZ.
        If Project.GeneralInfo.UnitSystem >= BinaryResources.GetInt(3) Then
            dZ = Math.Min(dZ, BinaryResources.GetDouble(83))
        End If
        ' Capping dZ by each wall length over a divisor keeps at least that many row intervals
        ' along each wall.
        dZ = Math.Min(dZ, Section.Walls(0).MyWall.L / BinaryResources.GetDouble(85))
        dZ = Math.Min(dZ, Section.Walls(1).MyWall.L / BinaryResources.GetDouble(97))
        ' dX starts from the capped dZ and is then tightened by the horizontal gaps.
        dX = dZ

        Dim CriticalTopLevel As Double
        Dim DeltaX As Double = Math.Round((Section.Walls(0).MyWall.X - LeftStage.LeftSurface(0).X) / BinaryResources.GetDouble(60), BinaryResources.GetInt(3))
        dX = Math.Min(dX, DeltaX)
        ' This cap uses the clear gap between the walls, the centre distance minus wall 1's width.
        dX = Math.Min(dX, (Section.Walls(1).MyWall.X - Section.Walls(0).MyWall.X - Section.Walls(0).MyWall.WallWidth()) / BinaryResources.GetDouble(60))
        ' After this line dZ equals dX, so the starting mesh has square cells.
        dZ = Math.Min(dZ, dX)

        ' Critical Vertical Heights
        CriticalTopLevel = Math.Max(LeftStage.WallTopActive, RightStage.WallTopActive)

        Dim DeltaZ As Double
        Dim YGround As Double
        Dim Z1 As Double
        Dim Z2 As Double
        Dim YD12 As Double
        Dim YD23 As Double
        Dim i As Integer
        Dim j As Integer
        Dim Y1 As Double
        Dim Y2 As Double
        Dim YSurface As Double = 0
        Dim YWater As Double
        Dim Ns3 As EarthPressure.SoilLayer2 = Nothing

        ' Row 0 is placed at CriticalTopLevel, so the grid top clears both active wall tops and
        ' every surface point on either side.
        For i = 0 To LeftStage.LeftSurface.GetUpperBound(0)
            CriticalTopLevel = Math.Max(LeftStage.LeftSurface(i).Y, CriticalTopLevel)
        Next

        For i = 0 To LeftStage.RightSurface.GetUpperBound(0)
            CriticalTopLevel = Math.Max(LeftStage.RightSurface(i).Y, CriticalTopLevel)
        Next

        For i = 0 To RightStage.RightSurface.GetUpperBound(0)
            CriticalTopLevel = Math.Max(RightStage.RightSurface(i).Y, CriticalTopLevel)
        Next

        ' Define grid limits
        GridLimits.Xmax = RightStage.RightSurface(RightStage.RightSurface.GetUpperBound(0)).X
        GridLimits.Xmin = LeftStage.LeftSurface(0).X

        '
        ' 1st Wall Left
        '
        NumberofSections_L1 = Int((Section.Walls(0).MyWall.X - GridLimits.Xmin) / dX)
        '
        ' 1st Wall Right
        '
        NumberofSections_L3 = Int((Section.Walls(1).MyWall.X - Section.Walls(0).MyWall.X - Section.Walls(0).MyWall.WallWidth()) / dX)
        '
        ' 2nd Wall Right
        '
        NumberofSections_L4 = Int((GridLimits.Xmax - Section.Walls(1).MyWall.X - Section.Walls(1).MyWall.WallWidth()) / dX)

        ' The two added 1s give the wall 1 column and the wall 2 column. For example, L1 = 5, L3 =
        ' 3 and L4 = 4 give an upper column index of 14, which is 15 columns.
        NumberofEndNodesasX = NumberofSections_L1 + 1 + NumberofSections_L3 + NumberofSections_L4 + 1

        ' Calculate Z difference
        Y1 = Section.Walls(0).Stages(StageIndex).WallBottomActive
        Y2 = Section.Walls(1).Stages(StageIndex).WallBottomActive

        ' When the stage flag fb is not set, the toe level is the wall's geometric toe, Top - L,
        ' and not the stage's active bottom.
        If Not Section.Walls(0).Stages(StageIndex).fb Then
            Y1 = Section.Walls(0).MyWall.Top - Section.Walls(0).MyWall.L
        End If

        If Not Section.Walls(1).Stages(StageIndex).fb Then
            Y2 = Section.Walls(1).MyWall.Top - Section.Walls(1).MyWall.L
        End If

        ' Int truncates, so this is the number of whole row intervals between the grid top and
        ' wall 1's toe. The divisor is dZ plus a resource increment.
        EndNodeZ = Int((CriticalTopLevel - Y1) / (dZ + BinaryResources.GetDouble(9)))

        ' Rows below the toe are counted the same way, down to GridLimits.Ymin.
        NumberOfNodePointsIn_Z = CInt(Int((Y1 - GridLimits.Ymin) / (dZ + BinaryResources.GetDouble(9))))

        ' Upper intervals, the toe row itself and the lower intervals together give the highest
        ' row index.
        NumberOfNodePointsIn_Z = EndNodeZ + 1 + NumberOfNodePointsIn_Z

        ' The toe row for wall 2 is counted separately. The wall 2 column and the zone to its
        ' right split their rows at Y2 using this value.
        NumberOfNodePointsIn_Z2 = Int((CriticalTopLevel - Y2) / (dZ + BinaryResources.GetDouble(9)))

        Try
            ' ReDim discards any earlier grid. A failed allocation is shown to the user and then
            ' rethrown, so the caller still sees the exception.
            ReDim Node(NumberofEndNodesasX, NumberOfNodePointsIn_Z)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Throw
        End Try

        ' Preserve keeps existing surface indices, and any new slots start at 0.
        ReDim Preserve SurfaceNodeZ(NumberofEndNodesasX)

        ' Left Boundary
        Node(0, 0).X = GridLimits.Xmin
        Node(0, 0).Y = CriticalTopLevel

        ' Columns between 0 and Wall1
        For i = 0 To NumberofSections_L1
            ' Columns are spaced linearly from Xmin to wall 1. For example, with Xmin 0, wall X 10
            ' and L1 = 5, column 2 sits at 4 and column 5 lands on 10.
            DeltaX = Node(0, 0).X + (Section.Walls(0).MyWall.X - GridLimits.Xmin) * i / NumberofSections_L1
            ' The upper band always ends at wall 1's geometric toe, Top - L, whatever Y1 holds.
            DeltaZ = CriticalTopLevel - Section.Walls(0).MyWall.Top + Section.Walls(0).MyWall.L

            For j = 0 To EndNodeZ
                Node(i, j).X = DeltaX
                ' Rows are spaced evenly from the top down. For example, top 10, DeltaZ 8 and
                ' EndNodeZ 4 put row 2 at 6 and row 4 at 2.
                Node(i, j).Y = CriticalTopLevel - DeltaZ * j / EndNodeZ
            Next

            DeltaZ = Y1 - GridLimits.Ymin
            YGround = Y1

            For j = EndNodeZ + 1 To NumberOfNodePointsIn_Z
                Node(i, j).X = DeltaX
                ' The lower band goes from Y1 down to Ymin, and the last row lands exactly on
                ' Ymin.
                Node(i, j).Y = YGround - DeltaZ * (j - EndNodeZ) / (NumberOfNodePointsIn_Z - EndNodeZ)
            Next

        Next

        For j = 0 To NumberOfNodePointsIn_Z
            ' Forces the wall 1 column to the exact wall X, so later equality tests on X do not
            ' fail because of floating-point division.
            Node(NumberofSections_L1, j).X = Section.Walls(0).MyWall.X
        Next

        ' Columns between Wall1 and Wall2
        For i = NumberofSections_L1 + 1 To NumberofSections_L1 + 1 + NumberofSections_L3

            ' The first column after wall 1 starts at its X plus its width. Column L1+1+L3 reaches
            ' wall 2's X.
            DeltaX = Section.Walls(0).MyWall.X + Section.Walls(0).MyWall.WallWidth() + (Section.Walls(1).MyWall.X - Section.Walls(0).MyWall.X - Section.Walls(0).MyWall.WallWidth()) * (i - NumberofSections_L1 - 1) / NumberofSections_L3
            DeltaZ = CriticalTopLevel - Section.Walls(0).MyWall.Top + Section.Walls(0).MyWall.L

            For j = 0 To EndNodeZ
                Node(i, j).X = DeltaX
                Node(i, j).Y = CriticalTopLevel - DeltaZ * j / EndNodeZ
            Next

            DeltaZ = Y1 - GridLimits.Ymin
            YGround = Y1

            For j = EndNodeZ + 1 To NumberOfNodePointsIn_Z
                Node(i, j).X = DeltaX
                Node(i, j).Y = YGround - DeltaZ * (j - EndNodeZ) / (NumberOfNodePointsIn_Z - EndNodeZ)
            Next

        Next


        ' Right Boundary
        DeltaX = Section.Walls(1).MyWall.X
        DeltaZ = CriticalTopLevel - Y2

        ' This is the last between-walls column, which sits on wall 2. Its rows are rebuilt here
        ' so they split at wall 2's toe level Y2 and not at Y1.
        i = NumberofSections_L3 + NumberofSections_L1 + 1
        For j = 0 To NumberOfNodePointsIn_Z2
            Node(i, j).X = DeltaX
            ' For example, top 10, Y2 = 2 and NumberOfNodePointsIn_Z2 = 4 give rows at 10, 8, 6, 4
            ' and 2.
            Node(i, j).Y = CriticalTopLevel - DeltaZ * j / NumberOfNodePointsIn_Z2
        Next

        DeltaZ = Y2 - GridLimits.Ymin
        YGround = Y2

        For j = NumberOfNodePointsIn_Z2 + 1 To NumberOfNodePointsIn_Z
            Node(i, j).X = DeltaX
            ' Below Y2 the remaining rows share the depth down to Ymin, so the last row again
            ' equals Ymin.
            Node(i, j).Y = YGround - DeltaZ * (j - NumberOfNodePointsIn_Z2) / (NumberOfNodePointsIn_Z - NumberOfNodePointsIn_Z2)
        Next

        '
        ' Wall 2 right region
        '
        For i = NumberofSections_L1 + 1 + NumberofSections_L3 + 1 To NumberofEndNodesasX

            ' The denominator reduces to NumberofSections_L4, so the last column lands on Xmax.
            DeltaX = Section.Walls(1).MyWall.X + Section.Walls(1).MyWall.WallWidth() + (GridLimits.Xmax - Section.Walls(1).MyWall.X - Section.Walls(1).MyWall.WallWidth()) * (i - NumberofSections_L1 - 1 - NumberofSections_L3 - 1) / (NumberofEndNodesasX - NumberofSections_L1 - 1 - NumberofSections_L3 - 1)
            ' The upper band in this zone ends at wall 2's geometric toe.
            DeltaZ = CriticalTopLevel - Section.Walls(1).MyWall.Top + Section.Walls(1).MyWall.L

            For j = 0 To NumberOfNodePointsIn_Z2
                Node(i, j).X = DeltaX
                Node(i, j).Y = CriticalTopLevel - DeltaZ * j / NumberOfNodePointsIn_Z2
            Next

            DeltaZ = Y2 - GridLimits.Ymin
            YGround = Y2

            For j = NumberOfNodePointsIn_Z2 + 1 To NumberOfNodePointsIn_Z
                Node(i, j).X = DeltaX
                Node(i, j).Y = YGround - DeltaZ * (j - NumberOfNodePointsIn_Z2) / (NumberOfNodePointsIn_Z - NumberOfNodePointsIn_Z2)
            Next

        Next


        ' ====================================================================================
        ' Insert boundary points at the soil layers and at the middle of the layers
        ' ====================================================================================
        Call WaterFlow_InsertBoundaryPointsAtLayers(GridBoring, Node, Section.ProjectInfo)

        ' Both calls receive Node itself. The row upper bound is then re-read from the array, not
        ' taken from the earlier count.
        Call WaterFlow_InsertBoundaryPointsAtMidLayer(GridBoring, Node, Section.ProjectInfo)

        NumberOfNodePointsIn_Z = Node.GetUpperBound(1)

        ' Find the ground surface heights
        For i = 0 To NumberofEndNodesasX

            ' For each column, this loop finds the first pair of adjacent rows that brackets the
            ' ground level and moves the nearer of the two onto it. For example, with Z1 = 5, Z2 =
            ' 4 and ground 4.7, YD12 = 0.3 is smaller, so row j moves to 4.7.
            For j = 0 To NumberOfNodePointsIn_Z - 1

                Z1 = Node(i, j).Y
                Z2 = Node(i, j + 1).Y

                ' Nodes up to wall 2 use the left stage with wall 1, and nodes right of wall 2 use
                ' the right stage with wall 2.
                If Node(i, j).X <= Section.Walls(0).MyWall.X Then
                    YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, LeftStage, Section.Walls(0).MyWall, Project, False)
                ElseIf Node(i, j).X > Section.Walls(0).MyWall.X And Node(i, j).X <= Section.Walls(1).MyWall.X Then
                    YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, LeftStage, Section.Walls(0).MyWall, Project, False)
                ElseIf Node(i, j).X > Section.Walls(1).MyWall.X Then
                    YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, RightStage, Section.Walls(1).MyWall, Project, False)
                End If


                If Z1 >= YGround And YGround >= Z2 Then

                    YD12 = Z1 - YGround
                    YD23 = YGround - Z2

                    ' Check which one of the node coordinates is closer
                    If YD12 < YD23 Then
                        Node(i, j).Y = YGround
                        ' Leaving at the first bracket means at most one node per column is moved.
                        Exit For
                    Else
                        Node(i, j + 1).Y = YGround
                        Exit For
                    End If
                End If

            Next

        Next

        ' Sets the wall 1 column back to the exact wall X after the insertions and snapping.
        For j = 0 To NumberOfNodePointsIn_Z
            Node(NumberofSections_L1, j).X = Section.Walls(0).MyWall.X
        Next

        ' Find the water surface heights
        For i = 0 To NumberofEndNodesasX

            For j = 0 To NumberOfNodePointsIn_Z - 1

                Z1 = Node(i, j).Y
                Z2 = Node(i, j + 1).Y

                If Node(i, j).X <= Section.Walls(0).MyWall.X Then
                    ' Y_water returns the water level at this X. It is kept in YGround at first
                    ' and saved in YWater below.
                    YGround = Y_water(StageIndex, LeftStage.WaterData, Node(i, j).X, Section.Walls(0).MyWall.X)
                    YSurface = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, LeftStage, Section.Walls(0).MyWall, Project, False)
                ElseIf Node(i, j).X > Section.Walls(0).MyWall.X And Node(i, j).X <= Section.Walls(1).MyWall.X Then
                    YGround = Y_water(StageIndex, LeftStage.WaterData, Node(i, j).X, Section.Walls(0).MyWall.X)
                    YSurface = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, LeftStage, Section.Walls(0).MyWall, Project, False)
                ElseIf Node(i, j).X > Section.Walls(1).MyWall.X Then
                    YGround = Y_water(StageIndex, RightStage.WaterData, Node(i, j).X, Section.Walls(1).MyWall.X)
                    YSurface = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, RightStage, Section.Walls(1).MyWall, Project, False)
                End If

                YWater = YGround
                ' Snapping uses the lower of water and ground, so water above ground snaps to the
                ' surface. H still receives the true water level.
                YGround = Math.Min(YGround, YSurface)

                If Z1 >= YGround And YGround >= Z2 Then
                    YD12 = Z1 - YGround
                    YD23 = YGround - Z2

                    ' Check which one of the node coordinates is closer
                    If j > 0 Then
                        ' When the upper node already sits on the ground surface and the water is
                        ' lower, the next node down takes the water level.
                        If Z1 = YSurface And YWater < Z1 Then
                            Node(i, j + 1).Y = YWater
                            Node(i, j + 1).IsTop = True
                            Node(i, j + 1).H = YWater
                            SurfaceNodeZ(i) = j + 1
                            Exit For
                        Else
                            ' Otherwise the nearer bracketing node moves to the capped level and
                            ' becomes the top node. SurfaceNodeZ records its row for the active
                            ' test later on.
                            If YD12 < YD23 Then
                                Node(i, j).Y = YGround
                                Node(i, j).IsTop = True
                                Node(i, j).H = YWater
                                SurfaceNodeZ(i) = j
                                Exit For
                            Else
                                Node(i, j + 1).Y = YGround
                                Node(i, j + 1).IsTop = True
                                Node(i, j + 1).H = YWater
                                SurfaceNodeZ(i) = j + 1
                                Exit For
                            End If
                        End If
                    Else
                        ' Row 0 uses the same surface-node case as above. The other cases are
                        ' handled differently here.
                        If Z1 = YSurface And YWater < Z1 Then
                            Node(i, j + 1).Y = YWater
                            Node(i, j + 1).IsTop = True
                            Node(i, j + 1).H = YWater
                            SurfaceNodeZ(i) = j + 1
                            Exit For

                        Else
                            ' If the rounded gap to the row below equals the resource constant,
                            ' row 1 takes the water level. Otherwise row 0 is moved to the ground
                            ' surface.
                            If Math.Round(YD23, BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                                Node(i, j + 1).Y = YWater
                                Node(i, j + 1).IsTop = True
                                Node(i, j + 1).H = YWater
                                SurfaceNodeZ(i) = j + 1
                                Exit For
                            Else
                                Node(i, j).Y = YSurface
                                Node(i, j).IsTop = True
                                Node(i, j).H = YWater
                                SurfaceNodeZ(i) = j
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Get the end node along Z axis at the first wall
        For j = 0 To NumberOfNodePointsIn_Z
            ' Row indices may have shifted since the count at the top, so the wall 1 toe row is
            ' found again. The search matches Y1 rounded to the resource precision.
            If Math.Round(Node(NumberofSections_L1, j).Y, BinaryResources.GetInt(2)) = Math.Round(Y1, BinaryResources.GetInt(2)) Then
                EndNodeZ = j
                Exit For
            End If
        Next

        ' Column index of wall 2, which is the last between-walls column.
        StartNodeL3X = NumberofSections_L1 + 1 + NumberofSections_L3

        For j = 0 To NumberOfNodePointsIn_Z
            ' Same search for wall 2's toe row. If no row matches, the earlier value stays.
            If Math.Round(Node(StartNodeL3X, j).Y, BinaryResources.GetInt(2)) = Math.Round(Y2, BinaryResources.GetInt(2)) Then
                NumberOfNodePointsIn_Z2 = j
                Exit For
            End If
        Next

        '
        ' Assign soil type for regular grid water nodes
        '
        Dim EquivalentBoring As BoringHelpers.Boring

        ' Soil values are read either straight from GridBoring or from an equivalent boring
        ' rebuilt for each column.
        If Not UseEquivalentBoring Then

            For i = 0 To NumberofEndNodesasX

                For j = 0 To NumberOfNodePointsIn_Z

                    If Node(i, j).X <= Section.Walls(1).MyWall.X Then
                        YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, LeftStage, Section.Walls(0).MyWall, Project, False)
                    Else
                        YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, RightStage, Section.Walls(1).MyWall, Project, False)
                    End If

                    ' Only nodes at or below the ground surface get soil values. Nodes above it
                    ' keep whatever they held.
                    If Node(i, j).Y <= YGround Then
                        If Node(i, j).X <= Section.Walls(0).MyWall.X Then
                            ' Nodes between the walls use the left stage and wall 1, which matches
                            ' the surface lookup above.
                            Ns3 = UnitConversions.SoilAt_XYZ(StageIndex, Node(i, j).X, Node(i, j).Y, LeftStage, GridBoring, Section.Walls(0).MyWall,
                                        SoilLayers, SoilCodes, False, Section, False, False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        ElseIf Node(i, j).X > Section.Walls(0).MyWall.X And Node(i, j).X <= Section.Walls(1).MyWall.X Then
                            Ns3 = UnitConversions.SoilAt_XYZ(StageIndex, Node(i, j).X, Node(i, j).Y, LeftStage, GridBoring, Section.Walls(0).MyWall,
                                        SoilLayers, SoilCodes, False, Section, False, False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        ElseIf Node(i, j).X > Section.Walls(1).MyWall.X Then
                            Ns3 = UnitConversions.SoilAt_XYZ(StageIndex, Node(i, j).X, Node(i, j).Y, RightStage, GridBoring, Section.Walls(1).MyWall,
                                        SoilLayers, SoilCodes, False, Section, False, False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        End If

                        ' Set Soil Type
                        Node(i, j).SoilType = Ns3.SoilType

                        ' Set hydraulic conductivity
                        Node(i, j).kx = Ns3.ShearStiffnessX
                        ' kx and ky come from the layer's separate X and Z fields, so horizontal
                        ' and vertical values can differ.
                        Node(i, j).ky = Ns3.ShearStiffnessZ

                        Node(i, j).Weight = Ns3.PoissonRatio
                    End If
                Next
            Next
        Else
            ' A fresh boring is filled through GridBoring.CopyTo, and GenerateEquivalentBoringAtX
            ' then rebuilds it for each column.
            EquivalentBoring = New BoringHelpers.Boring(False, False)
            GridBoring.CopyTo(EquivalentBoring, False, False)

            For i = 0 To NumberofEndNodesasX

                ' The boring is generated at the column's row 0 X. All rows of a column share one
                ' X, so one boring serves the whole column.
                Section.SurfaceLines(0).GenerateEquivalentBoringAtX(StageIndex, Node(i, 0).X, Section, EquivalentBoring, SoilLayers, Project)

                For j = 0 To NumberOfNodePointsIn_Z

                    If Node(i, j).X <= Section.Walls(1).MyWall.X Then
                        YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, LeftStage, Section.Walls(0).MyWall, Project, False)
                    Else
                        YGround = SurfaceCalculations.Y_Surface(StageIndex, Node(i, j).X, RightStage, Section.Walls(1).MyWall, Project, False)
                    End If

                    If Node(i, j).Y <= YGround Then
                        If Node(i, j).X <= Section.Walls(0).MyWall.X Then
                            Ns3 = UnitConversions.SoilAt_XYZ(StageIndex, Node(i, j).X, Node(i, j).Y, LeftStage, EquivalentBoring, Section.Walls(0).MyWall,
                                        SoilLayers, SoilCodes, False, Section, False, False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        ElseIf Node(i, j).X > Section.Walls(0).MyWall.X And Node(i, j).X <= Section.Walls(1).MyWall.X Then
                            Ns3 = UnitConversions.SoilAt_XYZ(StageIndex, Node(i, j).X, Node(i, j).Y, LeftStage, EquivalentBoring, Section.Walls(0).MyWall,
                                        SoilLayers, SoilCodes, False, Section, False, False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        ElseIf Node(i, j).X > Section.Walls(1).MyWall.X Then
                            Ns3 = UnitConversions.SoilAt_XYZ(StageIndex, Node(i, j).X, Node(i, j).Y, RightStage, EquivalentBoring, Section.Walls(1).MyWall,
                                        SoilLayers, SoilCodes, False, Section, False, False, False, Project.Slabs, Project, BinaryResources.GetDouble(8))
                        End If

                        ' Set Soil Type
                        Node(i, j).SoilType = Ns3.SoilType

                        ' Set hydraulic conductivity
                        Node(i, j).kx = Ns3.ShearStiffnessX
                        Node(i, j).ky = Ns3.ShearStiffnessZ

                        Node(i, j).Weight = Ns3.PoissonRatio
                    End If
                Next
            Next
        End If

        For i = 0 To NumberofEndNodesasX

            For j = 0 To NumberOfNodePointsIn_Z

                ' Define active and inactive water nodes
                If j >= SurfaceNodeZ(i) Then
                    Node(i, j).IsActive = True
                    Node(i, j).IsBase = False
                Else
                    Node(i, j).IsActive = False
                    Node(i, j).IsBase = True
                End If

            Next
        Next

        ' The returned index pairs are the wall 2 column with the column after it, and the wall 1
        ' column with the column after it.
        StartNodeL3X = NumberofSections_L1 + 1 + NumberofSections_L3 ' Wall2 node
        EndNodeL3X = StartNodeL3X + 1

        ' NumberofSections_L3 is reused here to hold the column just right of wall 1.
        NumberofSections_L3 = NumberofSections_L1 + 1
        Wall1NodeX = NumberofSections_L1
        Wall1NextNodeX = NumberofSections_L3

        ' Locate first boundary node
        If Node(NumberofSections_L1, 0).X <> Section.Walls(0).MyWall.X Then
            For i = 0 To Node.GetUpperBound(0)
                If Node(i, 0).X = Section.Walls(0).MyWall.X Then
                    Wall1NodeX = i
                    Wall1NextNodeX = Wall1NodeX + 1
                    Exit For
                End If
            Next

        End If
        ' Locate end boundary node
        If Node(StartNodeL3X, 0).X <> Section.Walls(1).MyWall.X Then
            For i = 0 To Node.GetUpperBound(0)
                If Node(i, 0).X = Section.Walls(1).MyWall.X Then
                    StartNodeL3X = i
                    EndNodeL3X = i + 1
                    Exit For
                End If
            Next
        End If

    End Sub


    ' ===========================================================================
    ' Set default boundaries -  2 walls
    ' ===========================================================================
    Public Sub Set_DefaultFlowBoundaries_2WALLS(ByVal StageIndex As Integer, ByRef LeftStage As StageListHelpers.StageSettings, ByRef RightStage As StageListHelpers.StageSettings,
                                             ByRef Node(,) As FlowNode,
                                             ByRef Start1 As AnalysisOptions, ByRef End1 As AnalysisOptions,
                                             ByVal Wall1OuterX As Integer, ByVal Wall1InnerX As Integer,
                                             ByVal Wall1EndZ As Integer, ByVal Wall2InnerX As Integer,
                                             ByVal Wall2OuterX As Integer,
                                             ByVal Wall2EndZ As Integer,
                                             ByRef Section As SummaryTableBuilder.DesignSection)

        ' Grid size is read from the array bounds, so this routine works with any Node array
        ' already built.
        Dim NumberOfEndNodesasX As Integer = Node.GetUpperBound(0)
        Dim NumberOfNodePointsIn_Z As Integer = Node.GetUpperBound(1)

        Dim z As Integer

        ' Three heads drive every boundary: Start1.Z for the left side, Start1.PrimaryValue inside
        ' the excavation and End1.PrimaryValue for the right side.
        Dim HeadLeft_L1 As Double = Start1.Z
        Dim HeadBelowTheExcavation_L2 As Double = Start1.PrimaryValue
        Dim HeadRight_Z1 As Double = End1.PrimaryValue

        '
        '  Left Boundary
        '
        If LeftStage.fb Then
            ' When fb is set, rows 1 to Wall1EndZ - 1 on both faces of wall 1 become fixed-head
            ' nodes. The outer face gets the left head and the inner face gets the excavation
            ' head, and both H and Cohesion are set to the same value.
            For z = 1 To Wall1EndZ - 1
                ' 1.1 -  Mark as fixed node
                Node(Wall1OuterX, z).IsBottom = True
                Node(Wall1OuterX, z).IsTop = False
                Node(Wall1OuterX, z).H = HeadLeft_L1
                Node(Wall1OuterX, z).Cohesion = HeadLeft_L1

                ' Each fixed node is also passed to Set_StandardGWTboundary. The outer and inner
                ' faces use different resource codes.
                Call Set_StandardGWTboundary(Node, Wall1OuterX, z, BinaryResources.GetInt(15))

                '1.2 - Set Ground surface away from the excavation level
                Node(Wall1InnerX, z).IsBottom = True
                Node(Wall1InnerX, z).IsTop = False
                Node(Wall1InnerX, z).H = HeadBelowTheExcavation_L2
                Node(Wall1InnerX, z).Cohesion = HeadBelowTheExcavation_L2

                Call Set_StandardGWTboundary(Node, Wall1InnerX, z, BinaryResources.GetInt(3))

            Next

            '  2.1 Intersection of the ECL and Boundary Node
            Node(Wall1OuterX, Wall1EndZ).IsBottom = True
            Node(Wall1OuterX, Wall1EndZ).IsTop = False
            Node(Wall1OuterX, Wall1EndZ).H = HeadLeft_L1
            Node(Wall1OuterX, Wall1EndZ).Cohesion = HeadLeft_L1

            ' After a completed loop z equals Wall1EndZ, so these calls address the same toe row
            ' as the assignments just above, with their own codes.
            Call Set_StandardGWTboundary(Node, Wall1OuterX, z, BinaryResources.GetInt(18))

            Node(Wall1InnerX, z).IsBottom = True
            Node(Wall1InnerX, z).IsTop = False
            Node(Wall1InnerX, z).H = HeadBelowTheExcavation_L2
            Node(Wall1InnerX, z).Cohesion = HeadBelowTheExcavation_L2

            Call Set_StandardGWTboundary(Node, Wall1InnerX, z, BinaryResources.GetInt(19))

        End If

        '
        '  Right Boundary
        '
        If RightStage.fb Then

            ' The same scheme for wall 2, mirrored: its inner face gets the excavation head and
            ' its outer face gets the right head.
            For z = 1 To Wall2EndZ - 1
                ' 1.1 -  Mark as fixed node
                Node(Wall2InnerX, z).IsBottom = True
                Node(Wall2InnerX, z).IsTop = False
                Node(Wall2InnerX, z).H = HeadBelowTheExcavation_L2
                Node(Wall2InnerX, z).Cohesion = HeadBelowTheExcavation_L2

                Call Set_StandardGWTboundary(Node, Wall2InnerX, z, BinaryResources.GetInt(15))

                '1.2 - Set Ground surface away from the excavation level
                Node(Wall2OuterX, z).IsBottom = True
                Node(Wall2OuterX, z).IsTop = False
                Node(Wall2OuterX, z).H = HeadRight_Z1
                Node(Wall2OuterX, z).Cohesion = HeadRight_Z1

                Call Set_StandardGWTboundary(Node, Wall2OuterX, z, BinaryResources.GetInt(3))

            Next

            '  2.1 Intersection of the ECL and Boundary Node
            Node(Wall2InnerX, Wall2EndZ).IsBottom = True
            Node(Wall2InnerX, Wall2EndZ).IsTop = False
            Node(Wall2InnerX, Wall2EndZ).H = HeadBelowTheExcavation_L2
            Node(Wall2InnerX, Wall2EndZ).Cohesion = HeadBelowTheExcavation_L2

            Call Set_StandardGWTboundary(Node, Wall2InnerX, z, BinaryResources.GetInt(18))

            Node(Wall2OuterX, z).IsBottom = True
            Node(Wall2OuterX, z).IsTop = False
            Node(Wall2OuterX, z).H = HeadRight_Z1
            Node(Wall2OuterX, z).Cohesion = HeadRight_Z1

            Call Set_StandardGWTboundary(Node, Wall2OuterX, z, BinaryResources.GetInt(19))

        End If

        ' Left boundary column
        For z = 0 To NumberOfNodePointsIn_Z
            ' Column 0 is written after the wall faces, so every row there ends with the left head
            ' and IsTop set. This also applies to any wall index that equals 0.
            Node(0, z).IsTop = True
            Node(0, z).IsBottom = False
            Node(0, z).Cohesion = HeadLeft_L1
            Node(0, z).H = HeadLeft_L1
        Next

        ' Right boundary column
        For z = 1 To NumberOfNodePointsIn_Z - 1
            ' The right column is written from row 1 to the second-to-last row. Row 0 of this
            ' column is not touched here.
            Node(NumberOfEndNodesasX, z).IsBottom = False
            Node(NumberOfEndNodesasX, z).IsTop = True
            Node(NumberOfEndNodesasX, z).Cohesion = HeadRight_Z1
            Node(NumberOfEndNodesasX, z).H = HeadRight_Z1

            Call Set_StandardGWTboundary(Node, NumberOfEndNodesasX, z, BinaryResources.GetInt(15))
        Next

        ' The bottom-right corner gets the right head and its own resource code, separate from the
        ' column loop.
        Node(NumberOfEndNodesasX, NumberOfNodePointsIn_Z).IsBottom = False
        Node(NumberOfEndNodesasX, NumberOfNodePointsIn_Z).IsTop = True
        Node(NumberOfEndNodesasX, NumberOfNodePointsIn_Z).Cohesion = HeadRight_Z1
        Node(NumberOfEndNodesasX, NumberOfNodePointsIn_Z).H = HeadRight_Z1

        Call Set_StandardGWTboundary(Node, NumberOfEndNodesasX, NumberOfNodePointsIn_Z, BinaryResources.GetInt(17))

        ' Bottom boundary row
        For z = 1 To NumberOfEndNodesasX - 1

            ' The bottom row skips both corner columns. Each node's head is chosen by its X
            ' relative to the two walls.
            Node(z, NumberOfNodePointsIn_Z).IsBottom = True
            Node(z, NumberOfNodePointsIn_Z).IsTop = False

            ' If node is between first and Wall2 -> Dam Boundary Condition
            If Node(z, NumberOfNodePointsIn_Z).X > Section.Walls(0).MyWall.X And Node(z, NumberOfNodePointsIn_Z).X < Section.Walls(1).MyWall.X Then
                ' Only nodes strictly between the walls take the excavation head. A node exactly
                ' at a wall X takes the head of the outer side.
                Node(z, NumberOfNodePointsIn_Z).Cohesion = HeadBelowTheExcavation_L2
                Node(z, NumberOfNodePointsIn_Z).H = HeadBelowTheExcavation_L2
            ElseIf Node(z, NumberOfNodePointsIn_Z).X <= Section.Walls(0).MyWall.X Then
                Node(z, NumberOfNodePointsIn_Z).Cohesion = HeadLeft_L1
                Node(z, NumberOfNodePointsIn_Z).H = HeadLeft_L1
            ElseIf Node(z, NumberOfNodePointsIn_Z).X >= Section.Walls(1).MyWall.X Then
                Node(z, NumberOfNodePointsIn_Z).Cohesion = HeadRight_Z1
                Node(z, NumberOfNodePointsIn_Z).H = HeadRight_Z1
            End If

            ' Every interior bottom node is passed with the literal code 1, whatever head it
            ' received.
            Call Set_StandardGWTboundary(Node, z, NumberOfNodePointsIn_Z, 1)

        Next

    End Sub

End Module
