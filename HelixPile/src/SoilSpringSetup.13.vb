Partial Module SoilSpringSetup

#Region "Defined Drive Method"

    ''' <summary>
    ''' Returns the wall friction value for the active side. When OptUseDifferentActiveDelta is set
    ''' it reads the active-only fields DFR_AP and DFR_A. Otherwise it reads DFRP and DFR, which
    ''' serve both sides. DFrictionType picks the formula. A value other than 0, 1 or 2 reaches End
    ''' Function without a Return, so the Double default 0 comes back. p_Height is passed ByRef but
    ''' is only read.
    ''' </summary>
    Public Function Return_ActiveWallFrictionDeltaRAD(ByRef p_Options As WallAnalysis.RetainingWall,
                                                      ByRef p_Height As Double) As Double
        If p_Options.OptUseDifferentActiveDelta Then
            'dùng delta cho bên chủ động
            Select Case p_Options.DFrictionType
                ' Type 0 ignores the option fields and the height and returns the fixed resource
                ' value.
                Case 0
                    'No FrictioN
                    Return BinaryResources.GetDouble(8)
                Case 1
                    ' Type 1 is proportional to p_Height. For example, DFR_AP 50 and height 6 give
                    ' 300, which is then divided by BinaryResources.GetDouble(88).
                    Return p_Options.DFR_AP * p_Height / BinaryResources.GetDouble(88)
                Case 2
                    ' Type 2 scales the stored DFR_A by the ratio GetDouble(10)/GetDouble(90).
                    ' Soil friction angles in SoilSpringSetup.130 get the same ratio. Height plays
                    ' no part here.
                    Return p_Options.DFR_A * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End Select
        Else
            'dùng delta cho cả hai bên giống nhau
            Select Case p_Options.DFrictionType
                Case 0
                    'No FrictioN
                    Return BinaryResources.GetDouble(8)
                Case 1
                    ' These are the same three formulas as the active-only branch, reading DFRP
                    ' and DFR instead. Changing one branch without the other makes the two option
                    ' modes give different results for the same type.
                    Return p_Options.DFRP * p_Height / BinaryResources.GetDouble(88)
                Case 2
                    Return p_Options.DFR * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Computes two surcharge pressure increments from the stage coefficients and qs. Both go into
    ''' the plain-text report (p_pth1, each line prefixed with p_pth2a) and into the formatted
    ''' report (p_WordSection). They are then stored as spring R values for stage p_i on one side of
    ''' the wall. p_d = -1 writes ActiveSprings and uses the first water level; any other value
    ''' writes PassiveSprings and uses the second. Each node's elevation relative to that level
    ''' decides which increment it receives.
    ''' </summary>
    Public Sub Drive_TwoStep(ByVal p_i As Integer, ByVal p_d As Integer, ByRef p_RWmember As WallAnalysis.WallSolver,
                             ByRef p_Section As StageListHelpers.StageSettings, ByRef p_Control As FlowBoundaryHelpers.AnalysisOptions,
                             ByRef p_MaxEffectiveStressj As Double, ByRef p_pth1 As String, ByRef p_pth2a As String,
                             ByRef p_WordSection As FormulaFormatting.FractionBuilder, ByRef p_General As ProjectInfoHelper.ProjectInfo2)

        ' Example: Drive_TwoStep_RM1 0.3 and qs 20 give deltaSigmaA0 = 6. Drive_TwoStep_RM2 0.5
        ' gives k0RepairJ = 10. Apart from the resource value used for resets, these two numbers
        ' are the only values written into R below.
        Dim deltaSigmaA0 As Double = p_Section.Drive_TwoStep_RM1 * p_MaxEffectiveStressj
        Dim k0RepairJ As Double = p_Section.Drive_TwoStep_RM2 * p_MaxEffectiveStressj

        '2) vẽ gia tăng áp lực 
        p_pth1 += p_pth2a & "Drive Two-Step method: Calculate the increasement of lateral earth pressure due to surcharge load: "
        ' The text report rounds coefficients to 5 places and pressures to 4. The Word output
        ' rounds qs to 3. The springs get the unrounded doubles, so a printed product can differ
        ' slightly from what the solver receives.
        p_pth1 = p_pth1 & p_pth2a & "For Ka type: ∆σa0 = Aq × qs = " _
            & Math.Round(p_Section.Drive_TwoStep_RM1, 5) & " × " & Math.Round(p_MaxEffectiveStressj, 4) _
            & " = " & Math.Round(deltaSigmaA0, 4) & " (kPa)"
        p_pth1 = p_pth1 & p_pth2a & "For Ko type: ∆σ00 = A0q × qs = " _
            & Math.Round(p_Section.Drive_TwoStep_RM2, 5) & " × " & Math.Round(p_MaxEffectiveStressj, 4) _
            & " = " & Math.Round(k0RepairJ, 4) & " (kPa)"


        p_WordSection.Add_SimpleText("Drive Two-Step method: Calculate the increasement of lateral earth pressure due to surcharge load: ")
        p_WordSection.Add_SimpleEqual("qs", "=", Math.Round(p_MaxEffectiveStressj, 3), p_General.Panel)
        p_WordSection.Add_TwoParameterMultiply("For Ka type Height of Layer" & GeometryHelpers.ConfigTextFour, "=",
                          Math.Round(p_Section.Drive_TwoStep_RM1, 5), "",
                                               "X", "=", Math.Round(deltaSigmaA0, 4), p_General.Grade)
        p_WordSection.Add_TwoParameterMultiply("For Ko type Height of Layer" & GeometryHelpers.ConfigTextFour, "=",
                          Math.Round(p_Section.Drive_TwoStep_RM2, 5), "",
                                               "X", "=", Math.Round(k0RepairJ, 4), p_General.Grade)


        Dim j As Integer
        Dim k As Integer
        Dim tmp_EL_level As Double
        Dim tmp_EL_levelj As Double
        Dim tmp_EL_levelk As Double
        ' GetLeftRightWaterElev fills both levels through ByRef arguments. The first is used when
        ' p_d = -1 and the second otherwise.
        p_Section.GetLeftRightWaterElev(tmp_EL_levelj, tmp_EL_levelk, p_RWmember)

        If p_d = -1 Then
            tmp_EL_level = tmp_EL_levelj
            'setup zero cho nhanh trước
            For j = 0 To p_RWmember.RES.bc(p_i)
                ' Nodes 0 through RES.bc(p_i) get the resource value on both A and B first. The
                ' next loop starts again at bc(p_i), so that node is written twice, and its A
                ' value is forced back after the loop.
                p_RWmember.ActiveSpringsA(j).R(p_i) = BinaryResources.GetDouble(8)
                p_RWmember.ActiveSpringsB(j).R(p_i) = BinaryResources.GetDouble(8)
            Next

            For j = p_RWmember.RES.bc(p_i) To p_RWmember.NodeCount()
                ' Each node from bc(p_i) to NodeCount is compared with the water level. Above it,
                ' A and B both take deltaSigmaA0; below it, both take k0RepairJ. Exactly at the
                ' level, A keeps deltaSigmaA0 and B takes k0RepairJ, so one node carries both
                ' values. Example with level EL 10 and the numbers above: EL 12 gets 6/6, EL 10
                ' gets 6/10, EL 8 gets 10/10.
                If p_RWmember.RES.EL(j) > tmp_EL_level Then
                    p_RWmember.ActiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.ActiveSpringsB(j).R(p_i) = deltaSigmaA0
                End If
                ' Equality on doubles matches only when a node elevation equals the level exactly.
                ' A level lying between two nodes produces no split node, only the above/below
                ' change.
                If p_RWmember.RES.EL(j) = tmp_EL_level Then

                    p_RWmember.ActiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.ActiveSpringsB(j).R(p_i) = k0RepairJ
                End If

                If p_RWmember.RES.EL(j) < tmp_EL_level Then
                    p_RWmember.ActiveSpringsA(j).R(p_i) = k0RepairJ
                    p_RWmember.ActiveSpringsB(j).R(p_i) = k0RepairJ
                End If
            Next

            ' After the loop, A at node bc(p_i) and B at node NodeCount are reset to the resource
            ' value. This overrides whatever the elevation test wrote at those two ends.
            k = p_RWmember.RES.bc(p_i)
            p_RWmember.ActiveSpringsA(k).R(p_i) = BinaryResources.GetDouble(8)
            k = p_RWmember.NodeCount()
            p_RWmember.ActiveSpringsB(k).R(p_i) = BinaryResources.GetDouble(8)

        Else
            ' The passive branch repeats the same reset, elevation split and end resets on
            ' PassiveSpringsA/B, using the second water level. Edits to one branch need the same
            ' change in the other.
            tmp_EL_level = tmp_EL_levelk
            'setup zero cho nhanh trước
            For j = 0 To p_RWmember.RES.bc(p_i)
                p_RWmember.PassiveSpringsA(j).R(p_i) = BinaryResources.GetDouble(8)
                p_RWmember.PassiveSpringsB(j).R(p_i) = BinaryResources.GetDouble(8)
            Next

            For j = p_RWmember.RES.bc(p_i) To p_RWmember.NodeCount()
                If p_RWmember.RES.EL(j) > tmp_EL_level Then
                    p_RWmember.PassiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.PassiveSpringsB(j).R(p_i) = deltaSigmaA0
                End If
                If p_RWmember.RES.EL(j) = tmp_EL_level Then

                    p_RWmember.PassiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.PassiveSpringsB(j).R(p_i) = k0RepairJ
                End If

                If p_RWmember.RES.EL(j) < tmp_EL_level Then
                    p_RWmember.PassiveSpringsA(j).R(p_i) = k0RepairJ
                    p_RWmember.PassiveSpringsB(j).R(p_i) = k0RepairJ
                End If
            Next

            k = p_RWmember.RES.bc(p_i)
            p_RWmember.PassiveSpringsA(k).R(p_i) = BinaryResources.GetDouble(8)
            k = p_RWmember.NodeCount()
            p_RWmember.PassiveSpringsB(k).R(p_i) = BinaryResources.GetDouble(8)
        End If
    End Sub


    ''' <summary>
    ''' Replaces stage p_i spring R values with the n values stored on the same springs, for each
    ''' node from RES.bb(p_i) to NodeCount. It uses the active side when p_d = -1 and the passive
    ''' side otherwise. It must run after R has been filled, because it keeps the existing A value
    ''' at node bb(p_i). As in Drive_TwoStep, it resets B at the last node to the resource value.
    ''' </summary>
    Public Sub Drive_Ka_BelowSubgrade(ByVal p_i As Integer, ByVal p_d As Integer, ByRef p_RWmember As WallAnalysis.WallSolver)
        Dim j As Integer
        Dim tmp_SubgradeEF As Double
        If p_d = -1 Then

            'set lại subgrade elevation
            tmp_SubgradeEF = p_RWmember.ActiveSpringsA(p_RWmember.RES.bb(p_i)).R(p_i)

            'lùi lại kaj và kas của lớp phía dưới đất gia cố
            For j = p_RWmember.RES.bb(p_i) To p_RWmember.NodeCount()
                p_RWmember.ActiveSpringsA(j).R(p_i) = p_RWmember.ActiveSpringsA(j).n(p_i)
                p_RWmember.ActiveSpringsB(j).R(p_i) = p_RWmember.ActiveSpringsB(j).n(p_i)
            Next

            ' The copy loop includes node bb(p_i), so the A value saved before the loop is written
            ' back here. Without this, that node would also take its n value. Its B value does
            ' take n.
            p_RWmember.ActiveSpringsA(p_RWmember.RES.bb(p_i)).R(p_i) = tmp_SubgradeEF
            p_RWmember.ActiveSpringsB(p_RWmember.NodeCount()).R(p_i) = BinaryResources.GetDouble(8)

        Else
            'set lại subgrade elevation
            tmp_SubgradeEF = p_RWmember.PassiveSpringsA(p_RWmember.RES.bb(p_i)).R(p_i)

            'lùi lại kaj và kas của lớp phía dưới đất gia cố
            For j = p_RWmember.RES.bb(p_i) To p_RWmember.NodeCount()
                p_RWmember.PassiveSpringsA(j).R(p_i) = p_RWmember.PassiveSpringsA(j).n(p_i)
                p_RWmember.PassiveSpringsB(j).R(p_i) = p_RWmember.PassiveSpringsB(j).n(p_i)
            Next

            ' The passive side uses the same save, copy and restore order on PassiveSpringsA/B.
            p_RWmember.PassiveSpringsA(p_RWmember.RES.bb(p_i)).R(p_i) = tmp_SubgradeEF
            p_RWmember.PassiveSpringsB(p_RWmember.NodeCount()).R(p_i) = BinaryResources.GetDouble(8)
        End If
    End Sub


    ''' <summary>
    ''' Works like Drive_TwoStep, but the split elevation comes from a ground surface, not a water
    ''' level. For p_d = -1 (active springs) it is the left surface elevation minus tmp_DeltaEF;
    ''' otherwise (passive springs) it is the right surface elevation minus tmp_DeltaEF. Nodes above
    ''' the split get deltaSigmaA0, nodes below get k0RepairJ, and a node exactly at it gets
    ''' deltaSigmaA0 on A and k0RepairJ on B. Report lines are prefixed with p_pth2.
    ''' </summary>
    Public Sub Drive_TwoStepUser(ByVal p_i As Integer, ByVal p_d As Integer, ByRef p_RWmember As WallAnalysis.WallSolver,
                             ByRef p_Section As StageListHelpers.StageSettings, ByRef p_Control As FlowBoundaryHelpers.AnalysisOptions,
                             ByRef p_MaxEffectiveStressj As Double, ByRef p_pth1 As String, ByRef p_pth2 As String,
                             ByRef p_WordSection As FormulaFormatting.FractionBuilder, ByRef p_General As ProjectInfoHelper.ProjectInfo2)

        Dim deltaSigmaA0 As Double = p_Section.Drive_TwoStep_RM1 * p_MaxEffectiveStressj
        Dim k0RepairJ As Double = p_Section.Drive_TwoStep_RM2 * p_MaxEffectiveStressj
        ' tmp_DeltaEF is qs times the stage value k, divided by GetDouble(88). The report prints
        ' it as a depth, and the code subtracts it from a surface elevation. Example: surface EL
        ' 100 and tmp_DeltaEF 2.5 put the split at EL 97.5.
        Dim tmp_DeltaEF As Double = p_MaxEffectiveStressj * p_Section.k / BinaryResources.GetDouble(88)

        '2) vẽ gia tăng áp lực 
        p_pth1 += p_pth2 & "Drive Two-Step Mehtod with wall friction angle: "
        p_pth1 += p_pth2 & "For Ka type: ∆σa0 = Aq × qs = " & Math.Round(p_Section.Drive_TwoStep_RM1, 5) & " × " & Math.Round(p_MaxEffectiveStressj, 4) & " = " & Math.Round(deltaSigmaA0, 4) & " (kPa)"
        p_pth1 += p_pth2 & "For Ko type, below depth " & Math.Round(tmp_DeltaEF, 3) & ": ∆σ00 = A0q × qs = " & Math.Round(p_Section.Drive_TwoStep_RM2, 5) & " × " & Math.Round(p_MaxEffectiveStressj, 4) & " = " & Math.Round(k0RepairJ, 4) & " (kPa)"


        p_WordSection.Add_SimpleText("Drive Two-Step method: Calculate the increasement of lateral earth pressure due to surcharge load: ")
        p_WordSection.Add_SimpleEqual("qs", "=", Math.Round(p_MaxEffectiveStressj, 3), p_General.Panel)
        p_WordSection.Add_TwoParameterMultiply("For Ka type Height of Layer " & Math.Round(tmp_DeltaEF, 3) & " m" & GeometryHelpers.ConfigTextFour, "=",
                          Math.Round(p_Section.Drive_TwoStep_RM1, 5), "",
                                               "X", "=", Math.Round(deltaSigmaA0, 4), p_General.Grade)
        p_WordSection.Add_TwoParameterMultiply("For Ko type Height of Layer " & Math.Round(tmp_DeltaEF, 3) & " m" & GeometryHelpers.ConfigTextFour, "=",
                          Math.Round(p_Section.Drive_TwoStep_RM2, 5), "",
                                               "X", "=", Math.Round(k0RepairJ, 4), p_General.Grade)

        Dim tmp_EL_user As Double
        Dim j As Integer
        Dim k As Integer
        If p_d = -1 Then
            ' The left surface is used here and the right surface in the passive branch. The two
            ' sides can therefore split at different elevations even with the same tmp_DeltaEF.
            tmp_EL_user = p_Section.GetSurfaceELleft() - tmp_DeltaEF
            'setup zero cho nhanh trước
            For j = 0 To p_RWmember.RES.bc(p_i)
                p_RWmember.ActiveSpringsA(j).R(p_i) = BinaryResources.GetDouble(8)
                p_RWmember.ActiveSpringsB(j).R(p_i) = BinaryResources.GetDouble(8)
            Next

            ' The comparison rules match Drive_TwoStep, with tmp_EL_user in place of the water
            ' level. Exact equality is again needed for a node to carry both values.
            For j = p_RWmember.RES.bc(p_i) To p_RWmember.NodeCount()
                If p_RWmember.RES.EL(j) > tmp_EL_user Then
                    p_RWmember.ActiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.ActiveSpringsB(j).R(p_i) = deltaSigmaA0
                End If
                If p_RWmember.RES.EL(j) = tmp_EL_user Then
                    p_RWmember.ActiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.ActiveSpringsB(j).R(p_i) = k0RepairJ
                End If

                If p_RWmember.RES.EL(j) < tmp_EL_user Then
                    p_RWmember.ActiveSpringsA(j).R(p_i) = k0RepairJ
                    p_RWmember.ActiveSpringsB(j).R(p_i) = k0RepairJ
                End If
            Next

            ' The end resets match Drive_TwoStep: A at bc(p_i) and B at NodeCount are forced back
            ' to the resource value after the elevation pass.
            k = p_RWmember.RES.bc(p_i)
            p_RWmember.ActiveSpringsA(k).R(p_i) = BinaryResources.GetDouble(8)
            k = p_RWmember.NodeCount()
            p_RWmember.ActiveSpringsB(k).R(p_i) = BinaryResources.GetDouble(8)
        Else
            ' The passive branch uses GetSurfaceELright and writes PassiveSpringsA/B. Otherwise it
            ' mirrors the active branch step for step.
            tmp_EL_user = p_Section.GetSurfaceELright() - tmp_DeltaEF
            'setup zero cho nhanh trước
            For j = 0 To p_RWmember.RES.bc(p_i)
                p_RWmember.PassiveSpringsA(j).R(p_i) = BinaryResources.GetDouble(8)
                p_RWmember.PassiveSpringsB(j).R(p_i) = BinaryResources.GetDouble(8)
            Next

            For j = p_RWmember.RES.bc(p_i) To p_RWmember.NodeCount()
                If p_RWmember.RES.EL(j) > tmp_EL_user Then
                    p_RWmember.PassiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.PassiveSpringsB(j).R(p_i) = deltaSigmaA0
                End If
                If p_RWmember.RES.EL(j) = tmp_EL_user Then
                    p_RWmember.PassiveSpringsA(j).R(p_i) = deltaSigmaA0
                    p_RWmember.PassiveSpringsB(j).R(p_i) = k0RepairJ
                End If

                If p_RWmember.RES.EL(j) < tmp_EL_user Then
                    p_RWmember.PassiveSpringsA(j).R(p_i) = k0RepairJ
                    p_RWmember.PassiveSpringsB(j).R(p_i) = k0RepairJ
                End If
            Next

            k = p_RWmember.RES.bc(p_i)
            p_RWmember.PassiveSpringsA(k).R(p_i) = BinaryResources.GetDouble(8)
            k = p_RWmember.NodeCount()
            p_RWmember.PassiveSpringsB(k).R(p_i) = BinaryResources.GetDouble(8)

        End If
    End Sub

#End Region

End Module
