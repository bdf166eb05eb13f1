' Deletes one stage from a Support's staged data, where each stage's values sit at the same index
' across many parallel arrays. DeleteStage shifts every later entry one slot down, then shrinks
' each array with ReDim Preserve to drop the final slot. If the deleted stage is already the last
' one, it only shrinks the arrays. Afterwards it removes the matching entry from the
' SoilReinfStageParam list. If that removal fails and leaves the list empty, it rebuilds the list
' with one default ReinforcementParameters per remaining stage.
Partial Module SoilReinforcement

    Partial Public Class Support

        ''' <summary>
        ''' iLastStageIndex is expected to be the current upper bound shared by all the stage
        ''' arrays, and iStageIndex the position to remove. The arrays must stay index-aligned, so
        ''' any array added to the stage set needs both a shift line and a ReDim line in each
        ''' branch.
        ''' </summary>
        Public Sub DeleteStage(ByVal iStageIndex As Integer, ByVal iLastStageIndex As Integer)
            Dim y As Integer

            'On déplace toutes les valeurs d'une case vers la gauche, en partant de l'index de la case que l'on veut supprimer
            If (iStageIndex < iLastStageIndex) Then

                ' Worked case: with four stages (iLastStageIndex = 3) and iStageIndex = 1, i runs
                ' 1 and 2. Stage 2 is copied into 1 and stage 3 into 2, then the arrays are cut to
                ' bound 2. This keeps stages 0, old 2 and old 3.
                For i As Integer = iStageIndex To iLastStageIndex - 1

                    'Curseur positif : si on veut supprimer la deuxième phase, l'index sera 1. Il faut déplacer la case 2 (index 2=i+1) vers la case 1 (index 1=i)
                    y = i + 1

                    ' These first nine copies sit outside the Try, so an exception from any of
                    ' them leaves DeleteStage without shrinking the arrays or touching
                    ' SoilReinfStageParam.
                    AutoLength(i) = AutoLength(y)
                    Prestress(i) = Prestress(y)
                    IsActive(i) = IsActive(y)
                    LiveLoads(i) = LiveLoads(y)
                    ThermalE(i) = ThermalE(y)
                    Temperature(i) = Temperature(y)
                    PaccidentH(i) = PaccidentH(y)
                    PaccidentY(i) = PaccidentY(y)
                    TreatSlabAsPlug(i) = TreatSlabAsPlug(y)
                    ' An exception from any copy in this block stops the remaining copies for the
                    ' current i only. The loop then moves on to the next index, so later arrays in
                    ' the list may keep their old value at that slot.
                    Try
                        AxialForces(i) = AxialForces(y)
                        IsFixedatEnd(i) = IsFixedatEnd(y)
                        IsFixedatWall(i) = IsFixedatWall(y)
                        IsPrestressed(i) = IsPrestressed(y)
                        Pall(i) = Pall(y)
                        Pthermal(i) = Pthermal(y)
                        PallGEO(i) = PallGEO(y)
                        PallSTR(i) = PallSTR(y)
                        Pult(i) = Pult(y)
                        PultGEO(i) = PultGEO(y)
                        PultSTR(i) = PultSTR(y)
                        ResultsExist(i) = ResultsExist(y)
                        StressCheck(i) = StressCheck(y)
                        LeftMoments(i) = LeftMoments(y)
                        RightMoments(i) = RightMoments(y)
                        AuxValue1(i) = AuxValue1(y)
                        AuxValue2(i) = AuxValue2(y)
                        AuxValue3(i) = AuxValue3(y)
                        AuxValue4(i) = AuxValue4(y)
                        AdhesionFactors(i) = AdhesionFactors(y)
                        AuxValue6(i) = AuxValue6(y)
                        AuxValue7(i) = AuxValue7(y)
                        AuxValue8(i) = AuxValue8(y)
                        AuxValue9(i) = AuxValue9(y)
                        AuxValue10(i) = AuxValue10(y)
                        FxBasic(i) = FxBasic(y)
                        Depth(i) = Depth(y)
                        DisplacementsEnd(i) = DisplacementsEnd(y)
                        AuxValue11(i) = AuxValue11(y)
                        StageLabel1(i) = StageLabel1(y)
                        StageLabel2(i) = StageLabel2(y)
                        AuxValue12(i) = AuxValue12(y)
                        AuxValue13(i) = AuxValue13(y)
                    Catch ex As Exception
                    End Try
                Next

                'Réduit la taille des tableaux
                y = iLastStageIndex - 1
                ' Shortens every array to upper bound iLastStageIndex - 1, e.g. 4 becomes 3.
                ' All arrays were shifted above, so dropping the last slot removes the deleted
                ' stage. When iLastStageIndex is 0, the bound becomes -1 and the arrays end up
                ' empty.
                ReDim Preserve AutoLength(y)
                ReDim Preserve AxialForces(y)
                ReDim Preserve FxBasic(y)
                ReDim Preserve Depth(y)
                ReDim Preserve DisplacementsEnd(y)
                ReDim Preserve IsActive(y)
                ReDim Preserve IsFixedatEnd(y)
                ReDim Preserve IsFixedatWall(y)
                ReDim Preserve IsPrestressed(y)
                ReDim Preserve Pall(y)
                ReDim Preserve Pthermal(y)
                ReDim Preserve PallGEO(y)
                ReDim Preserve PallSTR(y)
                ReDim Preserve Prestress(y)
                ReDim Preserve Pult(y)
                ReDim Preserve PultGEO(y)
                ReDim Preserve PultSTR(y)
                ReDim Preserve ResultsExist(y)
                ReDim Preserve StressCheck(y)
                ReDim Preserve LiveLoads(y)
                ReDim Preserve ThermalE(y)
                ReDim Preserve Temperature(y)
                ReDim Preserve PaccidentH(y)
                ReDim Preserve PaccidentY(y)
                ReDim Preserve TreatSlabAsPlug(y)
                ReDim Preserve AuxValue11(y)
                ReDim Preserve LeftMoments(y)
                ReDim Preserve RightMoments(y)
                ReDim Preserve AuxValue1(y)
                ReDim Preserve AuxValue2(y)
                ReDim Preserve AuxValue3(y)
                ReDim Preserve AuxValue4(y)
                ReDim Preserve AdhesionFactors(y)
                ReDim Preserve AuxValue6(y)
                ReDim Preserve AuxValue7(y)
                ReDim Preserve AuxValue8(y)
                ReDim Preserve AuxValue9(y)
                ReDim Preserve AuxValue10(y)
                ReDim Preserve StageLabel1(y)
                ReDim Preserve StageLabel2(y)
                ReDim Preserve AuxValue13(y)
                ReDim Preserve AuxValue12(y)
            Else
                'Réduit la taille des tableaux
                y = iLastStageIndex - 1
                ' Reached when iStageIndex is not below iLastStageIndex, meaning the deleted stage
                ' is the final slot. No shifting is needed, and truncating to iLastStageIndex - 1
                ' removes it directly.
                ReDim Preserve AutoLength(y)
                ReDim Preserve AxialForces(y)
                ReDim Preserve FxBasic(y)
                ReDim Preserve Depth(y)
                ReDim Preserve DisplacementsEnd(y)
                ReDim Preserve IsActive(y)
                ReDim Preserve IsFixedatEnd(y)
                ReDim Preserve IsFixedatWall(y)
                ReDim Preserve IsPrestressed(y)
                ReDim Preserve Pall(y)
                ReDim Preserve Pthermal(y)
                ReDim Preserve PallGEO(y)
                ReDim Preserve PallSTR(y)
                ReDim Preserve Prestress(y)
                ReDim Preserve Pult(y)
                ReDim Preserve PultGEO(y)
                ReDim Preserve PultSTR(y)
                ReDim Preserve ResultsExist(y)
                ReDim Preserve StressCheck(y)
                ReDim Preserve LiveLoads(y)
                ReDim Preserve ThermalE(y)
                ReDim Preserve Temperature(y)
                ReDim Preserve PaccidentH(y)
                ReDim Preserve PaccidentY(y)
                ReDim Preserve TreatSlabAsPlug(y)
                ReDim Preserve LeftMoments(y)
                ReDim Preserve RightMoments(y)
                ReDim Preserve AuxValue1(y)
                ReDim Preserve AuxValue2(y)
                ReDim Preserve AuxValue3(y)
                ReDim Preserve AuxValue4(y)
                ReDim Preserve AdhesionFactors(y)
                ReDim Preserve AuxValue6(y)
                ReDim Preserve AuxValue7(y)
                ReDim Preserve AuxValue8(y)
                ReDim Preserve AuxValue9(y)
                ReDim Preserve AuxValue10(y)
                ReDim Preserve AuxValue11(y)
                ReDim Preserve StageLabel1(y)
                ReDim Preserve StageLabel2(y)
                ReDim Preserve AuxValue13(y)
                ReDim Preserve AuxValue12(y)
            End If

            ' List(Of T).RemoveAt throws ArgumentOutOfRangeException when iStageIndex is not a
            ' valid position. That case is the one handled below.
            Try
                SoilReinfStageParam.RemoveAt(iStageIndex)
            Catch ex As Exception
                ' The list is refilled only when it is empty. A non-empty list whose removal
                ' failed is left as it was, and its count may then differ from the array lengths.
                If SoilReinfStageParam.Count = 0 Then
                    ' IsActive has already been resized here, so the loop adds one default entry
                    ' per remaining stage. For example, an upper bound of 2 adds three entries. An
                    ' upper bound of -1, from deleting the only stage, adds none.
                    For i As Integer = 0 To IsActive.GetUpperBound(0)
                        SoilReinfStageParam.Add(New AnchorModule.ReinforcementParameters())
                    Next
                End If
            End Try

        End Sub

    End Class
End Module
