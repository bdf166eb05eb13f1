Partial Module FlowBoundaryHelpers


    ''' <summary>
    ''' Finds, separately for the left and right faces, the smallest ratio over submerged elements
    ''' with water pressure above GetDouble(8). The ratio is v_ol * (at-rest pressure - head
    ''' pressure) / (Kei * (water pressure - head pressure)), and the two face results are then
    ''' combined. Head pressure is the excess of inside over outside water elevation times
    ''' Veloc_Pipe, or 0 when the inside is not higher. When ContinueIteration is set the working is
    ''' also written to ResultsArrayList; the returned value does not depend on that flag.
    ''' </summary>
    Function FSUPL_SimpleFlow(ByRef j As Integer, ByRef Pgw As WallAnalysis.WallSolver, ByRef St As StageListHelpers.StageSettings, ByRef Elements As AnalysisOptions, ByRef EI As ProjectInfoHelper.ProjectInfo2, ByRef v_ol As Double, ByRef Kei As Double, ByRef ContinueIteration As Boolean, ByRef ResultsArrayList As FormulaFormatting.FractionBuilder, ByRef Temp As FlowSettings) As Double
        '################Check upstream flow
        'Define velocity in pipe
        Dim Veloc_Pipe As Double = Temp.Height * EI.Gap
        'On the upstream check also the elevation difference between the inside and the outside
        Dim WaterElevation_Out_L As Double = St.LeftSurface(St.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
        ' Outside water levels are the point at LeftSurface's upper bound and the point at index
        ' GetInt(1) of RightSurface.
        Dim WaterElevation_Out_R As Double = St.RightSurface(BinaryResources.GetInt(1)).Y
        Dim Pressure_Load_Left As Double
        Dim Pressure_Load_Right As Double
        'Project the water on the elements to the vertical plane 
        Dim WaterElevation_In_L As Double
        Dim WaterElevation_In_R As Double
        ' Fills the inside water levels at the result X position.
        St.GetLeftRightWaterElev(WaterElevation_In_L, WaterElevation_In_R, Pgw.RES.x)
        If WaterElevation_In_L > WaterElevation_Out_L Then
            'Calculate the head
            Pressure_Load_Left = (WaterElevation_In_L - WaterElevation_Out_L) * Veloc_Pipe
        End If
        If WaterElevation_In_R > WaterElevation_Out_R Then
            'Calculate the head
            Pressure_Load_Right = (WaterElevation_In_R - WaterElevation_Out_R) * Veloc_Pipe
        End If
        'Get C for the left and right side
        Dim Cf_L As Double = BinaryResources.GetDouble(320)
        Dim Cf_R As Double = BinaryResources.GetDouble(320)
        Dim UseRight, UseLeft As Boolean
        Dim Intakeelem_L, Intakeelem_R As Integer
        ' Scans from GetInt(1) to the upper bound of WaterPressureO, so WaterPressureP, AtRestT,
        ' AtRestU and RES.EL must cover the same range.
        For k = BinaryResources.GetInt(1) To Pgw.WaterPressureO.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If Pgw.WaterPressureO(k, j) > BinaryResources.GetDouble(8) And Pgw.RES.EL(k) < WaterElevation_Out_L Then
                Dim CUpQuan As Double
                ' The Try only swallows exceptions; a zero denominator in Double arithmetic gives
                ' an infinite or NaN ratio instead of throwing.
                Try
                    ' Example: v_ol 1.5, AtRestT 30, head pressure 10, Kei 2 and WaterPressureO 20
                    ' give 1.5 * 20 / (2 * 10) = 1.5.
                    CUpQuan = v_ol * ((Pgw.AtRestT(k, j) - Pressure_Load_Left) / (Kei * (Pgw.WaterPressureO(k, j) - Pressure_Load_Left)))
                    ' The index is recorded before the minimum is updated, so it names the element
                    ' that set the current minimum.
                    If CUpQuan < Cf_L Then Intakeelem_L = k
                    Cf_L = Math.Min(Cf_L, CUpQuan)
                    UseLeft = CBool(BinaryResources.GetInt(0))
                Catch ex As Exception
                End Try
            End If
            If Pgw.WaterPressureP(k, j) > BinaryResources.GetDouble(8) And Pgw.RES.EL(k) < WaterElevation_Out_R Then
                Dim CUpQuan As Double
                Try
                    CUpQuan = v_ol * ((Pgw.AtRestU(k, j) - Pressure_Load_Right) / (Kei * (Pgw.WaterPressureP(k, j) - Pressure_Load_Right)))
                    If CUpQuan < Cf_R Then Intakeelem_R = k
                    Cf_R = Math.Min(Cf_R, CUpQuan)
                    UseRight = CBool(BinaryResources.GetInt(0))
                Catch ex As Exception
                End Try
            End If
        Next
        'Get the governing C
        Dim Ctotr As Double = BinaryResources.GetDouble(3)
        ' In Visual Basic = binds tighter than And, so this test reads UseLeft And (UseRight =
        ' GetInt(1)). The first true branch picks the left value, the right value or the lower of
        ' both; if none is true, Ctotr keeps GetDouble(3).
        If UseLeft And UseRight = BinaryResources.GetInt(1) Then
            Ctotr = Cf_L
        ElseIf UseLeft = BinaryResources.GetInt(1) And UseRight Then
            Ctotr = Cf_R
        ElseIf UseLeft And UseRight Then
            Ctotr = Math.Min(Cf_L, Cf_R)
        End If
        '##########SHOW ANALYTICS
        If ContinueIteration Then
            ResultsArrayList.Add_SimpleText(TextDecoder.Decode("", 62094))
            ResultsArrayList.Add_SimpleText(TextDecoder.Decode("", 61253) & St.Name)
            ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 62077), TextDecoder.Decode("", 59250), Math.Round(v_ol, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62238))
            ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 62077), TextDecoder.Decode("", 61540), Math.Round(Kei, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57971))
            ' Eight label arrays for Add_FractionGeneric. TempK, TempFl, TempC and TempD are
            ' passed as allocated. The right block rewrites the same slots of the other four that
            ' the left block filled, so no left text carries over.
            Dim TempH(BinaryResources.GetInt(15) - 1) As String
            Dim TempP(BinaryResources.GetInt(15) - 1) As String
            Dim TempFl(BinaryResources.GetInt(15) - 1) As String
            Dim TempK(BinaryResources.GetInt(15) - 1) As String
            Dim TempEl(BinaryResources.GetInt(15) - 1) As String
            Dim TempV(BinaryResources.GetInt(15) - 1) As String
            Dim TempD(BinaryResources.GetInt(15) - 1) As String
            Dim TempC(BinaryResources.GetInt(15) - 1) As String
            'LEFT
            If UseLeft AndAlso Intakeelem_L >= BinaryResources.GetInt(1) Then
                ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 60854), TextDecoder.Decode("", 62727), Math.Round(Pgw.RES.EL(Intakeelem_L), BinaryResources.GetInt(2)), EI.Panel)
                ResultsArrayList.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61120) & Math.Round(Pgw.RES.EL(Intakeelem_L), BinaryResources.GetInt(2)), Math.Round(Pgw.AtRestT(Intakeelem_L, j), BinaryResources.GetInt(2)), EI.Grade & TextDecoder.Decode("", 57640))
                ' The elevation-difference line appears only when a head pressure exists; the next
                ' line reports the head pressure either way.
                If Pressure_Load_Left > BinaryResources.GetDouble(8) Then
                    ResultsArrayList.Add_ThreeParameterMerge(TextDecoder.Decode("", 59233), TextDecoder.Decode("", 61086), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58720), "", TextDecoder.Decode("", 61363), "", Math.Round(WaterElevation_In_L, BinaryResources.GetInt(2)) & EI.Panel, "", "", TextDecoder.Decode("", 59088), Math.Round(WaterElevation_Out_L, BinaryResources.GetInt(2)) & EI.Panel, "", "", TextDecoder.Decode("", 61914), Math.Round(Pressure_Load_Left, BinaryResources.GetInt(2)), EI.Grade)
                End If
                ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 59233), TextDecoder.Decode("", 61086), Math.Round(Pressure_Load_Left, BinaryResources.GetInt(2)), EI.Grade & TextDecoder.Decode("", 62528))
                ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 59233), TextDecoder.Decode("", 59017) & Math.Round(Pgw.RES.EL(Intakeelem_L), BinaryResources.GetInt(2)), Math.Round(Pgw.WaterPressureO(Intakeelem_L, j), BinaryResources.GetInt(2)), EI.Grade & TextDecoder.Decode("", 62810))
                TempH(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62077) : TempP(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59250)
                TempH(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61363) & GeometryHelpers.ConfigTextFour : TempP(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61120) & Math.Round(Pgw.RES.EL(Intakeelem_L), BinaryResources.GetInt(2))
                TempH(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59683) : TempP(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61086)
                TempH(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61914)
                TempEl(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62077) : TempV(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61540)
                TempEl(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62973) : TempV(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59017) & Math.Round(Pgw.RES.EL(Intakeelem_L), BinaryResources.GetInt(2))
                TempEl(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59683) : TempV(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61086)
                TempEl(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61914)
                ResultsArrayList.Add_FractionGeneric(TextDecoder.Decode("", 59037), TextDecoder.Decode("", 60754), TempK, TempH, TempP, TempFl, TempC, TempEl, TempV, TempD, Math.Round(Cf_L, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58668))
                If Pgw.WaterPressureO(Intakeelem_L, j) < BinaryResources.GetDouble(8) Then ResultsArrayList.Add_SimpleText(TextDecoder.Decode("", 58932))
            End If
            'RIGHT
            If UseRight AndAlso Intakeelem_R >= BinaryResources.GetInt(1) Then
                ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 59235), TextDecoder.Decode("", 58703), Math.Round(Pgw.RES.EL(Intakeelem_R), BinaryResources.GetInt(2)), EI.Panel)
                ResultsArrayList.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58750) & Math.Round(Pgw.RES.EL(Intakeelem_R), BinaryResources.GetInt(2)), Math.Round(Pgw.AtRestU(Intakeelem_R, j), BinaryResources.GetInt(2)), EI.Grade & TextDecoder.Decode("", 57640))
                If Pressure_Load_Right > BinaryResources.GetDouble(8) Then ResultsArrayList.Add_ThreeParameterMerge(TextDecoder.Decode("", 59233), TextDecoder.Decode("", 60432), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58720), "", TextDecoder.Decode("", 61363), "", Math.Round(WaterElevation_In_R, BinaryResources.GetInt(2)) & EI.Panel, "", "", TextDecoder.Decode("", 59088), Math.Round(WaterElevation_Out_R, BinaryResources.GetInt(2)) & EI.Panel, "", "", TextDecoder.Decode("", 61914), Math.Round(Pressure_Load_Right, BinaryResources.GetInt(2)), EI.Grade)
                ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 59233), TextDecoder.Decode("", 60432), Math.Round(Pressure_Load_Right, BinaryResources.GetInt(2)), EI.Grade & TextDecoder.Decode("", 62528))
                ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 59233), TextDecoder.Decode("", 62290) & Math.Round(Pgw.RES.EL(Intakeelem_R), BinaryResources.GetInt(2)), Math.Round(Pgw.WaterPressureP(Intakeelem_R, j), BinaryResources.GetInt(2)), EI.Grade & TextDecoder.Decode("", 62810))
                TempH(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62077) : TempP(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61558)
                TempH(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61363) & GeometryHelpers.ConfigTextFour : TempP(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58750) & Math.Round(Pgw.RES.EL(Intakeelem_R), BinaryResources.GetInt(2))
                TempH(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59683) : TempP(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60432)
                TempH(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61914)
                TempEl(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62077) : TempV(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61540)
                TempEl(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62973) : TempV(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62290) & Math.Round(Pgw.RES.EL(Intakeelem_R), BinaryResources.GetInt(2))
                TempEl(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59683) : TempV(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60432)
                TempEl(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61914)
                ResultsArrayList.Add_FractionGeneric(TextDecoder.Decode("", 59037), TextDecoder.Decode("", 58263), TempK, TempH, TempP, TempFl, TempC, TempEl, TempV, TempD, Math.Round(Cf_R, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58668))
                If Pgw.WaterPressureP(Intakeelem_R, j) < BinaryResources.GetDouble(8) Then ResultsArrayList.Add_SimpleText(TextDecoder.Decode("", 58932))
            End If
            'Results
            If UseRight Or UseLeft Then ResultsArrayList.Add_SimpleEqual(TextDecoder.Decode("", 59037), TextDecoder.Decode("", 58587), Math.Round(Ctotr, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62094))
        End If
        ' Returned whether or not the report was written.
        Return Ctotr
    End Function
    'Method that calculates the hydraulic gradient of each element
    Sub HydraulicGradient_Calculate(ByRef GwResultEls As WallAnalysis.WallSolver, ByRef t1 As Integer, ByRef W As AnalysisOptions, ByRef EI As ProjectInfoHelper.ProjectInfo2, ByRef Light As WallAnalysis.RetainingWall, ByRef St As StageListHelpers.StageSettings, ByRef DGS As SummaryTableBuilder.DesignSection)
        Dim ElNo As Integer
        Dim dl As Double
        Dim LastElms As Integer
        Dim HeadLoss As Double
        Try
            'Define the velocity head in the pipe
            Dim Vheadpipe As Double = DGS.Walls(BinaryResources.GetInt(1)).GroundWater.Height * EI.Gap
            'Get the WSE of the left and right
            Dim WelL As Double
            Dim WelR As Double
            St.GetLeftRightWaterElev(WelL, WelR, Light.X)
            Dim [Static] As Double
            'Set every difference to single element difference
            'Loop that experiments on every element except the first - that we don't calculate due to the fact that is the one that touches the water
            LastElms = GwResultEls.StressBa.GetUpperBound(BinaryResources.GetInt(1))
            For ElNo = BinaryResources.GetInt(0) To LastElms Step BinaryResources.GetInt(0)
                dl = GwResultEls.RES.EL(ElNo - BinaryResources.GetInt(0)) - GwResultEls.RES.EL(ElNo)
                'Calculate hydraulic gradient of left elements
                Try
                    HeadLoss = BinaryResources.GetDouble(8)
                    If GwResultEls.RES.EL(ElNo) < WelL Then
                        ' Caps the spacing at the depth below water so that a partly submerged
                        ' band counts only its wet part: EL 5, previous EL 7 and WelL 6 give
                        ' min(2, 1) = 1.
                        dl = Math.Min(dl, WelL - GwResultEls.RES.EL(ElNo))
                        [Static] = GwResultEls.WaterPressureO(ElNo - BinaryResources.GetInt(0), t1)
                        ' A previous element above the water level contributes GetDouble(8)
                        ' instead of its stored pressure.
                        If GwResultEls.RES.EL(ElNo - BinaryResources.GetInt(0)) > WelL Then [Static] = BinaryResources.GetDouble(8)
                        HeadLoss = (GwResultEls.WaterPressureO(ElNo, t1) - [Static]) / Vheadpipe
                        ' Example: pressures 30 and 10 with Vheadpipe 10 give 2. With EL 5 and
                        ' min(7, 6) = 6, the loss is |2 + 5 - 6| = 1, and dl 1 makes the gradient
                        ' 1.
                        HeadLoss = Math.Abs(HeadLoss + GwResultEls.RES.EL(ElNo) - Math.Min(GwResultEls.RES.EL(ElNo - BinaryResources.GetInt(0)), WelL))
                        ' A zero dl makes this Double division give Infinity or NaN, which the
                        ' Catch does not see.
                        GwResultEls.StressAz(ElNo, t1) = HeadLoss / dl
                    Else
                        HeadLoss = BinaryResources.GetDouble(8)
                        GwResultEls.StressAz(ElNo, t1) = BinaryResources.GetDouble(8)
                    End If
                Catch ex As Exception
                    GwResultEls.StressAz(ElNo, t1) = BinaryResources.GetDouble(8)
                End Try
                'Calculate dl for right elements
                dl = GwResultEls.RES.EL(ElNo - BinaryResources.GetInt(0)) - GwResultEls.RES.EL(ElNo)
                'Calculate gradient for right elements
                Try
                    HeadLoss = BinaryResources.GetDouble(8)
                    If GwResultEls.RES.EL(ElNo) < WelR Then
                        dl = Math.Min(dl, WelR - GwResultEls.RES.EL(ElNo))
                        [Static] = GwResultEls.WaterPressureP(ElNo - BinaryResources.GetInt(0), t1)
                        If GwResultEls.RES.EL(ElNo - BinaryResources.GetInt(0)) > WelR Then [Static] = BinaryResources.GetDouble(8)
                        HeadLoss = (GwResultEls.WaterPressureP(ElNo, t1) - [Static]) / Vheadpipe
                        HeadLoss = Math.Abs(HeadLoss + GwResultEls.RES.EL(ElNo) - Math.Min(GwResultEls.RES.EL(ElNo - BinaryResources.GetInt(0)), WelR))
                        GwResultEls.StressBa(ElNo, t1) = HeadLoss / dl
                    Else
                        GwResultEls.StressBa(ElNo, t1) = BinaryResources.GetDouble(8)
                    End If
                Catch ex As Exception
                    GwResultEls.StressBa(ElNo, t1) = BinaryResources.GetDouble(8)
                End Try
            Next
            'Make alterations so that fracture is not affected
            'Loop for every left section elem that touches water
            For ElNo = BinaryResources.GetInt(0) To LastElms - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If GwResultEls.RES.EL(ElNo) < WelL Then
                    'If the element of the ones that are covered radially is higher than the one before it REMOVE IT 
                    'OR: if the material of the 2 elements is not the same
                    If GwResultEls.StressAz(ElNo, t1) > GwResultEls.StressAz(ElNo + BinaryResources.GetInt(0), t1) AndAlso GwResultEls.ActiveSpringsB(ElNo).SoilIndex(t1) = GwResultEls.ActiveSpringsA(ElNo).SoilIndex(t1) Then
                        GwResultEls.StressAz(ElNo, t1) = GwResultEls.StressAz(ElNo + BinaryResources.GetInt(0), t1)
                    End If
                    Exit For
                End If
            Next
            'Loop for every right section elem that touches water
            For ElNo = BinaryResources.GetInt(0) To LastElms - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If GwResultEls.RES.EL(ElNo) < WelR Then
                    'If the element of the ones that are covered radially is higher than the one before it REMOVE IT 
                    If GwResultEls.StressBa(ElNo, t1) > GwResultEls.StressBa(ElNo + BinaryResources.GetInt(0), t1) AndAlso GwResultEls.PassiveSpringsB(ElNo).SoilIndex(t1) = GwResultEls.PassiveSpringsA(ElNo).SoilIndex(t1) Then
                        GwResultEls.StressBa(ElNo, t1) = GwResultEls.StressBa(ElNo + BinaryResources.GetInt(0), t1)
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sums Darcy-type flow through the node grid pgb and stores it on the walls' stage t1.
    ''' FlowQuantity runs over columns GetInt(1) to rwa and iwa to rup. With a right wall, rup
    ''' becomes ilwa and that wall gets its own flow from TmpLn to the last column; otherwise
    ''' FlowQuantityX adds the sideways flow between column rwa and its neighbour over rows lwa to
    ''' mup. DGS must be given, because the Nothing default is read at once and throws.
    ''' </summary>
    Sub CalculateWaterFlows(ByRef t1 As Integer, ByRef pgb(,) As FlowNode, ByRef W As AnalysisOptions, ByRef ConA() As Integer, ByRef rwa As Integer, ByRef iwa As Integer, ByRef lwa As Integer, Optional ByRef ilwa As Integer = 0, Optional ByRef TmpLn As Integer = 0, Optional ByRef TmpCn As Integer = 0, Optional ByRef DGS As SummaryTableBuilder.DesignSection = Nothing)
        'Each one has a function that calculates flows for addition in every direction and flows for deduction in every direction
        Dim flq1, flq2, flq3, flql1, flql2 As Double
        Dim roma As Double
        Dim mup As Integer
        Dim nup As Integer
        Dim rup As Integer
        nup = pgb.GetUpperBound(BinaryResources.GetInt(1))
        mup = pgb.GetUpperBound(BinaryResources.GetInt(0))
        flq1 = FlowQuantity(pgb, BinaryResources.GetInt(1), rwa, ConA)
        'If before we did not use right flow then the right will be inheriting the same effects as the Left side
        rup = nup
        If DGS.UseRightWall Then rup = ilwa
        flq2 = FlowQuantity(pgb, iwa, rup, ConA)
        ' Only one of flql2 and flq3 is computed; the other stays 0, so scaling it below has no
        ' effect.
        If DGS.UseRightWall Then flql2 = FlowQuantity(pgb, TmpLn, nup, ConA) Else flq3 = FlowQuantityX(pgb, rwa, rwa + BinaryResources.GetInt(0), ConA, lwa, mup)
        ' All flows are scaled by the same GetDouble(804) before they are combined.
        flq1 *= BinaryResources.GetDouble(804)
        flq2 *= BinaryResources.GetDouble(804)
        flql2 *= BinaryResources.GetDouble(804)
        flq3 *= BinaryResources.GetDouble(804)
        ' Each of the two left flows is floored at GetDouble(8) before summing: scaled flows of 3
        ' and 2, both above the floor, give 5.
        flql1 = Math.Max(flq1, BinaryResources.GetDouble(8)) + Math.Max(flq2, BinaryResources.GetDouble(8))
        DGS.Walls(BinaryResources.GetInt(1)).Stages(t1).fl = flql1
        'IF Right is Used then flows must be autonomous
        If DGS.UseRightWall Then
            roma = Math.Max(flql2, BinaryResources.GetDouble(8))
            ' With a right wall, Walls(GetInt(0)) gets its own floored flow and Walls(GetInt(1))
            ' keeps flql1.
            DGS.Walls(BinaryResources.GetInt(0)).Stages(t1).fl = roma
        Else
            ' Without a right wall, the larger of the summed flow and the magnitude of the
            ' sideways flow wins: 5 and -7 give 7.
            DGS.Walls(BinaryResources.GetInt(1)).Stages(t1).fl = Math.Max(flql1, Math.Abs(flq3))
        End If
    End Sub
End Module
