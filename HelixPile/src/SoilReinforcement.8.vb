' Manages the per-stage arrays of a Support. AddStage extends every per-stage array so that index
' stageIndex exists, then seeds that new slot from stage stageIndex - 1. CopyStage overwrites the
' input of one existing stage with another's. Both methods keep the stage-parameter list
' SoilReinfStageParam in step with the arrays, so stages have to be added in order.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports GMap.NET
Imports DeepEx

Partial Module SoilReinforcement

    Partial Public Class Support




        ''' <summary>
        ''' stageIndex must be at least 1, because the new stage copies from stageIndex - 1. For
        ''' stageIndex = 3, every array ends with four elements, 0 to 3, and stage 2 is the source.
        ''' </summary>
        Public Sub AddStage(ByVal stageIndex As Integer)

            Dim n As Integer = stageIndex - 1

            ' ReDim Preserve keeps the values of earlier stages, and each new slot starts at its
            ' element type's default. Depth, DisplacementsEnd, FxBasic, the result arrays and the
            ' auxiliary values keep that default, since none of them is seeded below.
            ReDim Preserve IsActive(stageIndex)
            ReDim Preserve AxialForces(stageIndex)
            ReDim Preserve Depth(stageIndex)
            ReDim Preserve DisplacementsEnd(stageIndex)
            ReDim Preserve FxBasic(stageIndex)
            ReDim Preserve IsPrestressed(stageIndex)
            ReDim Preserve Prestress(stageIndex)
            ReDim Preserve IsActive(stageIndex)
            ReDim Preserve IsFixedatEnd(stageIndex)
            ReDim Preserve IsFixedatWall(stageIndex)

            ReDim Preserve AutoLength(stageIndex)


            ReDim Preserve Pall(stageIndex)
            ReDim Preserve Pthermal(stageIndex)
            ReDim Preserve PallGEO(stageIndex)
            ReDim Preserve Pult(stageIndex)
            ReDim Preserve PallSTR(stageIndex)
            ReDim Preserve PultGEO(stageIndex)
            ReDim Preserve PultSTR(stageIndex)
            ReDim Preserve ResultsExist(stageIndex)
            ReDim Preserve StressCheck(stageIndex)
            ReDim Preserve LiveLoads(stageIndex)
            ReDim Preserve ThermalE(stageIndex)
            ReDim Preserve Temperature(stageIndex)
            ReDim Preserve PaccidentH(stageIndex)
            ReDim Preserve PaccidentY(stageIndex)
            ReDim Preserve AuxValue11(stageIndex)
            ReDim Preserve LeftMoments(stageIndex)
            ReDim Preserve RightMoments(stageIndex)
            ReDim Preserve AuxValue2(stageIndex)
            ReDim Preserve AuxValue3(stageIndex)
            ReDim Preserve AuxValue4(stageIndex)
            ReDim Preserve AdhesionFactors(stageIndex)
            ReDim Preserve AuxValue6(stageIndex)
            ReDim Preserve AuxValue7(stageIndex)
            ReDim Preserve AuxValue8(stageIndex)
            ReDim Preserve AuxValue9(stageIndex)
            ReDim Preserve AuxValue10(stageIndex)
            ReDim Preserve TreatSlabAsPlug(stageIndex)
            ReDim Preserve StageLabel1(stageIndex)
            ReDim Preserve StageLabel2(stageIndex)

            ReDim Preserve AuxValue13(stageIndex)
            ReDim Preserve AuxValue12(stageIndex)


            ' A new stage starts without results. The stress check and the prestress get 0.4
            ' rather than the previous stage's values.
            ResultsExist(stageIndex) = False
            StressCheck(stageIndex) = 0.4

            IsActive(stageIndex) = IsActive(n)
            AxialForces(stageIndex) = AxialForces(n)

            ' Prestress is not inherited, so the new stage is unprestressed even if stage n was.
            IsPrestressed(stageIndex) = False
            Prestress(stageIndex) = 0.4
            IsActive(stageIndex) = IsActive(n)
            IsFixedatEnd(stageIndex) = IsFixedatEnd(n)
            IsFixedatWall(stageIndex) = IsFixedatWall(n)
            AutoLength(stageIndex) = AutoLength(n)
            LiveLoads(stageIndex) = LiveLoads(n)
            ThermalE(stageIndex) = ThermalE(n)
            Temperature(stageIndex) = Temperature(n)
            TreatSlabAsPlug(stageIndex) = TreatSlabAsPlug(n)
            PaccidentH(stageIndex) = PaccidentH(n)
            PaccidentY(stageIndex) = PaccidentY(n)
            ' Add appends, so the clone lands at index stageIndex only when the list held exactly
            ' stageIndex entries beforehand. The new stage gets a Clone of stage n's parameters
            ' rather than stage n's own object.
            SoilReinfStageParam.Add(SoilReinfStageParam(n).Clone())

        End Sub
        ''' <summary> Copies the input of stage k onto stage i, the values AddStage carries over and the prestress. </summary>
        Public Sub CopyStage(ByVal k As Integer, ByVal i As Integer)
            IsActive(i) = IsActive(k) : AxialForces(i) = AxialForces(k)
            IsPrestressed(i) = IsPrestressed(k) : Prestress(i) = Prestress(k)
            IsFixedatEnd(i) = IsFixedatEnd(k) : IsFixedatWall(i) = IsFixedatWall(k) : AutoLength(i) = AutoLength(k)
            LiveLoads(i) = LiveLoads(k) : ThermalE(i) = ThermalE(k) : Temperature(i) = Temperature(k)
            TreatSlabAsPlug(i) = TreatSlabAsPlug(k) : PaccidentH(i) = PaccidentH(k) : PaccidentY(i) = PaccidentY(k)
            ' Unlike AddStage, this replaces entry i in place. The list length stays the same, so
            ' i must already exist.
            SoilReinfStageParam(i) = SoilReinfStageParam(k).Clone()
        End Sub


    End Class
End Module
