Partial Friend Module SummaryTableBuilder

    Partial Public Class DesignSection

        ''' <summary>
        ''' A second (right) wall analysed by the conventional method works as a dead man: the case
        ''' the calculation checks with ExamineDeadManWallSafetyFactors (SoilSpringSetup.105).
        ''' </summary>
        Public Function IsDeadManWall() As Boolean
            Return UseRightWall AndAlso UseConventional
        End Function

        ' A box (bin) excavation: the excavation of a given width between its walls, ShapeType 2 (as
        ' ReturnExcavationShapeDecribe names the shapes: 0 rectangular, 1 circular, 2 width, 3 tiered).
        Public Function IsBinType() As Boolean
            Return ShapeType = 2
        End Function

        ''' <summary>
        ''' Builds the summary lines for this section in display order: the fixed coordinate and
        ''' note lines first, then a block chosen by the wall count, then the Supports2 and
        ''' DistributedLoads notes. numWall is used as the highest wall index, because the loops run
        ''' 0 To numWall and the count is printed as numWall + 1. So 0 means one wall, 1 means two,
        ''' and any other value goes to the general block.
        ''' </summary>
        Public Function GenerateDescription(ByRef myRetainingWalls As CountryLookup.ProjectModel) As List(Of String)
            Dim sout As New List(Of String)
            Dim numWall As Integer = GetNumberOfWalls()
            Dim wallTypes As New List(Of Integer)
            Dim wallTypeIndex As New List(Of Integer)
            Dim wallTypeDescription As New List(Of String)
            ' Collects each wall's type, type-class index and class description from the project
            ' model, looked up through the wall's MyWallIndex. The three lists line up with
            ' Me.Walls by position, so wallTypeIndex(i) can be read back right after it is added.
            For i As Integer = 0 To numWall
                wallTypes.Add(myRetainingWalls.Walls(Me.Walls(i).MyWall.MyWallIndex).WallType)
                wallTypeIndex.Add(myRetainingWalls.Walls(Me.Walls(i).MyWall.MyWallIndex).WallTypeClassIndex)
                wallTypeDescription.Add(WallTypeCatalog.WallTypeClasses(wallTypeIndex(i)).Describe)
            Next
            ' This is the index of the stage whose water data and right-hand surface are read in
            ' the one- and two-wall blocks, so it must be a valid index into each wall's Stages.
            Dim numStage As Integer = GetNumberOfStages()
            ' These two coordinate lines are added for every section, whatever the wall count, and
            ' always for index 0.
            sout.Add(GenerateCoordinateDescriptions(0, "撐"))
            sout.Add(GenerateCoordinateDescriptions(0, "錨桿"))
            If Trains.Count > 0 Then
                sout.Add("有邊坡訓練系統: 請確認底部與基礎河道坐標相同")
            End If
            ' Scans every design section in the project, not only this one. ToUpper makes the
            ' match case-insensitive, and Exit For keeps the note to one line however many names
            ' match.
            For Each item In myRetainingWalls.DesignSections
                If item.Name.ToUpper.Contains("DIAPHRAGM") Then
                    sout.Add("存在均質區")
                    Exit For
                End If
            Next
            Select Case numWall
                Case 0
                    Dim maxL As Double = GetExcavationMax(0)
                    Dim dMax As Double = GetMaxWallL(0)
                    ' The shape line is skipped when the description comes back empty, so no blank
                    ' entry appears.
                    Dim shapeDescription As String = ReturnExcavationShapeDecribe(True)
                    If shapeDescription <> "" Then
                        sout.Add(shapeDescription)
                    End If
                    sout.Add("開挖深度: " & Math.Round(maxL, 3) & " " & ProjectInfo.pan)
                    sout.Add("連續壁深度: " & Math.Round(dMax, 3) & " " & ProjectInfo.pan)
                    sout.Add("連續壁頂部坐標: " & Me.Walls(0).MyWall.Top & " " & ProjectInfo.pan)
                    sout.Add("連續壁X坐標: " & Math.Round(Me.Walls(0).MyWall.X, 3) & " " & ProjectInfo.pan)
                    ' Reports the lower of the stage's Z and PrimaryValue; for example, Z = -8.0
                    ' and PrimaryValue = -6.5 give -8.
                    sout.Add("第一階段開挖面底部坐標: " & Math.Min(Me.Walls(0).Stages(numStage).WaterData.Z, Me.Walls(0).Stages(numStage).WaterData.PrimaryValue) & " " & ProjectInfo.pan)
                    ' Only rectangular sections (ShapeType 0) whose first wall is type 1 or the
                    ' type from BinaryResources.GetInt(19) are checked. The slope note appears
                    ' only when PrimaryValue lies strictly above the Y of the first right-surface
                    ' point: 2.0 against 1.5 adds it, while equal values do not.
                    If ShapeType = 0 Then
                        Select Case wallTypes(0)
                            Case 1, BinaryResources.GetInt(19)
                                If Me.Walls(0).Stages(numStage).WaterData.PrimaryValue > Me.Walls(0).Stages(numStage).RightSurface(0).Y Then
                                    sout.Add("x-z: 開挖邊坡")
                                End If
                        End Select
                    End If
                    sout.Add("連續壁參數-壁體" & GetWallString(0, myRetainingWalls))
                    ' Walls flagged by UseRT_Wall get only their parameter line; the type and
                    ' class lines are left out.
                    If Not UseRT_Wall(0) Then
                        sout.Add("連續壁-類型" & wallTypeDescription(0))
                        sout.Add("連續壁-類別代號" & wallTypeIndex(0))
                    End If
                    Dim supportDescription1 As List(Of String) = GetSupportMethodDescription()
                    sout.AddRange(supportDescription1)
                ' Two walls. The four branches are tried in order, so a section that is tiered and
                ' also qualifies as dead man or bin is described only as tiered.
                Case 1
                    If IsTieredExcavation() = True Then
                        sout.Add("連續壁數量: " & numWall + 1 & "包含土釘與輔助支承")
                        ' Tiered depth is the sum of both walls' excavation maxima; for example,
                        ' 4.2 + 3.1 gives 7.3.
                        Dim maxL As Double = GetExcavationMax(1) + GetExcavationMax(0)
                        sout.Add("開挖深度: " & Math.Round(maxL, 3) & " " & ProjectInfo.pan)
                        Dim dMax As Double = GetMaxWallL(1)
                        ' Wall 0 is reported as the second excavation area and wall 1 as the
                        ' first.
                        sout.Add("連續壁-第二開挖區深度: " & Math.Round(GetMaxWallL(0), 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁-第二開挖區頂部坐標: " & Math.Round(Me.Walls(0).MyWall.X, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁-第一開挖區深度: " & Math.Round(GetMaxWallL(1), 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁-第一開挖區頂部坐標: " & Math.Round(Me.Walls(1).MyWall.X, 3) & " " & ProjectInfo.pan)
                    ElseIf IsDeadManWall() = True Then
                        sout.Add("存在單撐坡板")
                        ' In the dead-man case the excavation depth is taken from wall 1, and the
                        ' wall lengths are listed with wall 1 first.
                        sout.Add("開挖深度: " & Math.Round(GetExcavationMax(1), 3) & " " & ProjectInfo.pan)
                        Dim maxL As Double = GetMaxWallL(1)
                        sout.Add("連續壁(緩坡側)深度: " & Math.Round(maxL, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁(緩坡側)X坐標: " & Math.Round(Me.Walls(1).MyWall.X, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁(開挖區)深度: " & Math.Round(GetMaxWallL(0), 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁(開挖區)X坐標: " & Math.Round(Me.Walls(0).MyWall.X, 3) & " " & ProjectInfo.pan)
                    ElseIf IsBinType() = True Then
                        sout.Add("箱型開挖")
                        Dim maxL As Double = GetExcavationMax(0)
                        Dim dMax As Double = GetMaxWallL(0)
                        sout.Add("開挖深度: " & Math.Round(maxL, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁深度: " & Math.Round(dMax, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁頂部坐標: " & Me.Walls(0).MyWall.Top & " " & ProjectInfo.pan)

                        ' The bin block repeats the same three labels for wall 1, so the two walls
                        ' are told apart only by their order.
                        maxL = GetExcavationMax(1)
                        dMax = GetMaxWallL(1)
                        sout.Add("開挖深度: " & Math.Round(maxL, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁深度: " & Math.Round(dMax, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁頂部坐標: " & Me.Walls(1).MyWall.Top & " " & ProjectInfo.pan)
                    Else
                        Dim supportD2 As List(Of String) = GetSupportMethodDescription()
                        sout.AddRange(supportD2)
                        Dim maxL As Double = GetExcavationMax(0)
                        Dim dMax As Double = GetMaxWallL(0)
                        sout.Add("開挖深度: " & Math.Round(maxL, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁深度: " & Math.Round(dMax, 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁頂部坐標: " & Me.Walls(0).MyWall.Top & " " & ProjectInfo.pan)
                        sout.Add("左連續壁X坐標: " & Math.Round(Me.Walls(0).MyWall.X, 3) & " " & ProjectInfo.pan)
                        sout.Add("右連續壁X坐標: " & Math.Round(Me.Walls(1).MyWall.X, 3) & " " & ProjectInfo.pan)
                        ' Horizontal gap from the first right-surface point of wall 0 at numStage
                        ' to wall 1; for example, 12.0 - 2.5 gives 9.5.
                        sout.Add("截距(主動土壓測試用): " & Math.Round(Me.Walls(1).MyWall.X - Me.Walls(0).Stages(numStage).RightSurface(0).X, 3) & " " & ProjectInfo.pan)
                    End If
                    ' From here on, every two-wall section gets the same lines, whichever branch
                    ' ran above.
                    sout.Add("連續壁數量: " & numWall + 1)
                    ' The first-stage bottom reads Stages(0).Z alone. The second-stage line below
                    ' instead takes the lower of Z and PrimaryValue for wall 1 at numStage.
                    sout.Add("第一階段開挖面底部坐標: " & Me.Walls(0).Stages(0).WaterData.Z & " " & ProjectInfo.pan)
                    For i = 0 To numWall
                        sout.Add("Wall " & i + 1 & " Top location: " & Me.Walls(i).MyWall.Top & " " & ProjectInfo.pan)
                    Next
                    sout.Add("第二階段開挖面底部坐標: " & Math.Min(Me.Walls(1).Stages(numStage).WaterData.Z, Me.Walls(1).Stages(numStage).WaterData.PrimaryValue) & " " & ProjectInfo.pan)
                    For i = 0 To numWall
                        sout.Add("連續壁" & i + 1)
                        sout.Add("連續壁參數-壁體" & GetWallString(i, myRetainingWalls))
                        If UseRT_Wall(i) = False Then
                            sout.Add("連續壁-類型" & wallTypeDescription(i))
                            sout.Add("連續壁-類別代號" & wallTypeIndex(i))
                            sout.Add("連續壁-說明" & WallTypeCatalog.WallTypeClass.GetTypeDescription(wallTypeIndex(i)))
                        End If

                    Next
                ' Three or more walls. A negative numWall also lands here, and every loop from 0
                ' To numWall then runs zero times.
                Case Else
                    If IsTieredExcavation() = True Then
                        sout.Add("連續壁數量: " & numWall + 1 & "包含土釘與輔助支承")
                    End If
                    Dim supportD3 As List(Of String) = GetSupportMethodDescription()
                    sout.AddRange(supportD3)
                    For i = 0 To numWall
                        sout.Add("Wall " & i + 1 & " Top location: " & Me.Walls(i).MyWall.Top & " " & ProjectInfo.pan)
                        ' This line carries the wall's maximum length from GetMaxWallL, rounded
                        ' like the X coordinate.
                        sout.Add("" & i + 1 & " Top location: " & Math.Round(GetMaxWallL(i), 3) & " " & ProjectInfo.pan)
                        sout.Add("連續壁X坐標: " & Math.Round(Me.Walls(i).MyWall.X, 3) & " " & ProjectInfo.pan)
                    Next
                    For i = 0 To numWall
                        sout.Add("連續壁" & i + 1)
                        sout.Add("連續壁參數-壁體" & GetWallString(i, myRetainingWalls))
                        If UseRT_Wall(i) = False Then
                            sout.Add("連續壁-類型" & wallTypeDescription(i))
                            sout.Add("連續壁-類別代號" & wallTypeIndex(i))
                            sout.Add("連續壁-說明" & WallTypeCatalog.WallTypeClass.GetTypeDescription(wallTypeIndex(i)))
                        End If

                    Next
            End Select
            ' ip counts every item, including those with no active stage, so the printed number
            ' always matches the item's position in Supports2.
            If Me.Supports2.Count > 0 Then
                Dim ip As Integer = 0
                sout.Add("邊坡訓練層")
                For Each item In Me.Supports2
                    ip = ip + 1
                    Dim sd As Integer = item.ReturnFirstActiveStage
                    Dim so As String = ""
                    ' A negative first-active stage adds no lines for the item.
                    If sd < 0 Then
                    Else
                        Dim ForceSTring As String = item.ReturnDeactivatedAfterInteger(sd)
                        so = "邊坡訓練系統" & ip & ": 第 " & sd & ForceSTring
                        sout.Add(so)
                        so = "邊坡訓練系統" & ip & ": " & item.GetDetailedDescription(myRetainingWalls, True)
                        sout.Add(so)
                    End If

                Next

                ' The separator closes the block and is added only when at least one item exists.
                sout.Add("-----------------------------")
            End If
            If Me.DistributedLoads.Count > 0 Then
                sout.Add("已啟用群錨系統輸入")
            End If

            Return sout
        End Function

    End Class

End Module
