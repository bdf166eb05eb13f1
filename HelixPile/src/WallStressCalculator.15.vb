Imports DeepEx2

Partial Module WallStressCalculator

    ' RetainingWall.DFrictionType: the wall friction delta as Return_ActiveWallFrictionDeltaRAD
    ' reads it (0 none, 1 a ratio of the soil's friction angle, 2 the user's angle).
    Private Enum SoilFrictionDeltaType
        IsZero = 0
        SoilMatch = 1
        UserSpecified = 2
    End Enum

    ''' <summary>
    '''     计算挡土墙 c·Cot(phi)
    ''' </summary>
    Public Function Calc_RT_Wall_cACotPHI(ByRef stageIndex As Integer, ByRef wall As WallData, ByRef stage As StageListHelpers.StageSettings, checkStress As Boolean, ByRef retainingWall As WallAnalysis.RetainingWall, ByRef report As FormulaFormatting.FractionBuilder) As Double
        ' Adds one term, length × cohesion × kp / Tan(phi), for each node pair flagged IsAtBot
        ' across all wall line segments. It returns the total and changes no shared state. stage
        ' is not read, and stageIndex matters only when checkStress is True.
        Dim kk As Integer
        Dim i As Integer
        Dim iC As Double
        Dim iPhi As Double
        Dim iU1 As Double
        Dim iT1 As Double
        Dim iL As Double
        Dim cAcotPHI As Double
        ' kp scales every term and gamma scales the friction angle before its tangent is taken.
        ' Both come from percentage fields of retainingWall divided by the stored constant
        ' GetDouble(88).
        Dim kp As Double = retainingWall.adhesionPer / BinaryResources.GetDouble(88)
        Dim gamma As Double = retainingWall.BaseDeltaPercent / BinaryResources.GetDouble(88)

        ' For this GeneralType both factors are also multiplied by WidthH / SpaceH, so SpaceH must
        ' be non-zero for the terms to stay finite.
        If wall.GeneralType = BinaryResources.GetInt(0) Then
            kp *= wall.WidthH / wall.SpaceH
            gamma *= wall.WidthH / wall.SpaceH
        End If

        ' Only this header line goes into report; none of the computed terms or the total are
        ' added to it.
        report.Add_SimpleText("----------------墙后抗剪y轴坍塌稳定性计算----------------")
        ' The two branches run the same sum and differ only in how each pair's length iL is
        ' measured. With user points it comes from both the x and y differences; otherwise only
        ' the horizontal span |Δx| is used.
        If wall.useUserPTS = True Then
            Try
                ' Segments whose xp or IsAtBot array is Nothing are skipped, so they add nothing
                ' to the total.
                For kk = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If Not (wall.LineSegments(kk).xp Is Nothing) Then
                        If Not (wall.LineSegments(kk).IsAtBot Is Nothing) Then

                            Dim cm As Integer = wall.LineSegments(kk).xp.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

                            Dim iAngleAbs = Math.Abs(Math.Cos(GeometryHelpers.FindAnglefromX(wall.LineSegments(kk).xp(cm), wall.LineSegments(kk).yp(cm), wall.LineSegments(kk).xp(BinaryResources.GetInt(1)), wall.LineSegments(kk).yp(BinaryResources.GetInt(1)))))

                            ' Pairs run from node i to node i + GetInt(0), so the loop stops
                            ' GetInt(0) short of the last index to keep the partner index inside
                            ' xp, ci, fri and st.
                            For i = BinaryResources.GetInt(1) To wall.LineSegments(kk).xp.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                If wall.LineSegments(kk).IsAtBot(i) = True Then

                                    ' Cohesion and friction for a pair are built from the i-end
                                    ' value at node i plus the j-end value at its partner, scaled
                                    ' by GetDouble(17). cj and frj must therefore be at least as
                                    ' long as xp.
                                    iC = BinaryResources.GetDouble(17) * (wall.LineSegments(kk).ci(i) + wall.LineSegments(kk).cj(i + BinaryResources.GetInt(0)))
                                    iPhi = BinaryResources.GetDouble(17) * (wall.LineSegments(kk).fri(i) + wall.LineSegments(kk).frj(i + BinaryResources.GetInt(0)))

                                    ' The friction angle is scaled by gamma before Math.Tan, which
                                    ' reads its argument as radians.
                                    iPhi = iPhi * gamma

                                    ' The length uses the x and y differences between node i and
                                    ' its partner, each raised to GetDouble(11), before the square
                                    ' root. A sloped pair therefore counts its full run, not just
                                    ' its horizontal span.
                                    iL = Math.Abs(Math.Sqrt((wall.LineSegments(kk).xp(i) - wall.LineSegments(kk).xp(i + BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (wall.LineSegments(kk).yp(i) - wall.LineSegments(kk).yp(i + BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11)))

                                    ' iT1 is reset for every pair. A pair that fails the stress
                                    ' test adds this reset value, not the previous pair's term.
                                    iT1 = BinaryResources.GetDouble(8)
                                    ' Pairs whose scaled friction does not exceed GetDouble(8) add
                                    ' nothing at all, and Tan is never evaluated for them.
                                    If iPhi > BinaryResources.GetDouble(8) Then
                                        ' With checkStress, the term counts only when the stage
                                        ' stress st at both nodes of the pair exceeds
                                        ' GetDouble(8). VB's And evaluates both sides, so both st
                                        ' entries are always read. Example: iL 2, iC 10, kp 1.5
                                        ' and Tan(iPhi) 0.5 give iT1 = 60.
                                        If checkStress Then
                                            If wall.LineSegments(kk).st(i, stageIndex) > BinaryResources.GetDouble(8) And wall.LineSegments(kk).st(i + BinaryResources.GetInt(0), stageIndex) > BinaryResources.GetDouble(8) Then
                                                iT1 = iL * iC * kp / Math.Tan(iPhi)
                                            End If
                                        Else
                                            iT1 = iL * iC * kp / Math.Tan(iPhi)
                                        End If
                                        ' iU1 starts at the Double default of 0 and only ever
                                        ' grows by iT1.
                                        iU1 = iU1 + iT1
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                ' The total is stored only after every loop finishes. An exception part-way
                ' through is swallowed, and the function then returns cAcotPHI's default of 0
                ' instead of the partial sum.
                cAcotPHI = iU1
            Catch ex As Exception

            End Try
        Else
            ' Same traversal as the user-point branch: the same null checks, IsAtBot filter,
            ' averaging and stress test.
            Try
                For kk = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If Not (wall.LineSegments(kk).xp Is Nothing) Then
                        If Not (wall.LineSegments(kk).IsAtBot Is Nothing) Then
                            For i = BinaryResources.GetInt(1) To wall.LineSegments(kk).xp.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                If wall.LineSegments(kk).IsAtBot(i) = True Then

                                    iC = BinaryResources.GetDouble(17) * (wall.LineSegments(kk).ci(i) + wall.LineSegments(kk).cj(i + BinaryResources.GetInt(0)))
                                    iPhi = BinaryResources.GetDouble(17) * (wall.LineSegments(kk).fri(i) + wall.LineSegments(kk).frj(i + BinaryResources.GetInt(0)))

                                    iPhi = iPhi * gamma

                                    ' Only the horizontal distance between the two nodes is used
                                    ' here, so a vertical pair adds nothing even when its cohesion
                                    ' is large.
                                    iL = Math.Abs(wall.LineSegments(kk).xp(i) - wall.LineSegments(kk).xp(i + BinaryResources.GetInt(0)))

                                    iT1 = BinaryResources.GetDouble(8)
                                    If iPhi > BinaryResources.GetDouble(8) Then
                                        If checkStress Then
                                            If wall.LineSegments(kk).st(i, stageIndex) > BinaryResources.GetDouble(8) And wall.LineSegments(kk).st(i + BinaryResources.GetInt(0), stageIndex) > BinaryResources.GetDouble(8) Then
                                                iT1 = iL * iC * kp / Math.Tan(iPhi)
                                            End If
                                        Else
                                            iT1 = iL * iC * kp / Math.Tan(iPhi)
                                        End If
                                        iU1 = iU1 + iT1
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                ' As above, an exception leaves cAcotPHI at 0 rather than at the running sum.
                cAcotPHI = iU1
            Catch ex As Exception

            End Try
        End If


        Return cAcotPHI
    End Function

    ''' <summary>
    '''     计算挡土墙 c·Cot(phi)
    ''' </summary>
    Public Function Calc_RT_Line_cACotPHI(ByRef stageIndex As Integer, ByRef line As SectionGeometry.RtLine, ByRef stage As StageListHelpers.StageSettings, checkStress As Boolean,
                                          ByRef retainingWall As WallAnalysis.RetainingWall, ByRef KP As Double, ByRef shearCF As Double) As Double

        ' Runs the same per-pair sum as Calc_RT_Wall_cACotPHI, but over one RtLine and over every
        ' node pair, with no IsAtBot filter. Length is the horizontal span only. The caller's KP
        ' and shearCF take the place of kp and gamma, and stage and retainingWall are not read.
        Dim kk As Integer
        Dim iC As Double
        Dim iPhi As Double
        Dim iU1 As Double
        Dim iT1 As Double
        Dim iL As Double
        Dim cAcotPHI As Double
        Try
            ' A line whose xp is Nothing skips the loop and returns 0.
            If Not (line.xp Is Nothing) Then
                For kk = BinaryResources.GetInt(1) To line.xp.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    ' ci/cj and fri/frj are combined across node kk and its partner, scaled by
                    ' GetDouble(17), exactly as in the wall version.
                    iC = BinaryResources.GetDouble(17) * (line.ci(kk) + line.cj(kk + BinaryResources.GetInt(0)))
                    iPhi = BinaryResources.GetDouble(17) * (line.fri(kk) + line.frj(kk + BinaryResources.GetInt(0)))

                    ' shearCF scales the friction angle before it reaches Math.Tan, so it changes
                    ' the cotangent rather than multiplying the term directly.
                    iPhi = iPhi * shearCF

                    iL = Math.Abs(line.xp(kk) - line.xp(kk + BinaryResources.GetInt(0)))

                    iT1 = BinaryResources.GetDouble(8)
                    ' Pairs with non-positive scaled friction are skipped. Under checkStress, a
                    ' pair whose nodes fail the stress test contributes the reset iT1.
                    If iPhi > BinaryResources.GetDouble(8) Then
                        If checkStress Then
                            If line.st(kk, stageIndex) > BinaryResources.GetDouble(8) And line.st(kk + BinaryResources.GetInt(0), stageIndex) > BinaryResources.GetDouble(8) Then
                                iT1 = iL * iC * KP / Math.Tan(iPhi)
                            End If
                        Else
                            iT1 = iL * iC * KP / Math.Tan(iPhi)
                        End If
                        iU1 = iU1 + iT1
                    End If
                Next
            End If
            ' If indexing fails, for example because ci, cj or st is shorter than xp, the
            ' exception is swallowed and 0 is returned.
            cAcotPHI = iU1
        Catch ex As Exception

        End Try
        Return cAcotPHI
    End Function

    ''' <summary>
    ''' 计算挡土墙上的土层压力
    ''' </summary>
    Public Sub Calculate_ShearKeyStresses(ByRef stageIndex As Integer, ByRef wall As WallData, ByRef stage As StageListHelpers.StageSettings,
                                          ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef retainingWall As WallAnalysis.RetainingWall,
                                          ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef zone As Integer, boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection,
                                          ByRef loadCase As Integer, ByRef generateBoring As Boolean, ByRef project As CountryLookup.ProjectModel)

        ' For each key segment whose first and last x are equal, computes one horizontal stress
        ' per node for the stage and writes it to both sxi and sxj. zone and the segment's
        ' position against the soil limits x1/x2 at its mid elevation decide whether the node gets
        ' a passive-type or an active-type pressure.
        Dim iKa As Double

        Dim ex As Double
        Dim ey As Double

        Dim cL As Integer
        Dim i As Integer
        Dim kk As Integer


        Dim iKp_Base As Double

        ' OKR starts as a placeholder; every branch replaces it per node with the soil returned by
        ' SoilAt_XYZ before reading its friction or cohesion.
        Dim OKR As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

        ' iGSEUall multiplies cohesion in the zone <= GetInt(1) branches and divides it in the
        ' other-zone branches, so it must be non-zero.
        Dim iGSEUall As Double = section.ProjectInfo.CohesionFactor

        ' ex and ey are set only when EQ_Use is on; otherwise they keep their Double default of 0
        ' when passed to Kp_Base. An exception here is ignored and the stress pass still runs.
        Try
            If Not stage.EQ_Use Then
            Else
                ex = Math.Abs(stage.EQ_ax)
                ey = stage.EQ_ay
            End If
        Catch ex1 As Exception
        End Try

        Dim sT As Double
        Dim YA As Double

        Dim pt As Double
        Dim ps As Double
        Dim x1 As Double
        Dim x2 As Double
        Dim y0 As Double

        Dim uL As Double
        Dim uR As Double

        Try

            ' uR and uL start from the first wall node x, with uL one BaseWidth to its right. They
            ' are shifted by GetDouble(241) inside the loop, and each matching segment shifts them
            ' again, so the offset adds up across segments.
            uR = wall.NodeX(BinaryResources.GetInt(1))
            uL = wall.NodeX(BinaryResources.GetInt(1)) + wall.BaseWidth

            ' Segments with no IsKey array, or whose first IsKey flag is False, are ignored.
            For i = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If Not (wall.LineSegments(i).IsKey Is Nothing) Then
                    If wall.LineSegments(i).IsKey(BinaryResources.GetInt(1)) = True Then
                        ' Only segments with identical x at their first and last node are handled;
                        ' cL is the last node index along the segment.
                        If wall.LineSegments(i).xp(BinaryResources.GetInt(1)) = wall.LineSegments(i).xp(wall.LineSegments(i).xp.GetUpperBound(BinaryResources.GetInt(1))) Then
                            cL = wall.LineSegments(i).yp.GetUpperBound(BinaryResources.GetInt(1))
                            '获取挡土墙上EL
                            y0 = BinaryResources.GetDouble(17) * (wall.LineSegments(i).yp(BinaryResources.GetInt(1)) + wall.LineSegments(i).yp(cL))
                            ' x1 and x2 are read after this call as the left and right soil limits
                            ' at elevation y0, the segment's mid height.
                            Find_RT_Xlimits_AtEL(wall, y0, x1, x2)

                            If zone <= BinaryResources.GetInt(1) Then '如果土层在主动区
                                ' An exact match with x2 sends the segment down the passive-type
                                ' path, with stresses sampled at uL after its shift.
                                If wall.LineSegments(i).xp(BinaryResources.GetInt(1)) = x2 Then
                                    '如果挡土墙段是在右侧土层边缘,直接计算当前墙段的土压
                                    uL += BinaryResources.GetDouble(241)
                                    If generateBoring Then
                                        ' When generateBoring is set, an equivalent boring is
                                        ' built at the shifted uL, so the following SVE and
                                        ' SoilAt_XYZ calls see soil at that x.
                                        section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stageIndex, uL, section, boring, soilLayers, project)
                                    End If
                                    For kk = BinaryResources.GetInt(1) To cL Step BinaryResources.GetInt(0)
                                        sT = wall.LineSegments(i).up(kk, stageIndex)
                                        ' YA is computed per node from SVE at uL, the node
                                        ' elevation and that node's up value for the stage, and is
                                        ' then used as the pressure base.
                                        YA = SurfaceCalculations.SVE(project.Slabs, stageIndex, uL, wall.LineSegments(i).yp(kk), options.PrimaryValue, sT, stage, boring, retainingWall, BinaryResources.GetInt(0) <> 0, loadCase, soilLayers, section, wall, BinaryResources.GetInt(1) <> 0, codeSet, BinaryResources.GetInt(1) <> 0, project)

                                        OKR = UnitConversions.SoilAt_XYZ(stageIndex, uL, wall.LineSegments(i).yp(kk), stage, boring, retainingWall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))

                                        ' This default iKp_Base, GetDouble(9) minus the sine of
                                        ' phi converted by GetDouble(10)/GetDouble(90), survives
                                        ' only when PassiveMethod skips the Kp_Base call below.
                                        iKp_Base = BinaryResources.GetDouble(9) - Math.Sin(OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                        OKR.Cohesion *= iGSEUall
                                        ' For these two passive methods, the wall friction delta
                                        ' fed to Kp_Base is chosen by DFrictionType when
                                        ' UseWallFRP is on. It is zero, a DFRP percentage of the
                                        ' soil's phi, or the user's DFR angle, each converted with
                                        ' GetDouble(10)/GetDouble(90).
                                        If stage.PassiveMethod = BinaryResources.GetInt(0) Or stage.PassiveMethod = BinaryResources.GetInt(2) Then '计算被动区土压
                                            Dim iKa_dv As Double = BinaryResources.GetDouble(8)
                                            If stage.UseWallFRP Then
                                                Select Case retainingWall.DFrictionType
                                                    Case SoilFrictionDeltaType.IsZero
                                                        iKa_dv = BinaryResources.GetDouble(8)
                                                    Case SoilFrictionDeltaType.SoilMatch
                                                        iKa_dv = OKR.FrictionAngle * retainingWall.DFRP / BinaryResources.GetDouble(88) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    Case SoilFrictionDeltaType.UserSpecified
                                                        iKa_dv = retainingWall.DFR * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                End Select
                                            End If
                                            iKp_Base = SummaryTableBuilder.Kp_Base(stage, OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), iKa_dv, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, ex, ey, BinaryResources.GetDouble(12))
                                            ' Passive stress is YA·Kp plus GetDouble(11)·c·√Kp,
                                            ' floored at GetDouble(8). The second passive method
                                            ' then divides it by Resist_KpDIV.
                                            ps = Math.Max(YA * iKp_Base + BinaryResources.GetDouble(11) * OKR.Cohesion * Math.Sqrt(iKp_Base), BinaryResources.GetDouble(8))
                                            If stage.PassiveMethod = BinaryResources.GetInt(2) Then
                                                ps *= BinaryResources.GetDouble(9) / stage.Resist_KpDIV
                                            End If
                                        End If
                                        ' This literal-0 test runs after the block above, so for
                                        ' that method it overwrites ps with YA·iKp_Base and the
                                        ' cohesion term is dropped.
                                        If stage.PassiveMethod = 0 Then
                                            ps = YA * iKp_Base
                                        End If
                                        ' This method divides YA·iKp_Base by Resist_Ko_M using the
                                        ' default iKp_Base from above. If PassiveMethod matches
                                        ' none of these tests, ps is not reassigned and keeps the
                                        ' previous node's value.
                                        If stage.PassiveMethod = BinaryResources.GetInt(3) Then
                                            ps = YA * iKp_Base / stage.Resist_Ko_M
                                        End If
                                        ' Both ends receive the same value, so each node's stress
                                        ' is uniform across its i and j entries for this stage.
                                        wall.LineSegments(i).sxi(kk, stageIndex) = ps
                                        wall.LineSegments(i).sxj(kk, stageIndex) = ps
                                    Next

                                ElseIf Math.Round(wall.LineSegments(i).xp(BinaryResources.GetInt(1)), BinaryResources.GetInt(2)) = Math.Round(x1, BinaryResources.GetInt(2)) Then
                                    ' kk is pointed at whichever end node is higher, and its up
                                    ' value feeds the reference SVE call.
                                    If wall.LineSegments(i).yp(BinaryResources.GetInt(1)) < wall.LineSegments(i).yp(cL) Then
                                        kk = cL
                                    Else
                                        kk = BinaryResources.GetInt(1)
                                    End If

                                    sT = wall.LineSegments(i).up(kk, stageIndex)
                                    If generateBoring Then
                                        section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stageIndex, x1, section, boring, soilLayers, project)
                                    End If

                                    ' pt is the SVE value at x1 at the segment's top elevation. It
                                    ' is used as a datum that later nodes subtract.
                                    YA = SurfaceCalculations.SVE(project.Slabs, stageIndex, x1, Math.Max(wall.LineSegments(i).yp(BinaryResources.GetInt(1)), wall.LineSegments(i).yp(cL)), options.Z, sT, stage, boring, retainingWall, BinaryResources.GetInt(0) <> 0, loadCase, soilLayers, section, wall, BinaryResources.GetInt(1) <> 0, codeSet, BinaryResources.GetInt(0) <> 0, project)
                                    pt = YA
                                    For kk = BinaryResources.GetInt(1) To cL Step BinaryResources.GetInt(0)
                                        sT = wall.LineSegments(i).up(kk, stageIndex)
                                        YA = SurfaceCalculations.SVE(project.Slabs, stageIndex, x1, wall.LineSegments(i).yp(kk), options.Z, sT, stage, boring, retainingWall, BinaryResources.GetInt(0) <> 0, loadCase, soilLayers, section, wall, BinaryResources.GetInt(1) <> 0, codeSet, BinaryResources.GetInt(0) <> 0, project)

                                        ' Nodes lying to the right of x1 have pt removed from YA,
                                        ' so their stress is measured relative to the segment top.
                                        If wall.LineSegments(i).xp(kk) > x1 Then
                                            YA -= pt
                                        End If

                                        ' Soil properties here are looked up at uL, while YA above
                                        ' comes from x1.
                                        OKR = UnitConversions.SoilAt_XYZ(stageIndex, uL, wall.LineSegments(i).yp(kk), stage, boring, retainingWall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))

                                        OKR.Cohesion *= iGSEUall


                                        ' With ActiveMethod GetInt(0), ps is YA·Ka, with Ka from
                                        ' the sine of phi and no cohesion term. For example, Ka
                                        ' 0.3 and YA 100 give ps = 30.
                                        If stage.ActiveMethod = BinaryResources.GetInt(0) Then
                                            '如果用户指定了墙后土压力计算方法是Rankine
                                            iKa = BinaryResources.GetDouble(9) - Math.Sin(OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                            ps = YA * iKa

                                        Else
                                            ' Otherwise Coulomb_Ka is used, with a wall friction
                                            ' delta taken from Return_ActiveWallFrictionDeltaRAD
                                            ' when UseWallFRA is on. Cohesion then lowers the
                                            ' stress by GetDouble(11)·c·√Ka, and the result is
                                            ' floored at GetDouble(8).
                                            Dim iKa_dv As Double = BinaryResources.GetDouble(8)
                                            If stage.UseWallFRA Then
                                                iKa_dv = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(retainingWall, OKR.FrictionAngle)
                                            End If
                                            iKa = EarthPressure.Coulomb_Ka(OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), BinaryResources.GetDouble(12), BinaryResources.GetDouble(8), iKa_dv, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                                            ps = Math.Max(iKa * YA - BinaryResources.GetDouble(11) * OKR.Cohesion * Math.Sqrt(iKa), BinaryResources.GetDouble(8))
                                        End If
                                        wall.LineSegments(i).sxi(kk, stageIndex) = ps
                                        wall.LineSegments(i).sxj(kk, stageIndex) = ps
                                    Next

                                End If

                            Else '如果土层在被动区
                                ' In the other zone, an exact match with x1 moves uR left by
                                ' GetDouble(241) and applies the passive-type calculation at uR.
                                If wall.LineSegments(i).xp(BinaryResources.GetInt(1)) = x1 Then
                                    '如果挡土墙段是在左侧土层边缘
                                    uR -= BinaryResources.GetDouble(241)
                                    If generateBoring Then
                                        section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stageIndex, uR, section, boring, soilLayers, project)
                                    End If

                                    For kk = BinaryResources.GetInt(1) To cL Step BinaryResources.GetInt(0)
                                        sT = wall.LineSegments(i).up(kk, stageIndex)
                                        ' Sampling uses uR for both YA and soil, and options.Z
                                        ' rather than options.PrimaryValue.
                                        YA = SurfaceCalculations.SVE(project.Slabs, stageIndex, uR, wall.LineSegments(i).yp(kk), options.Z, sT, stage, boring, retainingWall, BinaryResources.GetInt(0) <> 0, loadCase, soilLayers, section, wall, BinaryResources.GetInt(1) <> 0, codeSet, BinaryResources.GetInt(1) <> 0, project)

                                        OKR = UnitConversions.SoilAt_XYZ(stageIndex, uR, wall.LineSegments(i).yp(kk), stage, boring, retainingWall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))

                                        iKp_Base = BinaryResources.GetDouble(9) - Math.Sin(OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                                        ' On this side cohesion is divided by iGSEUall instead of
                                        ' multiplied.
                                        OKR.Cohesion *= BinaryResources.GetDouble(9) / iGSEUall

                                        If stage.PassiveMethod = BinaryResources.GetInt(0) Or stage.PassiveMethod = BinaryResources.GetInt(2) Then '计算被动区土压
                                            Dim iKa_dv As Double = BinaryResources.GetDouble(8)
                                            If stage.UseWallFRP Then
                                                Select Case retainingWall.DFrictionType
                                                    Case SoilFrictionDeltaType.IsZero
                                                        iKa_dv = BinaryResources.GetDouble(8)
                                                    Case SoilFrictionDeltaType.SoilMatch
                                                        iKa_dv = OKR.FrictionAngle * retainingWall.DFRP / BinaryResources.GetDouble(88) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    Case SoilFrictionDeltaType.UserSpecified
                                                        iKa_dv = retainingWall.DFR * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                End Select
                                            End If
                                            iKp_Base = SummaryTableBuilder.Kp_Base(stage, OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), iKa_dv, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, ex, ey, BinaryResources.GetDouble(12))

                                            ' Same passive formula and Resist_KpDIV reduction as
                                            ' in the zone <= GetInt(1) branch; the literal-0 test
                                            ' below again overwrites it with YA·iKp_Base.
                                            ps = Math.Max(YA * iKp_Base + BinaryResources.GetDouble(11) * OKR.Cohesion * Math.Sqrt(iKp_Base), BinaryResources.GetDouble(8))
                                            If stage.PassiveMethod = BinaryResources.GetInt(2) Then
                                                ps *= BinaryResources.GetDouble(9) / stage.Resist_KpDIV
                                            End If
                                        End If
                                        If stage.PassiveMethod = 0 Then
                                            ps = YA * iKp_Base
                                        End If
                                        If stage.Resist_Ko_M = BinaryResources.GetDouble(3) Then
                                            ps = YA * iKp_Base / stage.Resist_Ko_M
                                        End If
                                        wall.LineSegments(i).sxi(kk, stageIndex) = ps
                                        wall.LineSegments(i).sxj(kk, stageIndex) = ps

                                    Next

                                ElseIf wall.LineSegments(i).xp(BinaryResources.GetInt(1)) = x2 Then

                                    sT = wall.LineSegments(i).up(kk, stageIndex)
                                    If generateBoring Then
                                        section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stageIndex, uL + BinaryResources.GetDouble(241), section, boring, soilLayers, project)
                                    End If

                                    ' pt is the SVE value at uL at the segment's top elevation.
                                    ' Later nodes whose x is less than uL have it subtracted.
                                    YA = SurfaceCalculations.SVE(project.Slabs, stageIndex, uL, Math.Max(wall.LineSegments(i).yp(BinaryResources.GetInt(1)), wall.LineSegments(i).yp(cL)), options.Z, sT, stage, boring, retainingWall, BinaryResources.GetInt(0) <> 0, loadCase, soilLayers, section, wall, BinaryResources.GetInt(1) <> 0, codeSet, BinaryResources.GetInt(1) <> 0, project)
                                    pt = YA
                                    For kk = BinaryResources.GetInt(1) To cL Step BinaryResources.GetInt(0)
                                        sT = wall.LineSegments(i).up(kk, stageIndex)
                                        ' Per-node YA and the soil lookup both use x2, with
                                        ' options.PrimaryValue passed to SVE.
                                        YA = SurfaceCalculations.SVE(project.Slabs, stageIndex, x2, wall.LineSegments(i).yp(kk), options.PrimaryValue, sT, stage, boring, retainingWall, BinaryResources.GetInt(0) <> 0, loadCase, soilLayers, section, wall, BinaryResources.GetInt(1) <> 0, codeSet, BinaryResources.GetInt(1) <> 0, project)

                                        If wall.LineSegments(i).xp(kk) < uL Then
                                            YA -= pt
                                        End If

                                        OKR = UnitConversions.SoilAt_XYZ(stageIndex, x2, wall.LineSegments(i).yp(kk), stage, boring, retainingWall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, BinaryResources.GetDouble(8))
                                        ' Cohesion is divided by iGSEUall before the same Rankine
                                        ' or Coulomb choice made from ActiveMethod.
                                        OKR.Cohesion *= BinaryResources.GetDouble(9) / iGSEUall
                                        If stage.ActiveMethod = BinaryResources.GetInt(0) Then
                                            '如果用户指定了墙后土压力计算方法是Rankine
                                            iKa = BinaryResources.GetDouble(9) - Math.Sin(OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                                            ps = YA * iKa
                                        Else
                                            Dim iKa_dv As Double = BinaryResources.GetDouble(8)
                                            If stage.UseWallFRA Then
                                                iKa_dv = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(retainingWall, OKR.FrictionAngle)
                                            End If
                                            iKa = EarthPressure.Coulomb_Ka(OKR.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), BinaryResources.GetDouble(12), BinaryResources.GetDouble(8), iKa_dv, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                                            ps = Math.Max(iKa * YA - BinaryResources.GetDouble(11) * OKR.Cohesion * Math.Sqrt(iKa), BinaryResources.GetDouble(8))
                                        End If
                                        ' Results go into the same sxi/sxj slots as every other
                                        ' branch, indexed by node and stageIndex.
                                        wall.LineSegments(i).sxi(kk, stageIndex) = ps
                                        wall.LineSegments(i).sxj(kk, stageIndex) = ps
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex1 As Exception

        End Try
    End Sub

End Module
