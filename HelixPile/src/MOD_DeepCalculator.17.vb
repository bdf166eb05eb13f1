' Spreads vertical strip surcharges and line loads from the ground down to the wall nodes, and
' turns vertical stress into lateral stress with Ka, Ko or a blend of the two. For a list of
' strips, each active strip gets its own load factor and is placed left or right of the wall. Each
' node with an active spring on that side then adds the stress from DistributeSurchargeAtXZ into
' SVL or SVR. That stress is the strip's interpolated intensity times its width, divided by a base
' that widens with depth at the angle THETArad; the EffectiveLength family of methods finds that
' base. Line loads are first recast as narrow strips. Every method works on stage MyN, and SVL/SVR
' are indexed like MyW.RES.EL and summed with +=, so several surcharges add up.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports DeviceId
Imports HelixPile.MODgraphs
Imports HelixPile.MODsoils
Imports netDxf.Tables
Imports Microsoft.Office.Interop
Imports System.Math
Imports vb = Microsoft.VisualBasic
Imports Word = Microsoft.Office.Interop.Word
Imports CBIOS.PDE
Imports CBIOS.COL
Imports DevExpress.XtraReports.Parameters

Partial Module MOD_DeepCalculator
    Partial Class DeepCalculatorSimple
        ' ============================================================================================================
        ' ============================================================================================================
        ' SURCHARGES
        ' ============================================================================================================

        ' ============================================================================================================
        ' To add strip surcharges to SV.LT.STRIP
        ' ChApp = x in NormalX_ShearZ When thrust Applied on left side
        ' ChApp = x in NormalX_ShearZ When thrust Applied on right side
        Public Shared Sub StripSurcharge_ApplyFromVerticalStressAndKaOneDirection(ByRef S1 As SurchargeCalculations.SurCharge, ByRef MyW As WallAnalysis.WallSolver,
                                    ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByVal THETAdegV As Double,
                                    ByRef MyLF As Double, ByRef OptConsiderSoilPHI As Double,
                                    ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal OptIgnoreBelowExc As Boolean, ByRef P3 As CountryLookup.ProjectModel)

            ' The upper bound of the node elevations sizes all four work arrays, so index i in
            ' SVL, SVR, qLT and qRT refers to the same node as MyW.RES.EL(i).
            Dim nelmX As Integer = MyW.RES.EL.GetUpperBound(0)
            Dim NoSp As Integer = nelmX
            Dim SVL(NoSp) As Double
            Dim SVR(NoSp) As Double
            Dim qLT(NoSp) As Double
            Dim qRT(NoSp) As Double

            ' sx and dx are the first and last X of the stage's left surface polyline and are
            ' passed on as the outer limits of the spread.
            Dim sx As Double = ST.LeftSurface(0).X
            Dim dx As Double = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).X

            ' THETAdegV is turned into its complement in radians, e.g. 30 degrees gives (90 - 30)
            ' * PI / 180 = 1.047 rad; the distribution routines use this angle through Tan.
            Dim thetarad = (90 - THETAdegV) * (PI / 180)

            ' Fills the vertical stresses SVL/SVR and the q arrays for both sides in one call,
            ' taking the wall position and node elevations from MyW.RES.
            StripSurcharge_ApplyToVerticalOneDirection(S1, MyN, (MyW.RES.x), ST, DS, sx, dx, thetarad, MyW.RES.EL,
                   SVL, qLT, SVR, qRT, MyLF, OptConsiderSoilPHI, tempUserCode, P3)

            Dim MyiExc As Integer
            ' When the soil below the excavation is to be ignored, every value from the index
            ' returned by Find_iExc onward is zeroed on both sides; a negative index means nothing
            ' is cleared.
            If OptIgnoreBelowExc Then
                MyiExc = Find_iExc(MyW, ST)
                If MyiExc >= 0 Then
                    For i As Integer = MyiExc To MyW.NodeCount
                        SVL(i) = 0
                        qLT(i) = 0
                        SVR(i) = 0
                        qRT(i) = 0
                    Next
                End If
            End If

            ' The clearing must come before this call, so that zeroed nodes contribute nothing
            ' when the values are passed on over the node range 0 to nelmX.
            Surcharge_ApplySVE_toQ(MyW, MyN, ST, qLT, SVL, qRT, SVR, 0, nelmX)

        End Sub

        ''' <summary>
        ''' Returns the active lateral stress Ka * SV1 for stage MyN, or 0 when the soil is inactive
        ''' in that stage or SV1 is 0.
        ''' </summary>
        Public Overloads Shared Function SurchargeOnSpringFromKaSV(ByRef S As SoilMath.SoilData2,
                                    ByRef MyN As Integer, ByRef SV1 As Double, ByRef ST As StageListHelpers.StageSettings) As Double

            Dim OutSv As Double = 0
            If (S.IsActive(MyN)) And (SV1 <> 0) Then
                Dim DELTAd As Double = ST.Return_ActiveWallFrictionDeltaRAD(S.Fr(MyN))
                Dim Ka As Double
                ' A nonzero wall friction angle from the stage settings selects Coulomb Ka, with
                ' the fixed arguments PI / 2 and 0. With zero friction, Rankine Ka for the same
                ' soil friction angle is used.
                If DELTAd <> 0 Then
                    Ka = MODsoils.Coulomb_Ka(S.Fr(MyN), PI / 2, 0, DELTAd, True, True)
                Else
                    Ka = MODsoils.Rankine_Ka(S.Fr(MyN), True)
                End If
                OutSv = Ka * SV1
            End If
            Return OutSv
        End Function
        ''' <summary>
        ''' Returns the at-rest lateral stress Ko * SV1, or 0 when the soil is inactive in stage MyN
        ''' or SV1 is 0.
        ''' </summary>
        Public Overloads Shared Function SurchargeOnSpringFromKoSV(ByRef S As SoilMath.SoilData2, ByRef MyN As Integer,
                                    ByRef SV1 As Double, ByRef MyW As WallAnalysis.WallSolver) As Double
            Dim OutSv As Double = 0
            If (S.IsActive(MyN)) And (SV1 <> 0) Then
                OutSv = S.Ko(MyN) * SV1
            End If
            Return OutSv
        End Function

        Public Overloads Shared Function SurchargeOnSpringFromKaKoSV(ByRef S As SoilMath.SoilData2,
                                                                    ByRef MyN As Integer, ByRef SV1 As Double, ByRef MyW As WallAnalysis.WallSolver,
                                                                    ByRef ST As StageListHelpers.StageSettings) As Double

            Dim SVa As Double = SurchargeOnSpringFromKaSV(S, MyN, SV1, ST)
            Dim SVo As Double = SurchargeOnSpringFromKoSV(S, MyN, SV1, MyW)
            ' Linear blend between the active and at-rest results, weighted by ST.DriveLimitFS: 0
            ' gives the Ka value and 1 the Ko value. Example: SV1 = 10, Ka = 0.33, Ko = 0.5 and
            ' weight 0.5 give 3.3 + (5 - 3.3) * 0.5 = 4.15.
            Return SVa + (SVo - SVa) * ST.DriveLimitFS
        End Function

        ' ============================================================================================================

        ' Apply stripSurcharges According to Vertical stress DISTRIBUTION
        Public Overloads Shared Sub StripSurcharges_ApplyToVerticalStress(ByRef S1() As SurchargeCalculations.SurCharge, ByRef MyW As WallAnalysis.WallSolver,
                                                    ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer,
                                                    ByRef SVL() As Double, ByRef SVR() As Double, ByRef THETArad As Double,
                                                    ByRef TempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCase1 As Integer, ByRef tempECHO As String,
                                                    ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean,
                                                    ByRef StandardFactor As Double, ByRef MySpaceS As String)

            ' The global limits are taken as the X range of the left surface before the work is
            ' handed to StripSurcharges_ApplyToVerticalStresses.
            Dim sx As Double = ST.LeftSurface(0).X
            Dim dx As Double = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).X
            StripSurcharges_ApplyToVerticalStresses(S1, MyW, ST, DS, MyN, SVL, SVR, THETArad, sx, dx, TempUserCode, SoilCase1,
                tempECHO, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS)

        End Sub

        Public Overloads Shared Sub StripSurcharges_ApplyToVerticalStresses(ByRef S1() As SurchargeCalculations.SurCharge, ByRef MyW As WallAnalysis.WallSolver,
                                                    ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer,
                                                    ByRef SVL() As Double, ByRef SVR() As Double, ByRef THETArad As Double,
                                                    ByRef XlimLglobal As Double, ByRef XlimRglobal As Double,
                                                    ByRef TempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCase1 As Integer, ByRef tempECHO As String,
                                                    ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean,
                                                    ByRef StandardFactor As Double, ByRef MySpaceS As String)

            ' A Nothing or empty surcharge array leaves SVL and SVR untouched.
            If (S1 IsNot Nothing) Then
                If (S1.GetUpperBound(0) >= 0) Then
                    Dim usb1 As Integer = SVL.GetUpperBound(0)
                    Dim usb2 As Integer = SVR.GetUpperBound(0)
                    Dim usbW As Integer = MyW.RES.EL.GetUpperBound(0)
                    Dim LF As Double

                    ' PATCH 01
                    If usb1 <> usbW Then ReDim SVL(usbW)
                    ' A stress array whose size differs from the node count is reallocated without
                    ' Preserve. Because the arrays are passed ByRef, this clears the caller's
                    ' values; arrays of the right size keep their contents and are added to.
                    If usb2 <> usbW Then ReDim SVR(usbW)
                    For i As Integer = 0 To S1.GetUpperBound(0)
                        If S1(i).IsActive(MyN) Then
                            ' The load factor is computed per strip from its index i, so each
                            ' strip can carry a different factor before it is distributed.
                            LF = LoadFactor_StripSurcharge(MyN, S1(i), i, DS, ST, TempUserCode, SoilCase1, tempECHO, DR_Side, UseStandardFactorB, StandardFactor, MySpaceS, False, Nothing)
                            ' PATCH 01 -END
                            StripSurcharge_ApplyToVerticalStress(S1(i), MyW, ST, DS, MyN, XlimLglobal, XlimRglobal, SVL, SVR, THETArad, LF)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds one strip's vertical stress to SVL when the strip ends at or left of the wall, or
        ''' to SVR otherwise. Only nodes whose spring on that side is active in stage MyN receive a
        ''' value.
        ''' </summary>
        Public Overloads Shared Sub StripSurcharge_ApplyToVerticalStress(ByRef S1 As SurchargeCalculations.SurCharge, ByRef MyW As WallAnalysis.WallSolver,
                                                    ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer,
                                                    ByRef XlimLglobal As Double, ByRef XlimRglobal As Double,
                                                    ByRef SVL() As Double, ByRef SVR() As Double, ByRef THETArad As Double,
                                                    ByRef MyLF As Double)

            Dim SVtoApply As Double
            Dim THETArad2 As Double = THETArad

            Dim xlLocal As Double = XlimLglobal
            Dim xrLocal As Double = XlimRglobal

            ' Both X values are rounded to 4 decimals, so a strip ending exactly at the wall
            ' counts as a left-side strip despite floating-point noise.
            If Round(S1.GetX(1), 4) <= Round(MyW.RES.x, 4) Then

                ' Strip is applied on the left of the wall
                If S1.GetX(1) < XlimLglobal Then Exit Sub
                ' XR cannot go over MyW
                ' This case must be reviewed to be extended
                xrLocal = MyW.RES.x
                ' normally xLIMl = the projection of the left end of Strip SUrcharge
                xlLocal = Min(xlLocal, S1.GetX(0))

                ' Before this loop, a strip ending left of XlimLglobal has already been skipped.
                ' The right limit is pinned at the wall, and the left limit is widened to the
                ' strip's left end when that lies further out, e.g. a global limit of -20 and a
                ' strip starting at -25 give -25.
                For i As Integer = 0 To MyW.RES.EL.GetUpperBound(0)
                    ' SVL valid from SoilLEFT
                    If MyW.ActiveSpringsB(i).IsActive(MyN) Then
                        ' Returns in DecimalUnits
                        SVtoApply = DistributeSurchargeAtXZ(S1, MyN, MyW.RES.x, MyW.RES.EL(i), ST, DS,
                        xlLocal, xrLocal, THETArad2, MyLF)
                        ' Adding rather than assigning lets every strip in a list accumulate in
                        ' the same array.
                        SVL(i) += SVtoApply
                    End If
                Next

            Else
                ' Strip is applied on the right of the wall
                If S1.GetX(0) > XlimRglobal Then Exit Sub
                ' XL cannot go over MyW
                ' This case must be reviewed to be extended
                xlLocal = MyW.RES.x
                ' Mirror of the left side: the left limit is pinned at the wall, and the right
                ' limit is widened to the strip's right end when that lies beyond XlimRglobal.
                xrLocal = Max(xrLocal, S1.GetX(1))

                ' The right side checks passive springs and evaluates at MyW.XCoordinate rather
                ' than MyW.RES.x.
                For i As Integer = 0 To MyW.RES.EL.GetUpperBound(0)
                    ' SVR valid from SoilRIGHT
                    If MyW.PassiveSpringsB(i).IsActive(MyN) Then
                        ' Returns in DecimalUnits
                        SVtoApply = DistributeSurchargeAtXZ(S1, MyN, MyW.XCoordinate, MyW.RES.EL(i), ST, DS, xlLocal, xrLocal, THETArad2, MyLF)
                        SVR(i) += SVtoApply
                    End If
                Next

            End If

        End Sub

        ' Return SV on point and subm Xlim
        Public Overloads Shared Function DistributeSurchargeAtXZ(ByRef S1 As SurchargeCalculations.SurCharge, ByRef MyN As Integer, ByRef x As Double, ByRef Z As Double,
                                             ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection,
                                             ByRef xLimL As Double, ByRef xLimR As Double,
                                             ByRef THETArad As Double, ByRef LF As Double) As Double
            Dim SVtoApply As Double
            ' A zero load factor returns 0 at once, without evaluating the geometry.
            If LF = 0 Then Return 0

            If S1.IsActive(MyN) Then
                ' Strips placed on the wall contribute 0 here. An inactive strip also yields 0,
                ' because SVtoApply keeps its default value.
                If S1.IsOnWall Then
                    ' Inclusion in SV.LT.Buoy
                    Return 0
                Else

                    ' PATCH 09

                    SVtoApply = DistributeVerticalSurchageAtXZspecial(S1, MyN, x, Z, THETArad, xLimL, xLimR)

                    ' PATCH 09 - END
                    SVtoApply *= LF
                End If
            End If

            Return SVtoApply

        End Function

        ''' <summary>
        ''' Returns False if any surface point with X inside [xL, xR] has an elevation that differs
        ''' from z at 4 decimals. Points outside the range are ignored, and an empty array gives
        ''' True.
        ''' </summary>
        Public Overloads Shared Function StageSurfacePointsAreHorizontal(ByRef S() As GraphDrawing2.DataPoint, ByRef xL As Double,
                                        ByRef xR As Double, ByRef z As Double) As Boolean
            StageSurfacePointsAreHorizontal = True
            For i = 0 To S.GetUpperBound(0)
                If PointIsWithin(S(i).X, xL, xR) Then
                    If Round(S(i).Y, 4) <> Round(z, 4) Then StageSurfacePointsAreHorizontal = False
                End If
            Next
        End Function
        ''' <summary>
        ''' The test is inclusive: x equal to xL or xR counts as within.
        ''' </summary>
        Public Overloads Shared Function PointIsWithin(ByVal x As Double, ByRef xL As Double, ByRef xR As Double) As Boolean
            PointIsWithin = True
            If x < xL Or x > xR Then PointIsWithin = False
        End Function

        ''' <summary>
        ''' Spreads a uniform intensity q on segment xL..xR to the point (x, Z) through the
        ''' restricted effective length, keeping the force q * |xR - xL| constant; e.g. q = 10 on a
        ''' length of 2 with an effective length of 4 gives 5.
        ''' </summary>
        Public Shared Function DistributeVerticalSurchargeAtXZ(ByRef q As Double, ByRef xL As Double, ByRef xR As Double,
            ByRef Zb As Double, ByRef x As Double, ByRef Z As Double, ByRef xLimL As Double, ByRef xLimR As Double,
            ByRef THETArad As Double) As Double

            ' A zero-length segment or a zero effective length yields 0 (Nothing for a Double), so
            ' the division never meets a zero divisor.
            If Abs(xL - xR) <> 0 Then
                Dim EffectiveLength As Double = EffectiveLengthAtElevationRestricted(xL, xR, Zb, x, Z, xLimL, xLimR, THETArad)
                If EffectiveLength = 0 Then Return Nothing
                Dim ActualLength As Double = Abs(xR - xL)

                Return q * ActualLength / EffectiveLength
            End If

        End Function

        ' ===========================================================================================================================

        ' DISTRIBUTES surcharge q at X/Z ONTO VERTICAL STRESS
        Public Shared Function DistributeVerticalSurchageAtXZspecial(ByRef S As SurchargeCalculations.SurCharge, ByRef MyN As Integer,
            ByRef X As Double, ByRef Z As Double, ByRef THETArad As Double,
            ByRef XlimL As Double, ByRef XlimR As Double) As Double

            ' A zero-width strip returns 0.
            If Abs(S.GetX(1) - S.GetX(0)) <> 0 Then
                Dim Z0rat As Double
                ' Z0rat comes back as a position from 0 to 1 and is used to interpolate the
                ' intensity between the strip's two end values.
                Dim EffectiveBaseLength As Double = EffectiveBaseLengthAtElevation(S, MyN, X, Z, THETArad, XlimL, XlimR, True, Z0rat)
                If EffectiveBaseLength = 0 Then Return Nothing
                Dim ActualLength As Double = Abs(S.GetX(1) - S.GetX(0))

                ' The interpolated intensity times the strip width is divided by the spread base.
                ' Example: end values 10 and 20, Z0rat 0.5, width 2 and base 5 give (0.5 * 10 +
                ' 10) * 2 / 5 = 6.
                Return (Z0rat * (S.GetStageZ(1, MyN) - S.GetStageZ(0, MyN)) + S.GetStageZ(0, MyN)) *
                    (S.GetX(1) - S.GetX(0)) / EffectiveBaseLength
            End If

        End Function
        ' ===========================================================================================================================

        ' Integrates load on the nodes of Shell.LT.STRIP
        Public Shared Function IntegrateStripSurchargeDistribution(ByRef S1 As SurchargeCalculations.SurCharge, ByRef MyN As Integer,
            ByRef x As Double, ByRef z As Double, ByRef xLimL As Double, ByRef xLimR As Double, ByRef THETArad As Double,
            ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection) As Double

            ' SV accumulates the contribution of every sub-segment and stays 0 when the strip has
            ' zero width.
            Dim SV As Double

            ' To draw the 1^ or 4^ edge of a SurchargeStrip
            Dim xp(0 To 1) As Double
            Dim yp(0 To 1) As Double

            ' The strip's two end points start the polyline along which the load is integrated.
            xp(0) = S1.GetX(0)
            yp(0) = S1.GetZ(0, MyN)
            xp(1) = S1.GetX(1)
            yp(1) = S1.GetZ(1, MyN)

            ' For a strip not flagged as on the surface, the left-surface vertices between its
            ' ends are inserted, so the sub-segments follow the ground profile.
            If Not S1.IsSurface Then
                InsertStageSurfacePoints(xp, yp, ST, S1.GetX(0), S1.GetX(1), S1.GetZ(0, MyN), S1.GetZ(1, MyN))
            End If

            Dim Q0rat As Double
            Dim LT As Double
            Dim Nd As Double
            If S1.GetX(0) <> S1.GetX(1) Then
                ' Q0rat is the change of intensity per unit of X, used to find each sub-segment's
                ' average load.
                Q0rat = (S1.GetStageZ(1, MyN) - S1.GetStageZ(0, MyN)) / (S1.GetX(1) - S1.GetX(0))
                LT = 1
                ' LT is the target sub-segment length (1, or 0.5 when UnitSystem > 1) and Nd is
                ' the minimum number of sub-segments per polyline piece.
                If DS.ProjectInfo.UnitSystem > 1 Then LT = 0.5
                Nd = 10

                For i As Integer = 0 To xp.GetUpperBound(0) - 1
                    ' The piece length divided by LT is converted to an Integer (rounded) and then
                    ' raised to at least Nd. Example: a length of 4 with LT 1 gives 4, raised to
                    ' 10, so Li = 0.4; a length of 30 keeps 30 pieces of 1.
                    Dim Nseg As Integer = (xp(i + 1) - xp(i)) / LT
                    Nseg = Max(Nseg, Nd)
                    Dim Li As Double = (xp(i + 1) - xp(i)) / (Nseg)
                    Dim Hi As Double = (yp(i + 1) - yp(i)) / Nseg

                    For j As Integer = 0 To Nseg - 1
                        Dim XG As Double = xp(i) + Li * j
                        ' XG is the sub-segment's left end and ZG its mid elevation, while Qav is
                        ' the intensity at its mid X.
                        Dim ZG As Double = yp(i) + Hi * j + Hi * 0.5
                        Dim Qav As Double = S1.GetStageZ(0, MyN) + Q0rat * (XG + Li / 2 - S1.GetX(0))
                        ' Each sub-segment is treated as its own uniform strip based at its own
                        ' elevation, and the results are summed.
                        SV += DistributeVerticalSurchargeAtXZ(Qav, XG, XG + Li, ZG, x, z, xLimL, xLimR, THETArad)
                    Next
                Next
            End If

            Return SV

        End Function

        ''' <summary>
        ''' Rebuilds X and Y as a polyline from (x1, y1) to (x2, y2). Surface vertices are added
        ''' only when x2 does not pass the last left-surface X, and only if they lie beyond the last
        ''' accepted X and before x2. Example: surface X 0, 2, 4, 6 and ends 1 and 5 give X = 1, 2,
        ''' 4, 5.
        ''' </summary>
        Public Shared Sub InsertStageSurfacePoints(ByRef X() As Double, ByRef Y() As Double, ByRef ST As StageListHelpers.StageSettings,
            ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double)
            ' ReDim without Preserve discards whatever the caller's arrays held.
            ReDim X(0)
            ReDim Y(0)
            Dim Ni As Integer = 0
            X(0) = x1
            Y(0) = y1
            Dim mub As Integer = ST.LeftSurface.GetUpperBound(0)
            If Round(x2, 4) <= Round(ST.LeftSurface(mub).X, 4) Then
                For i = 0 To ST.LeftSurface.GetUpperBound(0)
                    If ST.LeftSurface(i).X > X(Ni) And ST.LeftSurface(i).X < x2 Then
                        Ni += 1
                        ReDim Preserve X(Ni)
                        ReDim Preserve Y(Ni)
                        X(Ni) = ST.LeftSurface(i).X
                        Y(Ni) = ST.LeftSurface(i).Y
                    End If
                Next
            End If
            ' The end point is always appended, so the result has at least two points.
            Ni += 1
            ReDim Preserve X(Ni)
            ReDim Preserve Y(Ni)
            X(Ni) = x2
            Y(Ni) = y2
        End Sub

        ' Calculates the length of the plateau xr-xl at elevation Zb
        ' Zb: elevation where Qxz is intersected
        ' X,Z: coordinates of P taken as reference for Qzx
        Public Shared Function EffectiveLengthAtElevation(ByRef xL As Double, ByRef xR As Double, ByRef Zb As Double,
            ByRef x As Double, ByRef Z As Double, ByRef xLimL As Double, ByRef xLimR As Double,
            ByRef THETArad As Double) As Double

            ' A point above the base elevation Zb gets 0. tgA is -Tan(THETArad), so the spread
            ' lines fall as they move away from the segment.
            If Z > Zb Then Return Nothing

            'Calculates the length fo the plateau at height Zb
            Dim tgA As Double = -Tan(THETArad)
            ' Quote Zb=Z without restrictions only usign xL, xR
            Dim Zp As Double

            ' PATCH 06 BEGIN
            Dim xso As Double
            ' For a point right of the segment, Zp is the spread line from xR at the point's X.
            ' Only points at or below it get a length, which runs from x back to xL moved outward
            ' by the depth / tan and clamped at xLimL. Example: 45 degrees, xL 2, xR 4, Zb 0, x 6,
            ' Z -3 give Zp -2, xso = -1 and length 7.
            If x >= xR Then
                ' Projections of X of P on SlopeR = Zp
                Zp = Zb + tgA * (x - xR)
                ' P above SlopeR-> P is ACTIVE
                ' else P under SlopeR, Zb not meaniful
                If Z <= Zp Then
                    xso = xL + (Zb - Z) / tgA
                    ' Eventual restriction
                    xso = Max(xso, xLimL)
                    Return (x - xso)
                Else
                    Return Nothing
                End If

            ElseIf x <= xL Then
                ' Mirror case for a point left of the segment; the value is assigned to the
                ' function name, so it is returned at End Function.
                Zp = Zb - tgA * (x - xL)
                If Z <= Zp Then
                    xso = xR - (Zb - Z) / tgA
                    xso = Min(xso, xLimR)
                    EffectiveLengthAtElevation = xso - x
                Else
                    Return Nothing
                End If
            Else
                ' For a point above the segment, both ends move outward by (Zb - Z) / tan before
                ' clamping; e.g. width 2 and depth 3 at 45 degrees give 2 + 3 + 3 = 8.
                xso = xR - (Zb - Z) / tgA
                Dim xsi = xL + (Zb - Z) / tgA
                xsi = Max(xsi, xLimL)
                xso = Min(xso, xLimR)
                ' Return EffectiveLength
                Return Abs(xsi - xso)
            End If

            ' PATCH 06 END

        End Function
        ''' <summary>
        ''' Same as EffectiveLengthAtElevation except for a point beside the segment: there, the far
        ''' end is placed by the point's horizontal offset rather than by its depth.
        ''' </summary>
        Public Shared Function EffectiveLengthAtElevationRestricted(ByRef xL As Double, ByRef xR As Double, ByRef Zb As Double,
            ByRef x As Double, ByRef Z As Double, ByRef xLimL As Double, ByRef xLimR As Double,
            ByRef THETArad As Double) As Double

            If Z > Zb Then Return Nothing

            'Calculates the length fo the plateau at height Zb
            Dim tgA As Double = -Tan(THETArad)
            ' Quote Zb=Z without restrictions only usign xL, xR
            Dim Zp As Double

            ' PATCH 06 BEGIN
            Dim xso As Double
            If x >= xR Then
                ' Projections of X of P on SlopeR = Zp
                Zp = Zb + tgA * (x - xR)
                ' P above SlopeR-> P is ACTIVE
                ' else P under SlopeR, Zb not meaniful
                If Z <= Zp Then
                    ' Example: xL 2, xR 4 and x 6 give xso = 2 - 2 = 0 and a length of 6 at any
                    ' depth, as long as the point is under the spread line.
                    xso = xL - (x - xR)
                    xso = Max(xso, xLimL)
                    Return x - xso
                Else
                    Return Nothing
                End If

            ElseIf x <= xL Then
                Zp = Zb - tgA * (x - xL)
                If Z <= Zp Then
                    ' Mirror: xso = xR + (xL - x), so the length is xR + xL - 2x before clamping
                    ' at xLimR.
                    xso = xR + (xL - x)
                    xso = Min(xso, xLimR)
                    EffectiveLengthAtElevationRestricted = xso - x
                Else
                    Return Nothing
                End If
            Else
                xso = xR - (Zb - Z) / tgA
                Dim xsi = xL + (Zb - Z) / tgA
                xsi = Max(xsi, xLimL)
                xso = Min(xso, xLimR)
                ' Return EffectiveLength
                Return Abs(xsi - xso)
            End If

            ' PATCH 06 END

        End Function

        ' =========================


        ' Calculates EffBaseLength of ActualSurcharge q at P(X,Z)
        ' at the end of the function Z0rat is updated
        Public Shared Function EffectiveBaseLengthAtElevation(ByRef S As SurchargeCalculations.SurCharge, ByRef MyN As Integer,
            ByRef x As Double, ByRef Z As Double, ByRef THETArad As Double,
            ByRef XlimL As Double, ByRef XlimR As Double, ByVal OptLimitAt2ndProjection As Boolean,
            ByRef Z0rat As Double) As Double

            'Calculate baseLENGTH of plateau at height Zb=Z
            Dim tga As Double = -Tan(THETArad)
            ' The method picks one of three cases by where x lies relative to the strip ends. It
            ' returns the base length, or 0 for a point outside the loaded zone, and sets Z0rat
            ' only when a length is found.
            Dim xc As Double
            Dim ZpR As Double
            Dim Zp2 As Double

            ' Example for a point right of the strip: X0 0, X1 2, both end elevations 0 and 45
            ' degrees, with x 4 and Z -3, give ZpR -2, xc -2, Zp2 -8, Z0rat 5/6 and length 6.
            If x >= S.GetX(1) Then
                ' LEFT CASE
                If Z > S.GetZ(1, MyN) Then Return Nothing
                ' Projection of Point[x, z] on the strip slope
                ZpR = S.GetZ(1, MyN) + tga * (x - S.GetX(1))
                ' Point below the strip slope
                If Z > ZpR Then Return Nothing
                ' xc is where the spread line from the strip's X0 end reaches elevation ZpR,
                ' clamped next so it does not pass XlimL.
                xc = S.GetX(0) - (ZpR - S.GetZ(0, MyN)) / tga

                xc = Max(xc, XlimL)

                ' Zp2 is a line at the same angle through (xc, ZpR), evaluated at x, and points
                ' below it get 0. When the option is False, Zp2 stays 0, so Z0rat becomes Z / ZpR.
                If OptLimitAt2ndProjection Then
                    Zp2 = ZpR + tga * (x - xc)
                    If Z < Zp2 Then Return Nothing
                End If
                Z0rat = (Z - Zp2) / (ZpR - Zp2)
                ' PATCH  END


                EffectiveBaseLengthAtElevation = x - xc

            ElseIf x <= S.GetX(0) Then
                ' RIGHT CASE
                If Z > S.GetZ(0, MyN) Then Return Nothing
                'Projection of Point[x, z] on the strip slope
                ZpR = S.GetZ(0, MyN) - tga * (x - S.GetX(0))
                ' Point below the strip slope
                If Z > ZpR Then Return Nothing
                ' Mirror of the left case: the spread from the X1 end sets xc, clamped at XlimR.
                xc = S.GetX(1) + (ZpR - S.GetZ(1, MyN)) / tga
                ' PATCH STR.LT.SANDW BEGIN

                xc = Min(xc, XlimR)
                If OptLimitAt2ndProjection Then
                    Zp2 = ZpR - tga * (x - xc)
                    If Z < Zp2 Then Return Nothing
                End If
                Z0rat = (Z - Zp2) / (ZpR - Zp2)
                ' PATCH STR.LT.SANDW END

                EffectiveBaseLengthAtElevation = xc - x
            Else
                ' X within the plateau of the SURCHARGE
                If Z > S.GetZ(0, MyN) Then
                    Return Nothing
                End If
                ' Under the plateau, the base is the width plus 2 * depth / tan, spreading on both
                ' sides, and Z0rat is the horizontal fraction. Example: width 2, depth 3 and 45
                ' degrees give 8, and x at 0.5 from X0 gives Z0rat 0.25.
                Dim ActualLength As Double = S.GetX(1) - S.GetX(0)
                Dim BetaAngle As Double = 2
                EffectiveBaseLengthAtElevation = ActualLength + Abs(BetaAngle * (Z - S.GetZ(0, MyN)) / tga)
                Z0rat = (x - S.GetX(0)) / (S.GetX(1) - S.GetX(0))
            End If

        End Function

        ' =================================================================================================
        ' =================================================================================================
        ' LINE LOADS
        ' =================================================================================================
        ' =================================================================================================

        ' FOR BOTH STRIP AND DESIGN SECTION DISTRIBUTION. The Array is transferred to be used in SLOPE.LT.STAB.

        Public Overloads Shared Sub LineLoad_ApplyToWallWithDistributionAngle(ByRef L As LineLoads.LineLoad, ByRef MyW As WallAnalysis.WallSolver,
            ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer,
            ByVal THETAdegV As Double, ByRef MyLF As Double, ByRef OptConsiderSoilPHI As Double,
            ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef OptUseElasticToSVE As Boolean,
            ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef OptDistApproach As Integer,
            ByRef MyWi As WallInstance, ByRef P3 As CountryLookup.ProjectModel)

            ' Strip width 0.5 by default, 0.2 in the other unit systems

            Dim S1 As New SurchargeCalculations.SurCharge
            Dim Alpha As Double = 0.5
            If P3.GeneralInfo.UnitSystem > 1 Then Alpha = 0.2
            ' The stage array must be sized to MyN before Stages(MyN) is written below.
            S1.RedimPreserveStages(MyN)
            S1.X1 = L.XPosition - Alpha / 2
            S1.X2 = L.XPosition + Alpha / 2
            S1.Stages(MyN).IsActive = True
            ' A strip that would cross the wall is shifted so it ends (load on the left) or starts
            ' (load on the right) at the wall, keeping width Alpha. A load exactly at the wall X
            ' stays centred.
            If L.XPosition < MyW.RES.x Then
                If S1.GetX(1) > MyW.RES.x Then
                    S1.X2 = MyW.RES.x
                    S1.X1 = MyW.RES.x - Alpha
                End If
            ElseIf L.XPosition > MyW.RES.x Then
                If S1.GetX(0) < MyW.RES.x Then
                    S1.X1 = MyW.RES.x
                    S1.X2 = MyW.RES.x + Alpha
                End If
            End If

            ' Dividing by Alpha keeps the total force, e.g. Pz 10 on a 0.5 strip gives 20 per
            ' unit. The second end copies the first, so the strip is uniform.
            S1.Stages(MyN).qZ1 = L.PzLoads(MyN) / Alpha
            S1.Stages(MyN).qZ2 = S1.GetStageZ(0, MyN)

            ' The strip then goes through the same Ka-based vertical-stress path as an ordinary
            ' strip surcharge, with the True flag set.
            StripSurcharges_ApplyFromVerticalStressAndKa(S1, MyW, ST, DS, MyN, THETAdegV,
            MyLF, True, OptConsiderSoilPHI, tempUserCode, OptUseElasticToSVE, MySoils, MyB, OptDistApproach, P3)

        End Sub
    End Class

End Module
