Partial Friend Module SummaryTableBuilder
    Partial Public Class DesignSection

        Public IncludeInReport As Boolean
        Public HasGroundwater As Boolean
        Public Depth As Double
        Public Const DefaultIndex As Integer = 0

        ''' <summary>
        ''' Appends one stage to the stage list and extends every per-stage collection of Section,
        ''' plus the model-wide footings and foundation elements, so that all of them gain a slot
        ''' for the new stage. Each collection is handled in its own Try block, so a failure in one
        ''' leaves the others extended and the method carries on. The steps at the end are not
        ''' wrapped, so an exception there reaches the caller and skips the final Nstages refresh.
        ''' </summary>
        Public Sub AddStage(ByRef Stages As List(Of StageListHelpers.StageSettings), ByVal StageIndex As Integer, ByRef Section As DesignSection, ByRef M As CountryLookup.ProjectModel)

            ' HS2 is the stage before the requested index and must be taken before StageIndex is
            ' overwritten. For example, passing 4 gives HS2 = 3.
            Dim HS2 As Integer = StageIndex - 1



            Stages.Add(New StageListHelpers.StageSettings)
            ' From here on, StageIndex is the position of the appended entry, not the argument.
            ' With 6 entries (0..5) and an argument of 3, HS2 is 2 and StageIndex becomes 6.
            StageIndex = Stages.Count - 1

            ' Settings are copied from stage HS2 only when HS2 is at least 1. Copied stages are
            ' also flagged with FE_resetdisps.
            If HS2 >= 1 Then
                Stages(HS2).Copy(Stages(StageIndex), False, False, False, False)
                Stages(StageIndex).FE_resetdisps = True
            End If

            ' The UnitConversions.StageCount flag chooses between two name prefixes, and the stage
            ' index is appended to the chosen prefix.
            If UnitConversions.StageCount Then
                Stages(StageIndex).Name = TextDecoder.Decode("", 63647) & StageIndex
            Else
                Stages(StageIndex).Name = TextDecoder.Decode("", 59024) & StageIndex
            End If

            Stages(StageIndex).IsNewStage = True

            Stages(StageIndex).IncludeInReport = Stages(HS2).IncludeInReport



            Try
                ' Only walls 1 through GetNumberOfWalls are extended here. Wall 0 is not touched
                ' by this loop.
                Dim NoOfWallsBefAddStage As Integer = Section.GetNumberOfWalls()

                For i = 1 To NoOfWallsBefAddStage
                    Call StageArrayUtils.AddStageWall(Section.Walls(i), StageIndex)
                Next
            Catch ex As Exception

            End Try


            Try
                ' The first anchor extends the whole list it is given, and only when the list
                ' holds more than one entry.
                If Section.Anchors.Count > 1 Then Section.Anchors(1).AddStage(Section.Anchors)
            Catch ex As Exception

            End Try

            Try
                If Section.Beams IsNot Nothing Then
                    Section.Beams(1).AddStage(True, Section.Beams)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim NTunnels As Integer = Section.SurfaceLines.Count
                If NTunnels <> 0 Then
                    ' Entry 0 is skipped, so a list with a single entry gets no new stage.
                    For i = 1 To NTunnels - 1
                        Section.SurfaceLines(i).AddStage(StageIndex)
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                If Section.AlternateSurfaceLines.Count <> 0 Then
                    For i = 1 To Section.AlternateSurfaceLines.Count - 1
                        Section.AlternateSurfaceLines(i).AddStage(StageIndex)
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                Call StageArrayUtils.AddStageForSupports(Section.Supports2, StageIndex)
            Catch ex As Exception

            End Try

            Try


                ' Every entry of Surcharges2 is extended, including entry 0, and no index is
                ' passed.
                For Each N As SupportElements.SupportElement In Section.Surcharges2
                    N.AddStage()
                Next
            Catch ex As Exception

            End Try

            Try
                For Each Tunnel In Section.DistributedLoads
                    Tunnel.AddStage(StageIndex)
                Next
            Catch ex As Exception

            End Try


            Try
                If Section.SoilNails.Count <> 0 Then
                    For i As Integer = 1 To Section.SoilNails.Count - 1
                        Section.SoilNails(i).AddStage()
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                If Section.ControlPoints.Count <> 0 Then
                    For i As Integer = 1 To Section.ControlPoints.Count - 1
                        Section.ControlPoints(i).AddStage()
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                If Section.Nails.Count > 1 Then SlopeStability2.NailFacing.AddStage(Section.Nails)

            Catch ex As Exception

            End Try

            Try
                AddStageForSurcharges(Section.Surcharges, StageIndex)
            Catch ex As Exception

            End Try

            Try
                AddStageForLineLoads(Section.LineLoads, StageIndex)
            Catch ex As Exception

            End Try

            ' This holds the largest stage count over design sections 1..upper bound. It starts at
            ' 0 and stays 0 if the loop fails at once. It is used to decide whether shared
            ' footings and foundation elements still need a new slot.
            Dim MAXnoOFdesignSEctionsOverAllDiaphr As Integer
            Try

                For i = 1 To M.DesignSections.GetUpperBound(0)
                    MAXnoOFdesignSEctionsOverAllDiaphr = Math.Max(MAXnoOFdesignSEctionsOverAllDiaphr, M.DesignSections(i).GetNumberOfStages())
                Next i
            Catch ex As Exception

            End Try

            Try
                If M.Footings.Count <> 0 Then
                    ' Shared footings are extended only when the first footing's IsActive upper
                    ' bound is below that maximum. For example, with a maximum of 7 stages, an
                    ' upper bound of 6 triggers the extension and an upper bound of 7 skips it,
                    ' because another section has already extended them.
                    If M.Footings(1).IsActive.GetUpperBound(0) < MAXnoOFdesignSEctionsOverAllDiaphr Then
                        For i = 1 To M.Footings.Count - 1
                            M.Footings(i).Add_Stage(StageIndex, Section)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try


            Dim I3 As Integer = StageIndex
            Try
                ' The new stage starts where the previous stage ends and runs 195 days with an
                ' overlap of 8. If the previous entry cannot be read, the fallback starts the
                ' stage today with the same length.
                Stages(I3).Stage_StartDate = Stages(I3 - 1).Stage_EndDate
                Stages(I3).Stage_EndDate = DateAdd(DateInterval.Day, 195, Stages(I3).Stage_StartDate)
                Stages(I3).Stage_Overlap = 8
                Stages(I3).Stage_Duration = 195
            Catch ex As Exception

                Stages(I3).Stage_StartDate = Date.Today
                Stages(I3).Stage_EndDate = DateAdd(DateInterval.Day, 195, Stages(I3).Stage_StartDate)
                Stages(I3).Stage_Overlap = 8
                Stages(I3).Stage_Duration = 195

            End Try

            ' This overrides the IncludeInReport value copied from stage HS2 earlier, so a newly
            ' added stage always starts excluded from the report.
            Stages(StageIndex).IncludeInReport = False


            Try
                ' At this point Stages.Count - 1 equals the new StageIndex.
                Dim StageIndex1 As Integer = Stages.Count - 1
                ConstructionTeamXml.Add_StageForCrews(ConstructionTeamXml.CurrentReport, StageIndex1, True, True)
            Catch ex As Exception

            End Try


            Try

                If M.FoundationElements.Count <> 0 Then
                    Dim NumOfStages As Integer = Stages.Count - 1
                    Dim ActiveUB As Integer = M.FoundationElements(1).IsActive.GetUpperBound(0)
                    ' This applies the same guard as for footings. Foundation elements grow only
                    ' while their IsActive upper bound is below the largest stage count found
                    ' above.
                    If ActiveUB < MAXnoOFdesignSEctionsOverAllDiaphr Then
                        For i = 1 To M.FoundationElements.Count - 1
                            M.FoundationElements(i).AddStage(NumOfStages, Section, M)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                PrescribedLoads.PrescribedLoad.AddStage_PrescribedLoads(Section.Anchors2)
            Catch ex As Exception

            End Try

            Try
                For Each H As MomentLoads2.MomentLoad In Section.MomentLoads
                    H.AddStage()
                Next
            Catch ex As Exception

            End Try

            Try
                SoilChangeFunctions.SoilChange.Set_SoilChange_nFIN(Section.SoilChanges, Section.GetNumberOfStages)
            Catch ex As Exception

            End Try

            ' These four calls have no Try around them. An exception here stops the method before
            ' Nstages is refreshed.
            HeelBlockModule.HeelBlocks_AddStage(Section)
            RailwayModel.TrackConfiguration.AddStageForList(Section.Trains)
            RailwayModel.TrackConfiguration.SetEmbankmentBasePTSallStagesAllTrains(Section, M)
            SoilModel.SoilZone.AddStage(Section.SoilZones)


            StoneColumnCalculator.StoneColumn.AddStage(Section.StoneColumns)

            ' Nstages is refreshed only after every collection has been extended.
            Section.Nstages = Section.GetNumberOfStages

        End Sub

        ''' <summary>
        ''' Variant that works on this section's own collections instead of a passed Section. It
        ''' copies surface, methods and water from the previous stage, extends surfaces, piles,
        ''' surcharges, line loads and footings, and sets Nstages to the new index.
        ''' </summary>
        Public Sub AddStage(ByRef Stages As List(Of StageListHelpers.StageSettings), ByVal StageIndex As Integer)

            ' HS2 comes from the argument, while the water copy below uses the entry just before
            ' the appended one. The two differ when StageIndex is not Stages.Count.
            Dim HS2 As Integer = StageIndex - 1

            Stages.Add(New StageListHelpers.StageSettings)
            StageIndex = Stages.Count - 1

            If Stages(StageIndex) Is Nothing Then
                Stages(StageIndex) = New StageListHelpers.StageSettings
            End If



            If UnitConversions.StageCount Then
                Stages(StageIndex).Name = "ÌàÝá ëáñëë ÁÊ " & StageIndex
            Else
                Stages(StageIndex).Name = " BC stage " & StageIndex
            End If


            ' Points 1..upper bound of LeftSurface are copied from stage HS2. Point 0 keeps
            ' whatever the ReDim leaves there.
            Dim StageHS As Integer = Stages(HS2).LeftSurface.GetUpperBound(0)
            ReDim Preserve Stages(StageIndex).LeftSurface(StageHS)
            For j = 1 To StageHS
                Stages(StageIndex).LeftSurface(j) = Stages(HS2).LeftSurface(j)
            Next

            CopyStage_Methods(Stages(HS2), Stages(StageIndex), False, False, False)
            Stages(StageIndex).IsNewStage = True
            Stages(StageIndex).IncludeInReport = Stages(HS2).IncludeInReport
            ' The new stage ends up excluded from the report regardless of the previous stage's
            ' flag.
            Stages(StageIndex).IncludeInReport = False


            Try
                Dim NTunnels As Integer = SurfaceLines.Count
                For i = 1 To NTunnels - 1
                    SurfaceLines(i).AddStage(StageIndex)
                Next
            Catch ex As Exception

            End Try
            Try
                Dim NTunnelHeadings As Integer = AlternateSurfaceLines.Count
                For i = 1 To NTunnelHeadings - 1
                    AlternateSurfaceLines(i).AddStage(StageIndex)
                Next
            Catch ex As Exception

            End Try


            ' Each pile has its own Try, so one failing pile does not stop the rest from getting
            ' the stage.
            For Each StrutRow As MOD_PileClass.Pile In Anchors3
                Try
                    StrutRow.AddStage(StageIndex)
                Catch ex As Exception

                End Try
            Next


            Try
                AddStageForSurcharges(Surcharges, StageIndex)
            Catch ex As Exception

            End Try

            Try
                AddStageForLineLoads(LineLoads, StageIndex)
            Catch ex As Exception

            End Try


            Dim x As Integer = StageIndex
            ' Water data is copied with both flags False, unlike CopyStage_Water, which passes
            ' True for both.
            Stages(x - 1).WaterData.CopyTo(Stages(x).WaterData, False, False)


            Dim I3 As Integer = StageIndex
            Try
                Stages(I3).Stage_StartDate = Stages(I3 - 1).Stage_EndDate
                Stages(I3).Stage_EndDate = DateAdd(DateInterval.Day, 195, Stages(I3).Stage_StartDate)
                Stages(I3).Stage_Overlap = 8
                Stages(I3).Stage_Duration = 195

            Catch ex As Exception
                Stages(I3).Stage_StartDate = Date.Today
                Stages(I3).Stage_EndDate = DateAdd(DateInterval.Day, 195, Stages(I3).Stage_StartDate)
                Stages(I3).Stage_Overlap = 8
                Stages(I3).Stage_Duration = 195

            End Try

            ' Every footing is extended here, without the largest-stage-count guard used by the
            ' other overload.
            For Each Footing In Footings

                Call Footing.Add_Stage(I3, Me)
            Next


            ' Nstages equals the index of the appended stage.
            Me.Nstages = Stages.Count - 1

        End Sub
        ''' <summary>
        ''' Lighter variant that adds only the stage settings: surface points, methods (addText is
        ''' passed through) and the schedule. It leaves loads, piles, the name and Nstages
        ''' untouched.
        ''' </summary>
        Public Sub AddStage_ForStage(ByRef Stages As List(Of StageListHelpers.StageSettings), ByVal index As Integer, ByVal addText As Boolean)

            Dim HS2 As Integer = index - 1

            Stages.Add(New StageListHelpers.StageSettings)
            index = Stages.Count - 1

            ' As in AddStage, only points 1..upper bound are copied, so point 0 is not taken from
            ' stage HS2.
            Dim StageHS As Integer = Stages(HS2).LeftSurface.GetUpperBound(0)
            ReDim Preserve Stages(index).LeftSurface(StageHS)
            For j = 1 To StageHS
                Stages(index).LeftSurface(j) = Stages(HS2).LeftSurface(j)
            Next

            Stages(index).IsNewStage = True

            CopyStage_Methods(Stages(HS2), Stages(index), False, False, addText)

            Dim I3 As Integer = index
            Try
                Stages(I3).Stage_StartDate = Stages(I3 - 1).Stage_EndDate
                Stages(I3).Stage_EndDate = DateAdd(DateInterval.Day, 195, Stages(I3).Stage_StartDate)
                Stages(I3).Stage_Overlap = 8
                Stages(I3).Stage_Duration = 195

            Catch ex As Exception
                Stages(I3).Stage_StartDate = Date.Today
                Stages(I3).Stage_EndDate = DateAdd(DateInterval.Day, 195, Stages(I3).Stage_StartDate)
                Stages(I3).Stage_Overlap = 8
                Stages(I3).Stage_Duration = 195

            End Try


        End Sub

        'Adding New Stage to the model 
        Public Sub AddStageForSurcharges(ByRef Surcharges As List(Of SurchargeCalculations.Surcharge), ByVal NewStageIndex As Integer)
            Dim i As Integer

            ' Entries 1..Count-1 each append a stage through their own AddStage. An empty list or
            ' a list with one entry is left unchanged.
            For i = 1 To Surcharges.Count - 1
                Surcharges(i).AddStage()
            Next


        End Sub



        ''' <summary>
        ''' Grows the four per-stage arrays of each line load (entries 1..Count-1) to upper bound
        ''' StageIndex, and fills the new slot from the previous slot. For example, StageIndex 5
        ''' makes each array's upper bound 5 and copies slot 4 into slot 5. StageIndex must be at
        ''' least 1, because slot StageIndex - 1 is read.
        ''' </summary>
        Public Sub AddStageForLineLoads(ByRef r As List(Of LineLoads.LineLoad), ByVal StageIndex As Integer)
            Dim i As Integer
            Dim StageIndexBefAddStage As Integer
            StageIndexBefAddStage = StageIndex - 1
            For i = 1 To r.Count - 1
                ' ReDim Preserve keeps the existing per-stage values, so only the new last slot
                ' needs filling.
                ReDim Preserve r(i).IsActive(StageIndex)
                ReDim Preserve r(i).ZPositions(StageIndex)
                ReDim Preserve r(i).PxLoads(StageIndex)
                ReDim Preserve r(i).PzLoads(StageIndex)

                r(i).IsActive(StageIndex) = r(i).IsActive(StageIndexBefAddStage)
                r(i).ZPositions(StageIndex) = r(i).ZPositions(StageIndexBefAddStage)
                r(i).PxLoads(StageIndex) = r(i).PxLoads(StageIndexBefAddStage)
                r(i).PzLoads(StageIndex) = r(i).PzLoads(StageIndexBefAddStage)
            Next
        End Sub


        'Deleting a Phase 
        Public Sub DeleteStage(ByRef StageList As List(Of StageListHelpers.StageSettings), ByVal StageIndex As Integer)

            Dim NoOfStagesBeforeDEl As Integer
            Dim i As Integer

            ' The stage count before deletion is passed to the helpers that shift per-stage arrays
            ' down.
            NoOfStagesBeforeDEl = StageList.Count - 1


            ' When the list holds two entries or fewer (Count - 1 <= 1), nothing is deleted.
            If (StageList.Count - 1) <= 1 Then
                Exit Sub
            End If

            Try

                ' A failed removal only shows a message, and the per-collection removals below
                ' still run.
                StageList.RemoveAt(StageIndex)

            Catch ex As Exception
                MsgBox(ex.ToString, vbInformation, UnitConversions.AppTitle & " Catch _25")
            End Try

            Try
                Dim NotOfTunnels As Integer = SurfaceLines.Count - 1
                For i = 1 To NotOfTunnels
                    SurfaceLines(i).RemoveStage(StageIndex)
                Next
            Catch ex As Exception

            End Try

            Try
                Dim NoOfheadingReinfs As Integer = AlternateSurfaceLines.Count - 1
                For i = 1 To NoOfheadingReinfs
                    AlternateSurfaceLines(i).RemoveStage(StageIndex)
                Next
            Catch ex As Exception

            End Try

            ' Pile deletions are not wrapped in Try, so an exception here skips the line load,
            ' surcharge and footing steps.
            For Each StrutRow As MOD_PileClass.Pile In Anchors3
                StrutRow.DeleteStage(StageIndex, NoOfStagesBeforeDEl)
            Next


            Try
                Dim NoOfLineLoads As Integer = LineLoads.Count - 1
                Del_Stage_LineLoads(LineLoads, StageIndex, NoOfStagesBeforeDEl)
            Catch ex As Exception

            End Try

            Try
                Dim NoOfLineLoad As Integer = LineLoads.Count - 1
                For i = 1 To NoOfLineLoad
                    If LineLoads(i).IsSurface Then
                        ' Surface line loads are re-adjusted only after their per-stage data has
                        ' been shifted, so the adjustment sees the remaining stages.
                        AdjustSurfaceLineLoad(LineLoads(i), Stages(), Me)
                    End If
                Next i
            Catch ex As Exception

            End Try

            ' Surcharges are trimmed only when there is more than one entry, because entry 0 is
            ' never processed.
            If Surcharges.Count > 1 Then

                Del_Stage_Surcharges(Surcharges, StageIndex, NoOfStagesBeforeDEl)
            End If

            Try
                Dim NoOfSurcharha As Integer = Surcharges.Count - 1
                For i = 1 To NoOfSurcharha
                    If Surcharges(i).IsSurface Then


                        AdjustSurfaceSurcharge(Surcharges(i), Stages(), Me)
                    End If
                Next i
            Catch ex As Exception

            End Try


            For Each Footing In Footings
                Call Footing.DeleteStage(StageIndex, Me)
            Next
        End Sub

        ''' <summary>
        ''' Removes a single list entry and ignores any failure. Related per-stage data is not
        ''' touched here.
        ''' </summary>
        Public Sub Del_Stage(ByRef Stages As List(Of StageListHelpers.StageSettings), ByVal Index As Integer, ByRef DelMode As Boolean)
            Try
                Stages.RemoveAt(Index)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Shifts each line load's per-stage arrays down by one from StageIndex, then truncates
        ''' them. For example, with 5 stages before deletion and StageIndex 2, slots 2, 3 and 4 take
        ''' the values of 3, 4 and 5, and the upper bound becomes 4. When StageIndex equals
        ''' NoOfStagesBeforeDel, nothing is shifted or truncated. Entry 0 is skipped.
        ''' </summary>
        Public Sub Del_Stage_LineLoads(ByRef r As List(Of LineLoads.LineLoad), ByVal StageIndex As Integer, ByVal NoOfStagesBeforeDel As Integer)
            Dim NoOfLineLoads As Integer = r.Count - 1
            If (StageIndex < NoOfStagesBeforeDel) Then
                For i = 1 To NoOfLineLoads
                    For j = StageIndex To NoOfStagesBeforeDel - 1
                        Dim NextIndext As Integer = j + 1
                        r(i).IsActive(j) = r(i).IsActive(NextIndext)
                        r(i).PxLoads(j) = r(i).PxLoads(NextIndext)
                        r(i).PzLoads(j) = r(i).PzLoads(NextIndext)
                        r(i).ZPositions(j) = r(i).ZPositions(NextIndext)
                    Next
                    Dim NewUB As Integer = NoOfStagesBeforeDel - 1
                    ReDim Preserve r(i).IsActive(NewUB)
                    ReDim Preserve r(i).PxLoads(NewUB)
                    ReDim Preserve r(i).PzLoads(NewUB)
                    ReDim Preserve r(i).ZPositions(NewUB)
                Next
            End If
        End Sub

        Public Sub Del_Stage_Surcharges(ByRef Surcharges As List(Of SurchargeCalculations.Surcharge), ByVal StageIndex As Integer, ByVal NoOfStagesBeforeDel As Integer)
            Dim NoOfLineLoads As Integer = Surcharges.Count - 1
            ' Unlike the line-load version, this one also removes the stage when StageIndex equals
            ' the stage count, because each surcharge's Stages list supports RemoveAt directly.
            If (StageIndex <= NoOfStagesBeforeDel) Then
                For i = 1 To NoOfLineLoads
                    Surcharges(i).Stages.RemoveAt(StageIndex)
                Next
            End If
        End Sub

    End Class
End Module
