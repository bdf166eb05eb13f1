' Adjusts a two-wall section's toe safety results at one stage when active supports run between
' the two walls, and decides which wall a soil change applies to. DeadManWallAdjust collects the
' qualifying supports and lets MseCalculator.SteppedWalls_ImpactFactor pick the left or right
' wall. It rewrites those supports' forces, then recomputes loads and toe resistance through
' Place_LineLoadQ, BaseResistance and FS_Toe_MULTI_PAS_TOTAL, in that order. It then writes the
' adjusted driving moment and the resisting-to-driving ratio back into that wall's stage fields.
' SoilChangeIsApplicableToWindex is a standalone filter from a soil change's AppliedWall to a wall
' index.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Works on stage index i and uses counter to pick the entry of paramsTBS.Cases. Results go
    ''' back into the chosen wall's stage fields and into the FxST, FxEND and AxialForces of the
    ''' collected supports, so callers see those supports changed after the call.
    ''' </summary>
    Public Sub DeadManWallAdjust(ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByVal flag As Boolean, ByRef [MyBase] As BoringHelpers.Boring, ByRef paramsTBS As SoilCodeDefaults.SoilCodeSet, ByRef counter As Integer, ByRef b12H As Boolean, ByRef junkDbl As Double, ByRef junkStr1 As String, ByRef UseNetWater As Boolean, ByRef junkStr2 As String, ByRef b12E As Boolean, ByRef spts As List(Of EarthPressure.SoilLayer2), ByRef projModel As CountryLookup.ProjectModel)
        'Does not consider that the toe can also be at the right side and act on a dead Man.
        Dim a As Integer
        Dim paramsw As Integer(), j As Integer
        Dim junks As Double()
        Dim Kact As Double, junkVal As Double, DrivingMoment As Double, ResistingMoment As Double
        Dim SelfWeight As Double = 9
        Dim ext2 As Double = 9
        ' The water method is decided from Cases(0), not from Cases(counter), even though the
        ' water factors passed later come from Cases(counter).
        Dim WATERcase As Boolean = StageArrayUtils.UseNetWaterMethod(designSection.Walls(0).Stages(i), paramsTBS.Cases(0))
        Dim IsUpStream As Boolean
        ' IsUpStream is only true when UndrainedAnalysis equals 2, and it is only passed on to
        ' FS_Toe_MULTI_PAS_TOTAL.
        If designSection.Walls(0).Stages(i).UndrainedAnalysis = 2 Then IsUpStream = True
        ' Everything below reads Walls(1), so sections without a right wall return untouched.
        If Not designSection.UseRightWall Then Exit Sub 'only adjust effect on the left wall if the right toe is in dead space
        Try
            'if each of the toes or their external walls (Virtual) are within dead within the geometry of the excavation system
            'check if Z toe is less than their covered walls or not

            a = -1
            ' Keeps supports active at stage i whose two ends sit on two different walls, both
            ' indices non-negative. paramsw grows one slot per hit and a ends at count minus one.
            ' For example, if supports 1 and 3 qualify out of 0 to 3, paramsw = {1, 3} and a = 1.
            For j = 0 To designSection.Supports2.Count - 1
                If designSection.Supports2(j).IsActive(i) AndAlso (designSection.Supports2(j).WallIndex >= 0 And designSection.Supports2(j).WallIndexEnd >= 0 And designSection.Supports2(j).WallIndex <> designSection.Supports2(j).WallIndexEnd) Then
                    a = a + 1 : ReDim Preserve paramsw(a) : paramsw(a) = j
                End If
            Next

            ' With no hits a stays -1 and paramsw was never dimensioned, so the method must stop
            ' before paramsw(0) is read.
            If a < 0 Then Exit Sub 'no wall on that location

            ' The last point of LeftSurface and the first point of RightSurface give the two
            ' levels that must be equal before a wall is adjusted.
            Dim ymaxL As Double = designSection.Walls(0).Stages(i).LeftSurface(designSection.Walls(0).Stages(i).LeftSurface.GetUpperBound(0)).Y
            Dim yminL As Double = designSection.Walls(0).Stages(i).RightSurface(0).Y

            Dim ymaxR As Double = designSection.Walls(1).Stages(i).LeftSurface(designSection.Walls(1).Stages(i).LeftSurface.GetUpperBound(0)).Y
            Dim yminR As Double = designSection.Walls(1).Stages(i).RightSurface(0).Y

            Dim UseLeft As Boolean = True
            Dim xmlBuilder As New FormulaFormatting.FractionBuilder()
            ' The call may change UseLeft, which starts True and selects the branch below.
            ' xmlBuilder gathers the formulas the call produces.
            Dim ImpactFactor As Double = MseCalculator.SteppedWalls_ImpactFactor(i, designSection.Walls(0).MyWall, designSection.Walls(1).MyWall, designSection.Walls(0).Stages(i), designSection.Walls(1).Stages(i), UseLeft, junkStr1, junkStr2, b12E, xmlBuilder, designSection.ProjectInfo)

            If UseLeft Then
                If b12E Then designSection.Walls(1).Stages(i).MyXML.Formulas.AddRange(xmlBuilder.Formulas)
                'if the wall that has the same impactfactor as the main soil layer is found
                If ymaxL <> yminL Then Exit Sub 'dead space width is greate for the left than the main excavation
                ' Only the first collected support's elevation gates the whole block. If it is
                ' above ymaxL, nothing changes, even when later supports are lower.
                If designSection.Supports2(paramsw(0)).Elevation <= ymaxL Then
                    If Not UseNetWater Then
                        ' For each support at or below ymaxL that starts on wall 0, FxST and
                        ' AxialForces are first reset from FxEND and then scaled. Example with
                        ' FxEND = 10 and SelfWeight 9: FxST becomes -90. AxialForces becomes 90
                        ' for Type 0 (ext2 = -9) and -90 otherwise.
                        For k = 0 To a
                            If designSection.Supports2(paramsw(k)).Elevation <= ymaxL Then 'only change life to dead for walls near this wall that get into the main soil layer (so cause zero fx for this wall)
                                If designSection.Supports2(paramsw(k)).WallIndex = 0 Then
                                    designSection.Supports2(paramsw(k)).FxST(i) = designSection.Supports2(paramsw(k)).FxEND(i)
                                    designSection.Supports2(paramsw(k)).AxialForces(i) = designSection.Supports2(paramsw(k)).FxEND(i)

                                    designSection.Supports2(paramsw(k)).FxST(i) *= -SelfWeight
                                    ext2 = SelfWeight : If designSection.Supports2(paramsw(k)).Type = 0 Then ext2 = -SelfWeight
                                    designSection.Supports2(paramsw(k)).AxialForces(i) *= -ext2
                                End If
                            End If
                        Next

                        ' bn and Use_FS_PAS are set before the recalculation. bn is overwritten
                        ' with Kact at the end if no exception intervenes.
                        designSection.Walls(0).Stages(i).bn = -88
                        designSection.Walls(0).Stages(i).Use_FS_PAS = True
                        ' junks is sized to wall 0's RES.EL bound. Place_LineLoadQ fills it, and
                        ' the next line copies it into row i of ShearLoadQl.
                        ReDim junks(designSection.Walls(0).Settings.RES.EL.GetUpperBound(0))
                        Place_LineLoadQ(i, junks, designSection.Walls(0).Settings, designSection.Walls(0).Stages(i), designSection.Water(0, i), [MyBase], ymaxL, -1, 0, designSection, paramsTBS, counter, b12H, junkDbl, junkStr1, junkStr2)
                        GeometryHelpers.Array_TransferSingleRowToDoubleArray(junks, designSection.Walls(0).Settings.ShearLoadQl, i)

                        Dim extmin As Double
                        ' extmin stays 0 unless the stage's ch flag is set.
                        If designSection.Walls(0).Stages(i).ch Then extmin = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(i, designSection.Walls(0).Stages(i), designSection.Walls(0).Settings, designSection, [MyBase], 0, spts, paramsTBS, designSection.Walls(0).Stages(i).MyXML, True, designSection.Walls(0).MyWall, projModel)

                        ' br and bs are passed into this call and read right after it to seed the
                        ' moments. The Kact returned here is replaced by the ratio computed below.
                        Kact = FS_Toe_MULTI_PAS_TOTAL(i, designSection.Walls(0).Settings, designSection.Walls(0).Stages(i), -1, paramsw(a), junks, ymaxL, 0, junkVal, paramsTBS.Cases(counter).F_WaterDR, paramsTBS.Cases(counter).F_WaterRES, WATERcase, designSection.Walls(0).Stages(i).br, designSection.Walls(0).Stages(i).bs, junkStr1, junkStr2, designSection.Walls(0).Stages(i).UseWallAxial, designSection.Walls(1).Stages(i).MyXML, IsUpStream, extmin, designSection.Walls(0).MyWall, designSection.ProjectInfo)

                        DrivingMoment = designSection.Walls(0).Stages(i).br
                        For k = 0 To a 'adjusting the wall driving moment for the effect of the walls under dead space and also linking slope wall to the another bottom wall that has the same length
                            ' Each support subtracts WallSpacing × FxST / Spacing. Example:
                            ' spacing 2, FxST -90 and support spacing 3 add 60 to the driving
                            ' moment.
                            DrivingMoment += -designSection.Walls(0).MyWall.WallSpacing() * designSection.Supports2(paramsw(k)).FxST(i) / designSection.Supports2(paramsw(k)).Spacing
                        Next

                        ResistingMoment = designSection.Walls(0).Stages(i).bs

                    Else

                        ' The net-water path skips the recalculation. It uses cb plus the first
                        ' support's axial force scaled by the wall-to-support spacing ratio, and
                        ' takes bw as the resisting moment.
                        DrivingMoment = designSection.Walls(0).Stages(i).cb + (designSection.Walls(0).MyWall.WallSpacing() * designSection.Supports2(paramsw(0)).AxialForces(i) / designSection.Supports2(paramsw(0)).Spacing)
                        ResistingMoment = designSection.Walls(0).Stages(i).bw

                    End If

                    Try
                        ' Kact is resisting over driving, e.g. 300 / 150 = 2.
                        Kact = ResistingMoment / DrivingMoment
                    Catch ex As Exception
                        Kact = 9999
                    End Try

                    ' br keeps the adjusted driving moment, four result fields all receive the
                    ' same ratio, and bl takes the value FS_Toe_MULTI_PAS_TOTAL returned through
                    ' junkVal.
                    designSection.Walls(0).Stages(i).br = DrivingMoment
                    designSection.Walls(0).Stages(i).bq = Kact
                    designSection.Walls(0).Stages(i).bn = Kact
                    designSection.Walls(0).Stages(i).bt = Kact 'has no meaning
                    designSection.Walls(0).Stages(i).bm = Kact
                    designSection.Walls(0).Stages(i).bl = junkVal ' has no meaning

                End If
            Else
                ' The right branch mirrors the left one for wall 1, but its formulas are appended
                ' to wall 0's XML.
                If b12E Then designSection.Walls(0).Stages(i).MyXML.Formulas.AddRange(xmlBuilder.Formulas)
                If ymaxR <> yminR Then Exit Sub 'dead space width is greate for the left than the main excavation
                If designSection.Supports2(paramsw(0)).Elevation <= ymaxR Then
                    If Not UseNetWater Then
                        For k = 0 To a
                            ' Here a support must also start on wall 0 and end on wall 1.
                            ' SelfWeight becomes 3, and the sign of ext2 flips for nonzero Type,
                            ' the opposite of the left branch. Example with FxST = 10: FxEND
                            ' becomes 30, and AxialForces becomes 30 for Type 0 and -30 otherwise.
                            If designSection.Supports2(paramsw(k)).Elevation <= ymaxR AndAlso (designSection.Supports2(paramsw(k)).WallIndex = 0 And designSection.Supports2(paramsw(k)).WallIndexEnd = 1) Then
                                SelfWeight = 3 : ext2 = SelfWeight : If designSection.Supports2(paramsw(k)).Type <> 0 Then ext2 = -SelfWeight
                                designSection.Supports2(paramsw(k)).FxEND(i) = SelfWeight * designSection.Supports2(paramsw(k)).FxST(i)
                                designSection.Supports2(paramsw(k)).AxialForces(i) = ext2 * designSection.Supports2(paramsw(k)).FxST(i)
                            End If
                        Next
                        designSection.Walls(1).Stages(i).bn = -88
                        designSection.Walls(1).Stages(i).Use_FS_PAS = True
                        ReDim junks(designSection.Walls(0).Settings.RES.EL.GetUpperBound(0))
                        ReDim junks(designSection.Walls(1).Settings.RES.EL.GetUpperBound(0))
                        Place_LineLoadQ(i, junks, designSection.Walls(1).Settings, designSection.Walls(1).Stages(i), designSection.Water(1, i), [MyBase], ymaxL, 1, 1, designSection, paramsTBS, counter, b12H, junkDbl, junkStr1, junkStr2)
                        GeometryHelpers.Array_TransferSingleRowToDoubleArray(junks, designSection.Walls(1).Settings.ShearLoadQl, i)

                        Dim extmin As Double
                        If designSection.Walls(0).Stages(i).ch Then extmin = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(i, designSection.Walls(1).Stages(i), designSection.Walls(1).Settings, designSection, [MyBase], 1, spts, paramsTBS, designSection.Walls(0).Stages(i).MyXML, True, designSection.Walls(1).MyWall, projModel)
                        Kact = FS_Toe_MULTI_PAS_TOTAL(i, designSection.Walls(1).Settings, designSection.Walls(1).Stages(i), 1, paramsw(a), junks, ymaxR, 0, junkVal, paramsTBS.Cases(counter).F_WaterDR, paramsTBS.Cases(counter).F_WaterRES, WATERcase, designSection.Walls(1).Stages(i).br, designSection.Walls(1).Stages(i).bs, junkStr1, junkStr2, b12E, designSection.Walls(1).Stages(i).MyXML, IsUpStream, extmin, designSection.Walls(1).MyWall, designSection.ProjectInfo)

                        DrivingMoment = designSection.Walls(1).Stages(i).br
                        For k = 0 To a 'adjusting the wall driving moment for the effect of the walls under dead space and also linking slope wall to the another bottom wall that has the same length
                            ' Unlike the left branch, each support adds WallSpacing × FxEND /
                            ' Spacing to the driving moment.
                            DrivingMoment += designSection.Walls(1).MyWall.WallSpacing() * designSection.Supports2(paramsw(k)).FxEND(i) / designSection.Supports2(paramsw(k)).Spacing
                        Next
                        ResistingMoment = designSection.Walls(1).Stages(i).bs
                    Else
                        DrivingMoment = designSection.Walls(0).Stages(i).cb + (designSection.Walls(0).MyWall.WallSpacing() * designSection.Supports2(paramsw(0)).AxialForces(i) / designSection.Supports2(paramsw(0)).Spacing)
                        ResistingMoment = designSection.Walls(0).Stages(i).bw
                    End If

                    Try
                        Kact = ResistingMoment / DrivingMoment
                    Catch ex As Exception
                        Kact = 9999
                    End Try
                    designSection.Walls(1).Stages(i).br = DrivingMoment
                    designSection.Walls(1).Stages(i).bq = Kact
                    designSection.Walls(1).Stages(i).bn = Kact
                    designSection.Walls(1).Stages(i).bt = Kact 'has no meaning
                    designSection.Walls(1).Stages(i).bm = Kact
                    designSection.Walls(1).Stages(i).bl = junkVal ' has no meaning
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' AppliedWall 1 matches only wall index 0 and AppliedWall 2 matches only index 1. Any other
    ''' value applies to every wall, so AppliedWall 2 with Windex 0 returns False, while AppliedWall
    ''' 0 returns True for both.
    ''' </summary>
    Public Function SoilChangeIsApplicableToWindex(ByRef Windex As Integer, ByRef cs As SoilChangeFunctions.SoilChange) As Boolean
        Select Case cs.AppliedWall
            Case 1 'left
                If Windex = 0 Then Return True Else Return False
            Case 2 'right
                If Windex = 1 Then Return True Else Return False
            Case Else
                Return True
        End Select
    End Function

End Module
