Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings
        Public Const ModeEight As Integer = 8
        Public Const SurfaceCalculator As Integer = 1
        Public Const HdesignOptionCode3 As Integer = 3
        Public Const CodeZero As Integer = 0
        Public Const BaseOption As Integer = 1

        ''' <summary>
        ''' Finds the footing's outermost nodes along the wave direction and exits unless the
        ''' footing top rises above the lower ground surface. It then stores an overtopping estimate
        ''' in MiscCalcs.OffsetD and fills MiscCalcs pressure fields for the wave side chosen by the
        ''' stage settings. Last, it scales those fields by a load-case wave factor when
        ''' FromDefinedLoad is set. The two sides share Spacing, Height, Depth, Radius and
        ''' Thickness; only uplift is kept apart, in Scale for the left side and Bias for the right.
        ''' </summary>
        Public Sub CalculateWavePressures(ByRef s As Integer,
                                          ByRef SMcalc As SummaryTableBuilder.DesignSection,
                                          ByRef Fn As FootingModule.Footing,
                                          ByRef KModel As FormulaFormatting.FractionBuilder,
                                          ByRef MiscCalcs As DeformationPlotHelpers.PileRecord,
                                          FromDefinedLoad As Boolean,
                                          ByRef SpringSetting As SoilCodeDefaults.SoilCodeSet, ConsiderWaveFactorDueToBetweenPiles As Boolean, PilesSpacing As Double)
            ' With DefaultFlag False nothing is touched, so MiscCalcs keeps whatever values it
            ' already held.
            If DefaultFlag = False Then Exit Sub

            Dim Direc As Integer

            Dim StageToCalc = SMcalc.Stages(s)    'get current stage
            ' The search direction defaults to ReferenceDepth and is replaced by a stored angle
            ' when Side equals the resource value. ReturnMinMaxPTSatVector uses it to pick the
            ' outermost footing nodes along that direction.
            Dim TheAngle As Double = ReferenceDepth
            If Side = BinaryResources.GetInt(3) Then
                TheAngle = BinaryResources.GetDouble(90)
            End If
            Dim NodesLeft_Right As List(Of SlabReinforcement.SlabPoint) = Fn.ReturnMinMaxPTSatVector(TheAngle)

            ' Surface levels are sampled at the two outermost nodes, ignoring walls. The footing
            ' is skipped when its top (BaseElevation + Thickness) is at or below the lower of
            ' them. For example, surfaces at 4 and 6 with a top at 4 exit, while a top at 4.5
            ' continues.
            Dim WPuR = SurfaceCalculations.Y_SurfaceNoWalls(s, NodesLeft_Right(BinaryResources.GetInt(1)).X, SMcalc.Stages(s))
            Dim WpuL = SurfaceCalculations.Y_SurfaceNoWalls(s, NodesLeft_Right(BinaryResources.GetInt(0)).X, SMcalc.Stages(s))
            If Fn.BaseElevation + Fn.Thickness <= Math.Min(WpuL, WPuR) Then Exit Sub

            ' The nodes are appended to Layers before any pressure work, so they stay recorded
            ' even if the overtopping step below fails.
            MiscCalcs.Layers.AddRange(NodesLeft_Right)

            ' HW_Left is sampled at the same node as WPuR, and HW_Right at the same node as WpuL.
            ' The pairings passed on below follow this, for example HW_Left with WPuR for the left
            ' side.
            Dim HW_Left As Double = FlowBoundaryHelpers.Y_water(s, SMcalc.Stages(s).WaterData, NodesLeft_Right(BinaryResources.GetInt(1)).X, Fn.CenterX)
            Dim HW_Right As Double = FlowBoundaryHelpers.Y_water(s, SMcalc.Stages(s).WaterData, NodesLeft_Right(BinaryResources.GetInt(0)).X, Fn.CenterX)

            ' KModel is called here without a Nothing check, so this method needs a builder even
            ' though the later writes test for Nothing.
            KModel.Add_SimpleText(TextDecoder.Decode("", 57770) & StageToCalc.Name)
            KModel.Add_SimpleEqual(TextDecoder.Decode("", 62655), TextDecoder.Decode("", 61242), CStr(Math.Round(HW_Left, BinaryResources.GetInt(2))), SMcalc.ProjectInfo.pan & TextDecoder.Decode("", 60061))
            KModel.Add_SimpleEqual(TextDecoder.Decode("", 62655), TextDecoder.Decode("", 59212), CStr(Math.Round(HW_Right, BinaryResources.GetInt(2))), SMcalc.ProjectInfo.pan & TextDecoder.Decode("", 61777))

            Dim HW_LeftCalculated As Double
            Dim HW_RightCalculated As Double
            Dim WWs As Boolean = False
            Dim WWs2 As Boolean = False
            Dim TruePressureDistribution As Integer
            ' Sides 0, 1 and 3 set WWs and side 2 sets WWs2. Only one flag is assigned, from the
            ' same resource expression, so the other stays False.
            Select Case StageToCalc.WaveSettings.Side
                Case 0, 1, 3
                    WWs = BinaryResources.GetInt(0) <> 0
                Case 2
                    WWs2 = BinaryResources.GetInt(0) <> 0
            End Select
            Try
                TruePressureDistribution = BinaryResources.GetInt(0)

                ' VB gives = higher precedence than And, so this reads WWs And (If(WWs2, 1, 0) =
                ' resource value). A distribution of -1 selects the left levels, and the resource
                ' integer selects the right ones.
                If WWs And If(WWs2, 1, 0) = BinaryResources.GetInt(1) Then
                    HW_LeftCalculated = HW_Left
                    HW_RightCalculated = WPuR
                    TruePressureDistribution = -1
                End If
                If If(WWs, 1, 0) = BinaryResources.GetInt(1) And WWs2 Then
                    HW_LeftCalculated = HW_Right
                    HW_RightCalculated = WpuL
                    TruePressureDistribution = BinaryResources.GetInt(0)
                End If
                ' When both flags hold, WaterTypeDirectionLeft decides which side's water and
                ' surface levels go to the overtopping step.
                If WWs And WWs2 Then
                    If WaterTypeDirectionLeft(StageToCalc) > BinaryResources.GetInt(1) Then
                        HW_LeftCalculated = HW_Left
                        HW_RightCalculated = WPuR
                        TruePressureDistribution = -1
                    Else
                        HW_LeftCalculated = HW_Right
                        HW_RightCalculated = WpuL
                        TruePressureDistribution = BinaryResources.GetInt(0)
                    End If
                End If
                ' If none of the conditions above matched, both calculated levels stay at zero and
                ' the distribution keeps its initial value. Any exception from OvertopFlowRate is
                ' swallowed and OffsetD gets the stored fallback instead, so the pressure steps
                ' below still run.
                MiscCalcs.OffsetD = OvertopFlowRate(s, SMcalc, Fn, HW_LeftCalculated, HW_RightCalculated, KModel, TruePressureDistribution, MiscCalcs.Count, NodesLeft_Right)
            Catch ex As Exception
                MiscCalcs.OffsetD = BinaryResources.GetDouble(3)
            End Try

            ' A direction of 0, which is also what WaterTypeDirectionLeft returns when none of its
            ' branches assigns it, means no pressures are written for this side.
            If WWs Then
                Direc = WaterTypeDirectionLeft(StageToCalc)
                If Direc <> 0 Then
                    Dim WaterPressureDrag, WaterPressureFrictional, WaterPressureDepthto_lowwaterlevel, WaterPressureTopbottom As Double
                    Dim H2, HCalc, WaterPressurePliGrouth, WaterPressure, y1, WaveUplift As Double
                    ' The locals declared just above are passed in for
                    ' GenerateWavePressureBaseValues to fill. As in the overtopping call, -1 marks
                    ' the left side.
                    GenerateWavePressureBaseValues(s, SMcalc, Fn, HW_Left, WPuR, KModel,
                                                   -1, WaterPressureDrag, WaterPressureFrictional,
                                                   WaterPressureDepthto_lowwaterlevel, WaterPressureTopbottom, H2, HCalc, WaterPressurePliGrouth, DesignMethod, WaterPressure,
                                                   y1, WaveUplift)
                    ' The -1 branch stores the height and pressure negated and keeps the water
                    ' level itself in Depth. The other branch copies the base values unchanged.
                    If Direc = -1 Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText("Shore in direction of +z, then final forces as result of wave pressure is obtained as below:")

                        MiscCalcs.Spacing = WaterPressurePliGrouth
                        MiscCalcs.Height = WaterPressureDepthto_lowwaterlevel
                        MiscCalcs.Depth = HW_Left
                        MiscCalcs.Radius = -HCalc
                        MiscCalcs.Thickness = -WaterPressure

                        ' Unless LowWaveBaseAssumeUplift is set, uplift is scaled by the stored
                        ' factor before it reaches Scale.
                        If LowWaveBaseAssumeUplift = False Then WaveUplift = WaveUplift * BinaryResources.GetDouble(3)
                        MiscCalcs.Scale = WaveUplift
                    ElseIf Direc = BinaryResources.GetInt(0) Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText(TextDecoder.Decode("", 57709))
                        With MiscCalcs
                            .Spacing = WaterPressureFrictional
                            .Height = WaterPressureDepthto_lowwaterlevel
                            .Depth = WaterPressureDrag
                            .Radius = WaterPressureTopbottom
                            .Thickness = H2
                            .Scale = y1
                        End With
                    End If
                End If
            End If
            ' The right side reuses the same fields, so when it runs it overwrites Spacing,
            ' Height, Depth, Radius and Thickness. Only its uplift goes to Bias rather than Scale.
            If WWs2 Then
                Direc = WaterTypeDirectionRight(StageToCalc)
                If Direc <> 0 Then
                    Dim WaterPressureDrag_Right, WaterPressureFrictional_Right, DepthtoLowWaterlevel_Right, WaterPressureTopbottom_Right As Double
                    Dim H2Right, HDesignCalc, WaterPressurePliGrouth_Right, WaterPressure_Right, y1Right, WaveUplift_Right As Double
                    GenerateWavePressureBaseValues(s, SMcalc, Fn, HW_Right, WpuL, KModel,
                                                   BinaryResources.GetInt(0), WaterPressureDrag_Right, WaterPressureFrictional_Right,
                                                   DepthtoLowWaterlevel_Right, WaterPressureTopbottom_Right, H2Right, HDesignCalc, WaterPressurePliGrouth_Right, DesignMethod, WaterPressure_Right,
                                                   y1Right, WaveUplift_Right)
                    If Direc = -1 Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText("Shore in direction of +z, then final forces as result of wave pressure is obtained as below:")

                        MiscCalcs.Spacing = WaterPressurePliGrouth_Right
                        MiscCalcs.Height = DepthtoLowWaterlevel_Right
                        MiscCalcs.Depth = HW_Left
                        MiscCalcs.Radius = -HDesignCalc
                        MiscCalcs.Thickness = -WaterPressure_Right
                        If LowWaveBaseAssumeUplift = False Then WaveUplift_Right = WaveUplift_Right * BinaryResources.GetDouble(3)
                        MiscCalcs.Bias = WaveUplift_Right
                    ElseIf Direc = BinaryResources.GetInt(0) Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText(TextDecoder.Decode("", 63619))
                        With MiscCalcs
                            .Spacing = WaterPressureFrictional_Right
                            .Height = DepthtoLowWaterlevel_Right
                            .Depth = WaterPressureDrag_Right
                            .Radius = WaterPressureTopbottom_Right
                            .Thickness = H2Right
                            .Bias = y1Right
                        End With
                    End If
                End If
            End If

            ' The factor comes from the load case at the resource index. Radius and Thickness are
            ' scaled by WaveFactorlocal, while the uplift fields Scale and Bias use the
            ' leading-space copy. Both copies start equal and get the same divisor, so they match
            ' here.
            If FromDefinedLoad Then
                Dim WaveFactorlocal As Double = SpringSetting.Cases(BinaryResources.GetInt(1)).ReturnWaveFactorUnfavorable(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
                Dim WaveFactorlocal_leadingSpace As Double = WaveFactorlocal
                If ConsiderWaveFactorDueToBetweenPiles Then
                    ' Dividing by PilesSpacing makes both factors inversely proportional to
                    ' spacing; going from a spacing of 2 to 4 halves them. A spacing of zero gives
                    ' an infinite Double factor rather than an exception.
                    WaveFactorlocal *= BinaryResources.GetDouble(9) / PilesSpacing
                    WaveFactorlocal_leadingSpace *= BinaryResources.GetDouble(9) / PilesSpacing
                End If

                If KModel IsNot Nothing Then KModel.Add_SimpleEqual("F<sub>wave</sub> =", "(0.5L<sub>spacing</sub>)", CStr(Math.Round(WaveFactorlocal, BinaryResources.GetInt(2))), "L<sub>spacing</sub> :Lateral center to center spacing of piles (m)")
                ' The scaling multiplies whatever the fields hold, so a side that wrote nothing
                ' above has its earlier values scaled too.
                MiscCalcs.Radius *= WaveFactorlocal
                MiscCalcs.Thickness *= WaveFactorlocal
                MiscCalcs.Scale *= WaveFactorlocal_leadingSpace
                MiscCalcs.Bias *= WaveFactorlocal_leadingSpace
            End If

        End Sub

        ''' <summary>
        ''' In the pile variant, one node at the pile position stands for both sides, so both
        ''' surface levels and both water levels are the same value. The pile is skipped when Pile.Z
        ''' is at or below that surface. No overtopping estimate is made and no nodes are added to
        ''' Layers.
        ''' </summary>
        Public Sub CalculateWavePressures(ByRef s As Integer,
                                          ByRef SMcalc As SummaryTableBuilder.DesignSection,
                                          ByRef Pile As MOD_Helical.Helical_Pile,
                                          ByRef KModel As FormulaFormatting.FractionBuilder,
                                          ByRef MiscCalcs As DeformationPlotHelpers.PileRecord,
                                          FromDefinedLoad As Boolean,
                                          ByRef SpringSetting As SoilCodeDefaults.SoilCodeSet, ConsiderWaveFactorDueToBetweenPiles As Boolean, PilesSpacing As Double)
            If DefaultFlag = False Then Exit Sub

            Dim Direc As Integer

            Dim StageToCalc = SMcalc.Stages(s)    'get current stage
            Dim NodesLeft_Right As New List(Of SlabReinforcement.SlabPoint)
            NodesLeft_Right.Add(New SlabReinforcement.SlabPoint With {.X = Pile.X, .Y = Pile.Y, .Z = Pile.Z})

            Dim WPuR = SurfaceCalculations.Y_SurfaceNoWalls(s, NodesLeft_Right(BinaryResources.GetInt(1)).X, SMcalc.Stages(s))
            Dim WpuL = WPuR
            If Pile.Z <= Math.Min(WpuL, WPuR) Then Exit Sub

            Dim HW_Left As Double = FlowBoundaryHelpers.Y_water(s, SMcalc.Stages(s).WaterData, NodesLeft_Right(BinaryResources.GetInt(1)).X, Pile.X)
            Dim HW_Right As Double = HW_Left

            KModel.Add_SimpleText(TextDecoder.Decode("", 61660) & StageToCalc.Name)
            KModel.Add_SimpleEqual(TextDecoder.Decode("", 61590), TextDecoder.Decode("", 60311), CStr(Math.Round(HW_Left, BinaryResources.GetInt(2))), SMcalc.ProjectInfo.pan & TextDecoder.Decode("", 59476))
            KModel.Add_SimpleEqual(TextDecoder.Decode("", 61590), TextDecoder.Decode("", 61228), CStr(Math.Round(HW_Right, BinaryResources.GetInt(2))), SMcalc.ProjectInfo.pan & TextDecoder.Decode("", 58234))

            Dim WWs As Boolean = False
            Dim WWs2 As Boolean = False
            Select Case StageToCalc.WaveSettings.Side
                Case 0, 1, 3
                    WWs = BinaryResources.GetInt(0) <> 0
                Case 2
                    WWs2 = BinaryResources.GetInt(0) <> 0
            End Select

            ' The side selection and field mapping match the footing variant, except that each
            ' side receives the single shared water level and surface.
            If WWs Then
                Direc = WaterTypeDirectionLeft(StageToCalc)
                If Direc <> 0 Then
                    Dim WaterPressureDrag, WaterPressureFrictional, WaterPressureDepthto_lowwaterlevel, WaterPressureTopbottom As Double
                    Dim H2, HCalc, WaterPressurePliGrouth, WaterPressure, y1, WaveUplift As Double
                    GenerateWavePressureBaseValues(s, SMcalc, Pile, HW_Left, WPuR, KModel,
                                                   -1, WaterPressureDrag, WaterPressureFrictional,
                                                   WaterPressureDepthto_lowwaterlevel, WaterPressureTopbottom, H2, HCalc, WaterPressurePliGrouth, DesignMethod, WaterPressure,
                                                   y1, WaveUplift)
                    If Direc = -1 Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText(TextDecoder.Decode("", 59478))

                        MiscCalcs.Spacing = WaterPressurePliGrouth
                        MiscCalcs.Height = WaterPressureDepthto_lowwaterlevel
                        MiscCalcs.Depth = HW_Left
                        MiscCalcs.Radius = -HCalc
                        MiscCalcs.Thickness = -WaterPressure

                        If LowWaveBaseAssumeUplift = False Then WaveUplift = WaveUplift * BinaryResources.GetDouble(3)
                        MiscCalcs.Scale = WaveUplift
                    ElseIf Direc = BinaryResources.GetInt(0) Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText(TextDecoder.Decode("", 63255))
                        With MiscCalcs
                            .Spacing = WaterPressureFrictional
                            .Height = WaterPressureDepthto_lowwaterlevel
                            .Depth = WaterPressureDrag
                            .Radius = WaterPressureTopbottom
                            .Thickness = H2
                            .Scale = y1
                        End With
                    End If
                End If
            End If
            If WWs2 Then
                Direc = WaterTypeDirectionRight(StageToCalc)
                If Direc <> 0 Then
                    Dim WaterPressureDrag_Right, WaterPressureFrictional_Right, DepthtoLowWaterlevel_Right, WaterPressureTopbottom_Right As Double
                    Dim H2Right, HDesignCalc, WaterPressurePliGrouth_Right, WaterPressure_Right, y1Right, WaveUplift_Right As Double
                    GenerateWavePressureBaseValues(s, SMcalc, Pile, HW_Right, WpuL, KModel,
                                                   BinaryResources.GetInt(0), WaterPressureDrag_Right, WaterPressureFrictional_Right,
                                                   DepthtoLowWaterlevel_Right, WaterPressureTopbottom_Right, H2Right, HDesignCalc, WaterPressurePliGrouth_Right, DesignMethod, WaterPressure_Right,
                                                   y1Right, WaveUplift_Right)
                    If Direc = -1 Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText(TextDecoder.Decode("", 59478))

                        MiscCalcs.Spacing = WaterPressurePliGrouth_Right
                        MiscCalcs.Height = DepthtoLowWaterlevel_Right
                        MiscCalcs.Depth = HW_Left
                        MiscCalcs.Radius = -HDesignCalc
                        MiscCalcs.Thickness = -WaterPressure_Right
                        If LowWaveBaseAssumeUplift = False Then WaveUplift_Right = WaveUplift_Right * BinaryResources.GetDouble(3)
                        MiscCalcs.Bias = WaveUplift_Right
                    ElseIf Direc = BinaryResources.GetInt(0) Then
                        If KModel IsNot Nothing Then KModel.Add_SimpleText(TextDecoder.Decode("", 61996))
                        With MiscCalcs
                            .Spacing = WaterPressureFrictional_Right
                            .Height = DepthtoLowWaterlevel_Right
                            .Depth = WaterPressureDrag_Right
                            .Radius = WaterPressureTopbottom_Right
                            .Thickness = H2Right
                            .Bias = y1Right
                        End With
                    End If
                End If
            End If

            ' Same load-case wave-factor scaling as the footing variant, applied to the fields
            ' written above.
            If FromDefinedLoad Then
                Dim WaveFactorlocal As Double = SpringSetting.Cases(BinaryResources.GetInt(1)).ReturnWaveFactorUnfavorable(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
                Dim WaveFactorlocal_leadingSpace As Double = WaveFactorlocal
                If ConsiderWaveFactorDueToBetweenPiles Then
                    WaveFactorlocal *= BinaryResources.GetDouble(9) / PilesSpacing
                    WaveFactorlocal_leadingSpace *= BinaryResources.GetDouble(9) / PilesSpacing
                End If

                If KModel IsNot Nothing Then KModel.Add_SimpleEqual(TextDecoder.Decode("", 60310), TextDecoder.Decode("", 61523), CStr(Math.Round(WaveFactorlocal, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62760))
                MiscCalcs.Radius *= WaveFactorlocal
                MiscCalcs.Thickness *= WaveFactorlocal
                MiscCalcs.Scale *= WaveFactorlocal_leadingSpace
                MiscCalcs.Bias *= WaveFactorlocal_leadingSpace
            End If

        End Sub
    End Class
End Module
