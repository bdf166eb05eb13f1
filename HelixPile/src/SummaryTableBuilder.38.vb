Partial Module SummaryTableBuilder

    Partial Public Class DesignSection
        ''' <summary>
        ''' A section with HasResults set is copied from its parent with the hastodo flag off during
        ''' a stage deletion.
        ''' </summary>
        Public HasResults As Boolean

        ''' <summary> Delete specific Stage data, according to an Array </summary>
        Public Sub DeleteStageDS(ByRef a() As DesignSection, ByRef b As Integer, ByRef c As Integer, ByRef d As Boolean, ByRef e As CountryLookup.ProjectModel)
            Dim arpath() As Integer
            Dim Iid As Integer
            SummaryTableBuilder.FindAllChildrenIndexes(arpath, b, e)
            Dim mom As Integer = MOD_DesignSection.GetMyDSparent(a, b)
            Dim hastodo As Boolean
            ' If no child indexes are found, only the parent is processed.
            If IsNothing(arpath) = False Then
                For i As Integer = 0 To arpath.GetUpperBound(0)
                    ' A failing child is skipped silently, and the remaining children and the
                    ' parent still lose the stage.
                    Try
                        Iid = arpath(i)
                        hastodo = True
                        ' hastodo is the inverse of the child's HasResults and is passed into
                        ' Copy_DesignSection.
                        If a(Iid).HasResults = True Then
                            hastodo = False
                        End If
                        a(mom).Copy_DesignSection(a(Iid), True, True, True, True, True, True, False, False, False, False, a(Iid).HasResults, hastodo, True, e)
                        a(Iid).DeleteStageDS(c, e)
                        If d = True Then
                            a(Iid).CurrentStage = Math.Min(a(Iid).CurrentStage, a(Iid).GetNumberOfStages)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            a(mom).DeleteStageDS(c, e)
            If d = True Then
                a(mom).CurrentStage = Math.Min(a(mom).CurrentStage, a(mom).GetNumberOfStages)
            End If
        End Sub

        ''' <summary> Delete specific Stage data of the Dessign section</summary>
        ''' <param name="a"></param>
        Public Sub DeleteStageDS(ByRef a As Integer, ByRef b As CountryLookup.ProjectModel)
            ' The section is marked not calculated before deleting, so any partial deletion still
            ' leaves it needing recalculation.
            Me.IsCalculated = False
            Try
                Me.Nstages = Me.GetNumberOfStages
                DeleteStage(a, Me, b)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " An error occured!")
            End Try

            ' Nstages is read again after the deletion and again after
            ' ResetCalculatedDesignSection, so it reflects the final state.
            Me.Nstages = Me.GetNumberOfStages
            ResetCalculatedDesignSection(Me, False)
            Me.Nstages = Me.GetNumberOfStages
        End Sub

        ''' <summary>
        ''' Removes stage a from every per-stage collection of section b and from the model-wide
        ''' elements. Nst, the count before deletion, is given to helpers that shift arrays. Nothing
        ''' happens when the section reports no stages.
        ''' </summary>
        Public Sub DeleteStage(ByVal a As Integer, ByRef b As DesignSection, ByRef c As CountryLookup.ProjectModel)
            Dim Nst As Integer = b.GetNumberOfStages
            Dim iistop As Integer
            Dim maxStages As Integer

            If Nst > 0 Then

                Try
                    iistop = b.GetNumberOfWalls
                    ' Walls 0 through GetNumberOfWalls are processed here inclusively, whereas
                    ' AddStage extends walls starting at 1.
                    For iwall = 0 To iistop
                        b.Walls(iwall).DeleteStage(a)
                    Next
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "")
                End Try
                Try
                    ConstructionTeamXml.Delete_StageForCrews(ConstructionTeamXml.CurrentReport, a)
                Catch ex As Exception

                End Try

                Try
                    StageArrayUtils.Del_Stage_Wall(b.Walls(0).Settings, a, Nst)

                Catch ex As Exception

                End Try

                Try
                    b.Anchors(0).DeleteStage(a, b.Anchors)


                Catch ex As Exception

                End Try


                Try
                    b.Beams(0).DeleteStage(a, False, b.Beams)

                Catch ex As Exception

                End Try

                Try
                    ' Here all entries from index 0 are processed, unlike the add routines, which
                    ' start at 1.
                    For iii = 0 To b.SurfaceLines.Count - 1
                        b.SurfaceLines(iii).RemoveStage(a)
                    Next
                Catch ex As Exception
                End Try

                Try
                    For iii = 0 To b.AlternateSurfaceLines.Count - 1
                        b.AlternateSurfaceLines(iii).RemoveStage(a)
                    Next
                Catch ex As Exception
                End Try
                Try
                    iistop = b.Supports2.Count - 1
                    StageArrayUtils.Del_Stage_Supports(b.Supports2, a, Nst)

                Catch ex As Exception

                End Try
                Try
                    For Each item In b.Surcharges2
                        item.DeleteStage(a, Nst)
                    Next
                Catch ex As Exception

                End Try
                Try
                    For iii = 0 To b.SoilNails.Count - 1
                        b.SoilNails(iii).DeleteStage(a)
                    Next
                Catch ex As Exception
                End Try

                Try
                    For iii = 0 To b.ControlPoints.Count - 1
                        b.ControlPoints(iii).DeleteStage(a)
                    Next
                Catch ex As Exception
                End Try
                Try
                    SlopeStability2.NailFacing.DeleteStage(a, b.Nails)
                Catch ex As Exception

                End Try

                Try
                    For iii = 0 To b.Surcharges2.Count - 1
                        b.Surcharges2(iii).DeleteStage(a, Nst)
                    Next
                Catch ex As Exception

                End Try

                Try
                    If b.LineLoads.Count > 0 Then
                        Global.HelixPile.LineLoads.LineLoad.Delete_Stage_LineLoads(b.LineLoads, a, Nst)
                    End If
                Catch ex As Exception

                End Try

                Try
                    For iwall = 0 To b.LineLoads.Count - 1
                        If b.LineLoads(iwall).IsSurface = True Then
                            AdjustSurfaceLineLoad(b.LineLoads(iwall), b, c)
                        End If
                    Next
                Catch ex As Exception
                End Try

                Try
                    iistop = b.Surcharges.Count - 1
                    Del_Stage_Surcharges(b.Surcharges, a, Nst)
                Catch ex As Exception
                End Try
                Try
                    For iwall = 0 To b.Surcharges.Count - 1
                        If b.Surcharges(iwall).IsSurface = True Then
                            AdjustSurfaceSurcharge(b.Surcharges(iwall), b)
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' The largest remaining stage count over all design sections is taken after this
                ' section's collections have shrunk.
                Try
                    For iwall = 0 To c.DesignSections.GetUpperBound(0)
                        maxStages = Math.Max(maxStages, c.DesignSections(iwall).GetNumberOfStages)
                    Next
                Catch ex As Exception
                End Try

                Try
                    ' Shared footings lose the stage only when the first footing's IsActive upper
                    ' bound exceeds that maximum. For example, an upper bound of 6 with a maximum
                    ' of 5 erases the stage, while an equal value keeps it because another section
                    ' still uses it.
                    If c.Footings(0).IsActive.GetUpperBound(0) > maxStages Then
                        For iwall = 0 To c.Footings.Count - 1
                            c.Footings(iwall).Erase_Stage(a, b)
                        Next
                    End If

                Catch ex As Exception
                End Try

                Try
                    FlowBoundaryHelpers.Set_GroundWaterEL(b.Walls(0).GroundWater, a, Nst, b, 0)

                Catch ex As Exception
                End Try

                Try
                    ConstructionTeamXml.Delete_StageForCrews(ConstructionTeamXml.CurrentReport, a)
                Catch ex As Exception

                End Try

                Try
                    b.GetNumberOfStages()
                    ' Foundation elements use the same guard as footings.
                    If c.FoundationElements(0).IsActive.GetUpperBound(0) > maxStages Then
                        For iwall = 0 To c.FoundationElements.Count - 1
                            c.FoundationElements(iwall).DeleteStage(a, b, c)
                        Next
                    End If

                Catch ex As Exception
                End Try
                Try
                    PrescribedLoads.PrescribedLoad.DeleteStage_PrescribedLoads(b.Anchors2, a)

                Catch ex As Exception
                End Try

                Try
                    For iwall = 0 To b.MomentLoads.Count - 1
                        b.MomentLoads(iwall).DeleteStage(a)
                    Next
                Catch ex As Exception
                End Try
                Try
                    SoilChangeFunctions.SoilChange.Delete_Stage_ForSoilChange(b.SoilChanges, a)
                Catch ex As Exception
                End Try


                Try
                    For iwall = 0 To b.Hinges.Count - 1
                        b.Hinges(iwall).DeleteStage(a)
                    Next
                Catch ex As Exception
                End Try

                ' The heel block, track-configuration and anchorage calls are not wrapped, so
                ' their exceptions reach the caller.
                HeelBlockModule.HeelBlocks_DeleteStage(b, a)
                Try
                    If b.Trains.Count > 0 Then
                        For iwall = 0 To b.Trains.Count - 1
                            b.Trains(iwall).DeleteStage(a)
                        Next
                    End If
                Catch ex As Exception
                End Try
                RailwayModel.TrackConfiguration.SetEmbankmentBasePTSallStagesAllTrains(b, c)

                Try
                    For Each item In b.DistributedLoads
                        item.DeleteStage(a)
                    Next
                Catch ex As Exception

                End Try
                Try
                    SoilModel.SoilZone.DeleteStage(a, b.SoilZones)
                Catch ex As Exception

                End Try
                Try
                    StoneColumnCalculator.StoneColumn.DeleteStage(a, b.StoneColumns)
                Catch ex As Exception

                End Try

                StageOperations.StageSetting.DeleteStage(a, b.Anchorages)

            End If
        End Sub

        ''' <summary>
        ''' Inserts a stage at position b by appending a stage and then shifting data up one slot
        ''' from the end down to b + 1, so stage b stays as a duplicate of its old content. That
        ''' slot is renamed to its index and, when b is inside the list, given a zero-length
        ''' schedule.
        ''' </summary>
        Public Sub InsertStage(ByRef a As List(Of StageListHelpers.StageSettings), ByVal b As Integer)
            Nstages = a.Count - 1
            Dim ii As Integer = Nstages
            Dim anm1 As String
            Dim ip As Integer

            ' When inserting at the last stage, its name is saved so that it can be moved to the
            ' appended stage after stage b is renamed.
            If b = ii Then
                anm1 = Stages(b).Name
            End If
            Nstages = Nstages + 1
            Dim temp As List(Of StageListHelpers.StageSettings) = Stages()
            AddStage(temp, Nstages)

            If b < ii Then
                ' Copies run from the highest index downward so that each source is read before it
                ' is overwritten. For example, with stages 0..4 and b = 2, slot 5 takes 4, then 4
                ' takes 3, then 3 takes 2.
                For i = Nstages To b + 1 Step -1
                    Stages(i).Name = Stages(i - 1).Name

                    CopyStage_Surface(a, i - 1, i)

                    Try
                        CopyStage_Surcharges(Surcharges, i - 1, i)

                        AdjustSurfaceLoads(Me)

                    Catch ex As Exception
                    End Try


                    Try
                        CopyStage_LineLoads(LineLoads, i - 1, i)
                    Catch ex As Exception
                    End Try
                    Try
                        CopyStage_Water(i - 1, i)

                    Catch ex As Exception
                    End Try
                    For Each item In Anchors3
                        Try
                            item.MyPile.CopyStage(i - 1, i)
                        Catch ex As Exception
                        End Try
                    Next

                Next

                Try
                    ' The inserted stage starts and ends at the next stage's start date, so it
                    ' occupies no calendar time.
                    Stages(b).Stage_StartDate = Stages(b + 1).Stage_StartDate
                    Stages(b).Stage_EndDate = Stages(b + 1).Stage_StartDate
                    Stages(b).Stage_Duration = BinaryResources.GetDouble(8)
                    Stages(b).Stage_Overlap = BinaryResources.GetDouble(8)
                Catch ex As Exception
                End Try
            End If
            ' Every pile inserts its own slot at b, whatever the position of b.
            For Each item In Me.Anchors3
                item.InsertStage(b)
            Next

            Stages(b).Name = "" & b
            If b = ii Then
                ip = Stages.Count - 1
                Stages(ip).Name = anm1
            End If
        End Sub

        ''' <param name="a"></param>
        ''' <param name="b"></param>
        ''' <param name="c"></param>
        Public Sub CopyStage_Surface(ByRef a As List(Of StageListHelpers.StageSettings), ByVal b As Integer, ByVal c As Integer)
            ' Copies all surface points, starting at 0, from stage b into stage c, then copies the
            ' methods with the second flag True.
            Dim iStart As Integer
            Dim iStop As Integer = a(b).LeftSurface.GetUpperBound(0)
            ReDim Preserve a(c).LeftSurface(iStop)

            For iStart = 0 To iStop
                a(c).LeftSurface(iStart) = a(b).LeftSurface(iStart)
            Next
            CopyStage_Methods(a(b), a(c), False, True, False)
        End Sub

        ''' <param name="a"></param>
        ''' <param name="b"></param>
        ''' <param name="c"></param>
        Public Sub CopyStage_Surfaces(ByRef a As StageListHelpers.StageSettings, ByRef b As StageListHelpers.StageSettings, ByRef c As Boolean)
            Dim iStart As Integer
            ' The target array is resized to the source length before copying. The methods are
            ' copied only when c is True.
            Dim iStop As Integer = a.LeftSurface.GetUpperBound(0)
            ReDim Preserve b.LeftSurface(iStop)

            For iStart = 0 To iStop
                b.LeftSurface(iStart) = a.LeftSurface(iStart)
            Next
            If c = True Then
                CopyStage_Methods(a, b, False, True, False)
            End If
        End Sub

        ''' <summary> Copy Coordinates of Left Surface line</summary>
        ''' <param name="a"></param>
        ''' <param name="b"></param>
        Public Sub Copy_Surface(ByRef a() As GraphDrawing2.DataPoint, ByRef b() As GraphDrawing2.DataPoint)
            Dim iStart As Integer
            Dim iStop As Integer = a.GetUpperBound(0)
            ' An empty source (upper bound -1) leaves the target array unchanged.
            If iStop < 0 Then
                Exit Sub
            End If
            ReDim Preserve b(iStop)

            For iStart = 0 To iStop
                ' Only X and Y are copied into the target entries.
                b(iStart).X = a(iStart).X
                b(iStart).Y = a(iStart).Y
            Next
        End Sub

        ''' <param name="a"></param>
        ''' <param name="b"></param>
        ''' <param name="c"></param>
        Public Sub CopyStage_Surcharges(ByRef a As List(Of SurchargeCalculations.Surcharge), ByVal b As Integer, ByVal c As Integer)
            Dim iStart As Integer
            Dim iStop As Integer = a.Count - 1

            ' Every surcharge, including entry 0, copies stage b into stage c.
            For iStart = 0 To iStop
                a(iStart).CopyStage(b, c)
            Next
        End Sub

        ''' <summary> Add the Line Loads data of a stage  </summary>
        ''' <param name="a"></param>
        ''' <param name="b"></param>
        ''' <param name="c"></param>
        Public Sub CopyStage_LineLoads(ByRef a As List(Of Global.HelixPile.LineLoads.LineLoad), ByVal b As Integer, ByVal c As Integer)
            Dim iStart As Integer
            Dim iStop As Integer = a.Count - 1
            Dim i1 As Integer = b
            Dim i2 As Integer = c

            ' The arrays are not resized, so index c must already exist in each of them.
            For iStart = 0 To iStop
                a(iStart).IsActive(i2) = a(iStart).IsActive(i1)
                a(iStart).PxLoads(i2) = a(iStart).PxLoads(i1)
                a(iStart).PzLoads(i2) = a(iStart).PzLoads(i1)
                a(iStart).ZPositions(i2) = a(iStart).ZPositions(i1)
            Next
        End Sub

        ''' <summary> Add the Water level data of a stage  </summary>
        ''' <param name="a"></param>
        ''' <param name="b"></param>
        Public Sub CopyStage_Water(ByVal a As Integer, ByVal b As Integer)
            ' Both flags are True here, while the stage-adding code passes False for both.
            Stages(a).WaterData.CopyTo(Stages(b).WaterData,
                   True,
                   True)
        End Sub

        ''' <param name="a"></param>
        ''' <param name="b"></param>
        Public Sub PasteStage(ByVal a As Integer, ByVal b As Integer, ByRef c As DesignSection)
            ' Copies stage a onto stage b of section c (surface, piles, surcharges, line loads and
            ' water), with each part in its own Try. Pasting a stage onto itself does nothing.
            Dim anstages As List(Of StageListHelpers.StageSettings)

            If a = b Then
                Exit Sub
            End If
            Try
                ' A missing target entry is created on the first wall's stage list before the
                ' surface copy.
                If c.Stages(b) Is Nothing Then
                    c.Walls(0).Stages(b) = New StageListHelpers.StageSettings
                End If

                anstages = c.Stages()

                CopyStage_Surface(anstages, a, b)

                Try
                    For Each item In c.Anchors3
                        item.CopyStage(a, b)

                    Next
                Catch ex As Exception
                End Try


                Try
                    CopyStage_Surcharges(c.Surcharges, a, b)
                    ' Surface loads are re-adjusted right after the surcharges are copied, before
                    ' the line loads and water.
                    AdjustSurfaceLoads(c)
                Catch ex As Exception
                End Try
                Try
                    CopyStage_LineLoads(c.LineLoads, a, b)
                Catch ex As Exception
                End Try

                Try
                    CopyStage_Water(a, b)
                Catch ex As Exception
                End Try

            Catch ex As Exception
            End Try
        End Sub
    End Class
End Module
