' Computes a resisting force along a straight trial slip line from the point (cốtđáyhố, htri) to
' the surface point at cốtmặtđất_sau_hố, split into segments of equal width. Rx_Pass samples soil
' strength, surcharge weight and pore-water pressure at each node through UnitConversions,
' SurfaceCalculations and FlowBoundaryHelpers. It then builds per-segment lengths, inclinations,
' water forces and weights. Each segment is solved for a normal force, and the terms PN·sin α +
' PS·cos α plus a water term are summed. Rock nodes with a strength model have their shear
' parameters re-evaluated against the normal stress. The ByRef Method argument returns a segment
' count or a failure flag to the caller.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' The result is never negative. When ΔX is 0, the function returns 0 and sets Method from a
    ''' resource. Otherwise, Method ends as the number of segments with positive normal force minus
    ''' the number clamped from negative, or as -1 when a segment's denominator goes negative.
    ''' </summary>
    Public Function Rx_Pass(LB As Integer, ByRef Back As WallAnalysis.RetainingWall, ByRef BackWater As FlowBoundaryHelpers.AnalysisOptions, ByRef côngnghĩ As Integer, ByVal htri As Double, ByVal cốtđáyhố As Double, ByVal cốtmặtđất_sau_hố As Double, ByRef Phía_trái_ As StageListHelpers.StageSettings, ByRef Phía_phải As StageListHelpers.StageSettings, ByRef TT As BoringHelpers.Boring, ByVal hút As Double, ByVal ΔX As Double, ByVal DLcung As Double, ByRef Method As Integer, ByRef ND As Integer, ByRef PerU As List(Of EarthPressure.SoilLayer2), ByRef eI As SoilCodeDefaults.SoilCodeSet, ByRef prj As SummaryTableBuilder.DesignSection, ByRef KT As Boolean, ByRef WPOUTs As WallAnalysis.WallSolver, ByRef hs As CountryLookup.ProjectModel) As Double
        Rx_Pass = 0
        Dim EE_1 As Double = 0
        Dim SVE As Boolean = False
        Dim SUBP As Double = 0, SUBZ2 As Double = 0, SUBZ1 As Double = 0, SUMTi As Double = 0
        Dim tu_so As Double, T_1 As Double, Pr As Double
        Dim côngthức As Integer = 1
        Dim i As Integer
        Dim Δy As Double
        Dim sốđoạn As Integer = BinaryResources.GetInt(3)
        If ΔX = 0 Then
            ΔX = BinaryResources.GetDouble(16)
            Rx_Pass = 0
            Method = BinaryResources.GetInt(3)
        Else
            Dim hs1 As Double = BinaryResources.GetDouble(9)
            Dim bước As Double = 0
            ' With earthquake loading on, hs1 scales segment weights by r/(r + EQ_ay), where r is
            ' the resource value. bước is the horizontal coefficient, zeroed when EQ_ax·côngnghĩ
            ' is negative: ax = 0.1 gives 0.1 for côngnghĩ = 1 and 0 for côngnghĩ = -1.
            If Phía_trái_.EQ_Use Then
                hs1 = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + Phía_trái_.EQ_ay)
                bước = Math.Max(Phía_trái_.EQ_ax * côngnghĩ, 0)
            End If
            ' The segment count comes from the span and the requested step, using banker's
            ' rounding. It is then held between two resource bounds. Example: a span of 10 with ΔX
            ' 0.3 gives 33.33, which rounds to 33 when the bounds allow it.
            sốđoạn = CInt(Math.Round(Math.Abs(cốtmặtđất_sau_hố - cốtđáyhố) / ΔX, 0))
            sốđoạn = Math.Max(sốđoạn, BinaryResources.GetInt(16))
            If sốđoạn > BinaryResources.GetInt(44) Then sốđoạn = BinaryResources.GetInt(44)
            ΔX = (cốtmặtđất_sau_hố - cốtđáyhố) / sốđoạn
            ' Arrays sized sốđoạn hold one value per node (0..sốđoạn). The arrays sized sốđoạn - 1
            ' below hold one value per segment, and segment k runs between nodes k and k+1.
            Dim Y(sốđoạn), Z(sốđoạn), Qa(sốđoạn), Qb(sốđoạn), Qc(sốđoạn), Qd(sốđoạn), Qe(sốđoạn), QF(sốđoạn), _
                            CĐ(sốđoạn), FC(sốđoạn), B1(sốđoạn), B2(sốđoạn) As Double
            Dim TTC(sốđoạn) As EarthPressure.SoilLayer2
            Dim SV(sốđoạn) As Boolean
            Dim SL1(sốđoạn - 1), SL2(sốđoạn - 1), ALPHA(sốđoạn - 1), BETHA(sốđoạn - 1) As Double
            Dim Δσ As Double, Ti As Double
            Dim PN(sốđoạn - 1), PS(sốđoạn - 1), SC(sốđoạn - 1), DT(sốđoạn - 1), SI(sốđoạn - 1), DS(sốđoạn - 1) As Double
            Dim U1(sốđoạn - 1), U2(sốđoạn - 1), X1(sốđoạn - 1), X2(sốđoạn - 1), ΔP(sốđoạn - 1), RU(sốđoạn - 1), PER(sốđoạn - 1), _
                            FC1(sốđoạn - 1), FC2(sốđoạn - 1) As Double
            Dim Uc(sốđoạn) As Double
            Dim bien_1 As Double
            Dim NC As Double = BinaryResources.GetDouble(86)
            Dim θp As Double
            Dim hs2 As Double
            Dim tan_giá_tri_dính As Double
            Dim R_ocs_tinh_lai As Double
            Dim σn As Double
            Dim số_lần As Integer, J As Integer
            ' Cohesion is divided by NC. For ND = 1 or ND at or above the resource threshold, NC
            ' is derived from prj.ProjectInfo.w. Otherwise it keeps its resource default.
            Select Case ND
                Case 1
                    NC = BinaryResources.GetDouble(9) / prj.ProjectInfo.w
                Case Is >= BinaryResources.GetInt(3)
                    NC = BinaryResources.GetDouble(9) / prj.ProjectInfo.w
            End Select
            'Phần Chân
            Y(sốđoạn) = SurfaceCalculations.Y_Surface(LB, cốtmặtđất_sau_hố, Phía_trái_, Back, hs, False)
            Qa(sốđoạn) = cốtmặtđất_sau_hố
            θp = Math.Atan((htri - Y(sốđoạn)) / (cốtđáyhố - Qa(sốđoạn)))
            TTC(sốđoạn) = UnitConversions.SoilAt_XYZ(LB, Qa(sốđoạn), Y(sốđoạn) - BinaryResources.GetDouble(16), Phía_trái_, TT, Back, PerU, eI, False, prj, KT, False, False, hs.Slabs, hs, θp)
            Qb(sốđoạn) = TTC(sốđoạn).Cohesion / NC
            ' The friction angle is scaled by a ratio of two resource values before Math.Tan is
            ' applied to it in the segment solution.
            Qc(sốđoạn) = TTC(sốđoạn).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Uc(sốđoạn) = FlowBoundaryHelpers.Water_EL(LB, BackWater, Qa(sốđoạn), Back.X, prj.Walls(0).Stages(LB))
            QF(sốđoạn) = SurfaceCalculations.SVE(hs.Slabs, LB, Qa(sốđoạn), Y(sốđoạn), Y(sốđoạn), 0, Phía_trái_, TT, Back, False, ND, PerU, prj, True, KT, eI, True, hs)
            ' bien_1 is an end X of the stage surface: the last right-surface point when the span
            ' runs upward, the first left-surface point otherwise. Water queries take Math.Min or
            ' Math.Max against it, so they do not read beyond that surface end.
            If cốtmặtđất_sau_hố >= cốtđáyhố Then
                bien_1 = Phía_trái_.RightSurface(Phía_trái_.RightSurface.GetUpperBound(0)).X
                Qd(sốđoạn) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Min(Qa(sốđoạn), bien_1), Y(sốđoạn), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
            Else
                bien_1 = Phía_trái_.LeftSurface(0).X
                Qd(sốđoạn) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Max(Qa(sốđoạn), bien_1), Y(sốđoạn), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
            End If
            Z(sốđoạn) = SurfaceCalculations.Y_Surface(LB, Qa(sốđoạn), Phía_trái_, Back, hs, False)
            If cốtmặtđất_sau_hố >= cốtđáyhố Then
                Qe(sốđoạn) = Math.Max(0, FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Min(Qa(sốđoạn), bien_1), Z(sốđoạn), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs))
            Else
                Qe(sốđoạn) = Math.Max(0, FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Max(Qa(sốđoạn), bien_1), Z(sốđoạn), 0, _
                                                 ND, prj.ProjectInfo, prj, WPOUTs, hs))
            End If
            ' A rock node with a strength model flags the rock pass. Its friction and cohesion
            ' slots are handed to SetFrictionAndCohesion together with the effective value QF −
            ' Qd.
            If TTC(sốđoạn).SoilType = BinaryResources.GetInt(16) AndAlso TTC(sốđoạn).RockStrengthModel > 0 Then
                SVE = True : SV(sốđoạn) = True
                RockShearModels.ShearStrength.SetFrictionAndCohesion(TTC(sốđoạn), QF(sốđoạn) - Qd(sốđoạn), eI.Cases(0).F_Su, Qc(sốđoạn), Qb(sốđoạn))
            End If
            'tìm điểm đầu và cuối của đường trượt
            Y(0) = htri : Qa(0) = cốtđáyhố
            TTC(0) = UnitConversions.SoilAt_XYZ(LB, Qa(0), Y(0), Phía_trái_, TT, Back, PerU, eI, False, prj, KT, False, False, hs.Slabs, hs, θp)
            Qb(0) = TTC(0).Cohesion / NC
            Qc(0) = TTC(0).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Uc(0) = FlowBoundaryHelpers.Water_EL(LB, BackWater, Qa(0), Back.X, prj.Walls(0).Stages(LB))
            QF(0) = SurfaceCalculations.SVE(hs.Slabs, LB, Qa(0), Y(0), Uc(0), 0, Phía_trái_, TT, Back, False, ND, PerU, prj, True, KT, eI, True, hs)
            Qd(0) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Qa(0), Y(0), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
            Δy = (Y(sốđoạn) - Y(0)) / (Qa(sốđoạn) - Qa(0))
            Z(0) = SurfaceCalculations.Y_Surface(LB, Qa(0), Phía_trái_, Back, hs, False)
            Qe(0) = Math.Max(0, FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Qa(0), Z(0), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs))
            U1(0) = FlowBoundaryHelpers.Water_LineF(LB, BackWater, Back, Phía_trái_, Qa(0), Y(0), Qa(0), Z(0), BinaryResources.GetDouble(9), ND, prj.ProjectInfo, prj, WPOUTs, hs, Phía_phải)
            If TTC(0).SoilType = BinaryResources.GetInt(16) AndAlso TTC(0).RockStrengthModel > 0 Then
                SVE = True : SV(0) = True
                RockShearModels.ShearStrength.SetFrictionAndCohesion(TTC(0), QF(0) - Qd(0), eI.Cases(0).F_Su, Qc(0), Qb(0))
            End If
            ' Each pass fills node i and closes segment i - 1. The last segment is closed after
            ' the loop, because node sốđoạn was filled earlier.
            For i = 1 To sốđoạn - 1
                Qa(i) = Qa(0) + ΔX * i
                Y(i) = Y(0) + (Qa(i) - Qa(0)) * Δy
                Uc(i) = FlowBoundaryHelpers.Water_EL(LB, BackWater, Qa(i), Back.X, prj.Walls(0).Stages(LB))
                TTC(i) = UnitConversions.SoilAt_XYZ(LB, Qa(i), Y(i), Phía_trái_, TT, Back, PerU, eI, False, prj, KT, False, False, hs.Slabs, hs, θp)
                Qb(i) = TTC(i).Cohesion / NC
                Qc(i) = TTC(i).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                QF(i) = SurfaceCalculations.SVE(hs.Slabs, LB, Qa(i), Y(i), Uc(i), 0, Phía_trái_, TT, Back, False, ND, PerU, prj, True, KT, eI, True, hs)
                If cốtmặtđất_sau_hố >= cốtđáyhố Then
                    Qd(i) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Min(Qa(i), bien_1), Y(i), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
                Else
                    Qd(i) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Max(Qa(i), bien_1), Y(i), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
                End If
                If TTC(i).SoilType = BinaryResources.GetInt(16) AndAlso TTC(i).RockStrengthModel > 0 Then
                    SVE = True : SV(i) = True
                    RockShearModels.ShearStrength.SetFrictionAndCohesion(TTC(i), QF(i) - Qd(i), eI.Cases(0).F_Su, Qc(i), Qb(i))
                End If
                Z(i) = SurfaceCalculations.Y_Surface(LB, Qa(i), Phía_trái_, Back, hs, False)
                If cốtmặtđất_sau_hố >= cốtđáyhố Then
                    ' Interior surface pressures come from Water_U, while the two end nodes use
                    ' Water_UatXYZ. Negative results are floored at 0.
                    Qe(i) = Math.Max(0, FlowBoundaryHelpers.Water_U(LB, BackWater, Math.Min(Qa(i), bien_1), Z(i), Back.X, prj.ProjectInfo, prj))
                Else
                    Qe(i) = Math.Max(0, FlowBoundaryHelpers.Water_U(LB, BackWater, Math.Max(Qa(i), bien_1), Z(i), Back.X, prj.ProjectInfo, prj))
                End If
                ' SL1 is the segment length along the slip line and SL2 the matching length along
                ' the ground surface. ALPHA and BETHA are their inclinations.
                SL1(i - 1) = Math.Sqrt((Qa(i) - Qa(i - 1)) ^ 2 + (Y(i) - Y(i - 1)) ^ 2)
                SL2(i - 1) = Math.Sqrt((Qa(i) - Qa(i - 1)) ^ 2 + (Z(i) - Z(i - 1)) ^ 2)
                Δσ = Qa(i) - Qa(i - 1)
                ALPHA(i - 1) = Math.Atan((Y(i) - Y(i - 1)) / Δσ)
                BETHA(i - 1) = Math.Atan((Z(i) - Z(i - 1)) / Δσ)
                If cốtmặtđất_sau_hố >= cốtđáyhố Then
                    U1(i) = FlowBoundaryHelpers.Water_LineF(LB, BackWater, Back, Phía_trái_, Math.Min(Qa(i), bien_1), Y(i), Math.Min(Qa(i), bien_1), Z(i), BinaryResources.GetDouble(9), ND, prj.ProjectInfo, prj, WPOUTs, hs, Phía_phải)
                Else
                    U1(i) = FlowBoundaryHelpers.Water_LineF(LB, BackWater, Back, Phía_trái_, Math.Max(Qa(i), bien_1), Y(i), Math.Max(Qa(i), bien_1), Z(i), BinaryResources.GetDouble(9), ND, prj.ProjectInfo, prj, WPOUTs, hs, Phía_phải)
                End If
                ' U2 of segment i - 1 is the water line force at its right node, and U1 holds the
                ' value at each node, so a segment's Ti uses both ends.
                U2(i - 1) = U1(i)
                ' Water forces use the trapezoid rule: surface pressures 10 and 20 over SL2 = 2
                ' give X1 = 30. X2 does the same along the slip line with Qd and SL1.
                X1(i - 1) = (Qe(i) + Qe(i - 1)) * SL2(i - 1) / 2
                SUBZ1 += X1(i - 1)
                X2(i - 1) = (Qd(i) + Qd(i - 1)) * SL1(i - 1) / 2
                SUBZ2 += X2(i - 1)
                ΔP(i - 1) = (QF(i) + QF(i - 1) - 0 * Qe(i) - 0 * Qe(i - 1)) * Math.Abs(Qa(i) - Qa(i - 1)) / 2
                ΔP(i - 1) *= hs1
                ' ΔP is the trapezoid of QF over the horizontal width, multiplied by hs1. FC2 and
                ' FC1 then average friction and cohesion between the two nodes.
                SUBP += ΔP(i - 1)
                FC2(i - 1) = (Qc(i) + Qc(i - 1)) / 2
                FC1(i - 1) = (Qb(i) + Qb(i - 1)) / 2
            Next
            ' This closes the final segment. Its Qd at the top node is taken with the bien_1
            ' limit.
            i = sốđoạn
            SL1(i - 1) = Math.Sqrt((Qa(i) - Qa(i - 1)) ^ 2 + (Y(i) - Y(i - 1)) ^ 2)
            SL2(i - 1) = Math.Sqrt((Qa(i) - Qa(i - 1)) ^ 2 + (Z(i) - Z(i - 1)) ^ 2)
            If cốtmặtđất_sau_hố >= cốtđáyhố Then
                U1(i - 1) = FlowBoundaryHelpers.Water_LineF(LB, BackWater, Back, Phía_trái_, Math.Min(Qa(i - 1), bien_1), Y(i - 1), Math.Min(Qa(i - 1), bien_1), Z(i - 1), BinaryResources.GetDouble(9), ND, prj.ProjectInfo, prj, WPOUTs, hs, Phía_phải)
            Else
                U1(i - 1) = FlowBoundaryHelpers.Water_LineF(LB, BackWater, Back, Phía_trái_, Math.Max(Qa(i - 1), bien_1), Y(i - 1), Math.Max(Qa(i - 1), bien_1), Z(i - 1), BinaryResources.GetDouble(9), ND, prj.ProjectInfo, prj, WPOUTs, hs, Phía_phải)
            End If
            ' Zeroing U2 leaves the last segment without a water force at its top end.
            U2(i - 1) = 0
            If cốtmặtđất_sau_hố >= cốtđáyhố Then
                Qd(i) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Min(Qa(i), bien_1), Y(i), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
            Else
                Qd(i) = FlowBoundaryHelpers.Water_UatXYZ(LB, BackWater, Back, Phía_trái_, Phía_phải, Math.Max(Qa(i), bien_1), Y(i), 0, ND, prj.ProjectInfo, prj, WPOUTs, hs)
            End If
            Uc(i) = FlowBoundaryHelpers.Water_EL(LB, BackWater, Qa(i), Back.X, prj.Walls(0).Stages(LB))
            X1(i - 1) = (Qe(i) + Qe(i - 1)) * SL2(i - 1) / 2
            SUBZ1 += X1(i - 1)
            X2(i - 1) = (Qd(i) + Qd(i - 1)) * SL1(i - 1) / 2
            SUBZ2 += X2(i - 1)
            Δσ = Qa(i) - Qa(i - 1)
            ALPHA(i - 1) = Math.Atan((Y(i) - Y(i - 1)) / Δσ)
            BETHA(i - 1) = Math.Atan((Z(i) - Z(i - 1)) / Δσ)
            ΔP(i - 1) = (QF(i) + QF(i - 1) - 0 * Qe(i) - 0 * Qe(i - 1)) * Math.Abs(Qa(i) - Qa(i - 1)) / 2
            ΔP(i - 1) *= hs1
            SUBP += ΔP(i - 1)
            FC2(i - 1) = (Qc(i) + Qc(i - 1)) / 2
            FC1(i - 1) = (Qb(i) + Qb(i - 1)) / 2
            ' For côngnghĩ = -1, every inclination is made positive before solving, matching the
            ' Math.Abs applied to T_1 later.
            If côngnghĩ = -1 Then
                For i = 0 To sốđoạn - 1 : ALPHA(i) = Math.Abs(ALPHA(i)) : Next i
            End If
            ' Method is reused from here as a running tally per segment.
            Method = 0
            hs2 = BinaryResources.GetDouble(9)
            If Not SVE Then
                For i = 0 To sốđoạn - 1
                    ' This is the denominator cos α − tan φ·sin α. With tan φ = 0.5, α = 60° gives
                    ' 0.5 − 0.433 = 0.067, but α = 70° gives 0.342 − 0.470 < 0, which stops the
                    ' whole calculation with Method = -1 and a result of 0.
                    tan_giá_tri_dính = Math.Cos(ALPHA(i)) - Math.Tan(FC2(i)) * Math.Sin(ALPHA(i))
                    If tan_giá_tri_dính < 0 Then
                        Method = -1 : Rx_Pass = 0 : GoTo E0001
                    End If
                    tu_so = FC(i) + PER(i) + ΔP(i) - X2(i) * Math.Abs(Math.Cos(ALPHA(i))) + X1(i) * Math.Abs(Math.Cos(BETHA(i))) + hs2 * FC1(i) * SL1(i) * Math.Sin(ALPHA(i))
                    ' The normal force is the numerator over that denominator. The seismic share
                    ' ΔP·bước·|sin α| is added afterwards, outside the division.
                    PN(i) = tu_so / tan_giá_tri_dính
                    PN(i) += ΔP(i) * bước * Math.Abs(Math.Sin(ALPHA(i)))
                    ' A positive PN counts up. A negative PN is clamped to 0 and counts down, so
                    ' an all-positive run returns Method = sốđoạn.
                    If PN(i) > 0 Then
                        Method = Method + 1
                    End If
                    If PN(i) < 0 Then PN(i) = 0 : Method = Method - 1
                    ' Shear is PN·tan φ + c·L, reduced by the horizontal seismic term ΔP·bước·|cos
                    ' α|.
                    PS(i) = PN(i) * Math.Tan(FC2(i)) + FC1(i) * SL1(i)
                    PS(i) += -ΔP(i) * bước * Math.Abs(Math.Cos(ALPHA(i)))
                    EE_1 += PN(i)
                    T_1 = PN(i) * Math.Sin(ALPHA(i)) + PS(i) * Math.Cos(ALPHA(i))
                    ' Ti collects the water terms, rounded to a resource digit count. côngnghĩ
                    ' multiplies only the surface-water term X1·sin β.
                    Ti = Math.Round(U2(i) + X2(i) * Math.Sin(ALPHA(i)) - U1(i) - X1(i) * Math.Sin(BETHA(i)) * côngnghĩ, BinaryResources.GetInt(19))
                    SUMTi += Ti
                    T_1 += Ti
                    ' For côngnghĩ = 1, a negative segment contribution is dropped. For -1, its
                    ' magnitude is used. Any other value is summed unchanged.
                    If côngnghĩ = 1 Then
                        T_1 = Math.Max(T_1, 0)
                    ElseIf côngnghĩ = -1 Then
                        T_1 = Math.Abs(T_1)
                    End If
                    Rx_Pass += T_1
                Next
            Else
                For i = 0 To sốđoạn - 1
                    tan_giá_tri_dính = Math.Cos(ALPHA(i)) - Math.Tan(FC2(i)) * Math.Sin(ALPHA(i))
                    If tan_giá_tri_dính < 0 Then
                        Method = -1 : Rx_Pass = 0 : GoTo E0001
                    End If
                    ' SV is indexed by the segment's left node, so only segments that start on a
                    ' flagged rock node iterate. The other segments repeat the plain solution
                    ' above.
                    If Not SV(i) Then
                        tu_so = FC(i) + PER(i) + ΔP(i) - X2(i) * Math.Abs(Math.Cos(ALPHA(i))) + X1(i) * Math.Abs(Math.Cos(BETHA(i))) + hs2 * FC1(i) * SL1(i) * Math.Sin(ALPHA(i))
                        PN(i) = tu_so / tan_giá_tri_dính
                        PN(i) += ΔP(i) * bước * Math.Abs(Math.Sin(ALPHA(i)))
                    Else
                        tu_so = FC(i) + PER(i) + ΔP(i) - X2(i) * Math.Abs(Math.Cos(ALPHA(i))) + X1(i) * Math.Abs(Math.Cos(BETHA(i))) + hs2 * FC1(i) * SL1(i) * Math.Sin(ALPHA(i))
                        PN(i) = tu_so / tan_giá_tri_dính
                        PN(i) += ΔP(i) * bước * Math.Abs(Math.Sin(ALPHA(i)))
                        ' This fixed-point loop turns PN into a normal stress PN/SL1, refreshes
                        ' the segment's friction and cohesion through SetFrictionAndCohesion, and
                        ' re-solves PN.
                        số_lần = BinaryResources.GetInt(21)
                        J = 0
                        Do
                            R_ocs_tinh_lai = PN(i)
                            σn = PN(i) / SL1(i)
                            RockShearModels.ShearStrength.SetFrictionAndCohesion(TTC(i), σn, eI.Cases(0).F_Su, FC2(i), FC1(i))
                            tu_so = FC(i) + PER(i) + ΔP(i) - X2(i) * Math.Abs(Math.Cos(ALPHA(i))) + X1(i) * Math.Abs(Math.Cos(BETHA(i))) + hs2 * FC1(i) * SL1(i) * Math.Sin(ALPHA(i))
                            PN(i) = tu_so / tan_giá_tri_dính
                            PN(i) += ΔP(i) * bước * Math.Abs(Math.Sin(ALPHA(i)))
                            ' The loop stops once J exceeds the resource limit, after at most
                            ' limit + 2 passes. It also stops when the new PN is within a resource
                            ' fraction of the previous value.
                            If J > số_lần Then Exit Do
                            If GeometryHelpers.VAL_IsWithinTolerance(PN(i), R_ocs_tinh_lai, Math.Abs(BinaryResources.GetDouble(69) * R_ocs_tinh_lai)) Then Exit Do
                            J += 1
                        Loop
                    End If
                    If PN(i) > 0 Then
                        Method = Method + 1
                    End If
                    If PN(i) < 0 Then PN(i) = 0 : Method = Method - 1
                    PS(i) = PN(i) * Math.Tan(FC2(i)) + FC1(i) * SL1(i)
                    PS(i) += -ΔP(i) * bước * Math.Abs(Math.Cos(ALPHA(i)))
                    EE_1 += PN(i)
                    T_1 = PN(i) * Math.Sin(ALPHA(i)) + PS(i) * Math.Cos(ALPHA(i))
                    Ti = Math.Round(U2(i) + X2(i) * Math.Sin(ALPHA(i)) - U1(i) - X1(i) * Math.Sin(BETHA(i)) * côngnghĩ, BinaryResources.GetInt(19))
                    SUMTi += Ti
                    T_1 += Ti
                    If côngnghĩ = 1 Then
                        T_1 = Math.Max(T_1, 0)
                    ElseIf côngnghĩ = -1 Then
                        T_1 = Math.Abs(T_1)
                    End If
                    Rx_Pass += T_1
                Next
            End If
            Dim bien_2 As Double = (SUBP + SUBZ1 - SUBZ2 * Math.Cos(ALPHA(0))) / (Math.Cos(ALPHA(0)) - Math.Tan(FC2(0)) * Math.Sin(ALPHA(0)))
            Pr = bien_2 * Math.Tan(FC2(0))
        End If
E0001:
        ' Both normal completion and the early exit pass through here, so the result is floored at
        ' 0.
        Rx_Pass = Math.Max(Rx_Pass, 0)
    End Function
End Module
