Option Explicit On
Option Strict On

Imports System.Math

Partial Module WaveAnalysisModule

    Partial Class WaveAnalysisSettings


        ''' <summary>
        ''' For stage rti, decides which side of the wall waves reach and stores an overtopping rate
        ''' in wall.ValuesCe(rti). It then applies wave pressures through ApplyWavePressuresLeft and
        ''' stores a resultant in wall.ValuesCc(rti). When LOWAES is set it finally scales the
        ''' pressures by a code factor. Nothing happens unless DefaultFlag is set, the wall top lies
        ''' above the ground level at wall.RES.x, and the wave direction is far enough from
        ''' perpendicular to the wall normal.
        ''' </summary>
        Public Sub CalculateWavePressuresSideWalls(ByRef rti As Integer, ByRef oo As SummaryTableBuilder.DesignSection,
                                                   ByRef pr As FormulaFormatting.FractionBuilder, ByRef wall As WallAnalysis.WallSolver,
                                                   ByRef project As CountryLookup.ProjectModel, ByVal LOWAES As Boolean,
                                                   ByRef codes As SoilCodeDefaults.SoilCodeSet, ByVal CanWave As Boolean, ByVal Breaker As Double)

            If DefaultFlag Then

                Dim stg As StageListHelpers.StageSettings = oo.Stages(rti)

                ' Wall_Base equals Wall_Surface, so the Min below is simply that ground level.
                Dim Wall_Surface As Double = SurfaceCalculations.Y_SurfaceNoWalls(wall.RES.x, stg)
                Dim Wall_Base As Double = Wall_Surface

                If wall.RES.Top > Min(Wall_Base, Wall_Surface) Then

                    ' maxDispl is added to the water levels as a margin when testing whether water
                    ' reaches the wall.
                    Dim maxDispl As Double = BinaryResources.GetDouble(8)

                    'INSIDE
                    Dim Berth_Left_Surface As Double = FlowBoundaryHelpers.Y_water(rti, stg.WaterData, wall.RES.x, wall.RES.x)

                    'OUTSIDE
                    Dim Berth_Right_Surface As Double = Berth_Left_Surface
                    pr.Add_SimpleText(TextDecoder.Decode("", 60109) & stg.Name)
                    pr.Add_SimpleEqual(TextDecoder.Decode("", 59095), TextDecoder.Decode("", 63588), CStr(Round(Berth_Left_Surface, BinaryResources.GetInt(2))), oo.ProjectInfo.pan & TextDecoder.Decode("", 59926))
                    pr.Add_SimpleEqual(TextDecoder.Decode("", 59095), TextDecoder.Decode("", 61144), CStr(Round(Berth_Right_Surface, BinaryResources.GetInt(2))), oo.ProjectInfo.pan & TextDecoder.Decode("", 61275))

                    Dim Ywl As Double = Wall_Surface

                    Dim checkLeft As Boolean
                    Dim checkRight As Boolean
                    ' ReferenceDepth is read as an angle in degrees and converted to radians. When
                    ' the stage's wave Side matches a resource value, a CosinePhaseFactor resource
                    ' offset is added to it.
                    Dim waveAngle As Double = GeometryHelpers.ToRadians(stg.WaveSettings.ReferenceDepth)

                    If stg.WaveSettings.Side = BinaryResources.GetInt(3) Then
                        waveAngle += BinaryResources.GetDouble(CosinePhaseFactor)
                    End If

                    ' deg is a cosine, not an angle: 1 when the wave direction equals wall.RES.ntf
                    ' and 0 when it is perpendicular. A rounded magnitude at or below the resource
                    ' threshold skips all later work.
                    Dim deg As Double = Cos(waveAngle - wall.RES.ntf)
                    If Abs(Round(deg, BinaryResources.GetInt(2))) > BinaryResources.GetDouble(16) Then

                        ' The sign test on deg decides which side is checked. That side's flag is
                        ' set when its water level plus maxDispl, or the level alone, exceeds the
                        ' wall level.
                        If deg > BinaryResources.GetDouble(8) Then
                            If Berth_Left_Surface + maxDispl > Wall_Surface Then
                                checkLeft = CBool(BinaryResources.GetInt(0))
                            ElseIf Berth_Left_Surface > Ywl Then
                                checkLeft = CBool(BinaryResources.GetInt(0))
                            End If
                        ElseIf Berth_Right_Surface + maxDispl > Wall_Base Then
                            checkRight = CBool(BinaryResources.GetInt(0))
                        ElseIf Berth_Right_Surface > Ywl Then
                            checkRight = CBool(BinaryResources.GetInt(0))
                        End If


#Region "Overtopping"

                        'Check Overtopping
                        Try

                            ' pw tells OvertopFlowRate which side to use: -1 with the left water
                            ' and Wall_Surface, or a resource value with the right water and
                            ' Wall_Base.
                            Dim pw As Integer = BinaryResources.GetInt(0)
                            Dim overtopWater As Double
                            Dim overtopWall As Double

                            If checkLeft And checkRight = CBool(BinaryResources.GetInt(1)) Then
                                overtopWater = Berth_Left_Surface
                                overtopWall = Wall_Surface
                                pw = -1
                            End If

                            If checkLeft = CBool(BinaryResources.GetInt(1)) And checkRight Then
                                overtopWater = Berth_Right_Surface
                                overtopWall = Wall_Base
                                pw = BinaryResources.GetInt(0)
                            End If

                            ' When both sides are flagged, WaterTypeDirectionLeft(stg) picks the
                            ' side.
                            If checkLeft And checkRight Then
                                If WaterTypeDirectionLeft(stg) > BinaryResources.GetInt(1) Then
                                    overtopWater = Berth_Left_Surface
                                    overtopWall = Wall_Surface
                                    pw = -1
                                Else
                                    overtopWater = Berth_Right_Surface
                                    overtopWall = Wall_Base
                                    pw = BinaryResources.GetInt(0)
                                End If
                            End If

                            ' An exception from the side choice or from OvertopFlowRate is caught.
                            ' ValuesCe(rti) then takes a resource fallback value, so pressure
                            ' application still runs.
                            wall.ValuesCe(rti) = OvertopFlowRate(rti, oo, wall, overtopWater, overtopWall, pr, pw, wall.IndexesCf(rti), project)

                        Catch ex As Exception

                            wall.ValuesCe(rti) = BinaryResources.GetDouble(3)

                        End Try

#End Region

                        ' oj lies between 0 and π/2 whatever the sign of deg, and is shared by
                        ' both sides. Example: deg -0.5 gives oj π/3.
                        Dim oj As Double = Acos(Abs(deg))

                        If checkLeft Then

                            ' The left-side direction k starts at a resource value and becomes -1
                            ' when deg is below the threshold. Only those two paths apply
                            ' pressures.
                            Dim k As Integer = BinaryResources.GetInt(0)
                            If deg < BinaryResources.GetDouble(8) Then k = -1

                            If k <> 0 Then

                                Dim WaveForceLevel, q1, q2, q3, wpres, q4, q5, WaveForce, pWpres, WwH As Double

                                ' GenerateWavePressureBaseValues fills all ten ByRef values. Which
                                ' ones are used depends on k: the level, q1 to q3 and wpres on the
                                ' direct path, or q5, q2, the negated q4 and the negated WaveForce
                                ' on the -1 path.
                                GenerateWavePressureBaseValues(rti, oo, wall, Berth_Left_Surface, Wall_Surface, pr, -1, WaveForceLevel, q1, q2, q3, wpres, q4, q5,
                               DesignMethod, WaveForce, pWpres, WwH, project, oj)

                                If k <> -1 Then

                                    If k = BinaryResources.GetInt(0) Then

                                        If Not pr Is Nothing Then
                                            pr.Add_SimpleText("Front waves acting to the right water")
                                        End If

                                        ApplyWavePressuresLeft(rti, wall, WaveForceLevel, q1, q2, q3, wpres)
                                        wall.ValuesCc(rti) = pWpres

                                    End If
                                Else
                                    If Not pr Is Nothing Then
                                        pr.Add_SimpleText("Front waves acting inside")
                                    End If

                                    ApplyWavePressuresLeft(rti, wall, Berth_Left_Surface, q5, q2, -q4, -WaveForce)
                                    ' On the reversed path the stored WwH is scaled by a resource
                                    ' factor unless LowWaveBaseAssumeUplift is set.
                                    If Not LowWaveBaseAssumeUplift Then WwH *= BinaryResources.GetDouble(3)

                                    wall.ValuesCc(rti) = WwH

                                End If
                            End If
                        End If

                        If checkRight Then

                            ' Unlike the left side, the right-side direction comes from
                            ' WaterTypeDirectionRight. A value of 0 skips pressure generation
                            ' entirely.
                            Dim k As Integer = WaterTypeDirectionRight(stg)
                            If k <> 0 Then

                                Dim WaveForceLevel, q1, q2, q3, wpres, q4, q5, WaveForce, pWpres, WwH As Double

                                ' The right side feeds Berth_Right_Surface and Wall_Base into the
                                ' shared generator, with a resource side marker in place of -1.
                                GenerateWavePressureBaseValues(rti, oo, wall, Berth_Right_Surface, Wall_Base, pr, BinaryResources.GetInt(0), WaveForceLevel, q1, q2, q3, wpres, q4, q5,
                               DesignMethod, WaveForce, pWpres, WwH, project, oj)

                                If k <> -1 Then

                                    If k = BinaryResources.GetInt(0) Then

                                        If Not pr Is Nothing Then
                                            pr.Add_SimpleText("Back waves acting to the Left water")
                                        End If

                                        ApplyWavePressuresLeft(rti, wall, WaveForceLevel, q1, q2, q3, wpres)
                                        wall.ValuesCc(rti) = pWpres

                                    End If
                                Else

                                    If Not pr Is Nothing Then
                                        pr.Add_SimpleText("Front waves acting inside")
                                    End If
                                    ApplyWavePressuresLeft(rti, wall, Berth_Left_Surface, q5, q2, -q4, -WaveForce)
                                    If Not LowWaveBaseAssumeUplift Then WwH *= BinaryResources.GetDouble(3)

                                    wall.ValuesCc(rti) = WwH

                                End If
                            End If
                        End If

                        ' The wave factor is taken from a code case. With CanWave both copies are
                        ' multiplied by a resource value over Breaker. A Breaker of 0 gives an
                        ' infinite or NaN factor rather than an exception, since this is Double
                        ' division.
                        If LOWAES Then

                            'FOS (Factor Of Safety)
                            Dim Wave1 As Double = codes.Cases(BinaryResources.GetInt(1)).ReturnWaveFactorUnfavorable(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)))
                            Dim original As Double = Wave1

                            If CanWave Then
                                Wave1 *= BinaryResources.GetDouble(9) / Breaker
                                original *= BinaryResources.GetDouble(9) / Breaker
                            End If

                            If Not pr Is Nothing Then pr.Add_SimpleEqual("FOS", "IRC 33-2002 - Table 3", CStr(Round(Wave1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57759))

                            ' Wave1 and original leave this method equal. Both are passed so that
                            ' AmplifyStageWavePressures receives the factor twice for this stage.
                            AmplifyStageWavePressures(Wave1, original, wall, rti)

                        End If

                    End If

                End If

            End If

        End Sub

    End Class

End Module
