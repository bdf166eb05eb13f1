Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' Builds one trapezoidal earth-pressure case for stage idI. It writes the heading text to
    ''' plaxisload and tb and refreshes the Ka pressures. It then integrates the active or passive
    ''' spring values between nodes bb and bc into a resultant force. That force is turned into a
    ''' pressure Pall, which is handed to Drive_PlaceTrapezoidalPressures. plaxisload, tb and the
    ''' spring arrays in CLC_DATA are all changed in place for the caller.
    ''' </summary>
    Public Sub Drive_Ka_Trap(ByVal idI As Integer,
                             ByRef CLC_DATA As WallAnalysis.WallSolver,
                             ByVal EP1_Water As Integer,
                             ByVal H4P1 As Double,
                             ByVal DelP1Up As Double,
                             ByVal DelP1Down As Double,
                             ByVal ReCalcWallFriction As Boolean,
                             ByRef WallTemp As StageListHelpers.StageSettings,
                             ByRef SpringTemp As BoringHelpers.Boring,
                             ByRef lstNeo As List(Of EarthPressure.SoilLayer2),
                             ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                             ByVal isTinhNoiLuc As Boolean,
                             ByRef plaxisload As String,
                             ByRef plaxis As String,
                             ByRef tb As FormulaFormatting.FractionBuilder,
                             ByRef PI As SummaryTableBuilder.DesignSection,
                             ByRef dem As Integer,
                             ByRef gs As WallAnalysis.RetainingWall,
                             ByVal KQ As Boolean,
                             ByRef lsttiepgiap As List(Of EarthPressure.SoilLayer2))
        ' plaxisload is ByRef, so each line is appended to the caller's running report text, and
        ' every line starts with the plaxis prefix.
        plaxisload = plaxisload & vbCrLf
        plaxisload = plaxisload & plaxis & TextDecoder.Decode("", 60442)
        plaxisload = plaxisload & plaxis & TextDecoder.Decode("", 59707)

        With CLC_DATA
            ' The two-step cantilever test appears again before Pall is computed, so the heading
            ' chosen here and the pressure formula used later always match.
            If WallTemp.Is_Cantilever And WallTemp.DauVaoCaoTrinh = BinaryResources.GetInt(2) Then
                Call tb.Add_SimpleText("Trường hợp I: Tường " & WallTemp.Name)
            Else
                Call tb.Add_SimpleText("Trường hợp I: Tường " & WallTemp.Name)
                Call tb.Add_SimpleEqual("Chiều dày tường", "t", Math.Round(H4P1, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57729))
            End If
            ' Ka is only recalculated when this is not an internal-force run. Wall friction can
            ' only be recalculated after Ka, because it is nested inside this branch.
            If isTinhNoiLuc = False Then
                Call Drive_Ka(idI, CLC_DATA, EP1_Water)
                If ReCalcWallFriction = True Then
                    Call Drive_ReCALC_WallFriction(idI, EP1_Water, CLC_DATA, WallTemp, plaxisload, plaxis, BinaryResources.GetInt(1) <> 0, tb, gs, lsttiepgiap, PI.ProjectInfo)
                End If
            End If
            ' The clay minimum-pressure step runs on every call, whatever the value of
            ' isTinhNoiLuc.
            Call Drive_ShMIN_Clays(idI, CLC_DATA, EP1_Water, WallTemp, SpringTemp, BinaryResources.GetInt(0) <> 0, lstNeo, codeSet, plaxisload, plaxis, tb, PI.ProjectInfo)

            ' Minimum active pressures are written into the stage settings only when KQ is set.
            ' They are written before the spring values are read below, so the force sum sees
            ' them.
            If KQ = True Then
                Call WallTemp.EquationSettings.SetMinActivePressures(CLC_DATA, idI, EP1_Water, WallTemp, PI, dem, -1)
            End If

            '-----------------------------------------------------------------------Lấy lực đất
            Dim soilForce As Double
            If EP1_Water = -1 Then
                For i As Integer = BinaryResources.GetInt(1) To CLC_DATA.RES.bb(idI) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    soilForce += (CLC_DATA.ActiveSpringsB(i).R(idI) + CLC_DATA.ActiveSpringsA(i + BinaryResources.GetInt(0)).R(idI)) * (CLC_DATA.RES.EL(i) - CLC_DATA.RES.EL(i + BinaryResources.GetInt(0)))
                Next
            End If
            If EP1_Water = BinaryResources.GetInt(0) Then
                For i As Integer = BinaryResources.GetInt(1) To CLC_DATA.RES.bb(idI) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    soilForce += (CLC_DATA.PassiveSpringsB(i).R(idI) + CLC_DATA.PassiveSpringsA(i + BinaryResources.GetInt(0)).R(idI)) * (CLC_DATA.RES.EL(i) - CLC_DATA.RES.EL(i + BinaryResources.GetInt(0)))
                Next
            End If
            Dim Q_2 As Double = BinaryResources.GetDouble(17) * soilForce
            ' soilForce is overwritten with the scaled sum times the thickness H4P1, while Q_2
            ' keeps the value before that multiplication.
            soilForce = BinaryResources.GetDouble(17) * soilForce * H4P1
            ' The segment height is the elevation at node bc minus the elevation at node bb. It is
            ' positive when bc lies above bb.
            Dim ZdemTren As Double = CLC_DATA.RES.EL(CLC_DATA.RES.bc(idI)) - CLC_DATA.RES.EL(CLC_DATA.RES.bb(idI))
            ' Each end portion is the segment height scaled by its friction angle over a fixed
            ' divisor. A larger DelP1Up or DelP1Down therefore gives a longer portion.
            Dim ZdemTrenPhaiDemTam As Double = ZdemTren * DelP1Up / BinaryResources.GetDouble(88)
            Dim ZdemDuoiPhaiDemTam As Double = ZdemTren * DelP1Down / BinaryResources.GetDouble(88)

            plaxisload = plaxisload & vbCrLf
            plaxisload = plaxisload & plaxis & "Trường hợp :I Đoạn đang tính có chiều cao: " & Math.Round(ZdemTren, BinaryResources.GetInt(2)) & PI.ProjectInfo.pan & vbCrLf
            plaxisload = plaxisload & plaxis & "Chiều dày đang tính t: " & Math.Round(H4P1, BinaryResources.GetInt(2)) & vbCrLf
            plaxisload = plaxisload & plaxis & "Góc giữa đất và tường: " & Math.Round(DelP1Up, BinaryResources.GetInt(3)) & ChrW(176)
            plaxisload = plaxisload & plaxis & "Ks tính đẩy σza=" & Math.Round(ZdemTrenPhaiDemTam, BinaryResources.GetInt(2)) & PI.ProjectInfo.pan & vbCrLf
            plaxisload = plaxisload & plaxis & TextDecoder.Decode("", 59302) & Math.Round(DelP1Down, BinaryResources.GetInt(3)) & ChrW(176)
            plaxisload = plaxisload & plaxis & "Ks tính đẩy σzb=" & Math.Round(ZdemDuoiPhaiDemTam, BinaryResources.GetInt(2)) & PI.ProjectInfo.pan & vbCrLf
            plaxisload = plaxisload & plaxis & TextDecoder.Decode("", 59218) & Math.Round(Q_2, BinaryResources.GetInt(2)) & PI.ProjectInfo.b & " " & PI.ProjectInfo.pan & vbCrLf
            plaxisload = plaxisload & plaxis & TextDecoder.Decode("", 62540) & Math.Round(soilForce, BinaryResources.GetInt(2)) & PI.ProjectInfo.b & " " & PI.ProjectInfo.pan & vbCrLf

            ' These tb entries repeat the height and the two end portions already written to
            ' plaxisload, using the same rounding.
            Call tb.Add_SimpleEqual("Chiều cao đoạn đất đang xét", TextDecoder.Decode("", 63044), Math.Round(ZdemTren, BinaryResources.GetInt(2)), PI.ProjectInfo.pan)
            Call tb.Add_TwoParameterMultiply("Góc giữa đất và tường", "α", Math.Round(DelP1Up, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59302), TextDecoder.Decode("", 57729), TextDecoder.Decode("", 61675), TextDecoder.Decode("", 63044), Math.Round(ZdemTrenPhaiDemTam, BinaryResources.GetInt(2)), PI.ProjectInfo.pan)
            Call tb.Add_TwoParameterMultiply("Góc giữa đất và tường", "α", Math.Round(DelP1Down, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59302), TextDecoder.Decode("", 57729), TextDecoder.Decode("", 61675), TextDecoder.Decode("", 63044), Math.Round(ZdemDuoiPhaiDemTam, BinaryResources.GetInt(2)), PI.ProjectInfo.pan)
            Dim Pall As Double
            If WallTemp.Is_Cantilever And WallTemp.DauVaoCaoTrinh = BinaryResources.GetInt(2) Then
                ' In the two-step cantilever case the pressure comes only from RM1 times the
                ' segment height, and the integrated soil force is ignored.
                Pall = WallTemp.Drive_TwoStep_RM1 * ZdemTren
                plaxisload = plaxisload & plaxis &
                 "Khi có hệ số ngàm RM1=" & WallTemp.Drive_TwoStep_RM1 & ":σn=RM1.γ.H=" & Math.Round(ZdemTren, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59251) & Math.Round(Pall, BinaryResources.GetInt(2)) & PI.ProjectInfo.c & vbCrLf
                Call tb.Add_TwoParameterMultiply(TextDecoder.Decode("", 63439) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58140), Math.Round(WallTemp.Drive_TwoStep_RM1, BinaryResources.GetInt(17)), "", TextDecoder.Decode("", 61675), TextDecoder.Decode("", 63044), Math.Round(Pall, BinaryResources.GetInt(2)), PI.ProjectInfo.c)
            Else
                ' These values are rounded to PI.ProjectInfo.ai digits, whereas the plaxisload
                ' lines above use fixed rounding.
                Call tb.Add_SimpleEqual("Lực đẩy ngang hệ số Ka: σa=" & ChrW(947) & ".H.Ka.s", TextDecoder.Decode("", 61180), Math.Round(Q_2, PI.ProjectInfo.ai), PI.ProjectInfo.b & " " & PI.ProjectInfo.pan)
                Call tb.Add_TwoParameterMultiply("Hệ số ngàm", TextDecoder.Decode("", 61272), TextDecoder.Decode("", 62203), "", "tính theo công thức", TextDecoder.Decode("", 61180), Math.Round(soilForce, PI.ProjectInfo.ai), PI.ProjectInfo.b & " " & PI.ProjectInfo.pan)
                Try
                    ' The resultant is spread over the segment height minus both end portions. So
                    ' the longer the end portions, the smaller the denominator and the higher the
                    ' resulting Pall.
                    Pall = BinaryResources.GetDouble(11) * soilForce / (BinaryResources.GetDouble(11) * ZdemTren - ZdemTrenPhaiDemTam - ZdemDuoiPhaiDemTam)
                    plaxisload = plaxisload & plaxis & "Vậy khi tính dầm liên tục ta có lực đẩy thêm là: σ'=2Q./C=" & Math.Round(Pall, BinaryResources.GetInt(2)) & PI.ProjectInfo.c & vbCrLf
                    Call tb.Add_TwoParameterFraction(TextDecoder.Decode("", 63439) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58140), "2*Q", TextDecoder.Decode("", 61272), "", "", Math.Round(Pall, BinaryResources.GetInt(2)), PI.ProjectInfo.c)
                    If ZdemTrenPhaiDemTam > BinaryResources.GetDouble(8) Then
                        Dim Qc As Double = Pall / ZdemTrenPhaiDemTam
                    End If
                    If ZdemDuoiPhaiDemTam > BinaryResources.GetDouble(8) Then
                        Dim Qc As Double = Pall / ZdemDuoiPhaiDemTam
                    End If
                Catch ex As Exception
                    Pall = BinaryResources.GetDouble(8)
                    plaxisload = plaxisload & plaxis & "σ'=" & Math.Round(Pall, BinaryResources.GetInt(2)) & vbCrLf
                    Return
                End Try
            End If
            ' The placement needs Pall and both end portions, so it must come after both branches
            ' above. It works on the node range from bc to bb of the same stage.
            Call Drive_PlaceTrapezoidalPressures(idI, EP1_Water, CLC_DATA, CLC_DATA.RES.bc(idI), CLC_DATA.RES.bb(idI), ZdemTren, ZdemTrenPhaiDemTam, ZdemDuoiPhaiDemTam, Pall)
        End With
    End Sub

End Module
