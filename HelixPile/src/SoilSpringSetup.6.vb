' Sets up the soil-spring loads of a wall solver for a stage. DrivingSide and the two
' DrivingSideBasic overloads choose a side code from the stage ground surfaces, water levels and
' wave settings. The Drive_* routines then fill spring pressures on the active springs when that
' code is -1 and on the passive springs when it equals BinaryResources.GetInt(0).
' SetSurchargesFromSaDifferenceWithSmoothing turns the Ka-pressure difference between two solver
' models into smoothed surcharges on a third model. The two Integrate functions sum pressures over
' a node range, element by element.
Imports System.Math

Partial Module SoilSpringSetup


    ''' <summary>
    ''' Compares the Ka pressures of alternativemodel with those of BlockModel node by node, smooths
    ''' the differences, and writes them as surcharges into targetModel. The A-spring differences
    ''' feed SurchargeK and the B-spring differences feed SurchargeL, both on side BlockSide.
    ''' Whether a node is used depends only on BlockModel's springs, never on alternativemodel's or
    ''' targetModel's. SaMultiplierSide picks active springs when it is at most
    ''' BinaryResources.GetInt(1) and passive springs otherwise. SaCalcMethod is passed on to
    ''' GeometryHelpers.GetDivSize.
    ''' </summary>
    Public Sub SetSurchargesFromSaDifferenceWithSmoothing(ByRef BlockModel As WallAnalysis.WallSolver, ByRef alternativemodel As WallAnalysis.WallSolver, _
                                              ByRef SaMultiplierSide As Integer, ByRef BlockSide As Integer, ByRef targetModel As WallAnalysis.WallSolver, _
                                              ByVal withApplyHcorrections As Boolean, ByRef SaCalcMethod As Integer)
        Dim NodeTotal As Integer = BlockModel.GetNd
        Dim NoPoints As Integer
        ' VB arrays declared with an upper bound of NodeTotal hold NodeTotal + 1 entries, indexed
        ' 0 to NodeTotal. Any entry no loop reaches stays at 0.
        Dim alternativeSa(NodeTotal) As Double
        Dim smoothedSurcharge(NodeTotal) As Double
        Dim alternativeEL(NodeTotal) As Double
        Dim i As Integer
        Dim maxStepEL As Double
        ' Entry i takes RES.EL(NodeTotal - i), so this array runs in the opposite order to the
        ' solver's own RES.EL. Both difference series are smoothed against it.
        For i = BinaryResources.GetInt(1) To NodeTotal
            alternativeEL(i) = BlockModel.RES.EL(NodeTotal - i)
        Next
        ' On the active branch the difference is alternative minus block. On the passive branch it
        ' is negated, so the two sides come out with opposite sign conventions. The clamp further
        ' down depends on this.
        If SaMultiplierSide <= BinaryResources.GetInt(1) Then
            For i = BinaryResources.GetInt(1) To NodeTotal
                ' Nodes whose BlockModel spring is inactive on BlockSide keep a zero difference.
                ' They are still passed through the smoothing below, so they can pick up values
                ' from active neighbours.
                If BlockModel.ActiveSpringsA(i).IsActive(BlockSide) Then
                    alternativeSa(i) += alternativemodel.ActiveSpringsA(i).KaPressure(BlockSide) - BlockModel.ActiveSpringsA(i).KaPressure(BlockSide)
                End If
                If BlockModel.ActiveSpringsB(i).IsActive(BlockSide) Then
                    smoothedSurcharge(i) += alternativemodel.ActiveSpringsB(i).KaPressure(BlockSide) - BlockModel.ActiveSpringsB(i).KaPressure(BlockSide)
                End If

            Next
        Else
            For i = BinaryResources.GetInt(1) To BlockModel.GetNd
                If BlockModel.PassiveSpringsA(i).IsActive(BlockSide) Then
                    alternativeSa(i) += -(alternativemodel.PassiveSpringsA(i).KaPressure(BlockSide) - BlockModel.PassiveSpringsA(i).KaPressure(BlockSide))
                End If
                If BlockModel.PassiveSpringsB(i).IsActive(BlockSide) Then
                    smoothedSurcharge(i) += -(alternativemodel.PassiveSpringsB(i).KaPressure(BlockSide) - BlockModel.PassiveSpringsB(i).KaPressure(BlockSide))
                End If
            Next
        End If
        ' The span between the first and last entries of alternativeEL, as an absolute value.
        ' GetDivSize combines it with the node count and SaCalcMethod to size the smoothing
        ' window.
        maxStepEL = Abs(alternativeEL(BinaryResources.GetInt(1)) - alternativeEL(NodeTotal))
        NoPoints = GeometryHelpers.GetDivSize(NodeTotal, SaCalcMethod, maxStepEL)
        ' Both series get the same treatment: one SmoothFunctionAverage pass with NoPoints, then
        ' three RemoveNoise passes, always with alternativeEL alongside. This keeps the A and B
        ' series comparable before they are merged. The arrays are reference types, so these
        ' helpers can change them in place.
        GeometryHelpers.SmoothFunctionAverage(alternativeEL, alternativeSa, NoPoints)
        GeometryHelpers.RemoveNoise(alternativeEL, alternativeSa, BinaryResources.GetInt(2))
        GeometryHelpers.RemoveNoise(alternativeEL, alternativeSa, BinaryResources.GetInt(2))
        GeometryHelpers.RemoveNoise(alternativeEL, alternativeSa, BinaryResources.GetInt(2))
        GeometryHelpers.SmoothFunctionAverage(alternativeEL, smoothedSurcharge, NoPoints)
        GeometryHelpers.RemoveNoise(alternativeEL, smoothedSurcharge, BinaryResources.GetInt(2))
        GeometryHelpers.RemoveNoise(alternativeEL, smoothedSurcharge, BinaryResources.GetInt(2))
        GeometryHelpers.RemoveNoise(alternativeEL, smoothedSurcharge, BinaryResources.GetInt(2))
        ' Wherever the two smoothed series disagree at a node, both are replaced by the same
        ' value: their sum scaled by BinaryResources.GetDouble(17). After this loop the two arrays
        ' are equal at every index it visits.
        For i = BinaryResources.GetInt(0) To NodeTotal
            If Not smoothedSurcharge(i) = alternativeSa(i) Then
                smoothedSurcharge(i) = BinaryResources.GetDouble(17) * (smoothedSurcharge(i) + alternativeSa(i))
                alternativeSa(i) = smoothedSurcharge(i)
            End If
        Next
        ' Clamps against BinaryResources.GetDouble(8). The active branch uses Max, so no value
        ' falls below that bound. The passive branch uses Min, so no value rises above it. This
        ' matches the opposite signs chosen when the differences were taken.
        If SaMultiplierSide <= BinaryResources.GetInt(1) Then
            For i = BinaryResources.GetInt(1) To NodeTotal
                alternativeSa(i) = Max(alternativeSa(i), BinaryResources.GetDouble(8))
                smoothedSurcharge(i) = Max(smoothedSurcharge(i), BinaryResources.GetDouble(8))
            Next
        Else
            For i = BinaryResources.GetInt(1) To NodeTotal
                alternativeSa(i) = Min(alternativeSa(i), BinaryResources.GetDouble(8))
                smoothedSurcharge(i) = Min(smoothedSurcharge(i), BinaryResources.GetDouble(8))
            Next
        End If
        ' When withApplyHcorrections is True, the smoothed values are added to targetModel's
        ' existing SurchargeK and SurchargeL. Repeated calls therefore accumulate.
        If withApplyHcorrections = True Then

            If SaMultiplierSide <= BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To BlockModel.GetNd
                    If BlockModel.ActiveSpringsA(i).IsActive(BlockSide) Then
                        targetModel.SurchargeK(i, BlockSide) += alternativeSa(i)
                    End If
                    If BlockModel.ActiveSpringsB(i).IsActive(BlockSide) Then
                        targetModel.SurchargeL(i, BlockSide) += smoothedSurcharge(i)
                    End If
                Next

            Else
                For i = BinaryResources.GetInt(1) To BlockModel.GetNd
                    If BlockModel.PassiveSpringsA(i).IsActive(BlockSide) Then
                        targetModel.SurchargeK(i, BlockSide) += alternativeSa(i)
                    End If
                    If BlockModel.PassiveSpringsB(i).IsActive(BlockSide) Then
                        targetModel.SurchargeL(i, BlockSide) += smoothedSurcharge(i)
                    End If
                Next
            End If
        Else
            ' Without corrections, the surcharge at each node with an active BlockModel spring is
            ' overwritten. Nodes with inactive springs keep whatever targetModel already held.
            If SaMultiplierSide <= BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To BlockModel.GetNd
                    If BlockModel.ActiveSpringsA(i).IsActive(BlockSide) Then
                        targetModel.SurchargeK(i, BlockSide) = alternativeSa(i)
                    End If
                    If BlockModel.ActiveSpringsB(i).IsActive(BlockSide) Then
                        targetModel.SurchargeL(i, BlockSide) = smoothedSurcharge(i)
                    End If
                Next
            Else
                For i = BinaryResources.GetInt(1) To BlockModel.GetNd
                    If BlockModel.PassiveSpringsA(i).IsActive(BlockSide) Then

                        targetModel.SurchargeK(i, BlockSide) = alternativeSa(i)

                    End If
                    If BlockModel.PassiveSpringsB(i).IsActive(BlockSide) Then

                        targetModel.SurchargeL(i, BlockSide) = smoothedSurcharge(i)


                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the stage's own surface-based side code and then lets PARATIE_DrivingSide adjust it.
    ''' iStage is used both to pick the wall and as the index passed to PARATIE_DrivingSide, while
    ''' i_stage picks the stage within that wall.
    ''' </summary>
    Public Function DrivingSideBasic(ByRef SoilModel As SummaryTableBuilder.DesignSection, ByRef iStage As Integer, ByRef i_stage As Integer) As Integer
        Dim DrivingSide As Integer
        DrivingSide = DrivingSideBasic(SoilModel.Walls(iStage).Stages(i_stage))

        ' DYNAMIC WALL CALC
        DrivingSide = PARATIE_DrivingSide(iStage, SoilModel, DrivingSide)
        Return DrivingSide

    End Function
    ''' <summary>
    ''' Compares the Y of the last point of LeftSurface with the Y of RightSurface at index
    ''' BinaryResources.GetInt(1). A higher left side gives -1 and a lower one gives
    ''' BinaryResources.GetInt(0). When they are equal, the default BinaryResources.GetInt(1) is
    ''' returned.
    ''' </summary>
    Public Function DrivingSideBasic(ByRef CurrentStage As StageListHelpers.StageSettings) As Integer
        Dim DrivingSide As Integer
        DrivingSide = BinaryResources.GetInt(1)
        If CurrentStage.LeftSurface(CurrentStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y > CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
            DrivingSide = -1
        ElseIf CurrentStage.LeftSurface(CurrentStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y < CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
            DrivingSide = BinaryResources.GetInt(0)
        End If
        Return DrivingSide

    End Function
    ''' <summary>
    ''' Works out the driving side for stage j of wall iSoilPW, tried in order. First
    ''' PARATIE_DrivingSide, then the two edge elevations of CurrentStage. Next come either the
    ''' right-wall comparison or the water levels, then the stage surfaces, wave directions and
    ''' average surface elevations. The first rule that tells the sides apart decides the result.
    ''' </summary>
    Public Function DrivingSide(ByVal j As Integer, ByRef BlockModel As WallAnalysis.WallSolver, ByRef CurrentStage As StageListHelpers.StageSettings, ByRef previousMOSTcriticalstage As StageListHelpers.StageSettings, _
                                   ByRef SoilVerific As FlowBoundaryHelpers.AnalysisOptions, ByRef SoilParameters As BoringHelpers.Boring, ByRef iStage As Integer, _
                                   ByRef ShoringWall As List(Of EarthPressure.SoilLayer2), ByRef MaxPerekos As SoilCodeDefaults.SoilCodeSet, ByRef SoilModel As SummaryTableBuilder.DesignSection, _
                                   ByRef iSoilPW As Integer, ByRef CopyModelForSaDifference As Boolean, ByRef BlockWallID As WallAnalysis.RetainingWall, _
                                   ByRef CurrentStageFromGUI As CountryLookup.ProjectModel) As Integer
        Dim x As Integer
        Dim refEL As Double
        ' The function name serves as the return variable, so every Exit Function below returns
        ' whatever DrivingSide holds at that moment. If no rule changes it, the result is
        ' BinaryResources.GetInt(1).
        DrivingSide = BinaryResources.GetInt(1)
        ' x indexes the last point of CurrentStage.LeftSurface. The catch block reuses it, so it
        ' is set before the Try.
        x = CurrentStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        Try
            ' A nonzero result from PARATIE_DrivingSide is returned at once. Only a zero result
            ' lets the geometric rules below run.
            DrivingSide = PARATIE_DrivingSide(iSoilPW, SoilModel, DrivingSide)

            If Not DrivingSide = 0 Then Exit Function

            ' The last left point and the RightSurface point at index BinaryResources.GetInt(1)
            ' decide the side whenever their Y values differ. Everything after this handles the
            ' case where they are level.
            If CurrentStage.LeftSurface(x).Y <> CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
                If CurrentStage.LeftSurface(x).Y > CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
                    DrivingSide = -1
                Else
                    DrivingSide = BinaryResources.GetInt(0)
                End If
            ElseIf CurrentStage.LeftSurface(x).Y = CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
                Dim EL2B, elB As Double
                Dim i, StartFromStage, endStage As Integer
                ' The right-wall comparison is used only when SoilModel.UseRightWall is set and
                ' WaterData.Z and WaterData.PrimaryValue agree after rounding. Otherwise the
                ' water-level and surface-average rules below apply.
                If SoilModel.UseRightWall AndAlso Round(CurrentStage.WaterData.Z, BinaryResources.GetInt(0)) = Round(CurrentStage.WaterData.PrimaryValue, BinaryResources.GetInt(0)) Then
                    'if the end side is same elevation
                    ' RIGHT WALL EXIST
                    Select Case iSoilPW
                        ' For wall index 0, the left-edge Y of wall BinaryResources.GetInt(1) is
                        ' compared with the right-edge Y of wall BinaryResources.GetInt(0) at the
                        ' same stage j. Only a higher left edge changes the result, to -1.
                        Case 0
                            refEL = SoilModel.Walls(BinaryResources.GetInt(0)).Stages(j).RightSurface(BinaryResources.GetInt(1)).Y
                            If SoilModel.Walls(BinaryResources.GetInt(1)).Stages(j).LeftSurface(SoilModel.Walls(BinaryResources.GetInt(1)).Stages(j).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y > refEL Then
                                'soil at left is higher than  refEL
                                DrivingSide = -1
                            End If
                        Case BinaryResources.GetInt(0)
                            refEL = SoilModel.Walls(BinaryResources.GetInt(1)).Stages(j).LeftSurface(SoilModel.Walls(BinaryResources.GetInt(1)).Stages(j).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                            If refEL < SoilModel.Walls(BinaryResources.GetInt(1)).Stages(j).RightSurface(BinaryResources.GetInt(1)).Y And refEL < CurrentStage.LeftSurface(x).Y Then
                                'soil at right is higher than refEl
                                DrivingSide = BinaryResources.GetInt(0)
                            End If

                    End Select
                Else


                    'RIGHT WALL DON'T EXIST THEN should calculate in terms of average
                    If Not CurrentStage.WaterData.IsDisabled Then
                        ' With water enabled, the higher of Z and PrimaryValue decides the side.
                        ' That higher level must lie strictly above WallBottomActive, otherwise
                        ' the check falls through. Equal levels also fall through.
                        If CurrentStage.WaterData.Z > CurrentStage.WaterData.PrimaryValue Then
                            If Not CurrentStage.WaterData.Z <= CurrentStage.WallBottomActive Then
                                DrivingSide = -1
                                Exit Function
                            End If
                        ElseIf CurrentStage.WaterData.Z < CurrentStage.WaterData.PrimaryValue Then
                            If Not CurrentStage.WaterData.PrimaryValue <= CurrentStage.WallBottomActive Then
                                DrivingSide = BinaryResources.GetInt(0)
                                Exit Function
                            End If
                        End If
                    End If


                    ' On wall BinaryResources.GetInt(1) the search starts at stage j +
                    ' BinaryResources.GetInt(0) and goes on to the last stage. Each stage is tried
                    ' with edge elevations, then wave directions, then average elevations. A stage
                    ' where all of these tie passes the decision on to the next stage.
                    If iSoilPW = BinaryResources.GetInt(1) And j < SoilModel.GetNumberOfStages Then
                        StartFromStage = j + BinaryResources.GetInt(0)
                        endStage = SoilModel.GetNumberOfStages
                        For i = StartFromStage To endStage
                            'compare by finding the average elevation.
                            x = SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                            If SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).LeftSurface(x).Y > SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).RightSurface(BinaryResources.GetInt(1)).Y Then
                                DrivingSide = -1
                                Exit Function
                            ElseIf SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).LeftSurface(x).Y < SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).RightSurface(BinaryResources.GetInt(1)).Y Then
                                DrivingSide = BinaryResources.GetInt(0)
                                Exit Function
                            Else
                                elB = AverageStageSurfaceEL(SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).LeftSurface)
                                EL2B = AverageStageSurfaceEL(SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).RightSurface)
                            End If
                            ' Wave directions are consulted only when DesignMethod is greater than
                            ' BinaryResources.GetInt(1). They are tested before the average
                            ' elevations, so a direction match overrides the surface shape.
                            If SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then
                                Dim LeftDirection, RightDirection As Integer
                                'check the left (start) side and the right (end) side
                                LeftDirection = SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).WaveSettings.WaterTypeDirectionLeft(SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i))
                                RightDirection = SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i).WaveSettings.WaterTypeDirectionRight(SoilModel.Walls(BinaryResources.GetInt(1)).Stages(i))
                                If LeftDirection > BinaryResources.GetInt(1) Or RightDirection < BinaryResources.GetInt(1) Then
                                    DrivingSide = -1
                                    Exit Function
                                ElseIf LeftDirection < BinaryResources.GetInt(1) Or RightDirection > BinaryResources.GetInt(0) Then
                                    DrivingSide = BinaryResources.GetInt(0)
                                    Exit Function
                                End If
                            End If
                            ' elB and EL2B are area-weighted averages from AverageStageSurfaceEL.
                            ' They come into play only after the edge points have tied, so uneven
                            ' surfaces with level ends can still be told apart.
                            If elB > EL2B Then
                                DrivingSide = -1
                                Exit Function
                            ElseIf elB < EL2B Then
                                DrivingSide = BinaryResources.GetInt(0)
                                Exit Function
                            End If
                            'if no yet solved because elevations were the same, then check all other stages.
                        Next

                    ElseIf iSoilPW = BinaryResources.GetInt(0) And j < SoilModel.GetNumberOfStages Then
                        ' For wall BinaryResources.GetInt(0) only stage j itself is examined,
                        ' using the same three rules without moving to later stages. A tie on all
                        ' three leaves DrivingSide at its current value.
                        i = j
                        x = SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                        If SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).LeftSurface(x).Y > SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).RightSurface(BinaryResources.GetInt(1)).Y Then
                            DrivingSide = -1
                            Exit Function
                        ElseIf SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).LeftSurface(x).Y < SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).RightSurface(BinaryResources.GetInt(1)).Y Then
                            DrivingSide = BinaryResources.GetInt(0)
                            Exit Function
                        Else
                            elB = AverageStageSurfaceEL(SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).LeftSurface)
                            EL2B = AverageStageSurfaceEL(SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).RightSurface)
                        End If
                        If SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then
                            Dim LeftDirection, RightDirection As Integer
                            'check the left (start) side and the right (end) side
                            LeftDirection = SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).WaveSettings.WaterTypeDirectionLeft(SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i))
                            RightDirection = SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i).WaveSettings.WaterTypeDirectionRight(SoilModel.Walls(BinaryResources.GetInt(0)).Stages(i))
                            If LeftDirection > BinaryResources.GetInt(1) Or RightDirection < BinaryResources.GetInt(1) Then
                                DrivingSide = -1
                                Exit Function
                            ElseIf LeftDirection < BinaryResources.GetInt(1) Or RightDirection > BinaryResources.GetInt(0) Then
                                DrivingSide = BinaryResources.GetInt(0)
                                Exit Function
                            End If
                        End If
                        If elB > EL2B Then
                            DrivingSide = -1
                        ElseIf elB < EL2B Then
                            DrivingSide = BinaryResources.GetInt(0)
                        End If
                    Else
                        ' Any other wall index, or a j that is not below the stage count, starts
                        ' from -1. That -1 is kept unless wave directions or unequal average
                        ' elevations of stage j say otherwise.
                        DrivingSide = -1

                        'in the case of single sheet pile
                        i = j
                        elB = AverageStageSurfaceEL(SoilModel.Walls(iSoilPW).Stages(i).LeftSurface)
                        EL2B = AverageStageSurfaceEL(SoilModel.Walls(iSoilPW).Stages(i).RightSurface)

                        If SoilModel.Walls(iSoilPW).Stages(i).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then
                            Dim LeftDirection, RightDirection As Integer
                            'check the left (start) side and the right (end) side
                            LeftDirection = SoilModel.Walls(iSoilPW).Stages(i).WaveSettings.WaterTypeDirectionLeft(SoilModel.Walls(iSoilPW).Stages(i))
                            RightDirection = SoilModel.Walls(iSoilPW).Stages(i).WaveSettings.WaterTypeDirectionRight(SoilModel.Walls(iSoilPW).Stages(i))
                            If LeftDirection > BinaryResources.GetInt(1) Or RightDirection < BinaryResources.GetInt(1) Then
                                DrivingSide = -1
                                Exit Function
                            ElseIf LeftDirection < BinaryResources.GetInt(1) Or RightDirection > BinaryResources.GetInt(0) Then
                                DrivingSide = BinaryResources.GetInt(0)
                                Exit Function
                            End If
                        End If

                        If elB > EL2B Then
                            DrivingSide = -1
                            Exit Function
                        ElseIf elB < EL2B Then
                            DrivingSide = BinaryResources.GetInt(0)
                            Exit Function
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ' Any exception raised above ends in a plain edge comparison using x. Level edges give
            ' BinaryResources.GetInt(1).
            If CurrentStage.LeftSurface(x).Y > CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
                DrivingSide = -1
            ElseIf CurrentStage.LeftSurface(x).Y < CurrentStage.RightSurface(BinaryResources.GetInt(1)).Y Then
                DrivingSide = BinaryResources.GetInt(0)
            Else
                DrivingSide = BinaryResources.GetInt(1)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Average elevation of a stage ground surface: the area under the line over its
    ''' horizontal extent, or the mean of the point elevations where the line has no extent.
    ''' </summary>
    Public Function AverageStageSurfaceEL(ByRef Surface() As GraphDrawing2.DataPoint) As Double
        ' A missing or empty surface returns 0 rather than failing on Surface(0).
        If Surface Is Nothing OrElse Surface.Length = 0 Then Return 0
        Dim n As Integer = Surface.GetUpperBound(0)
        Dim width As Double = Surface(n).X - Surface(0).X
        ' Trapezoid sum over the points' X order. Points (0,10), (2,10) and (4,6) give area 20 +
        ' 16 = 36 over width 4, so the average is 9. Width is last X minus first X, so its sign
        ' cancels with the sign of the summed steps.
        If Math.Abs(width) > 0 Then
            Dim area As Double = 0
            For i As Integer = 1 To n
                area += 0.5 * (Surface(i - 1).Y + Surface(i).Y) * (Surface(i).X - Surface(i - 1).X)
            Next
            Return area / width
        End If
        ' Reached when the first and last X coincide, including a single point. Points with Y
        ' values 3, 5 and 7 give 15 / 3 = 5.
        Dim sum As Double = 0
        For i As Integer = 0 To n
            sum += Surface(i).Y
        Next
        Return sum / (n + 1)
    End Function

    ''' <summary>
    ''' Sets each spring pressure to its Ka pressure on side SoilSide. DrivingSide -1 selects the
    ''' active springs and BinaryResources.GetInt(0) selects the passive springs. Any other value
    ''' leaves every pressure untouched.
    ''' </summary>
    Public Sub Drive_Ka(ByVal SoilSide As Integer, ByRef BlockModel As WallAnalysis.WallSolver, ByVal DrivingSide As Integer)
        Dim q As Integer
        If DrivingSide = -1 Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                ' CInt(True) is -1 in VB, so -CInt(IsActive) is 1 for an active spring and 0 for
                ' an inactive one. A Ka pressure of -12 on an active spring becomes 12, and any
                ' inactive spring gets 0.
                BlockModel.ActiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsA(q).KaPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.ActiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsB(q).KaPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsB(q).IsActive(SoilSide)))
            Next
            ' After the loop, the B spring of the last node is overwritten with
            ' BinaryResources.GetDouble(8), whatever its Ka value was.
            BlockModel.ActiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
        If DrivingSide = BinaryResources.GetInt(0) Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                BlockModel.PassiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsA(q).KaPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.PassiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsB(q).KaPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsB(q).IsActive(SoilSide)))
            Next
            BlockModel.PassiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
    End Sub
    ''' <summary>
    ''' Like the full-range Drive_Ka but limited to stratA..stratB. Only the B spring of stratA is
    ''' set, both springs of the nodes in between are set, and only the A spring of stratB is set.
    ''' Springs outside the range keep their pressures.
    ''' </summary>
    Public Sub Drive_Ka(ByVal SoilSide As Integer, ByRef BlockModel As WallAnalysis.WallSolver, ByVal DrivingSide As Integer, _
                     ByRef stratA As Integer, ByRef stratB As Integer)
        Dim q As Integer
        If DrivingSide = -1 Then
            ' SoilSide =0,1 sides of excavation
            'at First Layer
            q = stratA
            BlockModel.ActiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsB(q).KaPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsB(q).IsActive(SoilSide)))
            'at layers between first and last
            For q = stratA + BinaryResources.GetInt(0) To stratB - BinaryResources.GetInt(0)
                BlockModel.ActiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsA(q).KaPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.ActiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsB(q).KaPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsB(q).IsActive(SoilSide)))
            Next
            'at last Layer
            q = stratB
            BlockModel.ActiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsA(q).KaPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsA(q).IsActive(SoilSide)))
            ' The last node's B spring is reset only when stratB equals the upper bound, along
            ' dimension BinaryResources.GetInt(1), of RES.EL. So only a range that reaches that
            ' end touches it.
            If BlockModel.RES.EL.GetUpperBound(BinaryResources.GetInt(1)) = stratB Then
                'effective resistance
                BlockModel.ActiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
            End If

        End If
        If DrivingSide = BinaryResources.GetInt(0) Then
            ' SoilSide =0,1 sides of excavation

            'start after the first block 
            q = stratA
            BlockModel.PassiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsB(q).KaPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsB(q).IsActive(SoilSide)))
            'at layers between first and last
            For q = stratA + BinaryResources.GetInt(0) To stratB - BinaryResources.GetInt(0)
                BlockModel.PassiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsA(q).KaPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.PassiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsB(q).KaPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsB(q).IsActive(SoilSide)))
            Next
            'at last Layer
            q = stratB
            BlockModel.PassiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsA(q).KaPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsA(q).IsActive(SoilSide)))
            If BlockModel.RES.EL.GetUpperBound(BinaryResources.GetInt(1)) = stratB Then
                'effective resistance
                BlockModel.PassiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the full-range Drive_Ka, but it uses KoPressure, so the selected springs
    ''' carry Ko pressures instead of Ka ones.
    ''' </summary>
    Public Sub Drive_Ko(ByVal SoilSide As Integer, ByRef BlockModel As WallAnalysis.WallSolver, ByVal DrivingSide As Integer)
        Dim q As Integer
        If DrivingSide = -1 Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                BlockModel.ActiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsA(q).KoPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.ActiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.ActiveSpringsB(q).KoPressure(SoilSide) * -CInt(BlockModel.ActiveSpringsB(q).IsActive(SoilSide)))
            Next
            BlockModel.ActiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
        If DrivingSide = BinaryResources.GetInt(0) Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                BlockModel.PassiveSpringsA(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsA(q).KoPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.PassiveSpringsB(q).Pressure(SoilSide) = Abs(BlockModel.PassiveSpringsB(q).KoPressure(SoilSide) * -CInt(BlockModel.PassiveSpringsB(q).IsActive(SoilSide)))
            Next
            BlockModel.PassiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
    End Sub
    ''' <summary>
    ''' Blends Ka and Ko with phrat: a phrat of 0 gives the Ka pressure and 1 gives the Ko pressure.
    ''' Values outside 0 to 1 extrapolate beyond either one.
    ''' </summary>
    Public Sub Drive_KaKo(ByVal SoilSide As Integer, ByRef BlockModel As WallAnalysis.WallSolver, ByVal DrivingSide As Integer, ByRef phrat As Double)

        Dim q As Integer
        If DrivingSide = -1 Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                ' Example: Ka 20, Ko 40 and phrat 0.25 give 20 + 0.25 × 20 = 25 on an active
                ' spring. As in Drive_Ka, the Abs and the -CInt factor give 0 on an inactive
                ' spring.
                BlockModel.ActiveSpringsA(q).Pressure(SoilSide) = Abs((BlockModel.ActiveSpringsA(q).KaPressure(SoilSide) + phrat * (BlockModel.ActiveSpringsA(q).KoPressure(SoilSide) - BlockModel.ActiveSpringsA(q).KaPressure(SoilSide))) * -CInt(BlockModel.ActiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.ActiveSpringsB(q).Pressure(SoilSide) = Abs((BlockModel.ActiveSpringsB(q).KaPressure(SoilSide) + phrat * (BlockModel.ActiveSpringsB(q).KoPressure(SoilSide) - BlockModel.ActiveSpringsB(q).KaPressure(SoilSide))) * -CInt(BlockModel.ActiveSpringsB(q).IsActive(SoilSide)))
            Next
            BlockModel.ActiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
        If DrivingSide = BinaryResources.GetInt(0) Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                BlockModel.PassiveSpringsA(q).Pressure(SoilSide) = Abs((BlockModel.PassiveSpringsA(q).KaPressure(SoilSide) + phrat * (BlockModel.PassiveSpringsA(q).KoPressure(SoilSide) - BlockModel.PassiveSpringsA(q).KaPressure(SoilSide))) * -CInt(BlockModel.PassiveSpringsA(q).IsActive(SoilSide)))
                BlockModel.PassiveSpringsB(q).Pressure(SoilSide) = Abs((BlockModel.PassiveSpringsB(q).KaPressure(SoilSide) + phrat * (BlockModel.PassiveSpringsB(q).KoPressure(SoilSide) - BlockModel.PassiveSpringsB(q).KaPressure(SoilSide))) * -CInt(BlockModel.PassiveSpringsB(q).IsActive(SoilSide)))
            Next
            BlockModel.PassiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
    End Sub
    ''' <summary>
    ''' Scales whatever Pressure already holds rather than recomputing it from Ka or Ko. It
    ''' therefore depends on an earlier Drive_Ka, Drive_Ko or Drive_KaKo call having set those
    ''' pressures.
    ''' </summary>
    Public Sub Drive_KaMult(ByVal SoilSide As Integer, ByRef BlockModel As WallAnalysis.WallSolver, ByVal DrivingSide As Integer, ByRef phrat As Double)
        Dim q As Integer
        If DrivingSide = -1 Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                ' Example: a pressure of 20 with phrat 1.5 becomes 30. Because of the Abs, a
                ' negative phrat gives the same result as a positive one. Inactive springs are
                ' scaled too, with no IsActive check.
                BlockModel.ActiveSpringsA(q).Pressure(SoilSide) = Abs(phrat * BlockModel.ActiveSpringsA(q).Pressure(SoilSide))
                BlockModel.ActiveSpringsB(q).Pressure(SoilSide) = Abs(phrat * BlockModel.ActiveSpringsB(q).Pressure(SoilSide))
            Next
            BlockModel.ActiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
        If DrivingSide = BinaryResources.GetInt(0) Then
            ' SoilSide =0,1 sides of excavation
            For q = BinaryResources.GetInt(1) To BlockModel.NodeCount()
                BlockModel.PassiveSpringsA(q).Pressure(SoilSide) = Abs(phrat * BlockModel.PassiveSpringsA(q).Pressure(SoilSide))
                BlockModel.PassiveSpringsB(q).Pressure(SoilSide) = Abs(phrat * BlockModel.PassiveSpringsB(q).Pressure(SoilSide))
            Next
            BlockModel.PassiveSpringsB(BlockModel.NodeCount()).Pressure(SoilSide) = BinaryResources.GetDouble(8)
        End If
    End Sub

    ''' <summary>
    ''' The force of the Rankine active (Ka) pressures of side SoilSide between node iTop and node
    ''' iBot, summed over the elements as the wall solver's thrusts are, so that with
    ''' Integrate_ActivePressures it gives the ratio of the applied to the Rankine active thrust;
    ''' DrivingSide 1 or less takes the active springs, a greater value the passive ones.
    ''' </summary>
    Public Function IntegrateCalculate_ActiveRankinePressures(ByRef BlockModel As WallAnalysis.WallSolver, ByVal SoilSide As Integer, ByVal iTop As Integer, ByVal iBot As Integer, ByVal DrivingSide As Integer) As Double
        Dim total As Double = 0.0
        ' Element i runs from node i to node i + 1, so an iBot no greater than iTop gives no
        ' elements and a total of 0.
        For i As Integer = iTop To iBot - 1
            If DrivingSide <= 1 Then
                ' Each element pairs the B spring of node i with the A spring of node i + 1. With
                ' Ka values 10 and 14 and RES.EL(i) - RES.EL(i + 1) equal to 2, the element adds
                ' 0.5 × 24 × 2 = 24.
                total += 0.5 * (BlockModel.ActiveSpringsB(i).KaPressure(SoilSide) + BlockModel.ActiveSpringsA(i + 1).KaPressure(SoilSide)) * (BlockModel.RES.EL(i) - BlockModel.RES.EL(i + 1))
            Else
                total += 0.5 * (BlockModel.PassiveSpringsB(i).KaPressure(SoilSide) + BlockModel.PassiveSpringsA(i + 1).KaPressure(SoilSide)) * (BlockModel.RES.EL(i) - BlockModel.RES.EL(i + 1))
            End If
        Next
        Return total
    End Function


    ''' <summary>
    ''' The force of the clay pressure that the m factor of the clay (mClay) gives back to the
    ''' pressures of side SoilSide between node iTop and node iBot: of the 2c that cohesion takes off
    ''' a Rankine active pressure, the share (1 - mClay) stays on the wall, so that mClay = 1 adds
    ''' nothing. Summed over the elements as the wall solver's thrusts are; DrivingSide 1 or less takes
    ''' the active springs and a greater value the passive ones, as Integrate_ActivePressures does.
    ''' </summary>
    Public Function Integrate_mClayPressures(ByRef BlockModel As WallAnalysis.WallSolver, ByVal SoilSide As Integer, ByVal iTop As Integer, ByVal iBot As Integer, ByVal DrivingSide As Integer, ByVal mClay As Double) As Double
        Dim total As Double = 0.0
        Dim cTop, cBot As Double
        ' Element pairing and the choice between active and passive springs follow
        ' IntegrateCalculate_ActiveRankinePressures. An empty range returns 0.
        For i As Integer = iTop To iBot - 1
            If DrivingSide <= 1 Then
                cTop = BlockModel.ActiveSpringsB(i).c(SoilSide)
                cBot = BlockModel.ActiveSpringsA(i + 1).c(SoilSide)
            Else
                cTop = BlockModel.PassiveSpringsB(i).c(SoilSide)
                cBot = BlockModel.PassiveSpringsA(i + 1).c(SoilSide)
            End If
            ' Negative c values count as 0. With mClay 0.5, cTop 10, cBot 20 and a RES.EL step of
            ' 2, the element adds 0.5 × (2 × 0.5 × 30) × 2 = 30. An mClay above 1 makes the
            ' contribution negative.
            total += 0.5 * (2.0 * (1.0 - mClay) * (Math.Max(cTop, 0.0) + Math.Max(cBot, 0.0))) * (BlockModel.RES.EL(i) - BlockModel.RES.EL(i + 1))
        Next
        Return total
    End Function

End Module
