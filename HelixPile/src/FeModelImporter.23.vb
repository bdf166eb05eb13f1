Imports System.IO

Partial Friend Class FeModelImporter



    'far-field boundaries

    Sub recordStagesNOGF_local(ByVal folder As String)

        ' The folder argument is a prefix joined without a separator, as in the other writers. The
        ' file name matches FEM3D_Solver_settings.flowConstraints.
        Dim filePath As String = folder + "stages.sgs"

        Using sw As New StreamWriter(filePath)
            ' Stages run from 1 to Nstages, so stage 0 gets no line here. recordStages instead
            ' writes stage 0 as an initial block and loops from 0.
            For i As Integer = 1 To Nstages
                ' nTimeStep is the length of the Active array of Nodes2(1), so Nodes2 needs at
                ' least two entries. Max_Intervals is fixed at 15, and tolerances and algorithm
                ' settings come from Me.StageProperties of this stage.
                sw.WriteLine("stage " & i & ", nTimeStep = " & Nodes2(1).Active.Length & ", FEmethod = 1, errortype = 0, TimeIncrementMethod=2" &
                             " ErrorTolerance=" & Me.StageProperties(i).FE_SubStepRelativeTolerance & " Max_Intervals=15, Initial_Increment=" & Me.StageProperties(i).FE_InitialSubStepIncrement _
                             & " , Algorithm=" & Me.StageProperties(i).Algorithm & ", combineAlgos=" & Me.StageProperties(i).combineAlgos & ", substepMethod=" & Me.StageProperties(i).substepMethod _
                             & " , max_iterations=" & Me.StageProperties(i).max_iterations & " , un_desired=" & Me.StageProperties(i).desired_min_it & ", desired_max_it=" & Me.StageProperties(i).desired_max_it _
                             & " , alpha_BFGS=" & Me.StageProperties(i).over_relaxation)
                Dim Nsteps As Integer
                Dim Dt As Double
                ' Consolidation splits Cons_Duration into 76 equal substeps, so a duration of 152
                ' gives Dt = 2. Only these stages also get the hydraulic node conditions.
                If StageProperties(i).AnalysisType = FEM3D_Stage_properties.Analysistype_Consolidation Then
                    Nsteps = 76
                    Dt = Me.StageProperties(i).Cons_Duration / Nsteps
                    sw.WriteLine("substeps of type 2, for N=" & Nsteps & ", maxTime=" & Dt)
                    recordConsolidationboundaries(i, sw)
                ElseIf StageProperties(i).AnalysisType = FEanalysisTypeEnumn.Disconnected Then
                    ' Disconnected stages get only a marker line. An analysis type matched by none
                    ' of the branches writes no substep line at all.
                    sw.WriteLine("this is a new hydrological regime")
                ElseIf StageProperties(i).AnalysisType = FEM3D_Stage_properties.Analysistype_Dynamic Then
                    sw.WriteLine("substeps of type 1, for substeps=" & StageProperties(i).dynaN & ", increment=" & StageProperties(i).dynaDt)

                End If
                ' recordStage also begins with recordDrainage, so the undrained-soil lines appear
                ' both before and at the start of each stage block.
                Me.recordDrainage(i, sw)
                Me.recordStage(i, sw, False)

            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes an initial stress line for every tetrahedron active in stage 0. At each of its four
    ''' Gauss points the vertical value is the negated getSvAtLocation result for stage 0, both
    ''' horizontal values are that times RestEarthPressureCoefficient, and three zero shear terms
    ''' follow. For example, a result of 100 with a coefficient of 0.5 gives "-50,-50,-100,0,0,0,"
    ''' per point, 24 values per element ending in a comma.
    ''' </summary>
    Sub imposeK0stressState(ByVal writer As System.IO.StreamWriter)
        ' Both arrays are reused across elements; the first inner loop overwrites all four entries
        ' before the second reads them.
        Dim userStress() As Double = New Double(3) {}
        Dim sv() As Double = New Double(3) {}
        Dim gpX, gpY, gpZ As Double
        For i As Integer = 0 To Me.TetraElements.Count - 1
            If TetraElements(i).Active(0) = True Then
                Dim stressVal As String = ""
                For j As Integer = 0 To 3
                    TetraElements(i).GetGaussPointCoordinates(j, gpX, gpY, gpZ)
                    sv(j) = -getSvAtLocation(0, gpX, gpY, gpZ)
                    userStress(j) = Me.TetraElements(i).RestEarthPressureCoefficient * sv(j)
                Next
                For j As Integer = 0 To 3
                    stressVal &= userStress(j) & "," & userStress(j) & "," & sv(j) & "," & 0 & "," & 0 & "," & 0 & ","

                Next
                ' recordStages calls this before stage 0's block, and only when
                ' FEMenableK0Conditions is set.
                writer.WriteLine("material " & TetraElements(i).ElementId & "," & stressVal)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Writes hydraulic node conditions for a consolidation stage. The ElseIf chain gives each node
    ''' at most one line and tests in a fixed order: 6-dof nodes, nodes inactive in the stage, the
    ''' XMin, XMax, y = Width, YMax and ZLevel faces, then the stage's surface. A node on both XMin
    ''' and ZLevel is judged only by FlowBoundary_Xmin, so with Xmin = 1 and Zmin = 0 it gets no
    ''' line.
    ''' </summary>
    Sub recordConsolidationboundaries(ByVal stage As Integer, ByRef writer As StreamWriter)

        For h As Integer = 0 To Me.Nodes.Count - 1
            ' Nodes with six degrees of freedom are switched off even when active and skip every
            ' later test.
            If Me.Nodes(h).Ndof = 6 Then
                writer.WriteLine("nodeBC hydro Off " & Me.Nodes(h).id)
                Continue For
            ElseIf (Nodes(h).Active(stage) = False) Then
                writer.WriteLine("nodeBC hydro Off " & Me.Nodes(h).id)

                Continue For
            ElseIf (Me.Nodes(h).x = Me.XMin) Then
                ' A face whose flag is 0 gets hydro On with value 0. Any other flag writes nothing
                ' for that node.
                If Me.Project.StageProperties(stage).FlowBoundary_Xmin = 0 Then
                    writer.WriteLine("nodeBC hydro On " & Me.Nodes(h).id & " " & 0)
                End If
            ElseIf (Me.Nodes(h).x = Me.XMax) Then
                If Me.Project.StageProperties(stage).FlowBoundary_Xmax = 0 Then
                    writer.WriteLine("nodeBC hydro On " & Me.Nodes(h).id & " " & 0)
                End If

            ElseIf (Me.Nodes(h).y = Me.Width) Then
                ' The y-minimum flag is tested against Width, the same test
                ' recordflowstageSteadyConfined uses.
                If Me.Project.StageProperties(stage).FlowBoundary_Ymin = 0 Then
                    writer.WriteLine("nodeBC hydro On " & Me.Nodes(h).id & " " & 0)
                End If

            ElseIf (Me.Nodes(h).y = Me.YMax) Then
                If Me.Project.StageProperties(stage).FlowBoundary_Ymax = 0 Then
                    writer.WriteLine("nodeBC hydro On " & Me.Nodes(h).id & " " & 0)
                End If
            ElseIf (Me.Nodes(h).z = Me.ZLevel) Then
                If Me.Project.StageProperties(stage).FlowBoundary_Zmin = 0 Then
                    writer.WriteLine("nodeBC hydro On " & Me.Nodes(h).id & " " & 0)
                End If
            ElseIf Me.Surfaces(stage).pointOnSurface(Me.Nodes(h).x, Me.Nodes(h).y, Me.Nodes(h).z) Then
                ' Nodes on the stage's surface that match no face are opened with value 0 without
                ' checking any flag.
                writer.WriteLine("nodeBC hydro On " & Me.Nodes(h).id & " " & 0)
            End If


        Next


    End Sub
    ''' <summary>
    ''' Writes one #soilDrainage line for each undrained entry of Project.Sleeves, using its list
    ''' position as soil_id. The output is the same for every stage, and because writer is typed
    ''' Object, WriteLine is resolved at run time.
    ''' </summary>
    Sub recordDrainage(ByVal stage As Object, ByVal writer As Object)
        For i As Integer = 0 To Me.Project.Sleeves.Count - 1
            If (Me.Project.Sleeves(i).IsUndrained) Then
                writer.WriteLine("#soilDrainage " + "soil_id = " + i.ToString)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes one stage's definition in this order: drainage, disconnected Nodes2 nodes and
    ''' tetrahedra, interface groups, plane, contraction, linear and point loads, area loads, each
    ''' structural group under a tag header, soil body forces and finally soil zones. stageFlag is
    ''' True only for the initial stage-0 block from recordStages and is handed on to the groups.
    ''' </summary>
    Sub recordStage(ByVal stage As Integer, ByVal writer As StreamWriter, ByRef stageFlag As Boolean)
        Me.recordDrainage(stage, writer)
        writer.WriteLine("#disconnect ")
        ' Nodes2 entries inactive in this stage become beam_disconnect lines keyed by id, and
        ' inactive tetrahedra become body_disconnect lines keyed by ElementId.
        For i As Integer = 0 To Me.Nodes2.Count - 1
            If (Nodes2(i).Active(stage) = False) Then
                writer.WriteLine("beam_disconnect ID= " & Me.Nodes2(i).id)
            End If

        Next
        For i As Integer = 0 To Me.TetraElements.Count - 1
            If TetraElements(i).Active(stage) = False Then
                writer.WriteLine("body_disconnect ID= " & Me.TetraElements(i).ElementId)
            End If
        Next
        For i As Integer = 0 To Me.InterfaceGroups.Count - 1
            writer.WriteLine("#interface_group " + Me.InterfaceGroups(i).tag)
            ' Interface groups are the only groups that also receive this importer.
            Me.InterfaceGroups(i).recordStage(Me, writer, stage, stageFlag)
        Next

        For i As Integer = 0 To PlaneLoads.Count - 1
            writer.WriteLine("#loadPlane3D " + Me.PlaneLoads(i).tag.ToString)
            Me.PlaneLoads(i).record(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To PlaneContractionSoils.Count - 1
            writer.WriteLine("#PlaneContractionLoad3D " + Me.PlaneContractionSoils(i).tag.ToString)
            Me.PlaneContractionSoils(i).record(writer, stage, stageFlag)
        Next
        ' Linear and point loads are labelled by list position, not by tag.
        For i As Integer = 0 To LinearLoads.Count - 1
            writer.WriteLine("#linearPlaneLoad-id " + i.ToString)
            Me.LinearLoads(i).record(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To PointLoads.Count - 1
            writer.WriteLine("#PointLoad3D-id " + i.ToString)
            Me.PointLoads(i).record(writer, stage, stageFlag)
        Next
        writer.WriteLine("#beams disconnect ")
        For i As Integer = 0 To Me.AreaLoads.Count - 1
            ' Area loads always receive True instead of stageFlag and get no header line of their
            ' own.
            Me.AreaLoads(i).record(writer, stage, True)
        Next
        For i As Integer = 0 To ExtrudedVolumes.Count - 1
            writer.WriteLine("#gen_extr_vol " + Me.ExtrudedVolumes(i).tag.ToString)
            Me.ExtrudedVolumes(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.walls.Count - 1
            writer.WriteLine("#slabs " + Me.walls(i).tag.ToString)
            Me.walls(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.SecondaryBeams.Count - 1
            writer.WriteLine("#genericBeam3D " + Me.SecondaryBeams(i).tag.ToString)
            Me.SecondaryBeams(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.StrutBeams.Count - 1
            writer.WriteLine("#genericBeam3D " + Me.StrutBeams(i).tag.ToString)
            Me.StrutBeams(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.Slabs2.Count - 1
            writer.WriteLine("#slabs " + Me.Slabs2(i).tag.ToString)

            Me.Slabs2(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.Anchors.Count - 1
            writer.WriteLine("#anchor3D " + Me.Anchors(i).Tag.ToString)
            Me.Anchors(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.Tiebacks.Count - 1
            writer.WriteLine("#tieback3D " + Me.Tiebacks(i).Tag.ToString)
            Me.Tiebacks(i).recordStage(writer, stage, stageFlag)
        Next
        For k As Integer = 0 To Me.GenericBeams.Count - 1
            writer.WriteLine("#genericBeam3D " + Me.GenericBeams(k).tag.ToString)
            Me.GenericBeams(k).recordStage(writer, stage, stageFlag)
        Next
        For k As Integer = 0 To Me.Foundations.Count - 1
            writer.WriteLine("#HelixFND " + Me.Foundations(k).tag.ToString)
            Me.Foundations(k).recordStage(writer, stage, stageFlag)
        Next
        For k As Integer = 0 To Me.Piles.Count - 1
            writer.WriteLine("#FEpile3D " + Me.Piles(k).tag.ToString)
            Me.Piles(k).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.Slabs3.Count - 1
            writer.WriteLine("#ThickShell3D " + Me.Slabs3(i).tag.ToString)
            Me.Slabs3(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.SecondaryTiebacks.Count - 1
            writer.WriteLine("#BSP grid " + Me.SecondaryTiebacks(i).Tag.ToString)
            Me.SecondaryTiebacks(i).recordStage(writer, stage, stageFlag)
        Next
        For i As Integer = 0 To Me.TrainTracks.Count - 1
            ' Train tracks get no header line.
            TrainTracks(i).recordStage(writer, stage, stageFlag)

        Next
        For i As Integer = 0 To Me.Buildings.Count - 1
            writer.WriteLine("#buildings3D " + Me.Buildings(i).tag.ToString)

            Me.Buildings(i).recordStage(writer, stage, stageFlag)
        Next


        'write 3D soil zones
        ' it turns out that the codes impose a body load as distributed load in the vertical direction only.
        Dim param5(Me.TetraElements.Count - 1) As Boolean
        ' Both arrays are sized to the tetrahedron count and passed to Update3DFEMmesh_soilzones.
        ' Afterwards param5(i) selects an explicit body load and param7(i) indexes Project.Sleeves
        ' for its weight.
        Dim param7(Me.TetraElements.Count - 1) As Integer
        Me.Update3DFEMmesh_soilzones(param5, param7, stage)

        writer.WriteLine("#body forces ")
        For i As Integer = 0 To Me.TetraElements.Count - 1
            If (Me.TetraElements(i).Active(stage) = True) Then
                ' The explicit load acts only vertically: UnitWeightTotal 20 with GeneralInfo.v 1
                ' gives (0, 0, -20). Otherwise the element writes its default body load, and
                ' inactive tetrahedra get none.
                If param5(i) = True Then
                    Me.TetraElements(i).recordBodyLoad(writer, New Double() {0.0R, 0.0R, -Me.Project.Sleeves(param7(i)).UnitWeightTotal * Me.Project.GeneralInfo.v})
                Else
                    Me.TetraElements(i).recordBodyLoad(writer)
                End If
            End If
        Next
        writer.WriteLine("#construction activity")
        ' Soil zones come last, after all body forces.
        For i As Integer = 0 To Me.SoilZones.Count - 1
            Me.SoilZones(i).recordStage(writer, stage, stageFlag)
        Next

    End Sub


End Class
