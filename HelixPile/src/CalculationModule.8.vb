' Pushes one analysis or design setting into the per-stage settings of every wall in a design
' section, and from there into the sections linked to it. Most settings come as a pair of
' overloads. The array overload resolves the parent section through GetMyDSparent and may widen
' the stage range through AskApplyToAllStages. It then calls the single-section overload on the
' parent and on each linked child, and passes every section it touched to
' ResetCalculatedDesignSection. The single-section overloads write the value into
' Walls(r).Stages(k) for walls 1 to GetNumberOfWalls and for stages first to last.
Partial Module CalculationModule

    Partial Public Class CommandHandler

        ''' <summary>
        ''' The first and last stage both start at stageIndex, so only that stage is written unless
        ''' AskApplyToAllStages widens the range. For example, stageIndex 3 with askAllStages False
        ''' writes stage 3 alone.
        ''' </summary>
        Public Sub ApplyWaterTidalConditions(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean) 'apply tidal boundary condtion across all stage at a certain design section based on linkage 

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            ' The value goes to the section that GetMyDSparent returns, not always to sectionIndex
            ' itself, so editing a linked child can change its parent.
            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            ' The prompt is skipped when the section has a single stage, because the range could
            ' only be that one stage. And evaluates both sides, and GetNumberOfStages has already
            ' run above in any case.
            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ' The parent is written before the children so that every section in the link group
            ' ends with the same value over the same stage range.
            ApplyWaterTidalConditions(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            ' The scan runs from index 1 to the upper bound, so slot 0 of the array is never
            ' visited.
            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                ' A child qualifies when it is linked and its LinkIndex equals the sectionIndex
                ' passed in, which is the index before GetMyDSparent. For example, with sections 1
                ' to 5, myindex 2 and sectionIndex 2, only sections whose LinkToDesignSection is
                ' True and LinkIndex is 2 are updated. Excluding myindex stops the parent from
                ' being written twice.
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyWaterTidalConditions(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Sets WaterData.UseDrainage on every wall for each stage in firstStage to lastStage. If
        ''' firstStage is greater than lastStage, nothing changes.
        ''' </summary>
        Public Sub ApplyWaterTidalConditions(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Boolean, ByRef firstStage As Integer, ByRef lastStage As Integer) 'apply tidal boundary condtion across all stage at a certain design section

            ' The stage index k is used directly as the Stages index, so the range must lie within
            ' each wall's stage array.
            For k As Integer = firstStage To lastStage


                ' The wall count is read again for each stage, and walls are indexed from 1. A
                ' section with two walls and stages 2 to 4 gets six writes.
                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).WaterData.UseDrainage = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' Has the same parent, child and range flow as the tidal-condition overload, but the
        ''' per-section call sets WaterData.UseInitialHead instead.
        ''' </summary>
        Public Sub ApplyWaveFloodingConditions(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyWaveFloodingConditions(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyWaveFloodingConditions(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Writes UseInitialHead on walls 1 to GetNumberOfWalls for each stage in the range. Wall 0
        ''' is not touched.
        ''' </summary>
        Public Sub ApplyWaveFloodingConditions(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Boolean, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage


                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).WaterData.UseInitialHead = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' Has the same parent-then-linked-children flow. The per-section call sets
        ''' WaterData.UseBoundaryCondition on each stage in the chosen range.
        ''' </summary>
        Public Sub ApplyFlowFloodingConditions(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyFlowFloodingConditions(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyFlowFloodingConditions(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Writes UseBoundaryCondition for every wall and stage in the range, and only for that
        ''' range.
        ''' </summary>
        Public Sub ApplyFlowFloodingConditions(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Boolean, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage


                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).WaterData.UseBoundaryCondition = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' The Integer value is passed through unchanged to every wall stage of the parent and its
        ''' linked children. The code does no range check on it.
        ''' </summary>
        Public Sub ApplyBearingCapEquation(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Integer, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyBearingCapEquation(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyBearingCapEquation(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Stores the Integer value in GeoStaticPressureDistribution for each wall and each stage
        ''' from firstStage to lastStage.
        ''' </summary>
        Public Sub ApplyBearingCapEquation(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage


                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).GeoStaticPressureDistribution = value
                Next
            Next

        End Sub
        ''' <summary>
        ''' Unlike the other array overloads, this one has no single-section overload. It sends each
        ''' stage through Apply_CalculationCommand with a fixed command code, and the shown code
        ''' does not check what that call does with value.
        ''' </summary>
        Public Sub ApplyBearingCapSoilResMOPT(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ' One Apply_CalculationCommand call is made per stage in first to last, so a range of
            ' 2 to 4 makes three calls for the parent.
            For j As Integer = first To last 'sets all stages for the design section 
                ' Only the section and the stage index j change between calls; the command code
                ' and the trailing arguments are the same constants each time.
                Apply_CalculationCommand(sections(myindex), j, 458, value, 1, True, False, 1, 1)
            Next

            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    For j As Integer = first To last 'sets all stages for the design section 
                        ' The linked children get exactly the same per-stage calls as the parent,
                        ' followed by their own reset.
                        Apply_CalculationCommand(sections(i), j, 458, value, 1, True, False, 1, 1)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Sets GravityWallAnalysisRotation on every wall for each stage in the range. Its array
        ''' overload below calls this once per section.
        ''' </summary>
        Public Sub ApplyGravityWallFSrotMethod(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).GravityWallAnalysisRotation = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' The parent gets a single ranged call. Each linked child is written inside a loop over
        ''' first to last, and each pass rewrites the whole range with the same value.
        ''' </summary>
        Public Sub ApplyGravityWallFSrotMethod(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Integer, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyGravityWallFSrotMethod(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ' Because the inner call already covers firstStage to lastStage, the end state
                    ' of each child is the same value on every stage in that range.
                    For j As Integer = first To last 'sets all stages for the design section 
                        ApplyGravityWallFSrotMethod(sections(i), value, first, last)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Routes through ApplyMSEslidingMethod, so the value ends up in MSE_SlidingMethod for the
        ''' parent and for each child linked to sectionIndex.
        ''' </summary>
        Public Sub ApplyMSEFSslidingMethod(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Integer, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ' The method called here has a different name from this one, so changing one of the
            ' two names means updating both call sites in this method.
            ApplyMSEslidingMethod(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    For j As Integer = first To last 'sets all stages for the design section 
                        ApplyMSEslidingMethod(sections(i), value, first, last)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Writes MSE_SlidingMethod on walls 1 to GetNumberOfWalls for every stage from firstStage
        ''' to lastStage.
        ''' </summary>
        Public Sub ApplyMSEslidingMethod(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).MSE_SlidingMethod = value
                Next
            Next

        End Sub
        ''' <summary>
        ''' Mirrors ApplyMSEFSslidingMethod but routes through ApplyMSEbearingMethod, so the Integer
        ''' ends up in MSE_BearingMethod.
        ''' </summary>
        Public Sub ApplyMSEFSbearingMethod(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Integer, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyMSEbearingMethod(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    For j As Integer = first To last 'sets all stages for the design section 
                        ApplyMSEbearingMethod(sections(i), value, first, last)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Sets MSE_BearingMethod for each wall and stage in the range. An empty range, where first
        ''' is greater than last, leaves the section unchanged.
        ''' </summary>
        Public Sub ApplyMSEbearingMethod(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).MSE_BearingMethod = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' The Boolean is copied to the parent and its linked children over the chosen stages, with
        ''' a reset after each section is written.
        ''' </summary>
        Public Sub ApplyGravityBearingStressMethodMultSupports(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyGravityBearingStressMethodMultSupports(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    For j As Integer = first To last 'sets all stages for the design section 
                        ApplyGravityBearingStressMethodMultSupports(sections(i), value, first, last)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Writes GravityWall_BearingStress_MultipleSupports_ComputeMethod on every wall for each
        ''' stage in the range.
        ''' </summary>
        Public Sub ApplyGravityBearingStressMethodMultSupports(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Boolean, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage
                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).GravityWall_BearingStress_MultipleSupports_ComputeMethod = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' Sets UseHighFsBearingLimitsInGravityWallDesign on walls 1 to GetNumberOfWalls for each
        ''' stage from firstStage to lastStage.
        ''' </summary>
        Public Sub ApplyGravityWallHighFSbearingLimits(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Boolean, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).UseHighFsBearingLimitsInGravityWallDesign = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' Follows the same parent-first flow as the other gravity-wall setters. Each linked child
        ''' is written over the same first to last range as the parent.
        ''' </summary>
        Public Sub ApplyGravityWallHighFSbearingLimits(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyGravityWallHighFSbearingLimits(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    For j As Integer = first To last 'sets all stages for the design section 
                        ApplyGravityWallHighFSbearingLimits(sections(i), value, first, last)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Carries the on/off flag PilesUseFSsetbyUser to the parent section and to each section
        ''' whose LinkIndex matches sectionIndex.
        ''' </summary>
        Public Sub ApplyPileFScustom(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Boolean, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyPileFScustom(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyPileFScustom(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Writes PilesUseFSsetbyUser on every wall stage in the range. This flag is stored
        ''' separately from the PilesFSshaft and PilesFSbearing values set below.
        ''' </summary>
        Public Sub ApplyPileFScustom(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Boolean, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).PilesUseFSsetbyUser = value
                Next
            Next

        End Sub
        ''' <summary>
        ''' The Double is copied unchanged to the parent and its linked children. The code does no
        ''' check on its sign or size.
        ''' </summary>
        Public Sub ApplyPileFSshaft(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Double, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyPileFSshaft(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyPileFSshaft(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Stores the same Double in PilesFSshaft for each wall and each stage from firstStage to
        ''' lastStage.
        ''' </summary>
        Public Sub ApplyPileFSshaft(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Double, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).PilesFSshaft = value
                Next
            Next

        End Sub
        ''' <summary>
        ''' Has the same flow as ApplyPileFSshaft, but the per-section call writes PilesFSbearing
        ''' instead.
        ''' </summary>
        Public Sub ApplyPileFSbearing(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Double, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyPileFSbearing(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyPileFSbearing(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Sets PilesFSbearing for walls 1 to GetNumberOfWalls over the stage range.
        ''' </summary>
        Public Sub ApplyPileFSbearing(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Double, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    section.Walls(r).Stages(k).PilesFSbearing = value
                Next
            Next

        End Sub

        ''' <summary>
        ''' Takes the code as a Double and narrows it with CInt when storing. CInt rounds halves to
        ''' the even integer, so 2.5 becomes 2 and 3.5 becomes 4, and a value outside the Integer
        ''' range raises an OverflowException.
        ''' </summary>
        Public Sub ApplyPileSTRcode(ByRef section As SummaryTableBuilder.DesignSection, ByRef value As Double, ByRef firstStage As Integer, ByRef lastStage As Integer)

            For k As Integer = firstStage To lastStage

                Dim numsubregions As Integer = section.GetNumberOfWalls
                For r As Integer = 1 To numsubregions
                    ' When called from the array overload the value started as an Integer, so the
                    ' conversion gives back the same whole number.
                    section.Walls(r).Stages(k).PileSTRcode = CInt(value)
                Next
            Next

        End Sub
        ''' <summary>
        ''' Sends the Integer code to the Double overload for the parent and for each linked child.
        ''' Overload resolution picks that overload because the first argument is a single section.
        ''' </summary>
        Public Sub ApplyPileSTRcode(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef value As Integer, ByRef stageIndex As Integer, ByVal askAllStages As Boolean)

            Dim first As Integer = stageIndex
            Dim last As Integer = stageIndex

            Dim myindex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)

            Dim numstages As Integer = sections(myindex).GetNumberOfStages

            If askAllStages = True And numstages > 1 = True Then AskApplyToAllStages(askAllStages, True, stageIndex, first, last, numstages)

            ApplyPileSTRcode(sections(myindex), value, first, last) 'sets the parent condition 
            SummaryTableBuilder.ResetCalculatedDesignSection(sections(myindex), True)

            Dim numDS As Integer = sections.GetUpperBound(0) 'sets the condition on the children that are linked to the particular parent
            For i As Integer = 1 To numDS
                If i <> myindex AndAlso sections(i).LinkToDesignSection = True AndAlso sections(i).LinkIndex = sectionIndex Then
                    ApplyPileSTRcode(sections(i), value, first, last)
                    SummaryTableBuilder.ResetCalculatedDesignSection(sections(i), True)
                End If
            Next

        End Sub

        ''' <summary>
        ''' The wallIndex argument chooses the target walls. 1 writes wall 1. 0 writes wall 0 only
        ''' when UseRightWall is True. Other values below 1 write wall 1, and then walls 1 to
        ''' GetNumberOfWalls when UseRightWall is True. Values above 1 write that wall only when
        ''' UseRightWall is True.
        ''' </summary>
        Public Sub Apply_WallAnalysisLEMmethod(ByRef section As SummaryTableBuilder.DesignSection, ByRef method As Integer, ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef wallIndex As Integer)

            ' This branch runs whether or not UseRightWall is set, so wall 1 always receives the
            ' method for wallIndex 1 and -1.
            If wallIndex = 1 Or wallIndex = -1 Then
                For j As Integer = firstStage To lastStage 'sets all stages for the design section 
                    Apply_WallAnalysisLEMmethod(section.Walls(1).Stages(j), method)
                Next
            End If

            ' When UseRightWall is False, every wallIndex other than 1 and -1 leaves the section
            ' unchanged.
            If section.UseRightWall = True Then

                ' Wall 0 is written only through this branch. The all-walls loop below starts at 1
                ' and never reaches it.
                If wallIndex = 0 Then
                    For j As Integer = firstStage To lastStage 'sets all stages for the design section 
                        Apply_WallAnalysisLEMmethod(section.Walls(0).Stages(j), method)
                    Next
                ElseIf wallIndex < 1 Then
                    Dim numw As Integer = section.GetNumberOfWalls
                    For r As Integer = 1 To numw
                        For j As Integer = firstStage To lastStage 'sets all stages for the design section 
                            Apply_WallAnalysisLEMmethod(section.Walls(r).Stages(j), method)
                        Next
                    Next
                Else
                    ' A specific wall above 1 is used as given, so wallIndex must not exceed the
                    ' upper bound of section.Walls.
                    For j As Integer = firstStage To lastStage 'sets all stages for the design section 
                        Apply_WallAnalysisLEMmethod(section.Walls(wallIndex).Stages(j), method)
                    Next
                End If
            End If

        End Sub
        ''' <summary>
        ''' Copies the method into the stage only when it matches one of the five listed
        ''' VariableAnalysisType values.
        ''' </summary>
        Public Sub Apply_WallAnalysisLEMmethod(ByRef stage As StageListHelpers.StageSettings, ByRef method As Integer)

            ' The Integer is cast to the enumeration without validation. Any value outside the
            ' listed cases matches no Case, and the stage keeps its previous
            ' VariableWallAnalysisLEM.
            Select Case CType(method, SummaryTableBuilder.Library.VariableAnalysisType)
                Case SummaryTableBuilder.Library.VariableAnalysisType.LEM_Bishop
                    stage.VariableWallAnalysisLEM = SummaryTableBuilder.Library.VariableAnalysisType.LEM_Bishop
                Case SummaryTableBuilder.Library.VariableAnalysisType.LEM_Spencer
                    stage.VariableWallAnalysisLEM = SummaryTableBuilder.Library.VariableAnalysisType.LEM_Spencer
                Case SummaryTableBuilder.Library.VariableAnalysisType.LEM_UBE_Global
                    stage.VariableWallAnalysisLEM = SummaryTableBuilder.Library.VariableAnalysisType.LEM_UBE_Global
                Case SummaryTableBuilder.Library.VariableAnalysisType.LEM_Von_Janbu
                    stage.VariableWallAnalysisLEM = SummaryTableBuilder.Library.VariableAnalysisType.LEM_Von_Janbu
                ' Undefined is listed as a case, so passing it clears the setting to Undefined
                ' rather than leaving the old method in place.
                Case SummaryTableBuilder.Library.VariableAnalysisType.Undefined
                    stage.VariableWallAnalysisLEM = SummaryTableBuilder.Library.VariableAnalysisType.Undefined
            End Select

        End Sub


    End Class

End Module
