' Computes the horizontal stress that strip surcharges put at a point, and the shear stress
' parallel to the surface. Each load is split into short straight segments. Each segment's
' linearly varying intensity is reduced to a resultant at its centroid, which SH_LineLoad
' evaluates as a line load. SH_StripLoad and SH_StripLoad_ForceTreatAsSurfaceLoad do the splitting
' and summing, and DH_StripLoad handles one segment. Calculate_SH_StripLoads_AtPoint and
' Calculate_SZ_StripLoads_AtPoint go through the load list, skip loads that are not active at the
' stage, are on the wall or are excluded, and add each factored result.
Imports System.Math

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Returns the horizontal stress from one strip load at p_MyPoint for stage i_EndOrStart. Any
    ''' exception inside the main Try gives 0. Surface loads follow the ground profile from
    ''' SurfaceCalculations.Y_Surface. Other loads with horizontal extent follow their own straight
    ''' line between end points. Loads with no horizontal extent are split along their height.
    ''' IsSurface is passed ByVal, so changing it in the sloped branch does not reach the caller.
    ''' </summary>
    Public Function SH_StripLoad(ByVal int_LoadPoint As SurchargeCalculations.Surcharge,
                                       ByVal i_EndOrStart As Int32,
                                       ByVal p_MyPoint As GraphDrawing2.DataPoint,
                                       ByVal Q As Double,
                                       ByVal IsSurface As Boolean,
                                       ByRef wall As StageListHelpers.StageSettings,
                                       ByRef myitem As WallAnalysis.RetainingWall,
                                       ByRef MySoil As SummaryTableBuilder.DesignSection,
                                       ByRef CheckDisturbance As Boolean,
                                       ByRef Omega As Double,
                                       ByRef Materials As CountryLookup.ProjectModel,
                                       Optional ForcedNoLoads As Integer = Nothing) As Double
        Dim p_PrevPoint, p_CurPoint, p_PrevQ, p_CurQ As GraphDrawing2.DataPoint
        Dim d_CurX As Double
        Dim d_QDistance As Double
        Dim d_LeftHeight, d_RightHeight As Double
        Dim d_Width, d_Height As Double
        Dim d_Qxp, d_Qzp, d_Zp As Double
        Dim d_Ysurf As Double
        Dim d_SurfaceHeight As Double
        ' The default number of integration divisions comes from a resource. Wider loads may raise
        ' it further below.
        Dim MyNumber As Int32 = BinaryResources.GetInt(54)
        Dim dX As Double
        Dim Q_int As Double = 0 'in kN per m'
        ' Width and height can be negative when end 1 lies left of or below end 0. The step sizes
        ' then come out negative, and the integration runs in that direction.
        d_Width = int_LoadPoint.GetX(1) - int_LoadPoint.GetX(0)
        d_Height = int_LoadPoint.GetZ(1, i_EndOrStart) - int_LoadPoint.GetZ(0, i_EndOrStart)
        If Abs(d_Width) > 0 Then
            Dim d_MaxDivLength As Double = 0.5
            ' Unit systems above 1 take their maximum division length from a resource instead of
            ' 0.5.
            If MySoil.ProjectInfo.UnitSystem > 1 Then
                d_MaxDivLength = BinaryResources.GetDouble(1)
            End If
            ' The count grows so no division is longer than d_MaxDivLength. For example, width 3.2
            ' with length 0.5 gives 6.4, which CInt rounds to 6, and this is used only if it beats
            ' the default count.
            MyNumber = CInt(Max(MyNumber, Abs(d_Width) / d_MaxDivLength))
        End If
        Try
            ' This is the height of the last left-surface point above myitem.Top - myitem.L. If
            ' the lookup throws, the value stays 0 and is then replaced by 1.
            d_LeftHeight = wall.LeftSurface(wall.LeftSurface.GetUpperBound(0)).Y - (myitem.Top - myitem.L)
        Catch ex As Exception
        End Try
        Try
            ' This is the same height measure for the first point of the right surface.
            d_RightHeight = wall.RightSurface(0).Y - (myitem.Top - myitem.L)
        Catch ex As Exception
        End Try
        ' Non-positive heights are forced to 1, so d_SurfaceHeight passed to DH_StripLoad is
        ' always positive.
        If d_LeftHeight <= 0 Then
            d_LeftHeight = 1
        End If
        If d_RightHeight <= 0 Then
            d_RightHeight = 1
        End If
        Try
            ' A load whose two ends coincide has no length, so it adds nothing and the result
            ' stays 0.
            If int_LoadPoint.GetX(0) = int_LoadPoint.GetX(1) And int_LoadPoint.GetZ(0, i_EndOrStart) = int_LoadPoint.GetZ(1, i_EndOrStart) Then
                Exit Try
            End If
            If Not int_LoadPoint.IsOnWall Then
                ' The load counts as left of the wall when its end 1 lies at or left of myitem.X.
                ' The matching surface height is then chosen.
                If int_LoadPoint.GetX(1) <= myitem.X Then
                    d_SurfaceHeight = d_LeftHeight
                Else
                    d_SurfaceHeight = d_RightHeight
                End If
                ' A nonzero ForcedNoLoads (the default Nothing means 0) drops loads by side. A
                ' negative value drops loads lying wholly left of the point, and a positive value
                ' drops loads lying wholly right. In both cases a point strictly between the two
                ' end X values also gets 0. For example, with ForcedNoLoads = -1, a load from 2 to
                ' 4 and a point at 5 return 0.
                If ForcedNoLoads <> 0 Then
                    If ForcedNoLoads < 0 Then
                        If Max(int_LoadPoint.GetX(0), int_LoadPoint.GetX(1)) < p_MyPoint.X Then
                            Return 0
                        End If
                    Else
                        If Min(int_LoadPoint.GetX(0), int_LoadPoint.GetX(1)) > p_MyPoint.X Then
                            Return 0
                        End If
                    End If
                    If p_MyPoint.X > int_LoadPoint.GetX(0) And p_MyPoint.X < int_LoadPoint.GetX(1) Then
                        Return 0
                    End If
                End If
                ' This is a surface load. Segment elevations are read from the ground surface at
                ' each division, not from the load's own Z values.
                If int_LoadPoint.IsSurface Then
                    'Get the length of 1 division of integration'
                    dX = d_Width / MyNumber
                    'Set the starting points and the points of intregation'
                    p_PrevPoint.X = int_LoadPoint.GetX(0)
                    ' The start intensity lives in p_PrevQ. Its X and Y hold the horizontal and
                    ' vertical load values at end 0 for this stage.
                    p_PrevPoint.Y = int_LoadPoint.GetZ(0, i_EndOrStart)
                    p_PrevQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart)
                    p_PrevQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart)
                    ' A zero-width surface load exits with 0 before the gradients below, which
                    ' divide by d_Width.
                    If d_Width = 0 Then
                        Q_int = 0
                        Exit Try
                    End If
                    'Get dQx/dX and dQz/dX
                    Try
                        ' Intensity changes linearly across the width. For example, 10 at end 0,
                        ' 20 at end 1 and width 4 give a gradient of 2.5, so 15 sits at the
                        ' midpoint. If reading the stage value throws, the gradient becomes 0.
                        d_Qxp = (int_LoadPoint.GetStageX(1, i_EndOrStart) - int_LoadPoint.GetStageX(0, i_EndOrStart)) / d_Width
                    Catch ex As Exception
                        d_Qxp = 0
                    End Try
                    Try
                        d_Qzp = (int_LoadPoint.GetStageZ(1, i_EndOrStart) - int_LoadPoint.GetStageZ(0, i_EndOrStart)) / d_Width
                    Catch ex As Exception
                        d_Qzp = 0
                    End Try
                    d_QDistance = 0
                    ' d_CurX starts at the far end of the first division, and each pass handles
                    ' the segment from d_CurX - dX to d_CurX.
                    d_CurX = int_LoadPoint.GetX(0) + dX
                    'Iterate the integration on equally divided points
                    For j As Integer = 1 To MyNumber
                        'Get the elevation for the integration point'
                        p_PrevPoint.X = d_CurX - dX
                        ' Both segment ends are re-read from the surface on every pass, so the
                        ' segment's slope follows the ground between divisions.
                        p_PrevPoint.Y = SurfaceCalculations.Y_Surface(i_EndOrStart, d_CurX - dX, wall, myitem, Materials, False)
                        p_CurPoint.X = d_CurX
                        p_CurPoint.Y = SurfaceCalculations.Y_Surface(i_EndOrStart, d_CurX, wall, myitem, Materials, False)
                        'Get the Q on the LoadPoint
                        p_CurQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart) + d_Qxp * (d_CurX - int_LoadPoint.GetX(0))
                        ' The end intensity is interpolated from end 0, so rounding errors do not
                        ' build up from step to step.
                        p_CurQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart) + d_Qzp * (d_CurX - int_LoadPoint.GetX(0))
                        'Calculate the integrated Q acting vertically and horizontally for the junction'
                        Q_int = Q_int + DH_StripLoad(p_PrevQ,
                                                     p_CurQ,
                                                     p_PrevPoint,
                                                     p_CurPoint,
                                                     p_MyPoint,
                                                     Q,
                                                     IsSurface,
                                                     d_QDistance,
                                                     CheckDisturbance,
                                                     d_SurfaceHeight,
                                                     0,
                                                     MySoil.ProjectInfo)
                        ' The end intensity becomes the next segment's start intensity. This keeps
                        ' the trapezoids continuous.
                        p_PrevQ = p_CurQ
                        d_CurX = d_CurX + dX
                    Next j
                Else
                    ' This is a buried or inclined load with horizontal extent. The integration
                    ' runs along its straight line from end 0 to end 1.
                    If int_LoadPoint.GetX(0) <> int_LoadPoint.GetX(1) Then
                        'Get the length of 1 division of integration'
                        dX = d_Width / MyNumber
                        'Set the starting points and the points of intregation'
                        p_PrevPoint.X = int_LoadPoint.GetX(0)
                        p_PrevPoint.Y = int_LoadPoint.GetZ(0, i_EndOrStart)
                        p_PrevQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart)
                        p_PrevQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart)
                        Try
                            ' d_Zp is the load's elevation change per unit X, used to place each
                            ' division point on the load line.
                            d_Zp = (int_LoadPoint.GetZ(1, i_EndOrStart) - int_LoadPoint.GetZ(0, i_EndOrStart)) / d_Width
                        Catch ex As Exception
                            d_Zp = 0
                        End Try
                        'Get dQx/dX and dQz/dX
                        Try
                            d_Qxp = (int_LoadPoint.GetStageX(1, i_EndOrStart) - int_LoadPoint.GetStageX(0, i_EndOrStart)) / d_Width
                        Catch ex As Exception
                            d_Qxp = 0
                        End Try
                        Try
                            d_Qzp = (int_LoadPoint.GetStageZ(1, i_EndOrStart) - int_LoadPoint.GetStageZ(0, i_EndOrStart)) / d_Width
                        Catch ex As Exception
                            d_Qzp = 0
                        End Try
                        d_QDistance = 0
                        ' When Omega is -1 and the point is at or above the lower end of the load,
                        ' the loop is skipped and the result stays 0.
                        If Not (Omega = -1 And p_MyPoint.Y >= Min(int_LoadPoint.GetZ(0, i_EndOrStart), int_LoadPoint.GetZ(1, i_EndOrStart))) Then
                            d_CurX = int_LoadPoint.GetX(0) + dX
                            'Iterate the integration on equally divided points
                            For j As Integer = 1 To MyNumber
                                'Get the elevation for the integration point'
                                p_CurPoint.X = d_CurX
                                d_Ysurf = SurfaceCalculations.Y_Surface(i_EndOrStart, d_CurX, wall, myitem, Materials, False)
                                ' The elevation is interpolated along the load's own line, then
                                ' compared with the ground elevation d_Ysurf at the same X.
                                p_CurPoint.Y = int_LoadPoint.GetZ(0, i_EndOrStart) + d_Zp * (d_CurX - int_LoadPoint.GetX(0))
                                'Get the Q on the LoadPoint
                                If p_CurPoint.Y > d_Ysurf Then
                                    p_CurQ.X = 0
                                    p_CurQ.Y = 0
                                ElseIf p_CurPoint.Y = d_Ysurf Then
                                    p_CurQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart) + d_Qxp * (d_CurX - int_LoadPoint.GetX(0))
                                    p_CurQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart) + d_Qzp * (d_CurX - int_LoadPoint.GetX(0))
                                    IsSurface = True
                                Else
                                    p_CurQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart) + d_Qxp * (d_CurX - int_LoadPoint.GetX(0))
                                    p_CurQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart) + d_Qzp * (d_CurX - int_LoadPoint.GetX(0))
                                    IsSurface = False
                                End If
                                ' This branch is reached only for non-surface loads, so
                                ' d_QDistance is updated on every pass to the depth of the segment
                                ' start below the general surface.
                                If Not int_LoadPoint.IsSurface Then
                                    d_QDistance = SurfaceCalculations.Y_SurfaceGeneral(i_EndOrStart, p_PrevPoint.X, MySoil, Materials) - p_PrevPoint.Y
                                End If
                                'Calculate the integrated Q acting vertically and horizontally for the junction'
                                Q_int = Q_int + DH_StripLoad(p_PrevQ,
                                                             p_CurQ,
                                                             p_PrevPoint,
                                                             p_CurPoint,
                                                             p_MyPoint,
                                                             Q,
                                                             IsSurface,
                                                             d_QDistance,
                                                             False,
                                                             0,
                                                             0,
                                                             MySoil.ProjectInfo)
                                ' The start point and intensity move forward only after the
                                ' segment is added, so each call sees the preceding end as its
                                ' start.
                                p_PrevPoint = p_CurPoint
                                p_PrevQ = p_CurQ
                                d_CurX = d_CurX + dX
                            Next j
                        End If
                    Else
                        'Get the length of 1 division of integration'
                        dX = d_Height / MyNumber
                        'Set the starting points and the points of intregation'
                        p_PrevPoint.X = int_LoadPoint.GetX(0)
                        p_PrevPoint.Y = int_LoadPoint.GetZ(0, i_EndOrStart)
                        p_PrevQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart)
                        p_PrevQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart)
                        Try
                            ' The gradients are per unit height here, so intensity varies linearly
                            ' from end 0 to end 1 along Z.
                            d_Qxp = (int_LoadPoint.GetStageX(1, i_EndOrStart) - int_LoadPoint.GetStageX(0, i_EndOrStart)) / d_Height
                        Catch ex As Exception
                            d_Qxp = 0
                        End Try
                        Try
                            d_Qzp = (int_LoadPoint.GetStageZ(1, i_EndOrStart) - int_LoadPoint.GetStageZ(0, i_EndOrStart)) / d_Height
                        Catch ex As Exception
                            d_Qzp = 0
                        End Try
                        If Not int_LoadPoint.IsSurface Then
                            ' Here d_QDistance holds the surface elevation at the load's X. The
                            ' depth of each point is taken as d_QDistance - p_CurPoint.Y at the
                            ' call below.
                            d_QDistance = SurfaceCalculations.Y_SurfaceGeneral(i_EndOrStart, p_PrevPoint.X, MySoil, Materials)
                        End If
                        'Iterate the integration on equally divided points
                        For d_CurZ As Double = int_LoadPoint.GetZ(0, i_EndOrStart) + dX To int_LoadPoint.GetZ(1, i_EndOrStart) Step dX
                            'Get the elevation for the integration point'
                            p_CurPoint.X = p_PrevPoint.X
                            p_CurPoint.Y = d_CurZ
                            d_Ysurf = SurfaceCalculations.Y_Surface(i_EndOrStart, p_CurPoint.X, wall, myitem, Materials, False)
                            ' Points above the ground add nothing. The previous point and
                            ' intensity still move forward, so the next segment starts from the
                            ' skipped point.
                            If Not (d_Ysurf < p_CurPoint.Y) Then
                                'Get the Q on the LoadPoint
                                p_CurQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart) + d_Qxp * (d_CurZ - int_LoadPoint.GetZ(0, i_EndOrStart))
                                p_CurQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart) + d_Qzp * (d_CurZ - int_LoadPoint.GetZ(0, i_EndOrStart))
                                'Calculate the integrated Q acting vertically and horizontally for the junction'
                                Q_int = Q_int + DH_StripLoad(p_PrevQ,
                                                             p_CurQ,
                                                             p_PrevPoint,
                                                             p_CurPoint,
                                                             p_MyPoint,
                                                             Q,
                                                             IsSurface,
                                                             d_QDistance - p_CurPoint.Y,
                                                             False,
                                                             d_SurfaceHeight,
                                                             0,
                                                             MySoil.ProjectInfo)
                            End If
                            p_PrevPoint = p_CurPoint
                            p_PrevQ = p_CurQ
                        Next d_CurZ
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception in the integration discards partial sums and returns 0.
            Q_int = 0
        End Try
        SH_StripLoad = Q_int
    End Function

    'This is a copy of function SH_StripLoad that treats the load as a surface load at a given elevation
    Public Function SH_StripLoad_ForceTreatAsSurfaceLoad(ByVal int_LoadPoint As SurchargeCalculations.Surcharge,
                                   ByVal i_EndOrStart As Int32,
                                   ByVal p_MyPoint As GraphDrawing2.DataPoint,
                                   ByVal Q As Double,
                                   ByRef MySoil As SummaryTableBuilder.DesignSection,
                                   ByRef Omega As Double,
                                   ByRef SurfaceElevation As Double) As Double

        ' Unlike SH_StripLoad, every division lies at the fixed SurfaceElevation, and no wall or
        ' surface profile is read. Omega goes straight to DH_StripLoad in the slot where
        ' SH_StripLoad passes d_SurfaceHeight.
        Dim p_PrevPoint, p_CurPoint, p_PrevQ, p_CurQ As GraphDrawing2.DataPoint
        Dim d_CurX As Double
        Dim d_QDistance As Double
        Dim d_Width, d_Height As Double
        Dim d_Qxp, d_Qzp As Double
        Dim MyNumber As Int32 = BinaryResources.GetInt(54)
        Dim dX As Double
        Dim Q_int As Double = 0 'in kN per m'
        d_Width = int_LoadPoint.GetX(1) - int_LoadPoint.GetX(0)
        d_Height = int_LoadPoint.GetZ(1, i_EndOrStart) - int_LoadPoint.GetZ(0, i_EndOrStart)
        If Abs(d_Width) > 0 Then
            Dim d_MaxDivLength As Double = 0.5
            If MySoil.ProjectInfo.UnitSystem > 1 Then
                d_MaxDivLength = BinaryResources.GetDouble(1)
            End If
            ' The division count rule is the same as in SH_StripLoad. For example, width 1.2 with
            ' length 0.5 gives 2.4, which rounds to 2, and this is used only if it exceeds the
            ' default.
            MyNumber = CInt(Max(MyNumber, Abs(d_Width) / d_MaxDivLength))
        End If
        Try
            'Get the length of 1 division of integration'
            dX = d_Width / MyNumber
            'This is for surface loads only'
            'Set the starting points and the points of intregation'
            p_PrevPoint.X = int_LoadPoint.GetX(0)
            p_PrevPoint.Y = int_LoadPoint.GetZ(0, i_EndOrStart)
            p_PrevQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart)
            p_PrevQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart)
            ' A zero-width load returns 0 before the gradients below, which divide by d_Width.
            If d_Width = 0 Then
                Q_int = 0
                Exit Try
            End If
            'Get dQx/dX and dQz/dX
            Try
                ' These are linear intensity gradients per unit width. If reading a stage value
                ' throws, the gradient is 0.
                d_Qxp = (int_LoadPoint.GetStageX(1, i_EndOrStart) - int_LoadPoint.GetStageX(0, i_EndOrStart)) / d_Width
            Catch ex As Exception
                d_Qxp = 0
            End Try
            Try
                d_Qzp = (int_LoadPoint.GetStageZ(1, i_EndOrStart) - int_LoadPoint.GetStageZ(0, i_EndOrStart)) / d_Width
            Catch ex As Exception
                d_Qzp = 0
            End Try
            d_QDistance = 0
            d_CurX = int_LoadPoint.GetX(0) + dX
            'Iterate the integration on equally divided points
            For j As Integer = 1 To MyNumber
                'Get the elevation for the integration point'
                p_PrevPoint.X = d_CurX - dX
                ' Both ends of each segment share SurfaceElevation, so every segment is horizontal
                ' and DH_StripLoad sees dy = 0.
                p_PrevPoint.Y = SurfaceElevation
                p_CurPoint.X = d_CurX
                p_CurPoint.Y = SurfaceElevation
                'Get the Q on the LoadPoint
                p_CurQ.X = int_LoadPoint.GetStageX(0, i_EndOrStart) + d_Qxp * (d_CurX - int_LoadPoint.GetX(0))
                p_CurQ.Y = int_LoadPoint.GetStageZ(0, i_EndOrStart) + d_Qzp * (d_CurX - int_LoadPoint.GetX(0))
                'Calculate the integrated Q acting vertically and horizontally for the junction'
                Q_int = Q_int + DH_StripLoad(p_PrevQ,
                                             p_CurQ,
                                             p_PrevPoint,
                                             p_CurPoint,
                                             p_MyPoint,
                                             Q,
                                             True,
                                             d_QDistance,
                                             False,
                                             Omega,
                                             0,
                                             MySoil.ProjectInfo)
                ' Carrying the end intensity forward keeps neighbouring trapezoids continuous.
                ' Only p_PrevPoint is rebuilt on each pass.
                p_PrevQ = p_CurQ
                d_CurX = d_CurX + dX
            Next j
        Catch ex As Exception
            ' Any exception drops partial sums and returns 0.
            Q_int = 0
        End Try
        SH_StripLoad_ForceTreatAsSurfaceLoad = Q_int
    End Function


    ''' <summary>
    ''' Reduces one segment with linearly varying load into horizontal and vertical resultants at
    ''' the segment's centroid. It then passes them to SH_LineLoad and applies a sign for the side
    ''' of the point, and any exception gives 0.
    ''' </summary>
    Public Function DH_StripLoad(ByVal p_QLowerLeft As GraphDrawing2.DataPoint,
                                       ByVal p_QUpperRight As GraphDrawing2.DataPoint,
                                       ByVal p_LoadLowerLeft As GraphDrawing2.DataPoint,
                                       ByVal p_LoadUpperRight As GraphDrawing2.DataPoint,
                                       ByVal p_MyPoint As GraphDrawing2.DataPoint,
                                       ByVal Q As Double,
                                       ByVal IsSurface As Boolean,
                                       ByRef myDivDistance As Double,
                                       ByRef CheckDisturbance As Boolean,
                                       ByRef Omega As Double,
                                       ByRef i_Mode As Integer,
                                       ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
        ' The result is preset to 0, so a thrown exception or an early exit returns 0.
        DH_StripLoad = 0
        Try
            Dim x_mid, y_mid As Double
            Dim dx, dy As Double
            Dim hypoth As Double
            Dim Mx, My As Double
            dx = p_LoadUpperRight.X - p_LoadLowerLeft.X
            dy = p_LoadUpperRight.Y - p_LoadLowerLeft.Y
            'Get the length of the integration point and hypothenuse'
            hypoth = (dx ^ 2 + dy ^ 2) ^ (1 / 2)
            ' Each resultant is the trapezoid area, the mean of the end intensities times the
            ' length. For example, horizontal intensities 10 and 20 over length 1 give Mx = 15.
            Mx = (p_QLowerLeft.X + p_QUpperRight.X) * hypoth / 2: My = (p_QLowerLeft.Y + p_QUpperRight.Y) * hypoth / 2
            ' A zero resultant has no weighted centroid, so the geometric midpoint is used. This
            ' also avoids dividing by Mx.
            If Mx = 0 Then
                x_mid = (p_LoadLowerLeft.X + p_LoadUpperRight.X) / 2
            Else
                ' This is the trapezoid centroid projected onto X: the uniform part acts at half
                ' the length and the triangular part at two thirds. For example, intensities 10
                ' and 20, dx = 1 and Mx = 15 give an offset of (5 + 3.333)/15, about 0.556,
                ' shifted toward the heavier end.
                x_mid = p_LoadLowerLeft.X + p_QLowerLeft.X * dx / (Mx) * hypoth / 2 + (p_QUpperRight.X - p_QLowerLeft.X) * dx / (Mx) * hypoth / 3
            End If
            If My = 0 Then
                y_mid = (p_LoadLowerLeft.Y + p_LoadUpperRight.Y) / 2
            Else
                ' The vertical centroid uses the same formula with the vertical intensities and
                ' dy.
                y_mid = p_LoadLowerLeft.Y + p_QLowerLeft.Y * dy / (My) * hypoth / 2 + (p_QUpperRight.Y - p_QLowerLeft.Y) * dy / (My) * hypoth / 3
            End If
            ' myD and myX are absolute offsets from the centroid to the point. Direction is kept
            ' only in e.
            Dim myD As Double = (Abs(y_mid - p_MyPoint.Y))
            Dim myX As Double = (Abs(p_MyPoint.X - x_mid))
            Dim e As Double
            ' e is +1 when the point is at or right of the centroid and -1 when it is left. Loads
            ' on opposite sides therefore give opposite signs.
            If p_MyPoint.X >= x_mid Then
                e = 1 'right side
            Else
                e = -1 'left side
            End If
            ' A zero horizontal offset is replaced by a resource value before SH_LineLoad sees it.
            If myX = 0 Then myX = BinaryResources.GetDouble(426)
            'Mx and My are in the horizontal and vertical directions
            'X and Y are parallel and normal to the surface
            'Sigma x is perpendicular the surface
            'Sigma z is parallel the surface
            'Sigma y is parallel the surface
            DH_StripLoad = e * SH_LineLoad(Mx, My, Q, myD, myX, IsSurface, myDivDistance, Omega, CheckDisturbance, i_Mode, ProjInfo)
        Catch ex As Exception
            DH_StripLoad = 0
        End Try
    End Function


    ''' <summary>
    ''' Sums the horizontal stress at (PointX, Y) from every active strip load that is neither on
    ''' the wall nor a field surcharge. Each result is multiplied by the load's f_LoadFactU.
    ''' </summary>
    Public Function Calculate_SH_StripLoads_AtPoint(ByRef CurLoadLayerAtPoint As Int32,
                                                          ByRef Loads As List(Of SurchargeCalculations.Surcharge),
                                                          ByRef PointX As Double,
                                                          ByRef PointZ As Double,
                                                          ByRef Y As Double,
                                                          ByRef YsurfaceAtPointX As Double,
                                                          ByRef myitem As StageListHelpers.StageSettings,
                                                          ByRef CurGeometry As WallAnalysis.RetainingWall,
                                                          ByRef MySoil As SummaryTableBuilder.DesignSection,
                                                          ByRef CheckDisturbance As Boolean,
                                                          ByRef SoilCase As SoilCodeDefaults.SoilCodeCase,
                                                          ByRef Materials As CountryLookup.ProjectModel,
                                                          Optional ForcedNoLoads As Integer = Nothing) As Double
        ' An empty list leaves the function at its default return of 0.
        If Loads.Count = 0 Then Exit Function
        Dim p_MyPoint As GraphDrawing2.DataPoint
        Dim SigmaZ As Double
        Dim MyStress As Double
        Dim f_LoadFactU, f_LoadFactG As Double
        p_MyPoint.X = PointX
        ' The stress point uses Y as its elevation.
        p_MyPoint.Y = Y
        Try
            Dim myBool As Boolean
            For i As Integer = 0 To Loads.Count - 1
                'Get the proper load factors'
                SoilCodeDefaults.SetSoilCaseLoadFactors(Loads(i).Type, SoilCase, f_LoadFactU, f_LoadFactG, False, False)
                myBool = Loads(i).IsSurface
                'Integrate the stress contribution based on the properties
                If MySoil.UseRightWall = False Then
                    If Loads(i).IsActive(CurLoadLayerAtPoint) = True And
                                Loads(i).IsOnWall = False AndAlso
                                Loads(i).IsFieldSurcharge = False Then
                        ' YsurfaceAtPointX goes into SH_StripLoad's Q slot, and the load's
                        ' CutOffAboveElevation into its Omega slot. Omega -1 triggers the skip in
                        ' the sloped branch.
                        MyStress = SH_StripLoad(Loads(i), CurLoadLayerAtPoint, p_MyPoint, YsurfaceAtPointX, myBool, myitem, CurGeometry, MySoil, CheckDisturbance, Loads(i).CutOffAboveElevation, Materials, ForcedNoLoads)
                        SigmaZ = SigmaZ + MyStress * f_LoadFactU
                    End If
                Else
                    If Loads(i).IsActive(CurLoadLayerAtPoint) = True And
                                Loads(i).IsOnWall = False AndAlso
                                Loads(i).IsFieldSurcharge = False Then
                        ' With UseRightWall set, a load with a positive WallIndex is evaluated
                        ' against that wall's stage settings and wall geometry. ForcedNoLoads is
                        ' replaced by 0 on this path.
                        If Loads(i).WallIndex <= 0 Then
                            MyStress = SH_StripLoad(Loads(i), CurLoadLayerAtPoint, p_MyPoint, YsurfaceAtPointX, myBool, myitem, CurGeometry, MySoil, CheckDisturbance, Loads(i).CutOffAboveElevation, Materials, 0)
                        Else
                            MyStress = SH_StripLoad(Loads(i), CurLoadLayerAtPoint, p_MyPoint, YsurfaceAtPointX, myBool, MySoil.Walls(Loads(i).WallIndex).Stages(CurLoadLayerAtPoint), MySoil.Walls(Loads(i).WallIndex).MyWall, MySoil, CheckDisturbance, Loads(i).CutOffAboveElevation, Materials, 0)
                        End If
                        SigmaZ = SigmaZ + MyStress * f_LoadFactU
                    End If
                End If
            Next i
        Catch ex As Exception

        End Try
        ' If an exception stops the loop, the sum built so far from earlier loads is still
        ' returned.
        Calculate_SH_StripLoads_AtPoint = SigmaZ
    End Function

    ''' <summary>
    ''' Sums factored shear stress parallel to the surface from active strip loads not on the wall.
    ''' The ByRef Alfa0 also collects the share from permanent load types.
    ''' </summary>
    Public Function Calculate_SZ_StripLoads_AtPoint(ByRef CurLoadLayerAtPoint As Int32,
                                                          ByRef Loads As List(Of SurchargeCalculations.Surcharge),
                                                          ByRef PointX As Double,
                                                          ByRef PointZ As Double,
                                                          ByRef Y As Double,
                                                          ByRef YsurfaceAtPointX As Double,
                                                          ByRef myitem As StageListHelpers.StageSettings,
                                                          ByRef CurGeometry As WallAnalysis.RetainingWall,
                                                          ByRef MySoil As SummaryTableBuilder.DesignSection,
                                                          ByRef Alfa0 As Double,
                                                          ByRef Force_Perm_AsVar As Boolean,
                                                          ByRef SoilCase As SoilCodeDefaults.SoilCodeCase,
                                                          ByRef Materials As CountryLookup.ProjectModel) As Double
        'Return the shear stresses acting parallel to the surface'
        If Loads.Count = 0 Then Exit Function
        ' The shear point takes its coordinates from PointX and Y, the same as the horizontal sum.
        Dim p_MyPoint As GraphDrawing2.DataPoint
        Dim Tau As Double
        Dim MyStress As Double
        Dim f_LoadFactU, f_LoadFactG As Double
        p_MyPoint.X = PointX
        p_MyPoint.Y = Y
        Try
            If Loads.Count - 1 < 0 Then Exit Try
            'Integrate the stress contribution based on the properties'
            For i As Integer = 0 To Loads.Count - 1
                'Get the proper load factors'
                SoilCodeDefaults.SetSoilCaseLoadFactors(Loads(i).Type, SoilCase, f_LoadFactU, f_LoadFactG, False, False)
                ' Surface field surcharges are skipped unless Force_Perm_AsVar is True. Every
                ' other load type passes this test.
                If Force_Perm_AsVar = True OrElse Not (Loads(i).IsSurface = True And Loads(i).IsFieldSurcharge = True) Then
                    If MySoil.UseRightWall = False Then
                        If Loads(i).IsActive(CurLoadLayerAtPoint) = True And
                                                Loads(i).IsOnWall = False Then
                            MyStress = SZ_StripLoad(Loads(i), CurLoadLayerAtPoint, p_MyPoint, YsurfaceAtPointX, Loads(i).IsSurface, myitem, CurGeometry, Materials)
                            Tau = Tau + MyStress * f_LoadFactU
                            ' Alfa0 is not reset here, so permanent-load shear adds to whatever
                            ' the caller passed in.
                            If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(Loads(i).Type) = True Then Alfa0 = Alfa0 + MyStress * f_LoadFactU
                        End If
                    Else
                        If Loads(i).IsActive(CurLoadLayerAtPoint) = True And
                                                Loads(i).IsOnWall = False Then
                            ' A load with a positive WallIndex uses that wall's stage settings for
                            ' CurLoadLayerAtPoint.
                            If Loads(i).WallIndex <= 0 Then
                                MyStress = SZ_StripLoad(Loads(i), CurLoadLayerAtPoint, p_MyPoint, YsurfaceAtPointX, Loads(i).IsSurface, myitem, CurGeometry, Materials)
                            Else
                                MyStress = SZ_StripLoad(Loads(i), CurLoadLayerAtPoint, p_MyPoint, YsurfaceAtPointX, Loads(i).IsSurface, MySoil.Walls(Loads(i).WallIndex).Stages(CurLoadLayerAtPoint), CurGeometry, Materials)
                            End If
                            Tau = Tau + MyStress * f_LoadFactU
                            If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(Loads(i).Type) = True Then Alfa0 = Alfa0 + MyStress * f_LoadFactU
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
        End Try
        ' An exception partway through keeps the Tau and Alfa0 amounts from loads already
        ' processed.
        Calculate_SZ_StripLoads_AtPoint = Tau
    End Function
End Module
