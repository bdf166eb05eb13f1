Partial Module GroundWaterSolver

    ' Seepage results of the finite difference flow net.
    Public Class SeepageSolver

        ' Darcy velocities of the flow net nodes from the solved heads: Vx = -kx dH/dx and
        ' Vy = -ky dH/dy, central differences between the active neighbours of a node (one-sided
        ' where a neighbour is missing or inactive). Nodes(column, row).
        Public Shared Sub CalculateVelocityField(ByRef Nodes(,) As FlowBoundaryHelpers.FlowNode)
            If Nodes Is Nothing Then Exit Sub
            Dim nC As Integer = Nodes.GetUpperBound(0)
            Dim nR As Integer = Nodes.GetUpperBound(1)
            For c As Integer = 0 To nC
                For r As Integer = 0 To nR
                    If Not Nodes(c, r).IsActive Then
                        Nodes(c, r).Vx = 0
                        Nodes(c, r).Vy = 0
                        Continue For
                    End If
                    Dim c1 As Integer = c, c2 As Integer = c
                    If c > 0 AndAlso Nodes(c - 1, r).IsActive Then c1 = c - 1
                    If c < nC AndAlso Nodes(c + 1, r).IsActive Then c2 = c + 1
                    Dim r1 As Integer = r, r2 As Integer = r
                    If r > 0 AndAlso Nodes(c, r - 1).IsActive Then r1 = r - 1
                    If r < nR AndAlso Nodes(c, r + 1).IsActive Then r2 = r + 1
                    Dim dx As Double = Nodes(c2, r).X - Nodes(c1, r).X
                    Dim dy As Double = Nodes(c, r2).Y - Nodes(c, r1).Y
                    If dx <> 0 Then Nodes(c, r).Vx = -Nodes(c, r).kx * (Nodes(c2, r).H - Nodes(c1, r).H) / dx Else Nodes(c, r).Vx = 0
                    If dy <> 0 Then Nodes(c, r).Vy = -Nodes(c, r).ky * (Nodes(c, r2).H - Nodes(c, r1).H) / dy Else Nodes(c, r).Vy = 0
                Next
            Next
        End Sub

        ''' <summary>
        ''' Steady flow net of a design section with several walls, for the stage stageIndex. The net
        ''' spans the first and the last wall, as the two-wall solver builds it (the walls between
        ''' them are not barriers in the net: guess, no file builds a net with more walls); a section
        ''' with one wall takes the single-wall solver. The heads are left in the given (first
        ''' wall's) stage's ReferenceFactors.
        ''' </summary>
        Public Shared Sub Solve_FiniteDifferenceFlowMultipleWalls(ByVal stageIndex As Integer, ByVal iterations As Integer, ByRef stage As StageListHelpers.StageSettings, ByRef graph As GraphDrawing2.GraphSettings, ByVal unitSystem As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByVal boring As BoringHelpers.Boring, ByRef modified As Boolean, ByRef model As CountryLookup.ProjectModel)
            Dim lastWall As Integer = section.GetNumberOfWalls()
            If lastWall <= 0 Then
                FlowBoundaryHelpers.Solve_FiniteDifferenceFlow(stageIndex, iterations, section.Walls(0).Settings, stage, stage.WaterData, graph, unitSystem, soils, codeSet, section, 0, boring, modified, section.Walls(0).MyWall, True, model)
            Else
                Dim rightStage As StageListHelpers.StageSettings = section.Walls(lastWall).Stages(stageIndex)
                FlowBoundaryHelpers.Solve_FiniteDifferenceFlow_2WALLS(stageIndex, iterations, stage, rightStage, stage.WaterData, rightStage.WaterData, graph, unitSystem, soils, codeSet, section, boring, modified, True, model)
            End If
            CalculateVelocityField(stage.ReferenceFactors)
        End Sub

        ''' <summary>
        ''' The filtration (mode 7) flow net of a section with several walls. The net is solved to the
        ''' state its iterations reach, as the steady solver does (guess: no file gives time steps or
        ''' storage for a transient solution).
        ''' </summary>
        Public Shared Sub Solve_FiniteDifferenceFlowMultipleWallsTransientFlow(ByVal stageIndex As Integer, ByVal iterations As Integer, ByRef stage As StageListHelpers.StageSettings, ByRef graph As GraphDrawing2.GraphSettings, ByVal unitSystem As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByVal boring As BoringHelpers.Boring, ByRef modified As Boolean, ByRef model As CountryLookup.ProjectModel)
            Solve_FiniteDifferenceFlowMultipleWalls(stageIndex, iterations, stage, graph, unitSystem, soils, codeSet, section, boring, modified, model)
        End Sub

        ''' <summary>
        ''' Soil stresses of the flow net nodes of a section with several walls: a node left of the
        ''' first wall takes that wall's left ground level (WaterData.Z), a node right of wall k
        ''' (and left of the next) the ground level of wall k's stage (WaterData.PrimaryValue), as
        ''' the two-wall routine zones them; with a water line the custom surface gives it. When a
        ''' stage is given, the nodes are kept as its ReferenceFactors.
        ''' </summary>
        Public Shared Sub Calculate_GWT_SoilStresses_MultWALLS(ByRef nn(,) As FlowBoundaryHelpers.FlowNode, ByVal nw As Integer, ByRef nb As BoringHelpers.Boring, ByVal nx As Integer, ByRef nd As List(Of EarthPressure.SoilLayer2), ByRef oe As SummaryTableBuilder.DesignSection, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nj As CountryLookup.ProjectModel, ByRef stage As StageListHelpers.StageSettings)
            If nn Is Nothing Then Exit Sub
            Dim lastWall As Integer = oe.GetNumberOfWalls()
            Dim n As FlowBoundaryHelpers.AnalysisOptions = oe.Walls(0).Stages(nw).WaterData
            Dim nsx, nsy, nSu As Double
            For j As Integer = 0 To nn.GetUpperBound(0)
                For i As Integer = 0 To nn.GetUpperBound(1)
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    If n.UseWaterLine Then
                        nSu = n.CustomSurface.Y_Surface(nsx)
                        nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, nb, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    Else
                        Dim k As Integer = -1
                        For w As Integer = 0 To lastWall
                            If nsx > oe.Walls(w).MyWall.X Then k = w
                        Next
                        If k < 0 Then
                            nSu = n.Z
                            k = 0
                        Else
                            nSu = oe.Walls(k).Stages(nw).WaterData.PrimaryValue
                        End If
                        nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, oe.Walls(k).Stages(nw), nb, oe.Walls(k).MyWall, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    End If
                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
            If stage IsNot Nothing Then stage.ReferenceFactors = nn
        End Sub

    End Class

End Module
