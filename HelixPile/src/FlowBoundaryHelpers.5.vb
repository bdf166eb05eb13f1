Partial Module FlowBoundaryHelpers

#Region "Methods"

    ''' <summary>
    ''' Picks the water routine for one stage from ActiveWall.WaterData.Mode, runs the matching
    ''' solver and then tries the hydraulic gradient for the wall at WallIndex. Before the solver it
    ''' announces the method through GUI_Progress when one is given and records a "Method :" line in
    ''' ActiveWall.MyXML. Mode values without a Case, such as 6, run no water routine but still
    ''' reach the gradient step. Results end up in g_SCP's node arrays or in
    ''' ActiveWall.ReferenceFactors, depending on the branch taken.
    ''' </summary>
    Public Sub Calculate_WaterPressures_2WALLS(ByVal g_i_WallIndex As Integer, ByRef g_SCP As WallAnalysis.WallSolver, ByRef ActiveWall As StageListHelpers.StageSettings, ByRef PassiveWall As StageListHelpers.StageSettings, ByRef ActiveNumericSCP As AnalysisOptions, ByRef PassiveNumericSCP As AnalysisOptions, ByVal AddedSurcharge As BoringHelpers.Boring, ByVal WallIndex As Integer, ByVal UnitSystem As ProjectInfoHelper.ProjectInfo2, ByRef FEM_Data As List(Of EarthPressure.SoilLayer2), ByRef SPT_Ncorr As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef IsLastIteration As Boolean, ByVal Is_Seismic As Boolean, ByRef GUI_Progress As FileUtilities.LogFile, ByRef Temp_LEM_Data As CountryLookup.ProjectModel)

        ' ProjInfo is the section's GroundProfile. Its bounds are taken from UnitSystem's Left,
        ' Right, Top and Bottom, and it is the graph handed to every finite-difference solver
        ' below.
        Dim ProjInfo As GraphDrawing2.GraphSettings = section.GroundProfile
        With ProjInfo
            .Xmax = UnitSystem.Right
            .Xmin = UnitSystem.Left
            .Ymax = UnitSystem.Top
            .Ymin = UnitSystem.Bottom
        End With

        ' Whatever the mode, both stages get the same resource value for WaterElevationCenter, and
        ' their head levels and flag are reset just below, before any method runs.
        ActiveWall.WaterElevationCenter = BinaryResources.GetDouble(8)
        PassiveWall.WaterElevationCenter = BinaryResources.GetDouble(8)

        Dim g_i_UnitSystem As Integer = section.Geometry.UnitSystem

        Dim UsedWaterCalculationMethod_Index As Integer

        Dim iii As Integer

        iii = BinaryResources.GetInt(3)

        ActiveWall.HeadLevels = BinaryResources.GetDouble(3)
        ActiveWall.HeadLevelsSet = CBool(BinaryResources.GetInt(1))

        PassiveWall.HeadLevels = BinaryResources.GetDouble(3)
        PassiveWall.HeadLevelsSet = CBool(BinaryResources.GetInt(1))

        ' Only the active stage's mode decides the method; PassiveWall.WaterData.Mode is not read
        ' here.
        UsedWaterCalculationMethod_Index = ActiveWall.WaterData.Mode

        Select Case UsedWaterCalculationMethod_Index

            Case Is = 0 ' HYDROSTATIC

                ' GUI_Progress is optional. Each message write is guarded by a Nothing check,
                ' while the XML method line is written regardless.
                If GUI_Progress IsNot Nothing Then
                    GUI_Progress.WriteMSG(TextDecoder.Decode("", 60578))
                End If
                ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)

                Water_Hydrostatic(g_i_WallIndex, g_SCP, ActiveWall, ActiveNumericSCP, section, GUI_Progress)

            Case Is = 1 'SF

                If GUI_Progress IsNot Nothing Then
                    GUI_Progress.WriteMSG(TextDecoder.Decode("", 61273))
                End If
                ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)

                ' Case 1 needs an upper boring. Without one the stage falls back to hydrostatic
                ' pressures, and the fallback is noted in the XML after the method line.
                If ActiveWall.HasUpperBoring Then

                    ' Two new borings, one for each side of the wall, are filled through
                    ' AddedSurcharge.CopyTo. The line and zone adjustments below work on these
                    ' two, not on AddedSurcharge.
                    Dim ActiveWallOuterBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                    Dim PassiveWallOuterBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                    AddedSurcharge.CopyTo(ActiveWallOuterBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                    AddedSurcharge.CopyTo(PassiveWallOuterBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                    ' With custom surface lines, each boring is rebuilt at an x position: the
                    ' active one at g_SCP.RES.x and the passive one at the X of a RightSurface
                    ' point. On each side the line index argument is read from the resources
                    ' before the SurfaceLines index.
                    If section.UseCustomLineMode Then
                        Dim ActiveLineIndex As Integer = BinaryResources.GetInt(1)
                        section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ActiveLineIndex, g_SCP.RES.x, section, ActiveWallOuterBoring, FEM_Data, Temp_LEM_Data)
                        Dim PassiveLineIndex As Integer = BinaryResources.GetInt(1)
                        section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PassiveLineIndex, ActiveWall.RightSurface(BinaryResources.GetInt(1)).X, section, PassiveWallOuterBoring, FEM_Data, Temp_LEM_Data)
                    End If

                    ' Zone adjustment runs at the same two x positions, and only when the section
                    ' has more soil zones than the resource threshold.
                    If section.SoilZones.Count > BinaryResources.GetInt(1) Then
                        SoilModel.SoilZone.AdjustBoringForZones(ActiveWallOuterBoring, g_i_WallIndex, g_SCP.RES.x, FEM_Data, section.SoilZones)
                        SoilModel.SoilZone.AdjustBoringForZones(PassiveWallOuterBoring, g_i_WallIndex, ActiveWall.RightSurface(BinaryResources.GetInt(1)).X, FEM_Data, section.SoilZones)
                    End If

                    ' The simplified flow routine takes both borings, the project info and the
                    ' ground water of a resource-chosen wall, and works on g_SCP.
                    Water_SimpleFlow(g_i_WallIndex, g_SCP, ActiveWall, ActiveNumericSCP, ActiveWallOuterBoring, FEM_Data, section.ProjectInfo, section.Walls(BinaryResources.GetInt(1)).GroundWater, GUI_Progress, PassiveWallOuterBoring)

                Else

                    ActiveWall.MyXML.Add_SimpleText("NO UPPER BORING-->Calculation of HYDROSTATIC Pressures")
                    Water_Hydrostatic(g_i_WallIndex, g_SCP, ActiveWall, ActiveNumericSCP, section, GUI_Progress)

                End If

            Case Is = 2 ' FINITE DIFFERENCE

                ' When the wall count equals the resource value, the two-wall flow net is used.
                ' Any other count goes to the multi-wall SeepageSolver path.
                If section.GetNumberOfWalls() = BinaryResources.GetInt(0) Then

                    If GUI_Progress IsNot Nothing Then
                        GUI_Progress.WriteMSG(TextDecoder.Decode("", 63016))
                    End If
                    ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)
                    ' pv is fetched by late binding: CallByName reads a property of the wall
                    ' section at WallIndex whose name is decoded at run time. A wrong name
                    ' therefore shows up only as a run-time error.
                    Dim pv As Object = CallByName(section.GetWallSection(WallIndex, Temp_LEM_Data), TextDecoder.Decode("", 62704), CallType.Get)
                    ' Whichever way this comparison goes, the same two calls run when WallIndex is
                    ' 0. The value of pv does not change which solver runs, although it is still
                    ' read and compared.
                    If pv <> BinaryResources.GetInt(18) Then

                        ' The flow net is solved only for the call with WallIndex 0. Calls for
                        ' other wall indices write their messages but solve nothing here.
                        If WallIndex = 0 Then
                            ' The iteration count comes from WaterFlowSuggestedIterations, using
                            ' the surcharge boring, the soils and the higher of the left level Z
                            ' and the right level PrimaryValue. The stress routine is then given
                            ' ActiveWall.ReferenceFactors, so it runs on the nodes as the solve
                            ' leaves them.
                            Solve_FiniteDifferenceFlow_2WALLS(g_i_WallIndex, WaterFlowSuggestedIterations(AddedSurcharge, FEM_Data, Math.Max(ActiveWall.WaterData.Z, ActiveWall.WaterData.PrimaryValue)), ActiveWall, PassiveWall, ActiveNumericSCP, PassiveNumericSCP, ProjInfo, UnitSystem.UnitSystem, FEM_Data, SPT_Ncorr, section, AddedSurcharge, IsLastIteration, Is_Seismic, Temp_LEM_Data)
                            Calculate_GWT_SoilStresses_2WALLS(ActiveWall.ReferenceFactors, ActiveNumericSCP, PassiveNumericSCP, g_i_WallIndex, ActiveWall, PassiveWall, AddedSurcharge, UnitSystem.UnitSystem, FEM_Data, section, SPT_Ncorr, Temp_LEM_Data)
                        End If

                    Else

                        If pv = BinaryResources.GetInt(18) Then
                            If WallIndex = 0 Then
                                Solve_FiniteDifferenceFlow_2WALLS(g_i_WallIndex, WaterFlowSuggestedIterations(AddedSurcharge, FEM_Data, Math.Max(ActiveWall.WaterData.Z, ActiveWall.WaterData.PrimaryValue)), ActiveWall, PassiveWall, ActiveNumericSCP, PassiveNumericSCP, ProjInfo, UnitSystem.UnitSystem, FEM_Data, SPT_Ncorr, section, AddedSurcharge, IsLastIteration, Is_Seismic, Temp_LEM_Data)
                                Calculate_GWT_SoilStresses_2WALLS(ActiveWall.ReferenceFactors, ActiveNumericSCP, PassiveNumericSCP, g_i_WallIndex, ActiveWall, PassiveWall, AddedSurcharge, UnitSystem.UnitSystem, FEM_Data, section, SPT_Ncorr, Temp_LEM_Data)
                            End If
                        End If
                    End If
                Else

                    If GUI_Progress IsNot Nothing Then
                        GUI_Progress.WriteMSG(TextDecoder.Decode("", 63043))
                    End If
                    ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)
                    If WallIndex = 0 Then
                        ' The multi-wall stress call gets Nothing for the stage, so no stage is
                        ' reassigned. It works on ActiveWall.ReferenceFactors in place, through
                        ' the ByRef array.
                        GroundWaterSolver.SeepageSolver.Solve_FiniteDifferenceFlowMultipleWalls(g_i_WallIndex, WaterFlowSuggestedIterations(AddedSurcharge, FEM_Data, Math.Max(ActiveWall.WaterData.Z, ActiveWall.WaterData.PrimaryValue)), ActiveWall, ProjInfo, UnitSystem.UnitSystem, FEM_Data, SPT_Ncorr, section, AddedSurcharge, IsLastIteration, Temp_LEM_Data)
                        GroundWaterSolver.SeepageSolver.Calculate_GWT_SoilStresses_MultWALLS(ActiveWall.ReferenceFactors, g_i_WallIndex, AddedSurcharge, UnitSystem.UnitSystem, FEM_Data, section, SPT_Ncorr, Temp_LEM_Data, Nothing)

                    End If

                End If

                ' After either flow net, surcharge stresses and the hydraulic safety factor are
                ' computed, each in its own empty Catch. A failure in the first neither stops the
                ' second nor reaches the caller.
                If WallIndex = 0 Then

                    Try

                        Calculate_GWT_SurchargeStresses(ActiveWall.ReferenceFactors, ActiveNumericSCP, g_i_WallIndex, ActiveWall, AddedSurcharge, g_SCP, UnitSystem.UnitSystem, FEM_Data, section, SPT_Ncorr, section.Walls(BinaryResources.GetInt(1)).MyWall, CType(section.GetWallSection(BinaryResources.GetInt(1), Temp_LEM_Data), WallDesign.Wall), Temp_LEM_Data)

                    Catch ex As Exception

                    End Try

                    Try

                        Calculate_GWT_FShyd(ActiveWall.ReferenceFactors, g_i_WallIndex, section, UnitSystem.UnitSystem, SPT_Ncorr, Temp_LEM_Data)

                    Catch ex As Exception

                    End Try

                End If

            ' Case 7 follows case 2 in the text, but Select Case matches by value, so the order of
            ' cases has no effect. Unlike case 2, it skips the surcharge and safety-factor steps.
            ' Its stress call receives ActiveWall, so the nodes are stored back as that stage's
            ' ReferenceFactors.
            Case Is = 7 'FILTRATION

                If GUI_Progress IsNot Nothing Then
                    GUI_Progress.WriteMSG(TextDecoder.Decode("", 61810))
                End If
                ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)

                If WallIndex = 0 Then
                    GroundWaterSolver.SeepageSolver.Solve_FiniteDifferenceFlowMultipleWallsTransientFlow(g_i_WallIndex, WaterFlowSuggestedIterations(AddedSurcharge, FEM_Data, Math.Max(ActiveWall.WaterData.Z, ActiveWall.WaterData.PrimaryValue)), ActiveWall, ProjInfo, UnitSystem.UnitSystem, FEM_Data, SPT_Ncorr, section, AddedSurcharge, IsLastIteration, Temp_LEM_Data)
                    GroundWaterSolver.SeepageSolver.Calculate_GWT_SoilStresses_MultWALLS(ActiveWall.ReferenceFactors, g_i_WallIndex, AddedSurcharge, UnitSystem.UnitSystem, FEM_Data, section, SPT_Ncorr, Temp_LEM_Data, ActiveWall)
                End If

            Case Is = 3 'USER

                If GUI_Progress IsNot Nothing Then
                    GUI_Progress.WriteMSG(TextDecoder.Decode("", 62238))
                End If
                ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)

                Water_Custom(g_i_WallIndex, g_SCP, ActiveWall, GUI_Progress)

            ' Case 4 writes neither a progress message nor a "Method :" line, unlike the other
            ' handled modes.
            Case Is = 4

                Water_Balanced1D(g_i_WallIndex, g_SCP, ActiveWall, ActiveNumericSCP, section, GUI_Progress)

            Case Is = 5

                ActiveWall.MyXML.Add_SimpleText("Method : " & ActiveWall.Name)

                If GUI_Progress IsNot Nothing Then
                    GUI_Progress.WriteMSG(TextDecoder.Decode("", 59998))
                End If
                Water_Balanced1D_WithWallThickness(g_i_WallIndex, g_SCP, ActiveWall, ActiveNumericSCP, section, GUI_Progress)

        End Select

        ' The gradient step is reached after any case that returns normally. It uses the wall at
        ' WallIndex rather than a resource-chosen index, and any exception it throws is swallowed.
        Try

            HydraulicGradient_Calculate(g_SCP, g_i_WallIndex, ActiveNumericSCP, UnitSystem, section.Walls(WallIndex).MyWall, ActiveWall, section)

        Catch ex As Exception

        End Try

    End Sub

#End Region 'Methods

End Module

Partial Module GroundWaterSolver

    ' Seepage results of the finite difference flow net.
    Public Class SeepageSolver

        ' Darcy velocities of the flow net nodes from the solved heads: Vx = -kx dH/dx and
        ' Vy = -ky dH/dy, central differences between the active neighbours of a node (one-sided
        ' where a neighbour is missing or inactive). Nodes(column, row).
        Public Shared Sub CalculateVelocityField(ByRef Nodes(,) As FlowBoundaryHelpers.FlowNode)
            ' GetUpperBound gives the last index, so the loops below include nC and nR.
            Dim nC As Integer = Nodes.GetUpperBound(0)
            Dim nR As Integer = Nodes.GetUpperBound(1)
            For c As Integer = 0 To nC
                For r As Integer = 0 To nR
                    ' Inactive nodes are zeroed, so no velocity from an earlier pass stays on
                    ' them.
                    If Not Nodes(c, r).IsActive Then
                        Nodes(c, r).Vx = 0
                        Nodes(c, r).Vy = 0
                        Continue For
                    End If
                    ' c1 and c2 start at c and move to a neighbour only when it exists and is
                    ' active. Example: at c = 0 with column 1 active, c1 = 0 and c2 = 1, so dx =
                    ' X(1) − X(0) and the difference is one-sided. With no active neighbour on
                    ' either side, dx = 0 and Vx is set to 0.
                    Dim c1 As Integer = c, c2 As Integer = c
                    If c > 0 AndAlso Nodes(c - 1, r).IsActive Then c1 = c - 1
                    If c < nC AndAlso Nodes(c + 1, r).IsActive Then c2 = c + 1
                    Dim r1 As Integer = r, r2 As Integer = r
                    If r > 0 AndAlso Nodes(c, r - 1).IsActive Then r1 = r - 1
                    If r < nR AndAlso Nodes(c, r + 1).IsActive Then r2 = r + 1
                    Dim dx As Double = Nodes(c2, r).X - Nodes(c1, r).X
                    Dim dy As Double = Nodes(c, r2).Y - Nodes(c, r1).Y
                    ' The node's own kx and ky scale the gradient; the permeabilities of its
                    ' neighbours are not used.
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
            ' GetNumberOfWalls is used as the index of the last wall (Walls(lastWall)). A value of
            ' 0 or less therefore means wall 0 only, and the single-wall solver runs with that
            ' wall's settings.
            Dim lastWall As Integer = section.GetNumberOfWalls()
            If lastWall <= 0 Then
                FlowBoundaryHelpers.Solve_FiniteDifferenceFlow(stageIndex, iterations, section.Walls(0).Settings, stage, stage.WaterData, graph, unitSystem, soils, codeSet, section, 0, boring, modified, section.Walls(0).MyWall, True, model)
            Else
                ' The right-hand stage is the stage with the same index on the last wall, and its
                ' WaterData supplies the right-side conditions.
                Dim rightStage As StageListHelpers.StageSettings = section.Walls(lastWall).Stages(stageIndex)
                FlowBoundaryHelpers.Solve_FiniteDifferenceFlow_2WALLS(stageIndex, iterations, stage, rightStage, stage.WaterData, rightStage.WaterData, graph, unitSystem, soils, codeSet, section, boring, modified, True, model)
            End If
            ' In both branches, velocities are computed from stage.ReferenceFactors, so they
            ' reflect whatever node grid the solver leaves in that stage.
            CalculateVelocityField(stage.ReferenceFactors)
        End Sub

        ''' <summary>
        ''' The filtration (mode 7) flow net of a section with several walls. The net is solved to the
        ''' state its iterations reach, as the steady solver does (guess: no file gives time steps or
        ''' storage for a transient solution).
        ''' </summary>
        Public Shared Sub Solve_FiniteDifferenceFlowMultipleWallsTransientFlow(ByVal stageIndex As Integer, ByVal iterations As Integer, ByRef stage As StageListHelpers.StageSettings, ByRef graph As GraphDrawing2.GraphSettings, ByVal unitSystem As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByVal boring As BoringHelpers.Boring, ByRef modified As Boolean, ByRef model As CountryLookup.ProjectModel)
            ' All arguments are forwarded unchanged. For the same input, mode 7 therefore gives
            ' the same net and velocities as the steady multi-wall solve.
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
            Dim lastWall As Integer = oe.GetNumberOfWalls()
            ' Water settings for every node come from wall 0's stage nw: UseWaterLine,
            ' CustomSurface and the left level Z.
            Dim n As FlowBoundaryHelpers.AnalysisOptions = oe.Walls(0).Stages(nw).WaterData
            Dim nsx, nsy, nSu As Double
            ' The outer index j runs over the first dimension and i over the second, matching
            ' Nodes(column, row) in CalculateVelocityField.
            For j As Integer = 0 To nn.GetUpperBound(0)
                For i As Integer = 0 To nn.GetUpperBound(1)
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    If n.UseWaterLine Then
                        nSu = n.CustomSurface.Y_Surface(nsx)
                        nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, nb, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    Else
                        ' k ends as the highest wall index whose X is strictly less than the
                        ' node's x. Example: with walls at X = 0, 10 and 20, a node at x = 15
                        ' gives k = 1 and the level of wall 1's stage. A node at x = 10 gives k =
                        ' 0. A node at x = −5 gives k = −1, so Z is used together with wall 0's
                        ' stage and wall.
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
                    ' FS is written only when Cross is positive. For Cross of zero or less, the
                    ' node keeps its previous FS.
                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
            ' When stage is Nothing, the nodes change only through the ByRef array.
            If stage IsNot Nothing Then stage.ReferenceFactors = nn
        End Sub

    End Class

End Module
