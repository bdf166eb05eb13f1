Partial Module FlowBoundaryHelpers
    ''' <summary>
    ''' Starts from the profile built by Water_Hydrostatic and, when the two levels differ, replaces
    ''' the pressures below each side's start node with a straight line down to a shared bottom
    ''' pressure. The bottom pressure is GetDouble(17) times the sum of both sides' hydrostatic
    ''' pressures at the wall-bottom node. Each start node is the one Find_iAtEL gives for the lower
    ''' of that side's ground and water (kept at or above the bottom), and is then pushed to at
    ''' least the Find_iExc node.
    ''' </summary>
    Public Sub Water_Balanced1D(ByVal stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef settings As StageListHelpers.StageSettings, ByRef options As AnalysisOptions, ByRef section As SummaryTableBuilder.DesignSection, ByRef log As FileUtilities.LogFile)
        Dim elevLeft As Double = options.Z
        Dim elevRight As Double = options.PrimaryValue
        Water_Hydrostatic(stage, solver, settings, options, section, log)
        ' The guard turns each level into a flag (1 when above WallBottomActive, else 0) and
        ' compares it with GetInt(1). The balancing runs unless both comparisons hold.
        If Not (If(Not elevLeft <= settings.WallBottomActive, 1, 0) = BinaryResources.GetInt(1) And If(Not elevRight <= settings.WallBottomActive, 1, 0) = BinaryResources.GetInt(1)) Then
            ' Equal levels leave the hydrostatic profile untouched.
            If elevLeft <> elevRight Then
                Dim iBottom As Integer = WallDesign.Find_iAtEL(solver, settings.WallBottomActive)
                Dim iExc As Integer
                Dim iLeft As Integer = WallDesign.Find_iAtEL(solver, System.Math.Min(settings.LeftSurface(settings.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, System.Math.Max(elevLeft, settings.WallBottomActive)))
                Dim iRight As Integer = WallDesign.Find_iAtEL(solver, System.Math.Min(settings.RightSurface(BinaryResources.GetInt(1)).Y, System.Math.Max(elevRight, settings.WallBottomActive)))
                Dim pLeft As Double = solver.WaterPressureO(iLeft, stage)
                Dim pRight As Double = solver.WaterPressureP(iRight, stage)
                Dim pBottom As Double = BinaryResources.GetDouble(17) * (solver.WaterPressureO(iBottom, stage) + solver.WaterPressureP(iBottom, stage))
                iExc = WallDesign.Find_iExc(solver, settings)
                iLeft = System.Math.Max(iLeft, iExc)
                iRight = System.Math.Max(iRight, iExc)

                ' The higher side's start index is raised to the larger of the two indices, so its
                ' linear segment begins no earlier in node order than the lower side's.
                If elevLeft > elevRight Then
                    iLeft = System.Math.Max(iLeft, iRight)
                ElseIf elevLeft < elevRight Then
                    iRight = System.Math.Max(iLeft, iRight)
                End If

                Dim gradient As Double

                ' gradient is the pressure change per unit elevation from the start node down to
                ' WallBottomActive. Each node below takes the start pressure plus gradient times
                ' its depth below the start node. Example: start pressure 20 at elevation 10,
                ' bottom at 0 and pBottom 50 give gradient 3, so a node at elevation 4 gets 38.
                ' The start node keeps its hydrostatic value.
                If iLeft < iBottom Then
                    gradient = (pBottom - solver.WaterPressureO(iLeft, stage)) / (solver.RES.EL(iLeft) - settings.WallBottomActive)
                    For i As Integer = iLeft + BinaryResources.GetInt(0) To iBottom Step BinaryResources.GetInt(0)
                        solver.WaterPressureO(i, stage) = solver.WaterPressureO(iLeft, stage) + gradient * (solver.RES.EL(iLeft) - solver.RES.EL(i))
                    Next
                End If

                ' The right side is reshaped the same way, toward the same pBottom.
                If iRight < iBottom Then
                    gradient = (pBottom - solver.WaterPressureP(iRight, stage)) / (solver.RES.EL(iRight) - settings.WallBottomActive)
                    For i As Integer = iRight + BinaryResources.GetInt(0) To iBottom Step BinaryResources.GetInt(0)
                        solver.WaterPressureP(i, stage) = solver.WaterPressureP(iRight, stage) + gradient * (solver.RES.EL(iRight) - solver.RES.EL(i))
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Balances the two sides like Water_Balanced1D, but lets the wall thickness lengthen the
    ''' seepage path. The thickness is the horizontal distance from the last left-surface point to
    ''' the first right-surface point. The higher side's pressures from its top node to its start
    ''' node are first scaled down. Both sides are then joined linearly to the shared bottom
    ''' pressure over a path that includes GetDouble(17) times the thickness.
    ''' </summary>
    Public Sub Water_Balanced1D_WithWallThickness(ByVal stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef settings As StageListHelpers.StageSettings, ByRef options As AnalysisOptions, ByRef section As SummaryTableBuilder.DesignSection, ByRef log As FileUtilities.LogFile)
        Dim elevLeft As Double
        Dim elevRight As Double
        Dim iBottom As Integer

        Dim iExc As Integer

        Dim iLeft As Integer
        Dim iRight As Integer

        Dim thickness As Double = settings.RightSurface(BinaryResources.GetInt(1)).X - settings.LeftSurface(settings.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X

        elevLeft = options.Z
        elevRight = options.PrimaryValue
        ' Hydrostatic pressures are computed first; everything below only rescales or overwrites
        ' them.
        Water_Hydrostatic(stage, solver, settings, options, section, log)

        If Not (If(Not elevLeft <= settings.WallBottomActive, 1, 0) = BinaryResources.GetInt(1) And If(Not elevRight <= settings.WallBottomActive, 1, 0) = BinaryResources.GetInt(1)) Then
            If elevLeft <> elevRight Then
                iBottom = WallDesign.Find_iAtEL(solver, settings.WallBottomActive)
                iLeft = WallDesign.Find_iAtEL(solver, System.Math.Min(settings.LeftSurface(settings.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, System.Math.Max(elevLeft, settings.WallBottomActive)))
                iRight = WallDesign.Find_iAtEL(solver, System.Math.Min(settings.RightSurface(BinaryResources.GetInt(1)).Y, System.Math.Max(elevRight, settings.WallBottomActive)))
                Dim pLeft As Double = solver.WaterPressureO(iLeft, stage)
                Dim pRight As Double = solver.WaterPressureP(iRight, stage)
                Dim pBottom As Double = BinaryResources.GetDouble(17) * (solver.WaterPressureO(iBottom, stage) + solver.WaterPressureP(iBottom, stage))
                iLeft = System.Math.Max(iLeft, iExc)
                iRight = System.Math.Max(iRight, iExc)
                Dim factor As Double
                Dim head As Double
                Dim pathLength As Double
                Dim i As Integer

                ' factor = (GetDouble(11)·head + thickness) / (pathLength + GetDouble(11)·head +
                ' thickness). Here head is the lower side's level above the bottom and pathLength
                ' is the elevation drop from the higher side's top node to the lower side's start
                ' node. Example: with GetDouble(11)·head = 4, thickness 1 and pathLength 5, factor
                ' = 5/10 = 0.5. A pathLength of zero leaves the pressures unchanged.
                If elevLeft > elevRight Then
                    iLeft = System.Math.Max(iLeft, iRight)
                    Dim iTop As Integer = WallDesign.Find_iAtEL(solver, System.Math.Min(settings.LeftSurface(settings.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, System.Math.Max(elevLeft, settings.WallBottomActive)))
                    pathLength = solver.RES.EL(iTop) - solver.RES.EL(iRight)
                    head = elevRight - settings.WallBottomActive
                    factor = (BinaryResources.GetDouble(11) * head + thickness) / (pathLength + BinaryResources.GetDouble(11) * head + thickness)

                    ' The scaling is applied in place from iTop to iLeft, so the iLeft pressure
                    ' used in the linear segment below is already reduced.
                    For i = iTop To iLeft Step BinaryResources.GetInt(0)
                        solver.WaterPressureO(i, stage) *= factor
                    Next

                ElseIf elevLeft < elevRight Then
                    ' The mirror case scales the right side when the right level is higher,
                    ' measuring pathLength down to the left start node.
                    iRight = System.Math.Max(iLeft, iRight)
                    Dim iTop As Integer = WallDesign.Find_iAtEL(solver, System.Math.Min(settings.RightSurface(BinaryResources.GetInt(1)).Y, System.Math.Max(elevRight, settings.WallBottomActive)))
                    pathLength = solver.RES.EL(iTop) - solver.RES.EL(iLeft)
                    head = elevLeft - settings.WallBottomActive
                    factor = (BinaryResources.GetDouble(11) * head + thickness) / (pathLength + BinaryResources.GetDouble(11) * head + thickness)

                    For i = iTop To iRight Step BinaryResources.GetInt(0)
                        solver.WaterPressureP(i, stage) *= factor
                    Next
                End If

                ' Adding GetDouble(17) times the thickness to the vertical distance flattens the
                ' gradient compared with Water_Balanced1D. The line therefore reaches pBottom at
                ' the bottom node only when that added term is zero.
                If iLeft < iBottom Then
                    factor = (pBottom - solver.WaterPressureO(iLeft, stage)) / (BinaryResources.GetDouble(17) * thickness + solver.RES.EL(iLeft) - settings.WallBottomActive)
                    For i = iLeft + BinaryResources.GetInt(0) To iBottom Step BinaryResources.GetInt(0)
                        solver.WaterPressureO(i, stage) = solver.WaterPressureO(iLeft, stage) + factor * (solver.RES.EL(iLeft) - solver.RES.EL(i))
                    Next
                End If

                If iRight < iBottom Then
                    factor = (pBottom - solver.WaterPressureP(iRight, stage)) / (BinaryResources.GetDouble(17) * thickness + solver.RES.EL(iRight) - settings.WallBottomActive)
                    For i = iRight + BinaryResources.GetInt(0) To iBottom Step BinaryResources.GetInt(0)
                        solver.WaterPressureP(i, stage) = solver.WaterPressureP(iRight, stage) + factor * (solver.RES.EL(iRight) - solver.RES.EL(i))
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills both node pressure arrays for the stage from user-defined elevation–pressure profiles:
    ''' UPRESSL into WaterPressureO and LowerPressure into WaterPressureP. Falling segments are
    ''' interpolated at the nodes inside them. A level segment sets the node whose interval to the
    ''' next node holds its elevation. Nodes above the first point or below the last take the end
    ''' pressures.
    ''' </summary>
    Public Sub Water_Custom(ByRef stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef settings As StageListHelpers.StageSettings, ByRef log As FileUtilities.LogFile)
        Dim nNodes As Integer = solver.NodeCount()

        Dim node As Integer
        Dim nLast As Integer
        Dim iSeg As Integer
        Dim slope As Double
        Dim pValue As Double
        ' New Double arrays start at zero, and any node that no rule reaches keeps that value.
        Dim pUpper() As Double = New Double(nNodes + BinaryResources.GetInt(0) - 1) {}
        Dim pLower() As Double = New Double(nNodes + BinaryResources.GetInt(0) - 1) {}
        Dim msg As String

        ' nLast is the point count less GetInt(0). The segment path runs when nLast exceeds
        ' GetInt(1) and the constant path runs when it is zero; any other count leaves the array
        ' at zero.
        nLast = settings.UPRESSL.Points.Count - BinaryResources.GetInt(0)

        If nLast > BinaryResources.GetInt(1) Then
            For iSeg = BinaryResources.GetInt(1) To nLast - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' Only segments whose second point is lower are interpolated. The node loop stops
                ' at the first node below the segment's lower end, which relies on nodes being
                ' ordered by falling elevation.
                If settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) < settings.UPRESSL.Y(iSeg) Then
                    Try
                        slope = (settings.UPRESSL.P(iSeg + BinaryResources.GetInt(0)) - settings.UPRESSL.P(iSeg)) / (settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) - settings.UPRESSL.Y(iSeg))
                    Catch ex As Exception
                    End Try

                    For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                        ' Example: for a segment from (Y 10, P 0) to (Y 0, P 100) the slope is
                        ' 100/(0 − 10) = −10, so a node at elevation 4 gets 0 − 10 × (4 − 10) =
                        ' 60.
                        If If(Not solver.RES.EL(node) <= settings.UPRESSL.Y(iSeg), 1, 0) = BinaryResources.GetInt(1) And If(Not solver.RES.EL(node) >= settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)), 1, 0) = BinaryResources.GetInt(1) Then
                            pValue = settings.UPRESSL.P(iSeg) + slope * (solver.RES.EL(node) - settings.UPRESSL.Y(iSeg))
                            pUpper(node) = pValue
                        End If

                        If solver.RES.EL(node) < settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) Then Exit For
                    Next

                ElseIf settings.UPRESSL.Y(iSeg) = settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) Then
                    For node = BinaryResources.GetInt(1) To solver.NodeCount() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If If(Not settings.UPRESSL.Y(iSeg) <= solver.RES.EL(node), 1, 0) = BinaryResources.GetInt(1) And settings.UPRESSL.Y(iSeg) > solver.RES.EL(node + BinaryResources.GetInt(0)) Then
                            pUpper(node) = settings.UPRESSL.P(iSeg)
                        End If
                    Next
                End If
            Next

            ' Nodes above the first point take its pressure and nodes below the last point take
            ' the last pressure, overriding anything the segments set there.
            For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)

                If solver.RES.EL(node) > settings.UPRESSL.Y(BinaryResources.GetInt(1)) Then
                    pUpper(node) = settings.UPRESSL.P(BinaryResources.GetInt(1))
                ElseIf solver.RES.EL(node) < settings.UPRESSL.Y(nLast) Then
                    pUpper(node) = settings.UPRESSL.P(nLast)
                End If
            Next
        ElseIf nLast = 0 Then
            'Virtual profile where P=Pconst
            pValue = settings.UPRESSL.P(BinaryResources.GetInt(1))

            ' With nLast zero, the single pressure applies to every node at or below that point's
            ' elevation; nodes above it stay zero.
            For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)

                If solver.RES.EL(node) < settings.UPRESSL.Y(BinaryResources.GetInt(1)) Then
                    pUpper(node) = pValue
                End If

                If solver.RES.EL(node) = settings.UPRESSL.Y(BinaryResources.GetInt(1)) Then
                    pUpper(node) = pValue
                End If
            Next

        End If

        ' The upper result replaces WaterPressureO for this stage. When a log is given, one log
        ' line is written per node.
        For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
            solver.WaterPressureO(node, stage) = pUpper(node)

            If log IsNot Nothing Then
                msg = TextDecoder.Decode("", 59730)
                log.WriteMSG(msg)
            End If
        Next

        ' LowerPressure goes through the same rules into pLower and is then copied into
        ' WaterPressureP.
        nLast = settings.LowerPressure.Points.Count - BinaryResources.GetInt(0)

        If nLast > BinaryResources.GetInt(1) Then
            For iSeg = BinaryResources.GetInt(1) To nLast - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) < settings.LowerPressure.Y(iSeg) Then
                    Try
                        slope = (settings.LowerPressure.P(iSeg + BinaryResources.GetInt(0)) - settings.LowerPressure.P(iSeg)) / (settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) - settings.LowerPressure.Y(iSeg))
                    Catch ex As Exception
                    End Try

                    For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
                        If If(Not solver.RES.EL(node) <= settings.LowerPressure.Y(iSeg), 1, 0) = BinaryResources.GetInt(1) And If(Not solver.RES.EL(node) >= settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)), 1, 0) = BinaryResources.GetInt(1) Then
                            pValue = settings.LowerPressure.P(iSeg) + slope * (solver.RES.EL(node) - settings.LowerPressure.Y(iSeg))
                            pLower(node) = pValue
                        End If

                        If solver.RES.EL(node) < settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) Then Exit For
                    Next

                ElseIf settings.LowerPressure.Y(iSeg) = settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) Then
                    For node = BinaryResources.GetInt(1) To solver.NodeCount() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If If(Not settings.LowerPressure.Y(iSeg) <= solver.RES.EL(node), 1, 0) = BinaryResources.GetInt(1) And settings.LowerPressure.Y(iSeg) > solver.RES.EL(node + BinaryResources.GetInt(0)) Then
                            pLower(node) = settings.LowerPressure.P(iSeg)
                        End If
                    Next
                End If
            Next

            For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)

                If solver.RES.EL(node) > settings.LowerPressure.Y(BinaryResources.GetInt(1)) Then
                    pLower(node) = settings.LowerPressure.P(BinaryResources.GetInt(1))
                ElseIf solver.RES.EL(node) < settings.LowerPressure.Y(nLast) Then
                    pLower(node) = settings.LowerPressure.P(nLast)
                End If
            Next
        ElseIf nLast = 0 Then
            pValue = settings.LowerPressure.P(BinaryResources.GetInt(1))

            For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)

                If solver.RES.EL(node) < settings.LowerPressure.Y(BinaryResources.GetInt(1)) Then
                    pLower(node) = pValue
                End If

                If solver.RES.EL(node) = settings.LowerPressure.Y(BinaryResources.GetInt(1)) Then
                    pLower(node) = pValue
                End If
            Next
        End If

        For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)
            solver.WaterPressureP(node, stage) = pLower(node)

            If log IsNot Nothing Then
                msg = TextDecoder.Decode("", 61974)
                log.WriteMSG(msg)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the pore pressure u at (x, z) from the same custom profiles as Water_Custom: UPRESSL
    ''' at or left of the wall X, LowerPressure otherwise. Each falling segment containing z is
    ''' interpolated, and a later matching segment overwrites an earlier one. u is zero when no
    ''' branch assigns it.
    ''' </summary>
    Public Function Water_Custom_UatXZ(ByRef stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef settings As StageListHelpers.StageSettings, ByRef x As Double, ByRef z As Double) As Double
        Dim nNodes As Integer = solver.NodeCount()

        Dim node As Integer
        Dim nLast As Integer
        Dim iSeg As Integer
        Dim slope As Double
        Dim pValue As Double
        Dim u As Double

        ' A point exactly at the wall X counts as being on the UPRESSL side.
        If x <= solver.RES.x Then
            nLast = settings.UPRESSL.Points.Count - BinaryResources.GetInt(0)

            If solver.RES.EL(node) > settings.UPRESSL.Y(BinaryResources.GetInt(1)) Then
                u = settings.UPRESSL.P(BinaryResources.GetInt(1))
            ElseIf solver.RES.EL(node) < settings.UPRESSL.Y(nLast) Then
                u = settings.UPRESSL.P(nLast)
            ElseIf nLast > BinaryResources.GetInt(1) Then
                For iSeg = BinaryResources.GetInt(1) To nLast - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    If settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) < settings.UPRESSL.Y(iSeg) Then
                        Try
                            slope = (settings.UPRESSL.P(iSeg + BinaryResources.GetInt(0)) - settings.UPRESSL.P(iSeg)) / (settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) - settings.UPRESSL.Y(iSeg))
                        Catch ex As Exception
                        End Try

                        If If(Not z <= settings.UPRESSL.Y(iSeg), 1, 0) = BinaryResources.GetInt(1) And If(Not z >= settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)), 1, 0) = BinaryResources.GetInt(1) Then
                            pValue = settings.UPRESSL.P(iSeg) + slope * (z - settings.UPRESSL.Y(iSeg))
                            u = pValue
                        End If

                    ElseIf settings.UPRESSL.Y(iSeg) = settings.UPRESSL.Y(iSeg + BinaryResources.GetInt(0)) Then

                        If If(Not settings.UPRESSL.Y(iSeg) <= z, 1, 0) = BinaryResources.GetInt(1) And settings.UPRESSL.Y(iSeg) > z Then
                            u = settings.UPRESSL.P(iSeg)
                        End If
                    End If
                Next
            ElseIf nLast = 0 Then
                'Virtual profile where P=Pconst
                pValue = settings.UPRESSL.P(BinaryResources.GetInt(1))

                ' With nLast zero, u takes the constant pressure when any node lies at or below
                ' that point's elevation, regardless of z.
                For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)

                    If solver.RES.EL(node) < settings.UPRESSL.Y(BinaryResources.GetInt(1)) Then
                        u = pValue
                    End If

                    If solver.RES.EL(node) = settings.UPRESSL.Y(BinaryResources.GetInt(1)) Then
                        u = pValue
                    End If
                Next
            End If
        Else
            ' The LowerPressure path follows the same rules as the UPRESSL path.
            nLast = settings.LowerPressure.Points.Count - BinaryResources.GetInt(0)

            If solver.RES.EL(node) > settings.LowerPressure.Y(BinaryResources.GetInt(1)) Then
                u = settings.LowerPressure.P(BinaryResources.GetInt(1))
            ElseIf solver.RES.EL(node) < settings.LowerPressure.Y(nLast) Then
                u = settings.LowerPressure.P(nLast)
            ElseIf nLast > BinaryResources.GetInt(1) Then
                For iSeg = BinaryResources.GetInt(1) To nLast - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    If settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) < settings.LowerPressure.Y(iSeg) Then
                        Try
                            slope = (settings.LowerPressure.P(iSeg + BinaryResources.GetInt(0)) - settings.LowerPressure.P(iSeg)) / (settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) - settings.LowerPressure.Y(iSeg))
                        Catch ex As Exception
                        End Try

                        If If(Not z <= settings.LowerPressure.Y(iSeg), 1, 0) = BinaryResources.GetInt(1) And If(Not z >= settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)), 1, 0) = BinaryResources.GetInt(1) Then
                            pValue = settings.LowerPressure.P(iSeg) + slope * (z - settings.LowerPressure.Y(iSeg))
                            u = pValue
                        End If

                    ElseIf settings.LowerPressure.Y(iSeg) = settings.LowerPressure.Y(iSeg + BinaryResources.GetInt(0)) Then

                        If If(Not settings.LowerPressure.Y(iSeg) <= z, 1, 0) = BinaryResources.GetInt(1) And settings.LowerPressure.Y(iSeg) > z Then
                            u = settings.LowerPressure.P(iSeg)
                        End If
                    End If
                Next
            ElseIf nLast = 0 Then
                pValue = settings.LowerPressure.P(BinaryResources.GetInt(1))

                For node = BinaryResources.GetInt(1) To solver.NodeCount() Step BinaryResources.GetInt(0)

                    If solver.RES.EL(node) < settings.LowerPressure.Y(BinaryResources.GetInt(1)) Then
                        u = pValue
                    End If

                    If solver.RES.EL(node) = settings.LowerPressure.Y(BinaryResources.GetInt(1)) Then
                        u = pValue
                    End If
                Next
            End If
        End If

        Return u
    End Function

    ''' <summary>
    ''' Converts the FlowSettings height in place by multiplying it by units.Gravity, optionally
    ''' rounding to units.k decimal places. Because the stored value is multiplied, calling this
    ''' twice on the same settings scales the height twice.
    ''' </summary>
    Public Sub ModifyUnits_GroundWater(ByRef piezo As FlowSettings, units As UnitConversions.UnitConversion, roundValues As Boolean, ByRef section As SummaryTableBuilder.DesignSection)
        Dim lastStage As Integer = section.Stages().Count - BinaryResources.GetInt(0)

        piezo.Height *= units.Gravity

        If roundValues = True Then
            piezo.Height = System.Math.Round(piezo.Height, units.k)
        End If
    End Sub

    ''' <summary>
    ''' Overrides the stage's water levels with the flood still-water elevation from
    ''' DebrisLoadModule.Context.SWELmri. Nothing changes unless CalculationMode equals GetInt(0),
    ''' WaterElevationMode is nonzero and SWEL100 is above Zdatum.
    ''' </summary>
    Public Sub AdjustWaterElevationsForFlooding(ByRef settings As StageListHelpers.StageSettings, ByRef options As AnalysisOptions)
        If settings.FloodSettings.CalculationMode = BinaryResources.GetInt(0) Then
            If settings.FloodSettings.WaterElevationMode = 0 Then Return
            If settings.FloodSettings.SWEL100 <= settings.FloodSettings.Zdatum Then Return

            Dim swel As Double = DebrisLoadModule.Context.SWELmri(settings.FloodSettings)

            ' The mode, offset by GetInt(0), picks the target. 0 sets both Z (used as the left
            ' level) and PrimaryValue (the right level), 1 sets only Z, and 2 sets only
            ' PrimaryValue; any other value changes nothing.
            Select Case settings.FloodSettings.WaterElevationMode - BinaryResources.GetInt(0)
                Case 0
                    options.Z = swel
                    options.PrimaryValue = swel
                Case 1
                    options.Z = swel
                Case 2
                    options.PrimaryValue = swel
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Gives the water elevation at x for one wall from three sources, each later one overriding
    ''' the earlier: Z at or left of xWall and PrimaryValue to the right; the custom water line when
    ''' UseWaterLine is set; and the seepage secondary surface when UseSeepage is set and its point
    ''' upper bound exceeds GetInt(1). A failure in either override is swallowed, and the previous
    ''' elevation is returned.
    ''' </summary>
    Public Function Water_EL(ByVal stage As Integer, ByRef options As AnalysisOptions, ByVal x As Double, ByVal xWall As Double, ByRef settings As StageListHelpers.StageSettings) As Double
        Dim elev As Double

        If x <= xWall Then
            elev = options.Z
        Else
            elev = options.PrimaryValue
        End If

        Try
            If options.UseWaterLine = True Then
                elev = options.CustomSurface.Y_Surface(x)
            End If
        Catch ex As Exception
        End Try

        Try
            If settings IsNot Nothing Then
                If settings.WaterData.UseSeepage = True Then
                    If settings.WaterData.SecondarySurface IsNot Nothing Then
                        If settings.WaterData.SecondarySurface.Points IsNot Nothing Then
                            If settings.WaterData.SecondarySurface.Points.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                                elev = settings.WaterData.SecondarySurface.Y_Surface(x)
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        Return elev
    End Function

    ''' <summary>
    ''' Multi-wall version that walks the section's walls in order, so it depends on ascending wall
    ''' X. A point at or left of the first wall gets that wall's Z, a point between wall w and the
    ''' next gets wall w's PrimaryValue, and a point right of the last wall gets its PrimaryValue.
    ''' In water-line mode it instead samples the first wall's custom surface for this stage.
    ''' </summary>
    Public Function Water_EL(ByRef stage As Integer, ByRef x As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef iWall As Integer, ByRef settings As StageListHelpers.StageSettings) As Double
        Dim elev As Double

        ' iWall is an output that reports the wall used. It is reset here so that the water-line
        ' path reports GetInt(1).
        iWall = BinaryResources.GetInt(1)

        Dim mode As Integer = section.Walls(BinaryResources.GetInt(1)).Stages(stage).WaterData.Mode

        BinaryResources.GetInt(18)

        If section.Walls(BinaryResources.GetInt(1)).Stages(stage).WaterData.UseWaterLine = False Then
            Dim nWalls As Integer = section.GetNumberOfWalls()

            ' These branches return immediately, so the seepage override below only affects the
            ' water-line path or a loop that ends without returning.
            For w As Integer = BinaryResources.GetInt(1) To nWalls Step BinaryResources.GetInt(0)
                If x <= section.Walls(w).MyWall.X Then
                    elev = section.Walls(BinaryResources.GetInt(1)).Stages(stage).WaterData.Z
                    iWall = w
                    Return elev
                ElseIf w < nWalls Then
                    If x <= section.Walls(w + BinaryResources.GetInt(0)).MyWall.X Then
                        elev = section.Walls(w).Stages(stage).WaterData.PrimaryValue
                        iWall = w
                        Return elev
                    End If
                ElseIf x > section.Walls(w).MyWall.X Then
                    elev = section.Walls(w).Stages(stage).WaterData.PrimaryValue
                    iWall = w
                    Return elev
                End If
            Next

        Else
            Try
                ' If the custom surface fails, elev keeps its default of zero.
                elev = section.Walls(BinaryResources.GetInt(1)).Stages(stage).WaterData.CustomSurface.Y_Surface(x)
            Catch ex As Exception
            End Try
        End If

        ' The seepage surface overrides the result as in the other overload, but an exception here
        ' is not caught.
        If settings IsNot Nothing Then
            If settings.WaterData.UseSeepage = True Then
                If settings.WaterData.SecondarySurface IsNot Nothing Then
                    If settings.WaterData.SecondarySurface.Points IsNot Nothing Then
                        If settings.WaterData.SecondarySurface.Points.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                            elev = settings.WaterData.SecondarySurface.Y_Surface(x)
                        End If
                    End If
                End If
            End If
        End If

        Return elev
    End Function

    ''' <summary>
    ''' Writes the net water load per node for the stage into AtRestS as −(left pressure − right
    ''' pressure). When side is at or below GetInt(1), factorA goes on the left and factorB on the
    ''' right; otherwise they swap. With bySign set, the net is formed first and the factor is
    ''' chosen by its sign, and a zero net stays zero.
    ''' </summary>
    Public Sub Place_NetWaterPressuresToWall(ByVal stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByVal side As Integer, ByVal factorA As Double, ByVal factorB As Double,
                                             ByVal bySign As Boolean)

        Dim node As Integer
        Dim factor1 As Double
        Dim factor2 As Double

        If side <= BinaryResources.GetInt(1) Then
            factor1 = factorA
            factor2 = factorB
        Else
            factor1 = factorB
            factor2 = factorA
        End If

        Dim pNet As Double

        For node = BinaryResources.GetInt(1) To solver.WaterPressureO.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ' Example: left 30, right 10, factorA 1.2, factorB 1.0 on the first side. Without
            ' bySign the net is 36 − 10 = 26; with bySign the positive net 20 becomes 24. AtRestS
            ' receives −26 or −24.
            If bySign = False Then
                pNet = factor1 * solver.WaterPressureO(node, stage) - factor2 * solver.WaterPressureP(node, stage)
            Else
                pNet = solver.WaterPressureO(node, stage) - solver.WaterPressureP(node, stage)

                If side <= BinaryResources.GetInt(1) Then

                    If pNet > BinaryResources.GetDouble(8) Then
                        pNet *= factorA
                    ElseIf pNet < BinaryResources.GetDouble(8) Then
                        pNet *= factorB
                    End If

                ElseIf pNet < BinaryResources.GetDouble(8) Then

                    pNet *= factorA
                ElseIf pNet > BinaryResources.GetDouble(8) Then
                    pNet *= factorB
                End If
            End If

            solver.AtRestS(node, stage) = -pNet
        Next
    End Sub

    ''' <summary>
    ''' Runs only when WaterData.Mode equals GetInt(3). The hydraulic factor from FSHYD_SimpleFlow
    ''' goes into cl, and cn is set from one of two constants depending on whether that factor
    ''' equals GetDouble(3). The uplift factor from FSUPL_SimpleFlow goes into cm only when the
    ''' factor differs from GetDouble(3); otherwise, or if the uplift call fails, cm is
    ''' GetDouble(3). Any other exception is swallowed, and earlier settings stay in place.
    ''' </summary>
    Public Sub Calculate_FShyd_SimpleFlow(ByRef stage As Integer, ByRef settings As StageListHelpers.StageSettings, ByRef solver As WallAnalysis.WallSolver, ByRef options As AnalysisOptions, ByRef soilCase As SoilCodeDefaults.SoilCodeCase, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef detailed As Boolean,
                                           ByRef fractions As FormulaFormatting.FractionBuilder, ByRef piezo As FlowSettings)
        Dim fs As Double

        Try
            If settings.WaterData.Mode = BinaryResources.GetInt(3) Then
                fs = FSHYD_SimpleFlow(stage, solver, settings, options, project, soilCase, detailed, fractions, piezo)

                If fs <> BinaryResources.GetDouble(3) Then
                    settings.cn = BinaryResources.GetInt(0) <> 0
                    settings.cl = fs
                Else
                    settings.cn = BinaryResources.GetInt(1) <> 0
                    settings.cl = fs
                End If

                If fs <> BinaryResources.GetDouble(3) Then

                    Try
                        Dim fsUplift As Double = FSUPL_SimpleFlow(stage, solver, settings, options, project, soilCase.F_gSTAB, soilCase.F_gDSTAB, detailed, fractions, piezo)
                        settings.cm = fsUplift

                    Catch ex As Exception
                        settings.cm = BinaryResources.GetDouble(3)
                    End Try
                Else
                    settings.cm = BinaryResources.GetDouble(3)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
End Module
