' For each stage, picks one wall factor and passes it, along with the concrete material code,
' project data, wall length and wall section, to the per-wall overload of
' HoopCheck_PassStressToCombinedRatios for each wall that BaseWallIsActive reports active in that
' stage.
Partial Module WallDesign
    Public Sub HoopCheck_PassStressToCombinedRatios(ByRef DesignObject As SummaryTableBuilder.DesignSection, ByRef SoilCodes As CountryLookup.ProjectModel)
        Dim UserSoilCode As Integer
        Dim UserSectionCode As New SoilCodeDefaults.SoilCodeSet

        Dim F_Wall As Double = BinaryResources.GetDouble(9)

        SoilCodeDefaults.Reset_SoilCode(UserSectionCode)

        UserSoilCode = DesignObject.Return_CurrentUserSoilCode()

        For cs As Integer = BinaryResources.GetInt(1) To DesignObject.GetNumberOfStages() Step BinaryResources.GetInt(0)

            ' Fills UserSectionCode with this stage's user soil code before its cases are read
            ' below.
            DesignObject.Return_TempUserCode(cs, UserSoilCode, UserSectionCode)
            ' Resetting here stops a factor chosen for an earlier stage from carrying into this
            ' one.
            F_Wall = BinaryResources.GetDouble(9)

            If DesignObject.Walls(BinaryResources.GetInt(1)).Stages(cs).UseWallFS Then
                F_Wall = DesignObject.Walls(BinaryResources.GetInt(1)).Stages(cs).FS_STR_Wall
            End If
            ' This check runs after the stage wall factor, so when both apply the soil-code factor
            ' wins.
            If DesignObject.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).SoilCode_Use Then
                F_Wall = UserSectionCode.Cases(BinaryResources.GetInt(1)).F_Wall
            End If

            For i As Integer = BinaryResources.GetInt(1) To DesignObject.GetNumberOfWalls() Step BinaryResources.GetInt(0)

                If DesignObject.BaseWallIsActive(i, cs) Then

                    ' The section from GetWallSection is cast to Wall before it is passed on.
                    HoopCheck_PassStressToCombinedRatios(DesignObject.Walls(i).Settings, cs, SlabDesign.MaterialCodes(DesignObject.ConcCodeIndex), F_Wall, DesignObject.ProjectInfo, DesignObject.Walls(i).MyWall.L, CType(DesignObject.GetWallSection(i, SoilCodes), Wall), DesignObject.Walls(i).MyWall)
                End If
            Next
        Next
    End Sub

End Module
