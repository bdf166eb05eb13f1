Option Strict Off
Option Explicit On

Partial Module MOD_DeepCalculator


    Partial Public Class DeepCalculatorSimple

        ''' <summary>
        ''' Sums the line-load contributions of a strip surcharge at point P over n slices. Returns
        ''' 0 for point loads, for loads on the wall, for sides skipped by IgnoreSide, and on any
        ''' exception.
        ''' </summary>
        Public Shared Function SH_StripLoad(ByVal MyS As SurchargeCalculations.Surcharge, ByVal MyN As Integer, ByVal P As GraphDrawing2.DataPoint, ByVal v As Double, ByVal IsSurface As Boolean, ByRef MyST As StageListHelpers.StageSettings, ByRef MyWinst As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseRigidityEquations As Boolean, ByRef CutOffAboveLoad As Double, ByRef P3 As CountryLookup.ProjectModel, Optional ByVal IgnoreSide As Integer = 0) As Double ' Lateral Load due to Rectangular Surcharge Load or Fill
            'Extended for multi-points load
            'MyWinst contains the wall in question (already copied from DS.WallResults(Winst))
            Dim IsSurfaceNew As Boolean
            Dim i As Integer, n As Integer = 50
            Dim dH As Double
            Dim dB As Double, dQ As Double
            Dim x1 As Double, x2 As Double, y1 As Double, y2 As Double, dQx As Double, dQy As Double, dQz As Double
            Dim q1 As New GraphDrawing2.DataPoint, q2 As New GraphDrawing2.DataPoint, p1 As New GraphDrawing2.DataPoint, p2 As New GraphDrawing2.DataPoint
            Dim HWall As Double, HWallR As Double, HWallSide As Double
            Dim ySUR As Double, ySurfaceAtX As Double
            SH_StripLoad = 0
            dB = MyS.GetX(1) - MyS.GetX(0)
            dQ = MyS.GetZ(1, MyN) - MyS.GetZ(0, MyN)
            If (Math.Abs(dB) > 0) Then  'NO SENSE TO DO MORE POINTS FOR SMALL LOAD AREA
                Dim WW As Double = 0.5 'in stage screen for single point loads code uses discretization of 1 m spacing. Keep the same by default for strip load
                If DS.ProjectInfo.UnitSystem > 1 Then WW = 0.25
                ' n stays at least 50 and grows with the width. With WW = 0.5, a 40-wide strip
                ' gets 80 slices and a 10-wide one keeps 50. The Double result is rounded into the
                ' Integer n.
                n = Math.Max(n, Math.Abs(dB / WW)) 'For a very wide load area (i.e railroad crane) or narrow load area pick up proper step
            End If
            Try
                ' Wall height is the surface elevation at the wall minus (Top - L).
                HWall = ModMain.Y_Surface(MyWinst.XCoordinate, MyST) - (MyWinst.Top - MyWinst.Length)
            Catch ex As Exception
            End Try
            Try
                HWallR = ModMain.Y_Surface(MyWinst.XCoordinate + MyWinst.RES.W, MyST) - (MyWinst.Top - MyWinst.Length)
            Catch ex As Exception
            End Try
            ' A failed or non-positive height falls back to 1, so HWallSide is always positive.
            If HWall <= 0 Then HWall = 1
            If HWallR <= 0 Then HWallR = 1
            Try  ' ---- LATERAL SURCHARGE
                ' Equal end coordinates mean a point load, and this function returns 0 for it.
                If MyS.GetX(0) = MyS.GetX(1) And MyS.GetZ(0, MyN) = MyS.GetZ(1, MyN) Then Exit Try 'it is point load
                If Not MyS.IsOnWall Then
                    ' Loads ending at or left of the wall x use the height at the wall. All others
                    ' use the height at x + RES.W.
                    If MyS.GetX(1) <= MyWinst.XCoordinate Then HWallSide = HWall Else HWallSide = HWallR
                    If IgnoreSide <> 0 Then
                        If IgnoreSide < 0 Then
                            If Math.Max(MyS.GetX(0), MyS.GetX(1)) < P.X Then Return 0 'surcharge is at left, point is to the right - ignore for passive - right cantilever wall
                        Else
                            If Math.Min(MyS.GetX(0), MyS.GetX(1)) > P.X Then Return 0 'surcharge is at right, point is to the left - ignore for passive - right cantilever wall
                        End If
                        ' A point strictly between the strip ends gets nothing from the strip.
                        ' This check only matches when x(0) < x(1).
                        If P.X > MyS.GetX(0) And P.X < MyS.GetX(1) Then Return 0 'Surcharge on the other side of the wall. No contribution
                    End If
                    If MyS.IsSurface Then
                        ' dH keeps the sign of dB, so a strip entered right to left is walked
                        ' leftward.
                        dH = dB / n  'increment in length of the surcharge line
                        p1.X = MyS.GetX(0)
                        p1.Y = MyS.GetZ(0, MyN)
                        q1.X = MyS.GetStageX(0, MyN)
                        q1.Y = MyS.GetStageZ(0, MyN)
                        ' A zero-width strip returns 0 here, before the slope divisions below.
                        If dB = 0 Then
                            SH_StripLoad = 0
                            Exit Try
                        End If
                        Try
                            dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / dB 'increment in surcharge value in x direction
                        Catch ex As Exception
                            dQx = 0 'first load is point load
                        End Try
                        Try
                            dQy = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / dB 'increment in surcharge value in x direction
                        Catch ex As Exception
                            dQy = 0 'load is point load
                        End Try
                        ySUR = 0
                        x1 = MyS.GetX(0) + dH
                        ' Each slice runs from x1 - dH to x1 along the ground surface. q1 carries
                        ' the end load of the previous slice, so the load stays continuous. For
                        ' example, Qz from 10 to 30 over dB = 20 gives dQy = 1, so q2.Y = 15 at 5
                        ' past x(0).
                        For i = 1 To n
                            p2.X = x1 - dH
                            p2.Y = ModMain.Y_Surface(MyN, x1 - dH, MyST)
                            p1.X = x1
                            p1.Y = ModMain.Y_Surface(MyN, x1, MyST)
                            q2.X = MyS.GetStageX(0, MyN) + dQx * (x1 - MyS.GetX(0))
                            q2.Y = MyS.GetStageZ(0, MyN) + dQy * (x1 - MyS.GetX(0))
                            ' The slice start at x1 - dH is passed as P1.
                            SH_StripLoad = SH_StripLoad + DH_StripLoad(q1, q2, p2, p1, P, v, IsSurface, ySUR, UseRigidityEquations, HWallSide, 0, DS.ProjectInfo)
                            q1 = q2
                            x1 = x1 + dH
                        Next i
                    Else  'NOT A SURFACE LOAD
                        If MyS.GetX(0) <> MyS.GetX(1) Then
                            dH = dB / n  'increment in length of the surcharge line
                            p1.X = MyS.GetX(0)
                            p1.Y = MyS.GetZ(0, MyN)
                            q1.X = MyS.GetStageX(0, MyN)
                            q1.Y = MyS.GetStageZ(0, MyN)
                            Try
                                ' In this branch dQy is the slope of the load line's elevation per
                                ' unit x, while dQz carries the change in load.
                                dQy = (MyS.GetZ(1, MyN) - MyS.GetZ(0, MyN)) / dB 'increment in surcharge value in x direction
                            Catch ex As Exception
                                dQy = 0 'or = dB ' first load is point load
                            End Try
                            Try
                                dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / dB 'increment in surcharge value - force increment
                            Catch ex As Exception
                                dQx = 0 'or dB ' first load is point load
                            End Try
                            Try
                                dQz = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / dB 'increment in surcharge z-coordinate - force increment
                            Catch ex As Exception
                                dQz = 0 'or dB ' first load is point load
                            End Try
                            ySUR = 0
                            ' A cut-off of -1 drops the whole load when the point lies at or above
                            ' the lower end of the load line.
                            If CutOffAboveLoad = -1 And P.Y >= Math.Min(MyS.GetZ(0, MyN), MyS.GetZ(1, MyN)) Then Return 0 'Excavation elevation above the load. Activated for dead loads and ignored for live ones. (Live load on slope with tension crack - part of FS).
                            x1 = MyS.GetX(0) + dH
                            For i = 1 To n
                                p2.X = x1
                                ySurfaceAtX = ModMain.Y_Surface(MyN, x1, MyST)
                                p2.Y = MyS.GetZ(0, MyN) + dQy * (x1 - MyS.GetX(0))
                                ' Slices above the ground surface carry no load. A slice exactly
                                ' on the surface is treated as a surface load, and one below it as
                                ' buried. IsSurface keeps the last value for the slices that
                                ' follow.
                                If p2.Y > ySurfaceAtX Then
                                    q2.X = 0
                                    q2.Y = 0
                                ElseIf p2.Y = ySurfaceAtX Then
                                    q2.X = MyS.GetStageX(0, MyN) + dQx * (x1 - MyS.GetX(0))
                                    q2.Y = MyS.GetStageZ(0, MyN) + dQz * (x1 - MyS.GetX(0))
                                    IsSurface = True
                                Else
                                    q2.X = MyS.GetStageX(0, MyN) + dQx * (x1 - MyS.GetX(0))
                                    q2.Y = MyS.GetStageZ(0, MyN) + dQz * (x1 - MyS.GetX(0))
                                    IsSurface = False
                                End If
                                ' MyS.IsSurface is always False in this branch, so ySUR is
                                ' refreshed on each slice as the depth of the slice start below
                                ' the surface.
                                If Not MyS.IsSurface Then ySUR = ModMain.Y_SurfaceGeneral(MyN, p1.X, DS) - p1.Y
                                SH_StripLoad = SH_StripLoad + DH_StripLoad(q1, q2, p1, p2, P, v, IsSurface, ySUR, False, 0, 0, DS.ProjectInfo)
                                p1 = p2
                                q1 = q2
                                x1 = x1 + dH
                            Next i
                        Else ' This is VERTICAL STRIP LOAD
                            ' Vertical strip. The steps run along elevation. dQ is never 0 here,
                            ' because equal x with equal z already left at the point-load check. A
                            ' negative dQ gives a negative step, so the walk goes downward.
                            dH = dQ / n  'increment in length of the surcharge line
                            p1.X = MyS.GetX(0)
                            p1.Y = MyS.GetZ(0, MyN)
                            q1.X = MyS.GetStageX(0, MyN)
                            q1.Y = MyS.GetStageZ(0, MyN)
                            Try
                                dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / dQ 'increment in surcharge value in x direction
                            Catch ex As Exception
                                dQx = 0 'first load is point load
                            End Try
                            Try
                                dQz = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / dQ
                            Catch ex As Exception
                                dQz = 0 'load inclination
                            End Try
                            If Not MyS.IsSurface Then ySUR = ModMain.Y_Surface(MyN, p1.X, MyST)
                            For y1 = MyS.GetZ(0, MyN) + dH To MyS.GetZ(1, MyN) Step dH
                                p2.X = p1.X
                                p2.Y = y1
                                ySurfaceAtX = ModMain.Y_Surface(MyN, p1.X, MyST)
                                ' Slices above the surface add nothing but still advance p1 and
                                ' q1.
                                If Not (ySurfaceAtX < p2.Y) Then
                                    q2.X = MyS.GetStageX(0, MyN) + dQx * (y1 - MyS.GetZ(0, MyN))
                                    q2.Y = MyS.GetStageZ(0, MyN) + dQz * (y1 - MyS.GetZ(0, MyN))
                                    ' ySUR - p2.Y is the depth of the slice end below the surface
                                    ' at the strip x.
                                    SH_StripLoad = SH_StripLoad + DH_StripLoad(q1, q2, p1, p2, P, v, IsSurface, ySUR - p2.Y, False, HWallSide, 0, DS.ProjectInfo)
                                End If
                                p1 = p2
                                q1 = q2
                            Next y1
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any exception discards the partial sum, so the strip contributes 0.
                SH_StripLoad = 0
            End Try
        End Function


        ''' <summary>
        ''' Same slicing as the surface branch of SH_StripLoad, but every slice sits at elevation
        ''' ELsurface and is always treated as a surface load with the given Hwall.
        ''' </summary>
        Public Function SH_StripLoad_ForceTreatAsSurfaceLoad(ByVal MyS As SurchargeCalculations.Surcharge, ByVal MyN As Integer, ByVal P As GraphDrawing2.DataPoint, ByVal v As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Hwall As Double, ByRef ELsurface As Double) As Double ' Lateral Load due to Rectangular Surcharge Load or Fill
            'Extended for multi-points load
            'Copied from SH_StripLoad to treat the loads as cut
            Dim i As Integer, n As Integer = 50
            Dim dH As Double
            Dim dB As Double, dQ As Double
            Dim x1 As Double, x2 As Double, y1 As Double, y2 As Double, dQx As Double, dQy As Double
            Dim q1 As New GraphDrawing2.DataPoint, q2 As New GraphDrawing2.DataPoint, p1 As New GraphDrawing2.DataPoint, p2 As New GraphDrawing2.DataPoint
            Dim ySUR As Double
            SH_StripLoad_ForceTreatAsSurfaceLoad = 0
            dB = MyS.GetX(1) - MyS.GetX(0)
            dQ = MyS.GetZ(1, MyN) - MyS.GetZ(0, MyN)
            If (Math.Abs(dB) > 0) Then  'NO SENSE TO DO MORE POINTS FOR SMALL LOAD AREA
                Dim WW As Double = 0.5 'in stage screen for single point loads code uses discretization of 1 m spacing. Keep the same by default for strip load
                If DS.ProjectInfo.UnitSystem > 1 Then WW = 0.25
                n = Math.Max(n, Math.Abs(dB / WW)) 'For a very wide load area (i.e railroad crane) or narrow load area pick up proper step
            End If
            Try  ' ---- LATERAL SURCHARGE
                ' dH is computed before the width check. A zero width gives dH = 0 and leaves at
                ' the check below.
                dH = dB / n  'increment in length of the surcharge line
                p1.X = MyS.GetX(0)
                p1.Y = MyS.GetZ(0, MyN)
                q1.X = MyS.GetStageX(0, MyN)
                q1.Y = MyS.GetStageZ(0, MyN)
                If dB = 0 Then
                    SH_StripLoad_ForceTreatAsSurfaceLoad = 0
                    Exit Try
                End If
                Try
                    dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / dB 'increment in surcharge value in x direction
                Catch ex As Exception
                    dQx = 0 'first load is point load
                End Try
                Try
                    dQy = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / dB 'increment in surcharge value in x direction
                Catch ex As Exception
                    dQy = 0 'load is point load
                End Try
                ySUR = 0
                x1 = MyS.GetX(0) + dH
                For i = 1 To n
                    p2.X = x1 - dH
                    p2.Y = ELsurface
                    p1.X = x1
                    p1.Y = ELsurface
                    q2.X = MyS.GetStageX(0, MyN) + dQx * (x1 - MyS.GetX(0))
                    q2.Y = MyS.GetStageZ(0, MyN) + dQy * (x1 - MyS.GetX(0))
                    SH_StripLoad_ForceTreatAsSurfaceLoad = SH_StripLoad_ForceTreatAsSurfaceLoad + DH_StripLoad(q1, q2, p2, p1, P, v, True, ySUR, False, Hwall, 0, DS.ProjectInfo)
                    q1 = q2
                    x1 = x1 + dH
                Next i
            Catch ex As Exception
                SH_StripLoad_ForceTreatAsSurfaceLoad = 0
            End Try
        End Function


        ''' <summary>
        ''' Reduces one slice with a linearly varying load to a single line load at its centroid and
        ''' passes it to SH_LineLoad. The result is signed by which side of the centroid the point
        ''' lies on.
        ''' </summary>
        Public Shared Function DH_StripLoad(ByVal q1 As GraphDrawing2.DataPoint, ByVal q2 As GraphDrawing2.DataPoint, ByVal P1 As GraphDrawing2.DataPoint, ByVal P2 As GraphDrawing2.DataPoint, ByVal P As GraphDrawing2.DataPoint, ByVal v As Double, ByVal IsSurface As Boolean, ByRef ySUR As Double, ByRef UseRigidityEquations As Boolean, ByRef Hwall As Double, ByRef OptEquationMethod As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double ' Lateral Load due to Rectangular Surcharge Load
            Dim SH As Double
            Dim DZ As Double, DX As Double, xC As Double, yC As Double, Bload As Double, Wload As Double
            Dim i1 As Double, i2 As Double, j1 As Double, j2 As Double
            Dim ss As Double, CentroidA As Double, CentroidYa As Double
            Dim MyS As SurchargeCalculations.Surcharge, n As Integer
            Dim MyN As Integer
            Dim Aload As Double, xcL As Double
            Try
                DH_StripLoad = 0
                DX = (P2.X - P1.X)
                DZ = (P2.Y - P1.Y)
                ss = (DX ^ 2 + DZ ^ 2) ^ 0.5 'Strip Lenght
                ' xC and yC are the slice resultants: mean intensity times slice length. For
                ' example, 10 and 20 over length 2 give 30.
                xC = (q1.X + q2.X) * ss / 2 'Coefficient for CentroidA
                yC = (q1.Y + q2.Y) * ss / 2 'Coefficient for CentroidA
                ' With a zero resultant (no load or zero length), the midpoint is used, which
                ' avoids a division by zero.
                If xC = 0 Then    'for uniformly distributed loads
                    CentroidA = (P1.X + P2.X) / 2 'CentroidA = Terzaghi's notation
                Else
                    ' Distance from P1 to the centroid of the trapezoidal load along the slice.
                    ' For q1.X = 10, q2.X = 20 and DX = 2, xC = 30 and CentroidA = P1.X + 0.667 +
                    ' 0.444 = P1.X + 1.111.
                    CentroidA = P1.X + q1.X * DX / xC * ss / 2 + (q2.X - q1.X) * DX / xC * ss / 3
                End If
                If yC = 0 Then    'for uniformly distributed loads
                    CentroidYa = (P1.Y + P2.Y) / 2
                Else
                    CentroidYa = P1.Y + q1.Y * DZ / yC * ss / 2 + (q2.Y - q1.Y) * DZ / yC * ss / 3
                End If
                ' Distances are taken as absolute values. cc restores the sign: +1 when the point
                ' is at or to the right of the centroid.
                i1 = Math.Abs(CentroidYa - P.Y) 'Aload without D1
                j1 = Math.Abs(P.X - CentroidA)
                Dim cc As Double

                If P.X >= CentroidA Then
                    cc = 1
                Else
                    cc = -1
                End If

                ' A point directly below the centroid would give a zero horizontal distance, so
                ' 0.0001 is used instead.
                If j1 = 0 Then 'To avoid Errors
                    j1 = 0.0001
                End If
                DH_StripLoad = cc * SH_LineLoad(xC, yC, v, i1, j1, IsSurface, ySUR, Hwall, UseRigidityEquations, OptEquationMethod, MyI)

            Catch ex As Exception
                DH_StripLoad = 0
            End Try

        End Function


        ''' <summary>
        ''' Load-factored sum of strip surcharge pressures at (x, z); y is not used. An empty list
        ''' returns 0, and an exception returns the sum reached so far.
        ''' </summary>
        Public Shared Function Calculate_SH_StripLoads_AtPoint(ByRef MyN As Integer, ByRef S As List(Of SurchargeCalculations.Surcharge), ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseRigidityEquations As Boolean, ByRef SC As SoilCodeCase, ByRef P3 As CountryLookup.ProjectModel, Optional IgnoreSide As Integer = 0) As Double
            Dim i As Integer
            Dim SH As Double, SH_Sum As Double, SH_Piece As Double
            Dim Ptmp As GraphDrawing2.DataPoint
            Dim LF As Double, LL As Double
            If S.Count = 0 Then Exit Function
            Ptmp.X = x
            Ptmp.Y = z
            Try
                Dim IsSurface As Boolean
                For i = 0 To S.Count - 1
                    ' LF depends on the surcharge type and the soil case, and it scales each strip
                    ' result.
                    SetSoilCaseLoadFactors(S(i).Type, SC, LF, LL, False, False)
                    IsSurface = S(i).IsSurface 'Save for use after SS = ...
                    If Not DS.UseRightWall Then
                        ' Surcharges inactive at stage MyN, loads on the wall and field surcharges
                        ' are skipped.
                        If S(i).IsActive(MyN) And Not S(i).IsOnWall AndAlso Not S(i).IsFieldSurcharge Then
                            SH_Piece = SH_StripLoad(S(i), MyN, Ptmp, v, IsSurface, ST, MyW, DS, UseRigidityEquations, S(i).CutOffAboveElevation, P3, IgnoreSide)
                            SH = SH_Piece
                            SH_Sum = SH_Sum + SH * LF
                        End If
                    Else
                        If S(i).IsActive(MyN) And Not S(i).IsOnWall AndAlso Not S(i).IsFieldSurcharge Then
                            ' With a right wall, IgnoreSide is not passed, and surcharges tied to
                            ' a wall take the stage from DS.Stages(MyN) instead of ST.
                            If S(i).WallIndex <= 0 Then
                                SH_Piece = SH_StripLoad(S(i), MyN, Ptmp, v, IsSurface, ST, MyW, DS, UseRigidityEquations, S(i).CutOffAboveElevation, P3)
                            Else
                                SH_Piece = SH_StripLoad(S(i), MyN, Ptmp, v, IsSurface, DS.Stages(MyN), MyW, DS, UseRigidityEquations, S(i).CutOffAboveElevation, P3)
                            End If
                            SH = SH_Piece
                            SH_Sum = SH_Sum + SH * LF
                        End If
                    End If
                Next i
            Catch ex As Exception
            End Try
            Calculate_SH_StripLoads_AtPoint = SH_Sum
        End Function

    End Class


End Module
