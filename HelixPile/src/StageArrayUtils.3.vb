' Removes the stage entry at position Index from every per-stage array held by a
' SoilReinforcement.Support, while keeping all the arrays at one shared upper bound. When Index
' lies below n, each later entry is copied down by the offset that BinaryResources.GetInt(0)
' returns, and then every array is shortened with ReDim Preserve. Otherwise the arrays are only
' shortened. The caller passes n as the current last used position, and every array named here is
' expected to reach at least that bound before the call.
Partial Module StageArrayUtils
    Sub Del_Stage_Support(ByRef d As SoilReinforcement.Support, ByVal Index As Integer, ByVal n As Integer)
        Dim i As Integer, j As Integer
        ' Only an entry before n has later entries to move. At or past n, the Else branch just
        ' cuts the tail.
        If Index < n Then
            ' The loop runs from the removed slot up to n minus the offset, so the source index j
            ' never passes n. Each slot i is overwritten by its successor j, which removes entry
            ' Index and slides everything after it down.
            For i = Index To n - BinaryResources.GetInt(0)
                j = i + BinaryResources.GetInt(0)
                ' These nine arrays are copied outside any Try. An exception here, such as an
                ' array whose bound is below j, ends the whole method before any array is resized.
                d.AutoLength(i) = d.AutoLength(j)
                d.Prestress(i) = d.Prestress(j)
                d.IsActive(i) = d.IsActive(j)
                d.LiveLoads(i) = d.LiveLoads(j)
                d.ThermalE(i) = d.ThermalE(j)
                d.Temperature(i) = d.Temperature(j)
                d.PaccidentH(i) = d.PaccidentH(j)
                d.PaccidentY(i) = d.PaccidentY(j)
                d.TreatSlabAsPlug(i) = d.TreatSlabAsPlug(j)

                ' The arrays in this group are copied together. If one assignment throws, the rest
                ' of this group stays unshifted for this i, while the second group and later
                ' iterations still run.
                Try
                    d.AxialForces(i) = d.AxialForces(j)
                    d.IsFixedatEnd(i) = d.IsFixedatEnd(j)
                    d.IsFixedatWall(i) = d.IsFixedatWall(j)
                    d.IsPrestressed(i) = d.IsPrestressed(j)
                    d.Pall(i) = d.Pall(j)
                    d.Pthermal(i) = d.Pthermal(j)
                    d.PallGEO(i) = d.PallGEO(j)
                    d.PallSTR(i) = d.PallSTR(j)
                    d.Pult(i) = d.Pult(j)
                    d.PultGEO(i) = d.PultGEO(j)
                    d.PultSTR(i) = d.PultSTR(j)
                    d.ResultsExist(i) = d.ResultsExist(j)
                    d.StressCheck(i) = d.StressCheck(j)
                    d.LeftMoments(i) = d.LeftMoments(j)
                    d.RightMoments(i) = d.RightMoments(j)
                    d.AuxValue1(i) = d.AuxValue1(j)
                    d.AuxValue2(i) = d.AuxValue2(j)
                    d.AuxValue3(i) = d.AuxValue3(j)
                    d.AuxValue4(i) = d.AuxValue4(j)
                    d.AdhesionFactors(i) = d.AdhesionFactors(j)
                    d.AuxValue6(i) = d.AuxValue6(j)
                    d.AuxValue7(i) = d.AuxValue7(j)
                    d.AuxValue8(i) = d.AuxValue8(j)
                    d.AuxValue9(i) = d.AuxValue9(j)
                    d.AuxValue10(i) = d.AuxValue10(j)
                Catch ex As Exception

                End Try

                ' A separate Try keeps the copying in this group independent of failures in the
                ' group above.
                Try
                    d.Depth(i) = d.Depth(j)
                    d.DisplacementsEnd(i) = d.DisplacementsEnd(j)
                    d.FxBasic(i) = d.FxBasic(j)
                    d.AuxValue11(i) = d.AuxValue11(j)
                    d.StageLabel1(i) = d.StageLabel1(j)
                    d.StageLabel2(i) = d.StageLabel2(j)
                Catch ex As Exception

                End Try

            Next i
            ' The new upper bound is n minus the same offset the loop used. Every array therefore
            ' loses exactly the slots past the last one that was written.
            j = n - BinaryResources.GetInt(0)
            ' ReDim Preserve keeps the shifted values up to the new bound and drops the slots at
            ' the end, whose contents were already copied down.
            ReDim Preserve d.AutoLength(j)
            ' Depth, DisplacementsEnd and FxBasic are shifted in the loop like the other arrays.
            ' The same holds for AuxValue11, StageLabel1 and StageLabel2.
            ReDim Preserve d.Depth(j)
            ReDim Preserve d.DisplacementsEnd(j)
            ReDim Preserve d.AxialForces(j)
            ReDim Preserve d.FxBasic(j)
            ReDim Preserve d.IsActive(j)
            ReDim Preserve d.IsFixedatEnd(j)
            ReDim Preserve d.IsFixedatWall(j)
            ReDim Preserve d.IsPrestressed(j)
            ReDim Preserve d.Pall(j)
            ReDim Preserve d.Pthermal(j)
            ReDim Preserve d.PallGEO(j)
            ReDim Preserve d.PallSTR(j)
            ReDim Preserve d.Prestress(j)
            ReDim Preserve d.Pult(j)
            ReDim Preserve d.PultGEO(j)
            ReDim Preserve d.PultSTR(j)
            ReDim Preserve d.ResultsExist(j)
            ReDim Preserve d.StressCheck(j)
            ReDim Preserve d.LiveLoads(j)
            ReDim Preserve d.ThermalE(j)
            ReDim Preserve d.Temperature(j)
            ReDim Preserve d.PaccidentH(j)
            ReDim Preserve d.PaccidentY(j)
            ReDim Preserve d.TreatSlabAsPlug(j)
            ReDim Preserve d.AuxValue11(j)
            ReDim Preserve d.LeftMoments(j)
            ReDim Preserve d.RightMoments(j)
            ReDim Preserve d.AuxValue1(j)
            ReDim Preserve d.AuxValue2(j)
            ReDim Preserve d.AuxValue3(j)
            ReDim Preserve d.AuxValue4(j)
            ReDim Preserve d.AdhesionFactors(j)
            ReDim Preserve d.AuxValue6(j)
            ReDim Preserve d.AuxValue7(j)
            ReDim Preserve d.AuxValue8(j)
            ReDim Preserve d.AuxValue9(j)
            ReDim Preserve d.AuxValue10(j)
            ReDim Preserve d.StageLabel1(j)
            ReDim Preserve d.StageLabel2(j)
        Else
            ' With nothing after Index to move, the arrays are trimmed to the same bound as in the
            ' shifting branch. The entry being removed has to lie among the trailing slots that
            ' are cut off, or it survives the call.
            j = n - BinaryResources.GetInt(0)
            ReDim Preserve d.AutoLength(j)
            ReDim Preserve d.AxialForces(j)
            ReDim Preserve d.Depth(j)
            ReDim Preserve d.DisplacementsEnd(j)
            ReDim Preserve d.FxBasic(j)
            ReDim Preserve d.IsActive(j)
            ReDim Preserve d.IsFixedatEnd(j)
            ReDim Preserve d.IsFixedatWall(j)
            ReDim Preserve d.IsPrestressed(j)
            ReDim Preserve d.Pall(j)
            ReDim Preserve d.Pthermal(j)
            ReDim Preserve d.PallGEO(j)
            ReDim Preserve d.PallSTR(j)
            ReDim Preserve d.Prestress(j)
            ReDim Preserve d.Pult(j)
            ReDim Preserve d.PultGEO(j)
            ReDim Preserve d.PultSTR(j)
            ReDim Preserve d.ResultsExist(j)
            ReDim Preserve d.StressCheck(j)
            ReDim Preserve d.LiveLoads(j)
            ReDim Preserve d.ThermalE(j)
            ReDim Preserve d.Temperature(j)
            ReDim Preserve d.PaccidentH(j)
            ReDim Preserve d.PaccidentY(j)
            ReDim Preserve d.TreatSlabAsPlug(j)
            ReDim Preserve d.LeftMoments(j)
            ReDim Preserve d.RightMoments(j)
            ReDim Preserve d.AuxValue1(j)
            ReDim Preserve d.AuxValue2(j)
            ReDim Preserve d.AuxValue3(j)
            ReDim Preserve d.AuxValue4(j)
            ReDim Preserve d.AdhesionFactors(j)
            ReDim Preserve d.AuxValue6(j)
            ReDim Preserve d.AuxValue7(j)
            ReDim Preserve d.AuxValue8(j)
            ReDim Preserve d.AuxValue9(j)
            ReDim Preserve d.AuxValue10(j)
            ReDim Preserve d.AuxValue11(j)
            ReDim Preserve d.StageLabel1(j)
            ReDim Preserve d.StageLabel2(j)

        End If

    End Sub

End Module
