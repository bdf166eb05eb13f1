' Computes stresses that footing loads induce at a 3D point in the soil, with elevations
' increasing upward, so a point lies below a load when its z is smaller.
' Calc_SX3D_Footings_AtPoint sums per-footing horizontal stress over all active footings.
' Footing_Sx and Footing_Sz pick a method for each footing: a closed-form point-load kernel
' (Boussinesq when the load is at the ground surface, Mindlin when it is embedded, or an
' alternative equation chosen by the footing), a rectangular-area routine, or a grid of point
' loads through IntegrateFootingLoad. Before indexing per-stage arrays such as Pressures or
' ShearX, the stage index is clamped to the upper bound of the footing's IsActive array. Many
' routines swallow exceptions and fall back to zero.
Option Strict Off
Option Explicit On
Imports System.Math
Imports DeepExLink

Partial Module MOD_DeepCalculator

    Partial Public Class DeepCalculatorSimple
        ''' <summary>
        ''' The `Calc_SX3D_Footings_AtPoint` function is used to calculate the horizontal stress in a structure due to footing loads, considering the load factors and the footing properties. 
        ''' This function is essential for analyzing the influence of footing loads on the structure.
        ''' </summary>
        Public Shared Function Calc_SX3D_Footings_AtPoint(ByRef MyN As Integer, ByRef FT As List(Of FootingModule.Footing), ByRef ST As StageListHelpers.StageSettings, ByRef x As Double, ByRef y As Double,
                                                          ByRef z As Double, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef MyW As WallAnalysis.WallSolver,
                                                          ByRef v As Double, ByVal DR_Side As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                                          ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef UseStandardFactorB As Boolean,
                                                          ByRef StandardFactor As Double, ByRef tempWarningMindlin As Boolean, ByRef P3 As CountryLookup.ProjectModel)
            ' TempFactor and TempSXfooting are reset for each footing, and tempSX accumulates the
            ' total across footings.
            Dim TempFactor, TempSXfooting, tempSX As Double

            Dim i As Integer
            ' Any exception stops the loop, and the sum collected up to that footing is returned.
            ' With an empty FT the result is 0.
            Try
                For i = 0 To FT.Count - 1
                    TempSXfooting = 0
                    TempFactor = 1
                    ' Inactive footings add 0. The load factor receives the X of the footing
                    ' center after it is transformed with the wall coordinates and stage, so the
                    ' factor can depend on where the footing sits relative to the wall.
                    If FT(i).IsActive(MyN) Then
                        'factor     
                        TempFactor = LoadFactor_Footing(MyN, FT(i), i, DS, ST, tempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor, FT(i).ReturnTransformedCenterCoord(MyW.XCoordinate, MyW.YCoordinate, Deg(MyW.RES.Thickness), MyN).X)
                        'horizontal stress
                        TempSXfooting = Calc_SX3D_Footing_AtPoint(MyN, FT(i), ST, x, y, z, IgnoreSide, THETArad, MyW, v, TempFactor, tempWarningMindlin, DS, P3)
                    End If
                    tempSX += TempSXfooting
                Next i
            Catch ex As Exception
            End Try
            Return tempSX
        End Function

        ''' <summary>
        ''' returns footing stress at X Y Z
        ''' </summary>
        Public Shared Sub Footing_Sx(ByRef F As FootingModule.Footing, ByVal MyN1 As Integer, ByRef ST As StageListHelpers.StageSettings, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef qX As Double, ByVal xDIR As Integer,
                                     ByRef MyW As WallAnalysis.WallSolver, ByRef v As Double, ByRef THETArad As Double, ByVal MyLF As Double, ByRef tempWarningMindlin As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel)
            ' Writes the horizontal stress into qX. The order is: choose a method when the point
            ' is at or below the footing base, clamp the result to be non-negative, apply xDIR and
            ' MyLF, then add any horizontal shear effect for footings without piles. The shear
            ' effect is added even for points above the base.
            Dim tempQ As Double = 0
            Dim L As Double
            Dim tempMyN As Integer
            ' A stage past the last stored entry reuses the last one. For example, an IsActive
            ' upper bound of 3 with MyN1 = 5 gives 3. The ground lookups below still pass the
            ' unclamped MyN1.
            tempMyN = System.Math.Min(F.IsActive.GetUpperBound(0), MyN1)

            'если точка выше подошвы фундамента то 0
            If Z <= F.BaseElevation Then
                ' This projected X is used only to look up ground elevation L for embedded
                ' footings.
                Dim XXX As Double = F.GetProjectedXCoordinateToDSlocalXaxis(MyW)
                If F.TreatAsPointLoad(tempMyN) Then
                    ' In the Default case only MyLF is scaled, and control falls through to the
                    ' surface/embedded choice below. In the Boussinesq case MyLF is scaled and the
                    ' code jumps straight into the Boussinesq call, whether the footing is
                    ' embedded or not.
                    Select Case F.ElasticityEquation
                        Case MOD_Surcharges.ElasticityEquation_Default
                            MyLF = MyLF * ST.mElasticLoads

                        Case MOD_Surcharges.ElasticityEquation_Boussinesq
                            MyLF = MyLF * ST.mElasticLoads
                            GoTo SKKIPPPM3

                        ' The reference elevation is the lower of the wall top and the ground at
                        ' the wall X, minus ST.WallBottomActive. For example, a top of 10, ground
                        ' of 8 and WallBottomActive of 3 give 5. The point is moved into the
                        ' footing's frame by the wall angle in degrees. The jump to the final
                        ' clamp leaves MyLF unscaled by mElasticLoads.
                        Case MOD_Surcharges.ElasticityEquation_DB33T1008_2014
                            Dim WALLBOTnew As Double = MyW.Top
                            WALLBOTnew = Min(ModMain.Y_Surface(MyW.XCoordinate, ST), WALLBOTnew)
                            WALLBOTnew = WALLBOTnew - ST.WallBottomActive
                            Dim tempVerticex As Vertex = F.GetTransformedCoordinates(X, Y, THETArad * 180 / PI)
                            If THETArad <> 0 Then
                                tempQ = Point_Load_Sx_3D_DB33(F.Pressures(tempMyN), tempVerticex.X, tempVerticex.Y, F.BaseElevation, X, Y, Z, WALLBOTnew, 0)
                            Else
                                tempQ = Point_Load_Sx_3D_DB33(F.Pressures(tempMyN), tempVerticex.X, tempVerticex.Y, F.BaseElevation, X, Y, Z, WALLBOTnew, THETArad)
                            End If
                            GoTo ffffffffff

                        ' Follows the same steps as the DB33T1008_2014 case, using the AREMA
                        ' kernel.
                        Case MOD_Surcharges.ElasticityEquation_AREMA
                            Dim WALLBOTnew As Double = MyW.Top
                            WALLBOTnew = Min(ModMain.Y_Surface(MyW.XCoordinate, ST), WALLBOTnew)
                            WALLBOTnew = WALLBOTnew - ST.WallBottomActive
                            Dim tempVerticex As Vertex = F.GetTransformedCoordinates(X, Y, THETArad * 180 / PI)
                            If THETArad <> 0 Then
                                tempQ = Point_Load_Sx_3D_AREMA(F.Pressures(tempMyN), tempVerticex.X, tempVerticex.Y, F.BaseElevation, X, Y, Z, WALLBOTnew, 0)
                            Else
                                tempQ = Point_Load_Sx_3D_AREMA(F.Pressures(tempMyN), tempVerticex.X, tempVerticex.Y, F.BaseElevation, X, Y, Z, WALLBOTnew, THETArad)
                            End If
                            GoTo ffffffffff
                    End Select

                    ' Reached by the Default case and by any equation the Select does not list. A
                    ' surface footing goes to the Boussinesq label, and an embedded footing is
                    ' compared with the ground below.
                    If Not F.IsSurface Then
                    Else
SKKIPPPM3:
                        tempQ = Point_Load_Boussinesq_Sx_3D(F.Pressures(tempMyN), F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                        GoTo ffffffffff
                    End If
                    ' When the base is above the ground, tempQ stays 0. When it is level with the
                    ' ground, Boussinesq is used. When it is below, Mindlin is used with L as the
                    ' free surface zS.
                    L = ModMain.Y_Surface(MyN1, XXX, ST)
                    If F.BaseElevation > L Then
                    ElseIf F.BaseElevation = L Then
                        tempQ = Point_Load_Boussinesq_Sx_3D(F.Pressures(tempMyN), F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                    ElseIf F.BaseElevation < L Then
                        tempQ = Point_Load_Mindlin_Sx_3D(F.Pressures(tempMyN), L, F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                    End If
                End If

                ' Distributed footings are handled by the angle between the footing axis THETA and
                ' the wall angle, with the cosine rounded to 3 places. A 1° difference gives cos
                ' 0.99985, which rounds to 1 and counts as aligned. A 2° difference gives 0.99939,
                ' which rounds to 0.999 and goes to integration. A cosine of 0 (90° or 270°) uses
                ' a rotated copy of the footing.
                If Not F.TreatAsPointLoad(tempMyN) Then
                    If Abs(Round(Cos(GeometryHelpers.ToRadians(F.THETA) - THETArad), 3)) = 1 Then
                        If F.IsSurface Then
                            Try
                                ' The footing's own rectangular routine is evaluated at the real
                                ' point coordinates, and any exception becomes 0.
                                tempQ = F.qX_Footing_Rect_AtXYZ(tempMyN, X, Y, Z)
                            Catch ex As Exception
                                tempQ = 0
                            End Try
                        Else
                            ' An embedded footing whose base is above the ground contributes 0. A
                            ' base level with or below the ground uses the same rectangular
                            ' routine.
                            L = ModMain.Y_Surface(MyN1, XXX, ST)
                            If F.BaseElevation > L Then
                                tempQ = 0
                            Else
                                Try
                                    tempQ = F.qX_Footing_Rect_AtXYZ(tempMyN, X, Y, Z)
                                Catch ex As Exception
                                    tempQ = 0
                                End Try

                            End If
                        End If
                    ElseIf Abs(Round(Cos(GeometryHelpers.ToRadians(F.THETA) - THETArad), 3)) = 0 Then
                        ' The perpendicular case works on a copy of the footing: its center is
                        ' transformed into a frame centered on the point and rotated by the wall
                        ' angle, and that angle is added to its THETA. The copy is then evaluated
                        ' at local (0, 0, Z). These changes are made to tempF, not to F.
                        Dim ttT As Double = THETArad * 180 / PI
                        Dim tempF As New FootingModule.Footing(False)
                        F.Copy(tempF, True, False)
                        Dim CoordinatesXPlural(0) As Double, CoordinatesYPlural(0) As Double

                        CoordinatesXPlural(0) = F.CenterX
                        CoordinatesYPlural(0) = F.CenterY
                        GeometryHelpers.TransformCoordinatesXref(CoordinatesXPlural, CoordinatesYPlural, X, Y, ttT, True)
                        tempF.CenterX = CoordinatesXPlural(0)
                        tempF.CenterY = CoordinatesYPlural(0)
                        tempF.THETA += ttT
                        If F.IsSurface Then
                            Try
                                tempQ = tempF.qX_Footing_Rect_AtXYZ(tempMyN, 0, 0, Z)
                            Catch ex As Exception
                                tempQ = 0
                            End Try
                        Else
                            ' The center is transformed again with the last argument False, and
                            ' the resulting X is used only for the ground lookup.
                            Dim XXX9(0) As Double, YYY9(0) As Double
                            XXX9(0) = F.CenterX
                            YYY9(0) = F.CenterY
                            GeometryHelpers.TransformCoordinatesXref(XXX9, YYY9, X, Y, ttT, False)
                            L = ModMain.Y_Surface(MyN1, XXX9(0), ST)
                            If F.BaseElevation > L Then
                                tempQ = 0
                            Else
                                Try
                                    tempQ = tempF.qX_Footing_Rect_AtXYZ(tempMyN, 0, 0, Z)
                                Catch ex As Exception
                                    tempQ = 0
                                End Try
                            End If

                        End If
                    Else
                        ' For any other angle the footing is split into a grid of point loads.
                        tempQ = IntegrateFootingLoad(F, MyN1,
                                                  ST, MyW, X, Y, Z, v, THETArad, tempWarningMindlin, P3)
                    End If

                End If
            End If

ffffffffff:
            ' Tension is cut to zero before direction and factor are applied. For example, -2
            ' becomes 0, while 4 with xDIR = -1 and MyLF = 1.2 gives qX = -4.8.
            tempQ = Max(tempQ, 0)
            qX = tempQ * xDIR * MyLF

            ' Footing shear is applied only when the footing has no piles. ShearX is scaled by
            ' cos(THETA) and ShearY by sin(THETA). With THETA = 0, the y component is zero.
            If F.Piles.Count = 0 Then
                If F.ShearX(tempMyN) <> 0 Or F.ShearY(tempMyN) <> 0 Then
                    'horizontal load X,Y
                    Dim Pplanx, Pplany As Double
                    Dim alfaRad As Double = GeometryHelpers.ToRadians(F.THETA)
                    Pplanx = F.ShearX(tempMyN) * MyLF * Cos(alfaRad)
                    Pplany = F.ShearY(tempMyN) * MyLF * Sin(alfaRad)
                    Dim zSS As Double
                    ' The free surface for the shear kernel is raised to at least the base
                    ' elevation. This keeps zS - zL non-negative, so the Mindlin kernel does not
                    ' exit early on that check.
                    zSS = ModMain.Y_SurfaceGeneral(MyN1, X, DS)
                    zSS = Math.Max(zSS, F.BaseElevation)
                    Dim tempRR As Double = Point_Load_Mindlin_Sx_3D_HorLoadXY(Pplanx, Pplany, zSS, F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                    ' The magnitude of the shear effect is added, so shear never lowers qX.
                    qX = qX + Abs(tempRR)
                End If
            End If


        End Sub

        ''' <summary>
        ''' Vertical stress at point X, Y, Z for footing
        ''' </summary>
        Public Shared Sub Footing_Sz(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef qZ As Double,
                                     ByRef MyW As WallAnalysis.WallSolver, ByRef v As Double, ByRef THETArad As Double, ByRef P3 As CountryLookup.ProjectModel)
            ' Writes the vertical stress into qZ. Points level with the base get the contact
            ' pressure inside the rotated footprint. Points below the base get a point-load kernel
            ' or an integral. Points above get 0. Every result is capped at the average contact
            ' pressure and multiplied by LF.
            Dim tempQz As Double = 0

            Dim CoorX(3), CoorY(3), L As Double
            Dim tempMyN As Integer
            Dim LF As Double = 1
            tempMyN = System.Math.Min(F.IsActive.GetUpperBound(0), MyN1)

            ' LF is the F_LP factor of the active soil code case; otherwise it stays 1.
            If ST.SoilCode_Use Then
                LF = SoilCodeDefaults.Columns(ST.SoilCode_Index).Cases(ST.SoilCode_Case).F_LP
            End If

            'если точка выше подошвы фундамента то 0
            If X <= F.CenterX + F.BaseWidthX / 2 And X >= F.CenterX - F.BaseWidthX / 2 Then
                ' This check uses the unrotated X span of the footing.
                If Z > F.BaseElevation Then
                    GoTo ffffffffff
                End If
            End If

            ' Points at the base elevation are matched after rounding to 2 decimals, so Z = 4.996
            ' counts as level with a base at 5.00. The four corners run counterclockwise from the
            ' lower-left, starting from the unrotated footprint.
            If Round(F.BaseElevation, 2) = Round(Z, 2) Then
                CoorX(0) = F.CenterX - F.BaseWidthX / 2
                CoorY(0) = F.CenterY - F.BaseWidthY / 2

                CoorX(1) = CoorX(0) + F.BaseWidthX
                CoorY(1) = CoorY(0)

                CoorX(2) = CoorX(1)
                CoorY(2) = F.CenterY + F.BaseWidthY / 2

                CoorX(3) = CoorX(0)
                CoorY(3) = CoorY(2)

                'find contact area
                Dim tempALFA As Double
                ' The corners are rotated about the footing center by THETA, converted from
                ' degrees to radians.
                If F.THETA <> 0 Then
                    tempALFA = F.THETA * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CoorX, CoorY, F.CenterX, F.CenterY, tempALFA)
                End If
                Dim XCR As Double()
                ' The outline's crossings at this X are returned in XCR. The point's Y counts as
                ' inside when it lies between the first and last crossing.
                If GeometryHelpers.Inter_ClosedPath_MultiYatX(CoorX, CoorY, XCR, X, Not (Y = 0)) Then
                    'and stress

                    If Y <= Math.Max(XCR(0), XCR(XCR.GetUpperBound(0))) And Y >= Math.Min(XCR(0), XCR(XCR.GetUpperBound(0))) Then
                        ' This is the average contact pressure, so a load of 200 on a 2 by 2 base
                        ' gives 50.
                        tempQz = F.Pressures(tempMyN) / (F.BaseWidthX * F.BaseWidthY)
                    Else
                        tempQz = 0
                    End If
                Else
                    tempQz = 0
                End If
                GoTo ffffffffff
            Else
                'если точка выше подошвы фундамента то 0
                If Z <= F.BaseElevation Then
                Else
                    ' Points above the base leave with 0, and points below continue to the stress
                    ' methods.
                    GoTo ffffffffff
                End If
            End If

            'если точка ниже подошвы

            If F.TreatAsPointLoad(tempMyN) Then

                ' Unlike Footing_Sx, the ground here is read at the footing center for the clamped
                ' stage tempMyN. A base above the ground gives 0.
                If F.IsSurface Then
                    tempQz = Point_Load_Boussinesq_Sz_3D(F.Pressures(tempMyN), F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                Else
                    L = ModMain.Y_Surface(tempMyN, F.CenterX, ST)
                    If F.BaseElevation > L Then
                        tempQz = 0
                    ElseIf F.BaseElevation = L Then
                        tempQz = Point_Load_Boussinesq_Sz_3D(F.Pressures(tempMyN), F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                    ElseIf F.BaseElevation < L Then
                        tempQz = Point_Load_Mindlin_Sz_3D(F.Pressures(tempMyN), L, F.CenterX, F.CenterY, F.BaseElevation, X, Y, Z, v, THETArad)
                    End If
                End If

            End If

            ' Non-point footings use the vertical-stress integration instead of the kernels above.
            If Not F.TreatAsPointLoad(tempMyN) Then
                tempQz = IntegrateFootingLoad_SZ(F, tempMyN, ST, MyW, X, Y, Z, v, THETArad, P3)
            End If

ffffffffff:
            'define contact stress acc. dimension of footing
            tempQz = Min(tempQz, F.Pressures(tempMyN) / (F.BaseWidthX * F.BaseWidthY))
            qZ = tempQz * LF

        End Sub

        'vertical stress at footing center
        Public Shared Function Footing_Sz_AtCenter(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef Z1 As Double, ByRef SJG_05_2011_DEF As Boolean) As Double
            Dim tempReturn As Double
            Dim m As Integer = System.Math.Min(MyN1, F.IsActive.GetUpperBound(0))
            Dim Z As Double = F.BaseElevation - Z1
            Dim n As Integer
            Dim I As Double
            Dim m2 As Double
            Dim Pp As Double
            Dim S As Double
            Dim LL As Double
            If Z < 0 Then
            ElseIf Z = 0 Then
                tempReturn = F.Pressures(m) / (F.BaseWidthX * F.BaseWidthY)
            Else
                n = 1
                If SJG_05_2011_DEF Then
                    m2 = F.BaseWidthY / F.BaseWidthX
                    Pp = Z / F.BaseWidthX
                    I = 2 / PI * (2 * Pp * m2 * (1 + m2 ^ 2 + 8 * Pp ^ 2) / (Sqrt(1 + m2 ^ 2 + 4 * Pp ^ 2) * (1 + 4 * Pp ^ 2) * (m2 ^ 2 + 4 * Pp ^ 2)) + Atan(m2 / (2 * Pp * Sqrt(1 + m2 ^ 2 + 4 * Pp ^ 2))))
                Else
                    Dim Shift As Double = 0
                    If LL >= S Then Shift = PI : n = 1
                    ' This branch instead uses the widths divided by the depth. As depth grows, Pp
                    ' and m2 shrink, so both the first term and the Atan tend to 0.
                    m2 = F.BaseWidthY / Z
                    Pp = F.BaseWidthX / Z
                    S = Pp ^ 2 + m2 ^ 2 + 1
                    LL = (Pp * m2) ^ 2
                    I = 1 / (4 * PI) * (2 * Pp * m2 * Sqrt(S) * (S + 1) / ((S + LL) * S) + Atan(2 * Pp * m2 * Sqrt(S) / (S - n * LL)) + Shift)
                End If
                tempReturn = I * F.Pressures(m) / (F.BaseWidthX * F.BaseWidthY)
            End If
            Return tempReturn
        End Function

        ''' <summary>
        ''' Horizontal stress at a point due to a point load at the surface
        ''' </summary>
        Public Shared Function Point_Load_Boussinesq_Sx_3D(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            ' Returns 0 when the point is above the load, meaning zL < zC. Offsets are taken as
            ' absolute values. Sx1 is the radial stress and Sx2 the circumferential stress of the
            ' surface point-load solution, with R the straight-line distance.
            Dim DDX, DDY, DDZ, Dxy, R As Double
            Dim Sx1, Sx2, STheta1, STheta2 As Double
            Point_Load_Boussinesq_Sx_3D = 0

            Try
                DDX = Abs(xC - xL)
                DDY = Abs(yL - yC)
                DDZ = zL - zC
                If DDZ < 0 Then
                    Exit Function
                End If

                Dxy = Sqrt(DDX ^ 2 + DDY ^ 2)
                R = Sqrt(Dxy ^ 2 + DDZ ^ 2)

                Sx1 = -Py * (-3 * Dxy ^ 2 * DDZ / R ^ 5 + (1 - 2 * v) / (R * (R + DDZ))) / (2 * PI)
                Sx2 = -Py * (1 - 2 * v) * (DDZ / R ^ 3 - 1 / (R * (R + DDZ))) / (2 * PI)

                ' DDX and DDY are non-negative, so this angle lies between 0 and π/2 before the
                ' wall angle is subtracted. Because STheta2 = π/2 - STheta1, the result equals
                ' Sx1·cos + Sx2·sin of the same angle.
                STheta1 = Atan(DDY / DDX) - THETArad
                STheta2 = -STheta1 + PI / 2

                Point_Load_Boussinesq_Sx_3D = Sx1 * Cos(STheta1) + Sx2 * Cos(STheta2)
            Catch ex As Exception
            End Try
        End Function

        Public Shared Function Point_Load_Boussinesq_Sz_3D(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByRef v As Double, ByRef THETArad As Double) As Double
            ' Vertical stress from a surface point load. For example, P = 100 with the point 2
            ' below the load gives 3·100·8/(2π·32) ≈ 11.94. The R = 0 guard returns 0 at the load
            ' point itself.
            Dim DDX, DDY, DDZ, Dxy, R As Double
            Dim Sz As Double
            Sz = 0

            DDX = Abs(xC - xL)
            DDY = Abs(yL - yC)
            DDZ = zL - zC
            If Not (DDZ < 0) Then
                Dxy = Sqrt(DDX ^ 2 + DDY ^ 2)
                R = Sqrt(Dxy ^ 2 + DDZ ^ 2)
                If R <> 0 Then
                    Sz = 3 * Py * DDZ ^ 3 / (2 * PI * R ^ 5)
                End If
            End If

            Return (Sz)
        End Function

        ''' <summary>
        ''' Wall influence (WITH CORRECTION) by MINDLIN WALL influence
        ''' </summary>
        ''' <param name="zS">Main footing, where Py is applied</param>
        ''' <param name="xL">T-Shape footing Piece</param>
        ''' <param name="xC">Load upon it, stress in this point</param>
        Public Shared Function Point_Load_Mindlin_Sx_3D(ByRef Py As Double, ByRef zS As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            ' zS is the free surface and zL the load level, so DDZ3 = c is the load depth below
            ' the surface. Loads above the surface return 0. For a surface at 10, load at 8 and
            ' point at 5: c = 2, DDZ1 = 3 + 4 = 7, and DDZ2 = 3.
            Dim Sx1, Sx2 As Double
            Dim DDX, DDY, DDZ1, DDZ2, DDZ3, Dxy, R1, R2 As Double
            Point_Load_Mindlin_Sx_3D = 0

            Try

                DDX = Abs(xC - xL)
                DDY = Abs(yL - yC)
                DDZ3 = zS - zL
                DDZ1 = (zL - zC) + 2 * DDZ3
                DDZ2 = DDZ1 - 2 * DDZ3

                If DDZ3 < 0 Then
                    Exit Function
                End If

                ' The original DDZ1 equals the point depth plus c. It is negative only when the
                ' point is more than c above the surface.
                If DDZ1 < 0 Then
                    Exit Function
                End If
                Dxy = Sqrt(DDX ^ 2 + DDY ^ 2)
                ' After this step DDZ1 is the depth of the point below the surface, 5 in the
                ' example. So R1 measures to the image point at depth z + c, and R2 measures to
                ' the load at depth z - c.
                DDZ1 = DDZ1 - DDZ3

                R1 = Sqrt(Dxy ^ 2 + (DDZ1 + DDZ3) ^ 2)
                R2 = Sqrt(Dxy ^ 2 + DDZ2 ^ 2)

                Sx1 = -(Py / (8 * PI * (1 - v))) * ((1 - 2 * v) * (DDZ1 - DDZ3) / R2 ^ 3 - 3 * DDX ^ 2 * (DDZ1 - DDZ3) / R2 ^ 5 + (1 + 2 * v) * (3 * (DDZ1 - DDZ3) - 4 * v * (DDZ1 + DDZ3)) / R1 ^ 3 - (3 * (3 - 4 * v) * DDX ^ 2 * (DDZ1 - DDZ3) - 6 * DDZ3 * (DDZ1 + DDZ3) * ((1 - 2 * v) * DDZ1 - 2 * v * DDZ3)) / R1 ^ 5 - 30 * DDZ3 * DDX ^ 2 * DDZ1 * (DDZ1 + DDZ3) / R1 ^ 7 - 4 * (1 - v) * (1 - 2 * v) / (R1 * (R1 + DDZ1 + DDZ3)) * (1 - DDX ^ 2 / (R1 * (R1 + DDZ1 + DDZ3)) - DDX ^ 2 / R1 ^ 2))
                Sx2 = -(Py / (8 * PI * (1 - v))) * ((1 - 2 * v) * (DDZ1 - DDZ3) / R2 ^ 3 - 3 * DDY ^ 2 * (DDZ1 - DDZ3) / R2 ^ 5 + (1 + 2 * v) * (3 * (DDZ1 - DDZ3) - 4 * v * (DDZ1 + DDZ3)) / R1 ^ 3 - (3 * (3 - 4 * v) * DDY ^ 2 * (DDZ1 - DDZ3) - 6 * DDZ3 * (DDZ1 + DDZ3) * ((1 - 2 * v) * DDZ1 - 2 * v * DDZ3)) / R1 ^ 5 - 30 * DDZ3 * DDY ^ 2 * DDZ1 * (DDZ1 + DDZ3) / R1 ^ 7 - 4 * (1 - v) * (1 - 2 * v) / (R1 * (R1 + DDZ1 + DDZ3)) * (1 - DDY ^ 2 / (R1 * (R1 + DDZ1 + DDZ3)) - DDY ^ 2 / R1 ^ 2))
                ' Sx1 uses the x offset and Sx2 the y offset. They are combined by the squared
                ' cosine and sine of the wall angle.
                Point_Load_Mindlin_Sx_3D = Sx1 * Cos(THETArad) ^ 2 + Sx2 * Sin(THETArad) ^ 2

            Catch ex As Exception
            End Try

        End Function

        ''' <summary>
        '''  Vertiacal stress component of wall
        ''' </summary>
        ''' <param name="zS">Main footing, where Py is applied</param>
        ''' <param name="xL">T-Shape footing Piece</param>
        ''' <param name="xC">Load upon it, stress in this point</param>
        Public Shared Function Point_Load_Mindlin_Sz_3D(ByRef Py As Double, ByRef zS As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            ' Uses the same depth variables as the horizontal Mindlin kernel, but DDZ1 is not
            ' reduced here. With surface 10, load 8 and point 5, DDZ1 stays 7, R0 uses DDZ2 = 3,
            ' and R2 uses DDZ1 + DDZ3 = 9.
            Dim DDX, DDY, DDZ1, DDZ2, DDZ3, Dxy, R1, R2, R0 As Double

            Point_Load_Mindlin_Sz_3D = 0

            Try
                DDX = Abs(xC - xL)
                DDY = Abs(yL - yC)
                DDZ3 = zS - zL
                DDZ1 = (zL - zC) + 2 * DDZ3
                DDZ2 = DDZ1 - 2 * DDZ3

                If DDZ3 < 0 Then
                    Exit Function
                End If

                If DDZ1 < 0 Then
                    Exit Function
                End If

                Dxy = Sqrt(DDX ^ 2 + DDY ^ 2)

                R1 = Sqrt(Dxy ^ 2 + DDZ1 ^ 2)
                R0 = Sqrt(Dxy ^ 2 + DDZ2 ^ 2)
                R2 = Sqrt(Dxy ^ 2 + (DDZ1 + DDZ3) ^ 2)

                Point_Load_Mindlin_Sz_3D = -(Py / (8 * PI * (1 - v))) * (-(1 - 2 * v) * (DDZ1 - DDZ3) / R0 ^ 3 + (1 - 2 * v) * (DDZ1 - DDZ3) / R2 ^ 2 - 3 * (DDZ1 - DDZ3) ^ 3 / R0 ^ 5 - (3 * (3 - 4 * v) * DDZ1 * (DDZ1 + DDZ3) ^ 2 - 3 * DDZ3 * (DDZ1 + DDZ3) * (5 * DDZ1 - DDZ3)) / R2 ^ 5 - 30 * DDZ3 * DDZ1 * (DDZ1 + DDZ3) ^ 3 / R2 ^ 7)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Horizontal stress at a point due to a horizontal point load
        ''' </summary>
        ''' <param name="zS">Main footing, where Py is applied</param>
        ''' <param name="xL">T-Shape footing Piece</param>
        ''' <param name="xC">Load upon it, stress in this point</param>
        Public Shared Function Point_Load_Mindlin_Sx_3D_HorLoad(ByRef Px As Double, ByRef zS As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            ' Horizontal stress from a horizontal point load Px, with the same depth variables as
            ' the vertical Mindlin kernel. Either component that evaluates to NaN is set to 0
            ' before the two are combined by the wall angle. With THETArad = 0, only Sx1 is used.
            Dim Sx1, Sx3 As Double
            Dim DDX, DDY, DDZ1, DDZ2, DDZ3, Dxy, R1, R0, R As Double
            Point_Load_Mindlin_Sx_3D_HorLoad = 0
            Try
                DDX = Abs(xC - xL)
                DDY = Abs(yL - yC)
                DDZ3 = zS - zL
                DDZ1 = (zL - zC) + 2 * DDZ3
                DDZ2 = DDZ1 - 2 * DDZ3

                If DDZ3 < 0 Then
                    Exit Function
                End If

                If DDZ1 < 0 Then
                    Exit Function
                End If

                Dxy = Sqrt(DDX ^ 2 + DDY ^ 2)

                R = Sqrt(Dxy ^ 2 + DDZ1 ^ 2)
                R0 = Sqrt(Dxy ^ 2 + DDZ2 ^ 2)
                R1 = Sqrt(Dxy ^ 2 + (DDZ1 + DDZ3) ^ 2)

                Sx1 = -(Px * DDX / (8 * PI * (1 - v))) * (-(1 - 2 * v) / R0 ^ 3 - (1 - 2 * v) * (5 - 4 * v) / R1 ^ 3 - 3 * DDX ^ 2 / R0 ^ 5 - 3 * (3 - 4 * v) * DDX ^ 2 / R1 ^ 5 - 4 * (1 - v) * (1 - 2 * v) / (R1 * (R1 + DDZ1 + DDZ3) ^ 2) * (3 - DDX ^ 2 * (3 * R1 + DDZ1 + DDZ3) / (R1 ^ 2 * (R1 + DDZ1 + DDZ3))) + 6 * DDZ3 / R1 ^ 5 * (3 * DDZ3 - (3 - 2 * v) * (DDZ1 + DDZ3) + 5 * DDX ^ 2 * DDZ1 / R1 ^ 2))

                Sx3 = -(Px * DDX / (8 * PI * (1 - v))) * ((1 - 2 * v) / R0 ^ 3 + (1 - 2 * v) * (3 - 4 * v) / R1 ^ 3 - 3 * DDY ^ 2 / R0 ^ 5 - 3 * (3 - 4 * v) * DDY ^ 2 / R1 ^ 5 - 4 * (1 - v) * (1 - 2 * v) / (R1 * (R1 + DDZ1 + DDZ3) ^ 2) * (1 - DDY ^ 2 * (3 * R1 + DDZ1 + DDZ3) / (R1 ^ 2 * (R1 + DDZ1 + DDZ3))) + 6 * DDZ3 / R1 ^ 5 * (DDZ3 - (1 - 2 * v) * (DDZ1 + DDZ3) + 5 * DDY ^ 2 * DDZ1 / R1 ^ 2))

                If Double.IsNaN(Sx1) Then Sx1 = 0
                If Double.IsNaN(Sx3) Then Sx3 = 0

                Point_Load_Mindlin_Sx_3D_HorLoad = Sx1 * Cos(THETArad) + Sx3 * Sin(THETArad)
            Catch ex As Exception
            End Try

        End Function

        ''' <summary>
        ''' Horizontal effect of wall
        ''' </summary>
        ''' <param name="zS">Main footing, where Py is applied</param>
        ''' <param name="xL">T-Shape footing Piece</param>
        ''' <param name="xC">Load upon it, stress in this point</param>
        Public Shared Function Point_Load_Mindlin_Sx_3D_HorLoadXY(ByRef Pplanx As Double, ByRef Pplany As Double, ByRef zS As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
            ' Superposes the two planar shear components. The y load reuses the x kernel by
            ' swapping the x and y coordinates of both load and point and turning the angle by
            ' π/2.
            Dim tempS As Double
            tempS = Point_Load_Mindlin_Sx_3D_HorLoad(Pplanx, zS, xL, yL, zL, xC, yC, zC, v, THETArad)
            tempS += Point_Load_Mindlin_Sx_3D_HorLoad(Pplany, zS, yL, xL, zL, yC, xC, zC, v, THETArad + PI / 2)
            Return (tempS)
        End Function

        ''' <summary>
        ''' USED FOR CALCULATION OF 
        ''' OF FOOTING IT CALCULATES LOAD OF FOOTINGS AT POINT
        ''' </summary>
        Public Shared Function IntegrateFootingLoad(ByRef F As FootingModule.Footing, ByRef MyN As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef v As Double, ByRef THETArad As Double, ByRef tempWarningMindlin As Boolean, ByRef P3 As CountryLookup.ProjectModel) As Double
            ' Splits the footing base into an NX by NY grid and sums a surface point-load solution
            ' over the cell centers. With Option Strict Off, the Double-to-Integer assignment
            ' rounds to the nearest even integer on ties. For example, a width of 3 with DepthX =
            ' 1.2 gives 2.5, which rounds to 2.
            Dim i, j, NX, NY As Integer
            Dim dZ, L As Double
            Dim zSurface As Double
            Dim tPT As Double
            Dim dX, dY, dA, tQIntegral As Double
            Dim Pfoot As Double
            NX = Max(F.BaseWidthX / F.DepthX, F.Eccentricity2)
            NX = Max(NX, 1)
            NY = Max(F.BaseWidthY / F.DepthY, F.Eccentricity2)
            NY = Max(NY, 1)

            ' Cells are equal, so each carries an equal share of the total load. For example, 120
            ' on a 2 by 3 base with NX = 2 and NY = 3 gives dA = 1 and Pfoot = 20.
            dX = F.BaseWidthX / NX
            dY = F.BaseWidthY / NY
            dA = dX * dY
            Dim tempMyN As Double = Min(F.IsActive.GetUpperBound(0), MyN)
            Pfoot = F.Pressures(tempMyN) * dA / (F.BaseWidthX * F.BaseWidthY)

            Dim tQ_xy_kN_m2(NX - 1, NY - 1) As Double
            tPT = 0
            For i = 0 To NX - 1
                For j = 0 To NY - 1
                    'find central point of element
                    dZ = F.CenterX - F.BaseWidthX / 2 + dX * i + 0.5 * dX
                    L = F.CenterY - F.BaseWidthY / 2 + dY * j + 0.5 * dY
                    If (F.THETA * Math.PI / 180 + THETArad) <> 0 Then
                        Rotate_Coordinates(dZ, L, F.CenterX, F.CenterY, F.THETA * Math.PI / 180 + THETArad)
                    End If

                    If F.IsSurface Then
                        tPT = tPT + Point_Load_Boussinesq_Sx_3D(Pfoot, dZ, L, F.BaseElevation, X, Y, Z, v, THETArad)
                    Else
                        ' The ground is read at the footing center, so all cells share one surface
                        ' elevation. Embedded cells below the ground also use the Boussinesq
                        ' kernel, and their values are kept in tQ_xy_kN_m2 as well as summed.
                        zSurface = ModMain.Y_Surface(MyN, F.CenterX, ST)
                        If F.BaseElevation > zSurface Then
                            tPT = 0
                        ElseIf F.BaseElevation = zSurface Then
                            tPT = tPT + Point_Load_Boussinesq_Sx_3D(Pfoot, dZ, L, F.BaseElevation, X, Y, Z, v, THETArad)
                        ElseIf F.BaseElevation < zSurface Then
                            tQ_xy_kN_m2(i, j) = Point_Load_Boussinesq_Sx_3D(Pfoot, dZ, L, F.BaseElevation, X, Y, Z, v, THETArad)
                            tPT = tPT + tQ_xy_kN_m2(i, j)
                        End If
                    End If
                Next j
            Next i

            ' When the sum is NaN, for example from a cell center directly above the point where
            ' the angle comes from 0/0, tQIntegral keeps its default of 0.
            If tPT.ToString <> "NaN" Then tQIntegral = tPT

            Return (tQIntegral)

        End Function

    End Class

End Module
