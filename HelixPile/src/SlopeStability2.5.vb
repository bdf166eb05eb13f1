' Builds trial slip surfaces for a slope stability search as X/Y point arrays sampled at about
' InputParameters.SliceWidth, and adjusts them for tension cracks. GenerateWedgeCircleSlipNEW
' finds where a circle meets the ground profile X, Y. It can swing each end of the arc to an angle
' driven by rxx/rxy and extend that end with a straight wedge up to the ground, then fills ALPHAs
' with a per-segment horizontal offset from the circle centre. GenerateBlockSurface builds the
' same kind of polyline around a straight base between two given points instead of an arc.
' TensionCrack_AdjustSurface works on an already generated Xs, Ys pair and moves one end, chosen
' by indAP, to the crack depth, while Y_SpecificSurface interpolates Y along any polyline. In both
' generators the sign of IndP decides which end uses the active settings and which the passive
' ones.
Imports System.Math

Partial Module SlopeStability2

#Region "NEW GENERATOR (OPTMIZATION)"

    ''' <summary>
    ''' Create a Surface for Wedge-Circle Slip Suface
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateWedgeCircleSlipNEW(ByRef nfaseIn As Integer, ByRef Xs() As Double, ByRef Ys() As Double, ByRef ALPHAs() As Double,
                                          ByRef InputParameters As SlopeSearchSettings,
                                         ByVal Xcenter As Double, ByVal Ycenter As Double, ByVal radius As Double, ByVal IndP As Integer,
                                         ByRef X() As Double, ByRef Y() As Double, ByRef tForma As SummaryTableBuilder.DesignSection,
                                         ByRef rxx As Double, ByRef rxy As Double,
                                         ByRef lActive As Boolean, ByRef lPassive As Boolean, ByRef Xc_Out As Double, ByRef Yc_Out As Double, ByRef tMain As CountryLookup.ProjectModel) As Boolean

        ' Suffix L marks the end taken from index 0 of A/B for IndP = -1 (index 1 for IndP = 1)
        ' and U the other end; the e-suffixed copies are the ends actually used for the arc.
        Dim XPL, XPU, YPL, YPU As Double
        Dim ALPHA_L, ALPHA_U As Double
        Dim PLx, PLy, PUx, PUy As Double
        Dim XPLe, YPLe, XPUe, YPUe As Double
        Dim A() As Double, B() As Double, AlphaO() As Double
        Dim Fls, Flg As Double

        ' Npnt_AR, Npnt_CL and Npnt_AL are the segment counts of the lower wedge, the arc and the
        ' upper wedge; Npnt_CR and the points_before_intersection_* counters start at zero, and
        ' only points_before_intersection_A and _P become 1 where a wedge exists, shifting where
        ' the next part starts in Xs.
        Dim Npnt_AR, Npnt_CL, Npnt_AL, Npnt_CR As Integer
        Dim DX_AR, Delta_CL, DX_AL As Double
        Dim points_before_intersection_A As Integer
        Dim points_before_intersection_P As Integer
        Dim points_before_intersection_R As Integer

        Dim mAtan, yy, Xcc, Ycc, Xi_YLevel As Double
        Dim n, Npnt, IP, i As Integer

        Dim Esito As Boolean = False
        Dim mssg As String = ""

        lActive = False
        lPassive = False

        ' Dsurf is False only for IndP = 1 and is passed on to the intersection search.
        Dim Dsurf As Boolean = True
        If IndP = 1 Then
            Dsurf = False
        End If

        ' The returned flag chooses between using A and B as found crossings and, further below,
        ' building both arc ends from the circle's side points.
        Esito = SurfaceCircleInterNew(Dsurf, Xcenter, Ycenter, radius, A, B, AlphaO, X, Y)

        'se l'intersezione avviene due volte allora si è installata una particolare geometria in cui vi è SPINGI il terreno in pendenza positiva
        If Esito Then
            ' With a single crossing right of the centre, the crossing is copied to index 1; if
            ' the ground at Xcenter - radius is at or above Ycenter, index 0 becomes that left
            ' side point at centre height, otherwise both entries hold the same crossing.
            n = A.GetUpperBound(0)
            If n = 0 Then

                AlphaO(0) = GeometryHelpers.FindAnglefromX(A(0), B(0), Xcenter, Ycenter)
                If A(0) > Xcenter Then
                    n = n + 1
                    ReDim Preserve A(n)
                    ReDim Preserve B(n)
                    ReDim Preserve AlphaO(n)
                    AlphaO(1) = AlphaO(0)
                    A(1) = A(0)
                    B(1) = B(0)
                    ' If Find_VALatX fails, the function returns the intersection flag (True) at
                    ' once, leaving Xs, Ys and ALPHAs as passed in.
                    If GeometryHelpers.Find_VALatX(X, Y, Xcenter - radius, Fls, 0) Then
                        If Fls >= Ycenter Then
                            A(0) = Xcenter - radius
                            B(0) = Ycenter
                        End If
                    Else
                        GoTo Line2
                    End If
                Else
                    If GeometryHelpers.Find_VALatX(X, Y, Xcenter + radius, Flg, 0) Then
                        If Flg >= Ycenter Then
                            A(n) = Xcenter + radius
                            B(n) = Ycenter
                            n = n + 1
                            ReDim Preserve A(n)
                            ReDim Preserve B(n)
                            ReDim Preserve AlphaO(n)
                        End If
                    Else
                        GoTo Line2
                    End If
                End If

            Else
                ' With two or more crossings only the first two are used from here on, and their
                ' angles about the centre are recomputed.
                AlphaO(0) = GeometryHelpers.FindAnglefromX(A(0), B(0), Xcenter, Ycenter)
                AlphaO(1) = GeometryHelpers.FindAnglefromX(A(1), B(1), Xcenter, Ycenter)
            End If
        End If

        ' No crossing: the arc ends are the circle's left and right side points at centre height,
        ' each kept only where the ground is at or above Ycenter; fewer than two returns False.
        ' Esito stays False here and becomes True only if an end is later found at or below the
        ' ground.
        If Not Esito Then
            'la superfice non interseca il cerchio

            Npnt = -1
            If GeometryHelpers.Find_VALatX(X, Y, Xcenter - radius, Fls, 0) Then
                If Fls >= Ycenter Then
                    Npnt = Npnt + 1
                    ReDim Preserve A(Npnt)
                    ReDim Preserve B(Npnt)
                    A(Npnt) = Xcenter - radius
                    B(Npnt) = Ycenter
                End If
            End If

            If GeometryHelpers.Find_VALatX(X, Y, Xcenter + radius, Flg, 0) Then
                If Flg >= Ycenter Then
                    Npnt = Npnt + 1
                    ReDim Preserve A(Npnt)
                    ReDim Preserve B(Npnt)
                    A(Npnt) = Xcenter + radius
                    B(Npnt) = Ycenter
                End If
            End If

            If Npnt < 1 Then GoTo Line2

            ReDim AlphaO(1)

            AlphaO(0) = GeometryHelpers.FindAnglefromX(A(0), B(0), Xcenter, Ycenter)
            AlphaO(1) = GeometryHelpers.FindAnglefromX(A(1), B(1), Xcenter, Ycenter)

        End If

        ' For IndP = -1 index 0 drives the L side with rxx and IncludeAct, and index 1 drives the
        ' U side with rxy and IncludePas. When a flag is set the end angle becomes a resource base
        ' angle shifted by rxx (or rxy) times a resource ratio, and the point moves onto the
        ' circle as Xcenter + radius·cos, Ycenter + radius·sin; with rxx = 0 the L angle is just
        ' the base value.
        If IndP = -1 Then

            'interazione attiva
            XPL = A(0)
            YPL = B(0)
            ALPHA_L = AlphaO(0)

            ' These keep the original ends; they are replaced by the moved point only when it lies
            ' at or below the ground, so otherwise the arc still spans the original crossings.
            XPLe = XPL
            YPLe = YPL

            'interazione passiva
            XPU = A(1)
            YPU = B(1)
            ALPHA_U = AlphaO(1)

            XPUe = XPU
            YPUe = YPU

            If InputParameters.IncludeAct Then
                ALPHA_L = BinaryResources.GetDouble(10) + rxx * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                XPL = Xcenter + radius * Cos(ALPHA_L)
                YPL = Ycenter + radius * Sin(ALPHA_L)
            End If

            If InputParameters.IncludePas Then
                ALPHA_U = BinaryResources.GetDouble(397) - rxy * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                XPU = Xcenter + radius * Cos(ALPHA_U)
                YPU = Ycenter + radius * Sin(ALPHA_U)
            End If

        End If

        ' IndP = 1 mirrors the case above: index 1 feeds the L side and index 0 the U side, with
        ' the L side now using rxy and IncludePas and the U side rxx and IncludeAct.
        If IndP = 1 Then

            'interazione passiva
            XPL = A(1)
            YPL = B(1)
            ALPHA_L = AlphaO(1)

            XPLe = XPL
            YPLe = YPL

            'interazione attiva
            XPU = A(0)
            YPU = B(0)
            ALPHA_U = AlphaO(0)

            XPUe = XPU
            YPUe = YPU

            If InputParameters.IncludePas Then
                ALPHA_L = BinaryResources.GetDouble(10) + rxy * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                XPL = Xcenter + radius * Cos(ALPHA_L)
                YPL = Ycenter + radius * Sin(ALPHA_L)
            End If

            If InputParameters.IncludeAct Then
                ALPHA_U = BinaryResources.GetDouble(397) - rxx * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                XPU = Xcenter + radius * Cos(ALPHA_U)
                YPU = Ycenter + radius * Sin(ALPHA_U)
            End If

        End If

        ' The L-side wedge is tried only when its flag is on; otherwise control skips to the U
        ' side at label 10.
        If IndP = -1 Then
            If InputParameters.IncludeAct = False Then GoTo 10
        Else
            If InputParameters.IncludePas = False Then GoTo 10
        End If

        ' A wedge is built only when the moved end is at or below the ground of stage nfaseIn; a
        ' line from it with slope Tan(ALPHA_L plus a resource angle) is intersected with the
        ' profile to give PLx, PLy. If none is found the function returns True at once without
        ' rebuilding Xs, Ys or ALPHAs.
        yy = SurfaceCalculations.Y_SurfaceGeneral(nfaseIn, XPL, tForma, tMain)
        If YPL <= yy Then
            XPLe = XPL
            YPLe = YPL

            Esito = True
            mAtan = Tan(ALPHA_L + BinaryResources.GetDouble(12))
            lActive = StageArrayUtils.Find_Line_SurfaceIntersection(XPLe, YPLe, mAtan, PLx, PLy, X, Y, True)

            If lActive = False Then
                mssg &= vbCrLf & "Right intersection alpha1 not found "
                GoTo Line2
            End If
        End If
10:
        If IndP = -1 Then
            If InputParameters.IncludePas = False Then GoTo 20
        Else
            If InputParameters.IncludeAct = False Then GoTo 20
        End If

        ' Same test for the U side, with the angle reduced by another resource value; here a
        ' missed intersection only leaves lPassive False, and the surface is built without that
        ' wedge.
        yy = SurfaceCalculations.Y_SurfaceGeneral(nfaseIn, XPU, tForma, tMain)
        If YPU <= yy Then
            XPUe = XPU
            YPUe = YPU

            Esito = True
            mAtan = Tan(ALPHA_U - BinaryResources.GetDouble(14))
            lPassive = StageArrayUtils.Find_Line_SurfaceIntersection(XPUe, YPUe, mAtan, PUx, PUy, X, Y, False)

            If lPassive = False Then
                mssg &= vbCrLf & "Left intersection alpha2 not found "
            End If
        End If
20:

        Xc_Out = XPLe
        Yc_Out = XPUe

        Npnt_AR = 0
        Npnt_AL = 0

        If lActive Then
            points_before_intersection_A = 1
            ' Int of the wedge's horizontal length over SliceWidth, raised to a resource minimum,
            ' with DX_AR spreading the length evenly: length 3.0 with SliceWidth 0.5 gives 6
            ' segments of 0.5, while length 0.3 gives Int(0.6) = 0 and falls back to the minimum.
            Npnt_AR = CInt(Max(Int((XPLe - PLx) / InputParameters.SliceWidth), BinaryResources.GetDouble(15)))
            DX_AR = (XPLe - PLx) / Npnt_AR
        End If

        If lPassive Then
            points_before_intersection_P = 1
            Npnt_AL = CInt(Max(Int((PUx - XPUe) / InputParameters.SliceWidth), BinaryResources.GetDouble(15)))
            DX_AL = (PUx - XPUe) / Npnt_AL
        End If

        ' One extra slot when an upper wedge exists, for the point where the arc hands over to it.
        Npnt_CR = points_before_intersection_P

        ' The arc is sampled only when the lower end lies left of the upper end; CInt rounds
        ' instead of truncating, so length 2.6 with SliceWidth 0.5 gives 5.2, then 5 segments of
        ' 0.52. Otherwise Npnt_CL and Delta_CL stay zero and no arc points are written.
        If XPLe < XPUe Then
            Npnt_CL = CInt(Max((XPUe - XPLe) / InputParameters.SliceWidth, BinaryResources.GetDouble(43)))
            Delta_CL = (XPUe - XPLe) / Npnt_CL
        End If

        ' The upper bound is the sum of all parts, so the arrays hold one more point than the
        ' total segment count.
        ReDim Xs(Npnt_AR + Npnt_CL + Npnt_AL + Npnt_CR)
        ReDim Ys(Npnt_AR + Npnt_CL + Npnt_AL + Npnt_CR)

        ' The lower wedge starts at its ground intersection and steps right by DX_AR along the
        ' fixed slope, so its last point falls at XPLe.
        If lActive Then

            'Surface Right

            Xs(0) = PLx
            Ys(0) = PLy

            mAtan = Tan(ALPHA_L + BinaryResources.GetDouble(12))

            For i = 1 To Npnt_AR
                Xs(i) = Xs(0) + i * DX_AR
                Ys(i) = Ys(0) + mAtan * (Xs(i) - Xs(0))
            Next i

        End If

        ' Arc points lie on the lower half of the circle (negative square root); index Npnt_AR is
        ' reset to XPLe so the arc joins the wedge. With an upper wedge the loop runs one step
        ' further, and that extra point is overwritten by the upper wedge below.
        If Delta_CL > 0.0# Then

            'Circle

            Xs(Npnt_AR) = XPLe
            Ys(Npnt_AR) = -Sqrt(radius ^ 2 - (Xs(Npnt_AR) - Xcenter) ^ 2) + Ycenter

            For i = Max(Npnt_AR + points_before_intersection_A, 1) To Npnt_AR + Npnt_CL + points_before_intersection_R + points_before_intersection_P
                Xs(i) = Xs(i - 1) + Delta_CL
                Ys(i) = -Sqrt(radius ^ 2 - (Xs(i) - Xcenter) ^ 2) + Ycenter
            Next

        End If

        If lPassive Then

            'Surface LEFT

            IP = Npnt_AR + Npnt_CL + points_before_intersection_A
            ' The upper wedge begins at the arc's upper end, index IP, and steps right by DX_AL
            ' toward its ground intersection PUx.
            Xs(IP) = XPUe
            Ys(IP) = YPUe

            mAtan = Tan(ALPHA_U - BinaryResources.GetDouble(14))

            For i = IP + 1 To IP + Npnt_AL
                Xs(i) = Xs(IP) + (i - IP) * DX_AL
                Ys(i) = Ys(IP) + mAtan * (Xs(i) - Xs(IP))
            Next i

        End If

        'GET THE BIS
        ReDim ALPHAs(Npnt_AR + Npnt_CL + Npnt_AL + Npnt_CR)

        ' For each wedge segment the perpendicular bisector (slope -dx/dy) is followed to height
        ' Ycenter, and ALPHAs stores Xcenter minus the X reached; a vertical segment has a
        ' horizontal bisector and uses its midpoint. Example: segment (0,0)-(2,2), midpoint (1,1),
        ' slope -1, centre (4,5): it reaches Y = 5 at X = -3, giving 7.
        If lActive Then
            For i = 0 To Npnt_AR - 1
                mAtan = -(Xs(i + 1) - Xs(i)) / (Ys(i + 1) - Ys(i))
                Xcc = (Xs(i) + Xs(i + 1)) / 2
                Ycc = (Ys(i) + Ys(i + 1)) / 2
                If mAtan <> 0.0# Then
                    Xi_YLevel = (Ycenter - Ycc) / mAtan + Xcc
                    ALPHAs(i) = Xcenter - Xi_YLevel
                Else
                    ALPHAs(i) = Xcenter - Xcc
                End If
            Next i
        End If

        ' Arc segments get zero, since the bisector of a chord passes through the circle centre.
        For i = Npnt_AR To Npnt_AR + Npnt_CL + points_before_intersection_R - 1
            ALPHAs(i) = 0.0#
        Next i

        If lPassive Then
            ' Upper wedge values start at the arc-to-wedge joint index and use the same bisector
            ' construction.
            For i = Npnt_AR + Npnt_CL To Npnt_AR + Npnt_CL + Npnt_AL
                mAtan = -(Xs(i + 1) - Xs(i)) / (Ys(i + 1) - Ys(i))
                Xcc = (Xs(i) + Xs(i + 1)) / 2
                Ycc = (Ys(i) + Ys(i + 1)) / 2
                If mAtan <> 0.0# Then
                    Xi_YLevel = (Ycenter - Ycc) / mAtan + Xcc
                    ALPHAs(i) = Xcenter - Xi_YLevel
                Else
                    ALPHAs(i) = Xcenter - Xcc
                End If
            Next i
        End If

        ' Scanning from the end backwards drops from Xs and Ys any point whose X, rounded to a
        ' resource-given number of decimals, does not exceed its predecessor's; going backwards
        ' keeps the unchecked indices valid after each removal.
        For i = Xs.GetUpperBound(0) To 1 Step -1

            If Math.Round(Xs(i), BinaryResources.GetInt(2)) <= Math.Round(Xs(i - 1), BinaryResources.GetInt(2)) Then
                GeometryHelpers.Array_RemoveItem(Xs, i)
                GeometryHelpers.Array_RemoveItem(Ys, i)
            End If

        Next i

' Single exit: every early GoTo returns the current Esito.
Line2:

        Return Esito

    End Function

    ''' <summary>
    ''' Linearly interpolates Y at x_in along the polyline given by the two vectors, whose X may run
    ''' ascending or descending; an x_in outside the first-to-last X range returns False with Y_out
    ''' 0.
    ''' </summary>
    Public Function Y_SpecificSurface(ByRef Vector_in_X() As Double, ByRef Vector_in_Y() As Double, ByRef x_in As Double,
                                      ByRef Y_out As Double) As Boolean

        Dim Lesito As Boolean

        Lesito = False

        Dim i As Integer
        Dim n As Integer
        Dim mAtan, dummy2 As Double

        n = Vector_in_X.GetUpperBound(0)

        ' The range check uses the first and last X entries, so either direction of X is accepted.
        Dim lastX = Vector_in_X(0)
        Dim lastY = Vector_in_X(n)

        If lastX <= lastY Then
            If Not ((lastX <= x_in) = True And (x_in <= lastY) = True) Then GoTo err
        Else
            If Not ((lastY <= x_in) = True And (x_in <= lastX) = True) Then GoTo err
        End If
        Lesito = Vector_in_Y(0) <> 0.0#

        If lastX < lastY Then
            ' The first segment bracketing x_in is used, and Y follows the straight line between
            ' its ends: points (0,0) and (2,4) at x_in = 0.5 give 1.0.
            For i = 0 To n - 1
                If (x_in >= Vector_in_X(i)) = True And (x_in <= Vector_in_X(i + 1)) = True Then
                    'eureka
                    mAtan = (Vector_in_Y(i + 1) - Vector_in_Y(i)) / (Vector_in_X(i + 1) - Vector_in_X(i))
                    dummy2 = Vector_in_Y(i) + mAtan * (x_in - Vector_in_X(i))
                    Lesito = True
                    Exit For
                End If
            Next i
        Else
            For i = 0 To n - 1
                If (x_in <= Vector_in_X(i)) = True And (x_in >= Vector_in_X(i + 1)) = True Then
                    'eureka
                    mAtan = (Vector_in_Y(i + 1) - Vector_in_Y(i)) / (Vector_in_X(i + 1) - Vector_in_X(i))
                    dummy2 = Vector_in_Y(i) + mAtan * (x_in - Vector_in_X(i))
                    Lesito = True
                    Exit For
                End If
            Next i
        End If
err:
        Y_SpecificSurface = Lesito
        Y_out = dummy2

    End Function

    ''' <summary>
    ''' Reconsider the ends of a surface at the depth of a tension crack
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TensionCrack_AdjustSurface(ByRef Xs() As Double, ByRef Ys() As Double, ByRef tForma As SummaryTableBuilder.DesignSection, ByRef Elementi As SoilCodeDefaults.SoilCodeSet,
                                            tIngresso As BoringHelpers.Boring, ByRef ntLinea As Integer,
                                            ByRef v_Other_Slabs As List(Of EarthPressure.SoilLayer2),
                                            ByRef InputParameters As SlopeSearchSettings, ByRef indAP As Integer, tAssenteAderente As Boolean, ByRef CrackExternalwithZeroWater As Boolean, ByRef tMain As CountryLookup.ProjectModel)
        'reconsider Tension Crack
        ' not considering water presence
        If InputParameters.UseTensionCrack Then
            ' The depth is InputParameters.Crack_Depth unless Crack_Auto computes it from the
            ' soil.
            Dim h_depth As Double = InputParameters.Crack_Depth
            Dim c_act, FR_act As Double
            Dim i, rightIndex, Npoint As Integer
            Dim Y_Left_boundary, Y_Right_boundary, y_crestYelement As Double
            Dim y_crestbefore, y_crestafter, X_interp, Y_interp As Double

            If InputParameters.Crack_Auto Then
                ' h0 = 2*c*tg(45+phi/2)/gamma

                h_depth = 0.0#

                Dim So_act As EarthPressure.SoilLayer2

                ' Soil is sampled at the first point for indAP <= 0 and at the last point
                ' otherwise.
                If indAP <= 0 Then
                    So_act = UnitConversions.SoilAt_XYZ_DS(ntLinea, Xs(0), Ys(0), tForma, tIngresso, v_Other_Slabs, Elementi, True, tAssenteAderente, CrackExternalwithZeroWater, False, tMain.Slabs, tMain, 0.0#)
                Else
                    rightIndex = Xs.GetUpperBound(0)
                    So_act = UnitConversions.SoilAt_XYZ_DS(ntLinea, Xs(rightIndex), Ys(rightIndex), tForma, tIngresso, v_Other_Slabs, Elementi, True, tAssenteAderente, CrackExternalwithZeroWater, False, tMain.Slabs, tMain, 0.0#)
                End If

                c_act = So_act.Cohesion
                FR_act = So_act.FrictionAngle
                EarthPressure.Rankine_Ka(FR_act, True)

                ' With zero total unit weight the depth cannot be formed, so the surface is left
                ' as it is.
                If So_act.UnitWeightTotal = 0.0# Then Exit Sub

                ' Angles are in radians; c = 10, φ = 0, γ = 20 gives 2·10·tan²(π/4)/20 = 1.0.
                h_depth = 2 * c_act * Tan(PI / 4 + FR_act / 2) ^ 2 / So_act.UnitWeightTotal

            End If

            rightIndex = Xs.GetUpperBound(0)
            ' Remove points over the crack

            If indAP <= 0 Then

                ' Depth at a point is the ground level at its X minus its Y; Y_Left_boundary
                ' carries the previous point's ground level. The first pair whose earlier depth is
                ' at most h_depth and later depth exceeds it brackets the crack; with no such pair
                ' the surface is unchanged.
                Y_Left_boundary = SurfaceCalculations.Y_SurfaceGeneral(ntLinea, Xs(0), tForma, tMain)

                For i = 1 To rightIndex
                    y_crestYelement = SurfaceCalculations.Y_SurfaceGeneral(ntLinea, Xs(i), tForma, tMain)

                    If Y_Left_boundary - Ys(i - 1) <= h_depth And y_crestYelement - Ys(i) > h_depth Then
                        'i-1 height smaller, over surface
                        'i height greater, under surface

                        If i <> 1 Then
                            ' When the bracket is not the first segment, Array_RemoveItems is
                            ' called with i - 2 on both arrays, and the interpolation below then
                            ' reads indices 0 and 1 as the bracketing pair.
                            y_crestbefore = Y_Left_boundary - Ys(i - 1)
                            y_crestafter = y_crestYelement - Ys(i)
                            Npoint = i - 2
                            GeometryHelpers.Array_RemoveItems(Xs, Npoint)
                            GeometryHelpers.Array_RemoveItems(Ys, Npoint)
                        End If

                        'here new perfect crack!
                        y_crestbefore = Y_Left_boundary - Ys(0)
                        y_crestafter = y_crestYelement - Ys(1)

                        ' Find_VALinBetweenX gives X and Y at depth h_depth from the pair's
                        ' depths, and the first point moves there, so the surface starts at the
                        ' crack bottom.
                        X_interp = GeometryHelpers.Find_VALinBetweenX(h_depth, y_crestbefore, Xs(0), y_crestafter, Xs(1))
                        Y_interp = GeometryHelpers.Find_VALinBetweenX(h_depth, y_crestbefore, Ys(0), y_crestafter, Ys(1))

                        Xs(0) = X_interp
                        Ys(0) = Y_interp

                        Exit For
                    End If

                    Y_Left_boundary = y_crestYelement
                Next

            Else

                ' The right-end case scans backwards with the same depth test, Y_Right_boundary
                ' holding the ground level of the point after i.
                Y_Right_boundary = SurfaceCalculations.Y_SurfaceGeneral(ntLinea, Xs(rightIndex), tForma, tMain)
                For i = rightIndex - 1 To 0 Step -1
                    y_crestYelement = SurfaceCalculations.Y_SurfaceGeneral(ntLinea, Xs(i), tForma, tMain)
                    If Y_Right_boundary - Ys(i + 1) <= h_depth And y_crestYelement - Ys(i) > h_depth Then
                        Exit For
                    End If
                    Y_Right_boundary = y_crestYelement
                Next

                'no crack found
                If i < 0 Then Exit Sub

                ' A scan that ends without a bracket leaves i at -1 and returns above. Otherwise,
                ' unless the bracket is the last segment, both arrays are cut to upper bound i - 1
                ' before the last pair is used.
                If i <> rightIndex - 1 Then
                    Npoint = i - 1
                    ReDim Preserve Xs(Npoint)
                    ReDim Preserve Ys(Npoint)
                End If

                rightIndex = Xs.GetUpperBound(0)

                ' The end point is moved to depth h_depth between the last two points, using the
                ' ground levels held from the scan.
                y_crestbefore = (Y_Right_boundary - Ys(rightIndex - 1))
                y_crestafter = (y_crestYelement - Ys(rightIndex))

                'here new perfect crack!
                X_interp = GeometryHelpers.Find_VALinBetweenX(h_depth, y_crestbefore, Xs(rightIndex - 1), y_crestafter, Xs(rightIndex))
                Y_interp = GeometryHelpers.Find_VALinBetweenX(h_depth, y_crestbefore, Ys(rightIndex - 1), y_crestafter, Ys(rightIndex))

                Xs(rightIndex) = X_interp
                Ys(rightIndex) = Y_interp

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds a block surface: a straight base from P_L to P_U sampled at SliceWidth with at least
    ''' nMIN segments, plus straight wedges from each end up to the ground. Xleft and Xright receive
    ''' the base ends in every case.
    ''' </summary>
    Function GenerateBlockSurface(ByRef nfaseIn As Integer, ByRef Xs() As Double, ByRef Ys() As Double, ByRef ALPHAs() As Double, ByRef InputParameters As SlopeSearchSettings,
                                  ByVal Xcenter As Double, ByVal Ycenter As Double, ByVal radius As Double, ByVal IndP As Integer,
                                  ByRef X() As Double, ByRef Y() As Double, ByRef tForma As SummaryTableBuilder.DesignSection,
                                  ByRef P_L As GraphDrawing2.DataPoint, ByRef P_U As GraphDrawing2.DataPoint,
                                  ByRef rxA As Double, ByRef rxP As Double,
                                  ByRef lActive As Boolean, ByRef lPassive As Boolean, ByRef Xleft As Double, ByRef Xright As Double, ByRef tMain As CountryLookup.ProjectModel) As Boolean

        Dim i As Integer
        Dim Esito As Boolean = False

        Dim lastActive, lastPassive As Boolean

        lastActive = True
        lastPassive = True
        lActive = False
        lPassive = False

        Dim min_X, max_X, min_Y, max_Y As Double

        'find minimum x and its y coordinate
        If P_L.X <= P_U.X Then
            min_X = P_L.X
            min_Y = P_L.Y
            max_X = P_U.X
            max_Y = P_U.Y
        Else
            min_X = P_U.X
            min_Y = P_U.Y
            max_X = P_L.X
            max_Y = P_L.Y
        End If

        Dim Y_Min_X, Y_Max_X As Double
        Dim slope_line As Double = (max_Y - min_Y) / (max_X - min_X)

        Dim X_ext, Y_ext As Double
        ' The base line extended from its left end is intersected with the profile; only when that
        ' intersection lies strictly between the two points are the ground checks below made,
        ' marking an end at or above the ground as needing no wedge.
        If StageArrayUtils.Find_Line_SurfaceIntersection_Closest(min_X, min_Y, slope_line, X_ext, Y_ext, X, Y, True) Then
            'X_ext,Y_ext intersection with the surface
            Y_Min_X = SurfaceCalculations.Y_SurfaceGeneral(nfaseIn, min_X, tForma, tMain)
            Y_Max_X = SurfaceCalculations.Y_SurfaceGeneral(nfaseIn, max_X, tForma, tMain)
            If X_ext <= min_X = False Then
                If X_ext >= max_X = False Then
                    If min_Y >= Y_Min_X Then lastActive = False
                    If max_Y >= Y_Max_X Then lastPassive = False

                    If (min_X < X_ext) = True And (X_ext < max_X) = True Then
                    Else

                        If IndP <= 0 Then
                            If lastActive = True And lastPassive = True Then
                                min_X = X_ext : min_Y = Y_ext
                                lastActive = False
                            ElseIf lastActive = True And lastPassive = False Then
                                lastPassive = False : max_X = X_ext : max_Y = Y_ext
                            ElseIf lastActive = False And lastPassive = True Then
                                min_X = X_ext : min_Y = Y_ext : lastActive = False
                            End If
                        Else
                            If lastActive = True And lastPassive = True Then
                                max_X = X_ext : max_Y = Y_ext : lastPassive = False
                            ElseIf lastActive = True And lastPassive = False Then
                                lastPassive = False : max_X = X_ext : max_Y = Y_ext
                            ElseIf lastActive = False And lastPassive = True Then
                                min_X = X_ext : min_Y = Y_ext : lastActive = False
                            End If
                        End If

                    End If

                End If
            End If

        End If

        Xleft = min_X
        Xright = max_X

        Dim Wact, Wpass, xc1, yc1, xc2, yc2 As Double

        ' With both ends marked as needing no wedge nothing is built, Xs and Ys are left as passed
        ' in, and False is returned.
        If Not (lastActive = False And lastPassive = False) Then

            ' Wedge angles follow the rule in GenerateWedgeCircleSlipNEW: a resource base angle
            ' shifted by rxA or rxP times a resource ratio. For IndP = 1 the left wedge uses rxP
            ' and IncludePas and the right one rxA and IncludeAct; an angle whose flag is off
            ' stays 0.
            If IndP = -1 Then
                If InputParameters.IncludeAct Then Wact = BinaryResources.GetDouble(10) + rxA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                If InputParameters.IncludePas Then Wpass = BinaryResources.GetDouble(397) - rxP * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End If

            If IndP = 1 Then
                If InputParameters.IncludePas Then Wact = BinaryResources.GetDouble(10) + rxP * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                If InputParameters.IncludeAct Then Wpass = BinaryResources.GetDouble(397) - rxA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End If

            ' Each wedge line starts at its base end and is intersected with the profile; lActive
            ' and lPassive report success, and a missing intersection only drops that wedge.
            If lastActive = True Then
                slope_line = Tan(Wact + BinaryResources.GetDouble(12))
                lActive = StageArrayUtils.Find_Line_SurfaceIntersection_Closest(min_X, min_Y, slope_line, xc1, yc1, X, Y, True)
            End If

            If lastPassive = True Then
                slope_line = Tan(Wpass - BinaryResources.GetDouble(14))
                lPassive = StageArrayUtils.Find_Line_SurfaceIntersection_Closest(max_X, max_Y, slope_line, xc2, yc2, X, Y, False)
            End If

            Dim NPnt_1, NPnt_3, NPnt_5 As Integer
            Dim DX_1, DX_3, DX_5 As Double
            Dim Ipnt As Integer = -1

            If lActive Then
                ' The count is CInt of the wedge length over SliceWidth, at least 2: length 1.3
                ' with SliceWidth 0.5 gives 3, while length 0.4 gives CInt(0.8) = 1, raised to 2.
                ' Points stop one short of min_X, which the base writes itself.
                NPnt_1 = CInt((min_X - xc1) / InputParameters.SliceWidth)
                NPnt_1 = Max(NPnt_1, 2)
                DX_1 = (min_X - xc1) / NPnt_1
                ReDim Xs(NPnt_1)
                ReDim Ys(NPnt_1)
                slope_line = (max_Y - min_Y) / (min_X - xc1)
                For i = 0 To NPnt_1 - 1
                    Xs(i) = xc1 + (min_X - xc1) * i / NPnt_1
                    Ys(i) = yc1 + (min_Y - yc1) * i / NPnt_1
                Next
                Ipnt = NPnt_1 - 1
            End If

            ' Ipnt now indexes the next free slot (0 without a left wedge); the base writes both
            ' ends explicitly, so they equal min_X and max_X exactly, with NPnt_3 - 1 interior
            ' points.
            Ipnt = Ipnt + 1
            NPnt_3 = CInt((max_X - min_X) / InputParameters.SliceWidth)
            NPnt_3 = CInt(Max(NPnt_3, InputParameters.nMIN))
            DX_3 = (max_X - min_X) / NPnt_3
            ReDim Preserve Xs(Ipnt + NPnt_3)
            ReDim Preserve Ys(Ipnt + NPnt_3)
            Xs(Ipnt) = min_X
            Ys(Ipnt) = min_Y
            For i = 1 To NPnt_3 - 1
                Ipnt = Ipnt + 1
                Xs(Ipnt) = min_X + (max_X - min_X) * i / NPnt_3
                Ys(Ipnt) = min_Y + (max_Y - min_Y) * i / NPnt_3
            Next
            Ipnt = Ipnt + 1
            Xs(Ipnt) = max_X
            Ys(Ipnt) = max_Y

            If lPassive Then
                ' The right wedge uses the same count rule and ends exactly at its ground
                ' intersection xc2, yc2.
                NPnt_5 = CInt((xc2 - max_X) / InputParameters.SliceWidth)
                NPnt_5 = Max(NPnt_5, 2)
                DX_5 = (xc2 - max_X) / NPnt_5
                ReDim Preserve Xs(Ipnt + NPnt_5)
                ReDim Preserve Ys(Ipnt + NPnt_5)
                For i = 1 To NPnt_5 - 1
                    Ipnt = Ipnt + 1
                    Xs(Ipnt) = max_X + (xc2 - max_X) * i / NPnt_5
                    Ys(Ipnt) = max_Y + (yc2 - max_Y) * i / NPnt_5
                Next
                Ipnt = Ipnt + 1
                Xs(Ipnt) = xc2
                Ys(Ipnt) = yc2
            End If

            ' Success depends only on having a base, not on whether either wedge met the ground.
            Esito = True
        End If

        Return Esito

    End Function

#End Region

End Module
