' Computes a resisting force along a straight trial line through the soil by splitting the line
' into k segments, sampling soil strength, stress and pore-water pressures at each segment end,
' and summing per-segment forces. Rx_Pass_NEW first samples both end points. One loop then walks
' the interior points, filling point arrays (coordinates, cohesion, friction angles, stresses,
' water pressures) and segment arrays (lengths, inclinations, water and soil loads). The last
' segment is closed separately, and then one or three force passes run over the segments. Soil and
' water values come from UnitConversions, SurfaceCalculations and FlowBoundaryHelpers, and results
' return through the function value, the ByRef counters and the passive outputs.
Imports System.Math
Imports MathNet.Numerics.LinearAlgebra.Factorization
Imports ZedGraph

Partial Module SlopeStability

    ''' <summary>
    ''' x and y are the Zp coordinates of the line's two ends and z is the Xw coordinate at the x
    ''' end; the Xw at the y end is read from the ground surface. s multiplies the horizontal
    ''' seismic coefficient and the surface-water term, and it decides how each slice's force is
    ''' clamped. nSeismic, m and ML return one counter per pass, or -1 when a slice made the
    ''' normal-force divisor negative. The returned value is the first pass's total after the final
    ''' floor.
    ''' </summary>
    Public Function Rx_Pass_NEW(ss As Integer, ByRef PP As WallAnalysis.WallSolver, ByRef D As FlowBoundaryHelpers.AnalysisOptions, ByRef s As Integer, z As Double, x As Double, y As Double, ByRef BH As StageListHelpers.StageSettings, ByRef BW As StageListHelpers.StageSettings, ByRef ZS As BoringHelpers.Boring, AttackAngle As Double, AttackDist As Double, DLS As Double, ByRef nSeismic As Integer, ByRef nEQ As Integer, ByRef Vixn As List(Of EarthPressure.SoilLayer2), ByRef water As SoilCodeDefaults.SoilCodeSet, ByRef Proj As SummaryTableBuilder.DesignSection, ByRef SVE_Use As Boolean, ByRef FR_Use As Boolean, ByRef H_passive_FR As Double, ByRef h_passive_f As Double, ByRef m As Integer, ByRef ML As Integer, ByRef BC As WallAnalysis.RetainingWall, ByRef DEEPSOIL As CountryLookup.ProjectModel) As Double
        Dim PM As Double
        Dim FR As Double
        Dim rsk As Double
        Dim fsk As Double
        Dim fst As Double
        Dim Xev As Double
        Dim v4 As Double
        Dim v5 As Double
        Dim v3 As Double
        Dim Fscr As Double
        Dim j As Integer
        Dim dxdzRatio As Double
        Dim k As Integer = BinaryResources.GetInt(3) 'k=Number of trapezoidal segments
        ' When AttackDist equals the value also used as the floor, no segmentation takes place:
        ' AttackDist is reset, PM takes the floor and nSeismic is set, so the caller gets the
        ' floored PM without any soil or water lookups. AttackDist is ByVal, so the reset stays
        ' local.
        If AttackDist = BinaryResources.GetDouble(8) Then
            AttackDist = BinaryResources.GetDouble(16)
            PM = BinaryResources.GetDouble(8)
            nSeismic = BinaryResources.GetInt(3)
        Else
            ' KvFactor scales every segment's soil load and KhFactor adds a horizontal share to
            ' normal force and shear; both keep these defaults unless BH.EQ_Use is set.
            Dim KvFactor As Double = BinaryResources.GetDouble(9)
            Dim KhFactor As Double = BinaryResources.GetDouble(8)
            If BH.EQ_Use Then
                ' KvFactor shrinks as BH.EQ_ay grows, because EQ_ay is added to the same constant
                ' in the denominator. KhFactor follows EQ_ax times the sign s but never drops
                ' below the floor, so a negative s with a positive EQ_ax falls back to the floor.
                KvFactor = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + BH.EQ_ay)
                KhFactor = Max(BH.EQ_ax * s, BinaryResources.GetDouble(8))
            End If
            ' The segment count is |y - x| divided by the requested spacing and rounded, then
            ' raised to a resource-defined minimum so that short lines are still subdivided.
            k = CInt(Round(Abs(y - x) / AttackDist, BinaryResources.GetInt(1)))
            k = Max(k, BinaryResources.GetInt(16))
            ' AttackDist is recomputed so that k equal steps span exactly from x to y. It keeps
            ' the sign of y - x, so the walk runs toward y in either direction. Example: x = 2, y
            ' = 12 and k = 4 give AttackDist = 2.5, and x + 2.5 * 4 lands on 12.
            AttackDist = (y - x) / k
            ' Point arrays are sized by k and indexed by point. The segment arrays below are sized
            ' k - GetInt(0) and indexed by M1, and the last segment is filled after the main loop.
            Dim Xw(k) As Double
            Dim Ys(k) As Double
            Dim Zp(k) As Double
            Dim CC(k) As Double 'CC=Soil Unit Cohesion at i Point
            Dim B(k) As Double
            Dim PKA(k) As Double
            Dim Pc2vsp(k) As Double
            Dim PcPL(k) As Double
            Dim phiA_peak(k) As Double
            Dim Uy(k) As Double
            Dim QW(k) As Double
            Dim OGammaS(k) As Double
            Dim PRESS(k) As Double
            Dim SoilPt As EarthPressure.SoilLayer2
            Dim deltaX(k - BinaryResources.GetInt(0)) As Double
            Dim deltaZ(k - BinaryResources.GetInt(0)) As Double
            Dim BIG_ALPHA(k - BinaryResources.GetInt(0)) As Double
            Dim BIG_ALPHAB(k - BinaryResources.GetInt(0)) As Double
            Dim kLast As Integer = k - BinaryResources.GetInt(0)
            Dim W1 As Double
            Dim PPa1IE As Double
            Dim SVEH(kLast) As Double
            Dim C1(kLast) As Double
            Dim POaA(k) As Double
            Dim PPA(kLast) As Double
            Dim RX(kLast) As Double
            Dim Ry(kLast) As Double
            Dim PEQSOIL(kLast) As Double
            Dim PH1X(kLast) As Double
            Dim PCU(k - BinaryResources.GetInt(0)) As Double
            Dim PKAE(kLast) As Double
            Dim PPEAK_PHI(k - BinaryResources.GetInt(0)) As Double
            Dim Pcpe2(kLast) As Double
            Dim PcPL2(kLast) As Double
            Dim UDepth(k) As Double 'UDepth=Ubar below sediment in confined aquifer at i Point
            Dim ByElDev As Double
            Dim CohUnit As Double = BinaryResources.GetDouble(86)
            Dim M1 As Integer
            Dim v1 As Double
            Dim K1 As Double
            ' Cohesion is later divided by CohUnit. For the two matched nEQ cases CohUnit becomes
            ' a constant over DEEPSOIL.GeneralInfo.w; any other nEQ keeps the resource default.
            Select Case nEQ
                Case BinaryResources.GetInt(0)
                    CohUnit = BinaryResources.GetDouble(9) / DEEPSOIL.GeneralInfo.w
                Case Is >= BinaryResources.GetInt(3)
                    CohUnit = BinaryResources.GetDouble(9) / DEEPSOIL.GeneralInfo.w
            End Select
            ' The y end lies on the ground surface: Xw(k) is the surface value at y. The soil
            ' there is sampled at Xw(k) shifted by a resource offset, whereas the x end below is
            ' sampled exactly at z.
            Xw(k) = SurfaceCalculations.Y_Surface(ss, y, BH, BC, DEEPSOIL, BinaryResources.GetInt(1) <> 0)
            Zp(k) = y
            SoilPt = UnitConversions.SoilAt_XYZ(ss, Zp(k), Xw(k) - BinaryResources.GetDouble(16), BH, ZS, BC, Vixn, water, BinaryResources.GetInt(1) <> 0, Proj, SVE_Use, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, DEEPSOIL.Slabs, DEEPSOIL, BinaryResources.GetDouble(8))
            CC(k) = SoilPt.Cohesion / CohUnit
            PKA(k) = SoilPt.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' UDepth holds the water elevation at each point and is passed into
            ' SurfaceCalculations.SVE; OGammaS stores the stress SVE returns for that point and
            ' later feeds the segment soil load.
            UDepth(k) = FlowBoundaryHelpers.Water_EL(ss, D, Zp(k), PP.RES.x, Proj.Walls(BinaryResources.GetInt(1)).Stages(ss))
            OGammaS(k) = SurfaceCalculations.SVE(DEEPSOIL.Slabs, ss, Zp(k), Xw(k), UDepth(k), BinaryResources.GetDouble(8), BH, ZS, BC, BinaryResources.GetInt(1) <> 0, nEQ, Vixn, Proj, BinaryResources.GetInt(1) <> 0, SVE_Use, water, BinaryResources.GetInt(0) <> 0, DEEPSOIL)
            ' ByElDev is the X of the last right-surface point when the line runs toward larger
            ' Zp, and the X of the first left-surface point otherwise. Min or Max then caps the Zp
            ' passed to the water lookups at that surface end. The same branch is repeated in the
            ' loop and in the closing segment, so a change to one must be made in all of them.
            If y >= x Then
                ByElDev = BH.RightSurface(BH.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                Uy(k) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Min(Zp(k), ByElDev), Xw(k), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
            Else
                ByElDev = BH.LeftSurface(BinaryResources.GetInt(1)).X
                Uy(k) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Max(Zp(k), ByElDev), Xw(k), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
            End If
            ' Ys is the ground-surface value above each point, and QW is the floored water
            ' pressure there; together they later load the surface edge of each segment.
            Ys(k) = SurfaceCalculations.Y_Surface(ss, Zp(k), BH, BC, DEEPSOIL, BinaryResources.GetInt(1) <> 0)
            If y >= x Then
                QW(k) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Min(Zp(k), ByElDev), Ys(k), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL))
            Else
                QW(k) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Max(Zp(k), ByElDev), Ys(k), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL))
            End If
            Xw(BinaryResources.GetInt(1)) = z
            Zp(BinaryResources.GetInt(1)) = x
            SoilPt = UnitConversions.SoilAt_XYZ(ss, Zp(BinaryResources.GetInt(1)), Xw(BinaryResources.GetInt(1)), BH, ZS, BC, Vixn, water, BinaryResources.GetInt(1) <> 0, Proj, SVE_Use, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, DEEPSOIL.Slabs, DEEPSOIL, BinaryResources.GetDouble(8))
            CC(BinaryResources.GetInt(1)) = SoilPt.Cohesion / CohUnit
            PKA(BinaryResources.GetInt(1)) = SoilPt.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' A SoilType matching the resource value gives separate constant-volume and peak
            ' friction angles. Any other type reuses PKA for both, so the three FR passes produce
            ' the same totals for it.
            If SoilPt.SoilType = BinaryResources.GetInt(0) Then
                B(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                Pc2vsp(BinaryResources.GetInt(1)) = SoilPt.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                PcPL(BinaryResources.GetInt(1)) = SoilPt.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Else
                B(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                Pc2vsp(BinaryResources.GetInt(1)) = PKA(BinaryResources.GetInt(1))
                PcPL(BinaryResources.GetInt(1)) = PKA(BinaryResources.GetInt(1))
            End If
            phiA_peak(k) = BinaryResources.GetDouble(8)
            If SoilPt.SoilType = BinaryResources.GetInt(0) Then
                phiA_peak(k) = BinaryResources.GetDouble(3)
            End If
            UDepth(BinaryResources.GetInt(1)) = FlowBoundaryHelpers.Water_EL(ss, D, Zp(BinaryResources.GetInt(1)), PP.RES.x, Proj.Walls(BinaryResources.GetInt(1)).Stages(ss))
            OGammaS(BinaryResources.GetInt(1)) = SurfaceCalculations.SVE(DEEPSOIL.Slabs, ss, Zp(BinaryResources.GetInt(1)), Xw(BinaryResources.GetInt(1)), UDepth(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), BH, ZS, BC, BinaryResources.GetInt(1) <> 0, nEQ, Vixn, Proj, BinaryResources.GetInt(1) <> 0, SVE_Use, water, BinaryResources.GetInt(0) <> 0, DEEPSOIL)
            Uy(BinaryResources.GetInt(1)) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Zp(BinaryResources.GetInt(1)), Xw(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
            ' dxdzRatio is the change in Xw per unit Zp between the two ends, and the interior
            ' points are placed on this straight line. Example: Xw = 5 at Zp = 2 and Xw = 9 at Zp
            ' = 12 give 0.4, so the point at Zp = 4.5 gets Xw = 6. When x equals y the Double
            ' division yields Infinity or NaN instead of raising an error.
            dxdzRatio = (Xw(k) - Xw(BinaryResources.GetInt(1))) / (Zp(k) - Zp(BinaryResources.GetInt(1)))
            Ys(BinaryResources.GetInt(1)) = SurfaceCalculations.Y_Surface(ss, Zp(BinaryResources.GetInt(1)), BH, BC, DEEPSOIL, BinaryResources.GetInt(1) <> 0)
            QW(BinaryResources.GetInt(1)) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Zp(BinaryResources.GetInt(1)), Ys(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL))
            ' POaA at the x end is the line water force from Water_LineF between the base point
            ' and the surface point above it.
            POaA(BinaryResources.GetInt(1)) = FlowBoundaryHelpers.Water_LineF(ss, D, BC, BH, Zp(BinaryResources.GetInt(1)), Xw(BinaryResources.GetInt(1)), Zp(BinaryResources.GetInt(1)), Ys(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL, BW)

            ' Each pass samples point j and immediately builds the segment between M1 and j, so M1
            ' must already be filled; this is why the x end is sampled before the loop. The
            ' closing step handles j = k on its own.
            For j = BinaryResources.GetInt(0) To k - BinaryResources.GetInt(0)
                M1 = j - BinaryResources.GetInt(0)
                ' Zp steps by AttackDist from x and Xw follows the straight line, so the soil,
                ' stress and water lookups below are evaluated at the interpolated point.
                Zp(j) = Zp(BinaryResources.GetInt(1)) + AttackDist * j
                Xw(j) = Xw(BinaryResources.GetInt(1)) + (Zp(j) - Zp(BinaryResources.GetInt(1))) * dxdzRatio
                UDepth(j) = FlowBoundaryHelpers.Water_EL(ss, D, Zp(j), PP.RES.x, Proj.Walls(BinaryResources.GetInt(1)).Stages(ss))
                SoilPt = UnitConversions.SoilAt_XYZ(ss, Zp(j), Xw(j), BH, ZS, BC, Vixn, water, BinaryResources.GetInt(1) <> 0, Proj, SVE_Use, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, DEEPSOIL.Slabs, DEEPSOIL, BinaryResources.GetDouble(8))
                CC(j) = SoilPt.Cohesion / CohUnit
                PKA(j) = SoilPt.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                If SoilPt.SoilType = BinaryResources.GetInt(0) Then
                    B(j) = BinaryResources.GetDouble(8)
                    Pc2vsp(j) = SoilPt.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    PcPL(j) = SoilPt.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Else
                    B(j) = BinaryResources.GetDouble(8)
                    Pc2vsp(j) = PKA(j)
                    PcPL(j) = PKA(j)
                End If
                phiA_peak(j) = BinaryResources.GetDouble(8)
                If SoilPt.SoilType = BinaryResources.GetInt(0) Then
                    phiA_peak(j) = BinaryResources.GetDouble(3)
                End If
                OGammaS(j) = SurfaceCalculations.SVE(DEEPSOIL.Slabs, ss, Zp(j), Xw(j), UDepth(j), BinaryResources.GetDouble(8), BH, ZS, BC, BinaryResources.GetInt(1) <> 0, nEQ, Vixn, Proj, BinaryResources.GetInt(1) <> 0, SVE_Use, water, BinaryResources.GetInt(0) <> 0, DEEPSOIL)
                If y >= x Then
                    Uy(j) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Min(Zp(j), ByElDev), Xw(j), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
                Else
                    Uy(j) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Max(Zp(j), ByElDev), Xw(j), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
                End If

                Ys(j) = SurfaceCalculations.Y_Surface(ss, Zp(j), BH, BC, DEEPSOIL, BinaryResources.GetInt(1) <> 0)

                ' Interior surface pressures come from Water_U referenced to PP.RES.x, whereas
                ' both end points used Water_UatXYZ; both are floored the same way.
                If y >= x Then
                    QW(j) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(ss, D, Min(Zp(j), ByElDev), Ys(j), PP.RES.x, Proj.ProjectInfo, Proj))
                Else
                    QW(j) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(ss, D, Max(Zp(j), ByElDev), Ys(j), PP.RES.x, Proj.ProjectInfo, Proj))
                End If

                ' deltaX measures the segment along the trial line from its Zp and Xw differences,
                ' and deltaZ measures the matching stretch of ground surface from its Zp and Ys
                ' differences. Equal Zp steps can therefore give unequal lengths where the line or
                ' the surface is inclined.
                deltaX(M1) = Sqrt((Zp(j) - Zp(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (Xw(j) - Xw(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
                deltaZ(M1) = Sqrt((Zp(j) - Zp(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (Ys(j) - Ys(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
                ' W1 is the signed Zp width. BIG_ALPHA and BIG_ALPHAB are the inclinations of the
                ' trial line and of the surface above it, in radians as Atan returns them.
                W1 = Zp(j) - Zp(j - BinaryResources.GetInt(0))
                BIG_ALPHA(M1) = Atan((Xw(j) - Xw(j - BinaryResources.GetInt(0))) / W1)
                BIG_ALPHAB(M1) = Atan((Ys(j) - Ys(j - BinaryResources.GetInt(0))) / W1)
                ' ------ Water pressure on i Point
                If y >= x Then
                    POaA(j) = FlowBoundaryHelpers.Water_LineF(ss, D, BC, BH, Min(Zp(j), ByElDev), Xw(j), Min(Zp(j), ByElDev), Ys(j), BinaryResources.GetDouble(9), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL, BW)
                Else
                    POaA(j) = FlowBoundaryHelpers.Water_LineF(ss, D, BC, BH, Max(Zp(j), ByElDev), Xw(j), Max(Zp(j), ByElDev), Ys(j), BinaryResources.GetDouble(9), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL, BW)
                End If

                ' PPA stores the water line force at point j under segment index M1, so each
                ' segment carries the force at its far end.
                PPA(M1) = POaA(j)
                ' RX is the surface water load: the two end QW values are combined by the
                ' trapezoidal scheme and multiplied by deltaZ. Ry does the same for Uy along the
                ' base with deltaX. fst and fsk keep running totals of these loads.
                RX(M1) = (QW(j) + QW(j - BinaryResources.GetInt(0))) * deltaZ(M1) / BinaryResources.GetDouble(11)
                fst = fst + RX(j - BinaryResources.GetInt(0))
                Ry(M1) = (Uy(j) + Uy(j - BinaryResources.GetInt(0))) * deltaX(M1) / BinaryResources.GetDouble(11)
                fsk = fsk + Ry(j - BinaryResources.GetInt(0))
                ' PEQSOIL is the segment soil load: the two end stresses, less both surface
                ' pressures scaled by a resource factor, times the absolute Zp width, then scaled
                ' by KvFactor. Abs keeps the width positive whichever way the line runs, and rsk
                ' totals the loads.
                PEQSOIL(M1) = ((OGammaS(j) + OGammaS(M1) - BinaryResources.GetDouble(8) * QW(j) - BinaryResources.GetDouble(8) * QW(j - BinaryResources.GetInt(0))) * Abs(Zp(j) - Zp(j - BinaryResources.GetInt(0)))) / BinaryResources.GetDouble(11)
                PEQSOIL(M1) *= KvFactor
                rsk = rsk + PEQSOIL(j - BinaryResources.GetInt(0))

                ' Segment strengths combine both end values: PKAE from friction, PCU from
                ' cohesion, Pcpe2 from constant-volume friction, PcPL2 from peak friction and
                ' PPEAK_PHI from B. Each FR pass picks a different friction array.
                PKAE(M1) = (PKA(j) + PKA(j - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                PCU(M1) = (CC(j) + CC(j - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                Pcpe2(M1) = (Pc2vsp(j) + Pc2vsp(M1)) / BinaryResources.GetDouble(11)
                PcPL2(M1) = (PcPL(j) + PcPL(M1)) / BinaryResources.GetDouble(11)
                PPEAK_PHI(M1) = (B(j) + B(M1)) / BinaryResources.GetDouble(11)
            Next


            ' The closing segment repeats the loop's work for j = k, with two differences: POaA at
            ' the segment index receives the line force at point M1, and PPA is set to the floor
            ' value instead of a force at point k.
            j = k
            M1 = j - BinaryResources.GetInt(0)
            deltaX(M1) = Sqrt((Zp(j) - Zp(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (Xw(j) - Xw(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
            deltaZ(M1) = Sqrt((Zp(j) - Zp(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (Ys(j) - Ys(j - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
            If y >= x Then
                POaA(M1) = FlowBoundaryHelpers.Water_LineF(ss, D, BC, BH, Min(Zp(j - BinaryResources.GetInt(0)), ByElDev), Xw(j - BinaryResources.GetInt(0)), Min(Zp(j - BinaryResources.GetInt(0)), ByElDev), Ys(j - BinaryResources.GetInt(0)), BinaryResources.GetDouble(9), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL, BW)
            Else
                POaA(M1) = FlowBoundaryHelpers.Water_LineF(ss, D, BC, BH, Max(Zp(j - BinaryResources.GetInt(0)), ByElDev), Xw(j - BinaryResources.GetInt(0)), Max(Zp(j - BinaryResources.GetInt(0)), ByElDev), Ys(j - BinaryResources.GetInt(0)), BinaryResources.GetDouble(9), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL, BW)
            End If

            PPA(M1) = BinaryResources.GetDouble(8)

            If y >= x Then
                Uy(j) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Min(Zp(j), ByElDev), Xw(j), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
            Else
                Uy(j) = FlowBoundaryHelpers.Water_UatXYZ(ss, D, BC, BH, BW, Max(Zp(j), ByElDev), Xw(j), BinaryResources.GetDouble(8), nEQ, Proj.ProjectInfo, Proj, PP, DEEPSOIL)
            End If

            UDepth(j) = FlowBoundaryHelpers.Water_EL(ss, D, Zp(j), BC.X, Proj.Walls(BinaryResources.GetInt(1)).Stages(ss))

            RX(M1) = (QW(j) + QW(M1)) * deltaZ(M1) / BinaryResources.GetDouble(11)
            fst = fst + RX(M1)
            Ry(M1) = (Uy(j) + Uy(M1)) * deltaX(M1) / BinaryResources.GetDouble(11)
            fsk = fsk + Ry(M1)
            W1 = Zp(j) - Zp(M1)
            BIG_ALPHA(M1) = Atan((Xw(j) - Xw(M1)) / W1)
            BIG_ALPHAB(M1) = Atan((Ys(j) - Ys(M1)) / W1)
            PEQSOIL(M1) = (OGammaS(j) + OGammaS(M1) - BinaryResources.GetDouble(8) * QW(j) - BinaryResources.GetDouble(8) * QW(M1)) * Abs(Zp(j) - Zp(M1)) / BinaryResources.GetDouble(11)
            PEQSOIL(M1) *= KvFactor
            rsk = rsk + PEQSOIL(M1)
            PKAE(M1) = (PKA(j) + PKA(M1)) / BinaryResources.GetDouble(11)
            PCU(M1) = (CC(j) + CC(M1)) / BinaryResources.GetDouble(11)
            Pcpe2(M1) = (Pc2vsp(j) + Pc2vsp(M1)) / BinaryResources.GetDouble(11)
            PcPL2(M1) = (PcPL(j) + PcPL(M1)) / BinaryResources.GetDouble(11)
            PPEAK_PHI(M1) = (B(j) + B(M1)) / BinaryResources.GetDouble(11)
            ' For s = -1 the base inclinations are made positive, so sin(BIG_ALPHA) cannot turn
            ' negative in the passes for that direction.
            If s = -1 Then
                For j = BinaryResources.GetInt(1) To k - BinaryResources.GetInt(0)
                    BIG_ALPHA(j) = Abs(BIG_ALPHA(j))
                Next
            End If

            ' The counters start at a resource base value. Each pass changes only its own counter:
            ' nSeismic for the PKAE pass, m for the constant-volume pass and ML for the peak pass.
            nSeismic = BinaryResources.GetInt(1)
            m = BinaryResources.GetInt(1)
            ML = BinaryResources.GetInt(1)
            ' Without FR_Use only the PKAE pass runs and the passive outputs are not written. With
            ' FR_Use three passes run, but the returned PM still comes from the first.
            If Not FR_Use Then
                v1 = BinaryResources.GetDouble(9)
                For j = BinaryResources.GetInt(1) To k - BinaryResources.GetInt(0)
                    ' K1 is the divisor that turns the driving sum v3 into a normal force.
                    ' Example: a 30° base with 30° friction gives 0.866 - 0.577 * 0.5 ≈ 0.577,
                    ' while a 70° base gives 0.342 - 0.577 * 0.940 ≈ -0.20, which trips the check
                    ' below.
                    K1 = Cos(BIG_ALPHA(j)) - Tan(PKAE(j)) * Sin(BIG_ALPHA(j))
                    ' A negative K1 sets nSeismic to -1, resets PM and stops the loop, so this
                    ' branch returns only the floored value.
                    If K1 < BinaryResources.GetDouble(8) Then
                        nSeismic = -1
                        PM = BinaryResources.GetDouble(8)
                        Exit For
                    End If
                    ' v3 adds the segment soil load, subtracts the base water load projected by
                    ' |cos| of the line angle, adds the surface water load projected by |cos| of
                    ' the surface angle, and adds a cohesion term along the base.
                    v3 = PRESS(j) + PH1X(j) + PEQSOIL(j) - Ry(j) * Abs(Cos(BIG_ALPHA(j))) + RX(j) * Abs(Cos(BIG_ALPHAB(j))) + v1 * PCU(j) * deltaX(j) * Sin(BIG_ALPHA(j))
                    SVEH(j) = v3 / K1
                    ' The horizontal seismic share raises the normal force in proportion to |sin|
                    ' of the line angle; a few steps later it lowers the shear in proportion to
                    ' |cos|.
                    SVEH(j) += PEQSOIL(j) * KhFactor * Abs(Sin(BIG_ALPHA(j)))
                    ' Slices with a positive normal force raise the counter. A negative normal
                    ' force is clamped to the floor and lowers the counter, so it never
                    ' contributes friction.
                    If SVEH(j) > BinaryResources.GetDouble(8) Then nSeismic = nSeismic + BinaryResources.GetInt(0)
                    If SVEH(j) < BinaryResources.GetDouble(8) Then
                        SVEH(j) = BinaryResources.GetDouble(8)
                        nSeismic = nSeismic - BinaryResources.GetInt(0)
                    End If
                    ' C1 is the shear capacity: normal force times tan of the friction angle, plus
                    ' cohesion times base length, less the horizontal seismic share.
                    C1(j) = SVEH(j) * Tan(PKAE(j)) + PCU(j) * deltaX(j)
                    C1(j) += -PEQSOIL(j) * KhFactor * Abs(Cos(BIG_ALPHA(j)))
                    FR = FR + SVEH(j)
                    ' Fscr combines normal force and shear through the line angle and then adds
                    ' PPa1IE, the net water term: PPA plus Ry·sin(α), minus POaA, minus the
                    ' surface load RX·sin(αB) signed by s. Xev accumulates the water part on its
                    ' own.
                    Fscr = SVEH(j) * Sin(BIG_ALPHA(j)) + C1(j) * Cos(BIG_ALPHA(j))
                    PPa1IE = PPA(j) + Ry(j) * Sin(BIG_ALPHA(j)) - POaA(j) - RX(j) * Sin(BIG_ALPHAB(j)) * s
                    Xev = Xev + PPa1IE
                    Fscr = Fscr + PPa1IE
                    ' When s matches the resource value the slice is clamped at the floor, and s =
                    ' -1 takes its magnitude. Any other s adds the slice unchanged, negative
                    ' values included.
                    If s = BinaryResources.GetInt(0) Then
                        Fscr = Max(Fscr, BinaryResources.GetDouble(8))
                    ElseIf s = -1 Then
                        Fscr = Abs(Fscr)
                    End If
                    PM = PM + Fscr
                Next
            Else
                ' This pass matches the non-FR pass with PKAE, except that a negative K1 resets PM
                ' without leaving the loop, so later slices still add to PM and to nSeismic.
                v1 = BinaryResources.GetDouble(9)
                For j = BinaryResources.GetInt(1) To k - BinaryResources.GetInt(0)
                    K1 = Cos(BIG_ALPHA(j)) - Tan(PKAE(j)) * Sin(BIG_ALPHA(j))
                    If K1 < BinaryResources.GetDouble(8) Then
                        nSeismic = -1
                        PM = BinaryResources.GetDouble(8)
                    End If
                    v3 = PRESS(j) + PH1X(j) + PEQSOIL(j) - Ry(j) * Abs(Cos(BIG_ALPHA(j))) + RX(j) * Abs(Cos(BIG_ALPHAB(j))) + v1 * PCU(j) * deltaX(j) * Sin(BIG_ALPHA(j))
                    SVEH(j) = v3 / K1
                    SVEH(j) += PEQSOIL(j) * KhFactor * Abs(Sin(BIG_ALPHA(j)))
                    If SVEH(j) > BinaryResources.GetDouble(8) Then nSeismic = nSeismic + BinaryResources.GetInt(0)
                    If SVEH(j) < BinaryResources.GetDouble(8) Then
                        SVEH(j) = BinaryResources.GetDouble(8)
                        nSeismic = nSeismic - BinaryResources.GetInt(0)
                    End If
                    C1(j) = SVEH(j) * Tan(PKAE(j)) + PCU(j) * deltaX(j)
                    C1(j) += -PEQSOIL(j) * KhFactor * Abs(Cos(BIG_ALPHA(j)))
                    FR = FR + SVEH(j)
                    Fscr = SVEH(j) * Sin(BIG_ALPHA(j)) + C1(j) * Cos(BIG_ALPHA(j))
                    PPa1IE = PPA(j) + Ry(j) * Sin(BIG_ALPHA(j)) - POaA(j) - RX(j) * Sin(BIG_ALPHAB(j)) * s
                    Xev = Xev + PPa1IE
                    Fscr = Fscr + PPa1IE
                    If s = BinaryResources.GetInt(0) Then
                        Fscr = Max(Fscr, BinaryResources.GetDouble(8))
                    ElseIf s = -1 Then
                        Fscr = Abs(Fscr)
                    End If
                    PM = PM + Fscr
                Next
                ' Both passive outputs first receive the PKAE total. They are replaced by the
                ' constant-volume total v4 and the peak total v5 once those passes finish.
                H_passive_FR = PM
                h_passive_f = PM
                For j = BinaryResources.GetInt(1) To k - BinaryResources.GetInt(0)
                    ' The second pass uses the constant-volume friction Pcpe2 and takes its
                    ' cohesion term from PPEAK_PHI instead of PCU. It flags through m and sums
                    ' into v4.
                    K1 = Cos(BIG_ALPHA(j)) - Tan(Pcpe2(j)) * Sin(BIG_ALPHA(j))
                    If K1 < BinaryResources.GetDouble(8) Then
                        m = -1
                        v4 = BinaryResources.GetDouble(8)
                    End If
                    v3 = PRESS(j) + PH1X(j) + PEQSOIL(j) - Ry(j) * Abs(Cos(BIG_ALPHA(j))) + RX(j) * Abs(Cos(BIG_ALPHAB(j))) + v1 * PPEAK_PHI(j) * deltaX(j) * Sin(BIG_ALPHA(j))
                    SVEH(j) = v3 / K1
                    SVEH(j) += PEQSOIL(j) * KhFactor * Abs(Sin(BIG_ALPHA(j)))
                    If SVEH(j) > BinaryResources.GetDouble(8) Then m = m + BinaryResources.GetInt(0)
                    If SVEH(j) < BinaryResources.GetDouble(8) Then
                        SVEH(j) = BinaryResources.GetDouble(8)
                        m = m - BinaryResources.GetInt(0)
                    End If
                    C1(j) = SVEH(j) * Tan(Pcpe2(j)) + PPEAK_PHI(j) * deltaX(j)
                    C1(j) += -PEQSOIL(j) * KhFactor * Abs(Cos(BIG_ALPHA(j)))
                    FR = FR + SVEH(j)
                    Fscr = SVEH(j) * Sin(BIG_ALPHA(j)) + C1(j) * Cos(BIG_ALPHA(j))
                    PPa1IE = PPA(j) + Ry(j) * Sin(BIG_ALPHA(j)) - POaA(j) - RX(j) * Sin(BIG_ALPHAB(j)) * s
                    Xev = Xev + PPa1IE
                    Fscr = Fscr + PPa1IE
                    If s = BinaryResources.GetInt(0) Then
                        Fscr = Max(Fscr, BinaryResources.GetDouble(8))
                    ElseIf s = -1 Then
                        Fscr = Abs(Fscr)
                    End If
                    v4 = v4 + Fscr
                Next
                H_passive_FR = v4
                ' The third pass repeats the second with the peak friction PcPL2, flagging through
                ' ML and summing into v5. FR keeps adding normal forces across all three passes.
                For j = BinaryResources.GetInt(1) To k - BinaryResources.GetInt(0)
                    K1 = Cos(BIG_ALPHA(j)) - Tan(PcPL2(j)) * Sin(BIG_ALPHA(j))
                    If K1 < BinaryResources.GetDouble(8) Then
                        ML = -1
                        v5 = BinaryResources.GetDouble(8)
                    End If
                    v3 = PRESS(j) + PH1X(j) + PEQSOIL(j) - Ry(j) * Abs(Cos(BIG_ALPHA(j))) + RX(j) * Abs(Cos(BIG_ALPHAB(j))) + v1 * PPEAK_PHI(j) * deltaX(j) * Sin(BIG_ALPHA(j))
                    SVEH(j) = v3 / K1
                    SVEH(j) += PEQSOIL(j) * KhFactor * Abs(Sin(BIG_ALPHA(j)))
                    If SVEH(j) > BinaryResources.GetDouble(8) Then ML = ML + BinaryResources.GetInt(0)
                    If SVEH(j) < BinaryResources.GetDouble(8) Then
                        SVEH(j) = BinaryResources.GetDouble(8)
                        ML = ML - BinaryResources.GetInt(0)
                    End If
                    C1(j) = SVEH(j) * Tan(PcPL2(j)) + PPEAK_PHI(j) * deltaX(j)
                    C1(j) += -PEQSOIL(j) * KhFactor * Abs(Cos(BIG_ALPHA(j)))
                    FR = FR + SVEH(j)
                    Fscr = SVEH(j) * Sin(BIG_ALPHA(j)) + C1(j) * Cos(BIG_ALPHA(j))
                    PPa1IE = PPA(j) + Ry(j) * Sin(BIG_ALPHA(j)) - POaA(j) - RX(j) * Sin(BIG_ALPHAB(j)) * s
                    Xev = Xev + PPa1IE
                    Fscr = Fscr + PPa1IE
                    If s = BinaryResources.GetInt(0) Then
                        Fscr = Max(Fscr, BinaryResources.GetDouble(8))
                    ElseIf s = -1 Then
                        Fscr = Abs(Fscr)
                    End If
                    v5 = v5 + Fscr
                Next
                ' The final passive outputs are the constant-volume total in H_passive_FR and the
                ' peak total in h_passive_f; neither is floored here.
                H_passive_FR = v4
                h_passive_f = v5
            End If
        End If
        ' The floor applies on every path through the function, including the no-segmentation
        ' branch and a pass stopped by a negative K1.
        PM = Max(PM, BinaryResources.GetDouble(8))
        Return PM
    End Function

End Module
