Partial Module SoilSpringSetup

    Public Sub Drive_Zero_BelowSubgrade(ByVal _Iz As Integer, ByVal _iSide As Integer, ByRef _g As WallAnalysis.WallSolver)
        'Make all passive pressures equal to zero below subgrade so that they can't induce soil tension
        'The y=0 screws everthing up.
        Dim i As Integer
        Dim Temp As Double


        ' -1 selects the active springs and any other value selects the passive springs. The A
        ' value at node bb(_Iz) is restored after clearing, so the subgrade node keeps its
        ' pressure while everything below it, and its own B face, become zero.
        If _iSide = -1 Then 'means that this is the active side

            'save the value at subgrade
            Temp = _g.ActiveSpringsA(_g.RES.bb(_Iz)).R(_Iz)
            'Make all values from up at subgrade to the last node on the wall  0
            For i = _g.RES.bb(_Iz) To _g.NodeCount
                _g.ActiveSpringsA(i).R(_Iz) = 0
                _g.ActiveSpringsB(i).R(_Iz) = 0
            Next
            'put the present pressure back in at subgrade
            _g.ActiveSpringsA(_g.RES.bb(_Iz)).R(_Iz) = Temp
            _g.ActiveSpringsB(_g.NodeCount).R(_Iz) = 0
        Else
            Temp = _g.PassiveSpringsA(_g.RES.bb(_Iz)).R(_Iz)
            For i = _g.RES.bb(_Iz) To _g.NodeCount
                _g.PassiveSpringsA(i).R(_Iz) = 0
                _g.PassiveSpringsB(i).R(_Iz) = 0
            Next
            _g.PassiveSpringsA(_g.RES.bb(_Iz)).R(_Iz) = Temp
            _g.PassiveSpringsB(_g.NodeCount).R(_Iz) = 0
        End If


    End Sub

    Public Sub Drive_Custom(ByRef _iz As Integer, ByRef _iSide As Integer, ByRef _g As WallAnalysis.WallSolver, ByRef _d As StageListHelpers.StageSettings)
        'Custom surcharge is the easiest from which to get the equivlant pressure. Just calculate the
        'curcharge pressure that occurs at each node depth unless it is shielded by the fact that it occurs
        'above subgrade

        'Unlike models for other situations, this Is the actual model For the equivlant pressure
        'for a custom surcharge pressure. There are some formulas that come close, but none come as
        'close as the rigorous analysis of the problem as done here.

        Dim i As Integer, j As Integer
        Dim LoopLimit As Integer
        Dim Slope As Double
        Dim Press As Double
        Dim NdCt As Integer

        NdCt = _g.NodeCount
        Dim ps_left(NdCt), ps_right(NdCt) As Double

        'Calculate the surcharge pressure at every wall node
        LoopLimit = _d.PressureRecord.Points.Count - 1
        ' Y and P are read up to PT.Count - 1. An empty profile leaves every pressure at zero. A
        ' single point loads everything below it uniformly.
        If LoopLimit > 0 Then

            For i = 0 To LoopLimit - 1 'Phase through all Line segments

                If _d.PressureRecord.Y(i + 1) < _d.PressureRecord.Y(i) Then 'if L.S. slopes down

                    Try
                        ' For example, P goes from 10 at Y 5 to 20 at Y 3, giving a slope of -5. A
                        ' node at EL 4 then gets 10 + (-5)(4 - 5) = 15.
                        Slope = (_d.PressureRecord.P(i + 1) - _d.PressureRecord.P(i)) / (_d.PressureRecord.Y(i + 1) - _d.PressureRecord.Y(i))
                    Catch ex As Exception

                    End Try

                    ' Node elevations are taken to fall as j rises, so the loop leaves once a node
                    ' lies below the segment. A node on a shared end is overwritten by the next
                    ' segment.
                    For j = 0 To _g.NodeCount 'Test every node depth against this line segment

                        'See if the depth is at abobe or equal to the upper end of the L.S.
                        'and below the lower end

                        If _g.RES.EL(j) <= _d.PressureRecord.Y(i) And _g.RES.EL(j) >= _d.PressureRecord.Y(i + 1) Then
                            'if we are here, you are between the limits of this L.S.
                            Press = _d.PressureRecord.P(i) + (Slope * (_g.RES.EL(j) - _d.PressureRecord.Y(i)))
                            ps_left(j) = Press
                            ps_right(j) = Press
                        End If

                        'I think idea here is to shorten the loop to save processing time
                        If _g.RES.EL(j) < _d.PressureRecord.Y(i + 1) Then Exit For

                    Next

                ElseIf _d.PressureRecord.Y(i) = _d.PressureRecord.Y(i + 1) Then 'line does not slope down, it is vertcial, load it

                    'Test every node depth against this line segment L.S.
                    For j = 0 To _g.NodeCount - 1

                        ' A vertical step is placed on node j when its elevation lies at or below
                        ' node j and above node j+1. The upper pressure goes to the A face and the
                        ' lower pressure to the B face, so the jump sits at that node.
                        If _d.PressureRecord.Y(i) <= _g.RES.EL(j) And _d.PressureRecord.Y(i) > _g.RES.EL(j + 1) Then
                            'load it
                            ps_left(j) = _d.PressureRecord.P(i)
                            ps_right(j) = _d.PressureRecord.P(i + 1)
                        End If

                    Next


                End If

            Next

            'NOW Assemble the load so that the Press driver can use it
        ElseIf LoopLimit = 0 Then
            Press = _d.PressureRecord.P(0)
            For j = 0 To _g.NodeCount
                'Only load below the surcharge profile
                If _g.RES.EL(j) < _d.PressureRecord.Y(0) Then
                    ps_left(j) = Press
                    ps_right(j) = Press
                End If
                ' A node exactly at the single point gets zero above and the full pressure below,
                ' which forms a step.
                If (_g.RES.EL(j) = _d.PressureRecord.Y(0)) Then

                    ps_left(j) = 0
                    ps_right(j) = Press

                End If
            Next
        End If

        ' No pressure acts below the last node.
        ps_right(_g.NodeCount) = 0
        ' Side values other than -1 and 1 write nothing.
        If _iSide = -1 Then
            'This is the active side
            For j = 0 To _g.NodeCount
                _g.ActiveSpringsA(j).R(_iz) = ps_left(j)
                _g.ActiveSpringsB(j).R(_iz) = ps_right(j)
            Next
        ElseIf _iSide = 1 Then
            'This is the passive side
            For j = 0 To _g.NodeCount
                _g.PassiveSpringsA(j).R(_iz) = ps_left(j)
                _g.PassiveSpringsB(j).R(_iz) = ps_right(j)
            Next
        End If

    End Sub

    Public Sub Drive_FluidPressures(ByRef _iz As Integer, ByRef _g As WallAnalysis.WallSolver, ByRef _ipass As Integer, ByRef _d As StageListHelpers.StageSettings)
        Dim ElevationLF As Double = 0.0

        Dim ElevationRF As Double = 0.0
        Dim deltaH As Double
        Dim dHGradLF As Double 'delta H grad left or right of surface
        Dim dHGradRF As Double
        Dim i As Integer

        _d.GetLeftRightWaterElev(ElevationLF, ElevationRF, _g.RES.x)
        Dim coWL_L As Double 'Cutoff water level left
        Dim EL_Nd As Integer
        Dim ThickHydrostaticCol As Double

        ' Any other model value leaves the springs unchanged.
        Select Case _d.WaterPressureModel

            Case 0

                ' An _ipass of zero or less loads the left (active) springs; a positive value
                ' loads the right (passive) springs.
                If _ipass <= 0 Then

                    'Do the left side
                    coWL_L = _d.GetSurfaceELleft
                    i = WallDesign.Find_iAtEL(_g.RES.EL, coWL_L)
                    EL_Nd = _g.GetNd
                    ' Only applies when the surface is above node EL_Nd. Nodes above the surface
                    ' node keep their previous values.
                    If coWL_L > _g.RES.EL(EL_Nd) Then

                        ' Keeps the start index from being negative.
                        i = Math.Max(i, 0)
                        i = Math.Max(i, 0)

                        _g.ActiveSpringsA(i).R(_iz) = 0
                        _g.ActiveSpringsB(i).R(_iz) = 0
                        ThickHydrostaticCol = Math.Max(coWL_L - ElevationLF, 0)
                        For i = i + 1 To EL_Nd

                            If _g.RES.EL(i) < ElevationLF Then
                                ' Below the water level, the free water column above the surface
                                ' adds to the saturated soil column. For example, with surface 10,
                                ' water 12, node 8, water 9.81 and saturated 20, the pressure is
                                ' 2*9.81 + 2*20 = 59.62.
                                _g.ActiveSpringsA(i).R(_iz) = ThickHydrostaticCol * _d.WaterUnitWeight + (Math.Min(ElevationLF, coWL_L) - _g.RES.EL(i)) * _d.SatUnitWeight
                            Else
                                _g.ActiveSpringsA(i).R(_iz) = _d.WaterUnitWeight * (coWL_L - _g.RES.EL(i))
                            End If
                            _g.ActiveSpringsB(i).R(_iz) = _g.ActiveSpringsA(i).R(_iz)

                        Next
                        ' Case 0 clears the B face at EL_Nd; case 1 leaves it equal to A.
                        _g.ActiveSpringsB(EL_Nd).R(_iz) = 0

                    End If

                Else

                    'Do the right side
                    coWL_L = _d.GetSurfaceELright 'same function only tests for right side water level
                    i = WallDesign.Find_iAtEL(_g.RES.EL, coWL_L)
                    EL_Nd = _g.GetNd
                    If coWL_L > _g.RES.EL(EL_Nd) Then

                        i = Math.Max(i, 0)

                        _g.PassiveSpringsA(i).R(_iz) = 0
                        _g.PassiveSpringsB(i).R(_iz) = 0
                        ThickHydrostaticCol = Math.Max(coWL_L - ElevationRF, 0)
                        For i = i + 1 To EL_Nd

                            If _g.RES.EL(i) < ElevationRF Then
                                _g.PassiveSpringsA(i).R(_iz) = ThickHydrostaticCol * _d.WaterUnitWeight + (Math.Min(ElevationRF, coWL_L) - _g.RES.EL(i)) * _d.SatUnitWeight
                            Else
                                _g.PassiveSpringsA(i).R(_iz) = _d.WaterUnitWeight * (coWL_L - _g.RES.EL(i))
                            End If
                            _g.PassiveSpringsB(i).R(_iz) = _g.PassiveSpringsA(i).R(_iz)

                        Next
                        _g.PassiveSpringsB(EL_Nd).R(_iz) = 0

                    End If

                End If
                    'Those are the hydrostatic cases 

            Case 1

                'Those are the buoyancy cases to modify the lateral earth pressures only
                If _ipass <= 0 Then

                    'Do the left side
                    'Get the Fwk pressure on the left then buoyancy modify that left side effective pressure

                    coWL_L = _d.GetSurfaceELleft 'left wl
                    i = WallDesign.Find_iAtEL(_g.RES.EL, coWL_L)
                    EL_Nd = _g.GetNd
                    If (coWL_L > _g.RES.EL(EL_Nd)) Then

                        i = Math.Max(i, 0)
                        i = Math.Max(i, 0)

                        _g.ActiveSpringsA(i).R(_iz) = 0
                        _g.ActiveSpringsB(i).R(_iz) = 0
                        ' This loop must run downward, because node i reads the A value just
                        ' written at node i - 1. The unit weight switches to saturated once the
                        ' node above lies below the water level.
                        For i = i + 1 To EL_Nd

                            deltaH = _g.RES.EL(i - 1) - _g.RES.EL(i)
                            dHGradLF = _d.WaterUnitWeight
                            If _g.RES.EL(i - 1) < ElevationLF Then dHGradLF = _d.SatUnitWeight

                            ' Each node builds on the node above: its pressure plus the unit
                            ' weight times the drop, less WaterPressureO at this node. A negative
                            ' result is held at zero so the buoyancy reduction never produces
                            ' tension.
                            _g.ActiveSpringsA(i).R(_iz) = Math.Max(_g.ActiveSpringsA(i - 1).R(_iz) + dHGradLF * deltaH - _g.WaterPressureO(i, _iz), 0)
                            _g.ActiveSpringsB(i).R(_iz) = _g.ActiveSpringsA(i).R(_iz)

                        Next

                    End If

                Else

                    'Right side
                    coWL_L = _d.GetSurfaceELright
                    i = WallDesign.Find_iAtEL(_g.RES.EL, coWL_L)
                    EL_Nd = _g.GetNd
                    If coWL_L > _g.RES.EL(EL_Nd) Then

                        i = Math.Max(i, 0)
                        _g.PassiveSpringsA(i).R(_iz) = 0
                        _g.PassiveSpringsB(i).R(_iz) = 0
                        For i = i + 1 To EL_Nd

                            deltaH = _g.RES.EL(i - 1) - _g.RES.EL(i)
                            dHGradRF = _d.WaterUnitWeight
                            If _g.RES.EL(i - 1) < ElevationRF Then dHGradRF = _d.SatUnitWeight

                            _g.PassiveSpringsA(i).R(_iz) = Math.Max(_g.PassiveSpringsA(i - 1).R(_iz) + dHGradRF * deltaH - _g.WaterPressureP(i, _iz), 0)
                            _g.PassiveSpringsB(i).R(_iz) = _g.PassiveSpringsA(i).R(_iz)

                        Next

                    End If

                End If

        End Select

    End Sub

End Module
