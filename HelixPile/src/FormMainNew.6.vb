Partial Public Class FormMainNew
    Inherits UserControl

    Private LastSectionIndex As Integer
    ''' <summary>
    ''' Index of the element being edited in the collection that ActionCode selects: a LeftSurface
    ''' point, an Anchors3 entry, a LineLoads entry, a Surcharges entry, or 0 or 1 for the water
    ''' data field.
    ''' </summary>
    Private ItemIndex As Integer
    ''' <summary>
    ''' Selects a part within that element. For anchors, a resource offset is subtracted to pick one
    ''' of four edit modes. For surcharges, it is passed as is to SetX and SetZ.
    ''' </summary>
    Private SubItemIndex As Integer
    ''' <summary>
    ''' Vertical coordinate that an anchor drag is measured from. MouseUp subtracts it from MouseY
    ''' to get the shift that anchor mode 2 applies.
    ''' </summary>
    Private StartY As Double

    ''' <summary>
    ''' On entering the control, sets the summary builder's primary label. While the select command
    ''' is active, it also switches to an I-beam cursor, which is assigned both before and after
    ''' Show.
    ''' </summary>
    Public Sub Me_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        SummaryTableBuilder.PrimaryLabel = TextDecoder.Decode("", 61017)
        If DeepCommandManager.IsActive(DeepCommandManager.PUSH_SELECT) Then
            Cursor.Current = Cursors.IBeam
            Cursor.Show()
            Cursor.Current = Cursors.IBeam
        End If
    End Sub
    ''' <summary>
    ''' Leaving the control does nothing, so the label and cursor set on entry are left as they are.
    ''' </summary>
    Public Sub Me_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
    End Sub
    ''' <summary>
    ''' Commits a drag edit when the select command is active. Using the ActionCode and indices
    ''' chosen on mouse down, it writes the release position (MouseX, MouseY) into the matching part
    ''' of the active design section. It then relinks the section and redraws if requested, and
    ''' finally resets ActionCode to -1.
    ''' </summary>
    Public Sub Me_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim nStage As Integer
        Dim str As String
        Dim DZ As Double
        Dim MM As Double
        Dim dl As Double
        Dim a As Double
        ' Stage of the current section (nSectionCur), used as the stage to edit for surface
        ' points, surcharges and water data.
        Dim ProjectCScurrentSection = MOD_3D_Project.Project3D.DesignSections(nSectionCur).CurrentStage
        ' Index of the design section that every edit below addresses.
        Dim iDS As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, iDS)
        SummaryTableBuilder.PrimaryLabel = TextDecoder.Decode("", 63269)
        Dim relink As Boolean
        ' Only the select command commits edits. Otherwise, releasing the mouse only sets the
        ' label.
        If DeepCommandManager.IsActive(DeepCommandManager.PUSH_SELECT) Then
            Try
                str = "Find nearest point " & vbCr & vbCr
                str = str & "OK for change, Cancel for undo"
                If ActionCode >= 0 Then '<---ActionCode was assigned in MouseDown event
                    ' When results already exist, the user must confirm. Cancel drops the drag by
                    ' resetting ActionCode and the redraw flag before any data changes. OK clears
                    ' the calculated results of the section's stages before the geometry is
                    ' changed.
                    If IsCalculated Then
                        If MsgBox(str, 1, "Attention") <> MsgBoxResult.Ok Then
                            ActionCode = -1 : RedrawPending = False : Exit Sub
                        Else
                            Dim nspectemp = MOD_3D_Project.Project3D.DesignSections(iDS).Stages
                            SummaryTableBuilder.ResetCalculated(nspectemp, ProjectCScurrentSection, True)
                        End If
                    End If
                    ' ActionCode picks the object kind: 1 only relinks, 2 a left surface point, 4
                    ' an anchor, 5 a line load, 6 a surcharge, 7 water data and 8 the boring X.
                    ' Cases 9 and 10 change nothing.
                    Select Case ActionCode
                        Case 1 : relink = True
                        Case 2
                            ' An interior point may move horizontally only between the X of its
                            ' neighbours. For example, with neighbours at X 2 and 6, a release at
                            ' X 5 moves the point to 5. A release at X 7 leaves X and Y unchanged,
                            ' because Exit Select leaves the whole case. Point 0 and the last
                            ' point keep their X.
                            If ItemIndex > 0 And ItemIndex < MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).LeftSurface.GetUpperBound(0) Then
                                If MouseX < MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).LeftSurface(ItemIndex - 1).X Or MouseX > MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).LeftSurface(ItemIndex + 1).X Then
                                    Exit Select
                                Else
                                    MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).LeftSurface(ItemIndex).X = MouseX
                                    relink = True
                                End If
                            End If

                            ' Any point not rejected above takes the release Y, and the surface
                            ' loads are then readjusted to the new profile.
                            MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).LeftSurface(ItemIndex).Y = MouseY
                            SummaryTableBuilder.AdjustSurfaceLoads(MOD_3D_Project.Project3D.DesignSections(iDS))
                            relink = True
                        Case 4

                            ' Vertical drag distance, used by mode 2. Mode 0 reuses DZ for the
                            ' anchor's total length.
                            DZ = MouseY - StartY
                            ' The anchor edit mode is SubItemIndex minus a resource offset, giving
                            ' cases 0 to 3.
                            Select Case SubItemIndex - BinaryResources.GetInt(176)
                                Case 0
                                    ' Mode 0 rotates and rescales the anchor so that its end lies
                                    ' at the release point. It is skipped when the release X
                                    ' equals the anchor X or the pile type matches either of two
                                    ' resource values.
                                    If MouseX <> MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).X Then
                                        If Not (MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Type = BinaryResources.GetInt(15) _
                                        Or MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Type = BinaryResources.GetInt(16)) Then
                                            ' dl is the distance from the anchor's (X, Z) to the
                                            ' release point. Lfree and Lfix are both scaled by dl
                                            ' over their sum, so their ratio is kept. For example,
                                            ' Lfree 6 and Lfix 4 with dl 15 become 9 and 6.
                                            dl = Math.Sqrt(Math.Pow((MouseX - MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).X), 2) + Math.Pow((MouseY - MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Z), 2))
                                            ' The angle from FindAnglefromX is offset and then
                                            ' scaled by resource constants before it is stored as
                                            ' the pile angle.
                                            a = FindAnglefromX(MouseX, MouseY, MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).X, MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Z) - BinaryResources.GetDouble(10)
                                            a *= BinaryResources.GetDouble(194)
                                            DZ = MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Lfree + MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Lfix
                                            MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Lfree *= dl / DZ
                                            MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Lfix *= dl / DZ
                                            MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Angle = a
                                            relink = True
                                        End If
                                    End If
                                Case 1
                                    If Not (MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Type = BinaryResources.GetInt(15) _
                                    Or MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Type = BinaryResources.GetInt(16)) Then
                                        dl = -MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Lfree * Math.Cos(MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) ' projection of length free along global x
                                        MM = MouseX - MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).X ' length of projection along X
                                        ' Mode 1 changes only the free length, scaling it by the
                                        ' dragged X offset MM over the current projection dl. For
                                        ' example, Lfree 5 with dl -4 and MM -8 gives 10. A zero
                                        ' projection leaves the length unchanged, which avoids
                                        ' dividing by zero.
                                        If dl = 0 Then
                                        Else
                                            MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Lfree = MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Lfree * MM / dl ' imposed length free * ratio imposed X / calculated x
                                            ' If the anchor's free length is negative, the angle
                                            ' is shifted by a resource constant. It is shifted
                                            ' once more when the angle is at or above a resource
                                            ' threshold, and the pile's free length is set to its
                                            ' absolute value.
                                            If MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Lfree < 0 Then
                                                MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Angle = MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Angle + BinaryResources.GetDouble(90)
                                                If MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Angle >= BinaryResources.GetDouble(719) Then
                                                    MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Angle += BinaryResources.GetDouble(720)
                                                End If
                                                MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Lfree = Math.Abs(MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).Lfree)
                                            End If
                                        End If

                                        relink = True
                                    End If
                                Case 2
                                    ' Mode 2 moves the anchor vertically by the drag distance; for
                                    ' example, StartY 3 and a release at Y 5 add 2 to Z. Mode 3
                                    ' sets Z directly to the release Y.
                                    MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Z += DZ
                                    relink = True
                                Case 3
                                    MOD_3D_Project.Project3D.DesignSections(iDS).Anchors3(ItemIndex).MyPile.Z = MouseY
                                    relink = True

                            End Select

                        Case 5
                            ' Line loads on the wall keep their X. The load's Z is set to the
                            ' release Y for every stage of the section, surface loads are
                            ' readjusted, and relink is set in either case.
                            If Not MOD_3D_Project.Project3D.DesignSections(iDS).LineLoads(ItemIndex).IsOnWall Then
                                MOD_3D_Project.Project3D.DesignSections(iDS).LineLoads(ItemIndex).XPosition = MouseX
                                relink = True
                            End If
                            For nStage = 0 To MOD_3D_Project.Project3D.DesignSections(iDS).Stages.Count - 1 ' nStage is a counter

                                MOD_3D_Project.Project3D.DesignSections(iDS).LineLoads(ItemIndex).ZPositions(nStage) = MouseY
                            Next
                            SummaryTableBuilder.AdjustSurfaceLoads(MOD_3D_Project.Project3D.DesignSections(iDS))

                            relink = True

                        Case 6

                            ' The dragged surcharge point takes the release X. If this puts X2
                            ' left of X1, the points are swapped so that X1 stays the smaller. Z
                            ' is then set from the release Y for the current stage.
                            MOD_3D_Project.Project3D.DesignSections(iDS).Surcharges(ItemIndex).SetX(SubItemIndex, MouseX)
                            If MOD_3D_Project.Project3D.DesignSections(iDS).Surcharges(ItemIndex).X2 < MOD_3D_Project.Project3D.DesignSections(iDS).Surcharges(ItemIndex).X1 Then
                                MOD_3D_Project.Project3D.DesignSections(iDS).Surcharges(ItemIndex).Swap_Surcharge_Points()
                            End If
                            For nStage = 0 To MOD_3D_Project.Project3D.DesignSections(iDS).Stages.Count - 1 ' nStage is a counter

                                MOD_3D_Project.Project3D.DesignSections(iDS).Surcharges(ItemIndex).SetZ(SubItemIndex, MouseY, ProjectCScurrentSection)
                            Next
                            SummaryTableBuilder.AdjustSurfaceLoads(MOD_3D_Project.Project3D.DesignSections(iDS))
                            relink = True

                        Case 7
                            ' ItemIndex 0 sets the water level Z and 1 sets PrimaryValue, and both
                            ' force the water data type to one resource value. Any other index
                            ' changes nothing and leaves relink unset.
                            If ItemIndex = 0 Then
                                MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).WaterData.Z = MouseY
                                MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).WaterData.Type = BinaryResources.GetInt(3)

                                relink = True
                            ElseIf ItemIndex = 1 Then
                                MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).WaterData.PrimaryValue = MouseY
                                MOD_3D_Project.Project3D.DesignSections(iDS).Stages(ProjectCScurrentSection).WaterData.Type = BinaryResources.GetInt(3)

                                relink = True
                            End If

                        Case 8
                            ' Moves the boring linked to the section horizontally. Relink stays
                            ' false for this case, so links are not re-examined.
                            MOD_3D_Project.Project3D.Borings(MOD_3D_Project.Project3D.DesignSections(iDS).BoringIndex).X = MouseX
                        Case 9

                        Case 10

                    End Select
                    ' The section's links are re-examined only when a case set relink.
                    If relink Then
                        MOD_DesignSection.ExamineAllLinks(iDS, MOD_3D_Project.Project3D.DesignSections)
                    End If
                    ' A redraw runs only if RedrawPending is already set, and the flag is cleared
                    ' before drawing.
                    If RedrawPending Then
                        RedrawPending = False
                        DrawRoutines123()

                    End If
                    ' Resetting ActionCode ends the drag, so a later release with no new press
                    ' fails the ActionCode check above.
                    ActionCode = -1
                End If
            Catch ex As Exception

                ' Any exception is shown in full in a message box. ActionCode is then left as it
                ' was, because the reset above is skipped.
                MsgBox(ex.ToString)

            End Try
        End If
    End Sub
End Class
