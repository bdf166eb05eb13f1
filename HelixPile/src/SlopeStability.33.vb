' Finds the governing passive wedge value at a wall point (Xw, Ze) by stepping a candidate exit
' point X along the ground surface on one side of the wall. Each X is handed to Rx_Pass_NEW, and
' every result is kept in the output arrays. A first pass counts the steps and sizes the arrays,
' and a second pass with the same bounds and step fills them. While filling, it tracks floored
' minimums of the main value and of its two companion values, and returns these through the
' result, Ur and Uz.
Imports System.Math

Partial Friend Module SlopeStability

    ''' <summary>
    ''' The ByRef parameters PX, PY, SU, UpsiVe, UpsiHo, Pmax, SUmax, Ur and Uz are outputs that
    ''' this function overwrites; the rest are inputs it passes on to surface, soil and wedge
    ''' routines.
    ''' </summary>
    Public Function PassiveWedgeForce_AtXZ(ByVal iStage As Integer, ByVal iSide As Integer, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef Xw As Double, ByRef Ze As Double, ByRef Solver As WallAnalysis.WallSolver, ByRef Lim_target As StageListHelpers.StageSettings, ByRef Lim_Slip As StageListHelpers.StageSettings, ByRef ijk As Integer, ByRef PerMatLine As List(Of EarthPressure.SoilLayer2), ByRef Refine As BoringHelpers.Boring, ByRef OptLim As SoilCodeDefaults.SoilCodeSet, ByRef DesignSec As SummaryTableBuilder.DesignSection, ByRef DrawSlip As Boolean, ByRef PX() As Double, ByRef PY() As Double, ByRef SU() As Double, ByRef Pmax As Double, ByRef SUmax As Double, ByRef SoilSurface_IgnoreDrvaing As Boolean, ByRef UpsiVe() As Double, ByRef UpsiHo() As Double, ByRef Ur As Double, ByRef Uz As Double, ByRef plslic As WallAnalysis.RetainingWall, ByRef Z As CountryLookup.ProjectModel) As Double
        ' F gates the main-minimum update below and is passed to every Rx_Pass_NEW call; it is
        ' reset after the first accepted minimum.
        Dim F As Integer = BinaryResources.GetInt(1)
        Dim F_H, F_P As Integer
        Dim Pwfc_tmp As Double
        Dim SU_iH, SU_ip As Double
        Dim s1 As Double
        Dim GammaDrive1 As Double
        Dim SoilCh_ds As EarthPressure.SoilLayer2
        Dim X As Double

        Select Case ijk
            Case BinaryResources.GetInt(0)
                s1 = BinaryResources.GetDouble(9) / Z.GeneralInfo.w
            Case Is >= BinaryResources.GetInt(3)
                s1 = BinaryResources.GetDouble(9) / Z.GeneralInfo.w
        End Select

        ' These resource multipliers are the default near and far offsets of the search range;
        ' when wedge optimization is on, the wedge settings replace them.
        GammaDrive1 = BinaryResources.GetDouble(248)
        Dim gamma As Double = BinaryResources.GetDouble(60)

        If Lim_target.WedgeSettingsData.UseWedgeOptimization = True Then

            GammaDrive1 = Lim_target.WedgeSettingsData.MaxSpacing
            gamma = Lim_target.WedgeSettingsData.MaxSpacingFactor
            ' The soil at the wall point is looked up only when optimization is on, and SoilCh_ds
            ' is read only inside the matching optimization blocks.
            SoilCh_ds = UnitConversions.SoilAt_XYZ_DS(iStage, Xw, Ze, DesignSec, Refine, PerMatLine, OptLim, CBool(BinaryResources.GetInt(0)), DrawSlip, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), Z.Slabs, Z, BinaryResources.GetDouble(8))
        End If
        Dim RightWaterElev, LeftWaterElev As Double
        Lim_target.GetLeftRightWaterElev(RightWaterElev, LeftWaterElev, Xw)

        ' (ySurfGeneral - Ze) is the depth of the wall point below the general surface, and both
        ' search offsets scale with it.
        Dim ySurfGeneral = SurfaceCalculations.Y_SurfaceGeneral(iStage, Xw, DesignSec, Z)
        Dim X3 As Double
        Dim X4 As Double
        Dim nSlip As Integer
        Dim Xi As Double

        nSlip = -1

        ' One side searches toward increasing X; the iSide = -1 branch mirrors it with negated
        ' offsets and a negative step.
        If iSide = BinaryResources.GetInt(0) Then

            ' Example: surface at 10 and Ze at 4 give a depth of 6, so a multiplier of 1.5 puts X3
            ' at 9 from the wall.
            X3 = GammaDrive1 * (ySurfGeneral - Ze)
            X4 = gamma * (ySurfGeneral - Ze)

            If Lim_target.WedgeSettingsData.UseWedgeOptimization = True Then
                ' With optimization, each offset is also scaled by the tangent of a resource angle
                ' plus the design friction angle over a resource divisor, so stronger soil widens
                ' the range.
                X3 = (ySurfGeneral - Ze) * GammaDrive1 * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FrictionAngle / BinaryResources.GetDouble(11))
                X4 = (ySurfGeneral - Ze) * gamma * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FrictionAngle / BinaryResources.GetDouble(11))
                ' When drained behaviour is ignored and the soil type matches the resource code,
                ' the peak friction angle is used in place of the design angle.
                If SoilSurface_IgnoreDrvaing = True Then
                    If SoilCh_ds.SoilType = BinaryResources.GetInt(0) Then
                        X3 = (ySurfGeneral - Ze) * GammaDrive1 * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FRpeak / BinaryResources.GetDouble(11))
                        X4 = (ySurfGeneral - Ze) * gamma * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FRpeak / BinaryResources.GetDouble(11))

                    End If
                End If
            End If

            Dim XToSu_MIN, XToSu_MIN_atH, XToSu_MIN_atPmax As Double

            ' All three minimums start from the same resource sentinel, so with no accepted sample
            ' the result and Ur/Uz return that sentinel.
            XToSu_MIN = BinaryResources.GetDouble(252)
            XToSu_MIN_atH = BinaryResources.GetDouble(252)
            XToSu_MIN_atPmax = BinaryResources.GetDouble(252)
            Pwfc_tmp = BinaryResources.GetDouble(8)
            Dim tx As Double
            tx = BinaryResources.GetDouble(17)
            ' The step is the smaller of a resource default and the span divided into a resource
            ' number of parts, which keeps a short range sampled at several points.
            tx = Min(tx, Abs(X4 - X3) / BinaryResources.GetDouble(97))
            ' A zero step would keep the For loop from ever advancing, so a resource fallback step
            ' replaces it.
            If (tx = BinaryResources.GetDouble(8)) Then
                tx = BinaryResources.GetDouble(16)
            End If
            nSlip = -1
            ' This counting loop must use the same bounds and step as the filling loop, or the
            ' indexes would overrun the arrays.
            For X = Xw + X3 To Xw + X4 Step tx
                nSlip = nSlip + BinaryResources.GetInt(0)
            Next
            ' If Xw + X3 is already past Xw + X4, the counting loop never runs, nSlip stays -1,
            ' and the arrays become zero-length.
            ReDim PX(0 To nSlip)
            ReDim PY(0 To nSlip)
            ReDim SU(0 To nSlip)
            ReDim UpsiVe(0 To nSlip)
            ReDim UpsiHo(0 To nSlip)
            nSlip = -1
            For X = Xw + X3 To Xw + X4 Step tx
                ' Xi is the height of the surface at X above Ze, divided by the horizontal
                ' distance from the wall; it sets the stopping test below.
                Xi = (SurfaceCalculations.Y_Surface(iStage, X, Lim_target, plslic, Z, CBool(BinaryResources.GetInt(1))) - Ze) / (X - Xw)
                ' Rx_Pass_NEW returns the value for this exit point and also passes back SU_iH,
                ' SU_ip and the flags F_H and F_P that gate their minimums.
                Pwfc_tmp = Rx_Pass_NEW(iStage, Solver, Options, iSide, Ze, Xw, X, Lim_target, Lim_Slip, Refine, BinaryResources.GetDouble(8), tx, BinaryResources.GetDouble(8), F, ijk, PerMatLine, OptLim, DesignSec, DrawSlip, SoilSurface_IgnoreDrvaing, SU_iH, SU_ip, F_H, F_P, plslic, Z)
                nSlip = nSlip + BinaryResources.GetInt(0)
                PX(nSlip) = X
                PY(nSlip) = SurfaceCalculations.Y_Surface(iStage, X, Lim_target, plslic, Z, CBool(BinaryResources.GetInt(1)))
                SU(nSlip) = Pwfc_tmp
                UpsiVe(nSlip) = SU_iH
                UpsiHo(nSlip) = SU_ip
                ' A new main minimum is floored with a resource value by Max and records its X and
                ' surface Y in Pmax and SUmax.
                If Pwfc_tmp < XToSu_MIN And F > BinaryResources.GetInt(0) Then
                    XToSu_MIN = Pwfc_tmp
                    XToSu_MIN = Max(XToSu_MIN, BinaryResources.GetDouble(8))
                    F = BinaryResources.GetInt(0)
                    Pmax = X
                    SUmax = PY(nSlip)
                End If
                ' The two companion minimums are tracked the same way, but they do not move Pmax
                ' or SUmax.
                If SU_iH < XToSu_MIN_atH And F_H > BinaryResources.GetInt(0) Then
                    XToSu_MIN_atH = SU_iH
                    XToSu_MIN_atH = Max(XToSu_MIN_atH, BinaryResources.GetDouble(8))
                End If
                If SU_ip < XToSu_MIN_atPmax And F_P > BinaryResources.GetInt(0) Then
                    XToSu_MIN_atPmax = SU_ip
                    XToSu_MIN_atPmax = Max(XToSu_MIN_atPmax, BinaryResources.GetDouble(8))
                End If
                ' The scan stops early once Xi drops below a resource threshold or becomes
                ' infinite, so array entries after the exit point keep default values.
                If Xi < BinaryResources.GetDouble(1) OrElse Double.IsInfinity(Xi) Then
                    Exit For
                End If
            Next
            ' Ur and Uz get the companion minimums, and the function result is the main minimum.
            Ur = XToSu_MIN_atH
            Uz = XToSu_MIN_atPmax
            PassiveWedgeForce_AtXZ = XToSu_MIN

        ElseIf iSide = -1 Then

            ' Negating the offsets puts the range on the other side of the wall, left of Xw.
            X3 = -GammaDrive1 * (ySurfGeneral - Ze)
            X4 = -gamma * (ySurfGeneral - Ze)

            If Lim_target.WedgeSettingsData.UseWedgeOptimization = True Then
                X3 = -(ySurfGeneral - Ze) * GammaDrive1 * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FrictionAngle / BinaryResources.GetDouble(11))
                X4 = -(ySurfGeneral - Ze) * gamma * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FrictionAngle / BinaryResources.GetDouble(11))
                If SoilSurface_IgnoreDrvaing = True Then
                    If SoilCh_ds.SoilType = BinaryResources.GetInt(0) Then
                        X3 = -(ySurfGeneral - Ze) * GammaDrive1 * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FRpeak / BinaryResources.GetDouble(11))
                        X4 = -(ySurfGeneral - Ze) * gamma * Tan(BinaryResources.GetDouble(231) + SoilCh_ds.FRpeak / BinaryResources.GetDouble(11))

                    End If
                End If
            End If


            Dim XToSu_MIN, XToSu_MIN_atH, XToSu_MIN_atPmax As Double

            XToSu_MIN = BinaryResources.GetDouble(252)
            XToSu_MIN_atH = BinaryResources.GetDouble(252)
            XToSu_MIN_atPmax = BinaryResources.GetDouble(252)
            Pwfc_tmp = BinaryResources.GetDouble(8)
            Dim tx As Double
            tx = BinaryResources.GetDouble(17)
            ' The step size is computed as on the other side, from the absolute span.
            tx = Min(tx, Abs(X4 - X3) / BinaryResources.GetDouble(97))
            If (tx = BinaryResources.GetDouble(8)) Then
                tx = BinaryResources.GetDouble(16)
            End If
            nSlip = -1
            ' The negative step moves X from Xw + X3 down toward the more negative Xw + X4.
            For X = Xw + X3 To Xw + X4 Step -tx
                nSlip = nSlip + BinaryResources.GetInt(0)
            Next
            ReDim PX(0 To nSlip)
            ReDim PY(0 To nSlip)
            ReDim SU(0 To nSlip)
            ReDim UpsiVe(0 To nSlip)
            ReDim UpsiHo(0 To nSlip)
            nSlip = -1
            For X = Xw + X3 To Xw + X4 Step -tx
                ' The denominator is (Xw - X), so the distance stays positive on this side and Xi
                ' keeps the same sign as on the other side.
                Xi = (SurfaceCalculations.Y_Surface(iStage, X, Lim_target, plslic, Z, CBool(BinaryResources.GetInt(1))) - Ze) / (Xw - X)
                Pwfc_tmp = Rx_Pass_NEW(iStage, Solver, Options, iSide, Ze, Xw, X, Lim_target, Lim_Slip, Refine, BinaryResources.GetDouble(8), tx, BinaryResources.GetDouble(8), F, ijk, PerMatLine, OptLim, DesignSec, DrawSlip, SoilSurface_IgnoreDrvaing, SU_iH, SU_ip, F_H, F_P, plslic, Z)
                nSlip = nSlip + BinaryResources.GetInt(0)
                PX(nSlip) = X
                PY(nSlip) = SurfaceCalculations.Y_Surface(iStage, X, Lim_target, plslic, Z, CBool(BinaryResources.GetInt(1)))
                SU(nSlip) = Pwfc_tmp
                UpsiVe(nSlip) = SU_iH
                UpsiHo(nSlip) = SU_ip
                If Pwfc_tmp < XToSu_MIN And F > BinaryResources.GetInt(0) Then
                    XToSu_MIN = Pwfc_tmp
                    XToSu_MIN = Max(XToSu_MIN, BinaryResources.GetDouble(8))
                    F = BinaryResources.GetInt(0)
                    Pmax = X
                    SUmax = PY(nSlip)
                End If
                If SU_iH < XToSu_MIN_atH And F_H > BinaryResources.GetInt(0) Then
                    XToSu_MIN_atH = SU_iH
                    XToSu_MIN_atH = Max(XToSu_MIN_atH, BinaryResources.GetDouble(8))
                End If
                If SU_ip < XToSu_MIN_atPmax And F_P > BinaryResources.GetInt(0) Then
                    XToSu_MIN_atPmax = SU_ip
                    XToSu_MIN_atPmax = Max(XToSu_MIN_atPmax, BinaryResources.GetDouble(8))
                End If
                ' This side stops against a different resource threshold than the other side.
                If Xi < BinaryResources.GetDouble(82) OrElse Double.IsInfinity(Xi) Then
                    Exit For
                End If
            Next
            ' The outputs are assigned as on the other side, so a caller reads both sides the same
            ' way.
            Ur = XToSu_MIN_atH
            Uz = XToSu_MIN_atPmax
            PassiveWedgeForce_AtXZ = XToSu_MIN
        End If
    End Function

End Module
