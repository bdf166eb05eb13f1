''' <summary>
''' Provides functions related to working pressure.
''' </summary>
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Applies the working pressure to the computational grid.
    ''' </summary>
    ''' <param name="ist">The stage.</param>
    ''' <param name="side">-1: active springs, 1: passive springs.</param>
    ''' <param name="wg">Computational grid.</param>
    ''' <param name="wl">Working pressure load.</param>
    Public Sub CustomPressure_ApplyToWall(ByRef ist As Integer, ByRef side As Integer, ByRef wg As WallAnalysis.WallSolver, ByRef wl As UnitConversions.PressureProfile)

        Dim nel As Integer = wg.NodeCount
        Dim ie, iEL, iel1 As Integer
        Dim m, Pc As Double
        ' Pn holds the value on the upper side of each node and Pp the value on the lower side;
        ' both span indices 0 to NodeCount.
        Dim Pn(nel), Pp(nel) As Double

        Dim i As Integer = wl.Points.Count - 1

        ' Two or more points form a polyline, and a single point gives a constant pressure from
        ' its elevation down. An empty profile leaves both arrays at zero, and those zeros are
        ' then written to every spring.
        If i > 0 Then

            For iel = 0 To i - 1 'for all pressure load lines
                ' Only descending or horizontal segments are applied; a segment whose second point
                ' is higher than its first is skipped. A later segment overwrites the values at
                ' any node it shares with an earlier one.
                If wl.Y(iel + 1) < wl.Y(iel) Then 'project from top to bottom

                    Try
                        m = (wl.P(iel + 1) - wl.P(iel)) / (wl.Y(iel + 1) - wl.Y(iel))
                    Catch ex As Exception
                    End Try

                    For ie = 0 To wg.NodeCount '(at all nodes), find elevations within the range
                        If wg.RES.EL(ie) <= wl.Y(iel) And wg.RES.EL(ie) >= wl.Y(iel + 1) Then
                            ' Linear interpolation along the segment, where m is the change in
                            ' pressure per change in elevation. Example: a segment from (X 0, Y
                            ' 10) to (X 20, Y 6) gives m = 20 / -4 = -5, so at elevation 8 the
                            ' pressure is 0 - 5 * (8 - 10) = 10.
                            Pc = wl.P(iel) + m * (wg.RES.EL(ie) - wl.Y(iel))
                            Pn(ie) = Pc : Pp(ie) = Pc
                        End If
                        ' Nodes run from top down, so once a node lies below the segment no later
                        ' node can fall within it.
                        If wg.RES.EL(ie) < wl.Y(iel + 1) Then Exit For
                    Next

                ElseIf wl.Y(iel) = wl.Y(iel + 1) Then 'step at this elevation

                    ' Stops one short of NodeCount because the test reads the next node's
                    ' elevation.
                    For ie = 0 To wg.NodeCount - 1
                        ' A horizontal segment is a step at node ie. That node sits at or above
                        ' the step elevation and the next node lies below it. Pn takes the upper
                        ' value and Pp the lower, so the node carries both.
                        If wl.Y(iel) <= wg.RES.EL(ie) And wl.Y(iel) > wg.RES.EL(ie + 1) Then
                            Pn(ie) = wl.P(iel) : Pp(ie) = wl.P(iel + 1)
                        End If
                    Next

                End If
            Next
            ' The upper-side value is cleared only when a node index is returned, so no pressure
            ' acts above the first point.
            iel1 = WallDesign.Find_iAtEL(wg, wl.Y(0))
            If iel1 >= 0 Then
                Pn(iel1) = 0
            End If

        ElseIf i = 0 Then 'rectangle

            Pc = wl.P(0)

            For ie = 0 To wg.NodeCount
                If wg.RES.EL(ie) < wl.Y(0) Then
                    Pn(ie) = Pc : Pp(ie) = Pc
                End If
                ' A node exactly at the top elevation gets pressure only on its lower side.
                If wg.RES.EL(ie) = wl.Y(0) Then Pn(ie) = 0 : Pp(ie) = Pc
            Next
        End If

        ' The last node has nothing below it, so its lower-side value is always zero.
        Pp(wg.NodeCount) = 0

        ' Springs A receive the upper-side values and springs B the lower-side values; a side
        ' other than -1 or 1 writes nothing.
        If side = -1 Then
            For ie = 0 To wg.NodeCount
                wg.ActiveSpringsA(ie).R(ist) = Pn(ie)
                wg.ActiveSpringsB(ie).R(ist) = Pp(ie)
            Next
        ElseIf side = 1 Then
            For ie = 0 To wg.NodeCount
                wg.PassiveSpringsA(ie).R(ist) = Pn(ie)
                wg.PassiveSpringsB(ie).R(ist) = Pp(ie)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies the working pressure to the computational grid, from a lower node index down.
    ''' </summary>
    ''' <param name="ist">The stage.</param>
    ''' <param name="side">-1: active springs, 1: passive springs.</param>
    ''' <param name="wg">Computational grid.</param>
    ''' <param name="wl">Working pressure load.</param>
    ''' <param name="i_EL_Bottom">Lower limit.</param>
    Public Sub CustomPressure_ApplyToWall(ByRef ist As Integer, ByRef side As Integer, ByRef wg As WallAnalysis.WallSolver, ByRef wl As UnitConversions.PressureProfile, ByVal i_EL_Bottom As Integer)

        Dim nel As Integer = wg.NodeCount
        Dim ie, iEL, iel1 As Integer
        Dim m, Pc As Double
        Dim Pn(nel), Pp(nel) As Double

        Dim i As Integer = wl.Points.Count - 1

        If i > 0 Then

            For iel = 0 To i - 1 'for all pressure load lines
                If wl.Y(iel + 1) < wl.Y(iel) Then 'project from top to bottom

                    Try
                        m = (wl.P(iel + 1) - wl.P(iel)) / (wl.Y(iel + 1) - wl.Y(iel))
                    Catch ex As Exception
                    End Try

                    For ie = 0 To wg.NodeCount '(at all nodes), find elevations within the range
                        If wg.RES.EL(ie) <= wl.Y(iel) And wg.RES.EL(ie) >= wl.Y(iel + 1) Then
                            Pc = wl.P(iel) + m * (wg.RES.EL(ie) - wl.Y(iel))
                            Pn(ie) = Pc : Pp(ie) = Pc
                        End If
                        If wg.RES.EL(ie) < wl.Y(iel + 1) Then Exit For
                    Next

                ElseIf wl.Y(iel) = wl.Y(iel + 1) Then 'step at this elevation

                    For ie = 0 To wg.NodeCount - 1
                        If wl.Y(iel) <= wg.RES.EL(ie) And wl.Y(iel) > wg.RES.EL(ie + 1) Then
                            Pn(ie) = wl.P(iel) : Pp(ie) = wl.P(iel + 1)
                        End If
                    Next

                End If
            Next
            iel1 = WallDesign.Find_iAtEL(wg, wl.Y(0))
            If iel1 >= 0 Then
                Pn(iel1) = 0
            End If

        ElseIf i = 0 Then 'rectangle

            Pc = wl.P(0)

            For ie = 0 To wg.NodeCount
                If wg.RES.EL(ie) < wl.Y(0) Then
                    Pn(ie) = Pc : Pp(ie) = Pc
                End If
                If wg.RES.EL(ie) = wl.Y(0) Then Pn(ie) = 0 : Pp(ie) = Pc
            Next
        End If

        Pp(wg.NodeCount) = 0

        If side = -1 Then
            For ie = i_EL_Bottom To wg.NodeCount
                ' At the starting node only the lower-side spring is written; its upper-side
                ' spring keeps whatever value the stage already has.
                If ie > i_EL_Bottom Then wg.ActiveSpringsA(ie).R(ist) = Pn(ie)
                wg.ActiveSpringsB(ie).R(ist) = Pp(ie)
            Next
        ElseIf side = 1 Then
            For ie = i_EL_Bottom To wg.NodeCount
                If ie > i_EL_Bottom Then wg.PassiveSpringsA(ie).R(ist) = Pn(ie)
                wg.PassiveSpringsB(ie).R(ist) = Pp(ie)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Applies the working pressure to the computational grid, between a lower node index and the dig level.
    ''' </summary>
    ''' <param name="ist">The stage.</param>
    ''' <param name="side">-1: active springs, 1: passive springs.</param>
    ''' <param name="wg">Computational grid.</param>
    ''' <param name="wl">Working pressure load.</param>
    ''' <param name="i_EL_Bottom">Lower limit.</param>
    ''' <param name="i_EL_DigLevel">Dig level index.</param>
    Public Sub CustomPressure_ApplyToWall(ByRef ist As Integer, ByRef side As Integer,
                                          ByRef wg As WallAnalysis.WallSolver, ByRef wl As UnitConversions.PressureProfile,
                                          ByVal i_EL_Bottom As Integer, ByRef i_EL_DigLevel As Integer)

        Dim nel As Integer = wg.NodeCount
        Dim ie, iEL, iel1 As Integer
        Dim m, Pc As Double
        Dim Pn(nel), Pp(nel) As Double

        Dim i As Integer = wl.Points.Count - 1

        If i > 0 Then

            For iel = 0 To i - 1 'for all pressure load lines
                If wl.Y(iel + 1) < wl.Y(iel) Then 'project from top to bottom

                    Try
                        m = (wl.P(iel + 1) - wl.P(iel)) / (wl.Y(iel + 1) - wl.Y(iel))
                    Catch ex As Exception
                    End Try

                    For ie = 0 To wg.NodeCount '(at all nodes), find elevations within the range
                        If wg.RES.EL(ie) <= wl.Y(iel) And wg.RES.EL(ie) >= wl.Y(iel + 1) Then
                            Pc = wl.P(iel) + m * (wg.RES.EL(ie) - wl.Y(iel))
                            Pn(ie) = Pc : Pp(ie) = Pc
                        End If
                        If wg.RES.EL(ie) < wl.Y(iel + 1) Then Exit For
                    Next

                ElseIf wl.Y(iel) = wl.Y(iel + 1) Then 'step at this elevation

                    For ie = 0 To wg.NodeCount - 1
                        If wl.Y(iel) <= wg.RES.EL(ie) And wl.Y(iel) > wg.RES.EL(ie + 1) Then
                            Pn(ie) = wl.P(iel) : Pp(ie) = wl.P(iel + 1)
                        End If
                    Next

                End If
            Next
            iel1 = WallDesign.Find_iAtEL(wg, wl.Y(0))
            If iel1 >= 0 Then
                Pn(iel1) = 0
            End If

        ElseIf i = 0 Then 'rectangle

            Pc = wl.P(0)

            For ie = 0 To wg.NodeCount
                If wg.RES.EL(ie) < wl.Y(0) Then
                    Pn(ie) = Pc : Pp(ie) = Pc
                End If
                If wg.RES.EL(ie) = wl.Y(0) Then Pn(ie) = 0 : Pp(ie) = Pc
            Next

        End If

        Pp(wg.NodeCount) = 0

        If side = -1 Then
            ' Lower-side springs are written only up to the node above the dig level, while
            ' upper-side springs run through the dig level itself. The dig-level node therefore
            ' keeps its existing lower-side value.
            For ie = i_EL_Bottom To i_EL_DigLevel - 1
                If ie > i_EL_Bottom Then wg.ActiveSpringsA(ie).R(ist) = Pn(ie)
                wg.ActiveSpringsB(ie).R(ist) = Pp(ie)
            Next
            wg.ActiveSpringsA(i_EL_DigLevel).R(ist) = Pn(i_EL_DigLevel)
        ElseIf side = 1 Then
            For ie = i_EL_Bottom To i_EL_DigLevel - 1
                If ie > i_EL_Bottom Then wg.PassiveSpringsA(ie).R(ist) = Pn(ie)
                wg.PassiveSpringsB(ie).R(ist) = Pp(ie)
            Next
            wg.PassiveSpringsA(i_EL_DigLevel).R(ist) = Pn(i_EL_DigLevel)
        End If

    End Sub

    ''' <summary>
    ''' Calculates the wall friction angle.
    ''' </summary>
    ''' <param name="uo">Uo.</param>
    ''' <param name="s">The wall.</param>
    ''' <param name="Ѳw">Teta w.</param>
    ''' <param name="sinДw">Receives Sin(Teta w - wall friction angle).</param>
    ''' <param name="IsActive">Indicates whether the calculation is for the active side.</param>
    ''' <param name="useActiveWallFriction">Indicates whether to use the active wall friction function.</param>
    Public Function Return_WallFriction(ByRef uo As Double, ByRef s As WallAnalysis.RetainingWall, ByRef Ѳw As Double, Optional ByRef sinДw As Double = 0,
                                        Optional ByRef IsActive As Boolean = True, Optional ByRef useActiveWallFriction As Boolean = False) As Double

        Dim Dw As Double

        ' On the passive side the angle is zero and sinДw is left as passed in.
        If IsActive Then 'apply for active side

            If useActiveWallFriction Then
                Dw = Return_ActiveWallFrictionDeltaRAD(s, uo)
                sinDw_Assign(sinДw, Ѳw, Dw)
            Else 'static friction

                ' Any other friction type leaves Dw at zero, so sinДw becomes Sin(Ѳw).
                Select Case s.DFrictionType
                    Case 0
                        Dw = 0
                    Case 1
                        ' Example: DFRP = 0.5 and uo = 30 give Dw = 0.5 * 30 / 45 = 0.333.
                        Dw = s.DFRP * uo / 45.0
                    Case 2
                        Dw = s.DFR * (Math.PI / 4.0) / 45.0
                End Select

                sinDw_Assign(sinДw, Ѳw, Dw)

            End If
        Else
            Dw = 0
        End If

        Return Dw

    End Function

    Private Sub sinDw_Assign(ByRef sinДw As Double, ByVal Ѳw As Double, ByVal Dw As Double)
        ' Math.Sin takes radians, so Ѳw and Dw must both be in radians.
        sinДw = Math.Sin(Ѳw - Dw)
    End Sub

    ''' <summary>
    ''' Removes the pressures in clay layers below the excavation surface for sheet pile walls.
    ''' </summary>
    ''' <param name="stage">The stage.</param>
    ''' <param name="wg">Computational grid.</param>
    ''' <param name="iiel">The side: -1 or 1.</param>
    ''' <param name="wb">Stage settings.</param>
    ''' <param name="uo">Boring.</param>
    ''' <param name="IsActive">Indicates whether the calculation is for the active side.</param>
    ''' <param name="ol">Soil layers.</param>
    ''' <param name="L">Code settings.</param>
    ''' <param name="is">Design section.</param>
    ''' <param name="WateLis">Indicates whether to generate an equivalent boring at the wall.</param>
    ''' <param name="w">The designed wall.</param>
    ''' <param name="s">The retaining wall.</param>
    ''' <param name="model">The project model.</param>
    Public Sub Resist_ShMIN_Clays(ByVal stage As Integer, ByRef wg As WallAnalysis.WallSolver, ByVal iiel As Integer, ByRef wb As StageListHelpers.StageSettings, ByVal uo As BoringHelpers.Boring,
                                  ByVal IsActive As Boolean, ByRef ol As List(Of EarthPressure.SoilLayer2), ByRef L As SoilCodeDefaults.SoilCodeSet, ByRef [is] As SummaryTableBuilder.DesignSection,
                                  ByRef WateLis As Boolean, ByRef w As WallDesign.Wall, ByRef s As WallAnalysis.RetainingWall, ByRef model As CountryLookup.ProjectModel)

        ' Equivalent boring generation and soil lookups below work on this copy rather than on uo.
        Dim uo_clone As New BoringHelpers.Boring(False, False)
        uo.CopyTo(uo_clone, False, False)

        If WateLis Then
            ' Side 0 or -1 builds the boring at the wall's own x; side 1 builds it at the first
            ' right-surface point.
            If iiel <= 0 Then
                [is].SurfaceLines(0).GenerateEquivalentBoringAtX(stage, wg.RES.x, [is], uo_clone, ol, model)
            Else
                [is].SurfaceLines(0).GenerateEquivalentBoringAtX(stage, wb.RightSurface(0).X, [is], uo_clone, ol, model)
            End If
        End If

        Dim de, j1 As Integer
        Dim ES As EarthPressure.SoilLayer2

        If iiel = -1 Then

            ' With iiel = -1 the reference is the first right-surface point; with iiel = 1 it is
            ' the last left-surface point. Both branches clear passive springs only.
            Dim ker As Double = wb.RightSurface(0).Y
            ' Applies only to wall type 0 with SP_ClaysIgnore set.
            If w.WallType = 0 And w.SP_ClaysIgnore Then
                j1 = wg.ActiveSpringsA.GetUpperBound(0)

                For de = 0 To j1
                    If wg.RES.EL(de) <= ker Then
                        ' The band runs down from the reference surface by SP_ClaysM * Sact and
                        ' includes its upper bound. Example: a surface at 5 with SP_ClaysM = 2 and
                        ' Sact = 1.5 covers elevations above 2 up to 5.
                        If wg.RES.EL(de) > ker - w.SP_ClaysM * wg.Sact Then

                            ES = UnitConversions.SoilAt_XYZ(stage, wg.RES.x, wg.RES.EL(de), wb, uo_clone, s, ol, L, False, [is], False, False, False, model.Slabs, model, 0)
                            ' Both passive springs are zeroed only for soil type 1: every such
                            ' layer when UndrainedAnalysis is 1, or only undrained layers when it
                            ' is 3. Other settings leave the springs unchanged.
                            If ES.SoilType = 1 Then
                                If wb.UndrainedAnalysis = 1 Then
                                    wg.PassiveSpringsA(de).R(stage) = 0 : wg.PassiveSpringsB(de).R(stage) = 0
                                Else
                                    If ES.IsUndrained And wb.UndrainedAnalysis = 3 Then
                                        wg.PassiveSpringsA(de).R(stage) = 0 : wg.PassiveSpringsB(de).R(stage) = 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        ElseIf iiel = 1 Then
            Dim pk As Double = wb.LeftSurface(wb.LeftSurface.GetUpperBound(0)).Y

            If w.WallType = 0 And w.SP_ClaysIgnore Then
                j1 = wg.ActiveSpringsA.GetUpperBound(0)
                For de = 0 To j1
                    If wg.RES.EL(de) <= pk Then
                        If wg.RES.EL(de) > pk - w.SP_ClaysM * wg.Sact Then
                            ES = UnitConversions.SoilAt_XYZ(stage, wg.RES.x, wg.RES.EL(de), wb, uo_clone, s, ol, L, False, [is], False, False, False, model.Slabs, model, 0)
                            If ES.SoilType = 1 Then
                                If wb.UndrainedAnalysis = 1 Then
                                    wg.PassiveSpringsA(de).R(stage) = 0 : wg.PassiveSpringsB(de).R(stage) = 0
                                Else
                                    If ES.IsUndrained And wb.UndrainedAnalysis = 3 Then
                                        wg.PassiveSpringsA(de).R(stage) = 0 : wg.PassiveSpringsB(de).R(stage) = 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Limits the working load to a maximum value.
    ''' </summary>
    ''' <param name="stage">The stage.</param>
    ''' <param name="wg">Computational grid.</param>
    ''' <param name="iiel">The side: -1 or 1.</param>
    ''' <param name="q0">The maximum load.</param>
    Public Sub Resist_LimitMaxPressure(ByVal stage As Integer, ByRef wg As WallAnalysis.WallSolver, ByVal iiel As Integer, q0 As Double)

        Dim j1 As Integer

        ' Any iiel other than -1 or 1 changes nothing.
        If iiel = -1 Then
            j1 = wg.NodeCount
            For de = 0 To j1
                ' Only springs active at this stage are capped. Both q and R are limited, and
                ' values already at or below q0, including negatives, are unchanged.
                If wg.ActiveSpringsA(de).IsActive(stage) Then
                    wg.ActiveSpringsA(de).q(stage) = Math.Min(wg.ActiveSpringsA(de).q(stage), q0)
                    wg.ActiveSpringsA(de).R(stage) = Math.Min(wg.ActiveSpringsA(de).R(stage), q0)
                End If
                If wg.ActiveSpringsB(de).IsActive(stage) Then
                    wg.ActiveSpringsB(de).q(stage) = Math.Min(wg.ActiveSpringsB(de).q(stage), q0)
                    wg.ActiveSpringsB(de).R(stage) = Math.Min(wg.ActiveSpringsB(de).R(stage), q0)
                End If
            Next
        End If
        If iiel = 1 Then
            j1 = wg.PassiveSpringsA.GetUpperBound(0)
            For de = 0 To j1
                If wg.PassiveSpringsA(de).IsActive(stage) Then
                    wg.PassiveSpringsA(de).q(stage) = Math.Min(wg.PassiveSpringsA(de).q(stage), q0)
                    wg.PassiveSpringsA(de).R(stage) = Math.Min(wg.PassiveSpringsA(de).R(stage), q0)
                End If
                If wg.PassiveSpringsB(de).IsActive(stage) Then
                    wg.PassiveSpringsB(de).q(stage) = Math.Min(wg.PassiveSpringsB(de).q(stage), q0)
                    wg.PassiveSpringsB(de).R(stage) = Math.Min(wg.PassiveSpringsB(de).R(stage), q0)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Ignores the resisting pressures of stage stage over the top Depth of the resisting soil on
    ''' side iiel (-1 the active springs, 1 the passive ones, as Resist_LimitMaxPressure takes it):
    ''' every active spring whose point lies less than Depth below the first active spring of that
    ''' side gets no resistance (q and R set to zero). With WriteReport the ignored depth is written
    ''' to Report.
    ''' </summary>
    Public Sub Resist_Kp_IgnorePassiveOverDepth(ByRef wg As WallAnalysis.WallSolver, ByVal stage As Integer, ByVal iiel As Integer, ByRef Settings As StageListHelpers.StageSettings, ByVal Depth As Double, ByVal WriteReport As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2)
        If Depth <= 0 OrElse (iiel <> -1 AndAlso iiel <> 1) Then Exit Sub
        Dim springsA() As SoilMath.SoilData2 = If(iiel = -1, wg.ActiveSpringsA, wg.PassiveSpringsA)
        Dim springsB() As SoilMath.SoilData2 = If(iiel = -1, wg.ActiveSpringsB, wg.PassiveSpringsB)
        Dim nLast As Integer = Math.Min(wg.NodeCount, springsA.GetUpperBound(0))
        Dim topEL As Double = Double.NaN
        For de As Integer = 0 To nLast
            If springsA(de).IsActive(stage) OrElse springsB(de).IsActive(stage) Then
                topEL = wg.RES.EL(de)
                Exit For
            End If
        Next
        If Double.IsNaN(topEL) Then Exit Sub
        Dim cutEL As Double = topEL - Depth
        For de As Integer = 0 To nLast
            If wg.RES.EL(de) <= cutEL Then Exit For
            If springsA(de).IsActive(stage) Then
                springsA(de).q(stage) = 0
                springsA(de).R(stage) = 0
            End If
            If springsB(de).IsActive(stage) AndAlso (de = nLast OrElse wg.RES.EL(de + 1) >= cutEL) Then
                springsB(de).q(stage) = 0
                springsB(de).R(stage) = 0
            End If
        Next
        If WriteReport AndAlso Report IsNot Nothing Then
            Report.Add_SimpleText("Resistance ignored from El. " & Math.Round(topEL, 3) & Info.Panel & " to El. " & Math.Round(cutEL, 3) & Info.Panel)
        End If
    End Sub

End Module
