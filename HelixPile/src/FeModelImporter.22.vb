Imports DeepEx
Imports System.Math
Imports Newtonsoft.Json

'FEA methods SUPPORT
Friend Partial Class FeModelImporter

    ' File suffix and solver limits recordStages writes with the stages.
    Friend mindex As New FEM3D_Solver_settings

    Public Sub recordflowstageHydrostatic(ByRef findex As String, ByRef i As Integer, ByRef writer As System.IO.StreamWriter)

        'since no flow node in the system, only flagging elements that are below water table as having to wait for hydrostatic pressure computation
        writer.WriteLine("")
        For ii = 0 To TetraElements.Count - 1
            If TetraElements(ii).Active(i) = True Then
                Dim pw(3) As Double
                Dim s As Integer = 0
                Do
                    Dim px As Double, py As Double, pz As Double
                    TetraElements(ii).GetGaussPointCoordinates(s, px, py, pz)
                    Dim wt = WaterSurfaces(i).SurfaceElevationAtHorPoint(px, py, pz)
                    pw(s) = Math.Max(0, (wt - pz) * Project.DesignSections(0).Walls(0).GroundWater.Height * Project.GeneralInfo.v)
                    s += 1
                Loop Until s > 3

                'on internal boundaries (here at flagged boundaries )

                writer.WriteLine(CStr(TetraElements(ii).ElementId) + " " + CStr(pw(0)) + " " + CStr(pw(1)) + " " + CStr(pw(2)) + " " + CStr(pw(3))) 'write water press on nodes

            End If
        Next

    End Sub
    Public Sub recordflowstageSteadyConfined(ByVal findex, ByVal i, ByVal writer)
        '********************************************
        ' separate time dependent boundary conditions
        '******************************************
        writer.WriteLine("")

        writer.WriteLine("#")

        writer.WriteLine("#open Flow (with flow nodes)")
        writer.WriteLine("#Independent pressure Stages")
        writer.WriteLine("")
        '******************************************************
        'actual dof of the flow mesh 
        ' inside there is  flow mesh 
        '*********************************************************
        ' at surfaces (exist only if the corresponding flow mesh exist)
        Dim flownodeInteriorcornerup(Nodes.Count - 1) As Integer
        Dim nodeflowvalue(Nodes.Count - 1) As Double
        'by default are closed or atmospheric
        Dim ii, i2 As Integer
        For ii = 0 To Nodes2.Count - 1
            If Nodes2(ii).Active(i) = True Then
                flownodeInteriorcornerup(ii) = 1
            End If
        Next

        For i2 = 0 To Nodes2.Count - 1
            If Nodes2(i2).Active(i) = True Then
                'Internal or  boundary surface
                ApplyOpenFlow(Nodes2(i2), i, flownodeInteriorcornerup(i2), nodeflowvalue(i2))

            End If
        Next
        'now set boundaryconditions
        For i2 = 0 To Nodes2.Count - 1
            If Nodes2(i2).Active(i) = True Then
                'naturaly imposes no flow bouncdary in 3D
                'also Potential 0 open boudary condition
                'apply negative pressure (shift to atmospheric ) or  0  to the nodes that are above the surface 
                'Xmin
                If Nodes2(i2).x = XMin Then
                    'is an zero pressure/atmospheric only on draining surface
                    If Project.StageProperties(i).FlowBoundary_Xmin = 0 Then
                        'as long  not interior model boundary
                        ApplyOpenFlowBoundary(Nodes2(i2), i, flownodeInteriorcornerup(i2), nodeflowvalue(i2))

                    ElseIf Project.StageProperties(i).FlowBoundary_Xmin = 1 Then
                        'not needed for natural boundary 
                        'no flux /no permeeability across the flow boundary (except at interior flow discontinuity) 
                        flownodeInteriorcornerup(i2) = 1
                    End If

                ElseIf Nodes2(i2).x = XMax Then
                    If Project.StageProperties(i).FlowBoundary_Xmax = 0 Then
                        'applyPressureatNodes or  move to atmospheric pressure
                        ApplyOpenFlowBoundary(Nodes2(i2), i, flownodeInteriorcornerup(i2), nodeflowvalue(i2))

                    ElseIf Project.StageProperties(i).FlowBoundary_Xmax = 1 Then
                        flownodeInteriorcornerup(i2) = 1


                    End If
                ElseIf Nodes2(i2).y = Width Then
                    If Project.StageProperties(i).FlowBoundary_Ymin = 0 Then
                        ApplyOpenFlowBoundary(Nodes2(i2), i, flownodeInteriorcornerup(i2), nodeflowvalue(i2))

                    ElseIf Project.StageProperties(i).FlowBoundary_Ymin = 1 Then
                        flownodeInteriorcornerup(i2) = 1


                    End If
                ElseIf Nodes2(i2).y = YMax Then
                    If Project.StageProperties(i).FlowBoundary_Ymax = 0 Then

                        ApplyOpenFlowBoundary(Nodes2(i2), i, flownodeInteriorcornerup(i2), nodeflowvalue(i2))
                    ElseIf Project.StageProperties(i).FlowBoundary_Ymax = 1 Then
                        flownodeInteriorcornerup(i2) = 1

                    End If
                End If

                If Nodes2(i2).z = ZLevel Then
                    If Project.StageProperties(i).FlowBoundary_Zmin = 0 Then
                        ApplyOpenFlowBoundary(Nodes2(i2), i, flownodeInteriorcornerup(i2), nodeflowvalue(i2))

                    ElseIf Project.StageProperties(i).FlowBoundary_Zmin = 1 Then
                        flownodeInteriorcornerup(i2) = 1

                    End If


                End If

            End If

        Next

        'apply on retaining walls (on top of the walls interface elements) and on flow flag surface as boundary condition
        'EXTERNAL SURFACE CAN TRANSPORT WATER IN THEIR PLANE ONLY 
        ' IF ARE FLAG AS OPEN AND UP LOADS  ARE ACTIVE OR IF DIRECT PERMEABILITY AT INTERSECTION  
        For wallIndex = 0 To walls.Count - 1
            Dim wall As FEslab3D = walls(wallIndex)
            If wall.isActive(i) = True Then

                For ii = 0 To wall.ConnectionSoil.ContactN1.Count - 1
                    If wall.ConnectionSoil.ContactN1(ii).Active(i) = True Then


                        Dim p = wall.ConnectionSoil.ContactN1(ii)


                        If WaterSurfaces(i).pointaboveSurface(p.x, p.y, p.z) = False Then
                            If Surfaces(i).pointOnSurface(p.x, p.y, p.z) Then

                                flownodeInteriorcornerup(wall.ConnectionSoil.ContactN1(ii).id - 1) = 1
                            End If
                        End If


                    End If
                Next ii

                For ii = 0 To wall.ConnectionSoil.ContactN2.Count - 1
                    If wall.ConnectionSoil.ContactN2(ii).Active(i) = True Then

                        Dim p = wall.ConnectionSoil.ContactN2(ii)


                        If WaterSurfaces(i).pointaboveSurface(p.x, p.y, p.z) = False Then
                            If Surfaces(i).pointOnSurface(p.x, p.y, p.z) Then
                                flownodeInteriorcornerup(wall.ConnectionSoil.ContactN2(ii).id - 1) = 1
                            End If
                        End If
                    End If
                Next ii
            End If
        Next

        For m = 0 To TetraElements.Count - 1
            If TetraElements(m).Active(i) = False Then
                writer.WriteLine("zeroFlux" + " " + CStr(TetraElements(m).ElementId))
            End If
        Next m

        For j = 0 To Nodes.Count - 1
            If flownodeInteriorcornerup(j) = 0 Then
                writer.WriteLine("setNegPress" + " " + CStr(Nodes(j).id))
            ElseIf flownodeInteriorcornerup(j) = 2 Then
                writer.WriteLine("setPress" + " " + CStr(Nodes(j).id) + " " + CStr(nodeflowvalue(j)))
            End If
        Next j

    End Sub

    Public Sub ApplyOpenFlowBoundary(ByRef p As FEnode3D, ByRef i As Integer, ByRef s As Integer, ByRef shiftLevel As Double)

        Dim xt = p.x
        Dim yt = p.y
        Dim zt = p.z
        If p.hasVirtualCoord = True Then
            xt = p.xv
            yt = p.yv
            zt = p.zv
        End If

        If WaterSurfaces(i).pointaboveSurface(xt, yt, zt) = True Then
            s = 2
            shiftLevel = p.z 'apply atmospheric / zero pressure or shift flag
            ' the result is that elevation is below the shift (this is only relevant for node above the draining surface )
        Else
            s = 2
            shiftLevel = WaterSurfaces(i).SurfaceElevationAtHorPoint(xt, yt, zt)
        End If

    End Sub


    '******************************************************
    'simplified approach: variable potential 0 (shift) or (because during stress distribution phase is  or will be above water table)
    '******************************************************
    Public Sub ApplyOpenFlow(ByRef p As FEnode3D, ByRef i As Integer, ByRef s As Integer, ByRef shiftLevel As Double)

        If WaterSurfaces(i).pointAboveOrOnSurface(p.x, p.y, p.z) = True Then
            s = 2

            shiftLevel = p.z 'apply atmospheric / zero pressure or shift flag
            ' the result is that elevation is below the shift (this is only relevant for node above the draining surface )

        Else
            'if is below this is only relevant for internal boundary
            If Surfaces(i).pointOnSurface(p.x, p.y, p.z) Then
                s = 2
                shiftLevel = WaterSurfaces(i).SurfaceElevationAtHorPoint(p.x, p.y, p.z)

            End If

            'shift such that this node above the draining surface is at atmospheric pressure 
        End If


    End Sub

    Public Sub recordStages(ByVal fileName As String)


        Dim findex = fileName + mindex.flowConstraints

        Using fff As New System.IO.StreamWriter(findex)


            fff.WriteLine("DofStartingIndex" + " " + 1.ToString + " " + "MaxIterFE" + " " + CStr(mindex.MaxFEMiteration) + " " + "SubstepRelTolerance" + " " + CStr(mindex.subSteppingStressRelAccuracy) + " " + "initialSubstepIncrement" + " " + CStr(mindex.InitialSubstepIncrement) + " " + "ParentAlgo" + " " + CStr(Project.StageProperties(0).Algorithm) + " " + "CombinedAlgos" + " " + CStr(Project.StageProperties(0).combineAlgos) + " " + "SubsteppingMthod" + " " + CStr(Project.StageProperties(0).substepMethod) + " " + "max_iterations" + " " + CStr(Project.StageProperties(0).max_iterations) + " " + "desired_min_it" + " " + CStr(Project.StageProperties(0).desired_min_it) + " " + "desired_max_it" + " " + CStr(Project.StageProperties(0).desired_max_it) + " " + "omegaAcceleration" + " " + CStr(Project.StageProperties(0).over_relaxation))
            If Project.ModelProperties.FEMenableK0Conditions = True Then
                imposeK0stressState(fff)
            End If

            recordStage(0, fff, True)
            For i = 0 To Nstages
                fff.WriteLine("StartStage" + " " + CStr(i + 1) + " " + "MaxIterFE" + " " + CStr(mindex.MaxFEMiteration) + " " + "SubstepRelTolerance" + " " + CStr(Project.StageProperties(i).FE_SubStepRelativeTolerance) + " " + "initialSubstepIncrement" + " " + CStr(Project.StageProperties(i).FE_InitialSubStepIncrement) + " " + "ParentAlgo" + " " + CStr(Project.StageProperties(i).Algorithm) + " " + "CombinedAlgos" + " " + CStr(Project.StageProperties(i).combineAlgos) + " " + "SubsteppingMthod" + " " + CStr(Project.StageProperties(i).substepMethod) + " " + "max_iterations" + " " + CStr(Project.StageProperties(i).max_iterations) + " " + "desired_min_it" + " " + CStr(Project.StageProperties(i).desired_min_it) + " " + "desired_max_it" + " " + CStr(Project.StageProperties(i).desired_max_it) + " " + "omegaAcceleration" + " " + CStr(Project.StageProperties(i).over_relaxation))
                If Project.StageProperties(i).AnalysisType = 1 Then
                    'draining/incremental increasing SOP
                    Dim lstep = mindex.consolidationSteps
                    Dim dt As Double = Project.StageProperties(i).Cons_Duration / lstep
                    fff.WriteLine("Nsteps" + " " + CStr(lstep) + " " + "Dt" + " " + CStr(dt))
                    recordConsolidationboundaries(i, fff)

                ElseIf Project.StageProperties(i).AnalysisType = 2 Then
                    fff.WriteLine("staticEquilibrium")
                ElseIf Project.StageProperties(i).AnalysisType = 3 Then
                    fff.WriteLine("DynaN" + " " + CStr(Project.StageProperties(i).dynaN) + " " + "Dt" + " " + CStr(Project.StageProperties(i).dynaDt))


                End If

                recordDrainage(i, fff)
                recordStage(i, fff, False)
            Next

        End Using

    End Sub

End Class

' File suffix and solver limits of the stage file that FeModelImporter.recordStages writes; the values are those its twin
' recordStagesNOGF_local writes (stages.sgs, Max_Intervals=15, 76 consolidation substeps) and the stage defaults.
Friend Class FEM3D_Solver_settings
    Public flowConstraints As String = "stages.sgs"
    Public MaxFEMiteration As Integer = 15
    Public subSteppingStressRelAccuracy As Double = BinaryResources.GetDouble(134)
    Public InitialSubstepIncrement As Double = BinaryResources.GetDouble(82)
    Public consolidationSteps As Integer = 76
End Class
