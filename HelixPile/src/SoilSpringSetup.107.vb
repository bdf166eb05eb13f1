' Computes a driving-side value for every wall at every stage and then, for walls and stages that
' qualify, assigns forces to selected supports. SetDrivingSides walks each stage and wall, looks
' up the boring at the wall's X position, calls DrivingSide and stores the result in that stage's
' DR_Side. MSE_PlaceSimplMethodReactions then reads that DR_Side to choose which supports of one
' wall receive forces. DR_Side is the shared state between the two methods, so SetDrivingSides
' must run before MSE_PlaceSimplMethodReactions for the same model.
Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        Public Shared Sub SetDrivingSides(ByRef WallsInModel As SummaryTableBuilder.DesignSection, ByRef BoringsInModel As CountryLookup.ProjectModel)
            Dim ActingForce As Double
            Dim BoreLogs As BoringHelpers.Boring = Nothing
            ' Stages form the outer loop and walls the inner loop, so every wall is processed
            ' within one stage before the next stage begins; the loop bounds and step come from
            ' BinaryResources lookups.
            For K = BinaryResources.GetInt(1) To WallsInModel.GetNumberOfStages Step BinaryResources.GetInt(0)
                For J = BinaryResources.GetInt(1) To WallsInModel.GetNumberOfWalls Step BinaryResources.GetInt(0)
                    ' ActingForce and BoreLogs are reset for each wall before the Try block, so if
                    ' any call inside the block throws, the exception is swallowed and this reset
                    ' value is what reaches DR_Side.
                    ActingForce = BinaryResources.GetDouble(8)
                    BoreLogs = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                    Try
                        Dim Uscode As Integer = WallsInModel.Return_CurrentUserSoilCode()
                        Dim tempCodeSet As New SoilCodeDefaults.SoilCodeSet
                        WallsInModel.Return_TempUserCode(K, Uscode, tempCodeSet)
                        ' The boring is chosen at this wall's X coordinate for stage K, using the
                        ' project's sleeves and borings.
                        BoreLogs = WallsInModel.BoringAtX(WallsInModel.Walls(J).MyWall.X, K, BoringsInModel.Sleeves, BoringsInModel.Borings, BoringsInModel, BinaryResources.GetInt(1) <> 0)
                        ' DrivingSide gets this wall's stage K, the same stage of the wall picked
                        ' by a BinaryResources index, the water data for wall J and stage K, the
                        ' unit system, and the temporary soil code set filled for stage K.
                        ActingForce = DrivingSide(K, WallsInModel.Walls(J).Settings, WallsInModel.Walls(J).Stages(K), WallsInModel.Walls(BinaryResources.GetInt(1)).Stages(K), WallsInModel.Water(J, K), BoreLogs, WallsInModel.ProjectInfo.UnitSystem, BoringsInModel.Sleeves, tempCodeSet, WallsInModel, J, WallsInModel.UseCustomLineMode, WallsInModel.Walls(J).MyWall, BoringsInModel)

                    Catch exx As Exception

                    End Try

                    ' This line sits outside the Try block, so each wall and stage receives a
                    ' DR_Side value even when the computation fails.
                    WallsInModel.Walls(J).Stages(K).DR_Side = ActingForce

                Next


            Next


        End Sub

        Public Shared Sub MSE_PlaceSimplMethodReactions(ByRef StageNo As Integer, ByRef WallsInModel As SummaryTableBuilder.DesignSection, ByRef ThisWallsThisStage As StageListHelpers.StageSettings, ByRef WallNo As Integer)
            Dim ForceSupportNumbers As List(Of Integer) = Nothing
            Dim ForceSupportsLocation As List(Of Integer) = Nothing

            ' Nothing changes unless the stage type matches a BinaryResources code and the load
            ' settings request forces from the simplified analysis.
            If ThisWallsThisStage.MyType = BinaryResources.GetInt(28) AndAlso ThisWallsThisStage.LoadSettings.UseForceFromSimplifiedAnalysis Then

                ' we have to place MSE forces in those springs that are below active side 
                ' find all spring at elevation below active side earth level 
                ForceSupportNumbers = New List(Of Integer)
                ForceSupportsLocation = New List(Of Integer)
                ' popualate list of places that have springs allowed to have forces there
                ForceSupportsLocation.Add(BinaryResources.GetInt(19))
                ForceSupportsLocation.Add(BinaryResources.GetInt(20))
                ForceSupportsLocation.Add(BinaryResources.GetInt(21))
                ' find all supports that lie below dr_dide
                ForceSupportNumbers = WallsInModel.ReturnSupportList(WallNo, ForceSupportsLocation, StageNo, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, WallsInModel.Walls(WallNo).Stages(StageNo).DR_Side)
                If ForceSupportNumbers.Count <> 0 Then
                    For Each j In ForceSupportNumbers
                        ' now give values to these springs. parallel to the wall, no angle, pretask force, and least amount of reaction = active force 

                        WallsInModel.Supports2(j).AxialForces(StageNo) = WallsInModel.Supports2(j).SpringAtStage(StageNo).MinReaction
                        WallsInModel.Supports2(j).FxST(StageNo) = WallsInModel.Supports2(j).AxialForces(StageNo)

                    Next

                End If

            End If


        End Sub
    End Class


End Module
