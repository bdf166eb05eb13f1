' Builds the per-stage stress state on a retaining wall's boundary line segments, storing pore
' pressure (up), vertical stresses (svt, sve, sveb), the face stress sy and horizontal stresses
' (sxi, sxj) in each segment's arrays at the stage column. Calculate_RT_WallStress drives the
' sequence: water pressures, then vertical stress, then sy, then horizontal stress, followed by
' key, surcharge, factor, block and heel/toe routines. The order matters because Calc_SV_RT_Wal
' subtracts the up values from Calc_RT_Wpres, Calc_RT_sy sets each segment's np that
' Calc_RT_sx_FromWall reads, and the horizontal pass reads sveb to decide whether a point carries
' load. Horizontal stress comes from the solver's active or passive spring reactions at each
' point's elevation, looked up through Set_RT_pressX_FromWall.
Partial Module WallStressCalculator

    ''' <summary>
    ''' Runs every stress step for one stage on one wall; all arguments are ByRef, so wall, solver
    ''' and section are updated in place and each later routine sees the results of the earlier
    ''' ones.
    ''' </summary>
    Public Sub Calculate_RT_WallStress _
    (ByRef wall As WallData,
     ByRef retWall As WallAnalysis.RetainingWall,
     ByRef stageIndex As Integer,
    ByRef stage As StageListHelpers.StageSettings,
    ByRef segmentStart As Integer,
    ByRef boring As BoringHelpers.Boring,
    ByRef options As FlowBoundaryHelpers.AnalysisOptions,
    ByRef calcMode As Integer,
    ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
    ByRef section As SummaryTableBuilder.DesignSection,
    ByRef loopCount As Integer,
    ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
    ByRef caseIndex As Integer, ByRef isFinalStage As Boolean, ByRef scaleFactor As Double, ByRef concreteCode As ConcreteCodeDefaults.ConcreteCode,
    ByRef keyFlag As Boolean, ByRef heelIndex As Integer, ByRef stepIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef log As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)

        ' phi stays 0 for a vertical wall; for an inclined wall BetaWall is converted to radians
        ' so the user-defined base width can account for the tilt.
        Dim phi As Double = 0
        If retWall.WallIsInclined Then
            phi = GeometryHelpers.ToRadians(retWall.BetaWall)
        End If

        ' With user-defined points, BaseWidth is recomputed here, before any stress step, so every
        ' later routine works with the user's base.
        If wall.useUserPTS Then

            wall.BaseWidth = wall.ReturnWallBase(phi)     'get user wall base

        End If

        ' Appends a Nothing entry to the solver's SoilListCx list when driving at the back edge,
        ' so code indexing that list sees one extra element.
        If wall.UseDriveAtBackEdge Then
            solver.SoilListCx.Add(Nothing)
        End If

        'set water pressures on wall
        Calc_RT_Wpres(stageIndex, wall, retWall, stage, options, calcMode, section.ProjectInfo, section, solver)

        ' Wave and flood pressures are added only when a design method or calculation mode above
        ' zero is selected, and they run after Calc_RT_Wpres has filled the pore pressures.
        If stage.WaveSettings.DesignMethod > 0 Then
            wall.SetWavePressures(solver, stageIndex, stage, section)
        End If

        If stage.FloodSettings.CalculationMode > 0 Then
            wall.SetFlowPressures(solver, stageIndex, stage, section)
        End If

        'calc vertical stress
        Calc_SV_RT_Wal(stageIndex, wall, retWall,
                        retWall.X,
                        retWall.Top, stage, options, boring, calcMode, soilLayers, section, project)

        'calc Y stress on face of wall
        Calc_RT_sy(stageIndex, wall,
                      retWall, stage, boring, options, calcMode, soilLayers, section, project)

        'calc x stress
        Calc_RT_sx_FromWall(wall, solver, stageIndex, segmentStart, stage, retWall)

        ' Shear key stresses are computed for generated geometry when UseKey is set, or for
        ' user-defined points only when the user geometry has a key; UseKey is not consulted once
        ' user points are in use.
        If wall.UseKey And wall.useUserPTS = False Then
            'calc key
            Calculate_ShearKeyStresses(stageIndex, wall, stage, soilLayers, options, retWall, codeSet, segmentStart, boring, section, calcMode, keyFlag, project)
        ElseIf wall.useUserPTS Then
            If wall.UserHasKey Then
                Calculate_ShearKeyStresses(stageIndex, wall, stage, soilLayers, options, retWall, codeSet, segmentStart, boring, section, calcMode, keyFlag, project)
            End If
        End If

        ' Surcharge contributions follow the basic stresses: area surcharge, line loads, footings
        ' and building foundations, each given the wall's X and Y reference.
        Calc_RT_Wall_Sur(stageIndex, wall, retWall,
                         retWall.X,
                         retWall.Y, stage, options, boring, calcMode, soilLayers, section, codeSet, project, False)
        Calc_RT_Wall_QyLineLoads(stageIndex, wall, stage, retWall, section.LineLoads, codeSet, project)
        Calc_RT_WallFootingsSur(stageIndex, wall, project.Footings, solver, retWall.X, retWall.Y,
                                stage, options, boring, calcMode, soilLayers, section, codeSet, retWall, project)
        Calc_RT_Wall_BuildingsSur(stageIndex, project.FoundationElements, wall, solver, retWall.X, retWall.Y,
                                   stage, options, boring, calcMode, soilLayers, section, codeSet, retWall, project)

        ' Receives every stress array filled above, so it must stay after all pressure and
        ' surcharge steps.
        Calc_RT_Wall_Factors(stageIndex, wall, retWall, retWall.X,
                             retWall.Top, stage, options, boring, calcMode, soilLayers, section, segmentStart, loopCount, codeSet,
                             caseIndex, isFinalStage, scaleFactor, concreteCode,
                             keyFlag, stepIndex, solver, False, log, False,
                             0, project, section.Supports2, False, 0, stage.MyXML)

        ' Block processing applies only to the wall type held in resource integer 25 and only when
        ' blocks exist; the first anchor receives the stage before the blocks are calculated.
        If wall.Type = BinaryResources.GetInt(25) Then

            If wall.Blocks.Count > 0 Then
                wall.Anchors(0).PassFromStage(stage, wall, stageIndex)
                Calc_RT_Wall_AllBlocks(stageIndex, wall, retWall,
                 retWall.X,
                retWall.Top, stage, options, boring, calcMode,
                soilLayers, section, segmentStart, loopCount, codeSet, caseIndex, isFinalStage,
                scaleFactor, concreteCode, keyFlag, stepIndex, solver, log, project)

            End If

        End If

        ' The heel/toe capacity factor defaults to resource double 9 and is replaced by the
        ' stage's structural wall factor when UseWallFS is set.
        Dim rFS_H As Double = BinaryResources.GetDouble(9)

        If stage.UseWallFS Then
            rFS_H = stage.FS_STR_Wall
        End If
        Calc_RT_Wall_HeelToeCap(stageIndex, wall, rFS_H, segmentStart, calcMode,
                                stage.UseWallAxial, concreteCode, section, heelIndex, project)

    End Sub


    ''' <summary>
    ''' Fills sxi and sxj at each segment point for the stage from the solver's spring reactions,
    ''' then clears stresses on and above the ground line; it relies on np from Calc_RT_sy and sveb
    ''' from Calc_SV_RT_Wal.
    ''' </summary>
    Public Sub Calc_RT_sx_FromWall _
    (ByRef wall As WallData,
     ByRef solver As WallAnalysis.WallSolver,
     ByRef stageIndex As Integer, ByVal segmentStart As Integer,
     ByRef stage As StageListHelpers.StageSettings, ByRef retWall As WallAnalysis.RetainingWall)

        'calculate soil pressure in X direction from wall
        Dim x1, y1, x2, y2 As Double
        Dim xInt, xLimitL, xLimitR, yPoint, yHeel, uFace, xMid, slope, ySurface As Double
        Dim inLimits, applied As Boolean

        ' lastTopIndex keeps the last segment found lying at the solver's top elevation; the
        ' surface-clearing pass starts from it.
        Dim i, j, k, lastTopIndex As Integer
        Dim upper As Integer = wall.LineSegments.GetUpperBound(0)

        For i = 0 To upper

            ' Segments without points or without bottom flags are skipped, leaving their stresses
            ' untouched.
            If wall.LineSegments(i).xp IsNot Nothing Then
                If wall.LineSegments(i).IsAtBot IsNot Nothing Then

                    ' j is the last point index, set by Calc_RT_sy; the segment endpoints are
                    ' points 0 and j.
                    j = wall.LineSegments(i).np
                    x1 = wall.LineSegments(i).xp(0)
                    y1 = wall.LineSegments(i).yp(0)
                    x2 = wall.LineSegments(i).xp(j)
                    y2 = wall.LineSegments(i).yp(j)

                    uFace = wall.LineSegments(i).sveb(CInt(j / BinaryResources.GetDouble(11)), stageIndex)

                    For k = 0 To j

                        ' Points flagged as at the bottom keep whatever stresses they already
                        ' hold.
                        If wall.LineSegments(i).IsAtBot(k) = False Then

                            ' A segment whose two ends both round to the solver's top elevation
                            ' lies along the top of the wall, so its horizontal and sy stresses
                            ' are zero; comparing at a fixed digit count keeps floating-point
                            ' noise from breaking the match.
                            If Math.Round(y1, BinaryResources.GetInt(16)) = Math.Round(solver.RES.Top, BinaryResources.GetInt(16)) And
                               Math.Round(y2, BinaryResources.GetInt(16)) = Math.Round(solver.RES.Top, BinaryResources.GetInt(16)) Then
                                lastTopIndex = i
                                'set pressures above el of wall to 0
                                wall.LineSegments(i).sxi(k, stageIndex) = 0
                                wall.LineSegments(i).sxj(k, stageIndex) = 0
                                wall.LineSegments(i).sy(k, stageIndex) = 0

                            ElseIf wall.LineSegments(i).xDir(k) = 0 Then
                                ' An xDir of zero means no horizontal facing was assigned in
                                ' Calc_SV_RT_Wal, so no horizontal stress is applied.
                                wall.LineSegments(i).sxi(k, stageIndex) = 0
                                wall.LineSegments(i).sxj(k, stageIndex) = 0

                            Else
                                xInt = wall.LineSegments(i).xp(k)
                                yHeel = wall.LineSegments(i).yp(k)
                                yPoint = wall.LineSegments(i).yp(k)
                                ' Finds the wall's left and right x limits at this elevation;
                                ' inLimits tells whether the elevation cuts the wall.
                                inLimits = Find_RT_Xlimits_AtEL(wall, yPoint, xLimitL, xLimitR)

                                ' A zero sveb means no effective vertical stress acts at the
                                ' point, so the horizontal stresses are cleared rather than drawn
                                ' from the springs.
                                If wall.LineSegments(i).sveb(k, stageIndex) = 0 Then
                                    wall.LineSegments(i).sxi(k, stageIndex) = 0
                                    wall.LineSegments(i).sxj(k, stageIndex) = 0
                                Else
                                    ' applied starts True and is reset wherever no side is chosen,
                                    ' which sends the point to the fallback that decides by the
                                    ' solver's resultant x.
                                    applied = True

                                    If inLimits Then
                                        ' A point at or left of the left limit takes the active
                                        ' reaction; here sxi passes useFirst False and sxj True,
                                        ' so on a node elevation sxi reads the B spring and sxj
                                        ' the A spring.
                                        If Math.Round(xInt, BinaryResources.GetInt(2)) <= Math.Round(xLimitL, BinaryResources.GetInt(2)) And
                                                                wall.LineSegments(i).xDir(k) <> 0 Then
                                            wall.LineSegments(i).sxi(k, stageIndex) =
                                                Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, False)

                                            wall.LineSegments(i).sxj(k, stageIndex) =
                                                Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, True)
                                        Else
                                            ' Points between the limits are split by xMid, the
                                            ' resource factor 17 times the sum of the two limits;
                                            ' the side of xMid and the sign of xDir must agree for
                                            ' a value to be set.
                                            xMid = BinaryResources.GetDouble(17) * (xLimitL + xLimitR)

                                            ' Left of xMid and facing positive x, the active
                                            ' springs are used.
                                            If xInt < xMid And wall.LineSegments(i).xDir(k) > 0 Then
                                                wall.LineSegments(i).sxi(k, stageIndex) =
                                                    Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, False)

                                                wall.LineSegments(i).sxj(k, stageIndex) =
                                                    Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, True)

                                            ElseIf xInt > xMid And wall.LineSegments(i).xDir(k) < 0 Then
                                                ' Right of xMid and facing negative x, the passive
                                                ' springs are used, with the useFirst order of the
                                                ' left-side branches reversed.
                                                wall.LineSegments(i).sxi(k, stageIndex) =
                                                    Set_RT_pressX_FromWall(False, wall.LineSegments(i).yp(k), solver, stageIndex, True)

                                                wall.LineSegments(i).sxj(k, stageIndex) =
                                                    Set_RT_pressX_FromWall(False, wall.LineSegments(i).yp(k), solver, stageIndex, False)
                                            Else
                                                ' Any other pairing, such as a point left of xMid
                                                ' facing negative x, falls through to the fallback
                                                ' below.
                                                applied = False
                                            End If
                                        End If

                                    ElseIf wall.LineSegments(i).yp(k) = solver.RES.Top AndAlso
                                           (wall.LineSegments(i).sveb(k, stageIndex) > 0 And wall.LineSegments(i).xDir(k) > 0) Then
                                        ' Outside the limits, a point exactly at the solver's top
                                        ' elevation with positive sveb and positive xDir still
                                        ' takes active reactions, here with useFirst True for sxi.
                                        wall.LineSegments(i).sxi(k, stageIndex) =
                                            Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, True)

                                        wall.LineSegments(i).sxj(k, stageIndex) =
                                            Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, False)
                                    Else
                                        applied = False
                                    End If

                                    If Not applied Then
                                        ' Fallback: points at or left of RES.x take active
                                        ' reactions and points right of it passive ones; a point
                                        ' exactly at RES.x meets the first test. For example RES.x
                                        ' = 2 and xInt = 1.5 give active values.
                                        If xInt <= solver.RES.x And
                                        wall.LineSegments(i).xDir(k) <> 0 Then
                                            wall.LineSegments(i).sxi(k, stageIndex) =
                                                Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, True)

                                            wall.LineSegments(i).sxj(k, stageIndex) =
                                                Set_RT_pressX_FromWall(True, wall.LineSegments(i).yp(k), solver, stageIndex, False)
                                        ElseIf xInt >= solver.RES.x And
                                           wall.LineSegments(i).xDir(k) <> 0 Then
                                            wall.LineSegments(i).sxi(k, stageIndex) =
                                                Set_RT_pressX_FromWall(False, wall.LineSegments(i).yp(k), solver, stageIndex, True)

                                            wall.LineSegments(i).sxj(k, stageIndex) =
                                                Set_RT_pressX_FromWall(False, wall.LineSegments(i).yp(k), solver, stageIndex, False)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Next k


                    ' The j-side stress at the segment's last point is always cleared for the
                    ' stage.
                    wall.LineSegments(i).sxj(j, stageIndex) = 0

                    ' xInt still holds the last point position assigned in the loop; at or left of
                    ' RES.x, end values are cleared only where sveb is zero at that end, otherwise
                    ' sxi at the first point and sxj at the last are cleared.
                    If xInt <= solver.RES.x Then
                        If wall.LineSegments(i).sveb(0, stageIndex) = 0 Then
                            wall.LineSegments(i).sxj(0, stageIndex) = 0
                        End If
                        If wall.LineSegments(i).sveb(j, stageIndex) = 0 Then
                            wall.LineSegments(i).sxi(j, stageIndex) = 0
                        End If
                    Else
                        If i = BinaryResources.GetInt(3) Then
                            wall.LineSegments(i).sxi(0, stageIndex) = 0
                            wall.LineSegments(i).sxj(j, stageIndex) = 0

                        Else
                            wall.LineSegments(i).sxi(0, stageIndex) = 0
                            wall.LineSegments(i).sxj(j, stageIndex) = 0
                        End If
                    End If
                End If
            End If

        Next i

        ' The ground line runs from the last point of the left surface to the first point of the
        ' right surface, with its end elevations from the stage's left and right surface elevation
        ' helpers.
        x1 = stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).X
        x2 = stage.RightSurface(0).X

        y1 = stage.GetSurfaceELleft
        y2 = stage.GetSurfaceELright

        ' Equal x values would divide by zero, so the clearing pass is skipped when both surface
        ' points share an x.
        If x2 <> x1 Then
            slope = (y2 - y1) / (x2 - x1)

            'Y = m.(xx) + b

            For i = Math.Max(1, lastTopIndex) To upper - 1

                ' The pass covers segments from lastTopIndex, but at least 1, up to the one before
                ' the last, so segment 0 and the final segment are never cleared here.
                If wall.LineSegments(i).xp IsNot Nothing Then
                    For k = 0 To wall.LineSegments(i).xp.GetUpperBound(0)
                        Dim xPoint As Double = wall.LineSegments(i).xp(k)

                        ' Beyond either end the line is held flat at that end's elevation and
                        ' between them it is interpolated; x1 = 0, y1 = 10, x2 = 4, y2 = 6 give
                        ' slope -1, so at x = 1 ySurface is 9 and a point at y = 9.5 is cleared.
                        If xPoint < x1 Then
                            ySurface = y1
                        ElseIf xPoint > x2 Then
                            ySurface = y2
                        Else
                            ySurface = y1 + (slope * (wall.LineSegments(i).xp(k) - x1))
                        End If

                        ' Points on or above the ground line have both horizontal stresses, sy and
                        ' sve zeroed for this stage.
                        If wall.LineSegments(i).yp(k) >= ySurface Then
                            wall.LineSegments(i).sxi(k, stageIndex) = 0
                            wall.LineSegments(i).sxj(k, stageIndex) = 0
                            wall.LineSegments(i).sy(k, stageIndex) = 0
                            wall.LineSegments(i).sve(k, stageIndex) = 0
                        End If
                    Next k
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Returns the horizontal stress at elevation yz from the solver's spring reactions for the
    ''' stage, active springs when isActive and passive otherwise; useFirst picks the A or B spring
    ''' when yz sits exactly on a node.
    ''' </summary>
    Public Function Set_RT_pressX_FromWall _
    (ByRef isActive As Boolean, ByRef yz As Double, ByRef solver As WallAnalysis.WallSolver, ByVal stageIndex As Integer, ByVal useFirst As Boolean) As Double

        Dim i As Integer
        Dim dx As Double

        Try

            ' A match needs EL(i) >= yz >= EL(i+1), so an interval is found only where elevations
            ' fall with index; the first match ends the loop, and with no match dx stays 0.
            For i = 0 To solver.NodeCount() - 1

                If yz <= solver.RES.EL(i) And
                yz >= solver.RES.EL(i + 1) Then

                    If isActive Then
                        ' Between nodes the value comes from Find_VALinBetweenX, given the B
                        ' spring at the upper node and the A spring at the lower node.
                        dx = GeometryHelpers.Find_VALinBetweenX(yz, solver.RES.EL(i), solver.ActiveSpringsB(i).R(stageIndex),
solver.RES.EL(i + 1), solver.ActiveSpringsA(i + 1).R(stageIndex))
                        ' On a node the interpolated value is replaced: at EL(i) useFirst True
                        ' reads A(i) and False reads B(i), and at EL(i+1) the same choice applies
                        ' to node i+1; e.g. EL(i) = 10, yz = 10, useFirst True returns
                        ' ActiveSpringsA(i).R for the stage.
                        If yz = solver.RES.EL(i) Then
                            If useFirst Then
                                dx = solver.ActiveSpringsA(i).R(stageIndex)
                            Else
                                dx = solver.ActiveSpringsB(i).R(stageIndex)
                            End If
                        End If
                        If yz = solver.RES.EL(i + 1) Then
                            If useFirst Then
                                dx = solver.ActiveSpringsA(i + 1).R(stageIndex)
                            Else
                                dx = solver.ActiveSpringsB(i + 1).R(stageIndex)
                            End If
                        End If
                    Else
                        ' The passive branch mirrors the active one using the passive spring
                        ' lists.
                        dx = GeometryHelpers.Find_VALinBetweenX(yz, solver.RES.EL(i), solver.PassiveSpringsB(i).R(stageIndex),
                solver.RES.EL(i + 1), solver.PassiveSpringsA(i + 1).R(stageIndex))

                        If yz = solver.RES.EL(i) Then
                            If useFirst Then
                                dx = solver.PassiveSpringsA(i).R(stageIndex)
                            Else
                                dx = solver.PassiveSpringsB(i).R(stageIndex)
                            End If
                        End If

                        If yz = solver.RES.EL(i + 1) Then
                            If useFirst Then
                                dx = solver.PassiveSpringsA(i + 1).R(stageIndex)
                            Else
                                dx = solver.PassiveSpringsB(i + 1).R(stageIndex)

                            End If
                        End If

                    End If
                    Exit For
                End If
            Next i


        Catch ex As Exception
        End Try

        ' An exception in the loop is caught and dx is returned as it stood, 0 if it was never
        ' assigned.
        Return dx

    End Function

    ''' <summary>
    ''' Sets sy as total vertical stress minus pore pressure at points whose yDir is negative, and
    ''' records np for every segment that has points and bottom flags.
    ''' </summary>
    Public Sub Calc_RT_sy(ByRef stageIndex As Integer,
                                 ByRef wall As WallData,
                                 ByRef retWall As WallAnalysis.RetainingWall,
                                 ByRef stage As StageListHelpers.StageSettings,
                                 ByRef boring As BoringHelpers.Boring,
                                 ByRef options As FlowBoundaryHelpers.AnalysisOptions,
                                 ByRef calcMode As Integer,
                                 ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                 ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel)

        'y direction stress
        Dim i, j, j1 As Integer
        Dim d1, u1, d2 As Double

        For i = 0 To wall.LineSegments.GetUpperBound(0)
            If wall.LineSegments(i).xp IsNot Nothing Then
                If wall.LineSegments(i).IsAtBot IsNot Nothing Then

                    ' Calc_RT_sx_FromWall reads this np, so this routine must run before it.
                    wall.LineSegments(i).np = wall.LineSegments(i).xp.GetUpperBound(0)

                    j1 = wall.LineSegments(i).np

                    For j = 0 To j1
                        ' Only segments starting at or below the wall top whose lower end lies
                        ' below the top get stress; every point of the other segments has sy
                        ' cleared.
                        If wall.LineSegments(i).yp(0) <= retWall.Top And
                    Math.Min(wall.LineSegments(i).yp(j1), wall.LineSegments(i).yp(0)) < retWall.Top Then
                            ' Points flagged at the bottom are left unchanged.
                            If wall.LineSegments(i).IsAtBot(j) = False Then

                                If wall.LineSegments(i).yDir(j) < 0 Then

                                    ' Water_EL's result for the point's x is handed to SVE
                                    ' together with the point position, and svt is read right
                                    ' after that call.
                                    d1 = FlowBoundaryHelpers.Water_EL(stageIndex, options, wall.LineSegments(i).xp(j), retWall.X, section.Walls(0).Stages(stageIndex))
                                    u1 = wall.LineSegments(i).up(j, stageIndex)
                                    SurfaceCalculations.SVE(project.Slabs, stageIndex, wall.LineSegments(i).xp(j), wall.LineSegments(i).yp(j), d1, 0,
                                                            stage, boring, retWall, True, calcMode, soilLayers, section, wall,
                                                            section.UseCustomLineMode, SoilCodeDefaults.Columns(0), False, project)

                                    ' sy is svt minus the pore pressure read before the call; for
                                    ' example svt = 120 and up = 40 give sy = 80.
                                    wall.LineSegments(i).sy(j, stageIndex) = wall.LineSegments(i).svt(j, stageIndex) - u1

                                    'calc the sur stress here
                                    d2 = SurfaceCalculations.Y_Surface(stageIndex, wall.LineSegments(i).xp(j), stage, retWall, wall, project)

                                    ' stress is totally in vertical direction
                                    'not resolved to its fricted direction
                                    If wall.LineSegments(i).yp(j) >= d2 Then
                                        ' The stress is kept purely vertical, and points at or
                                        ' above the surface elevation from Y_Surface carry none.
                                        wall.LineSegments(i).sy(j, stageIndex) = 0
                                    End If

                                Else
                                    ' Points whose yDir is zero or positive get no sy.
                                    wall.LineSegments(i).sy(j, stageIndex) = 0

                                End If


                            End If
                        Else

                            wall.LineSegments(i).sy(j, stageIndex) = 0

                        End If
                    Next j

                End If
            End If

        Next i


    End Sub

    ''' <summary>
    ''' Fills pore pressure up at each segment point for the stage when options.Mode is 1 or 2; any
    ''' other mode leaves up as it was.
    ''' </summary>
    Public Sub Calc_RT_Wpres(ByRef stageIndex As Integer, ByRef wall As WallData,
                                 ByRef retWall As WallAnalysis.RetainingWall, ByRef stage As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions,
                                 ByRef calcMode As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                 ByRef section As SummaryTableBuilder.DesignSection, ByRef solver As WallAnalysis.WallSolver)

        Dim i, j, Mid, i6TopWall As Integer

        i6TopWall = (wall.LineSegments.GetUpperBound(0))

        Select Case options.Mode

            Case 1, 2

                For i = 0 To i6TopWall

                    If wall.LineSegments(i).yp IsNot Nothing Then

                        Mid = wall.LineSegments(i).yp.GetUpperBound(0)

                        For j = 0 To Mid

                            ' A horizontal segment lying exactly at the wall top gets zero pore
                            ' pressure at all its points; every other point takes the value from
                            ' Water_UatXYZ at its position.
                            If wall.LineSegments(i).yp(0) = retWall.Top And
                                wall.LineSegments(i).yp(Mid) = wall.LineSegments(i).yp(0) Then
                                wall.LineSegments(i).up(j, stageIndex) = 0

                            Else

                                wall.LineSegments(i).up(j, stageIndex) =
                            FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, retWall, stage, stage,
                                                    wall.LineSegments(i).xp(j), wall.LineSegments(i).yp(j),
                                                    0, calcMode, projectInfo, section,
                                                    solver, wall)
                            End If
                        Next j

                    End If

                Next i

        End Select


        ' Only Mode 1 then places hydrostatic base pressures after the point values.
        If options.Mode = 1 Then
            'set base pressures
            Calc_RT_wall_PlaceBasePressureHydrostatic(stageIndex, wall, stage, section)
        End If

    End Sub

    ''' <summary>
    ''' Computes svt, sve and sveb at each boundary point for the stage and sets xDir on points it
    ''' shifts off the wall edge; sve and sveb subtract the up values from Calc_RT_Wpres, so that
    ''' routine must run first.
    ''' </summary>
    Public Sub Calc_SV_RT_Wal _
    (ByRef stageIndex As Integer, ByRef wall As WallData,
     ByRef retWall As WallAnalysis.RetainingWall,
    ByRef wallX As Double, ByRef wallTop As Double, ByRef stage As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions,
    ByRef boring As BoringHelpers.Boring, ByRef calcMode As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
    ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel)


        'calculate vertical stresses
        Dim vv, vt, v, vw, vx, vL, vR As Double
        Dim xRightSide, yBackfill As Double

        Dim i, j, i4Web, i6TopWall As Integer

        i6TopWall = (wall.LineSegments.GetUpperBound(0))

        For i = 0 To i6TopWall

            If wall.LineSegments(i).xp IsNot Nothing Then

                i4Web = wall.LineSegments(i).xp.GetUpperBound(0)

                For j = 0 To i4Web

                    ' A segment without bottom flags is skipped entirely, and a segment stops at
                    ' its first bottom-flagged point, leaving that point and all later ones
                    ' unchanged.
                    If wall.LineSegments(i).IsAtBot Is Nothing OrElse wall.LineSegments(i).IsAtBot(j) Then
                        Exit For
                    End If
                    If wall.LineSegments(i).xp(0) = wallX And
                        wall.LineSegments(i).xp(i4Web) > wallX And
                        wall.LineSegments(i).yp(0) = wallTop Then
                        wall.LineSegments(i).svt(j, stageIndex) = 0
                        wall.LineSegments(i).sve(j, stageIndex) = 0
                    End If

                    If wall.LineSegments(i).IsAtBot(j) = False Then
                        ' The reference surface vt is options.Z at or left of the wall x and
                        ' PrimaryValue to its right, unless a custom water line surface is used,
                        ' which gives vt at the point's x.
                        If wall.LineSegments(i).xp(j) <= wallX Then
                            vt = options.Z
                        Else
                            vt = options.PrimaryValue
                        End If

                        If options.UseWaterLine Then vt = options.CustomSurface.Y_Surface(wall.LineSegments(i).xp(j))

                        ' Limits at the point's own elevation are the default; horizontal segments
                        ' and the resource-25 wall type re-query them at an offset elevation
                        ' below.
                        Call Find_RT_Xlimits_AtEL(wall, wall.LineSegments(i).yp(j), vL, vR)

                        vx = wall.LineSegments(i).xp(j)

                        ' On a horizontal segment below the wall top, a point at or outside a
                        ' limit is shifted by a resource offset and given xDir 1 on the left or -1
                        ' on the right; both tests use the updated vx, so a point moved on the
                        ' left can also meet the right test.
                        If Math.Round(wall.LineSegments(i).yp(0), BinaryResources.GetInt(16)) = Math.Round(wall.LineSegments(i).yp(i4Web), BinaryResources.GetInt(16)) Then

                            If Math.Round(wall.LineSegments(i).yp(0), BinaryResources.GetInt(16)) < Math.Round(wallTop, BinaryResources.GetInt(16)) Then

                                Call Find_RT_Xlimits_AtEL(wall, wall.LineSegments(i).yp(j) + BinaryResources.GetDouble(241), vL, vR)

                                If vx <= vL Then
                                    vx = vx + BinaryResources.GetDouble(451)
                                    wall.LineSegments(i).xDir(j) = 1
                                End If

                                If vx >= vR Then
                                    vx = vx + BinaryResources.GetDouble(241)
                                    wall.LineSegments(i).xDir(j) = -1
                                End If
                            End If


                        Else

                            'adjust x if on a vertical line

                            If wall.Type = BinaryResources.GetInt(25) Then
                                ' For the resource-25 wall type, sloping segments below the top
                                ' re-query the limits at another offset elevation.
                                If Math.Round(wall.LineSegments(i).yp(0), BinaryResources.GetInt(16)) < Math.Round(wallTop, BinaryResources.GetInt(16)) Then
                                    Call Find_RT_Xlimits_AtEL(wall, wall.LineSegments(i).yp(j) + BinaryResources.GetDouble(240), vL, vR)
                                End If

                            End If


                            ' A point on the left limit at the rounded precision is shifted by one
                            ' resource offset, any other point by another; xDir is not changed in
                            ' this branch.
                            If Math.Round(vx, BinaryResources.GetInt(2)) = Math.Round(vL, BinaryResources.GetInt(2)) Then
                                vx = vx + BinaryResources.GetDouble(451)
                            Else
                                vx = vx + BinaryResources.GetDouble(241)
                            End If

                        End If

                        ' The two SVE_RT calls differ only in the flag just before project, giving
                        ' v (False) and vv (True); the shifted vx and the point's xDir are passed
                        ' to both.
                        v = SVE_RT(stageIndex,
                               vx,
                               wall.LineSegments(i).yp(j),
                               vt, 0,
                               stage, boring, retWall, True, calcMode, soilLayers, section, wall,
                               section.UseCustomLineMode, SoilCodeDefaults.Columns(0), False, False, project, wall.LineSegments(i).xDir(j))


                        vv = SVE_RT(stageIndex,
                               vx,
                               wall.LineSegments(i).yp(j),
                               vt, 0,
                               stage, boring, retWall, True, calcMode, soilLayers, section, wall,
                               section.UseCustomLineMode, SoilCodeDefaults.Columns(0), False, True, project, wall.LineSegments(i).xDir(j))

                        ' vw is the wall's net section weight at the point from RT_WeightAtXY, 0
                        ' outside the wall's node x range.
                        vw = CDbl(RT_WeightAtXY(vx, wall.LineSegments(i).yp(j), vt, stage, wall, retWall, stageIndex, boring, soilLayers, section, project.Concrete, project))


                        ' A positive weight is removed from v and the result floored at 0, e.g. v
                        ' = 50 and vw = 65 give 0; vv is not reduced, so sveb is built from the
                        ' unreduced value.
                        If vw > 0 Then
                            v = Math.Max(v - vw, 0)
                        End If

                        wall.LineSegments(i).svt(j, stageIndex) = v

                        ' sve and sveb are effective values: svt and vv minus the stage pore
                        ' pressure.
                        wall.LineSegments(i).sve(j, stageIndex) = wall.LineSegments(i).svt(j, stageIndex) -
                                                    wall.LineSegments(i).up(j, stageIndex)

                        wall.LineSegments(i).sveb(j, stageIndex) = vv -
                                            wall.LineSegments(i).up(j, stageIndex)

                    End If
                Next j
            End If

        Next i

        ' For the resource-25 wall type, points at or right of the blocks' right side and at or
        ' above the right backfill surface are treated as unloaded: svt is set to the pore
        ' pressure and both effective values to 0.
        If wall.Type = BinaryResources.GetInt(25) Then
            'set right side of backfill
            xRightSide = wall.Return_RightSideXminBlocks
            yBackfill = stage.RightSurface(0).Y

            For i = 0 To i6TopWall

                If wall.LineSegments(i).xp IsNot Nothing Then

                    i4Web = wall.LineSegments(i).xp.GetUpperBound(0)

                    For j = 0 To i4Web

                        If wall.LineSegments(i).xp(j) >= xRightSide AndAlso wall.LineSegments(i).yp(j) >= yBackfill Then
                            wall.LineSegments(i).svt(j, stageIndex) = wall.LineSegments(i).up(j, stageIndex)
                            wall.LineSegments(i).sve(j, stageIndex) = 0
                            wall.LineSegments(i).sveb(j, stageIndex) = 0

                        End If
                    Next

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the net section weight at x from RT_Wall_SectionW_NET using the unit weight of the
    ''' material at the wall's ConcMatIndex, boxed as Object so callers convert it with CDbl.
    ''' </summary>
    Public Function RT_WeightAtXY _
    (ByRef x As Double, ByRef y As Double, ByRef yt As Double,
     ByRef stage As StageListHelpers.StageSettings, ByRef wall As WallData, ByRef retWall As WallAnalysis.RetainingWall,
     ByRef stageIndex As Integer, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
     ByRef section As SummaryTableBuilder.DesignSection, ByRef materials() As MaterialRoutines.Material, ByRef project As CountryLookup.ProjectModel) As Object

        Dim vw1, vMaxX, vminX As Double

        vMaxX = GeometryHelpers.Array_FindMax(wall.NodeX)
        vminX = GeometryHelpers.Array_FindMin(wall.NodeX)

        ' Only x within the minimum and maximum of wall.NodeX is evaluated; outside that range vw1
        ' keeps its default 0.
        If x >= vminX And x <= vMaxX Then

            vw1 = RT_Wall_SectionW_NET(wall, materials(wall.ConcMatIndex).UnitWeight, x, True, stageIndex, y, yt, 0, stage, boring, retWall, True, section.ProjectInfo.UnitSystem, soilLayers, section, project)

        End If

        Return vw1

    End Function

End Module
