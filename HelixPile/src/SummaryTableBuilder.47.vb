Partial Module SummaryTableBuilder
    Partial Public Class DesignSection
#Region "Objects"
        ''' <summary>
        ''' Array of wall designs declared alongside the Walls list that the methods below index and
        ''' edit.
        ''' </summary>
        Public Walls2() As WallDesign.Wall
#End Region
        ''' <summary>
        ''' changeCode picks the edit: -1 the left surface, BinaryResources.GetInt(0) the right
        ''' surface, 0 both sides, and BinaryResources.GetInt(3) a move of the whole model instead
        ''' of a surface edit. wallIndex 0 addresses the wall at BinaryResources.GetInt(1), and
        ''' other walls are handled only when wallIndex exceeds BinaryResources.GetInt(1). All
        ''' errors are swallowed.
        ''' </summary>
        Public Sub SetLevelSurface(ByRef elevation As Double, ByVal changeCode As Integer, ByRef wallIndex As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef project As CountryLookup.ProjectModel)
            Try
                Dim point As Integer
                Dim stage As Integer
                Dim message As String
                Dim level As Double
                If wallIndex = 0 Then
                    ' Codes -1 and BinaryResources.GetInt(0) are applied here only when that
                    ' wall's stage at BinaryResources.GetInt(1) has a right surface.
                    If Me.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).RightSurface IsNot Nothing Then
                        level = Me.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                        If changeCode = -1 Then
                            ' Every stage in the range gets each left-surface point, from index
                            ' BinaryResources.GetInt(1) upward, set to the elevation.
                            For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                                For point = BinaryResources.GetInt(1) To Me.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    Me.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface(point).Y = elevation
                                Next
                            Next
                        End If
                        If changeCode = BinaryResources.GetInt(0) Then
                            For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                                For point = BinaryResources.GetInt(1) To Me.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    Me.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface(point).Y = elevation
                                    ' When there is more than one wall, the other wall's left
                                    ' surface at the same point indexes gets the same elevation.
                                    ' This relies on that surface having at least as many points.
                                    If GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                                        Me.Walls(BinaryResources.GetInt(0)).Stages(stage).LeftSurface(point).Y = elevation
                                    End If
                                Next
                            Next
                        End If
                    End If
                    ' Code 0 sets both sides. Unlike the codes above, it is not guarded by the
                    ' first right-surface check, but each stage's right surface is checked before
                    ' use.
                    If changeCode = 0 Then
                        For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                            For point = BinaryResources.GetInt(1) To Me.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                Me.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface(point).Y = elevation
                            Next
                        Next
                        For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                            If Me.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface IsNot Nothing Then
                                For point = BinaryResources.GetInt(1) To Me.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    Me.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface(point).Y = elevation
                                    If GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                                        Me.Walls(BinaryResources.GetInt(0)).Stages(stage).LeftSurface(point).Y = elevation
                                    End If
                                Next
                            End If
                        Next
                    End If
                    ' For the move code, the difference between the requested elevation and the
                    ' wall top is shown in a message box. When the answer equals
                    ' BinaryResources.GetInt(0), everything is moved through Move_All. The answer
                    ' is stored in firstStage, which is ByRef, so the caller's variable changes.
                    If changeCode = BinaryResources.GetInt(3) Then
                        level = Me.Walls(BinaryResources.GetInt(1)).MyWall.Top
                        If elevation <> level Then
                            ' The difference is rounded to BinaryResources.GetInt(3) decimals. An
                            ' elevation of 12.5 with a top of 10 reports 2.5.
                            message = TextDecoder.Decode("", 62223) + CStr(Math.Round(elevation - level, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60655)
                            message = message + TextDecoder.Decode("", 61135)
                            firstStage = MsgBox(message, BinaryResources.GetInt(0), TextDecoder.Decode("", 58000))
                            If firstStage = BinaryResources.GetInt(0) Then
                                ' Move_All receives BinaryResources.GetDouble(8) and the vertical
                                ' difference as its first two values.
                                Move_All(BinaryResources.GetDouble(8), elevation - level, Me, False, False, False, False, False, False, False, False)
                            End If
                        End If
                    End If
                ElseIf wallIndex > BinaryResources.GetInt(1) Then
                    ' For these walls the same codes act on the addressed wall alone, with no
                    ' copying onto another wall.
                    level = Me.Walls(wallIndex).Stages(stage).RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                    If changeCode = -1 Then
                        For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                            For point = BinaryResources.GetInt(1) To Me.Walls(wallIndex).Stages(stage).LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                Me.Walls(wallIndex).Stages(stage).LeftSurface(point).Y = elevation
                            Next
                        Next
                    End If
                    If changeCode = BinaryResources.GetInt(0) Then
                        For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                            If Me.Walls(wallIndex).Stages(stage).RightSurface IsNot Nothing Then
                                For point = BinaryResources.GetInt(1) To Me.Walls(wallIndex).Stages(stage).RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    Me.Walls(wallIndex).Stages(stage).RightSurface(point).Y = elevation
                                Next
                            End If
                        Next
                    End If
                    If changeCode = 0 Then
                        For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                            For point = BinaryResources.GetInt(1) To Me.Walls(wallIndex).Stages(stage).LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                Me.Walls(wallIndex).Stages(stage).LeftSurface(point).Y = elevation
                            Next
                        Next
                        For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                            If Me.Walls(wallIndex).Stages(stage).RightSurface IsNot Nothing Then
                                For point = BinaryResources.GetInt(1) To Me.Walls(wallIndex).Stages(stage).RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    Me.Walls(wallIndex).Stages(stage).RightSurface(point).Y = elevation
                                Next
                            End If
                        Next
                    End If
                    If changeCode = BinaryResources.GetInt(3) Then
                        ' In this branch the reference top is the wall at
                        ' BinaryResources.GetInt(0), not the one named by wallIndex.
                        level = Me.Walls(BinaryResources.GetInt(0)).MyWall.Top
                        If elevation <> level Then
                            message = TextDecoder.Decode("", 62223) + CStr(Math.Round(elevation - level, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60655)
                            message = message + TextDecoder.Decode("", 61135)
                            firstStage = MsgBox(message, BinaryResources.GetInt(0), TextDecoder.Decode("", 58000))
                            If firstStage = BinaryResources.GetInt(0) Then
                                Move_All(BinaryResources.GetDouble(8), elevation - level, Me, False, False, False, False, False, False, False, False)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Applies the single-stage bench to each stage of the given wall, from firstStage to
        ''' lastStage.
        ''' </summary>
        Public Sub SetBenchSurface(ByRef bottomElevation As Double, ByRef topElevation As Double, ByVal side As Integer, ByRef slopeAngle As Double, ByRef wallIndex As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer)
            Dim stage As Integer
            For stage = firstStage To lastStage Step BinaryResources.GetInt(0)
                SetBenchSurface(bottomElevation, topElevation, side, slopeAngle, Me.Walls(wallIndex).Stages(stage))
            Next
        End Sub
        Public Sub SetBenchSurface(ByRef bottomElevation As Double, ByRef topElevation As Double, ByVal side As Integer, ByRef slopeAngle As Double, ByRef stage As StageListHelpers.StageSettings)
            Dim offset As Double, edgeX As Double
            ' Horizontal run of the slope: the rise divided by the tangent of the angle, taken
            ' positive. Bottom 4, top 10 and 45° give 6. An angle of 0 makes the tangent 0 and the
            ' run infinite.
            offset = (topElevation - bottomElevation) / Math.Abs(Math.Tan(GeometryHelpers.ToRadians(slopeAngle)))
            ' A side at or below BinaryResources.GetInt(1) reshapes the left surface; any other
            ' value reshapes the right one.
            If side <= BinaryResources.GetInt(1) Then
                ' The X of the old last point is read before ReDim Preserve resizes the array to
                ' upper bound BinaryResources.GetInt(2) - 1, since that point may be dropped. The
                ' bench's wall-side point is placed at that X and its upper point offset to the
                ' left.
                edgeX = stage.LeftSurface(stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                ReDim Preserve stage.LeftSurface(BinaryResources.GetInt(2) - 1)
                stage.LeftSurface(BinaryResources.GetInt(3)).Y = bottomElevation
                stage.LeftSurface(BinaryResources.GetInt(3)).X = edgeX
                stage.LeftSurface(BinaryResources.GetInt(0)).X = stage.LeftSurface(BinaryResources.GetInt(3)).X - offset
                stage.LeftSurface(BinaryResources.GetInt(0)).Y = topElevation
                stage.LeftSurface(BinaryResources.GetInt(3)).Y = topElevation
            Else
                ' Same idea for the right surface. The far-end X is saved before resizing and
                ' restored on the point at BinaryResources.GetInt(3). The point at
                ' BinaryResources.GetInt(0) sits offset to the right of the point at
                ' BinaryResources.GetInt(1), at the top elevation.
                Dim lastX As Double = stage.RightSurface(stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                ReDim Preserve stage.RightSurface(BinaryResources.GetInt(2) - 1)
                stage.RightSurface(BinaryResources.GetInt(1)).Y = bottomElevation
                stage.RightSurface(BinaryResources.GetInt(0)).X = stage.RightSurface(BinaryResources.GetInt(1)).X + offset
                stage.RightSurface(BinaryResources.GetInt(0)).Y = topElevation
                stage.RightSurface(BinaryResources.GetInt(3)).Y = topElevation
                stage.RightSurface(BinaryResources.GetInt(3)).X = lastX
            End If
        End Sub
        ''' <summary>
        ''' Sets Y on every point from index BinaryResources.GetInt(1) to the end. A Nothing array
        ''' is left alone.
        ''' </summary>
        Public Sub SetDpointArrayY(ByRef points() As GraphDrawing2.DataPoint, ByRef value As Double)
            Dim index As Integer
            If points Is Nothing = False Then
                For index = BinaryResources.GetInt(1) To points.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    points(index).Y = value
                Next
            End If
        End Sub
        ''' <summary>
        ''' Order matters: the second wall is removed from Walls and its related items cleared, then
        ''' results are reset. Only after that is the project's right edge re-read from the last
        ''' right-surface point of the remaining wall and copied into Geometry. A failure in that
        ''' last step leaves the edge unchanged.
        ''' </summary>
        Public Sub Remove2ndWall(ByRef wallIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Me.UseRightWall = CBool(BinaryResources.GetInt(1))
            Me.Walls.RemoveAt(BinaryResources.GetInt(0))
            RemoveSecondWallItems(Me, wallIndex, project)
            ResetCalculatedDesignSection(Me, CBool(BinaryResources.GetInt(1)))
            Try
                ProjectInfo.Right = Me.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).RightSurface(Me.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                Me.Geometry = ProjectInfo
            Catch ex As Exception
            End Try
        End Sub
        Public Sub ExamineWallSurchargeLocations(ByRef project As CountryLookup.ProjectModel)
            Dim index As Integer
            ' Each surcharge in the list is repositioned in turn by the single-surcharge overload.
            If Surcharges.Count <> 0 Then
                For index = BinaryResources.GetInt(1) To Surcharges.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ExamineWallSurchargeLocations(Surcharges(index), project)
                Next
            End If
        End Sub
        Public Sub ExamineWallSurchargeLocations(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef project As CountryLookup.ProjectModel)
            Dim load As Double, wallLeft As Double, wallRight As Double, stage As Integer
            ' Only surcharges flagged as on a wall are moved. load sums GetStageX at two positions
            ' over every stage where the surcharge is active.
            If surcharge.IsOnWall Then
                For stage = BinaryResources.GetInt(1) To surcharge.Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If surcharge.IsActive(stage) Then
                        load += surcharge.GetStageX(BinaryResources.GetInt(1), stage)
                        load += surcharge.GetStageX(BinaryResources.GetInt(0), stage)
                    End If
                Next stage
                wallLeft = Me.Walls(surcharge.WallIndex).MyWall.X
                wallRight = Me.Walls(surcharge.WallIndex).MyWall.X + CallByName(GetWallSection(surcharge.WallIndex, project), TextDecoder.Decode("", 63712), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {})
                ' Walls with UseRT_Wall set are left untouched. Otherwise load is compared with
                ' BinaryResources.GetDouble(8): below it, both X values go to the wall's right
                ' face (X plus the section property read by name through CallByName); otherwise
                ' they go to its left face X.
                If Me.Walls(surcharge.WallIndex).MyWall.UseRT_Wall = False Then
                    If load < BinaryResources.GetDouble(8) Then
                        surcharge.X1 = wallRight
                        surcharge.X2 = wallRight
                    Else
                        surcharge.X1 = wallLeft
                        surcharge.X2 = wallLeft
                    End If
                    ' For an inclined wall, X2 is shifted by the difference between the two Z
                    ' values times the cosine of BetaWall. A difference of 3 at 30° adds about
                    ' 2.6.
                    If Me.Walls(surcharge.WallIndex).MyWall.WallIsInclined Then
                        surcharge.X2 += (surcharge.GetZ(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) - surcharge.GetZ(BinaryResources.GetInt(0), BinaryResources.GetInt(1))) * Math.Cos(GeometryHelpers.ToRadians(Me.Walls(surcharge.WallIndex).MyWall.BetaWall))
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' The section's model must reach below the lowest bottom of every wall: where a wall goes
        ''' deeper than the model bottom, the bottom (ProjectInfo and Geometry) is moved below it by
        ''' the buffer the CPT depth check of the main window uses.
        ''' </summary>
        Public Sub ExamineWallBottomAndModelDimensions(ByRef project As CountryLookup.ProjectModel)
            ' The bottom only ever moves down. The deepest active bottom over walls 0 through
            ' GetNumberOfWalls() is compared with the current bottom, and the model changes only
            ' when a wall reaches lower.
            Dim lowestBottom As Double = ProjectInfo.Bottom
            For wallIndex As Integer = 0 To GetNumberOfWalls()
                lowestBottom = Math.Min(lowestBottom, ReturnActiveWallBottom(wallIndex))
            Next
            If lowestBottom < ProjectInfo.Bottom Then
                ' The buffer is ToMétric(8), or ToMétric(2) when the unit system value is above 1.
                Dim AutoBuffer As Double = ToMétric(8)
                If project.GeneralInfo.UnitSystem > 1 Then
                    AutoBuffer = ToMétric(2)
                End If
                ' Rounded to a whole unit with Math.Round's default banker's rounding. A wall
                ' bottom of -23.4 with a buffer of 2.4 gives -25.8, stored as -26.
                ProjectInfo.Bottom = Math.Round(lowestBottom - AutoBuffer, 0)
                Geometry.Bottom = ProjectInfo.Bottom
            End If
        End Sub
        Public Sub ExamineSupportAndWallElementLengths(ByVal checkWallTypes As Boolean, ByRef project As CountryLookup.ProjectModel)
            Dim index As Integer
            ' With checkWallTypes set, the method exits unless the wall type matches. A
            ' single-wall section needs the first wall's type to be 0; with a right wall, at least
            ' one of the two must have type BinaryResources.GetInt(1).
            If checkWallTypes Then
                If Me.UseRightWall = False Then
                    If Me.Walls(BinaryResources.GetInt(1)).MyWall.WallType <> 0 Then
                        Exit Sub
                    End If
                Else
                    If Me.Walls(BinaryResources.GetInt(1)).MyWall.WallType <> BinaryResources.GetInt(1) And Me.Walls(BinaryResources.GetInt(0)).MyWall.WallType <> BinaryResources.GetInt(1) Then
                        Exit Sub
                    End If
                End If
            End If
            ' Each anchor re-checks its position against its own wall's section, the project's
            ' walls and that wall's data.
            If Me.Anchors.Count <> 0 Then
                For index = BinaryResources.GetInt(1) To Me.Anchors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Me.Anchors(index).ExaminePosition(GetWallSection(Me.Anchors(index).WallIndex, project), project.Walls, MyWall(Me.Anchors(index).WallIndex), project.GeneralInfo)
                Next
            End If
            ' Support lengths are rechecked against the stages of the wall at
            ' BinaryResources.GetInt(1) only.
            If Me.Supports2.Count <> 0 Then
                StageArrayUtils.Recheck_SupportLengths(Me.Supports2, Me.Walls(BinaryResources.GetInt(1)).Stages, ProjectInfo, Me, project)
            End If
        End Sub
        Public Sub AdjustSlopeSearchCenterForLowestSupport(ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef stage As Integer, ByRef centerX As Double, ByRef lowestElevation As Double)
            Dim wallIndex As Integer
            Dim supports As New List(Of Integer)
            ' Only the search methods numbered BinaryResources.GetInt(15) and
            ' BinaryResources.GetInt(16) are adjusted. Any other setting leaves centerX and
            ' lowestElevation untouched.
            If settings.CenterSearchMethod = BinaryResources.GetInt(15) Or settings.CenterSearchMethod = BinaryResources.GetInt(16) Then
                ' wallIndex starts at 0 and switches to the other wall only for method
                ' BinaryResources.GetInt(16) when a right wall exists.
                If Me.UseRightWall = True And settings.CenterSearchMethod = BinaryResources.GetInt(16) Then wallIndex = BinaryResources.GetInt(0)
                ' Takes the active supports at the stage, with both flags built from
                ' BinaryResources.GetInt(1). lowestElevation becomes the lowest of them, and an
                ' empty list changes nothing.
                supports = ListOfSupportsAtWall(wallIndex, stage, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                If supports.Count <> 0 Then
                    lowestElevation = ListOfSupportsGetLowestEL(supports)
                    ' The centre X is the right-surface point at BinaryResources.GetInt(1) when
                    ' DR_Side is at or below BinaryResources.GetInt(1); otherwise it is the wall's
                    ' own X.
                    If wallIndex = 0 Then
                        If Me.Walls(BinaryResources.GetInt(1)).Stages(stage).DR_Side <= BinaryResources.GetInt(1) Then
                            centerX = Me.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface(BinaryResources.GetInt(1)).X
                        Else
                            centerX = Me.Walls(BinaryResources.GetInt(1)).MyWall.X
                        End If
                    ElseIf wallIndex = BinaryResources.GetInt(0) Then
                        If Me.Walls(BinaryResources.GetInt(0)).Stages(stage).DR_Side <= BinaryResources.GetInt(1) Then
                            centerX = Me.Walls(BinaryResources.GetInt(0)).Stages(stage).RightSurface(BinaryResources.GetInt(1)).X
                        Else
                            centerX = Me.Walls(BinaryResources.GetInt(0)).MyWall.X
                        End If
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Shifts each point's Y by offset, from index BinaryResources.GetInt(1) on. A Nothing
        ''' array raises inside the Try and is ignored.
        ''' </summary>
        Public Sub MoveSurfaceEL(ByRef points() As GraphDrawing2.DataPoint, ByRef offset As Double)
            Dim index As Integer
            Try
                For index = BinaryResources.GetInt(1) To points.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    points(index).Y += offset
                Next
            Catch ex As Exception
            End Try
        End Sub
        Public Sub SetStageWallActivations()
            Dim index As Integer, count As Integer = GetNumberOfStages()
            Dim found As Boolean
            Dim wall As Integer
            ' First pass: each wall's stage gets its activity flag. Active stages take their top
            ' and bottom from the wall and any active anchors. Inactive stages get their result
            ' fields set to BinaryResources.GetDouble(88) and the full wall extent, from Top down
            ' by L.
            For wall = BinaryResources.GetInt(1) To GetNumberOfWalls() Step BinaryResources.GetInt(0)
                For index = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                    Me.Walls(wall).Stages(index).WallActive = WallIsActive(index, wall)
                    If Me.Walls(wall).Stages(index).WallActive Then
                        Me.Walls(wall).Stages(index).WallBottomActive = ReturnActiveWallBottom(Me.Walls(wall).MyWall, index, wall, found)
                        Me.Walls(wall).Stages(index).WallTopActive = ReturnActiveWallTop(Me.Walls(wall).MyWall, index, wall, found)
                    Else
                        Me.Walls(wall).Stages(index).ResultBm = BinaryResources.GetDouble(88)
                        Me.Walls(wall).Stages(index).ResultBu = BinaryResources.GetDouble(88)
                        Me.Walls(wall).Stages(index).ResultBt = BinaryResources.GetDouble(88)
                        Me.Walls(wall).Stages(index).ResultBq = BinaryResources.GetDouble(88)
                        Me.Walls(wall).Stages(index).ResultBn = BinaryResources.GetDouble(88)
                        Me.Walls(wall).Stages(index).FS_BasalStability = BinaryResources.GetDouble(88)
                        ' For example, a top of 2 and an L of 12 give a bottom of -10.
                        Me.Walls(wall).Stages(index).WallBottomActive = Me.Walls(wall).MyWall.Top - Me.Walls(wall).MyWall.L
                        Me.Walls(wall).Stages(index).WallTopActive = Me.Walls(wall).MyWall.Top
                    End If
                Next index
            Next wall

            ' Second pass: supports of three types whose WallIndex exceeds WallIndexEnd, under the
            ' extra WallIndexEnd test, get their ends swapped. Their base offset moves to the new
            ' start wall's X and the angle is set from BinaryResources.GetDouble(90). Any error
            ' ends this pass silently.
            Try
                If Me.Supports2.Count = 0 Then Exit Sub
                count = Me.Supports2.Count - BinaryResources.GetInt(0)
                For index = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                    If Me.Supports2(index).Type = BinaryResources.GetInt(1) Or Me.Supports2(index).Type = BinaryResources.GetInt(0) Or Me.Supports2(index).Type = BinaryResources.GetInt(2) Then
                        If Me.Supports2(index).WallIndex > Me.Supports2(index).WallIndexEnd And If(Me.Supports2(index).WallIndexEnd < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                            GeometryHelpers.SwapValues(Me.Supports2(index).WallIndexEnd, Me.Supports2(index).WallIndex)
                            Me.Supports2(index).BaseOffset = Me.Walls(Me.Supports2(index).WallIndex).MyWall.X
                            Me.Supports2(index).Angle = BinaryResources.GetDouble(90)
                        End If
                    End If
                Next index
            Catch ex As Exception
            End Try
        End Sub
        Public Function WallIsActive(ByRef stage As Integer, ByVal wall As Integer) As Boolean
            Dim index As Integer
            ' The result starts from WallInstalled for the stage. Only when that is False are
            ' anchors scanned; the first anchor on this wall active at the stage overrides the
            ' value and stops the scan. An exception, such as a stage outside the list, returns
            ' the value reached so far.
            WallIsActive = CBool(BinaryResources.GetInt(1))
            Try
                WallIsActive = Me.Walls(wall).Stages(stage).WallInstalled
                If WallIsActive = False Then
                    If Me.Anchors.Count <> 0 Then
                        For index = BinaryResources.GetInt(1) To Me.Anchors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If Me.Anchors(index).WallIndex = wall Then
                                If Me.Anchors(index).IsActive(stage) = True Then WallIsActive = CBool(BinaryResources.GetInt(0)) : Exit For
                            End If
                        Next index
                    End If
                End If
            Catch ex As Exception
            End Try
        End Function
        Public Function WallIsActiveAtAnyStage(ByVal wall As Integer) As Boolean
            Dim stage As Integer
            ' Stops at the first stage where WallIsActive is True. The range ends at
            ' GetNumberOfStages() inclusive.
            For stage = BinaryResources.GetInt(1) To GetNumberOfStages() Step BinaryResources.GetInt(0)
                If WallIsActive(stage, wall) = True Then Return CBool(BinaryResources.GetInt(0))
            Next stage
            Return CBool(BinaryResources.GetInt(1))
        End Function
        Public Function FirstStageWallActive(ByRef wall As Integer) As Integer
            Dim stage As Integer
            ' Returns the wall's first active stage. The fallback when none is active is
            ' BinaryResources.GetInt(1), which a caller cannot tell apart from a real stage with
            ' that index.
            For stage = BinaryResources.GetInt(1) To Me.Walls(wall).Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If WallIsActive(stage, wall) = True Then Return stage
            Next stage
            Return BinaryResources.GetInt(1)
        End Function
        Public Sub PassAnyWallActiveState(ByRef stage As Integer)
            Dim wall As Integer
            ' Refreshes WallActive for one stage across every wall, without touching tops or
            ' bottoms.
            For wall = BinaryResources.GetInt(1) To Me.Walls.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Me.Walls(wall).Stages(stage).WallActive = WallIsActive(stage, wall)
            Next wall
        End Sub
        Public Function ReturnActiveWallBottom(ByRef wallIndex As Integer) As Double
            Dim stage As Integer, bottom As Double
            Dim found As Boolean
            ' Minimum bottom over all stages where the wall or one of its anchors is active,
            ' starting from BinaryResources.GetDouble(485).
            ReturnActiveWallBottom = BinaryResources.GetDouble(485)
            For stage = BinaryResources.GetInt(1) To GetNumberOfStages() Step BinaryResources.GetInt(0)
                found = CBool(BinaryResources.GetInt(1))
                bottom = ReturnActiveWallBottom(Me.Walls(wallIndex).MyWall, stage, wallIndex, found)
                If found Then
                    ReturnActiveWallBottom = Math.Min(bottom, ReturnActiveWallBottom)
                End If
            Next stage
            ' found holds only the result of the last stage checked, so the fallback to Top minus
            ' L depends on the final stage alone.
            If found = False Then ReturnActiveWallBottom = Me.Walls(wallIndex).MyWall.Top - Me.Walls(wallIndex).MyWall.L
        End Function
        Public Function ReturnActiveWallBottom(ByRef wall As WallAnalysis.RetainingWall, ByRef stage As Integer, ByRef wallIndex As Integer, ByRef found As Boolean) As Double
            Dim index As Integer, angle As Double
            ' found is reset on each call. It is set once the wall is installed at the stage or an
            ' active anchor of this wall is met.
            found = CBool(BinaryResources.GetInt(1))
            ReturnActiveWallBottom = BinaryResources.GetDouble(485)
            Try
                If Me.Walls(wallIndex).Stages(stage).WallInstalled = True Then
                    ' For a vertical wall the bottom is Top minus L, with L replaced by the
                    ' tie-rod wall height for RT walls. An inclined wall projects its length: Top
                    ' 0, L 10 and BetaWall 20° give about -9.40.
                    If Not (Me.Walls(wallIndex).MyWall.WallIsInclined) Then
                        If wall.UseRT_Wall Then wall.L = Me.Walls(wallIndex).TieRods.WallHeight
                        ReturnActiveWallBottom = wall.Top - wall.L
                    Else
                        angle = GeometryHelpers.ToRadians(wall.BetaWall)
                        ReturnActiveWallBottom = wall.Top - wall.L * Math.Cos(angle)
                        If wall.UseRT_Wall Then
                            If wall.BetaWall < BinaryResources.GetDouble(8) Then
                                ReturnActiveWallBottom += Me.Walls(wallIndex).TieRods.ReturnWallBase(angle) * Math.Sin(angle) - BinaryResources.GetDouble(240)
                            End If
                            ' For inclined RT walls the bottom is finally the lowest tie-rod node
                            ' Y. When the tie-rod type equals BinaryResources.GetInt(24) and
                            ' UserHasKey is set, the node at BinaryResources.GetInt(1) is used
                            ' instead.
                            ReturnActiveWallBottom = GeometryHelpers.Array_FindMin(Me.Walls(wallIndex).TieRods.NodeY)
                            If Me.Walls(wallIndex).TieRods.Type = BinaryResources.GetInt(24) Then
                                If Me.Walls(wallIndex).TieRods.UserHasKey Then
                                    ReturnActiveWallBottom = Me.Walls(wallIndex).TieRods.NodeY(BinaryResources.GetInt(1))
                                End If
                            End If
                        End If
                    End If
                    found = CBool(BinaryResources.GetInt(0))
                End If
            Catch ex As Exception
            End Try
            ' Anchors are checked in a separate Try, so a failure in the wall part does not stop
            ' active anchors on this wall from lowering the bottom to their own Bottom.
            Try
                If Me.Anchors.Count <> 0 Then
                    For index = BinaryResources.GetInt(1) To Me.Anchors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If Me.Anchors(index).IsActive(stage) And Me.Anchors(index).WallIndex = wallIndex Then
                            ReturnActiveWallBottom = Math.Min(ReturnActiveWallBottom, Me.Anchors(index).Bottom)
                            found = CBool(BinaryResources.GetInt(0))
                        End If
                    Next index
                End If
            Catch ex As Exception
            End Try
        End Function
        Public Function ReturnActiveWallTop(ByRef wall As WallAnalysis.RetainingWall, ByRef stage As Integer, ByRef wallIndex As Integer, ByRef found As Boolean) As Double
            Dim index As Integer
            found = CBool(BinaryResources.GetInt(1))
            ' Mirrors ReturnActiveWallBottom: starts from BinaryResources.GetDouble(243) and takes
            ' the wall top when installed. Active anchors on this wall then raise it to the
            ' highest anchor Top.
            ReturnActiveWallTop = BinaryResources.GetDouble(243)
            Try
                If Me.Walls(wallIndex).Stages(stage).WallInstalled = True Then
                    ReturnActiveWallTop = wall.Top
                    found = CBool(BinaryResources.GetInt(0))
                End If
            Catch ex As Exception
            End Try
            Try
                If Me.Anchors.Count <> 0 Then
                    For index = BinaryResources.GetInt(1) To Me.Anchors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If Me.Anchors(index).IsActive(stage) And Me.Anchors(index).WallIndex = wallIndex Then
                            ReturnActiveWallTop = Math.Max(ReturnActiveWallTop, Me.Anchors(index).Top)
                            found = CBool(BinaryResources.GetInt(0))
                        End If
                    Next index
                End If
            Catch ex As Exception
            End Try
        End Function
        Public Sub SetInclinedWallAngles()
            Dim wall As Integer
            ' Sets the inclined-wall values for every inclined wall except those of wall type
            ' BinaryResources.GetInt(18).
            For wall = BinaryResources.GetInt(1) To GetNumberOfWalls() Step BinaryResources.GetInt(0)
                If Me.Walls(wall).MyWall.WallType <> BinaryResources.GetInt(18) Then
                    If Me.Walls(wall).MyWall.WallIsInclined Then WallStressCalculator.Set_InclinedWallB(Me.Walls(wall).Settings, Me.Walls(wall).MyWall)
                End If
            Next
        End Sub
        Public Sub CalculateTipResistances(ByVal codeIndex As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef boring As BoringHelpers.Boring, ByRef project As CountryLookup.ProjectModel)
            Dim wall As Integer, stage As Integer
            ' One code set is reset once and then refilled per stage by Return_TempUserCode before
            ' each use.
            Dim codeSet As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(codeSet)
            For wall = BinaryResources.GetInt(1) To GetNumberOfWalls() Step BinaryResources.GetInt(0)
                For stage = BinaryResources.GetInt(1) To GetNumberOfStages() Step BinaryResources.GetInt(0)
                    ' Each stage's factor of safety is first reset to
                    ' BinaryResources.GetDouble(3). Stages that are not calculated, or whose wall
                    ' is inactive, keep that default.
                    Me.Walls(wall).Stages(stage).SoilSettings.FactorOfSafety = BinaryResources.GetDouble(3)
                    If Me.Walls(wall).Stages(stage).IsCalculated AndAlso WallIsActive(stage, wall) Then
                        Return_TempUserCode(stage, codeIndex, codeSet)
                        ' The side passed is BinaryResources.GetInt(1) minus the stage's DR_Side.
                        Me.Walls(wall).Stages(stage).SoilSettings.FactorOfSafety = Me.Walls(wall).Stages(stage).SoilSettings.ToeBaseWedgeFS(stage, Me.Walls(wall).Settings, Me.Walls(wall).Stages(stage), Me, CInt(BinaryResources.GetInt(1) - Me.Walls(wall).Stages(stage).DR_Side), codeSet, soils, boring, wall, project)
                    End If
                Next stage
            Next wall
        End Sub
        Public Function ReturnCriticalDS_FStipWedge() As Double
            ' Starts from BinaryResources.GetDouble(3). The first wall contributes its value
            ' through ReturnCriticalDS_FScircular, used only when above the
            ' BinaryResources.GetDouble(8) threshold.
            ReturnCriticalDS_FStipWedge = BinaryResources.GetDouble(3)
            Dim firstValue As Double = ReturnCriticalDS_FScircular(Me.Walls(BinaryResources.GetInt(1)).Stages), wallValue As Double
            Dim wall As Integer
            If firstValue > BinaryResources.GetDouble(8) Then ReturnCriticalDS_FStipWedge = firstValue
            If GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                ' Each further wall is compared with the first wall's value, not with the running
                ' result, so with several further walls the last one passing the threshold
                ' decides. For example, a first value of 1.8 and a wall value of 1.4, both
                ' passing, give 1.4.
                For wall = BinaryResources.GetInt(0) To GetNumberOfWalls() Step BinaryResources.GetInt(0)
                    wallValue = ReturnCriticalDS_FStipWedge(Me.Walls(wall).Stages)
                    If wallValue >= BinaryResources.GetDouble(8) Then
                        If firstValue >= BinaryResources.GetDouble(8) Then
                            ReturnCriticalDS_FStipWedge = Math.Min(firstValue, wallValue)
                        Else
                            ReturnCriticalDS_FStipWedge = wallValue
                        End If
                    End If
                Next wall
            End If
        End Function
        Public Function ReturnCriticalDS_FStipWedge(ByRef stage As Integer) As Double
            Dim leftValue As Double, rightValue As Double
            ' For one stage, the left wall's value is combined with the right wall's when
            ' UseRightWall is set. The result is the lower of the values that pass the threshold,
            ' or the only one that passes, else BinaryResources.GetDouble(3).
            ReturnCriticalDS_FStipWedge = BinaryResources.GetDouble(3)
            leftValue = ReturnCriticalDS_FStipWedge(Me.Walls(BinaryResources.GetInt(1)).Stages(stage))
            If leftValue > BinaryResources.GetDouble(8) Then ReturnCriticalDS_FStipWedge = leftValue
            If Me.UseRightWall Then
                rightValue = ReturnCriticalDS_FStipWedge(Me.Walls(BinaryResources.GetInt(0)).Stages(stage))
                If rightValue >= BinaryResources.GetDouble(8) Then
                    If leftValue >= BinaryResources.GetDouble(8) Then
                        ReturnCriticalDS_FStipWedge = Math.Min(leftValue, rightValue)
                    Else
                        ReturnCriticalDS_FStipWedge = rightValue
                    End If
                End If
            End If
        End Function
    End Class
End Module
