' Removes from a design section every support, line load, surcharge, prescribed load, moment load
' and anchor whose WallIndex equals the same stored value. Each list is handled in its own Try
' block, so a failure in one pass does not stop the later passes. Most passes scan their list from
' the end, delete one match, and then jump back to their label to rescan with a fresh count.
' Erase_Support removes a single support and then renumbers the beam and shared-support indexes
' that pointed at or past it.
Imports System.Math

Partial Module SummaryTableBuilder

    Public Sub RemoveSecondWallItems(ByRef ws As DesignSection, ByRef stageindex As Integer, ByRef modelview As CountryLookup.ProjectModel)
RestartSupports2:
        Try
            ' The count is recomputed on every restart because the preceding deletion shortened
            ' the list.
            Dim count As Integer = ws.Supports2.Count - BinaryResources.GetInt(0)
            If count >= BinaryResources.GetInt(1) Then

                For jj = count To BinaryResources.GetInt(1) Step -1
                    If ws.Supports2.Item(jj).WallIndexEnd = BinaryResources.GetInt(0) Or ws.Supports2.Item(jj).WallIndex = BinaryResources.GetInt(0) Then
                        Erase_Support(jj, ws.Supports2, ws, CBool(BinaryResources.GetInt(0)), modelview)
                        ' The scan restarts because Erase_Support shifts positions and rewrites
                        ' SharedSupportIndex on the remaining supports.
                        GoTo RestartSupports2

                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Try

            ' ToList gives a snapshot to iterate over, so removing from ws.LineLoads does not
            ' invalidate the enumerator.
            For Each item As LineLoads.LineLoad In ws.LineLoads.ToList()
                If item.IsOnWall And item.WallIndex = BinaryResources.GetInt(0) Then
                    ws.LineLoads.Remove(item)

                End If
            Next
        Catch ex As Exception
        End Try
RestartSurcharges:
        Try
            Dim count As Integer = ws.Surcharges.Count - BinaryResources.GetInt(0)
            For jj = count To BinaryResources.GetInt(1) Step -1
                If ws.Surcharges.Item(jj).IsOnWall And ws.Surcharges.Item(jj).WallIndex = BinaryResources.GetInt(0) Then
                    Erase_Surcharge(jj, ws.Surcharges)
                    GoTo RestartSurcharges
                End If
            Next
        Catch ex As Exception
        End Try
RestartAnchors2:
        Try
            ' An empty list jumps straight to the moment-load pass and bypasses the count
            ' arithmetic.
            If ws.Anchors2.Count = 0 Then GoTo MomentLoadsStart
            Dim count As Integer = ws.Anchors2.Count - BinaryResources.GetInt(0)
            For jj = count To BinaryResources.GetInt(1) Step -1

                If ws.Anchors2.Item(jj).WallIndex = BinaryResources.GetInt(0) Then
                    PrescribedLoads.PrescribedLoad.Delete_PrescribedLoad(ws.Anchors2, jj)
                    GoTo RestartAnchors2

                End If
            Next
        Catch ex As Exception
        End Try
MomentLoadsStart:
RestartMomentLoads:
        Try
            ' The same early exit applies here; an empty list skips to the anchor pass.
            If ws.MomentLoads.Count = 0 Then GoTo AnchorsStart
            Dim countx As Integer = ws.MomentLoads.Count - BinaryResources.GetInt(0)
            For jj = countx To BinaryResources.GetInt(1) Step -1

                If ws.MomentLoads.Item(jj).WallIndex = BinaryResources.GetInt(0) Then
                    MomentLoads2.MomentLoad.DeleteMomentLoad(ws.MomentLoads, jj)
                    GoTo RestartMomentLoads

                End If
            Next
        Catch ex As Exception
        End Try
AnchorsStart:


RestartAnchors:
        Try
            Dim count As Integer = ws.Anchors.Count - BinaryResources.GetInt(0)
            For jj = count To BinaryResources.GetInt(1) Step -1

                If ws.Anchors.Item(jj).WallIndex = BinaryResources.GetInt(0) Then
                    ' Unlike the other passes, this one also passes the model view and the stage
                    ' index to the deleting routine.
                    BeamDrawing.DeleteWallElement(modelview, ws.Anchors, jj, ws, stageindex)

                    GoTo RestartAnchors

                End If
            Next
        Catch ex As Exception
        End Try


    End Sub
    Public Sub Erase_Support(ByVal supportIndex As Integer, ByRef supports As List(Of SoilReinforcement.Support), ByRef ws As DesignSection, ByRef modwall As Boolean, ByRef modelview As CountryLookup.ProjectModel)
        Dim stagecount = ws.GetNumberOfStages()

        ' The support is removed first, so every later comparison against supportIndex refers to
        ' the position it used to occupy.
        supports.RemoveAt(supportIndex)

        If modwall = True Then
            Try
                Dim count As Integer = ws.Beams.Count - BinaryResources.GetInt(0)
                ' Beams tied to the removed support are deleted in a backward loop, so each
                ' removal does not skip the beam that follows it.
                For j = count To BinaryResources.GetInt(1) Step -1
                    If ws.Beams.Item(j).Supportindex = supportIndex Then

                        BeamDesignHelpers.DeleteWaleBeam(ws.Beams, j, BinaryResources.GetInt(1), ws, modelview)


                    End If
                Next

                count = ws.Beams.Count - BinaryResources.GetInt(0)
                For i = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)

                    ' Surviving beams at or past the removed position are shifted down, and Max
                    ' keeps the result from falling below the loop's lower bound.
                    If ws.Beams.Item(i).Supportindex >= supportIndex Then
                        ws.Beams.Item(i).Supportindex = Max(ws.Beams.Item(i).Supportindex - BinaryResources.GetInt(0), BinaryResources.GetInt(1))

                    End If
                Next

            Catch ex As Exception

            End Try
        End If

        If supports.Count > BinaryResources.GetInt(1) Then
            For i = BinaryResources.GetInt(1) To supports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' For example, if the support at index 2 is removed, a support sharing with index
                ' 4 now points to 3, which matches the shifted list.
                If supports.Item(i).SharedSupportIndex > supportIndex Then
                    supports.Item(i).SharedSupportIndex -= 1

                ElseIf supports.Item(i).SharedSupportIndex = supportIndex Then
                    ' A support that shared with the removed one loses the link, and its
                    ' ShareReactionload flag is reset.
                    supports.Item(i).SharedSupportIndex = -1
                    supports.Item(i).ShareReactionload = CBool(BinaryResources.GetInt(1))
                End If


            Next
        End If

        ' This cleanup runs last, after all supports, beams and shared-support links have been
        ' updated.
        ws.RemoveSupportElementsNotReferenced()

    End Sub


End Module
