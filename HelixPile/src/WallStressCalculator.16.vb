' Works out retaining-wall quantities from the wall outline in WallData and its line segments,
' with WinIndex picking the load-case column of every per-case array. ShearKeyShearCapacity
' integrates the stresses on vertical key segments into a net lateral force. It then caps that
' force with the concrete shear capacity of the slab section found at the key's elevation.
' Drive_ReCALC_WallFriction_With_Bwall_RT_Wal rescales the R and n values of the solver's springs
' in place by a ratio of earth-pressure coefficients. Calc_RT_Wall_WeightStress_AtX returns the
' outline's vertical extent at an x times a unit width, and Calc_RT_Wall_LineLoads_MresMdr_FresFdr
' picks out active surface line loads that lie within the outline's x range.
Partial Module WallStressCalculator

    ''' <summary>
    ''' Sums up and sx stresses over vertical key segments into two face forces with the trapezoid
    ''' rule. Their difference is then limited by a concrete shear check. Exceptions in either Try
    ''' block are caught and ignored, so the function returns whatever value PN_LateralForce held
    ''' when the exception occurred.
    ''' </summary>
    Function ShearKeyShearCapacity(ByRef WinIndex As Integer, ByRef RTWlls As WallData, ByRef i As Integer, ByRef iSoil As Integer, ByRef Condeck As ConcreteCodeDefaults.ConcreteCode, ByRef IsCantilever As Boolean, ByRef MP As CountryLookup.ProjectModel) As Double
        Dim UBnd_yp As Integer
        Dim dY As Double
        Dim XatEleVation_L, XatEleVation_R As Double
        Dim SxArr_LForce, SxArr_RForce, up As Double
        Dim Crition As Double
        Dim Fv_Allow As Double
        Dim PN_LateralForce As Double
        Dim L_R_PorS_Ratio As Double
        Dim A_RT_InAreaPPlease As Double
        Dim HeightForMis As Double

        Dim RebarSteelcolection As New SectionModule.ConcreteSection(0)
        Fv_Allow = Condeck.AllowShear

        Try
            ' The section is cleared before RT_Wall_GetSlabAtZ fills it further down.
            SlabResetReinforcementLayers(RebarSteelcolection, 0, 0)
            Dim xWPL, xWPR, Fypp As Double
            Dim wWP As Double
            xWPL = RTWlls.NodeX(0)
            xWPR = RTWlls.NodeX(0)
            wWP = RTWlls.BaseWidth

            ' For GeneralType 1 the up terms are scaled by WidthH/SpaceH and the sx terms by
            ' Sact/SpaceH or Spass/SpaceH. The other branch adds the raw stresses.
            If RTWlls.GeneralType = 1 Then
                Dim ForceToStressSR, ForceToStressST, X_RGR As Double
                Dim UBn_yP, UBn_xp, j, k As Integer
                ForceToStressSR = RTWlls.Sact / RTWlls.SpaceH
                ForceToStressST = RTWlls.Spass / RTWlls.SpaceH
                X_RGR = RTWlls.WidthH / RTWlls.SpaceH
                UBn_yP = RTWlls.LineSegments.GetUpperBound(0)
                For j = 0 To UBn_yP
                    ' A segment counts only when its IsKey array exists and its first entry is
                    ' True.
                    If RTWlls.LineSegments(j).IsKey Is Nothing = False Then
                        If RTWlls.LineSegments(j).IsKey(0) Then
                            UBnd_yp = RTWlls.LineSegments(j).yp.GetUpperBound(0)
                            ' The midpoint of the segment's end elevations is where the wall's
                            ' left and right x limits are looked up.
                            Fypp = 0.5 * (RTWlls.LineSegments(j).yp(0) + RTWlls.LineSegments(j).yp(UBnd_yp))
                            Call Find_RT_Xlimits_AtEL(RTWlls, Fypp, XatEleVation_L, XatEleVation_R)
                            ' Only vertical segments, whose first and last x are equal, are
                            ' integrated.
                            If RTWlls.LineSegments(j).xp(0) = RTWlls.LineSegments(j).xp(RTWlls.LineSegments(j).xp.GetUpperBound(0)) Then
                                ' up keeps the elevation of the last such segment, and
                                ' RT_Wall_GetSlabAtZ later cuts the section there.
                                up = Fypp
                                ' Stopping one short of the last point keeps k + 1 in range, and a
                                ' one-point segment adds nothing.
                                UBn_xp = UBnd_yp - 1
                                For k = 0 To UBn_xp
                                    dY = System.Math.Abs(RTWlls.LineSegments(j).yp(k) - RTWlls.LineSegments(j).yp(k + 1))
                                    ' When i <= 0, a segment on the right limit feeds SxArr_RForce
                                    ' and one on the left feeds SxArr_LForce. For i > 0 the faces
                                    ' swap. Either way the R side uses the Spass ratio and the L
                                    ' side the Sact ratio.
                                    If i <= 0 Then
                                        If RTWlls.LineSegments(j).xp(0) = XatEleVation_R Then
                                            ' Example: yp 0 and 2, up 3 and 5, sxi + sxj = 2,
                                            ' X_RGR 0.5 and Spass/SpaceH 1 give 0.5 × 2 × ((3 + 5)
                                            ' × 0.5 + 2 × 1) = 6.
                                            Fypp = 0.5 * dY * ((RTWlls.LineSegments(j).up(k, WinIndex) + RTWlls.LineSegments(j).up(k + 1, WinIndex)) * X_RGR + (RTWlls.LineSegments(j).sxi(k, WinIndex) + RTWlls.LineSegments(j).sxj(k, WinIndex)) * ForceToStressST)
                                            SxArr_RForce += Fypp
                                        Else
                                            If RTWlls.LineSegments(j).xp(0) = XatEleVation_L Then
                                                Fypp = 0.5 * dY * ((RTWlls.LineSegments(j).up(k, WinIndex) + RTWlls.LineSegments(j).up(k + 1, WinIndex)) * X_RGR + (RTWlls.LineSegments(j).sxi(k, WinIndex) + RTWlls.LineSegments(j).sxj(k, WinIndex)) * ForceToStressSR)
                                                SxArr_LForce += Fypp
                                            End If
                                        End If
                                    Else
                                        If RTWlls.LineSegments(j).xp(0) = XatEleVation_L Then
                                            Fypp = 0.5 * dY * ((RTWlls.LineSegments(j).up(k, WinIndex) + RTWlls.LineSegments(j).up(k + 1, WinIndex)) * X_RGR + (RTWlls.LineSegments(j).sxi(k, WinIndex) + RTWlls.LineSegments(j).sxj(k, WinIndex)) * ForceToStressST)
                                            SxArr_RForce += Fypp
                                        Else
                                            If RTWlls.LineSegments(j).xp(0) = XatEleVation_R Then
                                                Fypp = 0.5 * dY * ((RTWlls.LineSegments(j).up(k, WinIndex) + RTWlls.LineSegments(j).up(k + 1, WinIndex)) * X_RGR + (RTWlls.LineSegments(j).sxi(k, WinIndex) + RTWlls.LineSegments(j).sxj(k, WinIndex)) * ForceToStressSR)
                                                SxArr_LForce += Fypp
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            Else
                Dim j, k, UBn_yp, UBn_xp As Integer
                Dim SR_Temp As Double
                UBn_yp = RTWlls.LineSegments.GetUpperBound(0)
                For j = 0 To UBn_yp
                    If RTWlls.LineSegments(j).IsKey Is Nothing = False Then
                        If RTWlls.LineSegments(j).IsKey(0) Then
                            UBnd_yp = RTWlls.LineSegments(j).yp.GetUpperBound(0)
                            Fypp = 0.5 * (RTWlls.LineSegments(j).yp(0) + RTWlls.LineSegments(j).yp(UBnd_yp))
                            Call Find_RT_Xlimits_AtEL(RTWlls, Fypp, XatEleVation_L, XatEleVation_R)
                            If RTWlls.LineSegments(j).xp(0) = RTWlls.LineSegments(j).xp(RTWlls.LineSegments(j).xp.GetUpperBound(0)) Then
                                up = Fypp
                                UBn_xp = UBnd_yp - 1
                                For k = 0 To UBn_xp
                                    dY = System.Math.Abs(RTWlls.LineSegments(j).yp(k) - RTWlls.LineSegments(j).yp(k + 1))
                                    ' This is the same trapezoid area without any spacing factors.
                                    ' For example, dY 2 with the four stresses summing to 10 gives
                                    ' 10.
                                    SR_Temp = 0.5 * dY * (RTWlls.LineSegments(j).up(k, WinIndex) + RTWlls.LineSegments(j).up(k + 1, WinIndex) + RTWlls.LineSegments(j).sxi(k, WinIndex) + RTWlls.LineSegments(j).sxj(k, WinIndex))

                                    ' The face-to-force assignment follows the same i rule as the
                                    ' GeneralType 1 branch.
                                    If i <= 0 Then
                                        If RTWlls.LineSegments(j).xp(0) = XatEleVation_R Then
                                            SxArr_RForce += SR_Temp
                                        Else
                                            If RTWlls.LineSegments(j).xp(0) = XatEleVation_L Then
                                                SxArr_LForce += SR_Temp
                                            End If
                                        End If
                                    Else
                                        If RTWlls.LineSegments(j).xp(0) = XatEleVation_L Then
                                            SxArr_RForce += SR_Temp
                                        Else
                                            If RTWlls.LineSegments(j).xp(0) = XatEleVation_R Then
                                                SxArr_LForce += SR_Temp
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        ' The net can be negative when the L side exceeds the R side.
        PN_LateralForce = SxArr_RForce - SxArr_LForce
        ' Both factors stay 1 unless the unit conversion below applies.
        A_RT_InAreaPPlease = 1.0#
        L_R_PorS_Ratio = 1.0#

        Try
            ' The section at elevation up is built from the wall's concrete fc and E and its rebar
            ' Fb and E, chosen by ConcMatIndex and ConcSteelIndex.
            Call RT_Wall_GetSlabAtZ(RTWlls, up, RebarSteelcolection, iSoil, MP.Concrete(RTWlls.ConcMatIndex).Fc, MP.RebarSteel(RTWlls.ConcSteelIndex).Fb, MP.Concrete(RTWlls.ConcMatIndex).E, MP.RebarSteel(RTWlls.ConcSteelIndex).E, MP.GeneralInfo, -1, -1)
            Dim Units_RT As UnitConversions.UnitConversion
            ' Only for iSoil at or above BinaryResources.GetInt(3) is the section converted from
            ' MaterialTable(iSoil - 1) units to MaterialTable(0) units. The two factors are then
            ' set from the convertor's PoissonRatio.
            If iSoil >= BinaryResources.GetInt(3) Then
                Units_RT = UnitConversions.DetermineUnitConvertor(MaterialTable(iSoil - 1), MaterialTable(0))
                RebarSteelcolection.ModifyUnits(Units_RT, False)
                A_RT_InAreaPPlease = 1.0# / Units_RT.PoissonRatio
                L_R_PorS_Ratio = Units_RT.PoissonRatio
            End If

            HeightForMis = A_RT_InAreaPPlease * Fv_Allow

            ' The shear routine receives the absolute net force times L_R_PorS_Ratio, and its
            ' result is scaled by Fv_Allow and A_RT_InAreaPPlease.
            Crition = HeightForMis * SlabDesign.Vconc_Cap_Rect(RebarSteelcolection, 0.0#, 0.0#, 0.0#, L_R_PorS_Ratio * System.Math.Abs(PN_LateralForce), 0.0#, IsCantilever, False)
            If RTWlls.GeneralType = 1 Then
                ' This applies the same WidthH/SpaceH ratio that scaled the up stresses for
                ' GeneralType 1.
                Crition = (Crition * (RTWlls.WidthH / RTWlls.SpaceH))
            End If
            ' Example: net 120 with capacity 80 returns 80. A net of -50 is returned unchanged
            ' whenever the capacity is not below -50.
            PN_LateralForce = System.Math.Min(Crition, PN_LateralForce)
        Catch ex As Exception

        End Try

        ShearKeyShearCapacity = PN_LateralForce
    End Function


    ''' <summary>
    ''' Only WallType -1 (active springs along the segments) and WallType 1 (passive springs per
    ''' node) do anything; other values leave BWspr untouched. Each qualifying spring's R and n are
    ''' multiplied by FrictionA / FN, where FN is the Rankine active coefficient (1 − sin PA)/(1 +
    ''' sin PA). FrictionA is the Coulomb active coefficient with back-face angle AngTemp and wall
    ''' friction Delrad, multiplied by sin(AngTemp − Delrad).
    ''' </summary>
    Sub Drive_ReCALC_WallFriction_With_Bwall_RT_Wal(ByVal WinIndex As Integer, ByVal WallType As Integer, ByRef BWspr As WallAnalysis.WallSolver, ByRef SlabData_at_Joint As StageListHelpers.StageSettings, ByRef RTWlls As WallData, ByRef GI As BoringHelpers.Boring, ByRef RVals As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef SSI As SoilCodeDefaults.SoilCodeSet, ByRef GWI As SummaryTableBuilder.DesignSection, ByRef CantBool As Boolean, ByRef SysSetts As WallAnalysis.RetainingWall, ByRef MP As CountryLookup.ProjectModel)
        Dim i, j As Integer
        Dim PA, FrictionA, Delrad, PN, FN, PT, AngTemp As Double
        If WallType = -1 Then
            Dim UBnd_yp, UBnd_xp As Integer
            ' Springs are indexed by point number i, which repeats across segments. These sets
            ' make sure spring A's R and spring B's R and n are scaled only once per i.
            Dim DoneA As New System.Collections.Generic.HashSet(Of Integer)
            Dim DoneB As New System.Collections.Generic.HashSet(Of Integer)
            UBnd_yp = RTWlls.LineSegments.GetUpperBound(0)

            For j = 0 To UBnd_yp
                UBnd_xp = RTWlls.LineSegments(j).xp.GetUpperBound(0)

                For i = 0 To UBnd_xp
                    ' AngTemp comes from WaterLoadAw at the same index i, whatever the segment.
                    AngTemp = BWspr.WaterLoadAw(i)
                    ' Spring A is rescaled only where sve is positive and the soil found at the
                    ' point has a positive friction angle.
                    If RTWlls.LineSegments(j).sve(i, WinIndex) > 0 Then
                        If UnitConversions.SoilAt_XYZ(WinIndex, RTWlls.LineSegments(j).xp(i), RTWlls.LineSegments(j).yp(i), SlabData_at_Joint, GI, SysSetts, RVals, SSI, False, GWI, CantBool, False, False, MP.Slabs, MP, 0.0#).FrictionAngle > 0 Then

                            ' The spring's e value is used as the angle PA, in radians, since it
                            ' goes straight into Sin and Cos.
                            PA = BWspr.ActiveSpringsA(i).e(WinIndex)
                            PN = BWspr.ActiveSpringsA(i).R(WinIndex)
                            ' For spring A the tangential value comes from the segment's sxi, not
                            ' from the spring's own n.
                            PT = RTWlls.LineSegments(j).sxi(i, WinIndex)

                            If SlabData_at_Joint.UseWallFRA Then
                                ' Delrad is the wall friction angle when UseWallFRA is set and
                                ' otherwise zero.
                                Delrad = Return_ActiveWallFrictionDeltaRAD(SysSetts, PA)
                            Else
                                Delrad = 0.0#
                            End If

                            FN = (1.0# - System.Math.Sin(PA)) / (1.0# + System.Math.Sin(PA))
                            FrictionA = (System.Math.Cos(PA) * System.Math.Cos(PA)) / (System.Math.Cos(Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(Delrad + PA) * System.Math.Sin(PA)) / System.Math.Cos(Delrad))) ^ 2.0)
                            FrictionA = ((System.Math.Sin(AngTemp + PA) * System.Math.Sin(AngTemp + PA)) / ((System.Math.Sin(AngTemp) * System.Math.Sin(AngTemp)) * System.Math.Sin(AngTemp - Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(PA + Delrad) * System.Math.Sin(PA)) / (System.Math.Sin(AngTemp - Delrad) * System.Math.Sin(AngTemp)))) ^ 2.0))
                            FrictionA = FrictionA * System.Math.Sin(AngTemp - Delrad)
                            ' R is scaled only on the first pass for this i. n is not guarded, so
                            ' it is rewritten from the current segment's sxi on every qualifying
                            ' pass, and the last one stands.
                            If DoneA.Add(i) Then BWspr.ActiveSpringsA(i).R(WinIndex) = PN * FrictionA / FN
                            BWspr.ActiveSpringsA(i).n(WinIndex) = PT * FrictionA / FN
                        End If
                    End If

                    ' AndAlso makes DoneB.Add run only for an active spring with positive e. Add
                    ' returns False once i has been done, so a later segment skips this spring.
                    If BWspr.ActiveSpringsB(i).IsActive(WinIndex) AndAlso BWspr.ActiveSpringsB(i).e(WinIndex) > 0 AndAlso DoneB.Add(i) Then
                        PA = BWspr.ActiveSpringsB(i).e(WinIndex)
                        PN = BWspr.ActiveSpringsB(i).R(WinIndex)
                        PT = BWspr.ActiveSpringsB(i).n(WinIndex)

                        If SlabData_at_Joint.UseWallFRA Then
                            Delrad = Return_ActiveWallFrictionDeltaRAD(SysSetts, PA)
                        Else
                            Delrad = 0.0#
                        End If

                        FN = (1.0# - System.Math.Sin(PA)) / (1.0# + System.Math.Sin(PA))
                        FrictionA = (System.Math.Cos(PA) * System.Math.Cos(PA)) / (System.Math.Cos(Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(Delrad + PA) * System.Math.Sin(PA)) / System.Math.Cos(Delrad))) ^ 2.0)
                        FrictionA = ((System.Math.Sin(AngTemp + PA) * System.Math.Sin(AngTemp + PA)) / ((System.Math.Sin(AngTemp) * System.Math.Sin(AngTemp)) * System.Math.Sin(AngTemp - Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(PA + Delrad) * System.Math.Sin(PA)) / (System.Math.Sin(AngTemp - Delrad) * System.Math.Sin(AngTemp)))) ^ 2.0))
                        FrictionA = FrictionA * System.Math.Sin(AngTemp - Delrad)
                        BWspr.ActiveSpringsB(i).R(WinIndex) = PN * FrictionA / FN
                        BWspr.ActiveSpringsB(i).n(WinIndex) = PT * FrictionA / FN
                    End If
                Next
            Next
        End If

        If WallType = 1 Then
            ' The loop includes index NodeCount() itself.
            Dim UBnd_X As Integer = BWspr.NodeCount()
            For i = 0 To UBnd_X
                ' For passive springs the back-face angle is taken from BottomReaction at the
                ' node.
                AngTemp = BWspr.BottomReaction(i)
                ' Each passive spring is rescaled on its own when it is active and its e is
                ' positive. This uses the same active-coefficient ratio and the same wall-friction
                ' lookup as the active case.
                If BWspr.PassiveSpringsA(i).IsActive(WinIndex) AndAlso BWspr.PassiveSpringsA(i).e(WinIndex) > 0 Then
                    PA = BWspr.PassiveSpringsA(i).e(WinIndex)
                    PN = BWspr.PassiveSpringsA(i).R(WinIndex)
                    PT = BWspr.PassiveSpringsA(i).n(WinIndex)

                    If SlabData_at_Joint.UseWallFRA Then
                        Delrad = Return_ActiveWallFrictionDeltaRAD(SysSetts, PA)
                    Else
                        Delrad = 0.0#
                    End If

                    FN = (1.0# - System.Math.Sin(PA)) / (1.0# + System.Math.Sin(PA))
                    FrictionA = (System.Math.Cos(PA) * System.Math.Cos(PA)) / (System.Math.Cos(Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(Delrad + PA) * System.Math.Sin(PA)) / System.Math.Cos(Delrad))) ^ 2.0)
                    FrictionA = ((System.Math.Sin(AngTemp + PA) * System.Math.Sin(AngTemp + PA)) / ((System.Math.Sin(AngTemp) * System.Math.Sin(AngTemp)) * System.Math.Sin(AngTemp - Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(PA + Delrad) * System.Math.Sin(PA)) / (System.Math.Sin(AngTemp - Delrad) * System.Math.Sin(AngTemp)))) ^ 2.0))
                    FrictionA = FrictionA * System.Math.Sin(AngTemp - Delrad)
                    BWspr.PassiveSpringsA(i).R(WinIndex) = PN * FrictionA / FN
                    BWspr.PassiveSpringsA(i).n(WinIndex) = PT * FrictionA / FN
                End If

                If BWspr.PassiveSpringsB(i).IsActive(WinIndex) AndAlso BWspr.PassiveSpringsB(i).e(WinIndex) > 0 Then
                    PA = BWspr.PassiveSpringsB(i).e(WinIndex)
                    PN = BWspr.PassiveSpringsB(i).R(WinIndex)
                    PT = BWspr.PassiveSpringsB(i).n(WinIndex)

                    If SlabData_at_Joint.UseWallFRA Then
                        Delrad = Return_ActiveWallFrictionDeltaRAD(SysSetts, PA)
                    Else
                        Delrad = 0.0#
                    End If

                    FN = (1.0# - System.Math.Sin(PA)) / (1.0# + System.Math.Sin(PA))
                    FrictionA = (System.Math.Cos(PA) * System.Math.Cos(PA)) / (System.Math.Cos(Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(Delrad + PA) * System.Math.Sin(PA)) / System.Math.Cos(Delrad))) ^ 2.0)
                    FrictionA = ((System.Math.Sin(AngTemp + PA) * System.Math.Sin(AngTemp + PA)) / ((System.Math.Sin(AngTemp) * System.Math.Sin(AngTemp)) * System.Math.Sin(AngTemp - Delrad) * (1.0# + System.Math.Sqrt((System.Math.Sin(PA + Delrad) * System.Math.Sin(PA)) / (System.Math.Sin(AngTemp - Delrad) * System.Math.Sin(AngTemp)))) ^ 2.0))
                    FrictionA = FrictionA * System.Math.Sin(AngTemp - Delrad)
                    BWspr.PassiveSpringsB(i).R(WinIndex) = PN * FrictionA / FN
                    BWspr.PassiveSpringsB(i).n(WinIndex) = PT * FrictionA / FN
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' The result is (yT − yB) × uWidth only when Inter_ClosedPath_X returns True for the outline
    ''' at X. For example, yT 5, yB 2 and uWidth 24 give 72. Otherwise, including when the call
    ''' throws, the result is 0.
    ''' </summary>
    Public Function Calc_RT_Wall_WeightStress_AtX(ByRef RTW As WallData, ByRef uWidth As Double, ByRef X As Double) As Double
        Dim yT, yB As Double
        Dim Crossed As Boolean
        Calc_RT_Wall_WeightStress_AtX = 0.0#

        Try
            Crossed = Inter_ClosedPath_X(RTW.NodeX, RTW.NodeY, yT, yB, X)
        Catch ex As Exception

        End Try

        If Crossed Then
            Calc_RT_Wall_WeightStress_AtX = (yT - yB) * uWidth
        End If
    End Function

    Sub Place_RT_WallVstress_OnGrid(ByRef WinIndex As Integer, ByRef SlabData_at_Joint As SummaryTableBuilder.DesignSection)
    End Sub

    ''' <summary>
    ''' Finds the outline's x range and tests each surface line load that is active in this load
    ''' case against it.
    ''' </summary>
    Sub Calc_RT_Wall_LineLoads_MresMdr_FresFdr(ByRef WinIndex As Integer, ByRef RTW As WallData, ByRef nv1 As LineLoads.LineLoad(), ByRef UBnd_xp As Integer, ByRef dRayaCo As StageListHelpers.StageSettings, ByRef UsfEatct As Double, ByRef ULfEatct As Double)
        Dim Lx_Minn, Lx_MaxX As Double


        Try

            Dim xi As Integer = RTW.NodeX.GetUpperBound(0)
            Dim L As Integer
            ' The range starts from the first node, so a single-node outline gives equal minimum
            ' and maximum.
            Lx_Minn = RTW.NodeX(0) : Lx_MaxX = RTW.NodeX(0)
            For L = 1 To xi
                Lx_Minn = System.Math.Min(Lx_Minn, RTW.NodeX(L))
                Lx_MaxX = System.Math.Max(Lx_MaxX, RTW.NodeX(L))
            Next
            Dim QB_L, QB_R As Boolean
            xi = nv1.GetUpperBound(0)
            For L = 0 To xi
                If nv1(L).IsActive(WinIndex) AndAlso nv1(L).IsSurface Then
                    ' Both bounds are inclusive, so a load sitting exactly on the outermost node
                    ' still counts as inside.
                    QB_L = nv1(L).XPosition >= Lx_Minn
                    QB_R = nv1(L).XPosition <= Lx_MaxX
                    If QB_L And QB_R Then
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Module
