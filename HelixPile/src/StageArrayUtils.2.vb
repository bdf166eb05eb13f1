Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Module StageArrayUtils

    ''' <summary>
    ''' 阶段删除2主程序
    ''' </summary>
    Public Sub DeleteStage(ByVal a As Integer, ByRef b As SummaryTableBuilder.DesignSection, ByRef c As ProjectModel)
        ' The stage count before the deletion. It is passed unchanged as the old last-stage index
        ' to the wall, support, surcharge, line-load and groundwater routines below.
        Dim [aS] As Integer = b.GetNumberOfStages

        ' A model with one stage or fewer is left untouched, so this routine never removes the
        ' only stage.
        If [aS] <= 1 Then Exit Sub

        ' Each object type is updated in its own Try, so one failure does not stop the others.
        ' Only the wall, moment-load and hinge blocks show the error; the rest fail silently.
        Try
            ' Collections here are indexed from 1, so slot 0 is never asked to delete the stage.
            For aI As Integer = 1 To b.GetNumberOfWalls()
                b.Walls(aI).DeleteStage(a)
            Next
        Catch ex As Exception
            MsgBox(ex.ToString, vbCritical, UnitConversions.AppTitle & "[DeleteStage_1]")
        End Try

        Try
            ConstructionTeamXml.Delete_StageForCrews(ConstructionTeamXml.CurrentReport, a)
        Catch ex As Exception
        End Try

        Try
            ' Only the first wall's solver is shifted. With a = 2 and [aS] = 5, stages 3, 4 and 5
            ' move to 2, 3 and 4, and every per-stage array ends at index 4.
            Del_Stage_Wall(b.Walls(1).Settings, a, [aS])
        Catch ex As Exception
        End Try

        Try
            b.Anchors(1).DeleteStage(a, b.Anchors)
        Catch ex As Exception
        End Try

        Try
            b.Beams(1).DeleteStage(a, True, b.Beams)
        Catch ex As Exception
        End Try

        Try


            ' Counting to Count - 1 skips slot 0, so a list holding only that slot runs no passes.
            For iI As Integer = 1 To b.SurfaceLines.Count - 1
                b.SurfaceLines(iI).RemoveStage(a)
            Next

        Catch ex As Exception

        End Try

        Try
            For iI As Integer = 1 To b.AlternateSurfaceLines.Count - 1
                b.AlternateSurfaceLines(iI).RemoveStage(a)
            Next
        Catch ex As Exception

        End Try

        Try
            ' The check needs at least one entry beyond slot 0 before supports are touched.
            If b.Supports2.Count - 1 > 0 Then

                Del_Stage_Supports(b.Supports2, a, [aS])
            End If
        Catch ex As Exception

        End Try


        Try
            For Each oSpr In b.Surcharges2
                oSpr.DeleteStage(a, [aS])
            Next
        Catch ex As Exception

        End Try

        Try
            For iI As Integer = 1 To b.SoilNails.Count - 1
                b.SoilNails(iI).DeleteStage(a)
            Next
        Catch ex As Exception

        End Try

        Try
            For iI As Integer = 1 To b.ControlPoints.Count - 1
                b.ControlPoints(iI).DeleteStage(a)
            Next
        Catch ex As Exception

        End Try

        Try
            SlopeStability2.NailFacing.DeleteStage(a, b.Nails)
        Catch ex As Exception

        End Try


        Try
            For iI As Integer = 1 To b.Surcharges2.Count - 1
                b.Surcharges2(iI).DeleteStage(a, [aS])
            Next

        Catch ex As Exception

        End Try

        Try
            If b.LineLoads.Count > 1 Then Call LineLoads.LineLoad.Delete_Stage_LineLoads(b.LineLoads, a, [aS])
        Catch ex As Exception
        End Try


        ' This runs after the line loads have dropped the stage, so surface loads are readjusted
        ' against the shifted stage data.
        Try
            For iI As Integer = 1 To b.LineLoads.Count - 1
                If b.LineLoads(iI).IsSurface = True Then
                    Call SummaryTableBuilder.AdjustSurfaceLineLoad(b.LineLoads(iI), b, c)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            If b.Surcharges.Count - 1 > 0 Then
                Call Del_Stage_Surcharges(b.Surcharges, a, [aS])
            End If
        Catch ex As Exception
        End Try

        Try
            For iI As Integer = 1 To b.Surcharges.Count - 1
                If b.Surcharges(iI).IsSurface = True Then
                    Call SummaryTableBuilder.AdjustSurfaceSurcharge(b.Surcharges(iI), b)
                End If
            Next
        Catch ex As Exception
        End Try

        ' NStage starts at 0 and becomes the largest stage count over the project's design
        ' sections. If the loop throws, it keeps the highest value reached so far.
        Dim NStage As Integer

        Try
            For iI As Integer = 1 To c.DesignSections.GetUpperBound(1)

                NStage = Math.Max(NStage, c.DesignSections(iI).GetNumberOfStages)

            Next
        Catch ex As Exception
        End Try

        Try

            ' Footings belong to the project, not to this section. They are erased only when their
            ' IsActive upper bound exceeds NStage. For example, if the sections have 4 and 6
            ' stages, a bound of 7 is erased but a bound of 6 is kept.
            If c.Footings(1).IsActive.GetUpperBound(1) > NStage Then
                For iI As Integer = 1 To c.Footings.Count - 1
                    c.Footings(iI).Erase_Stage(a, b)
                Next
            End If


        Catch ex As Exception

        End Try


        Try
            FlowBoundaryHelpers.Set_GroundWaterEL(b.Walls(1).GroundWater, a, [aS], b, 1)
        Catch ex As Exception
        End Try


        Try
            ConstructionTeamXml.Delete_StageForCrews(ConstructionTeamXml.CurrentReport, a)
        Catch ex As Exception

        End Try


        Try

            b.GetNumberOfStages()
            ' Foundation elements use the same NStage test as footings, so a stage still covered
            ' by some section's count stays.
            If c.FoundationElements(1).IsActive.GetUpperBound(1) > NStage Then
                For iI As Integer = 1 To c.FoundationElements.Count - 1
                    c.FoundationElements(iI).DeleteStage(a, b, c)
                Next
            End If

        Catch ex As Exception

        End Try


        Try
            PrescribedLoads.PrescribedLoad.DeleteStage_PrescribedLoads(b.Anchors2, a)
        Catch ex As Exception

        End Try

        Try
            For iI As Integer = 1 To b.MomentLoads.Count - 1

                b.MomentLoads(iI).DeleteStage(a)

            Next

        Catch ex As Exception
            MsgBox(ex.ToString, vbCritical, UnitConversions.AppTitle & "[DeleteStage_3]")
        End Try

        Try


            SoilChangeFunctions.SoilChange.Delete_Stage_ForSoilChange(b.SoilChanges, a)

        Catch ex As Exception

        End Try

        Try
            For iI As Integer = 1 To b.Hinges.Count - 1

                b.Hinges(iI).DeleteStage(CInt(a))

            Next

        Catch ex As Exception
            MsgBox(ex.ToString, vbCritical, UnitConversions.AppTitle & "[DeleteStage_4]")
        End Try

        ' This call has no Try, so an exception here leaves DeleteStage and skips every later
        ' step.
        HeelBlockModule.HeelBlocks_DeleteStage(b, a)

        Try
            If b.Trains.Count > 1 Then
                For iI As Integer = 1 To b.Trains.Count - 1

                    b.Trains(iI).DeleteStage(a)

                Next
            End If
        Catch ex As Exception
        End Try

        ' This runs after the trains have dropped the stage and has no Try, so a failure ends the
        ' routine before the distributed loads, soil zones and stone columns are updated.
        RailwayModel.TrackConfiguration.SetEmbankmentBasePTSallStagesAllTrains(b, c)
        Try
            For Each sl In b.DistributedLoads
                sl.DeleteStage(a)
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


        ' This runs last and outside any Try, so an error here propagates to the caller after all
        ' other updates are done.
        StageOperations.StageSetting.DeleteStage(a, b.Anchorages)

    End Sub


    ''' <summary>
    ''' The guard needs at least one entry beyond slot 0, but For Each then visits every entry, slot
    ''' 0 included. Each support receives the deleted stage b and the old stage count c.
    ''' </summary>
    Public Sub Del_Stage_Supports(ByRef a As List(Of SoilReinforcement.Support), ByVal b As Integer, ByVal c As Integer)

        If a.Count - 1 < 1 Then Exit Sub

        For Each osb In a
            osb.DeleteStage(b, c)
        Next

    End Sub

End Module
