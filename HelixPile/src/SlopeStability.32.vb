' Sets up a straight trial line from (Xxinit, Yinit) to the ground-surface point at Yend, splits
' it into slices, and sums a per-slice force balance along that line. The work runs in a fixed
' order. The end node Amax is sampled first, then node 0, then the interior nodes, each of which
' also fills the slice below it. The top slice is finished separately, and the summation passes
' run last. Node arrays run from 0 to Amax, and slice k spans nodes k and k+1. Results go back
' through the return value and the ByRef arguments NEQ, s1, s2, FSeq and FSs.
Partial Module SlopeStability

    ''' <summary>
    ''' Soil, weight and water values come from UnitConversions, SurfaceCalculations and
    ''' FlowBoundaryHelpers at each node. The function expects Yend to differ from Yinit, because g0
    ''' divides by Y(Amax) - Y(0); equal values give an infinite or NaN slope under Double
    ''' arithmetic. Because dy is ByVal, the step that gets recomputed below does not reach the
    ''' caller.
    ''' </summary>
    Public Function Rx_Active_NEW(ByVal s As Integer, ByRef FS As WallAnalysis.WallSolver, ByRef Contornos As FlowBoundaryHelpers.AnalysisOptions, ByRef noneeded As Integer, ByVal Xxinit As Double, ByVal Yinit As Double, ByVal Yend As Double, ByRef ppProbeLine As StageListHelpers.StageSettings, ByRef OBLine As StageListHelpers.StageSettings, ByRef ppInters As BoringHelpers.Boring, ByVal PlaneA As Double, ByVal dy As Double, ByVal PlaneB As Double, ByRef NEQ As Integer, ByRef NES As Integer, ByRef Slices As List(Of EarthPressure.SoilLayer2), ByRef SoilLayers As SoilCodeDefaults.SoilCodeSet, ByRef Stratum As SummaryTableBuilder.DesignSection, ByRef Submerged As Boolean, ByRef SlopBottom As Boolean, ByRef SlopTop As Boolean, ByRef FSeq As Double, ByRef FSs As Double, ByRef s1 As Integer, ByRef s2 As Integer, ByRef qline As WallAnalysis.RetainingWall, ByRef SlabProps As CountryLookup.ProjectModel) As Double
        Dim i As Integer
        Dim g0 As Double
        Dim Amax As Integer = BinaryResources.GetInt(3)

        ' The node count is the span divided by the requested step, rounded, and floored at
        ' GetInt(16). For example, Yinit = 2, Yend = 9.2 and dy = 0.5 give 7.2 / 0.5 = 14.4, which
        ' rounds to 14 if that floor is lower.
        Amax = CInt(Math.Round(Math.Abs(Yend - Yinit) / dy, 0))
        Amax = Math.Max(Amax, BinaryResources.GetInt(16))
        ' The step is recomputed so that node Amax lands exactly on Yend. It carries the sign of
        ' Yend - Yinit, so it is negative when the line runs downward. In the example it becomes
        ' 7.2 / 14, about 0.514.
        dy = (Yend - Yinit) / Amax

        ' Arrays declared with bound Amax hold one value per node, Amax + 1 entries in all.
        Dim Xx(Amax) As Double
        Dim XxSurf(Amax) As Double
        Dim Y(Amax) As Double
        Dim SoilSectionDev(Amax) As Double
        Dim TanVariation(Amax) As Double
        Dim Cohesion(Amax) As Double
        Dim CohesionCV(Amax) As Double
        Dim CohesionPeak(Amax) As Double
        Dim CP(Amax) As Double
        Dim hmedia(Amax) As Double
        Dim SoilStress(Amax) As Double
        Dim Wi(Amax) As Double
        Dim EH(Amax) As Double
        ' Slice arrays use bound Nslices = Amax - 1, giving exactly Amax slices, one between each
        ' pair of neighbouring nodes.
        Dim Nslices As Integer = Amax - 1
        Dim Suelo As EarthPressure.SoilLayer2
        Dim Dz(Nslices) As Double
        Dim DxB(Nslices) As Double
        Dim FiAngSup(Nslices) As Double
        Dim FiAngInf(Nslices) As Double
        Dim yStep As Double
        Dim Qnt(Nslices) As Double
        Dim Qnt1(Nslices) As Double
        Dim lateral(Nslices) As Double
        Dim lateralav(Nslices) As Double
        Dim ui2(Nslices) As Double
        Dim ui3(Nslices) As Double
        Dim Qn(Nslices) As Double
        Dim Qt(Nslices) As Double
        Dim cav(Amax - 1) As Double
        Dim miuaver(Nslices) As Double
        Dim miuav(Amax - 1) As Double
        Dim FRcvaver(Nslices) As Double
        Dim FRpeakaver(Nslices) As Double
        Dim PoreLine(Amax) As Double
        Dim QlBishop As Double
        Dim QxBishop As Double
        Dim QuBishop As Double
        Dim xh As Double
        Dim ConvRes As Double = BinaryResources.GetDouble(86)
        Dim Inferior As Integer
        Dim Sum2 As Double
        Dim Sum1 As Double
        Dim Sum4 As Double
        Dim SUM3 As Double
        Dim Cum As Double
        Dim Cum1 As Double

        ' Every cohesion value is divided by ConvRes. It keeps GetDouble(86) unless NES is 1 or at
        ' least GetInt(3), in which case it depends on SlabProps.GeneralInfo.w.
        Select Case NES
            Case 1
                ConvRes = BinaryResources.GetDouble(9) / SlabProps.GeneralInfo.w
            Case Is >= BinaryResources.GetInt(3)
                ConvRes = BinaryResources.GetDouble(9) / SlabProps.GeneralInfo.w
        End Select

        ' The last node is placed on the ground surface at Yend, so the trial line ends on the
        ' surface.
        Xx(Amax) = SurfaceCalculations.Y_Surface(s, Yend, ppProbeLine, qline, SlabProps, False)
        Y(Amax) = Yend
        ' The soil lookup for the surface node is shifted by GetDouble(16) in X, so it is not made
        ' exactly at the surface X.
        Suelo = UnitConversions.SoilAt_XYZ(s, Y(Amax), Xx(Amax) - BinaryResources.GetDouble(16), ppProbeLine, ppInters, qline, Slices, SoilLayers, False, Stratum, Submerged, False, False, SlabProps.Slabs, SlabProps, BinaryResources.GetDouble(8))
        SoilSectionDev(Amax) = Suelo.Cohesion / ConvRes
        If Suelo.SoilType = 1 Then
            TanVariation(Amax) = BinaryResources.GetDouble(8)
        Else
            TanVariation(Amax) = BinaryResources.GetDouble(8)
        End If
        ' Despite its name, Cohesion stores the friction angle scaled by GetDouble(10) /
        ' GetDouble(90). It is later passed to Math.Tan, so the scaled value is treated as
        ' radians.
        Cohesion(Amax) = Suelo.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        ' Every node falls back to the base angle for soil types other than 1.
        If Suelo.SoilType = 1 Then
            CohesionCV(Amax) = Suelo.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            CohesionPeak(Amax) = Suelo.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Else
            CohesionCV(Amax) = Cohesion(Amax)
            CohesionPeak(Amax) = Cohesion(Amax)
        End If
        ' CP is set to GetDouble(3) for soil type 1 and to GetDouble(8) for any other type.
        CP(Amax) = BinaryResources.GetDouble(8)
        If Suelo.SoilType = 1 Then
            CP(Amax) = BinaryResources.GetDouble(3)
        End If
        ' Wi, the value from SVE, depends on the water elevation at the node, so PoreLine must be
        ' filled before it.
        PoreLine(Amax) = FlowBoundaryHelpers.Water_EL(s, Contornos, Y(Amax), FS.RES.x, Stratum.Walls(0).Stages(s))
        Wi(Amax) = SurfaceCalculations.SVE(SlabProps.Slabs, s, Y(Amax), Xx(Amax), PoreLine(Amax), BinaryResources.GetDouble(8), ppProbeLine, ppInters, qline, False, NES, Slices, Stratum, False, Submerged, SoilLayers, True, SlabProps)
        ' For a line running upward, xh is the X of the last right-surface point; for a downward
        ' line it is the X of the first left-surface point. That X is then compared with the
        ' node's Y, which clamps the Y passed to the water lookup so it does not pass xh.
        If Yend >= Yinit Then
            xh = ppProbeLine.RightSurface(ppProbeLine.RightSurface.GetUpperBound(0)).X
            hmedia(Amax) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Min(Y(Amax), xh), Xx(Amax), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
        Else
            xh = ppProbeLine.LeftSurface(0).X
            hmedia(Amax) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Max(Y(Amax), xh), Xx(Amax), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
        End If
        ' XxSurf is the surface coordinate at the node's Y. SoilStress is the water pressure at
        ' that surface point, floored at GetDouble(8).
        XxSurf(Amax) = SurfaceCalculations.Y_Surface(s, Y(Amax), ppProbeLine, qline, SlabProps, False)
        If Yend >= Yinit Then
            SoilStress(Amax) = Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Min(xh, Y(Amax)), XxSurf(Amax), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps))
        Else
            SoilStress(Amax) = Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Max(xh, Y(Amax)), XxSurf(Amax), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps))
        End If

        ' Node 0 takes the caller's start point as given, with no surface snapping and no X offset
        ' in the soil lookup.
        Xx(0) = Xxinit
        Y(0) = Yinit
        Suelo = UnitConversions.SoilAt_XYZ(s, Y(0), Xx(0), ppProbeLine, ppInters, qline, Slices, SoilLayers, False, Stratum, Submerged, False, False, SlabProps.Slabs, SlabProps, BinaryResources.GetDouble(8))
        SoilSectionDev(0) = Suelo.Cohesion / ConvRes
        If Suelo.SoilType = 1 Then
            TanVariation(0) = BinaryResources.GetDouble(8)
        Else
            TanVariation(0) = BinaryResources.GetDouble(8)
        End If
        Cohesion(0) = Suelo.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        If Suelo.SoilType = 1 Then
            CohesionCV(0) = Suelo.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            CohesionPeak(0) = Suelo.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Else
            CohesionCV(0) = Cohesion(0)
            CohesionPeak(0) = Cohesion(0)
        End If
        CP(Amax) = BinaryResources.GetDouble(8)
        If Suelo.SoilType = 1 Then
            CP(Amax) = BinaryResources.GetDouble(3)
        End If
        PoreLine(0) = FlowBoundaryHelpers.Water_EL(s, Contornos, Y(0), FS.RES.x, Stratum.Walls(0).Stages(s))
        Wi(0) = SurfaceCalculations.SVE(SlabProps.Slabs, s, Y(0), Xx(0), PoreLine(0), BinaryResources.GetDouble(8), ppProbeLine, ppInters, qline, False, NES, Slices, Stratum, False, Submerged, SoilLayers, True, SlabProps)
        hmedia(0) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Y(0), Xx(0), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
        ' g0 is the slope dX/dY of the straight line between the end nodes. For example, X going
        ' from 1 to 4 while Y goes from 0 to 6 gives g0 = 0.5, so the interior node at Y = 2 sits
        ' at X = 1 + 2 * 0.5 = 2.
        g0 = (Xx(Amax) - Xx(0)) / (Y(Amax) - Y(0))
        XxSurf(0) = SurfaceCalculations.Y_Surface(s, Y(0), ppProbeLine, qline, SlabProps, False)
        ' At node 0 the pressure lookups use Y(0) directly, without the xh clamp applied at the
        ' other nodes.
        SoilStress(0) = Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Y(0), XxSurf(0), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps))
        lateral(0) = FlowBoundaryHelpers.Water_LineF(s, Contornos, qline, ppProbeLine, Y(0), Xx(0), Y(0), XxSurf(0), BinaryResources.GetDouble(9), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps, OBLine)

        ' Each pass samples node i and then builds slice i - 1 from nodes i - 1 and i, so both
        ' ends of a slice are filled before its averages are taken. Slice Amax - 1 needs node
        ' Amax, which was sampled before the loop, and is completed after the loop.
        For i = 1 To Amax - 1
            Inferior = i - 1
            Y(i) = Y(0) + dy * i
            Xx(i) = Xx(0) + (Y(i) - Y(0)) * g0
            PoreLine(i) = FlowBoundaryHelpers.Water_EL(s, Contornos, Y(i), FS.RES.x, Stratum.Walls(0).Stages(s))
            Suelo = UnitConversions.SoilAt_XYZ(s, Y(i), Xx(i), ppProbeLine, ppInters, qline, Slices, SoilLayers, False, Stratum, Submerged, False, False, SlabProps.Slabs, SlabProps, BinaryResources.GetDouble(8))
            SoilSectionDev(i) = Suelo.Cohesion / ConvRes
            If Suelo.SoilType = 1 Then
                TanVariation(i) = BinaryResources.GetDouble(8)
            Else
                TanVariation(i) = BinaryResources.GetDouble(8)
            End If
            Cohesion(i) = Suelo.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            If Suelo.SoilType = 1 Then
                CohesionCV(i) = Suelo.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                CohesionPeak(i) = Suelo.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Else
                CohesionCV(i) = Cohesion(i)
                CohesionPeak(i) = Cohesion(i)
            End If
            CP(i) = BinaryResources.GetDouble(8)
            If Suelo.SoilType = 1 Then
                CP(i) = BinaryResources.GetDouble(3)
            End If
            Wi(i) = SurfaceCalculations.SVE(SlabProps.Slabs, s, Y(i), Xx(i), PoreLine(i), BinaryResources.GetDouble(8), ppProbeLine, ppInters, qline, False, NES, Slices, Stratum, False, Submerged, SoilLayers, True, SlabProps)
            If Yend >= Yinit Then
                hmedia(i) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Min(Y(i), xh), Xx(i), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
            Else
                hmedia(i) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Max(Y(i), xh), Xx(i), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
            End If
            XxSurf(i) = SurfaceCalculations.Y_Surface(s, Y(i), ppProbeLine, qline, SlabProps, False)
            If Yend >= Yinit Then
                ' Interior nodes get their surface pressure from Water_U, while the end nodes use
                ' Water_UatXYZ. The result is floored at GetDouble(8) in the same way.
                SoilStress(i) = Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(s, Contornos, Math.Min(Y(i), xh), XxSurf(i), FS.RES.x, Stratum.ProjectInfo, Stratum))
            Else
                SoilStress(i) = Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(s, Contornos, Math.Max(Y(i), xh), XxSurf(i), FS.RES.x, Stratum.ProjectInfo, Stratum))
            End If
            ' Dz is the chord length of the slice along the trial line. DxB is the length along
            ' the ground surface between the same two Y levels; both use GetDouble(11) as the
            ' exponent.
            Dz(Inferior) = Math.Sqrt((Y(i) - Y(Inferior)) ^ BinaryResources.GetDouble(11) + (Xx(i) - Xx(Inferior)) ^ BinaryResources.GetDouble(11))
            DxB(Inferior) = Math.Sqrt((Y(i) - Y(Inferior)) ^ BinaryResources.GetDouble(11) + (XxSurf(i) - XxSurf(Inferior)) ^ BinaryResources.GetDouble(11))
            ' yStep is the Y step, so it is never zero once dy is nonzero. Each Atan gives the
            ' inclination measured from the Y direction.
            yStep = Y(i) - Y(Inferior)
            ' The angles follow the sign of each X change; the trial-line angle is made
            ' non-negative after all slices are built.
            FiAngSup(Inferior) = Math.Atan((Xx(i) - Xx(Inferior)) / yStep)
            FiAngInf(Inferior) = Math.Atan((XxSurf(i) - XxSurf(Inferior)) / yStep)
            If Yend >= Yinit Then
                lateral(i) = FlowBoundaryHelpers.Water_LineF(s, Contornos, qline, ppProbeLine, Math.Min(Y(i), xh), Xx(i), Math.Min(Y(i), xh), XxSurf(i), BinaryResources.GetDouble(9), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps, OBLine)
            Else
                lateral(i) = FlowBoundaryHelpers.Water_LineF(s, Contornos, qline, ppProbeLine, Math.Max(Y(i), xh), Xx(i), Math.Max(Y(i), xh), XxSurf(i), BinaryResources.GetDouble(9), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps, OBLine)
            End If
            ' The slice's lateral value is taken from its upper node, i, not its lower one.
            lateralav(Inferior) = lateral(i)
            ' ui2 combines the two surface pressures with the surface length DxB. QuBishop keeps
            ' the running total.
            ui2(Inferior) = (SoilStress(i) + SoilStress(Inferior)) * DxB(Inferior) / BinaryResources.GetDouble(11)
            QuBishop = QuBishop + ui2(Inferior)
            ' ui3 combines the two hmedia values with the trial-line length Dz. QxBishop keeps the
            ' running total.
            ui3(Inferior) = (hmedia(i) + hmedia(Inferior)) * Dz(Inferior) / BinaryResources.GetDouble(11)
            QxBishop = QxBishop + ui3(Inferior)
            ' Qn is the sum of the two node weights less GetDouble(8) times each node's surface
            ' pressure, scaled by |ΔY| / GetDouble(11). QlBishop accumulates it.
            Qn(Inferior) = (Wi(i) + Wi(Inferior) - BinaryResources.GetDouble(8) * SoilStress(i) - BinaryResources.GetDouble(8) * SoilStress(Inferior)) * Math.Abs(Y(i) - Y(Inferior)) / BinaryResources.GetDouble(11)
            QlBishop = QlBishop + Qn(Inferior)
            ' Each slice's friction angle, cohesion, constant-volume angle, peak angle and
            ' TanVariation term is formed from the values at its two nodes.
            miuaver(Inferior) = (Cohesion(i) + Cohesion(Inferior)) / BinaryResources.GetDouble(11)
            cav(Inferior) = (SoilSectionDev(i) + SoilSectionDev(Inferior)) / BinaryResources.GetDouble(11)
            FRcvaver(Inferior) = (CohesionCV(i) + CohesionCV(Inferior)) / BinaryResources.GetDouble(11)
            FRpeakaver(Inferior) = (CohesionPeak(i) + CohesionPeak(Inferior)) / BinaryResources.GetDouble(11)
            miuav(Inferior) = (TanVariation(i) + TanVariation(Inferior)) / BinaryResources.GetDouble(11)
        Next i

        ' The top slice is closed here with the same formulas as the loop. Node Amax already holds
        ' its soil, weight and pressure values from the start.
        i = Amax
        Inferior = i - 1
        Dz(Inferior) = Math.Sqrt((Y(i) - Y(Inferior)) ^ BinaryResources.GetDouble(11) + (Xx(i) - Xx(Inferior)) ^ BinaryResources.GetDouble(11))
        DxB(Inferior) = Math.Sqrt((Y(i) - Y(Inferior)) ^ BinaryResources.GetDouble(11) + (XxSurf(i) - XxSurf(Inferior)) ^ BinaryResources.GetDouble(11))
        If Yend >= Yinit Then
            ' lateral is evaluated here at the lower node of the top slice. lateralav for that
            ' slice is set to GetDouble(8) rather than taken from a node.
            lateral(Inferior) = FlowBoundaryHelpers.Water_LineF(s, Contornos, qline, ppProbeLine, Math.Min(Y(Inferior), xh), Xx(Inferior), Math.Min(Y(Inferior), xh), XxSurf(Inferior), BinaryResources.GetDouble(9), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps, OBLine)
        Else
            lateral(Inferior) = FlowBoundaryHelpers.Water_LineF(s, Contornos, qline, ppProbeLine, Math.Max(Y(Inferior), xh), Xx(Inferior), Math.Max(Y(Inferior), xh), XxSurf(Inferior), BinaryResources.GetDouble(9), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps, OBLine)
        End If
        lateralav(Inferior) = BinaryResources.GetDouble(8)
        If Yend >= Yinit Then
            ' hmedia(Amax) is recomputed with the same clamp and arguments used when node Amax was
            ' first sampled.
            hmedia(i) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Min(Y(i), xh), Xx(i), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
        Else
            hmedia(i) = FlowBoundaryHelpers.Water_UatXYZ(s, Contornos, qline, ppProbeLine, OBLine, Math.Max(Y(i), xh), Xx(i), BinaryResources.GetDouble(8), NES, Stratum.ProjectInfo, Stratum, FS, SlabProps)
        End If
        ' This water elevation at the end node uses qline.X, whereas the other nodes use FS.RES.x.
        PoreLine(i) = FlowBoundaryHelpers.Water_EL(s, Contornos, Y(i), qline.X, Stratum.Walls(0).Stages(s))
        ui2(Inferior) = (SoilStress(i) + SoilStress(Inferior)) * DxB(Inferior) / BinaryResources.GetDouble(11)
        QuBishop = QuBishop + ui2(Inferior)
        ui3(Inferior) = (hmedia(i) + hmedia(Inferior)) * Dz(Inferior) / BinaryResources.GetDouble(11)
        QxBishop = QxBishop + ui3(Inferior)
        yStep = Y(i) - Y(Inferior)
        FiAngSup(Inferior) = Math.Atan((Xx(i) - Xx(Inferior)) / yStep)
        FiAngInf(Inferior) = Math.Atan((XxSurf(i) - XxSurf(Inferior)) / yStep)
        Qn(Inferior) = (Wi(i) + Wi(Inferior) - BinaryResources.GetDouble(8) * SoilStress(i) - BinaryResources.GetDouble(8) * SoilStress(Inferior)) * Math.Abs(Y(i) - Y(Inferior)) / BinaryResources.GetDouble(11)
        QlBishop = QlBishop + Qn(Inferior)
        miuaver(Inferior) = (Cohesion(i) + Cohesion(Inferior)) / BinaryResources.GetDouble(11)
        cav(Inferior) = (SoilSectionDev(i) + SoilSectionDev(Inferior)) / BinaryResources.GetDouble(11)
        FRcvaver(Inferior) = (CohesionCV(i) + CohesionCV(Inferior)) / BinaryResources.GetDouble(11)
        FRpeakaver(Inferior) = (CohesionPeak(i) + CohesionPeak(Inferior)) / BinaryResources.GetDouble(11)
        miuav(Inferior) = (TanVariation(i) + TanVariation(Inferior)) / BinaryResources.GetDouble(11)

        ' Only the trial-line angles are made absolute. The surface angles keep their sign, but
        ' they are used through Math.Abs(Math.Cos(...)), and cosine is even anyway.
        For i = 0 To Amax - 1
            FiAngSup(i) = Math.Abs(FiAngSup(i))
        Next

        ' The ByRef counters are reset here, so values passed in by the caller are discarded.
        NEQ = 0
        s1 = 0
        s2 = 0
        ' SUM3 multiplies the cohesion-times-length term inside Sum2. Sum4 starts the base-angle
        ' total at GetDouble(8).
        SUM3 = BinaryResources.GetDouble(9)
        Sum4 = BinaryResources.GetDouble(8)

        ' Without SlopTop, a single pass uses the base friction angle and the cohesion cav. FSeq
        ' and FSs both receive that same total.
        If SlopTop = False Then
            For i = 0 To Amax - 1
                ' Sum2 gathers the slice's loads: EH, Qt, Qn and the two water forces resolved by
                ' the slice angles, less the cohesion component. Qnt solves the slice balance for
                ' the normal force, using cos + tan(φ) sin as the divisor.
                Sum2 = EH(i) + Qt(i) + Qn(i) - ui3(i) * Math.Cos(FiAngSup(i)) + ui2(i) * Math.Abs(Math.Cos(FiAngInf(i))) - SUM3 * cav(i) * Dz(i) * Math.Sin(FiAngSup(i))
                Qnt(i) = Sum2 / (Math.Cos(FiAngSup(i)) + Math.Tan(miuaver(i)) * Math.Sin(FiAngSup(i)))
                ' NEQ counts the slices whose normal force is above GetDouble(8).
                If Qnt(i) > BinaryResources.GetDouble(8) Then NEQ = NEQ + 1
                ' Qnt1 is the shear resistance: the normal force times the tangent of the friction
                ' angle, plus cohesion times the trial-line length.
                Qnt1(i) = Qnt(i) * Math.Tan(miuaver(i)) + cav(i) * Dz(i)
                ' Sum1 is the slice's net value along the line: the normal force's sine component
                ' minus the resistance's cosine component.
                Sum1 = Qnt(i) * Math.Sin(FiAngSup(i)) - Qnt1(i) * Math.Cos(FiAngSup(i))
                ' With SlopBottom set, no slice can add less than GetDouble(8) to the total.
                If SlopBottom Then
                    Sum1 = Math.Max(Sum1, BinaryResources.GetDouble(8))
                End If
                Sum4 = Sum4 + Sum1
            Next i
            FSeq = Sum4
            FSs = Sum4
        Else
            ' With SlopTop, three passes use the same loads but different friction angles: base,
            ' then constant-volume, then peak. The base pass still fills Sum4 and NEQ.
            For i = 0 To Amax - 1
                Sum2 = EH(i) + Qt(i) + Qn(i) - ui3(i) * Math.Cos(FiAngSup(i)) + ui2(i) * Math.Abs(Math.Cos(FiAngInf(i))) - SUM3 * cav(i) * Dz(i) * Math.Sin(FiAngSup(i))
                Qnt(i) = Sum2 / (Math.Cos(FiAngSup(i)) + Math.Tan(miuaver(i)) * Math.Sin(FiAngSup(i)))
                If Qnt(i) > BinaryResources.GetDouble(8) Then NEQ = NEQ + 1
                Qnt1(i) = Qnt(i) * Math.Tan(miuaver(i)) + cav(i) * Dz(i)
                Sum1 = Qnt(i) * Math.Sin(FiAngSup(i)) - Qnt1(i) * Math.Cos(FiAngSup(i))
                If SlopBottom = True Then
                    Sum1 = Math.Max(Sum1, BinaryResources.GetDouble(8))
                End If
                Sum4 = Sum4 + Sum1
            Next i
            For i = 0 To Amax - 1
                ' The constant-volume and peak passes use miuav, the averaged TanVariation, in the
                ' places where the base pass uses cav. This holds both in Sum2 and in the
                ' resistance.
                Sum2 = EH(i) + Qt(i) + Qn(i) - ui3(i) * Math.Cos(FiAngSup(i)) + ui2(i) * Math.Abs(Math.Cos(FiAngInf(i))) - SUM3 * miuav(i) * Dz(i) * Math.Sin(FiAngSup(i))
                Qnt(i) = Sum2 / (Math.Cos(FiAngSup(i)) + Math.Tan(FRcvaver(i)) * Math.Sin(FiAngSup(i)))
                ' s1 counts the slices with a normal force above GetDouble(8) under the
                ' constant-volume angle. Their total goes to FSeq.
                If Qnt(i) > BinaryResources.GetDouble(8) Then s1 = s1 + 1
                Qnt1(i) = Qnt(i) * Math.Tan(FRcvaver(i)) + miuav(i) * Dz(i)
                Sum1 = Qnt(i) * Math.Sin(FiAngSup(i)) - Qnt1(i) * Math.Cos(FiAngSup(i))
                If SlopBottom = True Then
                    Sum1 = Math.Max(Sum1, BinaryResources.GetDouble(8))
                End If
                Cum = Cum + Sum1
            Next i
            For i = 0 To Amax - 1
                Sum2 = EH(i) + Qt(i) + Qn(i) - ui3(i) * Math.Cos(FiAngSup(i)) + ui2(i) * Math.Abs(Math.Cos(FiAngInf(i))) - SUM3 * miuav(i) * Dz(i) * Math.Sin(FiAngSup(i))
                Qnt(i) = Sum2 / (Math.Cos(FiAngSup(i)) + Math.Tan(FRpeakaver(i)) * Math.Sin(FiAngSup(i)))
                ' s2 counts the slices with a normal force above GetDouble(8) under the peak
                ' angle. Their total goes to FSs.
                If Qnt(i) > BinaryResources.GetDouble(8) Then s2 = s2 + 1
                Qnt1(i) = Qnt(i) * Math.Tan(FRpeakaver(i)) + miuav(i) * Dz(i)
                Sum1 = Qnt(i) * Math.Sin(FiAngSup(i)) - Qnt1(i) * Math.Cos(FiAngSup(i))
                If SlopBottom = True Then
                    Sum1 = Math.Max(Sum1, BinaryResources.GetDouble(8))
                End If
                Cum1 = Cum1 + Sum1
            Next i
            FSeq = Cum
            FSs = Cum1
        End If
        ' The return value is the base-angle total in both branches. The constant-volume and peak
        ' totals reach the caller only through FSeq and FSs.
        Return Sum4
    End Function
End Module
