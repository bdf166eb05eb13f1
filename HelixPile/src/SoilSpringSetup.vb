' Prepares the per-node soil springs of a staged wall model, where each node carries four springs
' (ActiveSpringsA/B and PassiveSpringsA/B) whose properties are arrays indexed by stage.
' Redim_WallSoilSprings sizes those arrays first. SV_Springs copies vertical stresses from the
' solver, SetUp_SoilSprings_AtRest turns them into at-rest pressures, and Reset_SoilSprings
' derives each spring's starting resistance from that pressure and the Moisture value that
' Activate_Springs writes. The activation code turns springs on or off by comparing each node
' elevation in wall.RES.EL with the stage's excavation surfaces, while ReSet_PoissonVALS also maps
' boring layers onto nodes to fill per-node Poisson ratios.
Imports System.Console
Imports System.Math

Partial Module SoilSpringSetup


    ''' <summary>
    ''' Module-level shared instance, created once when the module is first touched and kept for the
    ''' life of the program.
    ''' </summary>
    Public Defaults As New MseCalculator
    ''' <summary>
    ''' Reset the values of the soil stresses
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReSet_PoissonVALS(ByVal boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flow As FlowBoundaryHelpers.FlowSettings, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef project As ProjectInfoHelper.ProjectInfo2)
        ' Layer cursor; it starts at 1 so the Case 0 branch reads boring layer 1, and it is set to
        ' 0 again before the layer scans.
        Dim c1 = 1
        Dim nL = boring.Nlayers
        Dim i, j As Integer
        Dim upper As Integer

        ' Held as a Double, so ReDim and the For bounds below take it through an implicit numeric
        ' conversion; ReDim Preserve keeps any existing ratios and sizes both arrays to indices
        ' 0..nd.
        Dim nd As Double = wall.NodeCount
        ReDim Preserve wall.PressureAu(nd)
        ReDim Preserve wall.PressureAv(nd)

        'FIRST ASSIGN THE AT REST VALUES
        Select Case nL
            ' With a layer count of zero every node gets the same ratio, taken from the soil type
            ' of layer 1.
            Case 0
                For i = 1 To nd
                    wall.PressureAu(i) = soils(boring.Layers(c1).SoilTypeIndex).PoissonRatio
                    wall.PressureAv(i) = soils(boring.Layers(c1).SoilTypeIndex).PoissonRatio
                Next
            ' The cursor only moves forward and advances at most one layer per node, so once a
            ' node drops to a layer's top elevation, that node and later nodes stay in that layer
            ' or a deeper one.
            Case Is > 0

                'FIND THE UPPER AND LOWER LAYER
                c1 = 0

                'WORK ON THE ACTIVE SIDE
                For i = 1 To nd
                    ' This guard stops the cursor from stepping past the last layer; the Min below
                    ' clamps it again.
                    If c1 + 1 <= nL Then
                        'LOCATE THE EXCAVATION LAYERS
                        If wall.RES.EL(i) <= boring.Layers(c1 + 1).EL Then
                            ' The active side uses <=, so a node lying exactly at a layer's top
                            ' elevation is placed in that layer. For example, with layer 1 at EL
                            ' 10, a node at EL 10 moves the cursor to 1 here, while the passive
                            ' scan below leaves it at 0.
                            c1 = c1 + 1
                        End If
                    End If
                    c1 = Min(c1, nL)
                    wall.PressureAv(i) = soils(boring.Layers(c1).SoilTypeIndex).PoissonRatio
                Next

                'WORK ON THE PASSIVE SIDE
                c1 = 0
                ' The same walk is repeated from a fresh cursor for the passive side, but with a
                ' strict < comparison, so nodes on a layer boundary keep the layer above.
                For i = 1 To nd
                    If c1 + 1 <= nL Then
                        'LOCATE THE EXCAVATION LAYERS
                        If wall.RES.EL(i) < boring.Layers(c1 + 1).EL Then
                            c1 = c1 + 1
                        End If
                    End If
                    c1 = Min(c1, nL)
                    wall.PressureAu(i) = soils(boring.Layers(c1).SoilTypeIndex).PoissonRatio
                Next
        End Select

        'reset the stratigraphic activation
        For j = 1 To stages.Count - 1
            ' The left surface is tested at its last point (upper bound), while the right surface
            ' is tested at index 0.
            upper = stages(j).LeftSurface.GetUpperBound(0)
            Dim rightIndex As Integer = 0
            ' Stage 0 is skipped because the loop starts at j = 1. For each stage, a node below
            ' the surface has both springs off and a node above it has both on. A node exactly on
            ' the surface keeps only spring A, so the boundary node is not counted twice; for
            ' example, with a surface at Y = 5, a node at EL 5 gets A = True and B = False.
            For i = 1 To nd
                If wall.RES.EL(i) < stages(j).LeftSurface(upper).Y Then
                    wall.ActiveSpringsA(i).IsActive(j) = False
                    wall.ActiveSpringsB(i).IsActive(j) = False
                ElseIf wall.RES.EL(i) > stages(j).LeftSurface(upper).Y Then
                    wall.ActiveSpringsA(i).IsActive(j) = True
                    wall.ActiveSpringsB(i).IsActive(j) = True
                Else 'equal
                    wall.ActiveSpringsA(i).IsActive(j) = True
                    wall.ActiveSpringsB(i).IsActive(j) = False
                End If
                ' The passive springs follow the same three-way rule against the right surface, so
                ' nodes below it carry no passive resistance in that stage.
                If wall.RES.EL(i) < stages(j).RightSurface(rightIndex).Y Then
                    'Target embedment
                    wall.PassiveSpringsA(i).IsActive(j) = False
                    wall.PassiveSpringsB(i).IsActive(j) = False
                ElseIf wall.RES.EL(i) > stages(j).RightSurface(rightIndex).Y Then
                    wall.PassiveSpringsA(i).IsActive(j) = True
                    wall.PassiveSpringsB(i).IsActive(j) = True
                Else 'equal

                    wall.PassiveSpringsA(i).IsActive(j) = True
                    wall.PassiveSpringsB(i).IsActive(j) = False
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' This routine sets up soil spring pressures at elevation as AT-REST values 'initial usaully at stage 1
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetUp_SoilSprings_AtRest(ByVal iAstr As Integer, ByRef wall As WallAnalysis.WallSolver)
        ' Expects Sv and Ko to already hold values for stage iAstr; SV_Springs fills Sv.
        Dim i As Integer
        Dim ND As Integer = wall.NodeCount
        'STAGE PRESSURE FOR THE OTHERs SPRINGS
        For i = 1 To ND
            ' The at-rest pressure is vertical stress times Ko. For example, Sv = 100 and Ko = 0.5
            ' give a stored pressure of 50, which Reset_SoilSprings later uses to build R.
            wall.ActiveSpringsA(i).Pressure(iAstr) = wall.ActiveSpringsA(i).Sv(iAstr) * wall.ActiveSpringsA(i).Ko(iAstr) 'store it

            wall.ActiveSpringsB(i).Pressure(iAstr) = wall.ActiveSpringsB(i).Sv(iAstr) * wall.ActiveSpringsB(i).Ko(iAstr)
            wall.PassiveSpringsA(i).Pressure(iAstr) = wall.PassiveSpringsA(i).Sv(iAstr) * wall.PassiveSpringsA(i).Ko(iAstr)
            wall.PassiveSpringsB(i).Pressure(iAstr) = wall.PassiveSpringsB(i).Sv(iAstr) * wall.PassiveSpringsB(i).Ko(iAstr)
        Next

    End Sub

    ''' <summary>
    ''' We reset the properties here
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset_SoilSprings(iAstr As Integer, ByRef wall As WallAnalysis.WallSolver)
        ' Rebuilds the stage iAstr state of all four springs at every node, overwriting any
        ' response that stage held before.
        Dim i As Integer
        Dim ND As Integer = wall.NodeCount

        For i = 1 To ND
            ' The curve values, their limits, Tension and Compression are all restarted from the
            ' same BinaryResources.GetDouble(8) value.
            wall.ActiveSpringsA(i).XValues(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsA(i).YValues(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsA(i).xMin(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsA(i).xMax(iAstr) = BinaryResources.GetDouble(8)
            ' The starting resistance is Pressure times Moisture. Because Activate_Springs writes
            ' wall.Spacing into Moisture, a pressure of 50 with a spacing of 2 gives R = 100, and
            ' Weight, Rmin and Rmax all start equal to that R.
            wall.ActiveSpringsA(i).R(iAstr) = wall.ActiveSpringsA(i).Pressure(iAstr) * wall.ActiveSpringsA(i).Moisture(iAstr)
            wall.ActiveSpringsA(i).Weight(iAstr) = wall.ActiveSpringsA(i).R(iAstr)
            wall.ActiveSpringsA(i).Rmin(iAstr) = wall.ActiveSpringsA(i).R(iAstr)
            wall.ActiveSpringsA(i).Rmax(iAstr) = wall.ActiveSpringsA(i).R(iAstr)
            wall.ActiveSpringsA(i).Tension(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsA(i).Compression(iAstr) = BinaryResources.GetDouble(8)

            wall.ActiveSpringsB(i).XValues(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsB(i).YValues(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsB(i).xMin(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsB(i).xMax(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsB(i).R(iAstr) = wall.ActiveSpringsB(i).Pressure(iAstr) * wall.ActiveSpringsB(i).Moisture(iAstr)
            wall.ActiveSpringsB(i).Weight(iAstr) = wall.ActiveSpringsB(i).R(iAstr)
            wall.ActiveSpringsB(i).Rmin(iAstr) = wall.ActiveSpringsB(i).R(iAstr)
            wall.ActiveSpringsB(i).Rmax(iAstr) = wall.ActiveSpringsB(i).R(iAstr)
            wall.ActiveSpringsB(i).Tension(iAstr) = BinaryResources.GetDouble(8)
            wall.ActiveSpringsB(i).Compression(iAstr) = BinaryResources.GetDouble(8)

            wall.PassiveSpringsA(i).XValues(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsA(i).YValues(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsA(i).xMin(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsA(i).xMax(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsA(i).R(iAstr) = wall.PassiveSpringsA(i).Pressure(iAstr) * wall.PassiveSpringsA(i).Moisture(iAstr)
            wall.PassiveSpringsA(i).Weight(iAstr) = wall.PassiveSpringsA(i).R(iAstr)
            wall.PassiveSpringsA(i).Rmin(iAstr) = wall.PassiveSpringsA(i).R(iAstr)
            wall.PassiveSpringsA(i).Rmax(iAstr) = wall.PassiveSpringsA(i).R(iAstr)
            wall.PassiveSpringsA(i).Tension(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsA(i).Compression(iAstr) = BinaryResources.GetDouble(8)

            wall.PassiveSpringsB(i).XValues(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsB(i).YValues(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsB(i).xMin(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsB(i).xMax(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsB(i).R(iAstr) = wall.PassiveSpringsB(i).Pressure(iAstr) * wall.PassiveSpringsB(i).Moisture(iAstr)
            wall.PassiveSpringsB(i).Weight(iAstr) = wall.PassiveSpringsB(i).R(iAstr)
            wall.PassiveSpringsB(i).Rmin(iAstr) = wall.PassiveSpringsB(i).R(iAstr)
            wall.PassiveSpringsB(i).Rmax(iAstr) = wall.PassiveSpringsB(i).R(iAstr)
            wall.PassiveSpringsB(i).Tension(iAstr) = BinaryResources.GetDouble(8)
            wall.PassiveSpringsB(i).Compression(iAstr) = BinaryResources.GetDouble(8)
        Next

    End Sub

    ''' <summary>
    ''' This routine activates the springs
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Activate_Springs(ByVal iAstr As Integer, ByRef wall As WallAnalysis.WallSolver, ByRef LAY As StageListHelpers.StageSettings, ByRef ACOMP As SummaryTableBuilder.DesignSection, ByRef iBF As Integer, ByRef WD As WallAnalysis.RetainingWall)

        Dim i As Integer
        Dim DMWBottom As Double
        ' The left surface is tested at its last point and the right surface at its first point,
        ' matching ReSet_PoissonVALS.
        Dim TopMostLayer As Integer = LAY.LeftSurface.GetUpperBound(0)
        Dim TM As Integer
        ' TM is only set when a right surface exists; if there is none, the passive branch below
        ' never reads it.
        If LAY.RightSurface IsNot Nothing Then TM = LAY.RightSurface.GetLowerBound(0)

        Dim ACTIVE_SIDE As Boolean
        'in this case we only apply the active side

        If WD IsNot Nothing Then
            ' With a design wall present, the bottom elevation and ACTIVE_SIDE come from
            ' ReturnActiveWallBottom; otherwise the lowest node elevation is used and ACTIVE_SIDE
            ' stays at its default False, so the trimming step never runs.
            DMWBottom = ACOMP.ReturnActiveWallBottom(WD, iAstr, iBF, ACTIVE_SIDE)
        Else
            DMWBottom = GeometryHelpers.Array_FindMin(wall.RES.EL)
        End If

        ' The node count here comes from GetNd, while other routines in this module use NodeCount.
        Dim ND As Integer = wall.GetNd
        For i = 1 To ND
            ' This uses the same rule as ReSet_PoissonVALS: below the surface both springs are
            ' off, exactly on it only A is on, and above it both are on.
            If wall.RES.EL(i) < LAY.LeftSurface(TopMostLayer).Y Then
                wall.ActiveSpringsA(i).IsActive(iAstr) = False 'e.g not active'
                wall.ActiveSpringsB(i).IsActive(iAstr) = False
            ElseIf wall.RES.EL(i) = LAY.LeftSurface(TopMostLayer).Y Then
                wall.ActiveSpringsA(i).IsActive(iAstr) = True
                wall.ActiveSpringsB(i).IsActive(iAstr) = False
            Else
                wall.ActiveSpringsA(i).IsActive(iAstr) = True
                wall.ActiveSpringsB(i).IsActive(iAstr) = True
            End If

            ' Without a right surface, every node keeps both passive springs active for this
            ' stage.
            If LAY.RightSurface IsNot Nothing Then
                If wall.RES.EL(i) < LAY.RightSurface(TM).Y Then
                    'Target embedment
                    wall.PassiveSpringsA(i).IsActive(iAstr) = False 'e.g like this if deactivated then the wall has reached target embedment
                    wall.PassiveSpringsB(i).IsActive(iAstr) = False
                ElseIf wall.RES.EL(i) = LAY.RightSurface(TM).Y Then
                    wall.PassiveSpringsA(i).IsActive(iAstr) = True
                    wall.PassiveSpringsB(i).IsActive(iAstr) = False
                Else
                    wall.PassiveSpringsA(i).IsActive(iAstr) = True
                    wall.PassiveSpringsB(i).IsActive(iAstr) = True
                End If
            Else
                wall.PassiveSpringsA(i).IsActive(iAstr) = True
                wall.PassiveSpringsB(i).IsActive(iAstr) = True
            End If

            ' Moisture, BulkDensity and BackPressure of all four springs are set to wall.Spacing;
            ' Reset_SoilSprings multiplies Moisture by Pressure to get R, so this routine must run
            ' for the stage first.
            wall.ActiveSpringsA(i).Moisture(iAstr) = wall.Spacing
            wall.ActiveSpringsA(i).BulkDensity(iAstr) = wall.Spacing
            wall.ActiveSpringsA(i).BackPressure(iAstr) = wall.Spacing

            wall.ActiveSpringsB(i).Moisture(iAstr) = wall.Spacing
            wall.ActiveSpringsB(i).BulkDensity(iAstr) = wall.Spacing
            wall.ActiveSpringsB(i).BackPressure(iAstr) = wall.Spacing

            wall.PassiveSpringsB(i).Moisture(iAstr) = wall.Spacing
            wall.PassiveSpringsB(i).BulkDensity(iAstr) = wall.Spacing
            wall.PassiveSpringsB(i).BackPressure(iAstr) = wall.Spacing

            wall.PassiveSpringsA(i).Moisture(iAstr) = wall.Spacing
            wall.PassiveSpringsA(i).BulkDensity(iAstr) = wall.Spacing
            wall.PassiveSpringsA(i).BackPressure(iAstr) = wall.Spacing
            ' Only when the wall bottom came with ACTIVE_SIDE set, nodes below that bottom lose
            ' all four springs, and a node at the bottom loses only its B springs.
            If ACTIVE_SIDE Then 'Trim the wall substance
                ' Both elevations are rounded to the same number of digits,
                ' BinaryResources.GetInt(19), so tiny floating-point differences still count as
                ' equal in the ElseIf test.
                If Round(wall.RES.EL(i), BinaryResources.GetInt(19)) < Round(DMWBottom, BinaryResources.GetInt(19)) Then
                    wall.ActiveSpringsA(i).IsActive(iAstr) = False
                    wall.ActiveSpringsB(i).IsActive(iAstr) = False
                    wall.PassiveSpringsA(i).IsActive(iAstr) = False
                    wall.PassiveSpringsB(i).IsActive(iAstr) = False
                ElseIf Round(wall.RES.EL(i), BinaryResources.GetInt(19)) = Round(DMWBottom, BinaryResources.GetInt(19)) Then
                    wall.ActiveSpringsB(i).IsActive(iAstr) = False
                    wall.PassiveSpringsB(i).IsActive(iAstr) = False
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Active springs take their vertical stress from AtRestV and passive springs from ResultsRa,
    ''' in both cases for stage iAstr; this must run before SetUp_SoilSprings_AtRest reads Sv.
    ''' </summary>
    Public Sub SV_Springs(ByVal iAstr As Integer, ByRef wall As WallAnalysis.WallSolver)
        Dim ND As Integer = wall.GetNd
        Dim i As Integer
        'SAVE THE SOIL VALUES
        For i = 1 To ND
            wall.ActiveSpringsA(i).Sv(iAstr) = wall.AtRestV(i, iAstr)
            wall.ActiveSpringsB(i).Sv(iAstr) = wall.AtRestV(i, iAstr)
            wall.PassiveSpringsA(i).Sv(iAstr) = wall.ResultsRa(i, iAstr)
            wall.PassiveSpringsB(i).Sv(iAstr) = wall.ResultsRa(i, iAstr)
        Next

    End Sub


    ''' <summary>
    ''' Redimensions wall springs and their substance
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="NumStages"></param>
    ''' <remarks></remarks>
    Public Sub Redim_WallSoilSprings(ByRef wall As WallAnalysis.WallSolver, NumStages As Integer)
        'REDIMENSION THE WALL SPRING PROPSORTIES
        Dim i As Integer, ND As Integer


        ' This must run before any routine here writes with a stage index, or those writes would
        ' fall outside the arrays.
        ND = wall.NodeCount
        For i = 1 To ND
            Redim_SoilSpringStages(wall.ActiveSpringsA(i), NumStages)
            Redim_SoilSpringStages(wall.ActiveSpringsB(i), NumStages)
            Redim_SoilSpringStages(wall.PassiveSpringsA(i), NumStages)
            Redim_SoilSpringStages(wall.PassiveSpringsB(i), NumStages)
        Next

    End Sub

    ''' <summary>
    ''' Each per-stage array is resized to indices 0..NumStages, and Preserve keeps values already
    ''' stored for lower stage numbers, so raising the stage count does not lose earlier results.
    ''' </summary>
    Public Sub Redim_SoilSpringStages(ByRef spring As SoilMath.SoilData2, ByRef NumStages As Integer)
        ReDim Preserve spring.SoilType(NumStages)
        ReDim Preserve spring.IsDrained(NumStages)
        ReDim Preserve spring.SoilIndex(NumStages)

        'MATERIAL PROPERTIES
        ReDim Preserve spring.LayerIds(NumStages)
        ReDim Preserve spring.Stiffness(NumStages)
        ReDim Preserve spring.Ko(NumStages)

        ReDim Preserve spring.e50(NumStages)

        ReDim Preserve spring.VoidRatio(NumStages)
        ReDim Preserve spring.Cohesion(NumStages)
        ReDim Preserve spring.Kx(NumStages)
        ReDim Preserve spring.FrictionAngle(NumStages)
        ReDim Preserve spring.UnitWeight(NumStages)
        ReDim Preserve spring.Height(NumStages)

        ReDim Preserve spring.BulkDensity(NumStages)
        ReDim Preserve spring.Moisture(NumStages)
        ReDim Preserve spring.BackPressure(NumStages)

        'RESULTS AND RESPONSE
        ReDim Preserve spring.IsActive(NumStages)
        ReDim Preserve spring.IsFixed(NumStages)

        ReDim Preserve spring.R(NumStages)

        ReDim Preserve spring.Rmin(NumStages)
        ReDim Preserve spring.Weight(NumStages)
        ReDim Preserve spring.Rmax(NumStages)

        ReDim Preserve spring.Porosity(NumStages)
        ReDim Preserve spring.Overburden(NumStages)
        ReDim Preserve spring.Pressure(NumStages)
        ReDim Preserve spring.Flow(NumStages)

        ReDim Preserve spring.Sv(NumStages)

        ReDim Preserve spring.Ratio(NumStages)
        ReDim Preserve spring.TotalForce(NumStages)

        ReDim Preserve spring.Settlement(NumStages)
        ReDim Preserve spring.Time(NumStages)
        ReDim Preserve spring.Strain(NumStages)


        ReDim Preserve spring.XValues(NumStages)
        ReDim Preserve spring.YValues(NumStages)
        ReDim Preserve spring.xMin(NumStages)
        ReDim Preserve spring.xMax(NumStages)


        'OVERCONSOLIDATION AND PREVIOUS MOVEMENTS       
        ReDim Preserve spring.OCR(NumStages)
        'Failure and &BOND
        ReDim Preserve spring.Bond(NumStages)

        ReDim Preserve spring.Tension(NumStages)
        ReDim Preserve spring.Compression(NumStages)
    End Sub

    ''' <summary>
    ''' Examins a deadman wall
    ''' </summary>
    ''' <param name="designCase">The deep excavation case</param>
    ''' <param name="allStages">A boolean indicator if be check all stage factors to return safety factor for the entire dig length; otherwsie works only with the final stage</param>
    ''' <param name="iSafety">A 1 based assuming base index starting from the lowest layer</param>
    ''' <param name="soils"></param>
    ''' <param name="project"></param>
    ''' <remarks></remarks>
    Public Sub ExamineDeadManWallSafetyFactors(ByRef designCase As SummaryTableBuilder.DesignSection, ByVal allStages As Boolean, ByRef boring As BoringHelpers.Boring, ByRef iSafety As Integer, ByRef layerIndex As Integer, ByRef userMessage As String,
                                            ByRef filepath As String, ByRef RaiseError As Boolean, ByRef NoMsg As Boolean, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)
        'Establish a temporary results
        Dim Res As New SoilCodeDefaults.SoilCodeSet 'the results

        ' This local flag is always True and is what goes to DeadManWallAdjust as the
        ' check-all-stages argument, alongside the caller's allStages value.
        Dim CHECK_ALL_STAGES As Boolean = True
        ' A single tip value is read once from BinaryResources.GetDouble(9) and shared by every
        ' stage call.
        Dim tipIntNo As Double = BinaryResources.GetDouble(9)
        'collects the results and the top most layer
        Res.ResetCases(1)

        ' Stages are visited from 1 to GetNumberOfStages. For each one, Return_TempUserCode first
        ' loads the stage's code values for iSafety into Res, and then DeadManWallAdjust works on
        ' that same Res object.
        Dim [iS] As Integer
        For [iS] = 1 To designCase.GetNumberOfStages
            designCase.Return_TempUserCode([iS], iSafety, Res)
            DeadManWallAdjust([iS], designCase, allStages, boring, Res, layerIndex, CHECK_ALL_STAGES, tipIntNo, userMessage, RaiseError, filepath, NoMsg, soils, project)
        Next

    End Sub

End Module
