Partial Module SoilSpringSetup

    ''' <summary>
    ''' Returns FS, the ratio of the cumulative driving force (plus VIEW_Force) to the cumulative
    ''' resisting force at the index of Stage.WallBottomActive. The side pressures come from
    ''' Place_SidePres and Place_SidePresRES. The function also writes Mobile, Total_Force and R,
    ''' appends lines to FS_TEXT, and adds PRC rows when PrintProcess is True.
    ''' </summary>
    Public Function FS_Toe_MULTI_PAS_TOTAL(ByVal StageNo As Integer, ByRef FS_Grid As WallSolver, ByRef Stage As StageSettings, ByVal AncholIndex As Integer, ByVal FailLayer As Integer, ByRef FH() As Double, ByVal L As Double, ByVal FAILANCHORLAYER As Integer, ByRef R As Double, ByRef Alpha As Double, ByRef Beta As Double, ByRef SINGLE_Force As Boolean, ByRef Mobile As Double, ByRef Total_Force As Double, ByRef FS_TEXT As String, ByRef FS_Parameter As String, ByRef PrintProcess As Boolean, ByRef PRC As FractionBuilder, ByRef HASFORCE As Boolean, ByRef VIEW_Force As Double, ByRef WALL As RetainingWall, ByRef OPT As ProjectInfoHelper.ProjectInfo2) As Double
        ' Line end between the lines of the FS_TEXT record.
        Const FS_Line_Mark As String = vbCrLf
        Dim FS As Double
        ' The pressure routines receive L as the bottom limit, lowered to WALL.ELpass when
        ' UseElPass is set.
        Dim BottomEL As Double = L
        If WALL.UseElPass = True Then
            BottomEL = Math.Min(BottomEL, WALL.ELpass)
        End If
        Dim ELL As Integer
        Dim i As Integer
        Dim BASEL As Integer = FS_Grid.NodeCount
        ' All arrays have NodeCount + 1 entries and start at zero, so PA and PP entries up to
        ' FAILANCHORLAYER stay 0 and the sums start from there.
        Dim PA(BASEL) As Double
        Dim PP(BASEL) As Double
        Dim EPA(BASEL) As Double
        Dim EPP(BASEL) As Double
        Dim PRES(BASEL) As Double
        Dim EPRES(BASEL) As Double
        Dim PA_MAX(BASEL) As Double
        Dim PA_MIN(BASEL) As Double
        ELL = WallDesign.Find_iAtEL(FS_Grid, Stage.WallBottomActive)
        FS_TEXT = FS_TEXT & FS_Line_Mark & FS_Parameter & "第" & StageNo & FS_Line_Mark
        Dim c As Double = ReturnWallInclinedCosSine(WALL)
        ' HEIGHT turns each RES.EL step into a length along the inclined wall; for example, c =
        ' 0.8 gives HEIGHT 1.25.
        Dim HEIGHT As Double = 1 / c
        If PrintProcess = True Then
            PRC.Add_SimpleText("")
            PRC.Add_SimpleText("土层参数表如下：" & Stage.Name)
            PRC.Add_SimpleEqual("排锚杆位置EL.", "计算为", Math.Round(FS_Grid.Spacing, 3), OPT.Panel)
        End If
        ' The two branches differ only in the sign argument to Place_SidePresRES: 1 when
        ' AncholIndex is -1, otherwise -1.
        If AncholIndex = -1 Then

            Place_SidePres(StageNo, FS_Grid, EPA, EPP, BottomEL, AncholIndex, AncholIndex, Alpha, Beta, SINGLE_Force, HASFORCE)
            Place_SidePresRES(StageNo, FS_Grid, EPRES, PRES, BottomEL, 1, AncholIndex, Alpha, Beta, SINGLE_Force, HASFORCE)

            For i = 0 To ELL
                PA_MAX(i) = Math.Max(FH(i), 0)
                PA_MIN(i) = Math.Min(FH(i), 0)
            Next
            ' Each step adds a trapezoid: the sum of PRES(i) and EPRES(i - 1), times HEIGHT and
            ' the RES.EL drop, halved, plus the positive part of FH(i). Example: 10 and 20 over a
            ' drop of 2 with HEIGHT 1 add 30.
            For i = FAILANCHORLAYER + 1 To ELL
                PA(i) = PA(i - 1) +
(PRES(i) + EPRES(i - 1)) * HEIGHT * (FS_Grid.RES.EL(i - 1) - FS_Grid.RES.EL(i)) / 2 + Math.Max(FH(i), 0)
            Next
            ' PP sums EPP and EPA the same way but takes the negative part of FH, so each FH entry
            ' goes into only one of the two sums.
            For i = FAILANCHORLAYER + 1 To ELL
                PP(i) = PP(i - 1) + (EPP(i) + EPA(i - 1)) * HEIGHT * (FS_Grid.RES.EL(i - 1) - FS_Grid.RES.EL(i)) / 2 + Math.Min(FH(i), 0)
            Next
        Else

            Place_SidePres(StageNo, FS_Grid, EPA, EPP, BottomEL, AncholIndex, AncholIndex, Alpha, Beta, SINGLE_Force, HASFORCE)
            Place_SidePresRES(StageNo, FS_Grid, EPRES, PRES, BottomEL, -1, AncholIndex, Alpha, Beta, SINGLE_Force, HASFORCE)
            For i = 0 To ELL
                PA_MAX(i) = Math.Max(FH(i), 0)
                PA_MIN(i) = Math.Min(FH(i), 0)
            Next
            For i = FAILANCHORLAYER + 1 To ELL
                PA(i) = PA(i - 1) +
(PRES(i) + EPRES(i - 1)) * HEIGHT * (FS_Grid.RES.EL(i - 1) - FS_Grid.RES.EL(i)) / 2 + Math.Max(FH(i), 0)
            Next
            For i = FAILANCHORLAYER + 1 To ELL
                PP(i) = PP(i - 1) + (EPP(i) + EPA(i - 1)) * HEIGHT * (FS_Grid.RES.EL(i - 1) - FS_Grid.RES.EL(i)) / 2 + Math.Min(FH(i), 0)
            Next
        End If

        Try
            Mobile = 0
            Total_Force = 0
            ' Mobile and Total_Force are reset first, so only the nonzero-PP branch sets Mobile,
            ' and the zero-PP branch sets only Total_Force.
            If PP(ELL) <> 0 Then

                FS = (PA(ELL) + VIEW_Force) / PP(ELL)
                Mobile = PP(ELL)
                Total_Force = PA(ELL) + VIEW_Force
                FS_TEXT = FS_TEXT & FS_Parameter & "于标高" & Math.Round(FS_Grid.RES.EL(ELL), 3) & FS_Line_Mark
                If VIEW_Force <> 0 Then
                    FS_TEXT = FS_TEXT & FS_Parameter & "为水+土压力及集中荷载等效力" & Math.Round(Total_Force, 3) & OPT.Material & FS_Line_Mark
                End If


                FS_TEXT = FS_TEXT & FS_Parameter & "总抗倾覆被动压力" & Math.Round(Total_Force, 3) & "砂土界面:" & Math.Round(Mobile, 3) & "坑内水土压力为:" & Math.Round(FS, 3) & FS_Line_Mark

                If PrintProcess = True Then
                    PRC.Add_SimpleEqual("坑内取水土压力计算标高", "为", Math.Round(FS_Grid.RES.EL(ELL), 3), OPT.Panel)
                    PRC.Add_SimpleText("取坑内开挖面距离" & Math.Round(FS_Grid.Spacing, 3) & OPT.Panel)

                    PRC.Add_SimpleEqual("坑内被动区总水土压力", "为", Math.Round(Mobile, OPT.Style), OPT.Material & "（标高" & Math.Round(FS_Grid.RES.EL(FAILANCHORLAYER), 3) & OPT.Panel & "）")

                    If VIEW_Force <> 0 Then
                        PRC.Add_SimpleEqual("坑内被动区总水土压力", "=", Math.Round(PA(ELL), OPT.Style), OPT.Material & "（EL." & Math.Round(FS_Grid.RES.EL(FAILANCHORLAYER), 3) & OPT.Panel & "）")
                        PRC.Add_SimpleEqual("坑内被动区总水土压力", "=", Math.Round(VIEW_Force, OPT.Style), OPT.Material)
                        PRC.Add_TwoParameterAdd("坑内被动区总水土压力", "=", "坑内被动区总水土压力", "+", "坑内被动区总水土压力", "", Math.Round(Total_Force, OPT.Style), OPT.Material)
                    Else
                        PRC.Add_SimpleEqual("坑内被动区总水土压力", "=", Math.Round(Total_Force, OPT.Style), OPT.Material & "（EL." & Math.Round(FS_Grid.RES.EL(FAILANCHORLAYER), 3) & OPT.Panel & "）")
                    End If

                    PRC.Add_TwoParameterFraction("抗倾覆稳定系数", "FS", "坑内被动区总水土压力", "上部基坑总阻力", "坑内被动区总水土压力", "为", Math.Round(FS, 3), "")
                End If
            ElseIf (PP(ELL) = 0 And PA(ELL) <> 0) Then
                FS_TEXT = FS_TEXT & FS_Parameter & "坑内取水土压力计算标高" & Math.Round(FS_Grid.RES.EL(ELL), 3) & FS_Line_Mark
                FS_TEXT = FS_TEXT & FS_Parameter & "坑内被动区总水土压力为零，计算终止。"
                FS = BinaryResources.GetDouble(86)
                Total_Force = PA(ELL)
                If PrintProcess = True Then
                    PRC.Add_SimpleText("坑内被动区总水土压力为零，计算终止。")
                    PRC.Add_SimpleEqual("抗倾覆稳定系数", "FS", "无穷大", "")
                End If
            Else
                FS = BinaryResources.GetDouble(86)
            End If
        Catch ex As Exception

        End Try
        ' R is found by walking from RES.bb(StageNo) to ELL and taking the first index whose
        ' cumulative PA reaches the total PP(ELL). The GoTo skips the reset to 0. When FS is not
        ' positive, R keeps the caller's value.
        If FS > 0 Then
            For i = FS_Grid.RES.bb(StageNo) To ELL
                If PA(i) >= PP(ELL) Then
                    R = HEIGHT * (FS_Grid.RES.EL(FS_Grid.RES.bb(StageNo)) - FS_Grid.RES.EL(i))
                    If PrintProcess = True Then PRC.Add_SimpleEqual("坑内被动区入土比", "为", Math.Round(R, 3), OPT.Panel & "")
                    GoTo 159
                End If
            Next
            R = 0
        End If
159:
        Return FS
    End Function

End Module
