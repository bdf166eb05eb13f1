' Estimates the extra soil stresses a footing load puts on a wall model and adds them to the
' wall's per-node surcharge tables. IntegrateFootingLoad_SZ spreads a footing's stage load over a
' grid of equal point loads and sums point-load solutions for vertical stress at one point.
' Point_Load_Sx_3D_DB33 and Point_Load_Sx_3D_AREMA give horizontal stress from one vertical point
' load, with all offsets scaled by a height H. Calculate_Footing_Sx_Wall calls Footing_Sx per wall
' node, either at one wall point or averaged over sample points across the support spacing. It
' then clamps signs, drops inactive springs and NaN values, and accumulates into MyW.SurchargeK
' and MyW.SurchargeL for stage MyN.
Imports HelixPile.MOD_StageClass
Imports DeepExLink

Partial Module MOD_DeepCalculator


    '**********************************  DeepCalculatorsimple (simplified version of the full calculator) *************************************

    Partial Class DeepCalculatorSimple
        'for sx calclations.

        'purpose of the function: integrate point loads over buried footing:
        Public Shared Function IntegrateFootingLoad_SZ(ByRef F As FootingModule.Footing, ByRef MyN As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver,
                                                    ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef v As Double,
                                                    ByRef THETArad As Double,
                                                    ByRef P3 As CountryLookup.ProjectModel) As Double
            'integrates point loads over footing area
            Dim r As Double
            ' Result is the vertical stress change at (X, Y, Z). When the sum comes out NaN the
            ' function result is never assigned, so VB returns its default of 0.
            Dim Nx As Integer
            Dim Ny As Integer

            ' Cell count along X is the larger of BaseWidthX / DepthX and Eccentricity2, rounded
            ' by CInt (halves go to even), and at least 1. Example: BaseWidthX = 3, DepthX = 1,
            ' Eccentricity2 = 2 gives Nx = 3, so each cell is 1 wide.
            Nx = CInt(Math.Max(F.BaseWidthX / F.DepthX, F.Eccentricity2)) 'maximum length of spacing is Foundation Width, adjust accordingly.
            Nx = Math.Max(Nx, 1)
            Ny = CInt(Math.Max(F.BaseWidthY / F.DepthY, F.Eccentricity2)) 'maximum length of spacing is Foundation Width, adjust accordingly.
            Ny = Math.Max(Ny, 1)
            Dim ix As Integer
            Dim iy As Integer
            Dim MyAvg As Double
            Dim OrgY As Double
            Dim integrationImageBeyondEndOfFooting As Double
            Dim DeltaX As Double
            Dim DeltaY As Double
            Dim ApppliedPressureArea As Double
            Dim MyP As Double
            Dim MyX As Double
            Dim MyY As Double

            DeltaX = F.BaseWidthX / Nx 'dx apart of identical loads.
            DeltaY = F.BaseWidthY / Ny 'dy apart of identical loads.
            integrationImageBeyondEndOfFooting = DeltaX * DeltaY 'area of each integration cell.
            ApppliedPressureArea = F.BaseWidthX * F.BaseWidthY 'total area of footing.
            ' Every cell carries the same share of F.Pressures(CInt(MyN)), so the Nx*Ny shares add
            ' back to the full entry. Example: a 3 by 2 footing with Nx = 3 and Ny = 2 has cell
            ' area 1 and total area 6, so MyP is one sixth of the entry.
            MyP = F.Pressures(CInt(MyN)) * integrationImageBeyondEndOfFooting / ApppliedPressureArea 'load share of each integration cell.

            'calculate for a surface load. check areas.
            If Z = F.BaseElevation Then
                'foundation is on surface.
                Dim X1(3) As Double
                Dim Y1(3) As Double
                Dim AngleRAD As Double
                Dim XX() As Double = Nothing
                ' When the stress point lies exactly at base level, no point-load sum is done.
                ' Instead the four corners are built counter-clockwise from the lower-left corner
                ' and then turned by THETA degrees about the footing centre.
                X1(0) = F.CenterX - F.BaseWidthX / 2
                Y1(0) = F.CenterY - F.BaseWidthY / 2
                X1(1) = X1(0) + F.BaseWidthX
                Y1(1) = Y1(0)
                X1(2) = X1(1)
                Y1(2) = F.CenterY + F.BaseWidthY / 2
                X1(3) = X1(0)
                Y1(3) = Y1(2)
                'rotate foundation to 2D view.
                If F.THETA <> 0 Then
                    AngleRAD = F.THETA * Math.PI / 180
                    Rotate_CoordinatesMult(X1, Y1, F.CenterX, F.CenterY, AngleRAD) 'rotates coordinates to account for rotation.
                End If
                'now find open points at current X.
                If Inter_ClosedPath_MultiYatX(X1, Y1, XX, X, Y <> 0) = True Then
                    ' Inter_ClosedPath_MultiYatX fills XX with the Y crossings of the outline at
                    ' X. The point counts as under the footing when Y lies between the first and
                    ' last crossing, in either order.
                    If Y <= Math.Max(XX(0), XX(XX.GetUpperBound(0))) And Y >= Math.Min(XX(0), XX(XX.GetUpperBound(0))) Then
                        ' Under the footing the stress is the load entry divided by the plan area,
                        ' i.e. the average contact pressure; outside it is 0.
                        r = F.Pressures(CInt(MyN)) / (F.BaseWidthX * F.BaseWidthY)
                    Else
                        r = 0
                    End If
                Else
                    r = 0
                End If
            Else
                ' Below base level every cell centre acts as a point load, and each cell's
                ' contribution is added to r.
                For ix = 0 To Nx - 1
                    For iy = 0 To Ny - 1
                        ' Cell centres start half a cell in from the lower-left edge. Example:
                        ' CenterX = 0, BaseWidthX = 3, Nx = 3 gives MyX = -1, 0, 1.
                        MyX = F.CenterX - F.BaseWidthX / 2 + DeltaX * ix + 0.5 * DeltaX
                        MyY = F.CenterY - F.BaseWidthY / 2 + DeltaY * iy + 0.5 * DeltaY
                        ' The centre is turned about the footing centre by the footing angle,
                        ' converted from degrees, plus the extra THETArad.
                        If F.THETA * Math.PI / 180 + THETArad <> 0 Then  ' rotation needs to be in radians 
                            Rotate_Coordinates(MyX, MyY, F.CenterX, F.CenterY, F.THETA * Math.PI / 180 + THETArad) 'rotates coordinates to account for rotation.
                        End If
                        If F.IsSurface = True Then
                            r = r + Point_Load_Boussinesq_Sz_3D(MyP, MyX, MyY, F.BaseElevation, X, Y, Z, v, THETArad) 'the vertical stress is calculated.
                        Else
                            ' OrgY is the ground-surface elevation at the footing centre for stage
                            ' MyN.
                            OrgY = ModMain.Y_Surface(MyN, F.CenterX, ST)
                            ' A base above the ground line sets r to 0 outright rather than adding
                            ' to it.
                            If F.BaseElevation > OrgY Then
                                r = 0
                            Else
                                If F.BaseElevation = OrgY Then
                                    r = r + Point_Load_Boussinesq_Sz_3D(MyP, MyX, MyY, F.BaseElevation, X, Y, Z, v, THETArad) 'the vertical stress is calculated.
                                End If
                                If F.BaseElevation < OrgY Then
                                    ' A base below ground uses the Mindlin solution, which also
                                    ' takes OrgY so the load's depth below the surface enters the
                                    ' result.
                                    r = r + Point_Load_Mindlin_Sz_3D(MyP, OrgY, MyX, MyY, F.BaseElevation, X, Y, Z, v, THETArad) 'the vertical stress is calculated.
                                End If
                            End If
                        End If
                    Next iy
                Next ix
            End If

            ' The NaN test goes by the string form of r.
            If r.ToString <> "NaN" Then
                IntegrateFootingLoad_SZ = r    'total change in vertical stress caused by the footing is calculated.
            End If

        End Function
        ''' <summary>
        ''' Applies the formula only when zC &lt;= zL; otherwise r stays 0. Offsets in x, y and
        ''' vertical are each divided by H. The function declares no return type, so it hands back
        ''' the Double as an Object.
        ''' </summary>
        Public Shared Function Point_Load_Sx_3D_DB33(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double,
                                                    ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByRef H As Double,
                                                    ByRef THETArad As Double)
            'EQN from Duncan & Buchignani (33).
            'This equation accounts for 3D, but determines the load at line between two wells.  AREMA works better to reduce
            'horizontal load with horizontal distance, but looses a bit if dH is large. 

            Dim r As Double
            If zC <= zL Then
                'point C is above L.
                Dim chi As Double
                Dim psi As Double
                Dim rho As Double
                Dim RXY As Double
                RXY = Math.Abs(xC - xL)
                Dim Ryy As Double
                Ryy = Math.Abs(yC - yL)
                Dim RTot As Double
                ' r first holds the vertical distance between load and point before it is reused
                ' for the result.
                r = Math.Abs(zL - zC)
                chi = RXY / H
                psi = Ryy / H
                rho = r / H
                ' Example: Py = 10, H = 1, x offset 1, y offset 0, vertical offset 1 gives chi =
                ' 1, psi = 0, rho = 1, so r = 30/(2π) × 1/2^2.5 ≈ 4.775 × 0.177 ≈ 0.844. The y
                ' offset only appears in the denominator, so it can only lower the stress.
                r = 3 * Py / (2 * Math.PI * H ^ 2) * (chi ^ 2 * rho / (chi ^ 2 + rho ^ 2 + psi ^ 2) ^ (5 / 2))
            End If
            Point_Load_Sx_3D_DB33 = r
        End Function

        ''' <summary>
        ''' Takes the same inputs as the DB33 form and also returns 0 when zC &gt; zL. The x-offset
        ''' ratio chi picks one of two closed forms, and an angular factor then reduces the result
        ''' for points offset in Y.
        ''' </summary>
        Public Shared Function Point_Load_Sx_3D_AREMA(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double,
                                                    ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByRef H As Double,
                                                    ByRef THETArad As Double) As Double
            'r calculates theoretical horizontal stress from vertical load component.

            'notes: z is down + 
            'x is to the right +.

            'Variables:
            'Py: applied point load kN.
            'xL: coordinate x of load.
            'zL: coordinate z of load (positive down).
            'xC: coordinate x of stress point.
            'zC: coordinate z of stress point (positive down).
            'r: resultant stress (+push on paralell walls).
            'THETA: angle between walls. 0 is paralell walls.

            Dim r As Double
            If zC <= zL Then
                'point C is above L.
                Dim chi As Double
                Dim rho As Double
                Dim RXY As Double
                RXY = Math.Abs(xC - xL)
                Dim RYY As Double
                RYY = Math.Abs(yC - yL)

                Dim RTot As Double
                r = Math.Abs(zL - zC)
                chi = RXY / H
                rho = r / H
                ' Above chi = 0.4 the stress depends on chi. At or below it chi drops out and 0.16
                ' (0.4 squared) stands in for chi squared. The coefficient 0.28 is about 1.77 ×
                ' 0.16, so the two branches nearly meet at chi = 0.4.
                If chi > 0.4 Then
                    ' Example: Py = 10, H = 1, chi = 1, rho = 1 gives 1.77 × 10 × 1 / 2^3 ≈ 2.21.
                    r = 1.77 * (Py / (H ^ 2)) * (chi ^ 2 * rho ^ 2) / (chi ^ 2 + rho ^ 2) ^ 3
                Else
                    r = 0.28 * (Py / (H ^ 2)) * (rho ^ 2) / (0.16 + rho ^ 2) ^ 3
                End If
                Dim phi As Double = 0
                ' phi is the plan angle of the offset measured from the X direction. With RXY = 0
                ' it stays 0, which avoids a division by zero and applies no reduction.
                If RXY > 0 Then
                    phi = Math.Atan(RYY / RXY)
                End If
                ' The factor is cos²(1.1 phi). For RYY = RXY, phi = π/4 and cos(0.864)² ≈ 0.42, so
                ' the 2.21 above becomes about 0.93.
                r = r * (Math.Cos(1.1 * phi) * Math.Cos(1.1 * phi))
            End If

            Point_Load_Sx_3D_AREMA = r

        End Function
        ''' <summary>
        ''' For stage MyN, finds the horizontal footing stress at nodes 0..NodeCount for the two
        ''' sides held in SxI and SxJ. Results are added to what MyW.SurchargeK and MyW.SurchargeL
        ''' already hold, so several footings can be run in turn. MyScratch may be Nothing, and
        ''' messages are then dropped.
        ''' </summary>
        Public Shared Sub Calculate_Footing_Sx_Wall(ByRef F As FootingModule.Footing, ByVal MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef IgnoreSigns As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByVal MyLF As Double, ByRef MyScratch As FileUtilities.LogFile, ByRef P3 As CountryLookup.ProjectModel)
            Dim SxI(MyW.NodeCount) As Double
            Dim SxJ(MyW.NodeCount) As Double
            Dim sgn As Double 'find general sign and position of wall.
            Dim posV As Double
            Dim posH As Double
            Dim ix As Integer
            Dim ix1 As Integer
            Dim y As Integer
            Dim Sxl1 As Double
            Dim Sxl2 As Double
            Dim YY() As Double
            Dim XX()
            Dim ZZ() As Double
            Dim dX As Double
            Dim dY As Double
            Dim hLine As Double
            Dim MyS As Double
            Dim Sm1 As Double
            Dim Sm2 As Double
            Dim ErrText As String
            ' The angle from DS, converted to radians, goes to every Footing_Sx call and also sets
            ' the direction of the averaging line.
            Dim WallAngle As Double = DS.AngleFromY * Math.PI / 180
            Dim SupressMindlinWarning As Boolean
            ' A stage number past the end of IsActive maps to its last entry, so later stages
            ' reuse the last AverageLoad and Pressures settings.
            Dim MyIndex As Integer = Math.Min(F.IsActive.GetUpperBound(0), MyN) 'finds the current value to index is active.  Stage is dependent.
            Dim WallDepthAtPileLocationX As Double
            Dim WallDepthAtPileLocationY As Double

            WallDepthAtPileLocationY = MyW.RES.Y

            ' The non-averaged case computes stress only at the wall point (posH,
            ' WallDepthAtPileLocationY).
            If F.AverageLoad(MyIndex) = False Then
                'non-averaged load.

                If MyW.RES.Thickness = 0 Then
                    ' sgn = 1 when the footing centre is at or left of the wall X, and -1
                    ' otherwise. posH is the wall X in both cases. sgn later chooses which stress
                    ' sign is kept and which spring sets are tested.
                    If F.CenterX <= MyW.RES.X Then
                        sgn = 1
                        posH = MyW.RES.X
                    Else
                        sgn = -1
                        posH = MyW.RES.X
                    End If
                Else
                    Dim VV As New DeepExLink.Vertex
                    ' With nonzero Thickness, the side test uses the X of the point returned by
                    ' F.GetTransformedCoordinates instead of the footing centre.
                    If F.GetTransformedCoordinates(MyW.RES.X, MyW.YCoordinate, DEG(MyW.RES.Thickness)).X <= MyW.RES.X Then
                        sgn = 1
                        posH = MyW.RES.X
                        WallDepthAtPileLocationY = MyW.RES.Y
                    Else
                        sgn = -1
                        posH = MyW.RES.X
                        WallDepthAtPileLocationY = MyW.RES.Y
                    End If
                End If

                For ix = 0 To MyW.NodeCount
                    Sxl1 = 0
                    ' Any exception from Footing_Sx gives zero stress at this node instead of
                    ' stopping the loop.
                    Try
                        Footing_Sx(F, MyN, ST, posH, WallDepthAtPileLocationY, MyW.RES.EL(ix), Sxl1, CInt(sgn), MyW, MyW.PressureAu(ix), WallAngle, MyLF, SupressMindlinWarning, DS, P3)
                    Catch ex As Exception
                        Sxl1 = 0
                    End Try
                    ' Unless IgnoreSigns is set, stress against sgn is cut: sgn = 1 keeps only
                    ' values >= 0, and sgn = -1 keeps only values <= 0.
                    If IgnoreSigns = False Then
                        If sgn = 1 Then
                            Sxl1 = Math.Max(Sxl1, 0)
                        End If
                        If sgn = -1 Then
                            Sxl1 = Math.Min(Sxl1, 0)
                        End If
                    End If
                    ' A negative pressure entry is never allowed to produce positive stress.
                    If F.Pressures(MyIndex) < 0 And Sxl1 > 0 Then
                        Sxl1 = 0
                    End If

                    ' The second value uses PressureAv in place of PressureAu. When the two are
                    ' equal, the first result is reused and no call is made.
                    If MyW.PressureAu(ix) <> MyW.PressureAv(ix) Then
                        'poisson effective stress.
                        Sxl2 = 0
                        Try
                            Footing_Sx(F, MyN, ST, posH, WallDepthAtPileLocationY, MyW.RES.EL(ix), Sxl2, CInt(sgn), MyW, MyW.PressureAv(ix), WallAngle, MyLF, SupressMindlinWarning, DS, P3)
                        Catch ex As Exception
                            Sxl2 = 0
                        End Try
                        If IgnoreSigns = False Then
                            If sgn = 1 Then
                                Sxl2 = Math.Max(Sxl2, 0)
                            End If
                            If sgn = -1 Then
                                Sxl2 = Math.Min(Sxl2, 0)
                            End If
                        End If
                        If F.Pressures(MyIndex) < 0 And Sxl2 > 0 Then
                            Sxl2 = 0
                        End If
                    Else
                        Sxl2 = Sxl1
                    End If
                    SxI(ix) = Sxl1
                    SxJ(ix) = Sxl2
                Next ix
                SxI(0) = 0
                SxJ(MyW.NodeCount) = 0
            End If
            ' The averaged case samples a line through the wall point, as long as the support
            ' spacing and running at the wall angle plus 90 degrees, and averages the samples.
            If F.AverageLoad(MyIndex) = True Then
                'need to lay grid.

                If F.CenterX <= MyW.RES.X Then
                    sgn = 1
                    posH = MyW.RES.X
                Else
                    sgn = -1
                    posH = MyW.RES.X
                End If

                MyS = MyW.Spacing
                If MyScratch IsNot Nothing Then
                    MyScratch.WriteMSG("            Maximum Support Spacing: S= " & MyS)
                End If
                Dim ny As Integer
                ' ny is MyS / Depth2 + 1 rounded to an integer, and at least Eccentricity2.
                ' Example: MyS = 4, Depth2 = 1 gives ny = 5, dY = 0.8, and six offsets -2, -1.2,
                ' -0.4, 0.4, 1.2, 2, so both ends of the span are included.
                ny = MyS / F.Depth2 + 1
                ny = Math.Max(ny, F.Eccentricity2)
                ReDim YY(ny)
                ReDim XX(ny)
                ReDim ZZ(ny)
                dY = MyS / ny
                For y = 0 To ny
                    YY(y) = WallDepthAtPileLocationY + (-MyS / 2 + dY * y) * Math.Sin(WallAngle + 90 * Math.PI / 180)
                    XX(y) = posH + (-MyS / 2 + dY * y) * Math.Cos(WallAngle + 90 * Math.PI / 180)
                Next


                For ix = 0 To MyW.NodeCount
                    Sm1 = 0
                    Sm2 = 0
                    For ix1 = 0 To ny
                        ' ZZ serves as the output slot for each sample.
                        Call Footing_Sx(F, MyN, ST, XX(ix1), YY(ix1), MyW.RES.EL(ix), ZZ(ix1), CInt(sgn), MyW, MyW.PressureAu(ix), WallAngle, MyLF, SupressMindlinWarning, DS, P3)
                        If IgnoreSigns = False Then
                            If sgn = 1 Then
                                ZZ(ix1) = Math.Max(ZZ(ix1), 0)
                            End If
                            If sgn = -1 Then
                                ZZ(ix1) = Math.Min(ZZ(ix1), 0)
                            End If
                        End If
                        ' With IgnoreSigns set, only the part against sgn survives: sgn = 1 keeps
                        ' values <= 0 and sgn = -1 keeps values >= 0. The non-averaged case
                        ' instead leaves values unclamped.
                        If IgnoreSigns = True Then
                            If sgn = 1 Then
                                ZZ(ix1) = Math.Min(ZZ(ix1), 0)
                            End If
                            If sgn = -1 Then
                                ZZ(ix1) = Math.Max(ZZ(ix1), 0)
                            End If
                        End If
                        Sm1 = Sm1 + ZZ(ix1)
                    Next
                    ' The result is the plain mean over the ny + 1 samples.
                    SxI(ix) = Sm1 / (ny + 1)
                    ' When PressureAu and PressureAv differ, the PressureAv average replaces the
                    ' PressureAu one, and SxJ takes the same value as SxI in every case.
                    If MyW.PressureAu(ix) <> MyW.PressureAv(ix) Then
                        SxI(ix) = 0
                        Sm2 = 0
                        For ix1 = 0 To ny
                            Call Footing_Sx(F, MyN, ST, XX(ix1), YY(ix1), MyW.RES.EL(ix), ZZ(ix1), CInt(sgn), MyW, MyW.PressureAv(ix), WallAngle, MyLF, SupressMindlinWarning, DS, P3)
                            If IgnoreSigns = False Then
                                If sgn = 1 Then
                                    ZZ(ix1) = Math.Max(ZZ(ix1), 0)
                                End If
                                If sgn = -1 Then
                                    ZZ(ix1) = Math.Min(ZZ(ix1), 0)
                                End If
                            End If
                            If IgnoreSigns = True Then
                                If sgn = 1 Then
                                    ZZ(ix1) = Math.Min(ZZ(ix1), 0)
                                End If
                                If sgn = -1 Then
                                    ZZ(ix1) = Math.Max(ZZ(ix1), 0)
                                End If
                            End If
                            Sm2 = Sm2 + ZZ(ix1)
                        Next
                        SxI(ix) = Sm2 / (ny + 1)
                    End If
                    SxJ(ix) = SxI(ix)
                Next ix

                ' In this case the last node is zeroed on both sides, while the first node is
                ' kept.
                SxI(MyW.NodeCount) = 0
                SxJ(MyW.NodeCount) = 0
            End If


            ' With sgn = 1, active spring sets A and B gate SxI and SxJ; with sgn = -1 the passive
            ' sets do. A spring inactive at stage MyN zeroes its value.
            For ix = 0 To MyW.NodeCount
                If sgn = 1 Then
                    If MyW.ActiveSpringsA(ix).IsActive(MyN) = False Then
                        SxI(ix) = 0
                    End If
                    If MyW.ActiveSpringsB(ix).IsActive(MyN) = False Then
                        SxJ(ix) = 0
                    End If
                End If

                If sgn = -1 Then
                    If MyW.PassiveSpringsA(ix).IsActive(MyN) = False Then
                        SxI(ix) = 0
                    End If
                    If MyW.PassiveSpringsB(ix).IsActive(MyN) = False Then
                        SxJ(ix) = 0
                    End If
                End If

                ' NaN results, found through the string form, become 0 so they never reach the
                ' surcharge tables.
                ErrText = SxI(ix).ToString
                If ErrText = "NaN" Then
                    SxI(ix) = 0
                End If
                ErrText = SxJ(ix).ToString
                If ErrText = "NaN" Then
                    SxJ(ix) = 0
                End If

                MyW.SurchargeK(ix, MyN) += SxI(ix)
                MyW.SurchargeL(ix, MyN) += SxJ(ix)
            Next

            ' The flag starts False and only the Footing_Sx calls can set it. One warning is
            ' written per call of this routine, however many nodes triggered it.
            If SupressMindlinWarning = True Then
                ErrText = "Warning: Footing " & F.Name & ", is below surface and Mindlin equation is used." & vbNewLine
                ErrText = ErrText & "  load on wall is integrated by diving footing in smaller point loads. However, some of these loads" & vbNewLine
                ErrText = ErrText & "  appear to be very close to the wall and Mindlins equation appears to produce unreasonable results." & vbNewLine
                ErrText = ErrText & "  for this reason, DeepXcav has used an upper limit to the additional surcharge that is not initially included in the equation." & vbNewLine
                ErrText = ErrText & "  Please closely review the results for any theoretical inconsistencies."
                If MyScratch IsNot Nothing Then
                    MyScratch.WriteMSG(ErrText)
                End If
            End If
        End Sub


    End Class

End Module
