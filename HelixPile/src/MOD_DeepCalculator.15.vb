' Computes soil stresses that surcharge strip loads cause in an excavation wall model.
' Calculate_SZ_StripLoads_AtPoint filters the surcharges of a stage and adds up their factored
' vertical stress at one point. For each surcharge it calls SZ_StripLoad, which cuts the strip
' into 50 trapezoidal pieces that run along the ground, along a straight buried line or along a
' vertical line. DZ_StripLoad reduces each piece to a resultant line load at the piece's centroid
' and passes it to SZ_LineLoad. SH_LineLoad gives the horizontal stress from one line load, using
' a surface formula, a formula normalized by wall height, a buried-load formula with an image
' point, or a separate routine.
Imports DeepEX
Imports DeepExLink
Imports HelixPile.MOD_3D_Project
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports OpenTK.Input
Imports SAP2000v1
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Text.RegularExpressions

Partial Module MOD_DeepCalculator


    Partial Public Class DeepCalculatorSimple


        ''' <summary>
        ''' Returns the summed, factored vertical stress at (x, z) from the surcharges active at
        ''' stage MyN; y is not read. qPermCalculated is only added to, never reset, so the caller
        ''' sets its starting value and it gains the factored share of permanent load types.
        ''' </summary>
        Public Shared Function Calculate_SZ_StripLoads_AtPoint(ByRef MyN As Integer,
                                    ByRef S As List(Of SurchargeCalculations.Surcharge),
                                    ByRef x As Double,
                                    ByRef y As Double,
                                    ByRef z As Double,
                                    ByRef v As Double,
                                    ByRef ST As StageListHelpers.StageSettings,
                                    ByRef MyW As WallAnalysis.WallSolver,
                                    ByRef DS As SummaryTableBuilder.DesignSection,
                                    ByRef qPermCalculated As Double,
                                    ByRef IncludeFieldSurchargesB As Boolean,
                                    ByRef sc As SoilCodeDefaults.SoilCodeCase,
                                    ByRef P3 As CountryLookup.ProjectModel) As Double
            Calculate_SZ_StripLoads_AtPoint = 0
            Dim SumS, s_z As Double
            SumS = 0
            ' An empty list returns 0 and leaves qPermCalculated as it was.
            If S.Count = 0 Then Exit Function
            Dim P As GraphDrawing2.DataPoint
            Dim s_LoadMultiplier, s_RedFactor As Double
            ' The point's Y holds the elevation z, the same (X, Z) layout that surcharge and
            ' ground coordinates use.
            P.X = x
            P.Y = z
            Try
                For i As Integer = 0 To S.Count - 1
                    'load factors
                    SoilCodeDefaults.SetSoilCaseLoadFactors(S(i).Type, sc, s_LoadMultiplier, s_RedFactor, False, False)
                    'exclude field surcharges
                    If IncludeFieldSurchargesB OrElse Not (S(i).IsSurface And S(i).IsFieldSurcharge) Then

                        ' Without a right wall, every surcharge uses stage settings ST. With one,
                        ' surcharges tied to a wall (WallIndex above 0) take their ground profile
                        ' from the section's own stage DS.Stages(MyN).
                        If Not DS.UseRightWall Then
                            If S(i).IsActive(MyN) And Not S(i).IsOnWall Then
                                s_z = SZ_StripLoad(S(i), MyN, P, v, S(i).IsSurface, ST, MyW, P3)
                                SumS = SumS + s_z * s_LoadMultiplier
                                'capture permanent surcharges here
                                If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(S(i).Type) Then
                                    qPermCalculated = qPermCalculated + s_z * s_LoadMultiplier
                                End If
                            End If
                        Else
                            If S(i).IsActive(MyN) And Not S(i).IsOnWall Then
                                If S(i).WallIndex <= 0 Then
                                    s_z = SZ_StripLoad(S(i), MyN, P, v, S(i).IsSurface, ST, MyW, P3)
                                Else
                                    s_z = SZ_StripLoad(S(i), MyN, P, v, S(i).IsSurface, DS.Stages(MyN), MyW, P3)
                                End If
                                SumS = SumS + s_z * s_LoadMultiplier
                                'capture permanent surcharges here
                                If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(S(i).Type) Then
                                    qPermCalculated = qPermCalculated + s_z * s_LoadMultiplier
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            ' If a surcharge throws, the empty catch ends the loop and the sum gathered so far is
            ' returned, so any later surcharges add nothing.
            Calculate_SZ_StripLoads_AtPoint = SumS
        End Function


        ''' <summary>
        ''' Finds the vertical stress at P from one surcharge by cutting it into NDiv pieces and
        ''' adding each piece's line-load effect. Endpoints come from GetX/GetZ and intensities from
        ''' GetStageX/GetStageZ, interpolated linearly between the ends. Any exception gives 0.
        ''' </summary>
        Public Shared Function SZ_StripLoad(ByRef MyS As SurchargeCalculations.Surcharge, ByVal MyN As Integer, ByVal P As GraphDrawing2.DataPoint, ByVal v As Double, ByVal IsSurface As Boolean,
                                            ByRef MyST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef P3 As CountryLookup.ProjectModel) As Double
            Dim P1, P2, q1, q2 As GraphDrawing2.DataPoint
            Dim xi As Double
            Dim zi, dQx, dQz, Lx, Lz, dZdX As Double
            ' Each piece costs one DZ_StripLoad call; for example, a 5 m strip gives 0.1 m pieces.
            Dim NDiv As Integer = 50
            Dim dStep, ySurf As Double
            SZ_StripLoad = 0
            Lx = MyS.GetX(1) - MyS.GetX(0)
            Lz = MyS.GetZ(1, MyN) - MyS.GetZ(0, MyN)
            Try
                ' A surcharge on the wall contributes nothing here.
                If Not MyS.IsOnWall Then
                    If MyS.IsSurface Then
                        dStep = Lx / NDiv
                        P1.X = MyS.GetX(0)
                        P1.Y = MyS.GetZ(0, MyN)
                        q1.X = MyS.GetStageX(0, MyN)
                        q1.Y = MyS.GetStageZ(0, MyN)
                        ' A zero-width surface strip has no pieces to integrate, so it returns 0.
                        If Lx = 0 Then
                            SZ_StripLoad = 0
                            Exit Try
                        End If
                        Try
                            ' This is the change in intensity per metre of x, so the intensity at
                            ' x is GetStageZ(0) + dQz*(x - x0). For example, 10 rising to 20 over
                            ' 5 m gives dQz = 2 and 14 at 2 m.
                            dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / Lx
                        Catch ex As Exception
                            dQx = 0
                        End Try
                        Try
                            dQz = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / Lx
                        Catch ex As Exception
                            dQz = 0
                        End Try
                        'point directly on the loaded surface
                        If P.Y = ModMain.Y_Surface(MyN, P.X, MyST) And P.X >= P1.X And P.X <= MyS.GetX(1) Then
                            SZ_StripLoad = dQz * (P.X - P1.X) + MyS.GetStageZ(0, MyN)
                            Exit Try
                        End If
                        ' Both ends of each piece are read again from Y_Surface, so the load
                        ' follows sloping ground even though the strip ends only fix x.
                        For xi = MyS.GetX(0) + dStep To MyS.GetX(1) Step dStep
                            P1.X = xi - dStep
                            P1.Y = ModMain.Y_Surface(MyN, xi - dStep, MyST)
                            P2.X = xi
                            P2.Y = ModMain.Y_Surface(MyN, xi, MyST)
                            q2.X = MyS.GetStageX(0, MyN) + dQx * (xi - MyS.GetX(0))
                            q2.Y = MyS.GetStageZ(0, MyN) + dQz * (xi - MyS.GetX(0))
                            SZ_StripLoad = SZ_StripLoad + DZ_StripLoad(q1, q2, P1, P2, P, v, IsSurface)
                            ' Passing q2 on to q1 makes neighbouring pieces share the intensity at
                            ' their joint, which gives a piecewise trapezoidal load.
                            q1 = q2
                        Next
                    Else
                        ' A buried load line that is not vertical; its elevation changes linearly
                        ' with x at slope dZdX.
                        If MyS.GetX(0) <> MyS.GetX(1) Then
                            dStep = Lx / NDiv
                            P1.X = MyS.GetX(0)
                            P1.Y = MyS.GetZ(0, MyN)
                            q1.X = MyS.GetStageX(0, MyN)
                            q1.Y = MyS.GetStageZ(0, MyN)
                            Try
                                dZdX = (MyS.GetZ(1, MyN) - MyS.GetZ(0, MyN)) / Lx
                            Catch ex As Exception
                                dZdX = 0
                            End Try
                            Try
                                dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / Lx
                            Catch ex As Exception
                                dQx = 0
                            End Try
                            Try
                                dQz = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / Lx
                            Catch ex As Exception
                                dQz = 0
                            End Try
                            'point directly on the load line
                            If P.X >= P1.X And P.X <= MyS.GetX(1) AndAlso P.Y = P1.Y + dZdX * (P.X - P1.X) Then
                                SZ_StripLoad = dQz * (P.X - P1.X) + MyS.GetStageZ(0, MyN)
                                Exit Try
                            End If
                            For xi = MyS.GetX(0) + dStep To MyS.GetX(1) Step dStep
                                P2.X = xi
                                ySurf = ModMain.Y_Surface(MyN, xi, MyST)
                                P2.Y = MyS.GetZ(0, MyN) + dZdX * (xi - MyS.GetX(0))
                                ' An end above the ground carries no load, so a piece that crosses
                                ' the surface becomes a triangle rising from zero. An end exactly
                                ' on the ground marks this piece, and later ones, as surface loads
                                ' until a buried end clears the flag.
                                If P2.Y > ySurf Then
                                    q2.X = 0
                                    q2.Y = 0
                                ElseIf P2.Y = ySurf Then
                                    q2.X = MyS.GetStageX(0, MyN) + dQx * (xi - MyS.GetX(0))
                                    q2.Y = MyS.GetStageZ(0, MyN) + dQz * (xi - MyS.GetX(0))
                                    IsSurface = True
                                Else
                                    q2.X = MyS.GetStageX(0, MyN) + dQx * (xi - MyS.GetX(0))
                                    q2.Y = MyS.GetStageZ(0, MyN) + dQz * (xi - MyS.GetX(0))
                                    IsSurface = False
                                End If
                                SZ_StripLoad = SZ_StripLoad + DZ_StripLoad(q1, q2, P1, P2, P, v, IsSurface)
                                P1 = P2
                                q1 = q2
                            Next
                        Else
                            ' Vertical load line: the pieces step in z instead of x, and a
                            ' negative Lz makes the loop step downward.
                            dStep = Lz / NDiv
                            If Lz = 0 Then
                                SZ_StripLoad = 0
                                Exit Try
                            End If
                            P1.X = MyS.GetX(0)
                            P1.Y = MyS.GetZ(0, MyN)
                            q1.X = MyS.GetStageX(0, MyN)
                            q1.Y = MyS.GetStageZ(0, MyN)
                            Try
                                dQx = (MyS.GetStageX(1, MyN) - MyS.GetStageX(0, MyN)) / Lz
                            Catch ex As Exception
                                dQx = 0
                            End Try
                            Try
                                dQz = (MyS.GetStageZ(1, MyN) - MyS.GetStageZ(0, MyN)) / Lz
                            Catch ex As Exception
                                dQz = 0
                            End Try
                            ' A piece counts only when its far end is at or below the ground. P1
                            ' and q1 still move forward, so a skipped piece does not stretch the
                            ' next one.
                            For zi = MyS.GetZ(0, MyN) + dStep To MyS.GetZ(1, MyN) Step dStep
                                P2.X = P1.X
                                P2.Y = zi
                                ySurf = ModMain.Y_Surface(MyN, P2.X, MyST)
                                If Not (ySurf < P2.Y) Then
                                    q2.X = MyS.GetStageX(0, MyN) + dQx * (zi - MyS.GetZ(0, MyN))
                                    q2.Y = MyS.GetStageZ(0, MyN) + dQz * (zi - MyS.GetZ(0, MyN))
                                    SZ_StripLoad = SZ_StripLoad + DZ_StripLoad(q1, q2, P1, P2, P, v, IsSurface)
                                End If
                                P1 = P2
                                q1 = q2
                            Next
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any exception in the calculation makes this surcharge contribute 0.
                SZ_StripLoad = 0
            End Try
        End Function


        ''' <summary>
        ''' Replaces one trapezoidal piece by its resultant forces and applies them as a line load
        ''' at the piece's centroid.
        ''' </summary>
        Public Shared Function DZ_StripLoad(ByVal q1 As GraphDrawing2.DataPoint, ByVal q2 As GraphDrawing2.DataPoint, ByVal P1 As GraphDrawing2.DataPoint, ByVal P2 As GraphDrawing2.DataPoint,
                                            ByVal P As GraphDrawing2.DataPoint, ByVal v As Double, ByVal IsSurface As Boolean) As Double
            DZ_StripLoad = 0
            Try
                Dim xc, zc, Qx, Qz, DX, DZ, dZs As Double
                Dim dXs As Double = P2.X - P1.X
                dZs = P2.Y - P1.Y
                ' L is the length along the slope, so a sloped piece carries more total load than
                ' its horizontal projection would.
                Dim L As Double = (dXs ^ 2 + dZs ^ 2) ^ 0.5
                Qx = (q1.X + q2.X) * L / 2
                Qz = (q1.Y + q2.Y) * L / 2
                ' A zero resultant has no weighted centroid, so the midpoint is used, which also
                ' avoids dividing by zero.
                If Qx = 0 Then
                    xc = (P1.X + P2.X) / 2
                Else
                    ' This reduces to P1.X + dXs*(q1 + 2*q2)/(3*(q1 + q2)), weighted by the
                    ' horizontal intensities. For example, q1 = 0 and q2 = 10 put it two thirds of
                    ' the way along, and equal intensities put it at the middle.
                    xc = P1.X + (q1.X / Qx * dXs / 2 + (q2.X - q1.X) / Qx * dXs / 3) * L
                End If
                If Qz = 0 Then
                    zc = (P1.Y + P2.Y) / 2
                Else
                    ' zc uses the same trapezoid centroid, but weighted by the vertical
                    ' intensities along dZs.
                    zc = P1.Y + (q1.Y / Qz * dZs / 2 + (q2.Y - q1.Y) / Qz * dZs / 3) * L
                End If
                ' Absolute offsets give the line-load formula distances that do not depend on
                ' which side of the load P lies.
                DZ = Math.Abs(zc - P.Y)
                DX = Math.Abs(P.X - xc)
                DZ_StripLoad = SZ_LineLoad(Qx, Qz, v, DZ, DX, IsSurface)
            Catch ex As Exception
                DZ_StripLoad = 0
            End Try
        End Function


        'Harr's method, Transform the integration into [1-1/T^2]^0.5 based on Carothers (1920), with a formulation by BS (also in Poulos and Davis 1974)
        'Advantage: avoids numerical calculations in semi-infinite space
        'source: Borielespie (1945), Carothers (1920), See also Harr (1966)
        Shared Function SH_LineLoad(ByVal MyPX As Double, ByVal MyPZ As Double, ByVal v As Double, ByVal DZ As Double, ByVal DX As Double, ByVal IsSurface As Boolean,
                                        ByRef d As Double, ByVal Hwall As Double, ByRef UseHwallEquationB As Boolean,
                                        ByRef OptEquationApproach As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            ' Returns the horizontal stress at offset DX and depth DZ from a line load with
            ' vertical part MyPZ and horizontal part MyPX. An OptEquationApproach above 0 forces a
            ' formula; 0 or below chooses one from IsSurface and UseHwallEquationB. MyI is not
            ' read.
            SH_LineLoad = 0
            If OptEquationApproach > 0 Then

                ' Values above 4 match no case and fall through to the default choice below.
                Select Case OptEquationApproach
                    Case 1
                        GoTo EquationBorielespieCarothers
                    Case 2, 4
                        GoTo EquationSurfaceHwall
                    Case 3
                        ' Under approach 3, a point above the load or with no offset gets 0 from
                        ' the vertical part, but the horizontal part is still added at Skip2.
                        If DZ >= 0 And DX > 0 Then
                            SH_LineLoad = SH_LineLoad_ChinaDB33_T1008_2014(MyPZ, v, DZ, DX, IsSurface, d, Hwall, 2)
                        End If
                        GoTo Skip2
                End Select

            End If
            ' Default choice: a buried load uses Harr's formula, and a surface load uses the Hwall
            ' form when UseHwallEquationB is set, otherwise the Carothers form.
            If Not IsSurface Then 'with surface strip loads,eq below is invalid, (d->inf)
                GoTo EquationHarr
            End If
            If UseHwallEquationB Then
                GoTo EquationSurfaceHwall
            End If
EquationBorielespieCarothers:
            Dim R, A As Double
            'Borielespie,1945, Carothers,1920  (only for surface loads)
            'Source: Deep Excavations Lecture 7, Prof. Sam Helwany
            R = (DX ^ 2 + DZ ^ 2) ^ 2
            ' For example, MyPZ = 10 and DX = DZ = 1 give R = 4 and 20/(4π) ≈ 1.59.
            SH_LineLoad = 2 * MyPZ * DX ^ 2 * DZ / (Math.PI * R)
            GoTo Skip2
EquationSurfaceHwall:
            Dim DX1, DZ1 As Double
            ' Hwall is passed ByVal, so replacing a non-positive height with 1 affects this call
            ' only.
            If Hwall <= 0 Then Hwall = 1
            'dimensionless parameters
            DX1 = Math.Max(Math.Abs(DX / Hwall), 0)
            DZ1 = Math.Max((DZ / Hwall), 0)
            ' At m = 0.4 and n = 0.5 both branches give about 0.60·MyPZ/Hwall, so the switch at
            ' 0.4 is nearly continuous.
            If DX1 <= 0.4 Then
                'notice: the table in Helwany book is wrong
                SH_LineLoad = 0.203 * MyPZ / Hwall * DZ1 / (0.16 + DZ1 ^ 2) ^ 2
            Else
                SH_LineLoad = 1.28 * MyPZ / Hwall * (DZ1 * DX1 ^ 2) / (DX1 ^ 2 + DZ1 ^ 2) ^ 2
            End If
            GoTo Skip2
EquationHarr:
            Dim r1, r2, DZz, f1, f2 As Double
            ' A depends only on Poisson's ratio; for example, v = 0.3 gives A ≈ 2.33.
            A = (1 - v) / v
            r1 = Math.Sqrt(DX ^ 2 + DZ ^ 2)
            ' d is the load's depth below the surface and DZz is the point's depth. r1 is the
            ' distance to the load and r2 the distance to its mirror image d above the surface.
            DZz = DZ + d
            r2 = Math.Sqrt(DX ^ 2 + (d + DZz) ^ 2)
            f1 = (DZz - d) * DX ^ 2 / (r1 ^ 4) + ((DZz + d) * (DX ^ 2 + 2 * d ^ 2) - 2 * d * DX ^ 2) / (r2 ^ 4) + (8 * d * DZz * (d + DZz) * DX ^ 2) / (r2 ^ 6)
            f1 = f1 * (A + 1) / (2 * A)
            f2 = (-(DZz - d) / (r1 ^ 2) + (DZz + 3 * d) / (r2 ^ 2) + (4 * DZz * DX ^ 2 / (r2 ^ 4))) * (A - 1) / (4 * A)
            SH_LineLoad = MyPZ / Math.PI * (f1 + f2)
Skip2:
            'the horizontal part of Z load
            If MyPX <> 0 Then
                If IsSurface Then
                    R = (DX ^ 2 + DZ ^ 2) ^ 2
                    ' R is recalculated because the Hwall and approach 3 paths never set it.
                    SH_LineLoad = SH_LineLoad + 2 * MyPX * DX ^ 3 / (Math.PI * R)
                Else
                    ' Locals start at 0, so r2 is still 0 only when the Harr branch did not run,
                    ' and the geometry has to be built here.
                    If r2 = 0 Then
                        A = (1 - v) / v
                        r1 = Math.Sqrt(DX ^ 2 + DZ ^ 2)
                        DZz = DZ + d
                        r2 = Math.Sqrt(DX ^ 2 + (d + DZz) ^ 2)
                    End If
                    ' The positive-distance check keeps the r2 divisions from dividing by zero.
                    If r2 > 0 Then
                        f1 = (DX ^ 2 / (r1 ^ 4)) + (DX ^ 2 + 8 * d * DZz + 6 * d ^ 2) / (r2 ^ 4) + 8 * d * DZz * (d + DZz) ^ 2 / (r2 ^ 6)
                        f1 = f1 * (A + 1) / (2 * A)
                        f2 = (1 / (r1 ^ 2) + 3 / (r2 ^ 2) - (4 * DZz) * (d + DZz) / (r2 ^ 4)) * (A - 1) / (4 * A)
                        SH_LineLoad = SH_LineLoad + MyPX * DX / Math.PI * (f1 + f2)
                    End If
                End If
            End If
        End Function

    End Class

End Module
