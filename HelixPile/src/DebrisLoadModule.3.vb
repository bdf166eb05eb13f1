Imports System.Math

Partial Friend Module DebrisLoadModule
    Partial Public Class Context
        ''' <summary>
        ''' This is the pile counterpart of the wall flood routine. Over the exposed height between
        ''' the pile's ground point and the water level, it builds a velocity profile, a drag
        ''' pressure per stress point and an optional debris pressure. It then projects width times
        ''' pressure plus debris by FloodAngle into uWaveX/uWaveY when IsDistributedLoad is set, or
        ''' into uFlowX/uFlowY otherwise, for stage stage_index. The worked steps go to render.
        ''' </summary>
        Public Shared Sub CalculateFloodPressuresOnPileElement(ByRef proj As SummaryTableBuilder.DesignSection, ByRef stage_index As Integer, ByRef PileTypingObj As MOD_Helical.Helical_Pile, ByRef Acx As Double, ByRef A_PileWidth As Double, ByRef BrPle As Double, ByRef OutputPileStructure As MOD_HelicalPileResults.HelicalPileResults, ByRef ScourCase As SoilCodeDefaults.SoilCodeCase, ByVal bHydrostatic As Boolean, ByVal SagingVelocity As Double, ByVal IsDistributedLoad As Boolean, ByVal bIsnotUsingAerialBoring As Boolean, ByRef render As FormulaFormatting.FractionBuilder, ByRef PileElement_y_F As Double, ByRef A_PileWidth_FloodArea As Double, ByRef A_PileWidth_FloodUnit As Double, ByRef A_ContributionByCenterlineAng As Double)
            '-----------------FLOOD STAGE---------------------
            Dim CurrentStage As StageListHelpers.StageSettings = proj.Stages(stage_index)

            Dim X_Acx As Double = Acx
            Dim FloodAngle As Double = A_PileWidth_FloodArea
            ' FloodAngle is BrPle plus the centerline contribution minus A_PileWidth_FloodArea,
            ' read in radians by Cos and Sin. Example: 0.5 + 0.2 - 0.1 gives 0.6, which sends cos
            ' 0.6 ≈ 0.825 of each load to X and sin 0.6 ≈ 0.565 to Y.
            FloodAngle = BrPle + A_ContributionByCenterlineAng - A_PileWidth_FloodArea

            Dim bCoastRiver As Boolean = CurrentStage.FloodSettings.IsCoastal()

            ' The ground index selects the stress point whose Z is taken as the pile top, which is
            ' the bottom of the loaded band.
            Dim iBrPle_GroundIndex As Integer = OutputPileStructure.FindPointIndexAtGround(stage_index)
            Dim Factor_FloodWall As Double = ScourCase.ReturnFloodWallFactor(bCoastRiver, True)
            'Apply the global factor
            If bHydrostatic = True Then
                Factor_FloodWall *= BinaryResources.GetDouble(9) / SagingVelocity
            End If
            If bIsnotUsingAerialBoring = True Then
                Factor_FloodWall = BinaryResources.GetDouble(9)
            End If
            '-----------------FLOOD Pressure---------------------
            Dim H_ExposedTop_F As Double, FloodVelocityMax As Double, SplitIndex As Double
            Dim FloodVelocityAtDepth(), FloodPressureAtDepth() As Double, FloodVelocityAtDepthBase As Double, desc As String
            Dim CDrag_Piling, CDrag_Bearing, g As Double, pressureDragExtra() As Double, Factor_Debris As Double
            Dim VDebrisDamming As Double

            Dim Y_Water As Double = FlowBoundaryHelpers.Y_water(stage_index, proj.Stages(stage_index).WaterData, X_Acx, X_Acx)
            Dim Elevation_TopPile As Double = OutputPileStructure.StressPoints(stage_index).Z(iBrPle_GroundIndex)
            Dim Elevation_waterSurface As Double = Y_Water
            ' This return happens before the reset of uFlowX and uFlowY below. Those arrays
            ' therefore keep whatever they held when the water does not rise above the pile top.
            If Elevation_waterSurface <= Elevation_TopPile Then Exit Sub

            ' Example: water at 15.2 and a pile top at 11.0 give an exposed height of 4.2. That
            ' height drives the maximum velocity and, in drag mode 1, the coefficient.
            H_ExposedTop_F = Elevation_waterSurface - Elevation_TopPile

            Call render.Add_SimpleText("FIGURE: " & PileTypingObj.Name & "_BEGIN on " & proj.Stages(stage_index).Name)

            Call render.Add_SimpleEqual(TextDecoder.Decode("", 58888), TextDecoder.Decode("", 62213), Round(Elevation_waterSurface, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel)
            Call render.Add_SimpleEqual(TextDecoder.Decode("", 58888), TextDecoder.Decode("", 61139), Round(Elevation_TopPile, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel)
            Call render.Add_TwoParameterSubtract(TextDecoder.Decode("", 60672), "_{ ExposedTop}", TextDecoder.Decode("", 58888), TextDecoder.Decode("", 62213), TextDecoder.Decode("", 58888), TextDecoder.Decode("", 61139), Round(H_ExposedTop_F, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel)

            FloodVelocityMax = GetFloodVelocityMax(CurrentStage.FloodSettings, H_ExposedTop_F, proj.ProjectInfo, render)
            ' SplitIndex is the upper index of this stage's Z array. The velocity, pressure,
            ' coefficient and debris arrays therefore line up index for index with the stress
            ' points.
            SplitIndex = OutputPileStructure.StressPoints(stage_index).Z.GetUpperBound(0)
            ReDim FloodVelocityAtDepth(SplitIndex), FloodPressureAtDepth(SplitIndex)

            '=============FLOOD PRESSURE======

            FloodVelocityAtDepthBase = FloodVelocityMax
            desc = proj.ProjectInfo.Panel & " on the pile "
            ' This sets the base velocity at the pile top. Mode 0 keeps the maximum, mode 1 uses
            ' the GetDouble(8) resource, and mode 2 takes VbasePercent of the maximum divided by
            ' the GetDouble(88) resource. The profile then runs from this base at
            ' Elevation_TopPile to the maximum at the water surface.
            Select Case CurrentStage.FloodSettings.WaterVelocityDistribution
                Case 0
                    Call render.Add_SimpleEqual("V_f", TextDecoder.Decode("", 63575), Round(FloodVelocityAtDepthBase, BinaryResources.GetInt(2)), desc & TextDecoder.Decode("", 61301))
                Case 1
                    FloodVelocityAtDepthBase = BinaryResources.GetDouble(8)
                    Call render.Add_SimpleEqual("V_f", TextDecoder.Decode("", 63575), "V_e_2", TextDecoder.Decode("", 60471))
                Case 2
                    FloodVelocityAtDepthBase = CurrentStage.FloodSettings.VbasePercent * FloodVelocityMax / BinaryResources.GetDouble(88)
                    Call render.Add_TwoParameterMultiply("V_f", TextDecoder.Decode("", 63575), Round(CurrentStage.FloodSettings.VbasePercent, BinaryResources.GetInt(2)) & "%", "", "V_f", TextDecoder.Decode("", 62916), Round(FloodVelocityAtDepthBase, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58927))
            End Select

            '=================================================
            CDrag_Piling = BinaryResources.GetDouble(11)
            CDrag_Bearing = BinaryResources.GetDouble(11)

            g = proj.Water().Height
            ' Mode 1 computes the coefficient from PileElement_y_F and the exposed height, and
            ' mode 0 uses the user value. Other modes keep the GetDouble(11) resource.
            Select Case CurrentStage.FloodSettings.DragCoefficientMode
                Case 1
                    CDrag_Piling = DragCoefficientRectlinearStructures(PileElement_y_F, H_ExposedTop_F)
                    Call render.Add_SimpleEqual(TextDecoder.Decode("", 62032), TextDecoder.Decode("", 60672), Round(CDrag_Piling, BinaryResources.GetInt(2)), "_[Eq. C - 5(10.88)]")
                Case 0
                    CDrag_Piling = CurrentStage.FloodSettings.DragCoefficient
                    Call render.Add_SimpleEqual(TextDecoder.Decode("", 62032), TextDecoder.Decode("", 60672), Round(CDrag_Piling, BinaryResources.GetInt(2)), "_[User Speicified]")
                Case 2
            End Select

            ' Band points get their own coefficient from GetDragCoefficientPileType, and the
            ' others keep CDrag_Bearing. Only band points receive a velocity and a pressure; the
            ' rest stay at the zero ReDim gave them.
            If CurrentStage.FloodSettings.DragCoefficientMode = BinaryResources.GetInt(3) Then
                Dim CDrag_EachPoint(SplitIndex) As Double

                Call render.Add_SimpleEqual(TextDecoder.Decode("", 62032), TextDecoder.Decode("", 58617), Round(CDrag_Bearing, BinaryResources.GetInt(2)), "_[Note:Section Area Considered]")
                Call GeometryHelpers.ArraySetVal(CDrag_EachPoint, CDrag_Bearing)

                For ii As Integer = 0 To SplitIndex
                    If OutputPileStructure.StressPoints(stage_index).Z(ii) <= Elevation_waterSurface And OutputPileStructure.StressPoints(stage_index).Z(ii) >= Elevation_TopPile Then
                        CDrag_EachPoint(ii) = GetDragCoefficientPileType(PileTypingObj, stage_index, OutputPileStructure, ii)
                    End If
                Next

                For ii As Integer = 0 To SplitIndex
                    If OutputPileStructure.StressPoints(stage_index).Z(ii) <= Elevation_waterSurface And OutputPileStructure.StressPoints(stage_index).Z(ii) >= Elevation_TopPile Then
                        FloodVelocityAtDepth(ii) = GeometryHelpers.Find_VALinBetweenX(OutputPileStructure.StressPoints(stage_index).Z(ii), Elevation_TopPile, FloodVelocityAtDepthBase, Elevation_waterSurface, FloodVelocityMax)
                        FloodPressureAtDepth(ii) = WaterDragPressure(proj.ProjectInfo, FloodVelocityAtDepth(ii), CDrag_EachPoint(ii), g, render, OutputPileStructure.StressPoints(stage_index).Z(ii))
                    End If
                Next
            Else
                For ii As Integer = 0 To SplitIndex
                    If OutputPileStructure.StressPoints(stage_index).Z(ii) <= Elevation_waterSurface And OutputPileStructure.StressPoints(stage_index).Z(ii) >= Elevation_TopPile Then
                        FloodVelocityAtDepth(ii) = GeometryHelpers.Find_VALinBetweenX(OutputPileStructure.StressPoints(stage_index).Z(ii), Elevation_TopPile, FloodVelocityAtDepthBase, Elevation_waterSurface, FloodVelocityMax)
                        FloodPressureAtDepth(ii) = WaterDragPressure(proj.ProjectInfo, FloodVelocityAtDepth(ii), CDrag_Piling, g, render, OutputPileStructure.StressPoints(stage_index).Z(ii))
                    End If
                Next
            End If

            '---------------DEBRIS DAMMING---------------------
            VDebrisDamming = A_PileWidth_FloodUnit
            ReDim pressureDragExtra(SplitIndex)
            Factor_Debris = Factor_FloodWall

            ' Debris is considered only when VDebrisDamming exceeds the GetDouble(8) resource.
            ' Otherwise pressureDragExtra stays zero from its ReDim and adds nothing.
            If VDebrisDamming > BinaryResources.GetDouble(8) Then
                Call render.Add_SimpleEqual("F_{brVel}", TextDecoder.Decode("", 59465), Round(VDebrisDamming, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel & TextDecoder.Decode("", 61595))
                Dim ClosureRatio As Double = Ccx_DebrisDamningClosureRatio(VDebrisDamming, proj.ProjectInfo, render)
                Dim ElevationDebris As Double = Elevation_TopPile
                Dim CDrag_Debris As Double
                Select Case CurrentStage.FloodSettings.DebrisDamningHeightMode
                    Case 1
                        ElevationDebris = Elevation_waterSurface - CurrentStage.FloodSettings.DebrisHeightUser
                        Call render.Add_SimpleEqual(TextDecoder.Decode("", 60085), TextDecoder.Decode("", 63139), Round(CurrentStage.FloodSettings.DebrisHeightUser, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel & "_[User Defined]")
                        ' The debris band starts at the water level less the user height, but no
                        ' lower than the pile top; in the default mode it starts at the pile top.
                        ' Because this bound is never below Elevation_TopPile, every debris point
                        ' already has a velocity from the loops above.
                        ElevationDebris = Math.Max(ElevationDebris, Elevation_TopPile)
                        Call render.Add_TwoParameterSubtract(TextDecoder.Decode("", 58888), TextDecoder.Decode("", 63139), TextDecoder.Decode("", 58888), TextDecoder.Decode("", 62213), TextDecoder.Decode("", 60085), TextDecoder.Decode("", 63139), Round(ElevationDebris, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel & TextDecoder.Decode("", 60434))
                    Case Else
                        Call render.Add_SimpleEqual(TextDecoder.Decode("", 58888), TextDecoder.Decode("", 63139), Round(ElevationDebris, BinaryResources.GetInt(2)), proj.ProjectInfo.Panel & "_[Based on the max. Flood Elevation]")
                End Select
                CDrag_Debris = BinaryResources.GetDouble(11)
                For ii As Integer = 0 To SplitIndex
                    If OutputPileStructure.StressPoints(stage_index).Z(ii) <= Elevation_waterSurface And OutputPileStructure.StressPoints(stage_index).Z(ii) >= ElevationDebris Then
                        ' The debris pressure uses the GetDouble(11) coefficient at the point's
                        ' velocity, times the closure ratio and VDebrisDamming.
                        pressureDragExtra(ii) = WaterDragPressure(proj.ProjectInfo, FloodVelocityAtDepth(ii), CDrag_Debris, g, render, OutputPileStructure.StressPoints(stage_index).Z(ii)) * ClosureRatio * VDebrisDamming
                    End If
                Next
            End If
            '---------------FLOOD IN UNIT LOAD---------------------
            For ii As Integer = 0 To SplitIndex
                OutputPileStructure.StressPoints(stage_index).uFlowX(ii) = BinaryResources.GetDouble(8)
                OutputPileStructure.StressPoints(stage_index).uFlowY(ii) = BinaryResources.GetDouble(8)
            Next
            If IsDistributedLoad = True Then
                Call render.Add_SimpleText("FLOOD Dynamic GF incorporated to total load")
                Call render.Add_TwoParameterAdd(TextDecoder.Decode("", 59010), TextDecoder.Decode("", 61871), TextDecoder.Decode("", 61715), TextDecoder.Decode("", 61465), TextDecoder.Decode("", 60738), TextDecoder.Decode("", 63139), TextDecoder.Decode("", 58472), "")
                Call render.Add_SimpleEqual(TextDecoder.Decode("", 61769), "", Round(Factor_FloodWall, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58119))
                Call render.Add_SimpleEqual(TextDecoder.Decode("", 60509), TextDecoder.Decode("", 63139), Round(Factor_Debris, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60176))
                Call render.Add_SimpleText(TextDecoder.Decode("", 62271))
                For ii As Integer = 0 To SplitIndex
                    If (OutputPileStructure.StressPoints(stage_index).Z(ii) <= Elevation_waterSurface) And (OutputPileStructure.StressPoints(stage_index).Z(ii) >= Elevation_TopPile) Then
                        ' X takes xWidth and the cosine, Y takes yWidth and the sine, and the
                        ' debris term is not multiplied by a width. With FloodAngle 0 the whole
                        ' load goes to X and Y gains nothing. Points outside the band are left as
                        ' they were.
                        OutputPileStructure.StressPoints(stage_index).uWaveX(ii) += (OutputPileStructure.StressPoints(stage_index).xWidth(ii) * FloodPressureAtDepth(ii) * Factor_FloodWall + pressureDragExtra(ii) * Factor_Debris) * Cos(FloodAngle)
                        OutputPileStructure.StressPoints(stage_index).uWaveY(ii) += (OutputPileStructure.StressPoints(stage_index).yWidth(ii) * FloodPressureAtDepth(ii) * Factor_FloodWall + pressureDragExtra(ii) * Factor_Debris) * Sin(FloodAngle)
                    End If
                Next
            Else
                Call render.Add_SimpleText("FLOOD Pressure GF for Flood incorporated to total load")
                Call render.Add_TwoParameterAdd(TextDecoder.Decode("", 59010), TextDecoder.Decode("", 61871), TextDecoder.Decode("", 61715), TextDecoder.Decode("", 61465), TextDecoder.Decode("", 60738), TextDecoder.Decode("", 63139), TextDecoder.Decode("", 58472), "")
                Call render.Add_SimpleEqual(TextDecoder.Decode("", 61769), "", Round(Factor_FloodWall, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58119))
                Call render.Add_SimpleEqual(TextDecoder.Decode("", 60509), TextDecoder.Decode("", 63139), Round(Factor_Debris, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60176))
                Call render.Add_SimpleText(TextDecoder.Decode("", 62271))
                For ii As Integer = 0 To SplitIndex
                    If (OutputPileStructure.StressPoints(stage_index).Z(ii) <= Elevation_waterSurface) And (OutputPileStructure.StressPoints(stage_index).Z(ii) >= Elevation_TopPile) Then
                        ' This is the same projection as the distributed branch, but into the flow
                        ' arrays that were reset above.
                        OutputPileStructure.StressPoints(stage_index).uFlowX(ii) += (OutputPileStructure.StressPoints(stage_index).xWidth(ii) * FloodPressureAtDepth(ii) * Factor_FloodWall + pressureDragExtra(ii) * Factor_Debris) * Cos(FloodAngle)
                        OutputPileStructure.StressPoints(stage_index).uFlowY(ii) += (OutputPileStructure.StressPoints(stage_index).yWidth(ii) * FloodPressureAtDepth(ii) * Factor_FloodWall + pressureDragExtra(ii) * Factor_Debris) * Sin(FloodAngle)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the velocity at the top of the band, and both flood routines call it with their
        ''' exposed depth. Mode 1 asks FloodVelocityCoastal, passing the risk category, the depth
        ''' and the GetDouble(17) resource. The mode equal to the GetInt(3) resource reports and
        ''' returns the user velocity. Any other mode returns the GetDouble(8) resource.
        ''' </summary>
        Public Shared Function GetFloodVelocityMax(ByRef FloodSettings As FloodAnalysisSettings, ByRef DepthIn As Double, ByRef projUser As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Select Case FloodSettings.CalculationMode
                Case 1
                    Return FloodVelocityCoastal(projUser, FloodSettings.RiskCategory, DepthIn, report, BinaryResources.GetDouble(17))
                Case BinaryResources.GetInt(3)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 60922), TextDecoder.Decode("", 63364), FloodSettings.Vuser, projUser.Panel & TextDecoder.Decode("", 62462))
                    Return FloodSettings.Vuser
                Case Else
                    Return BinaryResources.GetDouble(8)
            End Select
        End Function
    End Class
End Module
